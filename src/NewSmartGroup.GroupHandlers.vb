' Holds the group and border handlers of the smart-group form, all reading and writing the drawing
' database named by DwgDB through ADODB. GetLineCoordinates turns a station range into a border
' rectangle sized from the selected border's draw-area height, returning the corners and edges
' through its ByRef arrays. The group handlers keep the group lookup, its sheet grid and the Show
' button in step. The lookup and the grid share the lazily opened connection globalDbs, which is
' left open. Both filter on alignID, and the grid also filters on the selected GroupID.
Imports System.Data.OleDb
Imports ADODB
Partial Public Class NewSmartGroup
    Inherits DevExpress.XtraEditors.XtraForm

    ''' <summary>
    ''' If the border is not found, or the start and end agree to two decimals, the method returns
    ''' early and leaves every ByRef output as the caller passed it. plArray needs at least 8 slots
    ''' and each edge array needs at least 4.
    ''' </summary>
    Private Sub GetLineCoordinates(ByVal dStart As Double, ByVal dEnd As Double, ByRef mvpt1() As Double, ByRef ang As Double, ByRef plArray() As Double, ByRef LeftplArray() As Double,
                            ByRef RightplArray() As Double, ByRef TopplArray() As Double, ByRef BottomplArray() As Double, ByVal is2d As Boolean)


        Dim BorderProps As New BSD_Borders_cls
        Dim mvpt0(2) As Double
        Dim mvpt2(2) As Double  'Bottom Left
        Dim mvpt3(2) As Double  'Bottom Right
        Dim mvpt4(2) As Double  'Top Left
        Dim mvpt5(2) As Double  'Top Right

        Dim ret As Integer
        Dim ptDis As Double
        Dim RecordSet As New ADODB.Recordset
        Dim connection As New ADODB.Connection
        Dim strSQL As String

        'Get Border Draw Area Parameters
        strSQL = "select * from [border] WHERE [BorderName] =" & "'" & DdBorder.Text.Replace("'", "''") & "'"
        If connection.State = ObjectStateEnum.adStateClosed Then
            connection.Open(DwgDB)
        End If
        RecordSet.Open(strSQL, connection, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockOptimistic)
        If RecordSet.RecordCount = 0 Then
            RecordSet.Close()
            If connection.State = ObjectStateEnum.adStateOpen Then connection.Close()
            Return 'no match found
        End If
        ' Only the draw-area height is read, and only from the first matching row.
        BorderProps.BdrDrwH = RecordSet.Fields("HgtDrawArea").Value
        RecordSet.Close()
        If connection.State = ObjectStateEnum.adStateOpen Then connection.Close()
        RecordSet = Nothing
        connection = Nothing

        If Math.Round(dStart, 2) = Math.Round(dEnd, 2) Then Return

        If GroupStaType <> 1 Then
            ret = glbU.calc_endpt(dStart, dEnd)
        Else
            ret = glbU.calc_endptSS(dStart, dEnd)
        End If

        'Layout Record-------------------------------
        If is2d = False Then
            ' Each calc_ptFrom call leaves its result in ptCalcX and ptCalcY, so those values must
            ' be copied before the next call overwrites them. In 3D mode the points come from
            ' calc_ptFromSSta, and in 2D mode from calc_ptFromHSta.
            glbU.calc_ptFromSSta(dStart, 10)
            mvpt1(0) = ptCalcX
            mvpt1(1) = ptCalcY
            mvpt1(2) = 0.0
            glbU.calc_ptFromSSta(dEnd, 10)
            mvpt0(0) = ptCalcX
            mvpt0(1) = ptCalcY
            mvpt0(2) = 0.0
        Else
            glbU.calc_ptFromHSta(dStart, 10)
            mvpt1(0) = ptCalcX
            mvpt1(1) = ptCalcY
            mvpt1(2) = 0.0
            glbU.calc_ptFromHSta(dEnd, 10)
            mvpt0(0) = ptCalcX
            mvpt0(1) = ptCalcY
            mvpt0(2) = 0.0
        End If
        ' The rectangle's length is the straight-line distance between the two station points, not
        ' the station difference.
        ptDis = BSD_Cmath.Dis2D(mvpt1(0), mvpt1(1), mvpt0(0), mvpt0(1))
        '--------- Border Polyline-------------------------------------------------
        mvpt2(0) = mvpt1(0)
        ' The half-height is draw height × 0.5 × scale, and it is multiplied by 12 when ProjUnits
        ' is 2. For example, a height of 20 at scale 50 gives 500, or 6000 in US units.
        If ProjUnits = 2 Then   'US Unit
            mvpt2(1) = mvpt1(1) - (BorderProps.BdrDrwH * 0.5 * CDbl(tbScale.Value)) * 12
        Else
            mvpt2(1) = mvpt1(1) - (BorderProps.BdrDrwH * 0.5 * CDbl(tbScale.Value))
        End If
        mvpt4(0) = mvpt1(0)
        If ProjUnits = 2 Then   'US Unit
            mvpt4(1) = mvpt1(1) + (BorderProps.BdrDrwH * 0.5 * CDbl(tbScale.Value)) * 12
        Else
            mvpt4(1) = mvpt1(1) + (BorderProps.BdrDrwH * 0.5 * CDbl(tbScale.Value))
        End If
        ' The rectangle is laid out axis-aligned from mvpt1 along +X. The direction to mvpt0 is
        ' returned separately in ang.
        mvpt3(0) = mvpt1(0) + ptDis
        mvpt3(1) = mvpt2(1)                                'bottom calculations
        mvpt5(0) = mvpt1(0) + ptDis
        mvpt5(1) = mvpt4(1)                                'Top Calculations
        ang = BSD_Acad_Utilities.AngleFromXAxis(mvpt1, mvpt0)

        ' The corners run bottom-left, bottom-right, top-right, top-left, giving a closed
        ' counter-clockwise outline.
        plArray(0) = mvpt2(0) : plArray(1) = mvpt2(1) : plArray(2) = mvpt3(0) : plArray(3) = mvpt3(1)
        plArray(4) = mvpt5(0) : plArray(5) = mvpt5(1) : plArray(6) = mvpt4(0) : plArray(7) = mvpt4(1)

        TopplArray(0) = mvpt5(0) : TopplArray(1) = mvpt5(1) : TopplArray(2) = mvpt4(0) : TopplArray(3) = mvpt4(1)
        BottomplArray(0) = mvpt2(0) : BottomplArray(1) = mvpt2(1) : BottomplArray(2) = mvpt3(0) : BottomplArray(3) = mvpt3(1)
        ' Each edge array is a two-point segment. Left runs top to bottom, and right runs bottom
        ' to top.
        LeftplArray(0) = mvpt4(0) : LeftplArray(1) = mvpt4(1) : LeftplArray(2) = mvpt2(0) : LeftplArray(3) = mvpt2(1)
        RightplArray(0) = mvpt3(0) : RightplArray(1) = mvpt3(1) : RightplArray(2) = mvpt5(0) : RightplArray(3) = mvpt5(1)

    End Sub

    Private Sub cbToEdge_CheckedChanged(sender As Object, e As EventArgs) Handles cbToEdge.CheckedChanged

    End Sub


    Private Sub dbGroup_EditValueChanged(sender As Object, e As EventArgs) Handles dbGroup.EditValueChanged
        ' When nothing is selected, the Show button is disabled and the grid is left unchanged.
        If dbGroup.EditValue Is Nothing Or dbGroup.ItemIndex = -1 Then
            cmdShowTemp.Enabled = False
            Exit Sub
        End If
        cmdShowTemp.Enabled = True

        GroupID = dbGroup.EditValue
        refreshGroupGridView()
    End Sub

    Private Sub cmdDeleteGroup_Click(sender As Object, e As EventArgs) Handles cmdDeleteGroup.Click
        If dbGroup.EditValue Is Nothing Then
            MsgBox("Please select a group that you want to delete!")
            Exit Sub
        End If

        If MsgBox("Confirm Delete Selected Groups?", MsgBoxStyle.YesNo + MsgBoxStyle.Question, "Confirm") = MsgBoxResult.No Then Exit Sub

        If globalDbs.State = ObjectStateEnum.adStateClosed Then globalDbs.Open(DwgDB)
        ' The group's sheets are deleted before the group row, both limited to the current
        ' alignment.
        Dim sQuery As String = "DELETE FROM [Sheet] where [AID]=" & alignID & " AND [GroupID]=" & dbGroup.EditValue
        globalDbs.Execute(sQuery)
        sQuery = "DELETE FROM [Group] where [AID]=" & alignID & " AND [GroupID]=" & dbGroup.EditValue
        globalDbs.Execute(sQuery)

        ' Rebinding the lookup may clear the selection, so the grid is refreshed only while a
        ' group is still selected.
        refreshGroupLookup()
        If dbGroup.EditValue Is Nothing Then Exit Sub
        refreshGroupGridView()
        If dbGroup.ItemIndex = -1 Then
            cmdShowTemp.Enabled = False
        End If

    End Sub

    Private Sub refreshGroupLookup()
        Dim sQuery As String = "select [GroupID], [Gr_Name], [Gr_Description], [BorderID] from [Group] where [AID]=" & alignID
        Dim oRecordset As New ADODB.Recordset
        ' The data source is cleared before the new table is bound so that the lookup shows no
        ' stale rows during the reload.
        dbGroup.Properties.DataSource = Nothing
        If globalDbs.State = ObjectStateEnum.adStateClosed Then globalDbs.Open(DwgDB)
        oRecordset.Open(sQuery, globalDbs, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockOptimistic)
        Dim da As New OleDbDataAdapter()
        Dim dt As New DataTable

        ' OleDbDataAdapter.Fill copies the ADODB recordset's rows into the DataTable, so the
        ' recordset can be closed afterwards.
        da.Fill(dt, oRecordset)
        dbGroup.Properties.DataSource = dt

        dbGroup.Properties.DisplayMember = "Gr_Name"
        dbGroup.Properties.ValueMember = "GroupID"
        oRecordset.Close()
    End Sub

    Private Sub refreshGroupGridView()
        ' Because the grid is cleared first, a group with no sheets leaves it empty.
        GroupGrid.DataSource = Nothing

        ' Sheets are listed in order of beginning station.
        Dim sQuery As String = "select [SheetNo], [DWGName], [Beg_Sta], [End_Sta] from [Sheet] where [AID]=" & alignID & " AND [GroupID]=" & dbGroup.EditValue & " order by [Beg_Sta]"
        Dim oRecordset As New ADODB.Recordset

        If globalDbs.State = ObjectStateEnum.adStateClosed Then globalDbs.Open(DwgDB)
        oRecordset.Open(sQuery, globalDbs, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockOptimistic)
        If oRecordset.RecordCount > 0 Then
            Using da As New OleDbDataAdapter()
                Dim dt As New DataTable

                da.Fill(dt, oRecordset)
                GroupGrid.DataSource = dt

            End Using
        End If
        oRecordset.Close()

    End Sub

    Private Sub cmdShowTemp_Click(sender As Object, e As EventArgs) Handles cmdShowTemp.Click

    End Sub

    Private Sub cbMLPerp_CheckedChanged(sender As Object, e As EventArgs) Handles cbMLPerp.CheckedChanged
        ' The two options are exclusive in the UI, so cbToEdge is disabled whenever cbMLPerp is
        ' checked.
        If cbMLPerp.Checked Then
            cbToEdge.Enabled = False
        Else
            cbToEdge.Enabled = True
        End If
    End Sub


    Private Sub btnBorderRefresh_Click(sender As Object, e As EventArgs) Handles btnBorderRefresh.Click
        ' Reloads the border list so that borders added to the database since the form opened
        ' become available.
        BindBorders()
    End Sub

End Class
