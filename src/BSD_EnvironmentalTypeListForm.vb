' Lists, adds, renames and deletes rows of the Wet_Type table in a grid, showing only rows for the
' current project plus shared rows whose ProjId is 0 or Null. On load, an OleDb adapter fills a
' DataSet that is bound to the grid. Edits go straight to the database through the ADODB
' connection globalDbs, and the in-memory rows are then patched to match instead of being
' refilled. The focused grid row drives the text box and which buttons are enabled. On close, the
' owning form's PopWetTypesEnv is called so it can reload its own list.
Imports ADODB
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.Runtime
Imports System.Data.OleDb
Imports DevExpress.XtraEditors
Imports DevExpress.XtraGrid.Columns
Imports DevExpress.XtraGrid.Views.Base.ColumnView
Imports DevExpress.XtraEditors.TextEdit
Imports DevExpress.XtraGrid.Views.Base

Public Class BSD_EnvironmentalTypeListForm
    ''' <summary>
    ''' Declared without a type, so the PopWetTypesEnv call at close is resolved at run time and
    ''' MainForm must be assigned before the form closes.
    ''' </summary>
    Public MainForm
    Private oledbAdapterEnvType As OleDbDataAdapter
    Private dsEnvType As New DataSet
    Private TablenameEnvType As String = "Wet_Type"
    ''' <summary>
    ''' ProjectID is concatenated when this initializer runs at form creation, so a later change of
    ''' project does not reach this query.
    ''' </summary>
    Private SqlAcad As String = "SELECT Wet_Type.[Wet_TypeID], Wet_Type.[Description] FROM Wet_Type WHERE ((Wet_Type." & "[ProjId])= " & ProjectID & " Or (Wet_Type.[ProjId])=0) OR ((Wet_Type.[ProjId]) Is Null) ORDER BY Wet_Type.[Wet_TypeID]"

    ''' <summary>
    ''' ID the load-time search looks for and that Set/Close stores; it starts at 0, so a fresh form
    ''' searches for ID 0.
    ''' </summary>
    Private SelectedTypeEnvType As Long = 0

    Private Sub BSD_EnvironmentalTypeListForm_Load(sender As Object, e As EventArgs) Handles Me.Load
        SetFormTransparentcy(Me)
        Me.Text = Project
        PopDSEnvType(TablenameEnvType, SqlAcad)
    End Sub

    Private Sub PopDSEnvType(tbl As String, sql As String)

        ' A new adapter is made on each call, but Fill loads into the existing dsEnvType table
        ' rather than a fresh one.
        oledbAdapterEnvType = New OleDbDataAdapter(sql, DwgDB)
        oledbAdapterEnvType.Fill(dsEnvType, tbl)
        grdEnvTypeLists.DataSource = dsEnvType.Tables(TablenameEnvType)
        SetGridHeaderEnvType()

        Try
            Dim Pos As Integer = searchEnvType()
            ' LocateByValue returns a negative handle when no row holds the ID, so the first row
            ' is focused instead.
            If Pos < 0 Then grdEnvTypeListsV.FocusedRowHandle = 0
            RowSelectionEnvType()
        Catch ex As autodesk.autocad.runtime.Exception

        End Try
    End Sub

    Private Sub SetGridHeaderEnvType()
        Dim c As DataTable
        ' Captions are set by column position, which relies on the grid columns following the
        ' DataTable column order.
        Dim total As Integer = dsEnvType.Tables("Wet_Type").Columns.Count - 1
        For i As Integer = 0 To total
            c = dsEnvType.Tables("Wet_Type")
            Select Case c.Columns(i).ColumnName.ToUpper
                Case "WET_TYPEID"
                    grdEnvTypeListsV.Columns(i).Caption = "ID"
                Case "DESCRIPTION"
                    grdEnvTypeListsV.Columns(i).Caption = "Description"
            End Select
        Next
    End Sub

    Private Function searchEnvType() As Integer
        Dim v = CType(grdEnvTypeLists.MainView, ColumnView)
        v.BeginUpdate()
        Dim Pos As Integer = 0
        Try
            Dim col As GridColumn = v.Columns("Wet_TypeID")
            ' The loop body runs once, because Exit While follows the first lookup.
            While True
                Pos = v.LocateByValue(Pos, col, SelectedTypeEnvType)
                grdEnvTypeListsV.FocusedRowHandle = Pos
                Exit While
            End While
        Finally
            v.EndUpdate()
        End Try
        Return Pos
    End Function
    Private Sub RowSelectionEnvType()
        ' Delete tracks whether a row is focused, but Set/Close is only updated when one is, so
        ' otherwise it keeps its previous state.
        CmdDeleteEnvType.Enabled = grdEnvTypeListsV.FocusedRowHandle > -1
        If grdEnvTypeListsV.FocusedRowHandle < 0 Then Exit Sub

        CmdSetCloseEnvType.Enabled = CmdDeleteEnvType.Enabled
        Dim Row As DataRow = grdEnvTypeListsV.GetFocusedDataRow
        tbTypeNameEnvType.Text = Row.Item("Description")
    End Sub

    Private Sub BSD_EnvironmentalTypeListForm_FormClosed(sender As Object, e As FormClosedEventArgs) Handles Me.FormClosed
        MainForm.PopWetTypesEnv()

    End Sub

    Private Sub CmdSetCloseEnvType_Click(sender As Object, e As EventArgs) Handles CmdSetCloseEnvType.Click
        Dim Row As DataRow = grdEnvTypeListsV.GetFocusedDataRow
        Try
            ' A null or non-numeric ID raises InvalidCastException, which is swallowed and leaves
            ' the previous ID in place.
            SelectedTypeEnvType = CLng(Row.Item("Wet_TypeID"))
        Catch ex As autodesk.autocad.runtime.Exception
        Catch ex As InvalidCastException
        End Try
        Me.Close()

    End Sub

    Private Sub CmdAddEnvType_Click(sender As Object, e As EventArgs) Handles CmdAddEnvType.Click
        Dim thisProjectid As String = CType(ProjectID, String)
        ' A ProjectID below 1 is written as the literal NULL, which makes the new type shared,
        ' e.g. "INSERT ... Select NULL, 'Marsh'".
        If thisProjectid < 1 Then thisProjectid = "NULL"
        If globalDbs.State = 0 Then globalDbs.Open(DwgDB)
        Dim strSQL = "INSERT INTO Wet_Type ( [ProjId], [Description]) " &
                            "Select " & thisProjectid & ", "
        grdEnvTypeListsV.RefreshData()
        strSQL = strSQL.Replace(",,", ",NULL,")
        If ConnectionType = ConnectionType.SQLServer Then strSQL = strSQL.Replace("False", 0).Replace("True", 1)
        ' Single quotes are doubled so a name like Pond's Edge becomes 'Pond''s Edge' inside the
        ' SQL literal.
        strSQL &= "'" & tbTypeNameEnvType.Text.Replace("'", "''") & "'"

        Try
            Dim RecordsAfffectedByDelete As Integer
            globalDbs.Execute(strSQL, RecordsAfffectedByDelete)
        Catch ex As System.Exception
            MsgBox(ex.Message)
            Exit Sub
        End Try
        Dim rs As New RecordsetClass
        ' The new ID is read back by matching Description, newest first, so when descriptions
        ' repeat the highest ID is taken. 1 and 3 are the ADO keyset cursor and optimistic lock.
        rs.Open("Select Wet_TypeID from Wet_Type where [Description]= '" & tbTypeNameEnvType.Text.Replace("'", "''") & "' ORDER BY Wet_Type.Wet_TypeID DESC ", globalDbs, 1, 3)
        If rs.EOF Then
            rs.Close()
            Exit Sub
        End If
        ' The grid row is added and filled locally instead of refilling the DataSet.
        grdEnvTypeListsV.AddNewRow()
        Dim NewID As DataRow = grdEnvTypeListsV.GetFocusedDataRow

        Try
            NewID.Item("Wet_TypeID") = rs.Fields("Wet_TypeID").Value
        Catch ex As autodesk.autocad.runtime.Exception
        End Try
        rs.Close()
        NewID.Item("Description") = tbTypeNameEnvType.Text
    End Sub

    Private Sub tbTypeNameEnvType_EditValueChanged(sender As Object, e As EventArgs) Handles tbTypeNameEnvType.EditValueChanged
        Checkallcmd()
    End Sub

    ''' <summary>
    ''' Add is enabled when no row is focused and the text is non-empty, or when the text differs
    ''' from the focused row's description. For example, focused "Marsh" with text "Marsh" disables
    ''' Add. Update needs a selected row.
    ''' </summary>
    Private Sub Checkallcmd()
        Dim FoundItem As Boolean = False
        Dim SelectedItem As Boolean = False
        Dim myrow As DataRow = grdEnvTypeListsV.GetFocusedDataRow
        CmdDeleteEnvType.Enabled = grdEnvTypeListsV.SelectedRowsCount > 0
        If IsNothing(myrow) Then
            If tbTypeNameEnvType.Text = "" Then CmdAddEnvType.Enabled = False Else CmdAddEnvType.Enabled = True
            CmdUpdateEnvType.Enabled = False
            CmdDeleteEnvType.Enabled = False
            Exit Sub
        End If
        FoundItem = myrow.Item("Description") <> tbTypeNameEnvType.Text
        CmdAddEnvType.Enabled = FoundItem
        SelectedItem = grdEnvTypeListsV.SelectedRowsCount > 0
        CmdUpdateEnvType.Enabled = SelectedItem
    End Sub

    Private Sub CmdUpdateEnvType_Click(sender As Object, e As EventArgs) Handles CmdUpdateEnvType.Click
        If tbTypeNameEnvType.Text = "" Then Exit Sub
        Dim drv As DataRow = grdEnvTypeListsV.GetFocusedDataRow
        Dim rs As New RecordsetClass
        If globalDbs.State = 0 Then globalDbs.Open(DwgDB)
        ' The record is reopened with a keyset cursor and optimistic lock so that Update writes
        ' Description back.
        Dim strSQL = "Select * from Wet_Type where Wet_TypeID = " & drv.Item("Wet_TypeID")
        rs.Open(strSQL, globalDbs, 1, 3)
        If rs.RecordCount = 0 Then
            MsgBox("Cannot update, the record doesn't exist!")
            rs.Close()
            Exit Sub
        End If

        rs.Fields("Description").Value = tbTypeNameEnvType.Text
        rs.Update()
        rs.Close()
        ' The local row is changed to mirror the database, so no reload is needed.
        drv.Item("Description") = tbTypeNameEnvType.Text
        grdEnvTypeLists.RefreshDataSource()
    End Sub

    Private Sub CmdDeleteEnvType_Click(sender As Object, e As EventArgs) Handles CmdDeleteEnvType.Click
        If globalDbs.State = 0 Then globalDbs.Open(DwgDB)
        Dim myrow As DataRow = grdEnvTypeListsV.GetFocusedDataRow
        Dim strSQL As String = "Delete * From [Wet_Type] where Wet_TypeID = " & myrow.Item("Wet_TypeID")
        ' "DELETE * FROM" is Access/Jet syntax, so the asterisk is removed for SQL Server
        ' connections.
        If ConnectionType = ConnectionType.SQLServer Then strSQL = strSQL.Replace("*", " ")
        Dim affected As Short
        globalDbs.Execute(strSQL, affected)
        ' The grid row is removed only when the database reports at least one deleted row.
        If affected > 0 Then
            grdEnvTypeListsV.DeleteSelectedRows()
        Else
            MessageBox.Show("Unable to delete WetType", "Delete", MessageBoxButtons.OK)
            Exit Sub
        End If
        grdEnvTypeLists.RefreshDataSource()

    End Sub

    ''' <summary>
    ''' A click refreshes both the text box and all button states, while a focus change alone runs
    ''' only RowSelectionEnvType.
    ''' </summary>
    Private Sub grdEnvTypeLists_Click(sender As Object, e As EventArgs) Handles grdEnvTypeLists.Click
        RowSelectionEnvType()
        Checkallcmd()
    End Sub

    Private Sub grdEnvTypeListsV_FocusedRowChanged(sender As Object, e As DevExpress.XtraGrid.Views.Base.FocusedRowChangedEventArgs) Handles grdEnvTypeListsV.FocusedRowChanged
        RowSelectionEnvType()
    End Sub

End Class
