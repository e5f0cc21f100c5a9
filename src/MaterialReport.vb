' Builds a two-page material report form over a shared ADODB connection. The All Materials page
' lists material rows per sheet, with sheet, material and category filters and saved column
' layouts. The Material Cost page prices each material run by its length. Each page is filled on
' load and whenever it is selected, by a loader chain that binds lookup combos and a grid using
' the current alignment, group and project globals. Every query opens the shared connection on
' demand, reads a keyset recordset and copies it into a DataTable with OleDbDataAdapter.Fill
' before binding. Saved views live in a Report_View table that is created or extended on first
' save, and HideColumns reapplies a chosen view after each grid bind.
Imports System.Data.OleDb
Imports System.Runtime.InteropServices
Imports ADODB
Imports DevExpress.XtraEditors
Imports DevExpress.XtraEditors.Repository
Imports DevExpress.XtraEditors.Controls
Imports DevExpress.XtraBars.Navigation
Public Class MaterialReport
    ''' <summary>
    ''' Form to show again when this one closes; it is late-bound, so any object with a show method
    ''' works.
    ''' </summary>
    Public MainForm As Object
    ''' <summary>
    ''' Helper whose grid export methods back the Excel and PDF menu items and buttons.
    ''' </summary>
    Dim glbU As New glbUtils
    ''' <summary>
    ''' Shared column list for every All Materials grid query. Each query puts [Sheet].[SheetNo] in
    ''' front of it, so every filter yields the same grid columns, and saved views can then match
    ''' columns by name. The leading space keeps it apart from the preceding comma.
    ''' </summary>
    Dim strQryColumns As String = " [MatBySheet].[BegSta], [MatBySheet].[EndSta], [MatBySheet].[MatDesc], [MatBySheet].[QTY], [MatBySheet].[BegEQSta], " &
        "[MatBySheet].[EndEQSta], [MatBySheet].[MatCat]"

    ''' <summary>
    ''' Prepares a value for a single-quoted SQL literal by doubling each apostrophe, e.g. 6' riser
    ''' becomes 6'' riser. Nothing becomes an empty string, so a cleared combo yields '' in the
    ''' query rather than an error.
    ''' </summary>
    Private Shared Function SqlText(ByVal value As Object) As String
        If value Is Nothing Then Return ""
        Return value.ToString.Replace("'", "''")
    End Function

    ''' <summary>
    ''' Dispatches on the selected navigation page caption, as navMaterial_SelectedPageChanged does;
    ''' any other caption loads nothing.
    ''' </summary>
    Private Sub MaterialReports_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        SetFormTransparentcy(Me)
        Try
            If navMaterial.SelectedPage.Caption = "All Materials" Then
                loadAllMaterials()
            ElseIf navMaterial.SelectedPage.Caption = "Material Cost" Then
                loadMaterialCost()
            End If
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Order matters. loadMatBySheet binds the grid and calls HideColumns, which reads
    ''' cbAllMatViewSelect. loadAllMatViews binds that combo last, so on first load its value is
    ''' still unset and all columns stay visible.
    ''' </summary>
    Private Sub loadAllMaterials()
        loadCenterline()
        loadSheetsNum()
        loadMaterials()
        loadCategory()
        loadMatBySheet()
        loadAllMatViews()
    End Sub
    ''' <summary>
    ''' The cost grid is built before its filter combos are bound, so on first load both filter
    ''' values are empty and the unfiltered query for the alignment runs.
    ''' </summary>
    Private Sub loadMaterialCost()
        loadCenterline()
        loadMatCostGrid()
        loadMaterialsForMatCost()
        loadMaterialsForMatCostSet()
        loadCategory()
    End Sub
    ''' <summary>
    ''' Shows the current alignment's name in both page labels. They are blanked first, so a missing
    ''' alignment leaves them empty rather than stale.
    ''' </summary>
    Private Sub loadCenterline()
        Dim strQry As String
        Dim rsCenterline As New ADODB.Recordset

        Try
            lblCenterline.Text = ""
            lblCenterline1.Text = ""

            ' Open recordset from table
            If globalDbs.State = 0 Then globalDbs.Open(DwgDB)

            ' alignID is concatenated as a bare number, so it must be numeric.
            strQry = "Select [Name] from [Alignment] Where [AID] = " & alignID
            ' Cursor type 1 is a keyset cursor and lock type 3 is optimistic locking. A keyset
            ' cursor reports a real RecordCount, which the single-row check below relies on. Every
            ' other recordset in the form is opened the same way.
            rsCenterline.Open(strQry, globalDbs, 1, 3)

            ' Only an exact single match fills the labels; zero or several rows leave them blank.
            If rsCenterline.RecordCount = 1 Then
                lblCenterline.Text = rsCenterline.Fields(0).Value.ToString
                lblCenterline1.Text = rsCenterline.Fields(0).Value.ToString
            End If
            rsCenterline.Close()

        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Rebuilds the sheet grid. With viewId -1 it shows every row in the group, ordered by sheet
    ''' and begin station. Otherwise it filters by a sheet and a material. Those come from the
    ''' caller when both are given, else from the saved view row in Report_View.
    ''' </summary>
    Private Sub loadMatBySheet(Optional ByVal viewId As Long = -1, Optional ByVal sheetNo As String = "", Optional ByVal matDesc As String = "")
        Dim strQry As String
        Dim rsMaterials As New ADODB.Recordset
        Try
            ' The grid is unbound first, so a failing query leaves an empty grid instead of the
            ' previous result.
            grdMatbySheet.DataSource = Nothing
            ' Open recordset from table
            If globalDbs.State = 0 Then globalDbs.Open(DwgDB)
            If viewId = -1 Then
                strQry = "Select [Sheet].[SheetNo], " & strQryColumns & " from [MatBySheet] INNER JOIN [Sheet] ON [MatBySheet].[SID] = [Sheet].[SID]  WHERE [Sheet].[GroupID] = " & GroupID & " ORDER BY [Sheet].[SID], [MatBySheet].[BegSta];"
            Else
                Dim strViewSheetNo As String
                Dim strViewMatDesc As String
                ' Caller-supplied filters take precedence over those stored with the view.
                If Not sheetNo Is "" And Not matDesc Is "" Then
                    strViewSheetNo = sheetNo
                    strViewMatDesc = matDesc
                Else
                    Dim strViewQry As String = "Select [SheetNo], [MatDesc] from [Report_View] where ViewID = " & viewId
                    ' Open recordset from table
                    Dim rsVIew As New ADODB.Recordset
                    rsVIew.Open(strViewQry, globalDbs, 1, 3)
                    ' Only a single matching view row supplies filters; otherwise both stay
                    ' unassigned and the query below fails into the empty Catch.
                    If rsVIew.RecordCount = 1 Then
                        rsVIew.MoveFirst()
                        strViewSheetNo = rsVIew.Fields("SheetNo").Value
                        strViewMatDesc = rsVIew.Fields("MatDesc").Value
                    End If
                    rsVIew.Close()
                End If

                ' A saved sheet of "0" is the All Sheets entry seeded by loadSheetsNum, so it
                ' drops the sheet condition. Any other value is the SID stored by cmdSaveView and
                ' is converted back with CInt. For example, "12" filters on [Sheet].[SID] = 12.
                If strViewSheetNo <> "0" Then
                    strQry = "Select [Sheet].[SheetNo], " & strQryColumns & " from [MatBySheet] INNER JOIN [Sheet] ON [MatBySheet].[SID] = [Sheet].[SID]  WHERE [Sheet].[GroupID] = " & GroupID & " and [Sheet].[SID] = " & CInt(strViewSheetNo) & " and [MatBySheet].[MatDesc] = '" & SqlText(strViewMatDesc) & "' ORDER BY [MatBySheet].[BegSta];"
                Else
                    strQry = "Select [Sheet].[SheetNo], " & strQryColumns & " from [MatBySheet] INNER JOIN [Sheet] ON [MatBySheet].[SID] = [Sheet].[SID]  WHERE [Sheet].[GroupID] = " & GroupID & " and [MatBySheet].[MatDesc] = '" & SqlText(strViewMatDesc) & "' ORDER BY [Sheet].[SID], [MatBySheet].[BegSta];"
                End If

            End If
            rsMaterials.Open(strQry, globalDbs, 1, 3)
            Dim da As New OleDb.OleDbDataAdapter
            Dim dt As New DataTable
            ' Fill copies the ADODB recordset rows into the DataTable, creating columns from the
            ' recordset fields.
            da.Fill(dt, rsMaterials)
            grdMatbySheet.DataSource = dt
            ' Reapplies the selected saved view's column visibility to the freshly bound columns.
            HideColumns()
            rsMaterials.Close()
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Applies the column layout of the view selected in cbAllMatViewSelect. A positive ViewID
    ''' hides every grid column and then shows only those whose Name appears in the comma-separated
    ''' ViewColumns text. For example, "A,C" shows A and C and hides the rest. Any other selection,
    ''' including the -1 the handlers set, shows all columns. Names with no matching column are
    ''' skipped.
    ''' </summary>
    Private Sub HideColumns()
        Try
            If cbAllMatViewSelect.EditValue > 0 Then
                If globalDbs.State = 0 Then globalDbs.Open(DwgDB)
                Dim strViewQry As String = "Select ViewColumns from Report_View where ViewID = " & cbAllMatViewSelect.EditValue
                ' Open recordset from table
                Dim rsColumns As New ADODB.Recordset
                rsColumns.Open(strViewQry, globalDbs, 1, 3)

                If rsColumns.RecordCount > 0 Then
                    Dim strSelColumns() As String
                    strSelColumns = rsColumns.Fields(0).Value.ToString.Split(",")
                    ' All columns are hidden first, so columns not named in the view stay hidden.
                    For i = 0 To grdviewMatbySheet.Columns.Count - 1
                        grdviewMatbySheet.Columns(i).Visible = False
                    Next
                    For i = 0 To strSelColumns.Length - 1
                        For j = 0 To grdviewMatbySheet.Columns.Count - 1
                            ' Matching uses the grid column's Name, not its caption or field name,
                            ' because cmdSaveView stores Name values.
                            If grdviewMatbySheet.Columns(j).Name = strSelColumns(i) Then
                                grdviewMatbySheet.Columns(j).Visible = True
                                Exit For
                            End If
                        Next
                    Next
                End If
            Else
                For i = 0 To grdviewMatbySheet.Columns.Count - 1
                    grdviewMatbySheet.Columns(i).Visible = True
                Next
            End If


        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Fills the sheet combo for the current alignment and group. Its value member is SID, so
    ''' EditValue is a sheet id and 0 means all sheets.
    ''' </summary>
    Private Sub loadSheetsNum()
        Dim strQry As String
        Dim rsSheet As New ADODB.Recordset
        Try
            If globalDbs.State = 0 Then globalDbs.Open(DwgDB)
            strQry = "Select [SID],[SheetNo] from [Sheet] where [AID] = " & alignID & " and [GroupID] = " & GroupID
            rsSheet.Open(strQry, globalDbs, 1, 3)
            If rsSheet.RecordCount > 0 Then
                Dim da As New OleDb.OleDbDataAdapter
                Dim dt As New DataTable
                dt.Columns.Add("SID")
                dt.Columns.Add("SheetNo", GetType(String))
                ' The All Sheets row is added before Fill, so it is listed first and gives the 0
                ' value that the filter handlers test for.
                dt.Rows.Add("0", "All Sheets")
                da.Fill(dt, rsSheet)
                cbSheet.Properties.DataSource = dt
                cbSheet.Properties.DisplayMember = "SheetNo"
                cbSheet.Properties.ValueMember = "SID"
                ' If no sheets match, the combo keeps its earlier data source.
                cbSheet.Properties.BestFitMode = BestFitMode.BestFitResizePopup
            End If
            rsSheet.Close()
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Fills the material filter with the distinct descriptions used on sheets in the current
    ''' group, in alphabetical order.
    ''' </summary>
    Private Sub loadMaterials()
        Dim strQry As String
        Dim rsMaterials As New ADODB.Recordset
        Try
            If globalDbs.State = 0 Then globalDbs.Open(DwgDB)

            strQry = "Select DISTINCT [MatbySheet].[MatDesc] from [MatbySheet] INNER JOIN [Sheet] ON [MatBySheet].SID = [Sheet].[SID] WHERE [Sheet].[GroupID] = " & GroupID & " ORDER BY [MatbySheet].[MatDesc];"
            rsMaterials.Open(strQry, globalDbs, 1, 3)
            If rsMaterials.RecordCount > 0 Then
                Dim da As New OleDb.OleDbDataAdapter
                Dim dt As New DataTable
                dt.Columns.Add("MatDesc", GetType(String))

                ' The "All Materials" entry is seeded first; the filter handlers compare against
                ' this exact text.
                dt.Rows.Add("All Materials")
                da.Fill(dt, rsMaterials)
                cbMaterial.Properties.DataSource = dt
                cbMaterial.Properties.DisplayMember = "MatDesc"
                cbMaterial.Properties.ValueMember = "MatDesc"
                cbMaterial.Properties.BestFitMode = BestFitMode.BestFitResizePopup
            End If
            rsMaterials.Close()
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Fills both category combos from one DataTable. The All Materials and Material Cost pages
    ''' therefore share the same list, including the seeded "All Category" entry the handlers test
    ''' for.
    ''' </summary>
    Private Sub loadCategory()
        Dim strQry As String
        Dim rsMaterials As New ADODB.Recordset
        Try
            If globalDbs.State = 0 Then globalDbs.Open(DwgDB)

            strQry = "Select [MatCategory] from [MatCategory]"
            rsMaterials.Open(strQry, globalDbs, 1, 3)
            If rsMaterials.RecordCount > 0 Then
                Dim da As New OleDb.OleDbDataAdapter
                Dim dt As New DataTable
                dt.Columns.Add("MatCategory", GetType(String))

                dt.Rows.Add("All Category")
                da.Fill(dt, rsMaterials)
                cbCategory.Properties.DataSource = dt
                cbCategory.Properties.DisplayMember = "MatCategory"
                cbCategory.Properties.ValueMember = "MatCategory"
                cbCategory.Properties.BestFitMode = BestFitMode.BestFitResizePopup
                cbCatCost.Properties.DataSource = dt
                cbCatCost.Properties.DisplayMember = "MatCategory"
                cbCatCost.Properties.ValueMember = "MatCategory"
                cbCatCost.Properties.BestFitMode = BestFitMode.BestFitResizePopup
            End If
            rsMaterials.Close()
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Fills the cost page's material filter from materials on the current alignment rather than
    ''' from sheets. "All Materials" is seeded first as the no-filter value.
    ''' </summary>
    Private Sub loadMaterialsForMatCost()
        Dim strQry As String
        Dim rsMaterials As New ADODB.Recordset
        Try
            If globalDbs.State = 0 Then globalDbs.Open(DwgDB)

            strQry = "Select DISTINCT [MatDesc].[MatDesc] from [Material] INNER JOIN [MatDesc] ON [Material].[MatKey] = [MatDesc].[MatKey] WHERE [Material].[AID] = " & alignID & " ORDER BY [MatDesc].[MatDesc];"
            rsMaterials.Open(strQry, globalDbs, 1, 3)
            If rsMaterials.RecordCount > 0 Then
                Dim da As New OleDb.OleDbDataAdapter
                Dim dt As New DataTable
                dt.Columns.Add("MatDesc", GetType(String))

                dt.Rows.Add("All Materials")
                da.Fill(dt, rsMaterials)
                cbMaterialCost.Properties.DataSource = dt
                cbMaterialCost.Properties.DisplayMember = "MatDesc"
                cbMaterialCost.Properties.ValueMember = "MatDesc"
                cbMaterialCost.Properties.BestFitMode = BestFitMode.BestFitResizePopup
            End If
            rsMaterials.Close()
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Same query as loadMaterialsForMatCost but with no "All Materials" row, because this combo
    ''' picks one material whose unit price cmdSaveUnitPrice overwrites.
    ''' </summary>
    Private Sub loadMaterialsForMatCostSet()
        Dim strQry As String
        Dim rsMaterials As New ADODB.Recordset
        Try
            If globalDbs.State = 0 Then globalDbs.Open(DwgDB)

            strQry = "Select DISTINCT [MatDesc].[MatDesc] from [Material] INNER JOIN [MatDesc] ON [Material].[MatKey] = [MatDesc].[MatKey] WHERE [Material].[AID] = " & alignID & " ORDER BY [MatDesc].[MatDesc];"
            rsMaterials.Open(strQry, globalDbs, 1, 3)
            If rsMaterials.RecordCount > 0 Then
                Dim da As New OleDb.OleDbDataAdapter
                Dim dt As New DataTable
                dt.Columns.Add("MatDesc", GetType(String))

                da.Fill(dt, rsMaterials)
                cbMaterialCostSet.Properties.DataSource = dt
                cbMaterialCostSet.Properties.DisplayMember = "MatDesc"
                cbMaterialCostSet.Properties.ValueMember = "MatDesc"
                cbMaterialCostSet.Properties.BestFitMode = BestFitMode.BestFitResizePopup
            End If
            rsMaterials.Close()
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Lists the saved views for the current project, with value ViewID and display ViewName.
    ''' Unlike the other loaders it binds even when no rows come back, which clears the list.
    ''' </summary>
    Private Sub loadAllMatViews()
        Dim strQry As String
        Dim rsMaterials As New ADODB.Recordset
        Try

            strQry = "Select ViewID, ViewName from Report_View where ProjID = " & ProjectID
            ' Open recordset from table
            If globalDbs.State = 0 Then globalDbs.Open(DwgDB)
            rsMaterials.Open(strQry, globalDbs, 1, 3)
            Dim da As New OleDb.OleDbDataAdapter
            Dim dt As New DataTable
            da.Fill(dt, rsMaterials)
            cbAllMatViewSelect.Properties.DataSource = dt
            cbAllMatViewSelect.Properties.DisplayMember = "ViewName"
            cbAllMatViewSelect.Properties.ValueMember = "ViewID"
            cbAllMatViewSelect.Properties.BestFitMode = BestFitMode.BestFitResizePopup
            ' Shows only the ID and name columns in the dropdown, with readable captions; any
            ' other field column is hidden.
            For i As Short = 0 To cbAllMatViewSelect.Properties.Columns.Count - 1
                Select Case cbAllMatViewSelect.Properties.Columns(i).FieldName.ToLower
                    Case "viewid"
                        cbAllMatViewSelect.Properties.Columns(i).Visible = True
                        cbAllMatViewSelect.Properties.Columns(i).Caption = "ID"
                    Case "viewname"
                        cbAllMatViewSelect.Properties.Columns(i).Visible = True
                        cbAllMatViewSelect.Properties.Columns(i).Caption = "View Name"
                    Case Else
                        cbAllMatViewSelect.Properties.Columns(i).Visible = False
                End Select
            Next
            rsMaterials.Close()
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Rebuilds the sheet grid when the sheet filter changes, combining it with whichever material
    ''' or category filter is set. The selected view is reset to -1 first, so HideColumns shows
    ''' every column. The branches are tested in order and the first true one wins. For example,
    ''' sheet 0 with material "Pipe" takes the first branch, and sheet 12 with material "All
    ''' Materials" takes the fourth.
    ''' </summary>
    Private Sub cbSheet_EditValueChanged(sender As Object, e As EventArgs) Handles cbSheet.EditValueChanged
        Dim strQry As String
        Dim rsMaterials As New ADODB.Recordset
        Try
            cbAllMatViewSelect.EditValue = -1
            If globalDbs.State = 0 Then globalDbs.Open(DwgDB)

            ' All Sheets with one specific material: rows for that material across the group.
            If cbSheet.EditValue = 0 And (cbMaterial.EditValue <> "" And Not cbMaterial.EditValue Is Nothing) And cbMaterial.EditValue <> "All Materials" Then
                strQry = "Select [Sheet].[SheetNo], " & strQryColumns & " from [MatBySheet] INNER JOIN [Sheet] ON [MatBySheet].SID = [Sheet].[SID] WHERE [Sheet].[GroupID] = " & GroupID & " and [MatBySheet].[MatDesc] = '" & SqlText(cbMaterial.EditValue) & "' ORDER BY [Sheet].[SID]"
            ElseIf cbSheet.EditValue = 0 And (cbCategory.EditValue <> "" And Not cbCategory.EditValue Is Nothing) And cbCategory.EditValue <> "All Category" Then
                strQry = "Select [Sheet].[SheetNo], " & strQryColumns & " from [MatBySheet] INNER JOIN [Sheet] ON [MatBySheet].SID = [Sheet].[SID] WHERE [Sheet].[GroupID] = " & GroupID & " and [MatBySheet].[MatCat] = '" & SqlText(cbCategory.EditValue) & "' ORDER BY [Sheet].[SID]"
            ElseIf cbSheet.EditValue = 0 And cbMaterial.EditValue = "" And cbCategory.EditValue = "" Then
                strQry = "Select [Sheet].[SheetNo], " & strQryColumns & " from [MatBySheet] INNER JOIN [Sheet] ON [MatBySheet].SID = [Sheet].[SID] WHERE [Sheet].[GroupID] = " & GroupID & " ORDER BY [Sheet].[SID]"
            ElseIf cbMaterial.EditValue = "All Materials" And cbSheet.EditValue > 0 Or cbCategory.EditValue = "All Category" And cbSheet.EditValue > 0 Then
                strQry = "Select [Sheet].[SheetNo], " & strQryColumns & " from [MatBySheet] INNER JOIN [Sheet] ON [MatBySheet].SID = [Sheet].[SID] where [Sheet].[SID] = " & cbSheet.EditValue
            ElseIf cbSheet.EditValue = 0 And cbMaterial.EditValue = "All Materials" Or cbCategory.EditValue = "All Category" And cbSheet.EditValue = 0 Then
                strQry = "Select [Sheet].[SheetNo], " & strQryColumns & " from [MatBySheet] INNER JOIN [Sheet] ON [MatBySheet].SID = [Sheet].[SID] WHERE [Sheet].[GroupID] = " & GroupID & " ORDER BY [Sheet].[SID],[MatBySheet].[BegSta]"
            ElseIf cbSheet.EditValue > 0 And cbMaterial.EditValue = "" And cbCategory.EditValue = "" Then
                strQry = "Select [Sheet].[SheetNo], " & strQryColumns & " from [MatBySheet] INNER JOIn [Sheet] ON [MatBySheet].SID = [Sheet].[SID] where [Sheet].[SID] = " & cbSheet.EditValue
            ElseIf cbSheet.EditValue > 0 And Not cbMaterial.EditValue Is Nothing Then
                strQry = "Select [Sheet].[SheetNo], " & strQryColumns & " from [MatBySheet] INNER JOIn [Sheet] ON [MatBySheet].SID = [Sheet].[SID] where [Sheet].[SID] = " & cbSheet.EditValue & " and [MatDesc] = '" & SqlText(cbMaterial.EditValue) & "'"
            ElseIf cbSheet.EditValue > 0 And Not cbCategory.EditValue Is Nothing Then
                strQry = "Select [Sheet].[SheetNo], " & strQryColumns & " from [MatBySheet] INNER JOIn [Sheet] ON [MatBySheet].SID = [Sheet].[SID] where [Sheet].[SID] = " & cbSheet.EditValue & " and [MatCat] = '" & SqlText(cbCategory.EditValue) & "'"
            Else
                strQry = "Select [Sheet].[SheetNo], " & strQryColumns & " from [MatBySheet] INNER JOIN [Sheet] ON [MatBySheet].SID = [Sheet].[SID] WHERE [Sheet].[GroupID] = " & GroupID & " ORDER BY [Sheet].[SID]"
            End If

            If Not strQry Is Nothing Then
                rsMaterials.Open(strQry, globalDbs, 1, 3)
                Dim da As New OleDb.OleDbDataAdapter
                Dim dt As New DataTable
                da.Fill(dt, rsMaterials)
                grdMatbySheet.DataSource = dt
                HideColumns()
                rsMaterials.Close()
            End If

        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Rebuilds the sheet grid for the chosen material. Choosing one clears the category filter, so
    ''' material and category never filter together, and the grid bound below reflects the material
    ''' alone. "All Materials" with a sheet shows that sheet, a specific material with All Sheets
    ''' shows it group-wide, and a specific material with a sheet shows only that pair.
    ''' </summary>
    Private Sub cbMaterial_EditValueChanged(sender As Object, e As EventArgs) Handles cbMaterial.EditValueChanged
        Dim strQry As String
        Dim rsMaterials As New ADODB.Recordset
        Try
            If cbMaterial.EditValue <> Nothing Then
                cbCategory.EditValue = Nothing
            End If


            If globalDbs.State = 0 Then globalDbs.Open(DwgDB)
            If cbMaterial.EditValue = "All Materials" And cbSheet.EditValue > 0 Then
                strQry = "Select [Sheet].[SheetNo], " & strQryColumns & " from [MatBySheet] INNER JOIN [Sheet] ON [MatBySheet].SID = [Sheet].[SID] where [Sheet].[SID] = " & cbSheet.EditValue
            ElseIf cbSheet.EditValue = 0 And cbMaterial.EditValue <> "All Materials" Then
                strQry = "Select [Sheet].[SheetNo], " & strQryColumns & " from [MatBySheet] INNER JOIN [Sheet] ON [MatBySheet].SID = [Sheet].[SID] WHERE [Sheet].[GroupID] = " & GroupID & " and [MatDesc] = '" & SqlText(cbMaterial.EditValue) & "'"
            ElseIf cbSheet.EditValue = 0 And cbMaterial.EditValue = "All Materials" Then
                strQry = "Select [Sheet].[SheetNo], " & strQryColumns & " from [MatBySheet] INNER JOIN [Sheet] ON [MatBySheet].SID = [Sheet].[SID] WHERE [Sheet].[GroupID] = " & GroupID & " ORDER BY [Sheet].[SID], [MatBySheet].[BegSta]"
            Else
                ' Reached when a specific material and a specific sheet are both chosen, e.g.
                ' "Pipe" on SID 12.
                strQry = "Select [Sheet].[SheetNo], " & strQryColumns & " from [MatBySheet] INNER JOIN [Sheet] ON [MatBySheet].SID = [Sheet].[SID] where [MatDesc] = '" & SqlText(cbMaterial.EditValue) & "'" & " and [Sheet].[SID] = " & cbSheet.EditValue
            End If
            rsMaterials.Open(strQry, globalDbs, 1, 3)
            Dim da As New OleDb.OleDbDataAdapter
            Dim dt As New DataTable
            da.Fill(dt, rsMaterials)
            grdMatbySheet.DataSource = dt
            HideColumns()
            rsMaterials.Close()
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Mirror of cbMaterial_EditValueChanged for categories. Choosing a category clears the
    ''' material filter, and the same four sheet and "All Category" cases select the query,
    ''' filtering on [MatCat].
    ''' </summary>
    Private Sub cbCategory_EditValueChanged(sender As Object, e As EventArgs) Handles cbCategory.EditValueChanged
        Dim strQry As String
        Dim rsMaterials As New ADODB.Recordset
        Try
            If cbCategory.EditValue <> Nothing Then
                cbMaterial.EditValue = Nothing
            End If

            If globalDbs.State = 0 Then globalDbs.Open(DwgDB)
            If cbCategory.EditValue = "All Category" And cbSheet.EditValue > 0 Then
                strQry = "Select [Sheet].[SheetNo], " & strQryColumns & " from [MatBySheet] INNER JOIN [Sheet] ON [MatBySheet].SID = [Sheet].[SID] where [Sheet].[SID] = " & cbSheet.EditValue
            ElseIf cbSheet.EditValue = 0 And cbCategory.EditValue <> "All Category" Then
                strQry = "Select [Sheet].[SheetNo], " & strQryColumns & " from [MatBySheet] INNER JOIN [Sheet] ON [MatBySheet].SID = [Sheet].[SID] WHERE [Sheet].[GroupID] = " & GroupID & " and [MatCat] = '" & SqlText(cbCategory.EditValue) & "'"
            ElseIf cbSheet.EditValue = 0 And cbCategory.EditValue = "All Category" Then
                strQry = "Select [Sheet].[SheetNo], " & strQryColumns & " from [MatBySheet] INNER JOIN [Sheet] ON [MatBySheet].SID = [Sheet].[SID] WHERE [Sheet].[GroupID] = " & GroupID & " ORDER BY [Sheet].[SID], [MatBySheet].[BegSta]"
            Else
                strQry = "Select [Sheet].[SheetNo], " & strQryColumns & " from [MatBySheet] INNER JOIN [Sheet] ON [MatBySheet].SID = [Sheet].[SID] where [MatCat] = '" & SqlText(cbCategory.EditValue) & "'" & " and [Sheet].[SID] = " & cbSheet.EditValue
            End If
            rsMaterials.Open(strQry, globalDbs, 1, 3)
            Dim da As New OleDb.OleDbDataAdapter
            Dim dt As New DataTable
            da.Fill(dt, rsMaterials)
            grdMatbySheet.DataSource = dt
            HideColumns()
            rsMaterials.Close()
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Builds the cost grid for the current alignment. Each row carries its stations, unit cost,
    ''' TLF = EndSta - BegSta and TCost = TLF * MatCost, with both money values formatted as '$'
    ''' text by the SQL. The category filter is checked before the material filter; the change
    ''' handlers clear one when the other is set, so normally only one applies.
    ''' </summary>
    Private Sub loadMatCostGrid()
        Dim strQry As String
        Dim rsMaterials As New ADODB.Recordset
        Try
            grdMatCost.DataSource = Nothing
            If globalDbs.State = 0 Then globalDbs.Open(DwgDB)

            If cbCatCost.EditValue <> "All Category" And cbCatCost.EditValue <> "" Then
                ' Example: BegSta 100, EndSta 250 and MatCost 2.5 give TLF 150, Cost "$2.50" and
                ' TCost "$375.00".
                strQry = "Select [Material].[BegSta] as [Begin], [MatDesc].[MatDesc] as [Description], [Material].[EndSta] as [End], '$' + format([MatDesc].[MatCost], '0.00') as [Cost], " &
                    "[Material].[EndSta] - [Material].[BegSta] As [TLF], '$' +  format(([Material].[EndSta] - [Material].[BegSta]) * [MatDesc].[MatCost], '0.00') as [TCost] " &
                    "from [Material] INNER JOIN [MatDesc] ON [Material].[MatKey] = [MatDesc].[MatKey] Where [MatDesc].[MatCategory] = '" & SqlText(cbCatCost.EditValue) & "' And [Material].[AID] = " &
                    alignID & " Order by [Material].[BegSta]"
            ElseIf cbMaterialCost.EditValue <> "All Materials" And cbMaterialCost.EditValue <> "" Then
                strQry = "Select [Material].[BegSta] as [Begin], [MatDesc].[MatDesc] as [Description], [Material].[EndSta] as [End], '$' + format([MatDesc].[MatCost], '0.00') as [Cost], " &
                    "[Material].[EndSta] - [Material].[BegSta] As [TLF], '$' +  format(([Material].[EndSta] - [Material].[BegSta]) * [MatDesc].[MatCost], '0.00') as [TCost] " &
                    "from [Material] INNER JOIN [MatDesc] ON [Material].[MatKey] = [MatDesc].[MatKey] Where [MatDesc].[MatDesc] = '" & SqlText(cbMaterialCost.EditValue) & "' And [Material].[AID] = " &
                    alignID & " Order by [Material].[BegSta]"
            Else
                strQry = "Select [Material].[BegSta] as [Begin], [MatDesc].[MatDesc] as [Description], [Material].[EndSta] as [End], '$' + format([MatDesc].[MatCost], '0.00') as [Cost], " &
                    "[Material].[EndSta] - [Material].[BegSta] As [TLF], '$' +  format(([Material].[EndSta] - [Material].[BegSta]) * [MatDesc].[MatCost], '0.00') as [TCost] " &
                    "from [Material] INNER JOIN [MatDesc] ON [Material].[MatKey] = [MatDesc].[MatKey] Where [Material].[AID] = " & alignID & " Order by [Material].[BegSta]"
            End If

            rsMaterials.Open(strQry, globalDbs, 1, 3)
            Dim da As New OleDb.OleDbDataAdapter
            Dim dt As New DataTable
            da.Fill(dt, rsMaterials)
            grdMatCost.DataSource = dt
            ' The total is recomputed from the recordset rather than the grid. Field 5 is TCost;
            ' its "$" is stripped and the rest parsed, e.g. "$375.00" adds 375.
            Dim totCost As Double = 0.0
            lblTotalCost.Text = ""
            If rsMaterials.RecordCount > 0 Then
                ' The recordset is rewound before summing, because Fill has already read through
                ' it.
                rsMaterials.MoveFirst()
                While Not rsMaterials.EOF
                    totCost += CDbl(rsMaterials.Fields(5).Value.ToString.TrimStart("$"))
                    rsMaterials.MoveNext()
                End While
                ' The Double is concatenated with default formatting, so 375 shows as "$375" and
                ' 375.5 as "$375.5", without fixed decimals.
                lblTotalCost.Text = "$" & totCost
            End If
            rsMaterials.Close()
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Rebuilds the cost grid for the chosen category, clearing the material filter so the two
    ''' never combine. "All Category" shows every run on the alignment. The total label is
    ''' recomputed the same way as in loadMatCostGrid.
    ''' </summary>
    Private Sub cbCatCost_EditValueChanged(sender As Object, e As EventArgs) Handles cbCatCost.EditValueChanged
        Dim strQry As String
        Dim rsMaterials As New ADODB.Recordset
        Try
            If cbCatCost.EditValue <> Nothing Then
                cbMaterialCost.EditValue = Nothing
            End If

            If globalDbs.State = 0 Then globalDbs.Open(DwgDB)
            If cbCatCost.EditValue = "All Category" Then
                strQry = "Select [Material].[BegSta] as [Begin], [MatDesc].[MatDesc] as [Description], [Material].[EndSta] as [End], '$' + format([MatDesc].[MatCost], '0.00') as [Cost], " &
                    "[Material].[EndSta] - [Material].[BegSta] As [TLF], '$' +  format(([Material].[EndSta] - [Material].[BegSta]) * [MatDesc].[MatCost], '0.00') as [TCost] " &
                    "from [Material] INNER JOIN [MatDesc] ON [Material].[MatKey] = [MatDesc].[MatKey] Where [Material].[AID] = " & alignID & " Order by [Material].[BegSta]"
            Else
                strQry = "Select [Material].[BegSta] as [Begin], [MatDesc].[MatDesc] as [Description], [Material].[EndSta] as [End], '$' + format([MatDesc].[MatCost], '0.00') as [Cost], " &
                    "[Material].[EndSta] - [Material].[BegSta] As [TLF], '$' +  format(([Material].[EndSta] - [Material].[BegSta]) * [MatDesc].[MatCost], '0.00') as [TCost] " &
                    "from [Material] INNER JOIN [MatDesc] ON [Material].[MatKey] = [MatDesc].[MatKey] Where [MatDesc].[MatCategory] = '" & SqlText(cbCatCost.EditValue) & "' And [Material].[AID] = " &
                    alignID & " Order by [Material].[BegSta]"
            End If

            rsMaterials.Open(strQry, globalDbs, 1, 3)
            Dim da As New OleDb.OleDbDataAdapter
            Dim dt As New DataTable
            da.Fill(dt, rsMaterials)
            grdMatCost.DataSource = dt

            Dim totCost As Double = 0.0
            lblTotalCost.Text = ""
            If rsMaterials.RecordCount > 0 Then
                rsMaterials.MoveFirst()
                While Not rsMaterials.EOF
                    totCost += CDbl(rsMaterials.Fields(5).Value.ToString.TrimStart("$"))
                    rsMaterials.MoveNext()
                End While
                lblTotalCost.Text = "$" & totCost
            End If
            rsMaterials.Close()
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Rebuilds the cost grid for the chosen material, clearing the category filter. "All
    ''' Materials" shows every run on the alignment. The total is summed from the TCost field as in
    ''' loadMatCostGrid.
    ''' </summary>
    Private Sub cbMaterialCost_EditValueChanged(sender As Object, e As EventArgs) Handles cbMaterialCost.EditValueChanged
        Dim strQry As String
        Dim rsMaterials As New ADODB.Recordset
        Try
            If cbMaterialCost.EditValue <> Nothing Then
                cbCatCost.EditValue = Nothing
            End If

            If globalDbs.State = 0 Then globalDbs.Open(DwgDB)
            If cbMaterialCost.EditValue = "All Materials" Then
                strQry = "Select [Material].[BegSta] as [Begin], [MatDesc].[MatDesc] as [Description], [Material].[EndSta] as [End], '$' + format([MatDesc].[MatCost], '0.00') as [Cost], " &
                    "[Material].[EndSta] - [Material].[BegSta] As [TLF], '$' +  format(([Material].[EndSta] - [Material].[BegSta]) * [MatDesc].[MatCost], '0.00') as [TCost] " &
                    "from [Material] INNER JOIN [MatDesc] ON [Material].[MatKey] = [MatDesc].[MatKey] Where [Material].[AID] = " & alignID & " Order by [Material].[BegSta]"
            Else
                strQry = "Select [Material].[BegSta] as [Begin], [MatDesc].[MatDesc] as [Description], [Material].[EndSta] as [End], '$' + format([MatDesc].[MatCost], '0.00') as [Cost], " &
                    "[Material].[EndSta] - [Material].[BegSta] As [TLF], '$' +  format(([Material].[EndSta] - [Material].[BegSta]) * [MatDesc].[MatCost], '0.00') as [TCost] " &
                    "from [Material] INNER JOIN [MatDesc] ON [Material].[MatKey] = [MatDesc].[MatKey] Where [MatDesc].[MatDesc] = '" & SqlText(cbMaterialCost.EditValue) & "' And [Material].[AID] = " &
                    alignID & " Order by [Material].[BegSta]"
            End If

            rsMaterials.Open(strQry, globalDbs, 1, 3)
            Dim da As New OleDb.OleDbDataAdapter
            Dim dt As New DataTable
            da.Fill(dt, rsMaterials)
            grdMatCost.DataSource = dt
            Dim totCost As Double = 0.0
            lblTotalCost.Text = ""
            If rsMaterials.RecordCount > 0 Then
                rsMaterials.MoveFirst()
                While Not rsMaterials.EOF
                    totCost += CDbl(rsMaterials.Fields(5).Value.ToString.TrimStart("$"))
                    rsMaterials.MoveNext()
                End While
                lblTotalCost.Text = "$" & totCost
            End If
            rsMaterials.Close()
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Applies a saved view. The delete button is enabled for any selection above -1, the value the
    ''' other handlers use for no view. The grid reloads only if the view row exists. The current
    ''' sheet and material texts are passed along, so when both are non-empty they override the
    ''' filters saved with the view.
    ''' </summary>
    Private Sub cbViewSelect_EditValueChanged(sender As Object, e As EventArgs) Handles cbAllMatViewSelect.EditValueChanged
        Dim strQry As String
        Dim rsMatView As New ADODB.Recordset
        Try
            cmdAllMatDeleteSelectedView.Enabled = cbAllMatViewSelect.EditValue > -1

            If globalDbs.State = 0 Then globalDbs.Open(DwgDB)
            strQry = "Select ViewColumns from Report_View where ViewID = " & cbAllMatViewSelect.EditValue
            rsMatView.Open(strQry, globalDbs, 1, 3)
            If rsMatView.RecordCount > 0 Then
                loadMatBySheet(cbAllMatViewSelect.EditValue, cbSheet.SelectedText, cbMaterial.SelectedText)
            End If
            rsMatView.Close()
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' A right click anywhere on the sheet grid opens the report popup at the cursor; MousePosition
    ''' is in screen coordinates.
    ''' </summary>
    Private Sub grdMatbySheet_MouseDown(sender As Object, e As MouseEventArgs) Handles grdMatbySheet.MouseDown
        Dim objName As Object

        ' Detect a right click on the grid
        If e.Button = MouseButtons.Right Then
            ' grd.name is used to figure out which control was right clicked
            objName = sender.name
            If objName = Me.grdMatbySheet.Name Then
                PuReportPopupProp.ShowPopup(MousePosition)
            End If

        End If
    End Sub

    ''' <summary>
    ''' Exports the sheet grid to a user-chosen file. FilterIndex is 1-based, so 2 preselects the
    ''' .xls entry, and AddExtension appends .xls when the name has none. Cancelling the dialog
    ''' exports nothing.
    ''' </summary>
    Private Sub BBIExportToExcelProp_ItemClick(ByVal sender As System.Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles BBIExportToExcelProp.ItemClick

        ' define filter criteria of Files, Only specific files are shown here
        With sfd
            .Title = "Save Report to Excel"
            .InitialDirectory = System.Environment.GetFolderPath(Environment.SpecialFolder.Desktop)
            .Filter = "All Files (*.*)|*.*|Excel Files(*.XLS)|*.xls"
            .OverwritePrompt = True
            .AddExtension = True
            .FilterIndex = 2
            If .ShowDialog() <> DialogResult.OK Then Exit Sub
        End With

        glbU.ExportGridToExcel(grdviewMatbySheet, sfd.FileName)
    End Sub
    ''' <summary>
    ''' PDF counterpart of the Excel export above; it always writes the sheet grid.
    ''' </summary>
    Private Sub BBIExportToPDFProp_ItemClick(ByVal sender As System.Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles BBIExportToPDFProp.ItemClick

        ' define filter criteria of Files, Only specific files are shown here
        With sfd
            .Title = "Save Report to PDF"
            .InitialDirectory = System.Environment.GetFolderPath(Environment.SpecialFolder.Desktop)
            .Filter = "All Files (*.*)|*.*|Excel Files(*.PDF)|*.PDF"
            .OverwritePrompt = True
            .AddExtension = True
            .FilterIndex = 2
            If .ShowDialog() <> DialogResult.OK Then Exit Sub
        End With

        glbU.ExportGridToPDF(grdviewMatbySheet, sfd.FileName)
    End Sub
    ''' <summary>
    ''' Creates Report_View when it is missing, picking the SQL dialect from the connection string.
    ''' A string containing ":" or a double backslash is taken as a file path and gets Access/Jet
    ''' syntax (AUTOINCREMENT, TEXT, LONG). Any other string gets SQL Server syntax in the dbo
    ''' schema (IDENTITY, VARCHAR, INT). Failures are shown in a message box.
    ''' </summary>
    Private Sub AddReportViewTable()
        Dim strSQL As String
        Dim cnStr As String = ""
        Dim cnSchema As String = "dbo"
        Dim cn As Connection
        Try
            If TableExist("Report_View") Then Exit Sub

            If globalDbs.State = 0 Then
                Try
                    globalDbs.Open(DwgDB)
                    cnStr = DwgDB
                Catch ex As COMException
                    MsgBox(ex.Message)
                End Try
            ElseIf globalDbs.State = 1 Then       'Open
                Try
                    cnStr = DwgDB
                Catch ex As COMException
                    MsgBox(ex.Message)
                End Try
            End If

            ' VB strings have no escapes, so "\\" here is two literal backslashes, as in a network
            ' path.
            If globalDbs.ConnectionString.Contains(":") Or globalDbs.ConnectionString.Contains("\\") Then
                strSQL = String.Format("CREATE TABLE Report_View (ViewID AUTOINCREMENT PRIMARY KEY, ViewName TEXT(255), ViewColumns Text(255), ViewTitle TEXT(255), [User] Text(50), ProjID LONG)")
                globalDbs.Execute(strSQL)
            Else
                strSQL = String.Format("CREATE TABLE [" & cnSchema & "].Report_View (ViewID INT IDENTITY(1,1) PRIMARY KEY, ViewName VARCHAR(255), ViewColumns VARCHAR(255), " &
                                       " ViewTitle VARCHAR(255), [User] VARCHAR(50), ProjID INT)")
                globalDbs.Execute(strSQL)
            End If
        Catch ex As Exception
            MsgBox(ex.Message)
            Exit Sub
        End Try
    End Sub
    ''' <summary>
    ''' Adds the SheetNo and MatDesc columns that cmdSaveView inserts into. It runs on every save;
    ''' once the columns exist the database rejects the ALTER, and an error whose message contains
    ''' "already exists" is dropped silently.
    ''' </summary>
    Private Sub UpdateReportViewTable()
        Dim strSQL As String
        Dim cnStr As String = ""
        Dim cnSchema As String = "dbo"
        Dim cn As Connection
        Try
            If Not TableExist("Report_View") Then Exit Sub

            If globalDbs.State = 0 Then
                Try
                    globalDbs.Open(DwgDB)
                    cnStr = DwgDB
                Catch ex As COMException
                    MsgBox(ex.Message)
                End Try
            ElseIf globalDbs.State = 1 Then
                Try
                    cnStr = DwgDB
                Catch ex As COMException
                    MsgBox(ex.Message)
                End Try
            End If

            If globalDbs.ConnectionString.Contains(":") Or globalDbs.ConnectionString.Contains("\\") Then
                strSQL = String.Format("ALTER TABLE [Report_View] ADD Column [SheetNo] Text(255), Column [MatDesc] Text(255)")
            Else
                strSQL = String.Format("ALTER TABLE [" & cnSchema & "].[Report_View] ADD Column [SheetNo] VARCHAR(255), Column [MatDesc] VARCHAR(255)")
            End If

            globalDbs.Execute(strSQL)
        Catch ex As Exception
            If ex.Message.Contains("already exists") Then Exit Sub
            MsgBox(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Checks for a table by name through a separate OleDbConnection, which is disposed by Using.
    ''' DwgDB is used unless another connection string is given. In the four-element OLE DB
    ''' restriction array, index 2 is the table name, so any row returned means the table exists.
    ''' </summary>
    Public Shared Function TableExist(ByVal tblName As String, Optional ByVal cnnStr As String = "") As Boolean
        Dim cnn As String
        If cnnStr = "" Then cnn = DwgDB Else cnn = cnnStr
        Using cnn1 As New OleDb.OleDbConnection(cnn)
            cnn1.Open()
            TableExist = False
            Dim restrictions(3) As String
            restrictions(2) = tblName
            Dim dt = cnn1.GetSchema("Tables", restrictions)
            If dt.Rows.Count > 0 Then TableExist = True
        End Using
    End Function
    ''' <summary>
    ''' Saves the grid's current visible columns and filters as a named view, then reloads the view
    ''' list. The table is created and extended first because the insert needs SheetNo and MatDesc.
    ''' A name that matches an existing view for this project and page title is refused, and the
    ''' name box is cleared. The selected view is reset to -1 beforehand.
    ''' </summary>
    Private Sub cmdSaveView_Click(sender As Object, e As EventArgs) Handles cmdAllMatSaveView.Click
        Dim strQry, strQueryCurrentView As String
        Dim resLayoutName As String
        Dim strViewSheetNo As String
        Dim strViewMatDesc As String
        Dim rsCheckView As New ADODB.Recordset
        Dim alreadyExists As New List(Of String)

        Try
            AddReportViewTable()
            UpdateReportViewTable()
            cbAllMatViewSelect.EditValue = -1


            If globalDbs.State = 0 Then globalDbs.Open(DwgDB)
            ' The query is built only for the AllMat button tag; the open below relies on that
            ' tag.
            If sender.tag = "AllMat" Then
                strQry = "Select ViewID, ViewName from Report_View where ProjID = " & ProjectID & " and ViewTitle = '" & SqlText(navMatBySheet.Caption) & "'"
            End If

            ' add view name to database and then reload combo box with new added item 
            If globalDbs.State = 0 Then globalDbs.Open(DwgDB)
            '' Open recordset from table
            rsCheckView.Open(strQry, globalDbs, 1, 3)
            If rsCheckView.RecordCount > 0 Then
                rsCheckView.MoveFirst()
                While Not rsCheckView.EOF
                    alreadyExists.Add(rsCheckView.Fields("ViewName").Value)
                    rsCheckView.MoveNext()
                End While
            End If
            rsCheckView.Close()
            ' Exact string comparison against each stored name; the first duplicate aborts the
            ' save.
            For i = 0 To alreadyExists.Count - 1
                If tbAllMatViewName.Text = alreadyExists(i) Then
                    MsgBox("Duplicate View Name found. Please Create a New Name.", vbInformation, "Material Report")
                    If sender.tag = "AllMat" Then
                        tbAllMatViewName.Text = ""
                        cmdAllMatSaveView.Enabled = False
                    End If
                    Exit Sub
                End If
            Next

            Dim strColumns As String
            If sender.tag = "AllMat" Then
                ' Records the Name of each visible column, e.g. visible A and C give "A,C," before
                ' trimming. HideColumns matches these names later.
                For i = 0 To grdviewMatbySheet.Columns.Count - 1
                    If grdviewMatbySheet.Columns(i).Visible = True Then
                        strColumns &= grdviewMatbySheet.Columns(i).Name.ToString & ","
                    End If
                Next
            End If


            strColumns = strColumns.TrimEnd(",")
            If sender.tag = "AllMat" Then
                resLayoutName = "All Materials"
                ' The sheet is saved as its SID text, with "0" for All Sheets, which
                ' loadMatBySheet later converts with CInt. Both combos need a value here, because
                ' ToString on an empty EditValue throws into the message box.
                strViewSheetNo = cbSheet.EditValue.ToString
                strViewMatDesc = cbMaterial.EditValue.ToString
            End If
            strQry = "Insert into Report_View (ViewName, ViewColumns, ViewTitle, SheetNo, MatDesc, [User], ProjID) Values('" & SqlText(tbAllMatViewName.Text) & "', '" & SqlText(strColumns) & "', '" & SqlText(resLayoutName) & "', '" &
                SqlText(strViewSheetNo) & "', '" & SqlText(strViewMatDesc) & "', '" & SqlText(Environment.UserName) & "', " & ProjectID & ")"

            If globalDbs.State = 0 Then globalDbs.Open(DwgDB)
            globalDbs.Execute(strQry)
            tbAllMatViewName.Text = ""
            ' Clearing the name box disables the save button through its change handler, and the
            ' reload shows the new view.
            loadAllMatViews()

        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Saving needs a non-empty view name.
    ''' </summary>
    Private Sub tbAllMatViewName_EditValueChanged(sender As Object, e As EventArgs) Handles tbAllMatViewName.EditValueChanged
        cmdAllMatSaveView.Enabled = tbAllMatViewName.Text.Length > 0
    End Sub
    ''' <summary>
    ''' Deletes the selected view by ViewID. The records-affected count is read back, and only a
    ''' real deletion resets the selection, reloads the view list and shows the unfiltered grid.
    ''' </summary>
    Private Sub cmdDeleteSelectedView_Click(sender As Object, e As EventArgs) Handles cmdAllMatDeleteSelectedView.Click
        Dim strQry As String
        Dim effectRows As Long = 0
        Try
            If sender.tag = "AllMat" Then
                strQry = "Delete from Report_View where ViewID = " & cbAllMatViewSelect.EditValue
            End If

            If globalDbs.State = 0 Then globalDbs.Open(DwgDB)
            globalDbs.Execute(strQry, effectRows)

            If effectRows > 0 Then
                MsgBox("Current View deleted.", vbInformation, "Material Report")
                cbAllMatViewSelect.EditValue = -1
                loadAllMatViews()
                loadMatBySheet()
            End If

        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Closes the shared connection if it is open (state 1) and shows the calling form again.
    ''' </summary>
    Private Sub MaterialReports_FormClosed(sender As Object, e As FormClosedEventArgs) Handles MyBase.FormClosed
        If globalDbs.State = 1 Then globalDbs.Close()
        If Not IsNothing(MainForm) Then
            MainForm.show()
        End If
    End Sub

    ''' <summary>
    ''' Shared by both pages' PDF buttons. The grid exported is chosen by the selected page caption,
    ''' not by the button clicked.
    ''' </summary>
    Private Sub cmdExportPDF_Click(sender As Object, e As EventArgs) Handles cmdExportPDF.Click, cmdExportPDFMatCost.Click
        With sfd
            .Title = "Save Report to PDF"
            .InitialDirectory = System.Environment.GetFolderPath(Environment.SpecialFolder.Desktop)
            .Filter = "All Files (*.*)|*.*|Excel Files(*.PDF)|*.PDF"
            .OverwritePrompt = True
            .AddExtension = True
            .FilterIndex = 2
            If .ShowDialog() <> DialogResult.OK Then Exit Sub
        End With

        If navMaterial.SelectedPage.Caption = "All Materials" Then
            glbU.ExportGridToPDF(grdviewMatbySheet, sfd.FileName)
        ElseIf navMaterial.SelectedPage.Caption = "Material Cost" Then
            glbU.ExportGridToPDF(grdviewMatCost, sfd.FileName)
        End If

    End Sub

    ''' <summary>
    ''' Shared by both pages' Excel buttons, choosing the grid by the selected page as the PDF
    ''' handler does.
    ''' </summary>
    Private Sub cmdExportExcel_Click(sender As Object, e As EventArgs) Handles cmdExportExcel.Click, cmdExportExcelMatCost.Click
        With sfd
            .Title = "Save Report to Excel"
            .InitialDirectory = System.Environment.GetFolderPath(Environment.SpecialFolder.Desktop)
            .Filter = "All Files (*.*)|*.*|Excel Files(*.XLS)|*.xls"
            .OverwritePrompt = True
            .AddExtension = True
            .FilterIndex = 2
            If .ShowDialog() <> DialogResult.OK Then Exit Sub
        End With

        If navMaterial.SelectedPage.Caption = "All Materials" Then
            glbU.ExportGridToExcel(grdviewMatbySheet, sfd.FileName)
        ElseIf navMaterial.SelectedPage.Caption = "Material Cost" Then
            glbU.ExportGridToExcel(grdviewMatCost, sfd.FileName)
        End If
    End Sub

    ''' <summary>
    ''' Reloads the selected page every time it is chosen, so lookups and grids reflect any edits
    ''' made on the other page.
    ''' </summary>
    Private Sub navMaterial_SelectedPageChanged(sender As Object, e As SelectedPageChangedEventArgs) Handles navMaterial.SelectedPageChanged
        Try
            If navMaterial.SelectedPage.Caption = "All Materials" Then
                loadAllMaterials()
            ElseIf navMaterial.SelectedPage.Caption = "Material Cost" Then
                loadMaterialCost()
            End If
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Overwrites the unit cost of every MatDesc row with the chosen description, then rebuilds the
    ''' cost grid so Cost, TCost and the total reflect the new price. The numeric value is
    ''' concatenated as is, without quotes.
    ''' </summary>
    Private Sub cmdSaveUnitPrice_Click(sender As Object, e As EventArgs) Handles cmdSaveUnitPrice.Click
        Dim strQry As String
        Dim effectRows As Long = 0
        Try
            strQry = "UPDATE [MatDesc] SET [MatCost] = " & tbUnitPrice.Value & " WHERE [MatDesc] = '" & SqlText(cbMaterialCostSet.EditValue) & "'"
            If globalDbs.State = 0 Then globalDbs.Open(DwgDB)
            globalDbs.Execute(strQry, effectRows)
            loadMatCostGrid()
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Shows the chosen material's stored unit cost in the price box ready for editing. If no row
    ''' matches, the box keeps its previous value. The recordset is closed in Finally only when it
    ''' opened, so a failed open does not throw again.
    ''' </summary>
    Private Sub cbMaterialCostSet_EditValueChanged(sender As Object, e As EventArgs) Handles cbMaterialCostSet.EditValueChanged
        Dim strQry As String
        Dim rsMaterials As New ADODB.Recordset
        Try
            strQry = "Select [MatCost] From [MatDesc] where [MatDesc] = '" & SqlText(cbMaterialCostSet.EditValue) & "'"
            If globalDbs.State = 0 Then globalDbs.Open(DwgDB)
            rsMaterials.Open(strQry, globalDbs, 1, 3)
            If rsMaterials.RecordCount > 0 Then
                tbUnitPrice.Value = rsMaterials.Fields("MatCost").Value
            End If
        Catch ex As Exception

        Finally
            If rsMaterials.State = ADODB.ObjectStateEnum.adStateOpen Then rsMaterials.Close()
        End Try
    End Sub
End Class
