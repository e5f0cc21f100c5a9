Imports DevExpress.XtraGrid.Columns
Imports DevExpress.XtraGrid.Views.Base
Imports DevExpress.XtraGrid.Views.Grid
Imports System.IO
Imports bsd_database_updates
Imports DevExpress.XtraBars
Imports DevExpress.XtraEditors
Imports DevExpress.XtraGrid
Public Class BSD_ManageImportedData
    Public MainForm As Object
    Private Sub BSD_ManageImportedData_FormClosed(sender As Object, e As FormClosedEventArgs) Handles Me.FormClosed
        ' ADO State 1 is open and 0 is closed. Every method below reopens globalDbs from DwgDB
        ' only when State is 0.
        If globalDbs.State = 1 Then globalDbs.Close()
    End Sub


    ''' <summary>
    ''' Also runs on Refresh, so the table list is rebuilt from the schema each time and the grid
    ''' is emptied until a table is picked again.
    ''' </summary>
    Private Sub BSD_ManageImportedData_Load(sender As Object, e As EventArgs) Handles MyBase.Load, btnRefresh.ItemClick
        SetFormTransparentcy(Me)

        Dim myTable As DataTable = Nothing
        Dim objConnection As New OleDb.OleDbConnection
        If Bar1.IsLoading = False Then Bar1.Dispose()
        Try
            lsttables.Items.Clear()
            GridImport.DataSource = Nothing
            objConnection.ConnectionString = DwgDB
            objConnection.Open()
            myTable = objConnection.GetSchema("Tables")
            objConnection.Close()
            For i As Integer = 0 To myTable.Rows.Count - 1
                Try
                    ' Item(2) is TABLE_NAME in the OLE DB "Tables" schema. Names shorter than
                    ' three characters throw in Substring and are handled by the inner Catch.
                    If UCase(myTable.Rows(i).Item(2).ToString) = "IMPORT" Or UCase(myTable.Rows(i).Item(2).ToString) = "IMPORT-NOCODE" Or UCase(myTable.Rows(i).Item(2).ToString.Substring(0, 3)) = "SC_" Then
                        Dim sql As String
                        ' Rows with a null or zero ProjID are counted and shown together with the
                        ' current project's rows.
                        sql = "Select * from " & QuoteIdentifier(myTable.Rows(i).Item(2).ToString) + " Where ProjID =" & ProjectID & " OR Projid Is Null OR Projid = 0"
                        Dim Rs = New ADODB.Recordset()
                        If Not globalDbs.State = 0 Then
                        Else
                            globalDbs.Open(DwgDB)
                        End If
                        Rs.Open(sql, globalDbs, ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockOptimistic)
                        ' The entry format (name, five spaces, count) is parsed back wherever
                        ' lsttables.SelectedItem is split, so both sides must change together.
                        lsttables.Items.Add(String.Format(myTable.Rows(i).Item(2).ToString & "     " & Rs.RecordCount))
                        Rs.Close()

                    End If
                Catch ex As Exception
                    ' On Access every per-table error is skipped silently. On SQL Server only
                    ' "Invalid object name" is skipped; any other error shows a message and stops
                    ' building the list.
                    If ConnectionType = ConnectionType.SQLServer Then
                        If Not ex.Message.Contains("Invalid object name") Then
                            MsgBox(ex.Message)
                            Exit Sub
                        End If
                    End If
                End Try

            Next

        Catch ex As Exception
            MsgBox(ex.Message.ToString)
        End Try
    End Sub

    Private Sub lsttables_SelectedIndexChanged(sender As Object, e As EventArgs) Handles lsttables.SelectedIndexChanged
        Dim strTable As String

        If lsttables.SelectedItems.Count = 0 Then Exit Sub
        strTable = lsttables.SelectedItem.ToString
        ' field(0) is the table name only because the list text is built as name, five spaces,
        ' then record count.
        Dim field() As String = strTable.Split({"     "}, StringSplitOptions.None)

        RefreshSCTable(field(0))
    End Sub
    ''' <summary>
    ''' Reloads the grid from sctable with the same project filter as the list count.
    ''' </summary>
    Private Sub RefreshSCTable(ByVal sctable As String)
        Dim sql As String
        If Not globalDbs.State = 0 Then
        Else
            globalDbs.Open(DwgDB)
        End If
        GridImportV.RefreshData()
        ' Clearing columns and the data source first stops the previous table's columns from
        ' staying in the view.
        GridImportV.Columns.Clear()
        GridImport.DataSource = Nothing
        Dim strTable As String
        Dim field() As String
        strTable = lsttables.SelectedItem.ToString
        field = strTable.Split("     ")
        Dim myField As String

        Dim rs = New ADODB.Recordset()
        sql = "select * from " & QuoteIdentifier(sctable) + " Where ProjID =" & ProjectID & " OR Projid Is Null OR Projid = 0"
        rs.Open(sql, globalDbs, ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockOptimistic)
        Dim da As New OleDb.OleDbDataAdapter
        Dim dt As New DataTable
        ' Copies the ADO recordset rows into a standalone DataTable; grid edits and deletes do not
        ' write back through it.
        da.Fill(dt, rs)
        GridImport.DataSource = dt

        ' Must run after binding, because the columns only exist once the DataTable is assigned.
        HideColumns()
        Bar1.BeginUpdate()
        Try
            Dim myLink
            For Each myLink In Bar1.ItemLinks
                myLink.Item.Enabled = True
            Next
        Finally
            Bar1.EndUpdate()
        End Try

        rs.Close()
    End Sub

    ''' <summary>
    ''' Matching is case-insensitive through ToLower. Any error is ignored and leaves the remaining
    ''' columns visible.
    ''' </summary>
    Private Sub HideColumns()
        Try
            Dim fieldname As String
            For i As Integer = 0 To GridImportV.Columns.Count - 1
                fieldname = GridImportV.Columns(i).FieldName.ToString.ToLower
                Select Case fieldname
                    Case "lat"
                        GridImportV.Columns(i).Visible = False
                    Case "lng"
                        GridImportV.Columns(i).Visible = False
                    Case "bsta"
                        GridImportV.Columns(i).Visible = False
                    Case "esta"
                        GridImportV.Columns(i).Visible = False
                    Case "refid"
                        GridImportV.Columns(i).Visible = False
                    Case "cldef"
                        GridImportV.Columns(i).Visible = False
                    Case "lastscandate"
                        GridImportV.Columns(i).Visible = False
                    Case "sqlimportid"
                        GridImportV.Columns(i).Visible = False
                    Case "ssma_timestamp"
                        GridImportV.Columns(i).Visible = False
                End Select
            Next

        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Wraps a name in brackets and doubles any closing bracket, e.g. a]b becomes [a]]b]. Nothing
    ''' becomes [].
    ''' </summary>
    Private Shared Function QuoteIdentifier(ByVal name As String) As String
        Return "[" & If(name, "").Replace("]", "]]") & "]"
    End Function

    Private Sub BtnSelectAll_ItemClick(sender As Object, e As ItemClickEventArgs) Handles BtnSelectAll.ItemClick
        GridImportV.SelectAll()
    End Sub

    Private Sub ClearSelectoin_ItemClick(sender As Object, e As ItemClickEventArgs) Handles BtnClearSelection.ItemClick
        GridImportV.ClearSelection()


    End Sub

    Private Sub btnDeleteSelection_ItemClick(sender As Object, e As ItemClickEventArgs) Handles btnDeleteSelection.ItemClick, BtnMenuDeleteSelected.ItemClick
        DeleteSelected()

    End Sub
    ''' <summary>
    ''' Deletes each selected row from the database, keyed by ProjectID and ImportID. The first
    ''' failure shows a message and stops. Rows already deleted stay deleted, and the grid keeps
    ''' every selected row because DeleteSelectedRows is not reached.
    ''' </summary>
    Private Sub DeleteSelected()
        Dim h As Integer = GridImportV.SelectedRowsCount
        If h = 0 Then
            MsgBox("No Item Selected!", MsgBoxStyle.Exclamation) : Exit Sub
        End If
        If Not globalDbs.State = 0 Then
        Else
            globalDbs.Open(DwgDB)
        End If
        Dim field() As String
        Dim myrow() As Integer
        myrow = GridImportV.GetSelectedRows()
        Dim strTable As String = lsttables.SelectedItem.ToString
        field = strTable.Split({"     "}, StringSplitOptions.None)

        For i As Integer = 0 To h - 1
            Try
                Dim importID As Integer
                Dim strsql As String
                Dim strsql1 As String
                Dim strsql2 As String
                ' In the IMPORT view, REFTABLE decides what goes. For IMPORT-NOCODE, both rows are
                ' deleted. If it is empty or the text "Null", only the IMPORT row is deleted.
                ' Otherwise the referenced table's row is deleted before the IMPORT row.
                If field(0).ToUpper = "IMPORT" Then
                    importID = GridImportV.GetRowCellValue(myrow(i), "IMPORTID")
                    Dim reftable As String = GridImportV.GetRowCellDisplayText(myrow(i), "REFTABLE")
                    If reftable = "IMPORT-NOCODE" Then
                        strsql1 = "DELETE FROM [IMPORT-NOCODE] WHERE ([IMPORT-NOCODE].[ProjId] =" & ProjectID & ") AND ([IMPORT-NOCODE].[IMPORTID]= " & importID & ")"
                        strsql2 = "DELETE FROM [IMPORT] WHERE ([IMPORT].[ProjId] =" & ProjectID & " AND [IMPORT].[IMPORTID]= " & importID & ")"
                        globalDbs.Execute(strsql1)
                        globalDbs.Execute(strsql2)

                    Else
                        If reftable = "" Or reftable = "Null" Then
                            strsql = "DELETE FROM IMPORT WHERE ([IMPORT].[PROJID] = " & ProjectID & ") AND ([IMPORT].[IMPORTID] = " & importID & ")"
                            globalDbs.Execute(strsql)
                        Else
                            strsql = "DELETE FROM " & QuoteIdentifier(reftable) & " WHERE (" & QuoteIdentifier(reftable) & ".Projid = " & ProjectID & ") AND (" & QuoteIdentifier(reftable) & ".ImportID = " & importID & ")"
                            globalDbs.Execute(strsql)
                            strsql = "DELETE FROM IMPORT WHERE ([IMPORT].[PROJID] = " & ProjectID & ") AND ([IMPORT].[IMPORTID] = " & importID & ")"
                            globalDbs.Execute(strsql)
                        End If

                    End If
                ElseIf field(0).ToUpper = "IMPORT-NOCODE" Then
                    importID = GridImportV.GetRowCellValue(myrow(i), "IMPORTID")
                    strsql1 = "DELETE FROM [IMPORT-NOCODE] WHERE ([IMPORT-NOCODE].[ProjId] =" & ProjectID & ") AND ([IMPORT-NOCODE].[IMPORTID]= " & importID & ")"
                    strsql2 = "Update [IMPORT] Set REFTABLE = '' WHERE ([IMPORT].[ProjId] =" & ProjectID & " AND [IMPORT].[IMPORTID]= " & importID & ")"
                    globalDbs.Execute(strsql1)
                    globalDbs.Execute(strsql2)
                Else
                    importID = GridImportV.GetRowCellValue(myrow(i), "ImportID")
                    strsql = "DELETE FROM " & QuoteIdentifier(field(0).ToUpper) & " WHERE (" & QuoteIdentifier(field(0).ToUpper) & ".Projid = " & ProjectID & ") AND (" & QuoteIdentifier(field(0).ToUpper) & ".ImportID = " & importID & ")"
                    globalDbs.Execute(strsql)

                    strsql = "Update [IMPORT] Set REFTABLE = '' WHERE ([IMPORT].[ProjId] =" & ProjectID & " AND [IMPORT].[IMPORTID]= " & importID & ")"
                    globalDbs.Execute(strsql)
                End If

            Catch ex As Exception
                MsgBox(ex.Message)
                Exit Sub
            End Try


        Next i
        ' Removes the rows only from the in-memory DataTable; the database deletes were already
        ' done above.
        GridImportV.DeleteSelectedRows()
        MsgBox("Delete records done in " & field(0).ToUpper & "!", MsgBoxStyle.Information)
        System.Threading.Thread.Sleep(500)



        GridImportV.RefreshData()

    End Sub

    Private Sub GridImportV_KeyDown(sender As Object, e As KeyEventArgs) Handles GridImportV.KeyDown
        Select Case e.KeyCode
            Case Keys.Delete
                DeleteSelected()
        End Select
    End Sub

    ''' <summary>
    ''' The popup opens only when a table is picked and the grid has rows. Clear Selection and
    ''' Delete Selected are enabled only when at least one row is selected.
    ''' </summary>
    Private Sub GridImportV_MouseDown(ByVal sender As Object, ByVal e As MouseEventArgs) Handles GridImportV.MouseDown
        If e.Button = MouseButtons.Right Then
            Dim strTable As String
            Dim field() As String
            If lsttables.SelectedItem Is Nothing Then Exit Sub
            strTable = lsttables.SelectedItem.ToString
            field = strTable.Split("     ")
            If GridImportV.RowCount < 1 Then Exit Sub

            With PopupMenu1
                BtnClearSelection.Enabled = GridImportV.SelectedRowsCount > 0
                btnDeleteSelection.Enabled = GridImportV.SelectedRowsCount > 0
                Me.PopupMenu1.ShowPopup(MousePosition)
            End With

        End If
    End Sub

    ''' <summary>
    ''' The grid rows are cleared only in memory; SubDeletes does the database work and the form
    ''' then closes. Only rows whose ProjID equals ProjectID are removed; rows with a null or zero
    ''' ProjID, though listed, stay.
    ''' </summary>
    Private Sub BtnDeleteAll_ItemClick(sender As Object, e As ItemClickEventArgs) Handles BtnDeleteAll.ItemClick, BtnMenuDeleteall.ItemClick
        If MsgBox("Confirm Delete All? " + Environment.NewLine + " Will take time if you have large amount of data to be deleted.", MsgBoxStyle.Question + vbYesNo, "Confirm") = MsgBoxResult.No Then Exit Sub
        GridImportV.SelectAll()
        GridImportV.DeleteSelectedRows()
        GridImportV.RefreshData()
        'Delete sc_ data in case of import file with code
        SubDeletes()
        MsgBox("Done!")
        Me.Close()
    End Sub

    Private Sub SubDeletes()
        DeleteAllSc_Data()
        DeleteImportNoCodeData()
    End Sub

    Private Sub DeleteImportNoCodeData()
        If Not globalDbs.State = 0 Then
        Else
            globalDbs.Open(DwgDB)
        End If
        Dim strsql As String = "DELETE FROM [IMPORT-NOCODE] WHERE ([IMPORT-NOCODE].[ProjId] =" & ProjectID & ")"
        Dim strsql1 As String = "DELETE FROM [IMPORT] WHERE ([IMPORT].[REFTABLE] ='IMPORT-NOCODE') AND ([IMPORT].[ProjId] =" & ProjectID & ")"
        Try
            globalDbs.Execute(strsql)
            globalDbs.Execute(strsql1)
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Each code maps to a table named SC_ plus the uppercased code, e.g. code ab becomes [SC_AB].
    ''' Access uses UCase and SQL Server uses UPPER for the same query.
    ''' </summary>
    Private Sub DeleteAllSc_Data()
        Dim SCdbs As ADODB.Recordset
        SCdbs = New ADODB.Recordset
        If Not globalDbs.State = 0 Then
        Else
            globalDbs.Open(DwgDB)
        End If
        Dim stsql As String = "SELECT  UCase([Code].[Code]) AS CODES FROM Code WHERE (((Code.ProjID)=" & ProjectID & " )) OR (((Code.ProjID) Is Null)) OR (((Code.ProjID)=0)) Order by Code;"
        If ConnectionType = ConnectionType.SQLServer Then
            stsql = "SELECT  UPPER([Code].[Code]) AS CODES FROM Code WHERE (((Code.ProjID)=" & ProjectID & " )) OR (((Code.ProjID) Is Null)) OR (((Code.ProjID)=0)) Order by Code;"
        End If
        SCdbs.Open(stsql, globalDbs, ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockOptimistic)
        Dim strsql As String
        While Not SCdbs.EOF
            strsql = "DELETE FROM " & QuoteIdentifier("SC_" & SCdbs.Fields(0).Value) & " WHERE (" & QuoteIdentifier("SC_" & SCdbs.Fields(0).Value) & ".PROJID = " & ProjectID & ");"
            Try
                globalDbs.Execute(strsql)

            Catch exx As Exception
                ' A missing SC_ table is skipped by matching the provider's error text. Any other
                ' error shows a message and exits, so the IMPORT rows for the project are not
                ' deleted.
                If ConnectionType = ConnectionType.MSAccess Then
                    If Not exx.Message.Contains("cannot find the input table or query") And Not exx.Message.Contains("Make sure it exists and that its name is spelled correctly.") Then
                        MsgBox(exx.Message)
                        Exit Sub
                    End If
                Else
                    If Not exx.Message.Contains("Invalid object name") Then
                        MsgBox(exx.Message)
                        Exit Sub
                    End If
                End If

            End Try
            SCdbs.MoveNext()
        End While
        SCdbs.Close()
        Try
            ' IMPORT rows for the project are removed only after every SC_ table has been
            ' processed.
            strsql = "DELETE FROM IMPORT WHERE ([IMPORT].[PROJID] = " & ProjectID & ");"
            globalDbs.Execute(strsql)
        Catch ee As Exception
            MsgBox(ee.Message)
        End Try

    End Sub

    Private Sub BtnExportXls_ItemClick(sender As Object, e As ItemClickEventArgs) Handles BtnExportXls.ItemClick
        Dim myFile As New SaveFileDialog()
        myFile.Title = "Save Report to Excel"
        myFile.InitialDirectory = Environment.GetFolderPath(Environment.SpecialFolder.Desktop)
        myFile.Filter = "All Files (*.*)|*.*|" & "Excel Files(*.XLS)|*.xls"
        myFile.OverwritePrompt = True
        myFile.AddExtension = True
        ' FilterIndex is 1-based, so 2 preselects the Excel filter.
        myFile.FilterIndex = 2

        If myFile.ShowDialog() = DialogResult.OK Then
            GridImportV.ExportToXls(myFile.FileName)
        End If
    End Sub

    Private Sub BarButtonItem2_ItemClick(sender As Object, e As ItemClickEventArgs) Handles BarButtonItem2.ItemClick
        Dim myFile As New SaveFileDialog()
        Dim u As New PMLJson.UtilityFunctions
        Dim jsonfilename As String

        Dim rs As New ADODB.Recordset
        Dim dfile As String
        Dim fList As New List(Of String)

        Try
            If Not globalDbs.State = 0 Then
            Else
                globalDbs.Open(DwgDB)
            End If

            Dim strsql As String
            ' Reads distinct file names across all of IMPORT with no project filter. No rows ends
            ' the export before any dialog is shown. Exactly one row supplies dfile.
            strsql = "Select Distinct [FILENAME] from Import"
            rs.Open(strsql, globalDbs, ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockOptimistic)
            If rs.RecordCount = 0 Then
                Exit Sub
            ElseIf rs.RecordCount > 1 Then
                While Not rs.EOF
                    fList.Add(rs.Fields(0).Value)
                    rs.MoveNext()
                End While
            Else
                dfile = rs.Fields(0).Value
            End If

            myFile.Title = "Save Report to Json"
            myFile.InitialDirectory = Environment.GetFolderPath(Environment.SpecialFolder.Desktop)
            myFile.Filter = "All Files (*.*)|*.*|" & "Json Files(*.JSON)|*.json"
            myFile.OverwritePrompt = True
            myFile.AddExtension = True
            myFile.FilterIndex = 2
            If myFile.ShowDialog() = DialogResult.OK Then
                If Not myFile.FileName = "" Then
                    jsonfilename = myFile.FileName
                    Cursor.Current = Cursors.WaitCursor
                    u.ExportDataJson(globalDbs, DwgDB, dfile, jsonfilename, ProjectID, alignID)
                    Cursor.Current = Cursors.Default
                    MsgBox("Export to Json file Done!", vbInformation, "Export Json")
                End If

            End If

        Catch ex As Exception
            Cursor.Current = Cursors.Default
            MsgBox(ex.Message)
        End Try

    End Sub
    Private Sub btnSetActive_ItemClick(sender As Object, e As ItemClickEventArgs) Handles btnSetActive.ItemClick
        SetActiveColumne()
    End Sub
    ''' <summary>
    ''' Toggles Active for each selected row: True writes 0, anything else writes 1. The first
    ''' failure shows a message and stops, leaving earlier rows already changed.
    ''' </summary>
    Private Sub SetActiveColumne()
        Dim h As Integer = GridImportV.SelectedRowsCount
        If h = 0 Then
            MsgBox("No Item Selected!", MsgBoxStyle.Exclamation) : Exit Sub
        End If
        If Not globalDbs.State = 0 Then
        Else
            globalDbs.Open(DwgDB)
        End If
        Dim field() As String
        Dim myrow() As Integer
        Dim actstatus As Boolean
        Dim actval As Integer
        Dim reftable As String
        myrow = GridImportV.GetSelectedRows()
        Dim strTable As String = lsttables.SelectedItem.ToString
        field = strTable.Split({"     "}, StringSplitOptions.None)

        For i As Integer = 0 To h - 1
            Try
                Dim importID As Integer
                Dim strsql As String
                Dim strsql1 As String
                Dim sqlcond As String

                importID = GridImportV.GetRowCellValue(myrow(i), "IMPORTID")
                actstatus = GridImportV.GetRowCellValue(myrow(i), "Active")

                If actstatus = True Then
                    actval = 0
                Else
                    actval = 1
                End If


                If field(0).ToUpper = "IMPORT" Then
                    reftable = GridImportV.GetRowCellDisplayText(myrow(i), "REFTABLE")

                    ' These updates match ImportID only, with no ProjID condition, unlike the
                    ' deletes. A row with no REFTABLE has only its IMPORT row, as in DeleteSelected.
                    If reftable <> "" And reftable <> "Null" Then
                        strsql = "Update " & QuoteIdentifier(reftable) & " Set [Active] = " & actval & " Where ([ImportID] = " & importID & ")"
                        globalDbs.Execute(strsql)
                    End If
                    strsql1 = "Update IMPORT Set [Active] = " & actval & " Where ([IMPORTID] = " & importID & ")"
                    globalDbs.Execute(strsql1)
                Else
                    importID = GridImportV.GetRowCellValue(myrow(i), "ImportID")
                    strsql = "Update " & QuoteIdentifier(field(0).ToUpper) & " Set [Active] = " & actval & " Where ([ImportID] = " & importID & ")"
                    globalDbs.Execute(strsql)
                    strsql = "Update [IMPORT] Set [Active] = " & actval & " Where [IMPORTID]= " & importID
                    globalDbs.Execute(strsql)
                End If

            Catch ex As Exception
                MsgBox(ex.Message)
                Exit Sub
            End Try


        Next i
        ' The grid is reloaded from the table picked in the list, so its rows stay the ones the
        ' list names for later deletes and toggles.
        RefreshSCTable(field(0))

        MsgBox("Change Active status done. Please rescan sub code to reflect the changes. " & field(0).ToUpper & "!", MsgBoxStyle.Information)
        System.Threading.Thread.Sleep(500)

    End Sub


End Class
