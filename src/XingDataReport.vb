' Builds a report of Type 1, 2 and 3 point rows for the current alignment. Rows are read from the
' drawing database through ADODB recordsets, copied into DataTables, shown in a DevExpress grid,
' and exported to PDF or Excel. On load it fills the project and centerline labels, the full grid,
' and a layer list headed by an "All Xing Layers" row. Picking a layer reloads the grid and fills
' both station pickers from EQStation values; picking a To station then narrows the grid to that
' EQStation range. The form shares the globalDbs connection with its callers, closes it on exit
' and shows MainForm again.
Imports System.ComponentModel
Imports ADODB
Imports ADODB.CursorTypeEnum
Imports ADODB.LockTypeEnum
Imports ADODB.ObjectStateEnum
Imports DevExpress.XtraEditors
Imports DevExpress.XtraEditors.Repository
Imports DevExpress.XtraGrid
Imports System.Data.OleDb
Imports System.Drawing.Printing
Imports DevExpress.XtraEditors.Filtering.Templates
Imports DevExpress.XtraBars.Helpers

Public Class XingDataReport
    ''' <summary>
    ''' Typed as Object, so the Show call made on close is late bound; when it is Nothing, closing
    ''' shows no other form.
    ''' </summary>
    Public MainForm As Object
    Private glbU As New glbUtils
    ''' <summary>
    ''' Starts True so the To Station handler does nothing while the form loads. The layer handler
    ''' sets it True again while it resets both station pickers, so that reset does not run a range
    ''' query.
    ''' </summary>
    Private bFormload As Boolean = True
    ''' <summary>
    ''' Each loader has its own Try, so a failure in one leaves its control empty and the next
    ''' loader still runs.
    ''' </summary>
    Private Sub XingDataReport_Load(sender As Object, e As EventArgs) Handles Me.Load
        Call BSD_Form_support.SetFormTransparentcy(Me)

        Try
            loadProject()
            loadCenterline()
            loadXingDataTable()
            loadXingLayerList()
        Catch ex As Exception

        End Try
    End Sub
    Private Sub loadProject()
        Dim rsPro As Recordset = New Recordset
        Dim sqlStr As String
        Try
            lblProject.Text = ""
            ' Reopened on demand because FormClosed closes this shared connection.
            If globalDbs.State = adStateClosed Then globalDbs.Open(Skyline_Globals.DwgDB)
            ' ProjectID is joined in as a bare numeric literal, with no quotes.
            sqlStr = "Select [Description] from [Project] Where [ProjID] = " & ProjectID
            rsPro.Open(sqlStr, globalDbs, adOpenKeyset, adLockOptimistic)
            ' The label is filled only when exactly one row matches. Zero or several matches leave
            ' it blank; the keyset cursor gives a real RecordCount for this test.
            If rsPro.RecordCount = 1 Then lblProject.Text = rsPro.Fields(0).Value.ToString
            rsPro.Close()

        Catch ex As Exception

        End Try
    End Sub
    Private Sub loadCenterline()
        Dim rsAl As Recordset = New Recordset
        Dim sqlStr As String
        Try
            lblCenterline.Text = ""
            If globalDbs.State = adStateClosed Then globalDbs.Open(Skyline_Globals.DwgDB)
            ' alignID also drives every point query below, so this label and the grid always
            ' describe the same alignment.
            sqlStr = "Select [Description] from [Alignment] Where [AID] = " & alignID
            rsAl.Open(sqlStr, globalDbs, adOpenKeyset, adLockOptimistic)
            If rsAl.RecordCount = 1 Then lblCenterline.Text = rsAl.Fields(0).Value.ToString
            rsAl.Close()

        Catch ex As Exception

        End Try
    End Sub
    Private Sub loadXingDataTable()
        Dim rs As Recordset = New Recordset
        Dim sqlStr As String
        Dim adp As OleDbDataAdapter
        Dim dtb As DataTable

        Try
            grdXingData.DataSource = Nothing
            If globalDbs.State = adStateClosed Then globalDbs.Open(Skyline_Globals.DwgDB)

            ' Code is aliased to Layer so the grid column and the layer combo's field share one
            ' name. Rows are limited to Types 1 to 3 and sorted by Station.
            sqlStr = "Select [X], [Y], [Z], [Station], [Offset], [Desc], [Type], [EQStation], [SlopeStation], [Code] as [Layer], [Lat], [Long] from [Point] where " & _
                        "([Type] = 1 or [Type] = 2 or [Type] = 3) and [AID] = " & alignID & " Order by Station"
            rs.Open(sqlStr, globalDbs, adOpenKeyset, adLockOptimistic)

            adp = New OleDbDataAdapter
            dtb = New DataTable
            ' This Fill overload copies the open ADODB recordset's rows into the DataTable and
            ' needs no OleDb connection.
            adp.Fill(dtb, rs)
            grdXingData.DataSource = dtb
            grdXingData.Refresh()
            rs.Close()
        Catch ex As Exception

        End Try
    End Sub
    Private Sub loadXingLayerList()
        Dim rs As Recordset = New Recordset
        Dim sqlStr As String
        Dim adp As OleDbDataAdapter
        Dim dtb As DataTable
        Try
            If globalDbs.State = adStateClosed Then globalDbs.Open(Skyline_Globals.DwgDB)

            sqlStr = "Select Distinct [Code] as [Layer] from [Point] Where ([Type] = 1 or [Type] = 2 or [Type] = 3) and [AID] = " & alignID
            rs.Open(sqlStr, globalDbs, adOpenKeyset, adLockOptimistic)

            ' With no matching points the combo gets no data source, so no layer can be picked.
            If rs.RecordCount > 0 Then
                adp = New OleDbDataAdapter
                dtb = New DataTable
                ' The Layer column and the "All Xing Layers" row are added before Fill so that row
                ' comes first. For codes A and B the list becomes All Xing Layers, A, B.
                dtb.Columns.Add("Layer")
                dtb.Rows.Add(New Object() {"All Xing Layers"})
                adp.Fill(dtb, rs)
                cbLayer.Properties.DataSource = dtb
                cbLayer.Properties.DisplayMember = "Layer"
                ' Display and value are both Layer, so EditValue is the code string, or the "All
                ' Xing Layers" text that later handlers test for.
                cbLayer.Properties.ValueMember = "Layer"
                cbLayer.Properties.BestFitMode = DevExpress.XtraEditors.Controls.BestFitMode.BestFitResizePopup
            End If

            rs.Close()
        Catch ex As Exception

        End Try
    End Sub

    Private Sub cmdExportPDFCodes_Click(sender As Object, e As EventArgs) Handles cmdExportPDFCodes.Click
        Try
            With sfd
                sfd.Title = "Save Report to PDF"
                sfd.InitialDirectory = System.Environment.GetFolderPath(Environment.SpecialFolder.Desktop)
                sfd.Filter = "All Files (*.*)|*.*|Excel Files(*.PDF)|*.PDF"
                sfd.OverwritePrompt = True
                sfd.AddExtension = True
                ' FilterIndex is 1-based, so 2 selects the PDF entry. AddExtension then appends
                ' .PDF when the user types a name without one.
                sfd.FilterIndex = 2
                If sfd.ShowDialog() <> DialogResult.OK Then Exit Sub
            End With

            glbU.ExportGridToPDF(grdViewXingData, sfd.FileName)
        Catch ex As Exception
            ' Unlike the loaders, export errors are reported to the user.
            MsgBox(ex.Message, vbExclamation, "Survey Data Report")
        End Try
    End Sub
    Private Sub cmdExportExcelCodes_Click(sender As Object, e As EventArgs) Handles cmdExportExcelCodes.Click
        Try
            With sfd
                sfd.Title = "Save Report to Excel"
                sfd.InitialDirectory = System.Environment.GetFolderPath(Environment.SpecialFolder.Desktop)
                sfd.Filter = "All Files (*.*)|*.*|Excel Files(*.XLS)|*.xls"
                sfd.OverwritePrompt = True
                sfd.AddExtension = True
                ' Selects the .xls entry, mirroring the PDF export.
                sfd.FilterIndex = 2
                If sfd.ShowDialog() <> DialogResult.OK Then Exit Sub
            End With

            glbU.ExportGridToExcel(grdViewXingData, sfd.FileName)
        Catch ex As Exception
            MsgBox(ex.Message, vbExclamation, "Survey Data Report")
        End Try
    End Sub
    Private Sub cbLayer_EditValueChanged(sender As Object, e As EventArgs) Handles cbLayer.EditValueChanged
        Dim sqlStr As String
        Dim rs As New Recordset
        Dim adp As OleDbDataAdapter
        Dim dtb As DataTable
        Dim xlayer As String
        Try
            ' Columns are cleared and the source detached so the view builds its columns from the
            ' new table.
            grdViewXingData.Columns.Clear()
            grdXingData.DataSource = Nothing
            If globalDbs.State = adStateClosed Then globalDbs.Open(Skyline_Globals.DwgDB)

            ' No selection, DBNull or the "All Xing Layers" row all fall back to every Type 1 to 3
            ' point. The single-layer query filters only by Code and AID, not by Type.
            If IsNothing(cbLayer.EditValue) OrElse IsDBNull(cbLayer.EditValue) OrElse cbLayer.EditValue = "All Xing Layers" Then
                sqlStr = "Select [X], [Y], [Z], [Station], [Offset], [Desc], [Type], [EQStation], [SlopeStation], [Code] as [Layer], [Lat], [Long] from [Point] where " & _
                            "([Type] = 1 or [Type] = 2 or [Type] = 3) and [AID] = " & alignID & " Order by Station"
            Else
                ' Single quotes are doubled so the code stays inside the SQL string literal, for
                ' example A'1 becomes A''1.
                xlayer = cbLayer.EditValue.ToString.Replace("'", "''")
                sqlStr = "Select [X], [Y], [Z], [Station], [Offset], [Desc], [Type], [EQStation], [SlopeStation], [Code] as [Layer], [Lat], [Long] from [Point] where " & _
                            "[Code] = '" & xlayer & "' and [AID] = " & alignID & " Order by Station"
            End If
            rs.Open(sqlStr, globalDbs, adOpenKeyset, adLockOptimistic)

            adp = New OleDbDataAdapter
            dtb = New DataTable
            adp.Fill(dtb, rs)
            grdXingData.DataSource = dtb
            rs.Close()

            bFormload = True
            ' The pickers are enabled only after a layer or the "All Xing Layers" row is chosen.
            If Not IsNothing(cbLayer.EditValue) AndAlso Not IsDBNull(cbLayer.EditValue) Then
                LoadXingStations()
                cbFromStation.Enabled = True
                cbToStation.Enabled = True
                ' -1 marks "no station chosen"; the To Station handler refuses to run while From
                ' is below zero.
                cbFromStation.EditValue = -1
                cbToStation.EditValue = -1
            Else
                cbFromStation.Enabled = False
                cbToStation.Enabled = False
                cbFromStation.EditValue = -1
                cbToStation.EditValue = -1
            End If

            ' This flag is cleared at the end of each layer change. Until then the To Station
            ' handler returns at once.
            bFormload = False

        Catch ex As Exception

        End Try
    End Sub
    Private Sub LoadXingStations()
        Dim sqlStr As String
        Dim rs As New Recordset
        Dim adp As OleDbDataAdapter
        Dim dtb As DataTable
        Dim xlayer As String

        Try
            cbFromStation.Properties.DataSource = Nothing
            cbToStation.Properties.DataSource = Nothing
            If globalDbs.State = adStateClosed Then globalDbs.Open(Skyline_Globals.DwgDB)
            ' Reached only after the caller's null check, so EditValue is a code or the "All Xing
            ' Layers" text.
            If cbLayer.EditValue = "All Xing Layers" Then
                sqlStr = "Select [EQStation] as [Station] from [Point] where " & _
                            "([Type] = 1 or [Type] = 2 or [Type] = 3) and [AID] = " & alignID & " Order by EQStation"
            Else
                xlayer = cbLayer.EditValue.ToString.Replace("'", "''")
                sqlStr = "Select [EQStation] as [Station] from [Point] where " & _
                            "[Code] = '" & xlayer & "' and [AID] = " & alignID & " Order by EQStation"
            End If
            rs.Open(sqlStr, globalDbs, adOpenKeyset, adLockOptimistic)

            adp = New OleDbDataAdapter
            dtb = New DataTable
            adp.Fill(dtb, rs)
            ' Both pickers share one DataTable of EQStation values sorted ascending, so they list
            ' the same stations.
            cbFromStation.Properties.DataSource = dtb
            cbToStation.Properties.DataSource = dtb
            cbFromStation.Properties.DisplayMember = "Station"
            cbFromStation.Properties.ValueMember = "Station"
            cbToStation.Properties.DisplayMember = "Station"
            cbToStation.Properties.ValueMember = "Station"
            rs.Close()
        Catch ex As Exception

        End Try
    End Sub
    Private Sub cbToStation_EditValueChanged(sender As Object, e As EventArgs) Handles cbToStation.EditValueChanged
        Dim sqlStr As String
        Dim rs As New Recordset
        Dim adp As OleDbDataAdapter
        Dim dtb As DataTable
        Dim xlayer As String

        Try
            ' Skips the resets made during load and during a layer change.
            If bFormload Then Exit Sub
            If cbFromStation.EditValue < 0 Then
                MsgBox("Please Select From Station first.", vbInformation, "Survey Data Report")
                Exit Sub
            End If
            ' The To text is compared with the From value, and equal or lower values are rejected.
            ' From 100 and To 100 shows the message and runs no query.
            If CDbl(cbToStation.Text) <= CDbl(cbFromStation.EditValue) Then
                MsgBox("To Station Value need to be larger than From Station Value.", vbInformation, "Survey Data Report")
                Exit Sub
            End If
            If cbLayer.EditValue = "All Xing Layers" Then
                ' Both bounds are inclusive and are written with the invariant culture so the SQL
                ' always uses a dot, for example 1234.5 rather than 1234,5. This handler does not
                ' reopen globalDbs, unlike the loaders.
                sqlStr = "Select [X], [Y], [Z], [Station], [Offset], [Desc], [Type], [EQStation], [SlopeStation], [Code] as [Layer], [Lat], [Long] from [Point] where " & _
                            "([Type] = 1 or [Type] = 2 or [Type] = 3) and [AID] = " & alignID & " and ([EQStation] >= " & CDbl(cbFromStation.Text).ToString(System.Globalization.CultureInfo.InvariantCulture) & _
                            " and [EQStation] <= " & CDbl(cbToStation.Text).ToString(System.Globalization.CultureInfo.InvariantCulture) & ") Order by EQStation"
            Else
                xlayer = cbLayer.EditValue.ToString.Replace("'", "''")
                sqlStr = "Select [X], [Y], [Z], [Station], [Offset], [Desc], [Type], [EQStation], [SlopeStation], [Code] as [Layer], [Lat], [Long] from [Point] where " & _
                            "[AID] = " & alignID & " and ([EQStation] >= " & CDbl(cbFromStation.Text).ToString(System.Globalization.CultureInfo.InvariantCulture) & _
                            " and [EQStation] <= " & CDbl(cbToStation.Text).ToString(System.Globalization.CultureInfo.InvariantCulture) & ") and [Code] = '" & xlayer & "' Order by EQStation"
            End If
            rs.Open(sqlStr, globalDbs, adOpenKeyset, adLockOptimistic)

            adp = New OleDbDataAdapter
            dtb = New DataTable
            adp.Fill(dtb, rs)
            ' The grid columns are not cleared here, because the range query returns the same
            ' fields as the layer query.
            grdXingData.DataSource = dtb
            rs.Close()
        Catch ex As Exception

        End Try
    End Sub

    Private Sub XingDataReport_FormClosed(sender As Object, e As FormClosedEventArgs) Handles Me.FormClosed
        ' Closes the shared connection; each loader reopens it when next used.
        If globalDbs.State = adStateOpen Then globalDbs.Close()
        If Not IsNothing(MainForm) Then MainForm.show()

    End Sub

End Class
