' Sets up the graph-view settings form when it loads. It fills the option lists and restores the
' GraphExtract settings into the controls. It then fills a feature lookup from MatCategory and
' binds a grid of graph-view records read from GVTable. popFeature and formActivate both open the
' shared globalDbs connection if it is closed, read through an ADODB recordset, and copy the rows
' into a DataTable with OleDbDataAdapter.Fill. formActivate builds its query from BorderID,
' BorderName, CBShowAllGraphs and NewGv, so the load handler sets NewGv before calling it.
Imports ADODB
Imports System.Data.OleDb

Partial Public Class frmGraphView
    Inherits DevExpress.XtraEditors.XtraForm

    Private Sub frmGraphView_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Call SetFormTransparentcy(Me)


        Me.Tag = "Opened"

        cboObjType.Properties.Items.Add("CROSS")
        cboObjType.Properties.Items.Add("PLUS")
        cboObjType.Properties.Items.Add("CIRCLE")
        cboObjType.Properties.Items.Add("BOX")

        cboYAxis.Properties.Items.Add("Left")
        cboYAxis.Properties.Items.Add("Right")
        cboYAxis.Properties.Items.Add("Both")
        cboYAxis.Properties.Items.Add("None")

        CBShowAllGraphs.Visible = True


        cboObjLayer.Text = US.GetSettings("AlignmentDB", "GraphExtract", "ObjLayer", "OBJECT", "<DEFAULT>", "<NA>")
        TbMaxDist.Text = US.GetSettings("AlignmentDB", "GraphExtract", "LinegraphMaxDistance", "0", "<DEFAULT>", "<NA>")
        tbObjSize.Text = US.GetSettings("AlignmentDB", "GraphExtract", "ObjSize", 0.01, "<DEFAULT>", "<NA>")
        cboObjType.Text = US.GetSettings("AlignmentDB", "GraphExtract", "ObjType", "CROSS", "<DEFAULT>", "<NA>")
        cbMinorGrid.Text = US.GetSettings("AlignmentDB", "GraphExtract", "MinorGrid", "GRID2", "<DEFAULT>", "<NA>")
        cbMajorGrid.Text = US.GetSettings("AlignmentDB", "GraphExtract", "MajorGrid", "GRID1", "<DEFAULT>", "<NA>")
        tbVerScale.Text = US.GetSettings("AlignmentDB", "GraphExtract", "VerScale", "200.0", "<DEFAULT>", "<NA>")
        cbGridStaLayer.Text = US.GetSettings("AlignmentDB", "GraphExtract", "GridStaLayer", "TEXT", "<DEFAULT>", "<NA>")
        tbGridStaTxtHt.Text = US.GetSettings("AlignmentDB", "GraphExtract", "GridStaTxtHt", "0.09375", "<DEFAULT>", "<NA>")
        tbGridStaTxtAng.Text = US.GetSettings("AlignmentDB", "GraphExtract", "GridStaTxtAng", "0.0", "<DEFAULT>", "<NA>")
        tbGridStaFont.Text = US.GetSettings("AlignmentDB", "GraphExtract", "GridStaFont", "romans", "<DEFAULT>", "<NA>")
        cbDrawGrid.Checked = US.GetSettings("AlignmentDB", "GraphExtract", "DrawGrid", True, "<DEFAULT>", "<NA>")
        cbShowStations.Checked = US.GetSettings("AlignmentDB", "GraphExtract", "ShowStations", True, "<DEFAULT>", "<NA>")
        cbStaLocation.Checked = US.GetSettings("AlignmentDB", "GraphExtract", "ShowStationsAbove", False, "<DEFAULT>", "<NA>")
        tbMinorGridLn.Text = US.GetSettings("AlignmentDB", "GraphExtract", "MinorGridLN", "1", "<DEFAULT>", "<NA>")
        tbMLProfText.Text = US.GetSettings("AlignmentDB", "GraphExtract", "MLProfText", "0.08", "<DEFAULT>", "<NA>")
        tbVSpace.Text = US.GetSettings("AlignmentDB", "GraphExtract", "VSpace", "10.0", "<DEFAULT>", "<NA>")
        tbHSpace.Text = US.GetSettings("AlignmentDB", "GraphExtract", "HSpace", "10.0", "<DEFAULT>", "<NA>")
        tbMin.Text = US.GetSettings("AlignmentDB", "GraphExtract", "RangeMin", "0.0", "<DEFAULT>", "<NA>")
        tbMax.Text = US.GetSettings("AlignmentDB", "GraphExtract", "RangeMax", "1000.0", "<DEFAULT>", "<NA>")
        cbAutoScale.Checked = US.GetSettings("AlignmentDB", "GraphExtract", "AutoScale", True, "<DEFAULT>", "<NA>")
        cbUserDatum.Checked = US.GetSettings("AlignmentDB", "GraphExtract", "cbUserDatum", False, "<DEFAULT>", "<NA>")
        cbInvertY.Checked = US.GetSettings("AlignmentDB", "GraphExtract", "cbInvertY", False, "<DEFAULT>", "<NA>")
        tbUserDatum.Text = US.GetSettings("AlignmentDB", "GraphExtract", "tbUserDatum", "0.0", "<DEFAULT>", "<NA>")
        ' The actual min and max are restored only while TGBlock is unchecked; when it is checked,
        ' these boxes keep whatever they already hold.
        If TGBlock.Checked = False Then
            tbActualMin.Text = US.GetSettings("AlignmentDB", "GraphExtract", "tbActualMin", "0.0", "<DEFAULT>", "<NA>")
            tbActualMax.Text = US.GetSettings("AlignmentDB", "GraphExtract", "tbActualMax", "0.0", "<DEFAULT>", "<NA>")
        End If
        cboYAxis.Text = US.GetSettings("AlignmentDB", "GraphExtract", "cboYAxis", "Left", "<DEFAULT>", "<NA>")
        ' The station-location option depends on stations being shown. If ShowStations was saved
        ' as False, a saved ShowStationsAbove of True is disabled and cleared here.
        cbStaLocation.Enabled = cbShowStations.Checked
        If cbShowStations.Checked = False Then cbStaLocation.Checked = False
        If IsDBNull(cbDrawGrid.Checked) Then cbDrawGrid.Checked = True
        ' NewGv is the opposite of CBShowAllGraphs. With the box unchecked, NewGv is True, so
        ' formActivate reads every GVTable row and ignores any border.
        If CBShowAllGraphs.Checked = True Then
            NewGv = False
        Else
            NewGv = True
        End If
        Call popFeature()
        ' Zero is passed by reference as the row handle, so the first grid row gets focus after
        ' the load.
        Dim x As Integer = 0
        Call formActivate(x)
        ' If the restored text matches none of the four items, no index is selected, so the first
        ' item, Left, is used.
        If cboYAxis.SelectedIndex < 0 Then cboYAxis.SelectedIndex = 0
    End Sub
    Private Sub popFeature()
        Dim rst As New ADODB.Recordset
        Dim SQL As String

        ' Only categories with MatEvent of 2 or more are listed, sorted by category. MatCODE
        ' serves as both the shown text and the value.
        SQL = "select [MatCategory],[MatCODE] from [MatCategory] where [MatEvent] >= 2 order by [MatCategory];"

        ' State 0 is the ADO closed state, so the shared connection is opened only when it is not
        ' already open.
        If globalDbs.State = 0 Then globalDbs.Open(DwgDB)
        rst.Open(SQL, globalDbs, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockOptimistic)
        ' The source is cleared first, so an empty result leaves the lookup with no rows instead
        ' of data from an earlier load.
        cboFeature.Properties.DataSource = Nothing
        If rst.RecordCount > 0 Then
            Dim adp As New OleDbDataAdapter()
            Dim dataSet As New DataTable
            ' This Fill overload takes the ADODB recordset as its source object and copies its
            ' rows into the table.
            adp.Fill(dataSet, rst)
            cboFeature.Properties.DataSource = dataSet
            cboFeature.Properties.DisplayMember = "MatCODE"
            cboFeature.Properties.ValueMember = "MatCODE"
        End If
        rst.Close()

    End Sub
    Private Sub formActivate(Optional ByRef Handle As Integer = 0)
        Dim rst As New ADODB.Recordset
        Dim SQL As String

        ' Closing here does not return from the method, so the query below still runs.
        If ExitForms = True Then
            Me.Close()
        End If

        Try
            ' The columns are cleared so that PopulateColumns rebuilds them from the fields of
            ' whichever query runs. The border queries add BID and Height, and the band query does
            ' not.
            lstGView.Columns.Clear()
            lstGV.DataSource = Nothing
            '  this query/essay is for latest version
            SQL = "select * from [GVTable]  order by [feature],[drawgrid],[Name]"
            ' For example, with BorderID 5, a non-empty BorderName and show-all checked, the rows
            ' are the graph views of every band of border 5, with each band's UserDefBand height,
            ' in band priority order.
            If BorderID > 0 And BorderName <> "" And CBShowAllGraphs.Checked Then
                SQL = "SELECT GVTable.*, Border.BID, UserDefBand.Height FROM ([BAND] INNER JOIN GVTable ON [BAND].GVID = GVTable.GVID) INNER JOIN (Border INNER JOIN UserDefBand ON Border.BID = UserDefBand.BID) ON [BAND].BName = UserDefBand.BName Where (((Border.BID) = " & BorderID & "))ORDER BY GVTable.Feature, [BAND].Priority;"
                If CBShowAllGraphs.Checked = False Then
                    SQL = "SELECT GVTable.*, Border.BID, UserDefBand.Height, UserDefBand.Used FROM Border INNER JOIN (([BAND] INNER JOIN GVTable ON [BAND].GVID = GVTable.GVID) INNER JOIN UserDefBand ON [BAND].BName = UserDefBand.BName) ON Border.BID = UserDefBand.BID Where (((Border.BID) = " & BorderID & ") And ((UserDefBand.Used) = -1))ORDER BY GVTable.Feature, [BAND].Priority"
                    Me.Text = "Graph View Settings of Used Bands for Current Border"
                Else
                    Me.Text = "Graph View Settings of All Bands"
                End If
            Else
                ' Without a border, every GVTable row linked to a band is read. A row joined to
                ' several bands appears once for each band.
                SQL = "SELECT GVTable.* FROM [BAND] INNER JOIN GVTable ON [BAND].GVID = GVTable.GVID ORDER BY GVTable.Feature, [BAND].Priority;"
            End If


            ' When NewGv is set, this replaces every query chosen above.
            If NewGv = True Then SQL = "select * from [GVTable] order by [feature],[drawgrid],[Name]"

            If globalDbs.State = 0 Then globalDbs.Open(DwgDB)
            rst.Open(SQL, globalDbs, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockOptimistic)
            If rst.RecordCount > 0 Then
                Dim adp As New OleDbDataAdapter()
                Dim dataSet As New DataTable
                adp.Fill(dataSet, rst)
                lstGV.DataSource = dataSet
                ' Columns are created only when none exist, and only name and feature are left
                ' visible.
                If lstGView.Columns.Count < 1 Then lstGView.PopulateColumns()
                For Each col As DevExpress.XtraGrid.Columns.GridColumn In lstGView.Columns
                    Select Case col.FieldName.ToString.ToLower
                        Case "name"
                            col.Visible = True
                        Case "feature"
                            col.Visible = True
                        Case Else
                            col.Visible = False
                    End Select
                Next
                ' This focuses the row handle passed by the caller; the load handler passes 0.
                lstGView.FocusedRowHandle = Handle
            End If
            rst.Close()
            ' Dirty is cleared after any successful read, including one that returns no rows and
            ' leaves the grid empty.
            Dirty = False
        Catch ex As Exception
            ' The recordset is closed only if it is still open, so an error raised before or after
            ' Open does not cause a second error on Close.
            If rst.State <> ADODB.ObjectStateEnum.adStateClosed Then rst.Close()
            MsgBox(ex.Message)
            If IsNothing(globalRst) Then Exit Sub
        End Try
    End Sub

End Class
