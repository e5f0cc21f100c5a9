' Lets the user set the order of materials for the bill of materials and mark some as excluded,
' then saves that order to the MatDesc table. Load reads every material, sorted by its stored
' BOMOrder, and binds a copy with a Boolean Exclude column to the grid. The move buttons swap all
' values between the focused row and its neighbour, so the grid's row order is the new sequence.
' Update walks the grid rows from top to bottom and writes 1, 2, 3 and so on to included rows and
' -1 to excluded ones.
Imports DevExpress.XtraGrid.Views.Grid

Public Class frmBOMOrder

    Private Sub frmBOMOrder_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        SetFormTransparentcy(Me)

        Dim sSQL As New Text.StringBuilder
        sSQL.AppendLine(" SELECT	MatKey ")
        sSQL.AppendLine("    ,	MatCategory AS Category ")
        sSQL.AppendLine("    ,	REPLACE(MatDesc, '!', '') AS Description  ")
        sSQL.AppendLine("    , BOMOrder ")
        ' A stored BOMOrder of zero or more means the material starts as included.
        sSQL.AppendLine("    , 0 AS Exclude ")
        sSQL.AppendLine(" FROM MatDesc  ")
        sSQL.AppendLine(" WHERE BOMOrder >= 0 ")
        sSQL.AppendLine("  ")
        sSQL.AppendLine(" UNION ")
        sSQL.AppendLine("  ")
        sSQL.AppendLine(" SELECT	MatKey ")
        sSQL.AppendLine("    ,	MatCategory AS Category ")
        sSQL.AppendLine("    ,	REPLACE(MatDesc, '!', '') AS Description  ")
        sSQL.AppendLine("    , BOMOrder ")
        ' -1 is nonzero, so this row shows as checked once it is imported into the Boolean Exclude
        ' column.
        sSQL.AppendLine("    , -1 AS Exclude ")
        sSQL.AppendLine(" FROM MatDesc  ")
        sSQL.AppendLine(" WHERE BOMOrder < 0 ")
        ' The ORDER BY sorts the whole union, so excluded materials come first. For example,
        ' BOMOrder values -1, 2 and 1 list as -1, 1, 2.
        sSQL.AppendLine(" ORDER BY BOMOrder, Description ")

        Dim da = New OleDb.OleDbDataAdapter(sSQL.ToString, DwgDB)
        sSQL.Length = 0 : sSQL = Nothing
        Dim dtOrder = New DataTable
        da.Fill(dtOrder)
        da.Dispose() : da = Nothing

        ' Clone copies only the schema, so Exclude can change from numeric to Boolean while the
        ' table has no rows; ImportRow then converts each value.
        Dim dt = dtOrder.Clone()
        dt.Columns("Exclude").DataType = GetType(Boolean)

        For i = 0 To dtOrder.Rows.Count - 1
            dt.ImportRow(dtOrder.Rows(i))
        Next

        gridMatDesc.DataSource = dt

        gvMatDesc.Columns("MatKey").Visible = False
        gvMatDesc.Columns("Category").OptionsColumn.AllowEdit = False
        gvMatDesc.Columns("Category").Width = 40
        gvMatDesc.Columns("Description").OptionsColumn.AllowEdit = False
        gvMatDesc.Columns("BOMOrder").Visible = False
        gvMatDesc.Columns("Exclude").Width = 30

        dtOrder.Dispose() : dtOrder = Nothing
        dt.Dispose() : dt = Nothing

    End Sub

    Private Sub btnMoveUp_Click(sender As Object, e As EventArgs) Handles btnMoveUp.Click

        ' Handle 0 is the top row, which has no row above it; a negative handle means no data row
        ' has focus.
        If gvMatDesc.FocusedRowHandle < 1 Then Exit Sub

        ' Datarows to switch
        Dim row0 As DataRow = gvMatDesc.GetDataRow(gvMatDesc.FocusedRowHandle)
        Dim row1 As DataRow = gvMatDesc.GetDataRow(gvMatDesc.FocusedRowHandle - 1)

        ' Buffer to store items during row switch
        Dim buffer(1, gvMatDesc.Columns.Count) As Object

        ' Build item buffer from rows
        For i As Integer = 0 To gvMatDesc.Columns.Count - 1

            ' Items are copied by position, so the grid's column count and order must match the
            ' table's columns.
            buffer(0, i) = row0.Item(i)
            buffer(1, i) = row1.Item(i)

        Next

        ' Switch row items
        For i As Integer = 0 To gvMatDesc.Columns.Count - 1

            row0.Item(i) = buffer(1, i)
            row1.Item(i) = buffer(0, i)

        Next

        ' Select moved row
        gvMatDesc.FocusedRowHandle -= 1

    End Sub

    Private Sub btnMoveDown_Click(sender As Object, e As EventArgs) Handles btnMoveDown.Click

        ' This also exits on an empty grid, where no data row has focus.
        If gvMatDesc.FocusedRowHandle < 0 OrElse gvMatDesc.FocusedRowHandle >= gvMatDesc.DataRowCount - 1 Then Exit Sub

        ' Datarows to switch
        Dim row0 As DataRow = gvMatDesc.GetDataRow(gvMatDesc.FocusedRowHandle)
        Dim row1 As DataRow = gvMatDesc.GetDataRow(gvMatDesc.FocusedRowHandle + 1)

        ' Buffer to store items during row switch
        Dim buffer(1, gvMatDesc.Columns.Count) As Object

        ' Build item buffer from rows
        For i As Integer = 0 To gvMatDesc.Columns.Count - 1

            buffer(0, i) = row0.Item(i)
            buffer(1, i) = row1.Item(i)

        Next

        ' Switch row items
        For i As Integer = 0 To gvMatDesc.Columns.Count - 1

            row0.Item(i) = buffer(1, i)
            row1.Item(i) = buffer(0, i)

        Next

        ' Select moved row
        gvMatDesc.FocusedRowHandle += 1

    End Sub

    Private Sub btnUpdateClose_Click(sender As Object, e As EventArgs) Handles btnUpdateClose.Click

        If gvMatDesc.DataRowCount = 0 Then Exit Sub

        Dim dr As DataRow = Nothing
        Try

            ' The Finally block closes the connection even after an error. Rows written before the
            ' error keep their new values.
            If globalDbs.State = ConnectionState.Closed Then globalDbs.Open(DwgDB)

            ' Only included rows take numbers, so the numbers have no gaps. For example, rows A
            ' (excluded), B and C get -1, 1 and 2.
            Dim ctr As Integer = 1
            For i = 0 To gvMatDesc.DataRowCount - 1

                dr = gvMatDesc.GetDataRow(i)
                If dr("Exclude") = True Then
                    globalDbs.Execute("UPDATE MatDesc SET BOMOrder = -1 WHERE MatKey = " & dr("MatKey"))
                Else
                    globalDbs.Execute("UPDATE MatDesc SET BOMOrder = " & ctr & " WHERE MatKey = " & dr("MatKey"))
                    ctr += 1
                End If

            Next

            MessageBox.Show("Update succefully!")

        Catch ex As Exception
            ' The raw error text is shown only while a debugger is attached.
            If Debugger.IsAttached Then
                MessageBox.Show(ex.Message)
            Else
                MessageBox.Show("Failed to update BOM Order.")
            End If
        Finally
            If globalDbs.State = ConnectionState.Open Then globalDbs.Close()
        End Try

    End Sub

    Private Sub btnClose_Click(sender As Object, e As EventArgs) Handles btnClose.Click
        Me.Close()
    End Sub
End Class
