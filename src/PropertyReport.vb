Imports System.Windows.Forms
Imports ADODB
Imports ADODB.ObjectStateEnum
Imports ADODB.CursorTypeEnum
Imports ADODB.LockTypeEnum
Imports System.Data.OleDb
Imports DevExpress.XtraBars.Navigation
Imports DevExpress.XtraGrid.Columns

Public Class PropertyReport

    Public MainForm As Object
    Dim glbU As New glbUtils
    ''' <summary>
    ''' Runs once when the form opens and loads whichever page is already selected. Each loader
    ''' catches its own errors, so the empty Catch here only swallows what is left, such as
    ''' SelectedPage being Nothing when Caption is read.
    ''' </summary>
    Private Sub PropertyReport_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        SetFormTransparentcy(Me)
        Try
            ' Pages are matched by Caption, so these strings must stay equal to the captions set
            ' in the designer.
            If navPropReports.SelectedPage.Caption = "Property Crossings" Then
                ' The crossings grid is filled first, then the sheet and owner lookups. Each call
                ' opens its own recordset, so they do not depend on one another.
                loadXingProperties()
                loadSheetsNum()
                ' The owner list is loaded only here: the page-change handler reloads the grid and
                ' sheets but not the owners.
                loadOwnerNames()
            ElseIf navPropReports.SelectedPage.Caption = "Property with No Crossings" Then
                loadNoXingProperties()
            End If
        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Lists every PropLocation crossing on the current alignID, ordered by entry station, and
    ''' writes the sum of the TLF column to lblXingTLF. The "All" branches of both filter handlers
    ''' rebuild this same query.
    ''' </summary>
    Private Sub loadXingProperties()
        Dim SQL As String
        Dim rst As New ADODB.Recordset
        Try
            ' The grid is unbound before the query, so a failure leaves it empty rather than still
            ' showing the previous rows.
            grdXingProperties.DataSource = Nothing
            ' FormClosed closes this shared connection, so every loader reopens it first.
            If GLOBALDBs.State = adStateClosed Then GLOBALDBs.Open(DwgDB)

            ' TLF is the crossed length, exit minus entry station: Station1 100.00 and Station2
            ' 350.50 give 250.50.
            SQL = "Select [Property].[OwnerName] as [OwnerName], [Property].[ParcelNo] as [ParcelNo], " &
                    "format([PropLocation].[Station1], '0.00') as [EntryStation], format([PropLocation].[Station2], '0.00') as [ExitStation], " &
                    "format([PropLocation].[Station2] - [PropLocation].[Station1], '0.00') as [TLF], format([PropLocation].[Roddage], '0.00') as [Roddage] " &
                    "From [PropLocation] INNER JOIN [Property] ON [PropLocation].[PARCEL_ID] = [Property].[PARCEL_ID] " &
                    "Where [PropLocation].[AID] = " & alignID &
                    " Order By [PropLocation].[Station1]"

            ' A keyset cursor is used so RecordCount gives a real count; a forward-only cursor
            ' would report -1 and skip the total.
            rst.Open(SQL, GLOBALDBs, adOpenKeyset, adLockOptimistic)

            ' Fill copies the ADO recordset's rows into a DataTable whose column names are the
            ' aliases from the select list.
            Dim da As New OleDb.OleDbDataAdapter
            Dim dt As New System.Data.DataTable
            da.Fill(dt, rst)

            grdXingProperties.DataSource = dt
            ' The label is cleared first, so an empty result shows no total instead of a stale
            ' one.
            lblXingTLF.Text = ""
            Dim dTotalTLF As Double
            ' With no rows the loop is skipped and the label stays blank. MoveFirst returns to the
            ' first row before summing, which the keyset cursor allows.
            If rst.RecordCount > 0 Then
                rst.MoveFirst()
                Do While rst.EOF = False
                    ' Fields(4) holds TLF as formatted text, and it is converted to Double when
                    ' added. For example, "250.50" adds 250.5.
                    dTotalTLF += rst.Fields(4).Value
                    rst.MoveNext()
                Loop
                ' The Double is converted to text using the current culture, so 370.75 shows as
                ' "370.75" only where the decimal separator is a point.
                lblXingTLF.Text = dTotalTLF
            End If
            rst.Close()
        Catch ex As Exception
            ' The recordset is closed on failure as well, and the error text is shown to the user.
            If rst.State = adStateOpen Then rst.Close()
            MsgBox(ex.Message, vbExclamation, "Property Report")
        End Try
    End Sub

    ''' <summary>
    ''' Binds cbSheet to the sheets of the current alignID and GroupID, with an extra row for all
    ''' sheets. When the query returns no sheets, the lookup keeps whatever data source it had
    ''' before.
    ''' </summary>
    Private Sub loadSheetsNum()
        Dim SQL As String
        Dim rst As New ADODB.Recordset

        Try
            If GLOBALDBs.State = adStateClosed Then GLOBALDBs.Open(DwgDB)

            SQL = "Select [SID],[SheetNo] from [Sheet] where [AID] = " & alignID & " and [GroupID] = " & GroupID

            rst.Open(SQL, GLOBALDBs, adOpenKeyset, adLockOptimistic)

            If rst.RecordCount > 0 Then
                Dim da As New OleDb.OleDbDataAdapter
                Dim dt As New System.Data.DataTable
                ' A column added without a type holds strings, so EditValue is text and is
                ' compared to numbers by loose conversion.
                dt.Columns.Add("SID")
                dt.Columns.Add("SheetNo", GetType(String))
                ' The "All Sheets" row is added before Fill so that it appears first. Its SID of 0
                ' is what cbSheet_EditValueChanged treats as no sheet filter.
                dt.Rows.Add({"0", "All Sheets"})
                ' Fill adds the database rows after the "All Sheets" row, matching columns by the
                ' names SID and SheetNo. Each SID value is therefore stored as text.
                da.Fill(dt, rst)

                cbSheet.Properties.DataSource = dt
                cbSheet.Properties.DisplayMember = "SheetNo"
                ' SID is the value the filter handler receives, and SheetNo is the text the user
                ' sees.
                cbSheet.Properties.ValueMember = "SID"
                cbSheet.Properties.BestFitMode = DevExpress.XtraEditors.Controls.BestFitMode.BestFitResizePopup
            End If
            rst.Close()

        Catch ex As Exception
            If rst.State = adStateOpen Then rst.Close()
            MsgBox(ex.Message, vbExclamation, "Property Report")
        End Try
    End Sub

    ''' <summary>
    ''' Fills cbOwners with every owner in ProjectID, not only those that cross this alignment.
    ''' Choosing an owner with no crossings therefore gives an empty grid and a blank total.
    ''' </summary>
    Private Sub loadOwnerNames()
        Dim SQL As String
        Dim rst As New ADODB.Recordset

        Try
            If GLOBALDBs.State = adStateClosed Then GLOBALDBs.Open(DwgDB)

            ' There is no DISTINCT, so an owner with several parcels appears once per parcel.
            SQL = "Select [OwnerName] from [Property] where [ProjID] = " & ProjectID & " Order by [OwnerName]"

            rst.Open(SQL, GLOBALDBs, adOpenKeyset, adLockOptimistic)

            If rst.RecordCount > 0 Then
                Dim da As New OleDb.OleDbDataAdapter
                Dim dt As New System.Data.DataTable
                dt.Columns.Add("OwnerName")
                ' The "All Owner Names" row is added before Fill so it appears first. Its text
                ' must match the test in cbOwners_EditValueChanged.
                dt.Rows.Add({"All Owner Names"})
                da.Fill(dt, rst)

                cbOwners.Properties.DataSource = dt
                cbOwners.Properties.DisplayMember = "OwnerName"
                ' The value is the name itself, so cbOwners_EditValueChanged filters on the owner
                ' name rather than on an id.
                cbOwners.Properties.ValueMember = "OwnerName"
                cbOwners.Properties.BestFitMode = DevExpress.XtraEditors.Controls.BestFitMode.BestFitResizePopup
            End If
            rst.Close()

        Catch ex As Exception
            ' Unlike the grid loaders, this shows no message, so a failure leaves the owner list
            ' unchanged without notice.
            If rst.State = adStateOpen Then rst.Close()
        End Try
    End Sub

    ''' <summary>
    ''' Fills the second page with the project's parcels that have no PropLocation row at all. It
    ''' shows no total and no error message.
    ''' </summary>
    Private Sub loadNoXingProperties()
        Dim SQL As String
        Dim rst As New ADODB.Recordset

        Try
            ' The grid is unbound before the query, so a failed query leaves it empty.
            grdPropNoXing.DataSource = Nothing
            If GLOBALDBs.State = adStateClosed Then GLOBALDBs.Open(DwgDB)

            ' The subquery takes PropLocation rows from every alignment, so a parcel crossed by
            ' any alignment is left out.
            SQL = "Select [Property].[OwnerName], [Property].[ParcelNo] From [Property] " &
                    "Where [Property].[ProjID] = " & ProjectID &
                    " and [Property].[PARCEL_ID] NOT IN (Select [PropLocation].[PARCEL_ID] from [PropLocation])"

            rst.Open(SQL, GLOBALDBs, adOpenKeyset, adLockOptimistic)

            Dim da As New OleDb.OleDbDataAdapter
            Dim dt As New System.Data.DataTable
            da.Fill(dt, rst)

            grdPropNoXing.DataSource = dt

            rst.Close()
        Catch ex As Exception
            If rst.State = adStateOpen Then rst.Close()
        End Try
    End Sub

    ''' <summary>
    ''' Asks for a target file and hands the crossings grid view, rather than the DataTable, to
    ''' glbU.ExportGridToPDF. Cancelling the dialog exports nothing, and any export error is
    ''' swallowed by the empty Catch.
    ''' </summary>
    Private Sub cmdExportPDFXingProps_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdExportPDFXingProps.Click
        Try
            ' sfd is shared with the Excel export, so every property is set again each time
            ' instead of relying on values left by the last use.
            sfd.Title = "Save Report to PDF"
            sfd.InitialDirectory = Environment.GetFolderPath(Environment.SpecialFolder.Desktop)
            sfd.Filter = "All Files (*.*)|*.*|Excel Files(*.PDF)|*.PDF"
            sfd.OverwritePrompt = True
            sfd.AddExtension = True
            ' FilterIndex is 1-based, so 2 selects the second filter, and AddExtension appends its
            ' extension to a bare file name.
            sfd.FilterIndex = 2
            If sfd.ShowDialog() = DialogResult.OK Then
                glbU.ExportGridToPDF(grdViewXingProperties, sfd.FileName)
            End If
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Follows the same dialog steps as the PDF export, but with the .xls filter, and passes the
    ''' view to glbU.ExportGridToExcel.
    ''' </summary>
    Private Sub cmdExportExcelXingProps_Click(sender As Object, e As EventArgs) Handles cmdExportExcelXingProps.Click
        Try
            sfd.Title = "Save Report to Excel"
            sfd.InitialDirectory = Environment.GetFolderPath(Environment.SpecialFolder.Desktop)
            sfd.Filter = "All Files (*.*)|*.*|Excel Files(*.XLS)|*.xls"
            sfd.OverwritePrompt = True
            sfd.AddExtension = True
            ' With the second filter selected, a bare name such as "report" is saved as
            ' "report.xls".
            sfd.FilterIndex = 2
            If sfd.ShowDialog() = DialogResult.OK Then
                glbU.ExportGridToExcel(grdViewXingProperties, sfd.FileName)
            End If

        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Rebuilds the crossings grid and its total for the chosen sheet. It replaces whatever the
    ''' owner filter showed.
    ''' </summary>
    Private Sub cbSheet_EditValueChanged(sender As Object, e As EventArgs) Handles cbSheet.EditValueChanged
        Dim SQL As String
        Dim rst As New ADODB.Recordset
        Try
            grdXingProperties.DataSource = Nothing
            If GLOBALDBs.State = adStateClosed Then GLOBALDBs.Open(DwgDB)

            ' "0" is the SID of the "All Sheets" row added in loadSheetsNum, so this branch lists
            ' every crossing on the alignment.
            If cbSheet.EditValue = 0 Then
                SQL = "Select [Property].[OwnerName] as [OwnerName], [Property].[ParcelNo] as [ParcelNo], " &
                        "format([PropLocation].[Station1], '0.00') as [EntryStation], format([PropLocation].[Station2], '0.00') as [ExitStation], " &
                        "format([PropLocation].[Station2] - [PropLocation].[Station1], '0.00') as [TLF], format([PropLocation].[Roddage], '0.00') as [Roddage] " &
                        "From [PropLocation] INNER JOIN [Property] ON [PropLocation].[PARCEL_ID] = [Property].[PARCEL_ID] " &
                        "Where [PropLocation].[AID] = " & alignID &
                        " Order By [PropLocation].[Station1]"

            Else
                ' A specific sheet was chosen: its station range is read from Sheet, scoped by
                ' GroupID as well as SID.
                Dim rst2 As New ADODB.Recordset
                Dim SQL2 As String
                Dim dSheetStartSTA As Double
                Dim dSheetEndSTA As Double
                ' EditValue is text, so CLng converts it to a number before it goes into the SQL.
                SQL2 = "Select [Beg_Sta], [End_Sta] from [Sheet] Where [GroupID] = " & GroupID & " and [SID] = " & CLng(cbSheet.EditValue)
                rst2.Open(SQL2, GLOBALDBs, adOpenKeyset, adLockOptimistic)
                If rst2.RecordCount > 0 Then
                    dSheetStartSTA = rst2.Fields(0).Value
                    dSheetEndSTA = rst2.Fields(1).Value
                Else
                    ' -1 is the initial EditValue from the designer, so the message appears only
                    ' for a real selection.
                    If cbSheet.EditValue > -1 Then
                        MsgBox("No Sheet Found.", vbInformation, "Property Report")
                        rst2.Close()
                        Exit Sub
                    End If
                End If
                rst2.Close()
                ' The four OR groups together keep any crossing that overlaps the sheet range. For
                ' a sheet from 100 to 200: 120–180 matches the first group, 50–150 the second,
                ' 150–250 the third and 50–250 the fourth, while 250–300 matches none. Invariant
                ' culture keeps a point as the decimal separator in the SQL, for example 1234.5
                ' rather than 1234,5, whatever the Windows locale.
                SQL = "Select [Property].[OwnerName] as [OwnerName], [Property].[ParcelNo] as [ParcelNo], " &
                        "format([PropLocation].[Station1], '0.00') as [EntryStation], format([PropLocation].[Station2], '0.00') as [ExitStation], " &
                        "format([PropLocation].[Station2] - [PropLocation].[Station1], '0.00') as [TLF], format([PropLocation].[Roddage], '0.00') as [Roddage] " &
                                "From [PropLocation] INNER JOIN [Property] ON [PropLocation].[PARCEL_ID] = [Property].[PARCEL_ID] " &
                                "Where [PropLocation].[AID] = " & alignID & " and (([PropLocation].[Station1] >= " & dSheetStartSTA.ToString(System.Globalization.CultureInfo.InvariantCulture) & " and [PropLocation].[Station2] <= " & dSheetEndSTA.ToString(System.Globalization.CultureInfo.InvariantCulture) & ") " &
                                "or ([PropLocation].[Station2] >= " & dSheetStartSTA.ToString(System.Globalization.CultureInfo.InvariantCulture) & " and [PropLocation].[Station2] <= " & dSheetEndSTA.ToString(System.Globalization.CultureInfo.InvariantCulture) & ") " &
                                "or ([PropLocation].[Station1] >= " & dSheetStartSTA.ToString(System.Globalization.CultureInfo.InvariantCulture) & " and [PropLocation].[Station1] <= " & dSheetEndSTA.ToString(System.Globalization.CultureInfo.InvariantCulture) & ") " &
                                "or ([PropLocation].[Station1] <= " & dSheetStartSTA.ToString(System.Globalization.CultureInfo.InvariantCulture) & " and [PropLocation].[Station2] >= " & dSheetEndSTA.ToString(System.Globalization.CultureInfo.InvariantCulture) & ")) " &
                                "Order By [PropLocation].[Station1]"

            End If

            ' The result is then filled and totalled exactly as in loadXingProperties.
            rst.Open(SQL, GLOBALDBs, adOpenKeyset, adLockOptimistic)

            Dim da As New OleDb.OleDbDataAdapter
            Dim dt As New System.Data.DataTable
            da.Fill(dt, rst)

            grdXingProperties.DataSource = dt
            ' Fields(4) is TLF by its position in the select list, so reordering the columns
            ' changes what gets summed. Each formatted value is converted back to Double here,
            ' e.g. 250.50 + 120.25 gives 370.75.
            lblXingTLF.Text = ""
            Dim dTotalTLF As Double
            If rst.RecordCount > 0 Then
                rst.MoveFirst()
                Do While rst.EOF = False
                    dTotalTLF += rst.Fields(4).Value
                    rst.MoveNext()
                Loop
                lblXingTLF.Text = dTotalTLF
            End If
            rst.Close()
        Catch ex As Exception
            If rst.State = adStateOpen Then rst.Close()
            MsgBox(ex.Message, vbExclamation, "Property Report")
        End Try
    End Sub

    ''' <summary>
    ''' Rebuilds the crossings grid and its total for one owner name, or for all owners, on the
    ''' current alignID.
    ''' </summary>
    Private Sub cbOwners_EditValueChanged(sender As Object, e As EventArgs) Handles cbOwners.EditValueChanged
        Dim SQL As String
        Dim rst As New ADODB.Recordset
        Try
            grdXingProperties.DataSource = Nothing
            If GLOBALDBs.State = adStateClosed Then GLOBALDBs.Open(DwgDB)

            ' The sheet and owner filters each run their own query, so choosing one replaces the
            ' grid without applying the other.
            If cbOwners.EditValue = "All Owner Names" Then
                SQL = "Select [Property].[OwnerName] as [OwnerName], [Property].[ParcelNo] as [ParcelNo], " &
                        "format([PropLocation].[Station1], '0.00') as [EntryStation], format([PropLocation].[Station2], '0.00') as [ExitStation], " &
                        "format([PropLocation].[Station2] - [PropLocation].[Station1], '0.00') as [TLF], format([PropLocation].[Roddage], '0.00') as [Roddage] " &
                        "From [PropLocation] INNER JOIN [Property] ON [PropLocation].[PARCEL_ID] = [Property].[PARCEL_ID] " &
                        "Where [PropLocation].[AID] = " & alignID &
                        " Order By [PropLocation].[Station1]"

            Else
                ' Doubling each quote keeps the SQL string literal intact: A'B becomes 'A''B'.
                ' Appending "" turns a Nothing EditValue into an empty string.
                SQL = "Select [Property].[OwnerName] as [OwnerName], [Property].[ParcelNo] as [ParcelNo], " &
                        "format([PropLocation].[Station1], '0.00') as [EntryStation], format([PropLocation].[Station2], '0.00') as [ExitStation], " &
                        "format([PropLocation].[Station2] - [PropLocation].[Station1], '0.00') as [TLF], format([PropLocation].[Roddage], '0.00') as [Roddage] " &
                        "From [PropLocation] INNER JOIN [Property] ON [PropLocation].[PARCEL_ID] = [Property].[PARCEL_ID] " &
                        "Where [Property].[OwnerName] = '" & Replace(cbOwners.EditValue & "", "'", "''") & "' and [PropLocation].[AID] = " & alignID &
                        " Order By [PropLocation].[Station1]"

            End If

            rst.Open(SQL, GLOBALDBs, adOpenKeyset, adLockOptimistic)

            Dim da As New OleDb.OleDbDataAdapter
            Dim dt As New System.Data.DataTable
            da.Fill(dt, rst)

            grdXingProperties.DataSource = dt
            lblXingTLF.Text = ""
            Dim dTotalTLF As Double
            If rst.RecordCount > 0 Then
                rst.MoveFirst()
                Do While rst.EOF = False
                    dTotalTLF += rst.Fields(4).Value
                    rst.MoveNext()
                Loop
                lblXingTLF.Text = dTotalTLF
            End If
            rst.Close()
        Catch ex As Exception
            ' Errors here close the recordset but show no message, so the grid is left unbound.
            If rst.State = adStateOpen Then rst.Close()
        End Try
    End Sub

    ''' <summary>
    ''' Reloads the newly selected page each time it is shown. Returning to the crossings page
    ''' therefore resets the grid to the unfiltered list and rebinds the sheet list, while the owner
    ''' list stays as loaded at startup.
    ''' </summary>
    Private Sub navPropReports_SelectedPageChanged(sender As Object, e As SelectedPageChangedEventArgs) Handles navPropReports.SelectedPageChanged
        Try
            If navPropReports.SelectedPage.Caption = "Property Crossings" Then
                loadXingProperties()
                loadSheetsNum()
            ElseIf navPropReports.SelectedPage.Caption = "Property with No Crossings" Then
                loadNoXingProperties()
            End If
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Closes the shared connection and shows MainForm again, if one was set.
    ''' </summary>
    Private Sub PropertyReports_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed

        ' The connection is shared, and any later loader reopens it when it finds it closed.
        If GLOBALDBs.State = adStateOpen Then GLOBALDBs.Close()

        ' MainForm is typed Object, so Show is resolved late at run time.
        If Not IsNothing(MainForm) Then
            MainForm.show()
        End If

    End Sub

End Class
