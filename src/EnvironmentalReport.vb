' A form that reports environmental features from the Wetlands and WetLocation tables on two
' navigation pages. One page lists the features the current alignment crosses, with their entry
' and exit stations and a summed crossing length. The other lists project features with no
' crossing at all. The load and page-change handlers pick a loader by the selected page's caption.
' The crossings page also fills a sheet picker, and choosing a sheet re-queries the grid for that
' sheet's station range. All queries share the globalDbs ADO connection, which is opened on demand
' from DwgDB and closed when the form closes, and each recordset is copied into a DataTable for
' grid binding.
Imports ADODB
Imports System.Data.OleDb
Imports System.Globalization
Imports DevExpress.XtraEditors

Public Class EnvironmentalReport
    ''' <summary>
    ''' Untyped, so it is late-bound; if it is set, the form is shown again when this form closes.
    ''' </summary>
    Public MainForm
    Private glbU As New glbUtils
    Private Sub EnvironmentalReport_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Call TORRAVIO_Form_support.SetFormTransparentcy(Me)
        ' Exceptions are swallowed here; loadXingEnts reports its own errors, while loadSheetsNum
        ' and loadNoXingEnts ignore them.
        Try
            ' The captions must match the page captions exactly; any other page loads nothing.
            If navEntReports.SelectedPage.Caption = "Environmental Crossings" Then
                loadXingEnts()
                loadSheetsNum()
            ElseIf navEntReports.SelectedPage.Caption = "Environmental with No Crossings" Then
                loadNoXingEnts()
            End If

        Catch ex As Exception
        End Try
    End Sub

    Private Sub loadXingEnts()
        Dim rec As New ADODB.Recordset
        Dim da As OleDbDataAdapter
        Dim dt As DataTable
        Dim qrystr As String
        Dim TotTLF As Double
        Try
            grdXingEnts.DataSource = Nothing
            ' State 0 is adStateClosed; the connection is opened only when closed, so repeated
            ' loads reuse it, and it reopens after FormClosed has shut it.
            If globalDbs.State = 0 Then globalDbs.Open(DwgDB)
            ' TLF is computed in SQL as Station2 minus Station1 and formatted as text, e.g.
            ' stations 105.5 and 120 give "14.50"; alignID is concatenated directly into the
            ' statement.
            qrystr = "Select [Wetlands].[Name] as [EnvironmentalName], [Wetlands].[WETLANDID] as [EnvironmentalID], format([WetLocation].[Station1], '0.00') as [EntryStation], " & _
                     "format([WetLocation].[Station2], '0.00') as [ExitStation], format([WetLocation].[Station2] - [WetLocation].[Station1], '0.00') as [TLF] " & _
                     "From [WetLocation] INNER JOIN [WetLands] ON [WetLocation].[WETLANDID] = [Wetlands].[WETLANDID] " & _
                     "Where [WetLocation].[AID] = " & alignID & " Order By [Wetlands].[Name]"
            ' A keyset cursor is needed because a forward-only cursor reports RecordCount as -1,
            ' and the total below also requires MoveFirst.
            rec.Open(qrystr, globalDbs, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockOptimistic)
            da = New OleDbDataAdapter
            dt = New DataTable
            ' The grid is bound to the DataTable copy, while the total below is read by walking
            ' the recordset itself.
            da.Fill(dt, rec)
            grdXingEnts.DataSource = dt
            lblXingTLF.Text = ""
            If rec.RecordCount > 0 Then
                rec.MoveFirst()
                Do Until rec.EOF
                    ' Fields(4) is the formatted TLF string and is converted implicitly to Double,
                    ' e.g. "14.50" plus "3.25" totals 17.75.
                    TotTLF += rec.Fields(4).Value
                    rec.MoveNext()
                Loop
                ' The label stays empty when the alignment has no crossings.
                lblXingTLF.Text = TotTLF
            End If
            rec.Close()
        Catch ex As Exception
            ' The recordset is closed only if open, so the handler does not raise a second error.
            If rec.State = ObjectStateEnum.adStateOpen Then rec.Close()
            MsgBox(ex.Message, MsgBoxStyle.Critical, "Environmental Report")
        End Try
    End Sub
    Private Sub loadSheetsNum()
        Dim rec1 As New ADODB.Recordset
        Dim qrystr As String
        Try
            If globalDbs.State = 0 Then globalDbs.Open(DwgDB)
            ' Only sheets for the current alignment and group are loaded.
            qrystr = "Select [SID],[SheetNo] from [Sheet] where [AID] = " & alignID & " and [GroupID] = " & GroupID
            rec1.Open(qrystr, globalDbs, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockOptimistic)
            ' With no sheets, the picker keeps whatever data source it already had.
            If rec1.RecordCount > 0 Then
                Dim Sheets As OleDbDataAdapter
                Dim dt As New DataTable
                ' SID is left with the default String type; the "0"/"All Sheets" row is added
                ' first, so choosing it yields EditValue 0, which cbSheet_EditValueChanged treats
                ' as no sheet filter.
                dt.Columns.Add("SID")
                dt.Columns.Add("SheetNo", GetType(String))
                dt.Rows.Add("0", "All Sheets")
                Sheets = New OleDbDataAdapter
                ' Fill appends the sheet rows after the All Sheets row, matching columns by name.
                Sheets.Fill(dt, rec1)
                cbSheet.Properties.DataSource = dt
                cbSheet.Properties.DisplayMember = "SheetNo"
                cbSheet.Properties.ValueMember = "SID"
                cbSheet.Properties.BestFitMode = DevExpress.XtraEditors.Controls.BestFitMode.BestFitResizePopup
            End If
            rec1.Close()
        Catch ex As Exception

        End Try
    End Sub
    Private Sub loadNoXingEnts()
        Dim rec As New ADODB.Recordset
        Dim da As OleDbDataAdapter
        Dim dt As DataTable
        Dim qrystr As String
        Try
            grdEntNoXing.DataSource = Nothing
            If globalDbs.State = 0 Then globalDbs.Open(DwgDB)
            ' A feature is excluded if it appears in any WetLocation row, whatever the alignment,
            ' so this page is not limited to alignID.
            qrystr = "Select [Wetlands].[WETLANDID] as [EnvironmentalID], [Wetlands].[Name] as [EnvironmentalName] " & _
                     "From [Wetlands] " & _
                     "Where [Wetlands].[ProjID] = " & ProjectID & " and [Wetlands].[WETLANDID] NOt In " & _
                     "(Select [WetLocation].[WETLANDID] from [WetLocation])"

            rec.Open(qrystr, globalDbs, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockOptimistic)
            da = New OleDbDataAdapter
            dt = New DataTable
            da.Fill(dt, rec)
            grdEntNoXing.DataSource = dt
            rec.Close()
        Catch ex As Exception

        End Try
    End Sub

    Private Sub cmdExportPDFXingEnts_Click(sender As Object, e As EventArgs) Handles cmdExportPDFXingEnts.Click
        Try
            sfd.Title = "Save Report to PDF"
            sfd.InitialDirectory = Environment.GetFolderPath(Environment.SpecialFolder.Desktop)
            sfd.Filter = "All Files (*.*)|*.*|Excel Files(*.PDF)|*.PDF"
            sfd.OverwritePrompt = True
            sfd.AddExtension = True
            ' FilterIndex is one-based, so 2 preselects the *.PDF filter rather than All Files.
            sfd.FilterIndex = 2
            If sfd.ShowDialog() <> DialogResult.OK Then Exit Sub
            glbU.ExportGridToPDF(grdViewXingEnts, sfd.FileName)
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Critical, "Environmental Report")
        End Try
    End Sub

    ''' <summary>
    ''' Mirrors the PDF export, but writes the same crossings grid view through
    ''' glbU.ExportGridToExcel.
    ''' </summary>
    Private Sub cmdExportExcelXingEnts_Click(sender As Object, e As EventArgs) Handles cmdExportExcelXingEnts.Click
        Try
            sfd.Title = "Save Report to Excel"
            sfd.InitialDirectory = Environment.GetFolderPath(Environment.SpecialFolder.Desktop)
            sfd.Filter = "All Files (*.*)|*.*|Excel Files(*.XLS)|*.xls"
            sfd.OverwritePrompt = True
            sfd.AddExtension = True
            sfd.FilterIndex = 2
            If sfd.ShowDialog() <> DialogResult.OK Then Exit Sub
            glbU.ExportGridToExcel(grdViewXingEnts, sfd.FileName())
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Critical, "Environmental Report")
        End Try
    End Sub

    Private Sub cbSheet_EditValueChanged(sender As Object, e As EventArgs) Handles cbSheet.EditValueChanged
        Dim rec As New ADODB.Recordset
        Dim da As OleDbDataAdapter
        Dim dt As DataTable
        Dim qrystr As String
        Dim TotTLF, BegStation, EndStation As Double
        Dim rec1 As New ADODB.Recordset
        Try
            grdXingEnts.DataSource = Nothing
            If globalDbs.State = 0 Then globalDbs.Open(DwgDB)
            ' EditValue 0 is the All Sheets row; the query is then the same as loadXingEnts but
            ' ordered by Station1 instead of by name.
            If cbSheet.EditValue = 0 Then
                qrystr = "Select [Wetlands].[Name] as [EnvironmentalName], [Wetlands].[WETLANDID] as [EnvironmentalID], format([WetLocation].[Station1], '0.00') as [EntryStation], " & _
                     "format([WetLocation].[Station2], '0.00') as [ExitStation], format([WetLocation].[Station2] - [WetLocation].[Station1], '0.00') as [TLF] " & _
                     "From [WetLocation] INNER JOIN [Wetlands] ON [WetLocation].[WETLANDID] = [Wetlands].[WETLANDID] " & _
                     "Where [WetLocation].[AID] = " & alignID & " Order By [WetLocation].[Station1]"
            Else
                ' The selected sheet's Beg_Sta and End_Sta become the station window for the
                ' crossing query.
                Dim qrystr1 As String = "Select [Beg_Sta], [End_Sta] from [Sheet] Where [GroupID] = " & GroupID & " and [SID] = " & cbSheet.EditValue
                rec1.Open(qrystr1, globalDbs, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockOptimistic)
                If rec1.RecordCount > 0 Then
                    BegStation = rec1.Fields(0).Value
                    EndStation = rec1.Fields(1).Value
                Else
                    ' When no sheet row matches and the value is above -1, the grid is left empty
                    ' and the method exits; otherwise it continues with a window of 0 to 0.
                    If cbSheet.EditValue > -1 Then
                        MsgBox("No Sheet Found.", MsgBoxStyle.Information, "Property Report")
                        rec1.Close()
                        Exit Sub
                    End If
                End If
                rec1.Close()
                ' The four OR'd tests keep crossings that lie inside, exit inside, enter inside,
                ' or span the sheet. For sheet 100–200 they keep 90–150, 150–250, 120–180 and
                ' 50–300, and drop 210–260. Invariant culture keeps a decimal point in the SQL
                ' text.
                qrystr = "Select [Wetlands].[Name] as [EnvironmentalName], [Wetlands].[WETLANDID] as [EnvironmentalID], format([WetLocation].[Station1], '0.00') as [EntryStation], " & _
                "format([WetLocation].[Station2], '0.00') as [ExitStation], format([WetLocation].[Station2] - [WetLocation].[Station1], '0.00') as [TLF] " & _
                "From [WetLocation] INNER JOIN [Wetlands] ON [WetLocation].[WETLANDID] = [Wetlands].[WETLANDID] " & _
                "Where [WetLocation].[AID] = " & alignID & " and (([WetLocation].[Station1] >= " & BegStation.ToString(CultureInfo.InvariantCulture) & " and [WetLocation].[Station2] <= " & EndStation.ToString(CultureInfo.InvariantCulture) & ") or " & _
                "([WetLocation].[Station2] >= " & BegStation.ToString(CultureInfo.InvariantCulture) & " and [WetLocation].[Station2] <= " & EndStation.ToString(CultureInfo.InvariantCulture) & ") or ([WetLocation].[Station1] >= " & BegStation.ToString(CultureInfo.InvariantCulture) & " and [WetLocation].[Station1] <= " & EndStation.ToString(CultureInfo.InvariantCulture) & ") or " & _
                "([WetLocation].[Station1] <= " & BegStation.ToString(CultureInfo.InvariantCulture) & " and [WetLocation].[Station2] >= " & EndStation.ToString(CultureInfo.InvariantCulture) & ")) Order By [WetLocation].[Station1]"
            End If
            ' From here the steps repeat loadXingEnts: fill the grid, then total TLF from the
            ' recordset.
            rec.Open(qrystr, globalDbs, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockOptimistic)
            da = New OleDbDataAdapter
            dt = New DataTable
            da.Fill(dt, rec)
            grdXingEnts.DataSource = dt
            lblXingTLF.Text = ""
            If rec.RecordCount > 0 Then
                rec.MoveFirst()
                Do Until rec.EOF
                    TotTLF += rec.Fields(4).Value
                    rec.MoveNext()
                Loop
                lblXingTLF.Text = TotTLF
            End If
            rec.Close()
        Catch ex As Exception
            ' Either recordset may still be open depending on where the failure happened, so both
            ' are checked.
            If rec1.State = ObjectStateEnum.adStateOpen Then rec1.Close()
            If rec.State = ObjectStateEnum.adStateOpen Then rec.Close()
            MsgBox(ex.Message, MsgBoxStyle.Critical, "Environmental Report")
        End Try
    End Sub

    ''' <summary>
    ''' Uses the same caption dispatch as Load, so switching pages always reloads fresh data.
    ''' </summary>
    Private Sub navEntReports_SelectedPageChanged(sender As Object, e As DevExpress.XtraBars.Navigation.SelectedPageChangedEventArgs) Handles navEntReports.SelectedPageChanged
        Try
            If navEntReports.SelectedPage.Caption = "Environmental Crossings" Then
                loadXingEnts()
                loadSheetsNum()
            ElseIf navEntReports.SelectedPage.Caption = "Environmental with No Crossings" Then
                loadNoXingEnts()
            End If

        Catch ex As Exception
        End Try
    End Sub

    Private Sub EnvironmentalReports_FormClosed(sender As Object, e As FormClosedEventArgs) Handles Me.FormClosed
        ' State 1 is adStateOpen; closing the shared connection here relies on other code
        ' reopening it on demand.
        If globalDbs.State = 1 Then
            globalDbs.Close()
        End If
        ' This call is late-bound and is made only when a main form was supplied.
        If IsNothing(MainForm) = False Then
            MainForm.show()
        End If
    End Sub

End Class
