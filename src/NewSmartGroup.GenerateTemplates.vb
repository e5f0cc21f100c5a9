' Creates a smart group of drawing sheets along the current alignment and stores it in the drawing
' database. The click handler first saves the form's options and inserts a group row. It then
' walks the alignment from its first to its last station in fixed-length steps. For each step,
' GetLineOnRoute draws a temporary lightweight polyline through the stored alignment points,
' ConstructSmartTemp reads that sheet's mid-edge points from it, and the polyline is deleted
' again. Per-sheet values build up in parallel ArrayLists that share one index per sheet. They are
' written as sheet rows under the new GroupID only after the walk ends.
Imports Autodesk.AutoCAD.Interop
Imports DevExpress.XtraEditors

Partial Public Class NewSmartGroup
    Inherits DevExpress.XtraEditors.XtraForm

    ''' <summary>
    ''' Validates the form, then writes one group row followed by one sheet row per step along the
    ''' alignment. Every exit before the sheet loop leaves no sheet rows. An exit inside the walk
    ''' leaves the group row already inserted.
    ''' </summary>
    Private Sub cmdGenerateTemp_Click(sender As Object, e As EventArgs) Handles cmdGenerateTemp.Click
        Dim StationPerSheet As Double
        Dim i As Integer, SheetPT As Double, StationPrecision As Object, SheetPad As Double, OrigDwgNo As Integer
        Dim SheetPrecision
        Dim SheetNo
        Dim fullsheet As Double
        Dim Sheet_Start As Double, Last_Sheet_End As Double, Sheet_End As Double, Last_Sheet_Start As Double
        Dim BegDis, EndDis
        Dim xx As Integer, yy As Integer, ZZ As Integer, PrecMask As String

        Dim pRs As New ADODB.Recordset
        Dim pRsSheetExt As New ADODB.Recordset
        Dim strSQL As String

        ' create this for each sheets
        Dim alStaBeg As New ArrayList
        Dim alSheetBeg As New ArrayList
        Dim alSheetEnd As New ArrayList
        Dim alSlopeStaBeg As New ArrayList
        Dim alSlopeStaEnd As New ArrayList
        Dim alSheetNo As New ArrayList
        Dim alMidLtPtX As New ArrayList
        Dim alMidLtPtY As New ArrayList
        Dim alMidRtPtX As New ArrayList
        Dim alMidRtPtY As New ArrayList
        Dim alModified As New ArrayList

        Dim locStaBeg As Double, locStaEnd As Double, locStaIncr As Double
        Dim screenoutput As Boolean
        Dim DwgNoPrec As Integer

        Dim locSlopeStaBeg As Double, locSlopeStaEnd As Double
        Dim locNewSlopeStaBeg As Double, locNewSlopeStaEnd As Double
        Dim locStaType As Integer
        Dim is2D As Boolean

        If DdBorder.EditValue < 0 Then
            MsgBox("Please select available border first.", vbInformation, "Create Smart Group")
            Exit Sub
        End If

        ' Stores the form's choices under the AlignmentDB/SheetExtract registry section before any
        ' database work, so they are saved even if generation stops later.
        SaveSetting("AlignmentDB", "SheetExtract", "Border", CStr(DdBorder.EditValue))
        SaveSetting("AlignmentDB", "SheetExtract", "Prefix", CStr(tbPrefix.Text))
        SaveSetting("AlignmentDB", "SheetExtract", "DWGNoPrefix", Trim(CStr(tbDwgNoPrefix.Text)))
        SaveSetting("AlignmentDB", "SheetExtract", "DWGNo", Trim(CStr(tbDWGNo.Text)))
        SaveSetting("AlignmentDB", "SheetExtract", "DWGNoIncr", tbDwgNoIncr.Text)
        SaveSetting("AlignmentDB", "SheetExtract", "Overlap", tbOverlap.Text)
        SaveSetting("AlignmentDB", "SheetExtract", "OverlapOption", obOverlap.Checked)
        SaveSetting("AlignmentDB", "SheetExtract", "ToEdgeOption", cbToEdge.Checked)

        ' The begin pad is used again when the sheet rows are written, where it shortens each
        ' sheet's end station.
        padBeg = tbBegDis.Text
        padEnd = tbEndDis.Text

        Try
            ' The start number is read before the group row is written, so leaving here writes
            ' nothing.
            OrigDwgNo = CInt(tbDWGNo.Text)
        Catch ex As OverflowException
            MsgBox("Start Drawing No. outside bounds of an integer! Please reduce length of value", vbInformation, "New Smart Group")
            Exit Sub
        Catch ex As InvalidCastException
            MsgBox("Start Drawing No. must be a whole number.", vbInformation, "New Smart Group")
            Exit Sub
        End Try

        ' Reopens the shared connection only when it is closed. The same check is repeated before
        ' the sheet insert because the walk in between runs for a long time.
        If globalDbs.State = ADODB.ObjectStateEnum.adStateClosed Then globalDbs.Open(DwgDB)

        ' The mask zero-pads drawing numbers to the width that was typed, since CInt drops leading
        ' zeros. For example, "007" gives length 3, mask "0##", and number 7, which formats back
        ' to "007". Inputs longer than 7 characters share the 8-digit mask.
        DwgNoPrec = Len(tbDWGNo.Text)
        If DwgNoPrec = 0 Then
            PrecMask = "0"
        ElseIf DwgNoPrec = 1 Then
            PrecMask = "0"
        ElseIf DwgNoPrec = 2 Then
            PrecMask = "0#"
        ElseIf DwgNoPrec = 3 Then
            PrecMask = "0##"
        ElseIf DwgNoPrec = 4 Then
            PrecMask = "0###"
        ElseIf DwgNoPrec = 5 Then
            PrecMask = "0####"
        ElseIf DwgNoPrec = 6 Then
            PrecMask = "0#####"
        ElseIf DwgNoPrec = 7 Then
            PrecMask = "0######"
        Else
            PrecMask = "0#######"
        End If

        ' Opens a single-row, updatable recordset only to get a cursor for AddNew. The existing
        ' row itself is not used.
        strSQL = "select top 1 * from [group]"
        pRs.Open(strSQL, globalDbs, ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockOptimistic)

        With pRs
            .AddNew()
            .Fields("Gr_name").value = tbName.Text
            .Fields("Gr_Description").value = tbDesc.Text
            .Fields("scale").value = tbScale.Text ' used for pline gen
            .Fields("BorderID").value = DdBorder.GetSelectedDataRow.Item("bid") ' used for pline gen

            .Fields("Aid").value = alignID

            If tbDir.Text <> "" Then
                .Fields("directory").value = tbDir.Text
            End If
            .Fields("PadBegSht").value = tbBegDis.Text 'is used when carving up sheets
            .Fields("PadEndSht").value = tbEndDis.Text 'is used when carving up sheets

            If obHorizontal.Checked = True Then
                .Fields("statype").value = 0
                locStaType = 0
            ElseIf obSlope.Checked = True Then
                .Fields("statype").value = 1
                locStaType = 1
            End If

            ' The to-edge option is stored as the sentinel -1. Otherwise an overlap is written
            ' only when the text is present and positive, so zero or blank leaves the field unset.
            If cbToEdge.Checked = True Then
                .Fields("Overlap").value = -1
            Else
                If tbOverlap.Text <> "" AndAlso CDbl(tbOverlap.Text) > 0 Then .Fields("Overlap").value = CDbl(tbOverlap.Text)
            End If

            .Fields("Perp2Line").value = cbMLPerp.Checked ' used for guiding point

            .Fields("createdby").value = System.Environment.UserName
            .Fields("date_created").value = FormatDateTime(Now, DateFormat.ShortDate)

            ' After Update, MoveLast is expected to land on the new row so its GroupID can be
            ' read. Every sheet row written below links to the group through this value.
            .Update()
            .MoveLast()
            GroupID = .Fields("GroupID").value
        End With
        pRs.Close()

        xx = 0 ' sheet count
        ' yy is the index of the last station. The summary labels and totLF are only filled when
        ' the alignment has at least two stations.
        yy = UBound(alignSTAs)
        StationPerSheet = CDbl(tbScale.Text)
        SheetPT = CDbl(tbinches.Text)
        StationPrecision = CInt(US.GetSettings("AlignmentDB", "SheetExtract", "StaPrec", 1, "<DEFAULT>", "<NA>"))
        SheetPrecision = "##000.00"

        If yy > 0 Then
            lblBsta.Text = Format(alignSTAs(0), "#0+00.00")
            lblEsta.Text = Format(alignSTAs(yy), "#0+00.00")
            lblTotLF.Text = Format(alignSTAs(yy) - alignSTAs(0), "###0.00")
            lblTotLFSS.Text = Format(alignSSTAs(yy) - alignSSTAs(0), "###0.00")

            If obHorizontal.Checked = True Then
                totLF = alignSTAs(yy) - alignSTAs(0)
            Else
                totLF = alignSSTAs(yy) - alignSSTAs(0)
            End If
        End If

        ' Reuses the status form when possible. If it was disposed after an earlier run, a new one
        ' is created.
        If IsNothing(FrmStatus) Then FrmStatus = New TemplateStatus
        Try
            FrmStatus.Show(Me)
        Catch ex As ObjectDisposedException
            FrmStatus = New TemplateStatus
            FrmStatus.Show(Me)
        Catch ex As Autodesk.AutoCAD.Runtime.Exception
            FrmStatus.Visible = True
        End Try

        ' Horizontal mode walks plain stations and asks GetLineOnRoute for the Station column.
        ' Slope mode walks slope stations instead.
        If obHorizontal.Checked = True Then
            locStaBeg = alignSTAs(0)
            locStaEnd = alignSTAs(yy)
            is2D = True
        Else
            locStaBeg = alignSSTAs(0)
            locStaEnd = alignSSTAs(yy)
            is2D = False
        End If

        Dim nSheet As Integer = 0

        ' The walk starts with the previous end set to the first station, so the first step begins
        ' there.
        locSlopeStaEnd = locStaBeg
        FrmStatus.ProgressBarControl1.Properties.Minimum = 0
        ' The progress range is the walked length rounded to an integer. The bar value is the
        ' distance already covered.
        FrmStatus.ProgressBarControl1.Properties.Maximum = CInt(locStaEnd - locStaBeg)
        ' this loops thru the alignment to create temp polylines which would simulate drawing template(s)
        Do Until locSlopeStaEnd >= locStaEnd
            FrmStatus.ProgressBarControl1.EditValue = locSlopeStaEnd - locStaBeg

            ' The step length is reread on every pass. A zero or negative step would never
            ' advance, so it stops the run.
            locStaIncr = CDbl(Tblf.Text)
            If locStaIncr <= 0 Then
                FrmStatus.Hide()
                MsgBox("Sheet length must be greater than zero.", vbInformation, "New Smart Group")
                Exit Sub
            End If
            locSlopeStaBeg = locSlopeStaEnd
            ' The end is clamped to the last station. For example, stations 0 to 250 with a step
            ' of 100 give sheets 0–100, 100–200 and 200–250, so nSheet ends at 3.
            locSlopeStaEnd = locSlopeStaEnd + locStaIncr

            ' find which is >= this end-sta
            If locSlopeStaEnd >= locStaEnd Then locSlopeStaEnd = locStaEnd

            ' GetLineOnRoute leaves its result in pPolyline. Nothing there means the drawing or
            ' AutoCAD call failed, and the walk is abandoned.
            GetLineOnRoute(locSlopeStaBeg, locSlopeStaEnd, locStaIncr, locStaEnd, is2D)
            If pPolyline Is Nothing Then
                FrmStatus.Hide()
                Exit Sub
            End If
            ' The mid-edge points and modified flag left by this call are appended right after it.
            ' This keeps all the lists aligned at the same sheet index.
            ConstructSmartTemp(pPolyline, locSlopeStaBeg, locSlopeStaEnd, locStaIncr, alStaBeg, locStaEnd, alSheetNo, MidLeftPtX, MidLeftPtY, MidRightPtX, MidRightPtY, bModified, is2D)

            alMidLtPtX.Add(MidLeftPtX)
            alMidLtPtY.Add(MidLeftPtY)
            alMidRtPtX.Add(MidRightPtX)
            alMidRtPtY.Add(MidRightPtY)
            alModified.Add(bModified)

            alSheetBeg.Add(locSlopeStaBeg)
            alSheetEnd.Add(locSlopeStaEnd)

            ' In slope mode, both ends of the step are also converted through calc_SStaFromHSta,
            ' which returns its result in ptSlopeSta. In horizontal mode they are copied
            ' unchanged.
            If obSlope.Checked = True Then
                glbU.calc_SStaFromHSta(locSlopeStaBeg, ptSlopeSta)
                locNewSlopeStaBeg = ptSlopeSta
                glbU.calc_SStaFromHSta(locSlopeStaEnd, ptSlopeSta)
                locNewSlopeStaEnd = ptSlopeSta
            ElseIf obHorizontal.Checked = True Then
                locNewSlopeStaBeg = locSlopeStaBeg
                locNewSlopeStaEnd = locSlopeStaEnd
            End If

            alSlopeStaBeg.Add(locNewSlopeStaBeg)
            alSlopeStaEnd.Add(locNewSlopeStaEnd)

            ' nSheet counts completed steps and bounds the sheet insert loop. The temporary
            ' polyline is deleted below because only the values gathered from it are kept.
            nSheet = nSheet + 1

            ' delete the temp polyline
            pPolyline.Delete()
        Loop

        ' The field list is named explicitly so that the SID assigned on Update can be read back
        ' after each insert.
        strSQL = "select [SID], [Aid], [GroupID], [SheetNo], [Beg_Sta], [End_Sta], [dwgname], [dwgno], [VOffset], [Beg_StaEQ], " &
                    "[End_StaEQ], [MidLeftPtX], [MidLeftPtY], [MidRightPtX], [MidRightPtY],[Modified], [MSImage], [MSXref], [PSXref], [Date_Created], [Date_Modified], [CreatedBy] " &
                    "from [sheet]"
        If globalDbs.State = ADODB.ObjectStateEnum.adStateClosed Then globalDbs.Open(DwgDB)
        pRs.Open(strSQL, globalDbs, ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockOptimistic)

        With pRs
            ' Index xx selects the same sheet from every parallel list. It also offsets the
            ' drawing number from the typed start.
            For xx = 0 To (nSheet - 1)
                .AddNew()
                .Fields("Aid").value = alignID
                .Fields("GroupID").value = GroupID
                .Fields("SheetNo").value = OrigDwgNo + xx
                .Fields("Beg_Sta").value = alSheetBeg(xx)
                .Fields("Beg_StaEQ").value = alSheetBeg(xx)
                ' With a begin pad, every sheet except the last has its end moved back by the pad.
                ' For example, a pad of 5 turns an end of 100 into 95, while the final end of 250
                ' stays unchanged. The EQ columns receive the same values.
                If padBeg > 0 And xx < (nSheet - 1) Then
                    .Fields("End_Sta").value = CDbl(alSheetEnd(xx)) - CDbl(padBeg)
                    .Fields("End_StaEQ").value = CDbl(alSheetEnd(xx)) - CDbl(padBeg)
                Else
                    .Fields("End_Sta").value = alSheetEnd(xx)
                    .Fields("End_StaEQ").value = alSheetEnd(xx)
                End If
                ' Both names share the zero-padded number. For example, prefix "S", start 7, mask
                ' "0##" and the third sheet (xx = 2) give "S009".
                .Fields("DWGName").value = CStr(tbPrefix.Text) & Format(OrigDwgNo + xx, PrecMask)
                .Fields("dwgno").value = CStr(tbDwgNoPrefix.Text) & Format(OrigDwgNo + xx, PrecMask)
                .Fields("MidLeftPtX").value = alMidLtPtX(xx)
                .Fields("MidLeftPtY").value = alMidLtPtY(xx)
                .Fields("MidRightPtX").value = alMidRtPtX(xx)
                .Fields("MidRightPtY").value = alMidRtPtY(xx)
                .Fields("Modified").value = alModified(xx)
                .Fields("createdby").value = System.Environment.UserName
                .Fields("date_created").value = FormatDateTime(Now, DateFormat.ShortDate)
                .Update()
                .MoveLast()
                i = .Fields("SID").value
            Next
        End With
        pRs.Close()

        FrmStatus.Hide()

        MsgBox("Create new smart group done!", vbInformation, "New Smart Group")
        refreshGroupLookup()
        ' Reloads the finished group from the database into the shared Group object, then sets the
        ' station type from the chosen option.
        Dim gr As New BSD_Group
        Group = gr.ReadGroup(GroupID)
        Group.GroupStaType = locStaType

    End Sub

    ''' <summary>
    ''' Builds a temporary lightweight polyline in model space that follows the alignment between
    ''' dStart and dCurrent. It uses stored points of type 0 plus computed end points. The result,
    ''' or Nothing on failure, is returned through pPolyline.
    ''' </summary>
    Private Sub GetLineOnRoute(ByRef dStart As Double, ByRef dCurrent As Double, ByRef dStationPerSheet As Double, ByRef endSta As Double, is2D As Boolean)
        Dim sqlstr As String
        Dim rs As New ADODB.Recordset
        Dim conn As New ADODB.Connection
        Dim plinept(,) As Double
        Dim bulge() As Double
        Dim i As Long = 0, ii As Long = 0
        Dim objStatus As Boolean
        Dim dValue As Double

        ' Cleared first, so any early exit tells the caller that no polyline was made.
        pPolyline = Nothing
        Try
            ThisDrawing = Autodesk.AutoCAD.ApplicationServices.DocumentExtension.GetAcadDocument(Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument)
        Catch ex As Autodesk.AutoCAD.Runtime.Exception
            MsgBox("No Active .dwg Open. Please Open a .dwg file.", vbInformation, "Information")
            Exit Sub
        End Try

        objStatus = True

        ' Stored points inside the closed station range are read in station order, using Station
        ' or SlopeStation to match the walk. A new connection is opened and closed for each call.
        Try
            If is2D = True Then
                sqlstr = "Select * FROM [point] WHERE [aid] = " & alignID & " AND [type] = 0 AND [Station] >= " & dStart & " AND [Station] <= " & dCurrent & " ORDER BY [Station]"
            Else
                sqlstr = "Select * FROM [point] WHERE [aid] = " & alignID & " AND [type] = 0 AND [SlopeStation] >= " & dStart & " AND [SlopeStation] <= " & dCurrent & " ORDER BY [SlopeStation]"
            End If
            If conn.State = 0 Then conn.Open(DwgDB)
            rs.Open(sqlstr, conn, ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockOptimistic)

            ' Arrays start with one slot per row. They grow by one slot at the front and/or the
            ' back when the range begins or ends between stored points.
            If rs.RecordCount > 0 Then
                ReDim bulge(rs.RecordCount - 1)
                ReDim plinept(2, rs.RecordCount - 1)
                Call rs.MoveFirst()

                If is2D = True Then
                    dValue = rs("Station").value
                Else
                    dValue = rs("SlopeStation").value
                End If
                ' If the first stored point lies after dStart, a point is computed at dStart into
                ' slot 0 and the rows shift to start at slot 1. This point has bulge 0, so its
                ' segment is straight.
                If dStart < dValue Then
                    If is2D = False Then
                        Call glbU.calc_ptFromSSta(dStart, 10)
                    Else
                        Call glbU.calc_ptFromHSta(dStart, 10)
                    End If

                    plinept(0, i) = ptCalcX
                    plinept(1, i) = ptCalcY
                    plinept(2, i) = 0
                    ReDim Preserve plinept(2, rs.RecordCount)
                    ReDim Preserve bulge(rs.RecordCount)
                    i = i + 1
                End If

                Call rs.MoveLast()

                ' dValue is re-read here, so it holds the last row's station.
                If is2D = True Then
                    dValue = rs("Station").value
                Else
                    dValue = rs("SlopeStation").value
                End If
                ' If the last stored point falls short of dCurrent, the end point is computed now.
                ' ptCalcX/ptCalcY keep it until the copy loop finishes.
                If (dValue < dCurrent) Then
                    If is2D = False Then
                        Call glbU.calc_ptFromSSta(dCurrent, 10)
                    Else
                        Call glbU.calc_ptFromHSta(dCurrent, 10)
                    End If

                    ' UBound shows whether a start slot was already added. The end slot then
                    ' becomes index count or count + 1.
                    If UBound(plinept, 2) = rs.RecordCount - 1 Then
                        ReDim Preserve plinept(2, rs.RecordCount)
                        ReDim Preserve bulge(rs.RecordCount)
                    Else
                        ReDim Preserve plinept(2, rs.RecordCount + 1)
                        ReDim Preserve bulge(rs.RecordCount + 1)
                    End If
                End If

                ' Rows are copied from the current i onward. A null bulge counts as a straight
                ' segment.
                Call rs.MoveFirst()
                While (Not rs.EOF)

                    System.Windows.Forms.Application.DoEvents()
                    plinept(0, i) = rs("x").value
                    plinept(1, i) = rs("y").value
                    plinept(2, i) = rs("z").value
                    If IsDBNull(rs("Bulge").value) = False Then
                        bulge(i) = CDbl(rs("Bulge").value)
                    Else
                        bulge(i) = 0
                    End If

                    rs.MoveNext()
                    i = i + 1
                End While

                ' A free slot remains only when an end point was computed. For example, 3 rows
                ' between stations 10 and 90 in the range 0–100 fill slots 1–3, and slot 4 takes
                ' the end point, giving 5 vertices.
                If i = UBound(plinept, 2) Then
                    plinept(0, i) = ptCalcX
                    plinept(1, i) = ptCalcY
                    plinept(2, i) = 0
                End If

                ' The x,y,z array is converted into the coordinate list passed to
                ' AddLightWeightPolyline. Slope mode uses the 3D conversion.
                If is2D = False Then plinepts = bsd_util.ConvertAll3DTo2D(plinept) Else : plinepts = bsd_util.ConvertAll(plinept)
            Else
                ' With no stored points in range, the line is a straight segment between points
                ' computed at the two stations.
                ReDim bulge(1)
                ReDim plinept(2, 1)
                If is2D = False Then
                    Call glbU.calc_ptFromSSta(dStart, 10)
                Else
                    Call glbU.calc_ptFromHSta(dStart, 10)
                End If
                plinept(0, 0) = ptCalcX
                plinept(1, 0) = ptCalcY
                plinept(2, 0) = 0

                If is2D = False Then
                    Call glbU.calc_ptFromSSta(dCurrent, 10)
                Else
                    Call glbU.calc_ptFromHSta(dCurrent, 10)
                End If
                plinept(0, 1) = ptCalcX
                plinept(1, 1) = ptCalcY
                plinept(2, 1) = 0

                If is2D = False Then plinepts = bsd_util.ConvertAll3DTo2D(plinept) Else : plinepts = bsd_util.ConvertAll(plinept)
            End If

            pPolyline = ThisDrawing.ModelSpace.AddLightWeightPolyline(plinepts)
            ' Bulges are applied by vertex index after creation. Zero entries, which include both
            ' computed end points, are skipped.
            For ii = 0 To UBound(bulge)
                If bulge(ii) <> 0 Then
                    pPolyline.SetBulge(ii, bulge(ii))
                End If
            Next

        Catch ex As Autodesk.AutoCAD.Runtime.Exception
            ' Only AutoCAD runtime errors are caught here. A partly built polyline is removed so
            ' the caller sees Nothing.
            MsgBox(ex.Message)
            If pPolyline IsNot Nothing Then pPolyline.Delete()
            pPolyline = Nothing
        Finally
            ' Closes the recordset and this call's own connection on every path. The shared
            ' globalDbs connection is not touched.
            If rs.State <> ADODB.ObjectStateEnum.adStateClosed Then rs.Close()
            If conn.State <> ADODB.ObjectStateEnum.adStateClosed Then conn.Close()
        End Try

    End Sub


End Class
