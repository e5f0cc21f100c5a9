' Scans model space for curves on the configured crossing layers and intersects each one with a
' temporary polyline built from the current alignment. Every crossing it keeps becomes a row in
' the point table, linked both ways to a row in Event_Crossing. The per-layer rows of AllXLay
' supply the description, code, clearances and grades, and XData on an entity can override them.
' Each point's station is its distance along the alignment plus AlignBegSta, and its bearing comes
' from the segment of the crossing entity that meets the alignment there. The temporary polyline,
' the named selection set, the zoom and the ltscale variable are put back on both the normal exit
' and the err_ path, which also serves as the cancel exit.
Imports Autodesk.AutoCAD.Colors
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Interop
Imports Autodesk.AutoCAD.Interop.Common
Imports DevExpress.Utils.Menu
Imports DevExpress.XtraBars
Imports DevExpress.XtraBars.Ribbon
Imports DevExpress.XtraEditors
Imports DevExpress.XtraEditors.Repository
Imports DevExpress.XtraGrid.Columns
Imports DevExpress.XtraGrid.Views.BandedGrid
Imports DevExpress.XtraGrid.Views.Grid
Imports DevExpress.XtraGrid.Views.Grid.ViewInfo
Imports DevExpress.XtraVerticalGrid.Rows
Imports Microsoft.VisualBasic.ApplicationServices
Imports Microsoft.Win32

Partial Public Class glbUtils

    ''' <summary>
    ''' WriteEntDef is ByRef, so when the user accepts the prompt for a large selection, the False
    ''' value reaches the caller. When auto is True, the success, error and cancel message boxes are
    ''' not shown, but the large-selection prompt still appears.
    ''' </summary>
    Function NewScanX3D(Optional ByRef WriteEntDef As Boolean = True, Optional ByRef auto As Boolean = False) As Integer

        ' The status form shows progress, and its Visible state also acts as a cancel signal: once
        ' it is hidden or closed, the next check in the loop jumps to err_.
        Dim frmStatus As New frmStatus

        ' adoRs receives one new [point] row per kept crossing, and rsLF receives the matching
        ' [Event_Crossing] row.
        Dim adoRs, adoRE, rsLF As New ADODB.Recordset
        Dim cnt As Integer
        Dim LayID As String
        Dim DefaultLine As String
        Dim ptLine() As Object
        Dim Crosses() As Object
        Dim em As Object
        Dim Sta, off As Object
        Dim ptZ As Double
        Dim CurXing As Integer
        Dim layindx As Integer
        Dim cadlay As String
        Dim PrevX As Double
        Dim PrevY As String
        Dim XingCnt As Integer
        Dim alID As Integer
        Dim ptID As Integer
        Dim tmpDesc As String
        Dim clayname As String
        Dim xingLayName As String
        Dim XingCode As String
        Dim XingDesc As String
        Dim XingCnt2 As Integer
        Dim BaseWidth As Double
        Dim BackClearance As Double
        Dim aheadClearance As Double
        Dim ElevationClearance As Double
        Dim EnterGrade As Double
        Dim ExitGrade As Double
        Dim GradeCalc As Boolean
        Dim TempLine As Boolean
        Dim strdate As String
        Dim polyObj As Polyline
        Dim ltscale As Double
        Dim UseXingCode As Boolean
        Dim xingType As String
        Dim tmpElev As Double
        Dim XDataStr As String
        Dim tmpPt As Bsd_Point = New Bsd_Point
        Dim UseDef As Boolean
        ' lastPt holds the previous intersection of the current entity for the spacing test, and
        ' Pt mirrors the current one.
        Dim lastPt(2), Pt(2) As Double
        Dim Xdist As Double
        Dim DiffDist As Double
        Dim p As Integer
        Dim lloc As String
        Dim taperPtFound As Boolean

        ' The drawing's ltscale is saved here, held near zero during the scan, and written back
        ' before the final regen on both exit paths.
        ltscale = ThisDrawing.GetVariable("ltscale")

        ThisDrawing.SetVariable("ltscale", 0.00000001)
        ThisDrawing.Regen(AcRegenType.acActiveViewport)
        ptCalcZ = 0

        XingCnt = 0
        layindx = 2
        ' DiffDist, in drawing units, is both the smallest spacing kept between consecutive
        ' intersections of one entity and the station tolerance used when searching for the
        ' crossing segment.
        DiffDist = 0.1

        lastPt(0) = 0
        lastPt(1) = 0
        lastPt(2) = 0
        Pt(0) = 0
        Pt(1) = 0
        Pt(2) = 0
        UseDef = False

        ' Errors jump to err_, which reports a scan error. Resume Next is set only around the
        ' selection set's Add and around the statements below that are expected to fail. Cancelling
        ' also reaches err_ through the explicit GoTo.
        On Error GoTo err_
        ' One timestamp is taken per run, so every GetEntity record written by this scan carries
        ' the same minute.
        strdate = Format(Now, "MM/dd/yyyy HH:mm")

        Dim lineObj As AcadLWPolyline
        Dim plyline As AcadLWPolyline

        Dim refid As Integer
        ' A result of 0 leads to CreateRefID making an id for this drawing name and path. That id
        ' ties each GetEntity record to the drawing.
        refid = GetREFID(ThisDrawing.Name, ThisDrawing.Path)
        ' The shared connection is opened here if it is closed, before both the refid creation and
        ' the two recordsets use it.
        If globalDbs.State = ADODB.ObjectStateEnum.adStateClosed Then globalDbs.Open(DwgDB)
        If refid = 0 Then
            Dim tmpstr As String

            ' The "\\" test only shows a warning; the refid is still created afterwards.
            If InStr(1, ThisDrawing.Path, "\\", CompareMethod.Text) <> 0 Then
                MsgBox("Unable to Process Using UNC pathing!")
            End If
            refid = CreateRefID(globalDbs, ThisDrawing.Name, ThisDrawing.Path)
        End If
        ' Cursor type 1 with lock types 2 and 3 are ADO's keyset cursor with pessimistic and
        ' optimistic locking. Both recordsets are used only to append rows, so top 1 keeps the
        ' initial fetch small.
        adoRs.Open("select top 1 * from [point]", globalDbs, 1, 2)
        rsLF.Open("select top 1 * from [Event_Crossing]", globalDbs, 1, 3)

        ' The alignment vertices become a flat coordinate array for AddLightWeightPolyline. Bulges
        ' are applied by vertex index from alignBulg, and a zero bulge leaves that segment
        ' straight.
        plinepts = bsd_util.ConvertAll(alignPTs)
        ThisDrawing.ActiveLayout = ThisDrawing.Layouts.Item("Model")
        ' lineObj is the temporary alignment curve that every crossing entity is intersected with.
        ' It is deleted on both exits.
        lineObj = ThisDrawing.ModelSpace.AddLightWeightPolyline(plinepts)
        For p = 0 To UBound(alignPTs, 2)
            If alignBulg(p) <> 0 Then
                lineObj.SetBulge(p, alignBulg(p))
            End If
        Next p

        lineObj.Layer = "0"
        lineObj.Update()

        ' The ZoomExtents done here is undone by ZoomPrevious on both exit paths.
        ThisDrawing.Application.ZoomExtents()
        frmStatus.Show()
        frmStatus.txtStatus.Text = "0 Entities Scanned!"
        Dim filterType(1) As Short
        Dim filterData(1) As Object

        ' DXF group 100 filters by subclass marker, so only the six listed curve types are
        ' selected. Group 8 filters by layer using a comma-separated list, each name being an
        ' alternative.
        filterType(0) = 100
        filterData(0) = "AcDbLine,AcDbPolyline,AcDb2dPolyline,AcDb3dPolyline,AcDbArc,AcDbSpline"
        ' tmpDesc is unset for the first name and becomes the separator afterwards, so layers GAS
        ' and WATER give "GAS,WATER". Rows with a blank name are left out.
        For p = 0 To UBound(AllXLay, 2)
            If AllXLay(0, p) <> "" Then
                xingLayName = xingLayName & tmpDesc & AllXLay(0, p)
                tmpDesc = ","
            End If
        Next p
        filterType(1) = 8
        filterData(1) = xingLayName

        On Error Resume Next
        Dim curSelSet As AcadSelectionSet

        ' Add fails when a set of this name is left over from an earlier run. That set is then
        ' fetched and cleared instead.
        curSelSet = ThisDrawing.SelectionSets.Add("ss3DXings")

        If Err.Number <> 0 Then
            curSelSet = ThisDrawing.SelectionSets.Item("ss3DXings")
            curSelSet.Clear()
        End If
        On Error GoTo err_
        curSelSet.Select(AcSelect.acSelectionSetAll, , , filterType, filterData)
        Dim LastPrint As Object

        ' Convert3Dto2D runs after the selection is made and before the entity loop. Its return
        ' value is kept in LastPrint.
        LastPrint = Convert3Dto2D()

        Dim dia_return As Short
        ' With more than 6000 candidates and entity definitions on, the user may turn WriteEntDef
        ' off. The prompt warns that crossing entities then cannot be regenerated.
        If curSelSet.Count > 6000 And WriteEntDef Then
            dia_return = MsgBox("There are " & curSelSet.Count & " Possible Crossings, To Increase Scan Speed Do you wish to Turn Off Entity Definition Feature?" & vbLf & "You will not be able to regenerate the crossing entities", vbYesNo + vbQuestion, "Question?")
            If dia_return = vbYes Then
                WriteEntDef = False
            End If
        End If

        Dim cnt2 As Integer
        Dim Pct As Double
        Dim hand As Object
        Dim sp, pp As Object
        Dim spt As Object
        Dim ppEnd As Object
        Dim crosses3D() As Object
        Dim objcnt As Integer
        Dim XingPts As Point3dCollection
        Dim ptx2D As Double
        Dim taperPoly As Polyline
        Dim tparr() As Double
        Dim tpinsideA As Boolean
        Dim templinecnt As Integer

        templinecnt = 0
        Pct = 0
        ' Each selected entity goes through a type check, a layer match in AllXLay and an
        ' intersection with lineObj. It then yields one point row and one Event_Crossing row per
        ' kept intersection. Every skip jumps to L5, where the entity is still counted.
        For Each em In curSelSet
            Application.DoEvents()
            ' glbExit = 1 or a hidden status form leaves through err_, which reports a cancel only
            ' when glbExit is 1.
            If glbExit = 1 Or Not frmStatus.Visible Then GoTo err_

            frmStatus.IncreaseProgress(1, curSelSet.Count)
            Application.DoEvents()
            UseXingCode = False
            With em
                CurXing = 0
                ' lineObj sits on layer 0, so it can be in the selection when 0 is a crossing
                ' layer. The handle comparison stops it from being intersected with itself.
                If lineObj.Handle <> em.Handle Then
                    If StrComp(.EntityName, "AcDbLine", vbTextCompare) = 0 Or StrComp(.EntityName, "AcDbPolyline", vbTextCompare) = 0 Or StrComp(.EntityName, "AcDb2dPolyline", vbTextCompare) = 0 Or StrComp(.EntityName, "AcDb3dPolyline", vbTextCompare) = 0 Or StrComp(.EntityName, "AcDbArc", vbTextCompare) = 0 Or StrComp(.EntityName, "AcDbSpline", vbTextCompare) = 0 Then

                        cadlay = .layer
                        ' AllXLay columns used are: 0 layer name, 1 description, 2 code (a single
                        ' space means none), 3 base width, 4 back, 5 ahead and 6 elevation
                        ' clearance, 7 enter grade, 8 exit grade, and 9 the grade flag. Names
                        ' compare case-insensitively, and the first matching row wins.
                        For layindx = 0 To UBound(AllXLay, 2) 'X-Check layer
                            If StrComp(cadlay, AllXLay(0, layindx), vbTextCompare) = 0 Then
                                If AllXLay(2, layindx) <> " " Then
                                    XingCode = AllXLay(2, layindx)
                                    UseXingCode = True
                                Else
                                    UseXingCode = False
                                End If
                                XingDesc = AllXLay(1, layindx)
                                BaseWidth = AllXLay(3, layindx)
                                BackClearance = AllXLay(4, layindx)
                                aheadClearance = AllXLay(5, layindx)
                                ElevationClearance = AllXLay(6, layindx)
                                EnterGrade = AllXLay(7, layindx)
                                ExitGrade = AllXLay(8, layindx)
                                GradeCalc = AllXLay(9, layindx)
                                CurXing = 1
                                Exit For 'set this off to not allow  duplicate layers from overwriting information.
                            End If
                        Next layindx
                        ' An entity whose layer matches no row keeps CurXing at 0 and is counted
                        ' but not intersected.
                        If CurXing = 0 Then GoTo L5

                        tmpElev = lineObj.Elevation

                        ' The alignment polyline's elevation is matched to the crossing entity so
                        ' both lie in one plane for intersection. For a line, Z is set to 0 on
                        ' both ends of the drawing entity itself until the intersection is found.
                        ' For lines, arcs and splines, the alignment is moved to elevation 0.
                        If StrComp(.EntityName, "AcDbPolyline", vbTextCompare) = 0 Then
                            lineObj.Elevation = .Elevation
                            tmpElev = .Elevation
                        Else
                            ' Coordinates(2) is the Z of the 3D polyline's first vertex, and it
                            ' sets the plane used for the alignment.
                            If StrComp(.EntityName, "AcDb3dPolyline", vbTextCompare) = 0 Then
                                lineObj.Elevation = em.Coordinates(2)
                                tmpElev = em.Coordinates(2)
                            Else
                                If StrComp(.EntityName, "AcDbLine", vbTextCompare) = 0 Then
                                    ' pp and ppEnd keep the line's original end points so it can
                                    ' be restored right after findIntersectPoints. The Z-zeroed sp
                                    ' and spt are written to the entity only for the intersection.
                                    sp = em.StartPoint
                                    spt = em.EndPoint
                                    pp = em.StartPoint
                                    ppEnd = em.EndPoint
                                    sp(2) = 0
                                    spt(2) = 0
                                    em.StartPoint = sp
                                    em.EndPoint = spt
                                    em.Update()
                                    lineObj.Elevation = 0
                                Else
                                    lineObj.Elevation = 0
                                End If
                            End If
                        End If



                        lineObj.Update()
                        Dim pp3d As Autodesk.AutoCAD.Geometry.Point3dCollection = New Point3dCollection

                        ' findIntersectPoints fills pp3d with the points where em meets lineObj.
                        ' polyObj is not assigned anywhere else in this function, and the station
                        ' lookups below read it after this call.
                        Call findIntersectPoints(em, lineObj, polyObj, pp3d)

                        ' The line's original end points are written back, so it keeps its Z
                        ' values once its intersections are known.
                        If StrComp(.EntityName, "AcDbLine", vbTextCompare) = 0 Then
                            em.StartPoint = pp
                            em.EndPoint = ppEnd
                            em.Update()
                        End If

                        If CurXing <> 1 Then GoTo L5

                        hand = 0
                        spt = 0
                        cnt = 0

                        Dim refEntity As Integer
                        ' The flag passed to GetEntity depends on whether any intersection was
                        ' found. The returned id is stored as Entity_ID on each Event_Crossing row
                        ' of this entity.
                        If pp3d.Count > 0 Then
                            refEntity = GetEntity(globalDbs, em, 0, True, refid, strdate)
                        Else
                            refEntity = GetEntity(globalDbs, em, 0, False, refid, strdate)
                        End If
                        ' lastPt restarts at the origin for each entity, so the spacing of the
                        ' first point is measured from (0,0).
                        lastPt(0) = 0
                        lastPt(1) = 0
                        lastPt(2) = 0

                        If pp3d.Count > 0 Then ' start doing point difference check
                            Dim ptXing As Point3d
                            For Each ptXing In pp3d
                                Sta = ptXing.X
                                off = ptXing.Y
                                ptZ = ptXing.Z
                                ' cnt grows by 2 per point, so the duplicate-station test at cnt >
                                ' pp3d.Count - 1 starts about halfway through the list. With 4
                                ' points it first holds for the 2nd point (4 > 3); with 1 point it
                                ' holds for that point (2 > 0).
                                cnt = cnt + 2
                                hand = hand + 3
                                spt = spt + 1
                                Pt(0) = Sta
                                Pt(1) = off
                                Pt(2) = ptZ


                                Xdist = BSD_Cmath.Dis2D(lastPt(0), lastPt(1), Sta, off)
                                lastPt(0) = Sta
                                lastPt(1) = off
                                lastPt(2) = ptZ

                                ' For example, intersections at (100, 50) and (100.05, 50) are
                                ' 0.05 apart, which is below DiffDist 0.1, so the second one is
                                ' skipped.
                                If Xdist < DiffDist Then GoTo NextPoint

                                Dim ClosestPoint3INType As Point3d
                                Dim distFromStart As Double
                                ' The station is the distance along polyObj to the nearest point
                                ' on it, plus AlignBegSta; 250 along a curve that starts at 1000
                                ' gives 1250. ptSlopeSta is read after calc_SStaFromHSta for the
                                ' Eqstation and SlopeStation fields.
                                ClosestPoint3INType = polyObj.GetClosestPointTo(ptXing, False)
                                distFromStart = polyObj.GetDistAtPoint(ClosestPoint3INType)
                                distFromStart = distFromStart + AlignBegSta
                                calc_SStaFromHSta(distFromStart, ptSlopeSta)
                                If cnt > pp3d.Count - 1 Then
                                    ' PrevX and PrevY come from the last written crossing, which
                                    ' may belong to an earlier entity. With UnitSF 1, a previous
                                    ' station of 1234.2 and this one at 1234.7 both truncate to
                                    ' 1234, so a matching description skips this point.
                                    If System.Math.Truncate(distFromStart * UnitSF) = PrevX And XingDesc = PrevY Then GoTo NextPoint
                                    'Check to make sure that it is not fouling itself for vertices.
                                End If

                                Dim pp2d As Autodesk.AutoCAD.Geometry.Point3d = New Point3d(Sta, off, ptZ)
                                Dim tempPtLayer As Boolean
                                tempPtLayer = False
                                taperPoly = New Polyline()
                                ' taperPoly is rebuilt for each point from the crossing entity,
                                ' and tempPtLayer comes back through the same call to choose the
                                ' search branch below. The search looks for the one segment that
                                ' meets the alignment here, and its direction becomes DefAngle.
                                Call ConvertXingLayertoPolyline(em, taperPoly, tempPtLayer)

                                Dim tpAvgBrg As Double = 0
                                Dim tpptlist As Point3dCollection = New Point3dCollection
                                Dim tpCurVert As Integer
                                templinecnt = 0
                                tpinsideA = False
                                Dim tpInPt1 As Point2d
                                Dim tpInPt2 As Point2d
                                'copy lines into a temp array.
                                Dim p2dBeg(2) As Double
                                Dim p2dEnd(2) As Double
                                ' An arc or spline that ConvertXingLayertoPolyline cannot convert leaves
                                ' taperPoly empty, with no vertex to read.
                                On Error Resume Next
                                tpInPt1 = taperPoly.GetPoint2dAt(0)
                                tpInPt2 = taperPoly.GetPoint2dAt(taperPoly.NumberOfVertices - 1)
                                On Error GoTo err_
                                p2dBeg(0) = tpInPt1.X
                                p2dBeg(1) = tpInPt1.Y
                                p2dEnd(0) = tpInPt2.X
                                p2dEnd(1) = tpInPt2.Y

                                Dim tpL2LAng As Double

                                ' tpL2LAng is the direction from the first vertex to the last.
                                ' With exactly 2 vertices this is the segment's own direction and
                                ' is used as the bearing directly.
                                tpL2LAng = BSD_Acad_Utilities.AngleFromXAxis(p2dBeg, p2dEnd)

                                If taperPoly.NumberOfVertices = 2 Then
                                    tpAvgBrg = tpL2LAng
                                Else
                                    ' A chord angle above pi, or tempPtLayer, selects the
                                    ' coordinate-range test; otherwise segments are tried from
                                    ' their start vertex onward, with a station check. With an
                                    ' empty taperPoly, NumberOfVertices is 0, neither loop runs,
                                    ' and no bearing is found.
                                    If tpL2LAng > pi Or tempPtLayer Then
                                        For tpCurVert = templinecnt To taperPoly.NumberOfVertices - 2
                                            Dim tpVert1Pt As Point2d
                                            Dim tpVert2Pt As Point2d
                                            tpVert1Pt = taperPoly.GetPoint2dAt(tpCurVert)
                                            tpVert2Pt = taperPoly.GetPoint2dAt(tpCurVert + 1)

                                            ' And binds tighter than Or here, so a segment is
                                            ' picked when the point lies within its X range, or
                                            ' else within its Y range. Both bounds are rounded to
                                            ' 4 decimals first. For example, Sta 12.34567 gives
                                            ' CLng(123456.7)/10000 = 12.3457. The range runs
                                            ' from the smaller to the larger vertex value.
                                            If (CLng(Sta * 10000) / 10000 >= (Math.Round(Math.Min(tpVert1Pt.X, tpVert2Pt.X) * 10000) / 10000) And CLng(Sta * 10000) / 10000 <= (Math.Round(Math.Max(tpVert1Pt.X, tpVert2Pt.X) * 10000) / 10000)) Or
                                            CLng(off * 10000) / 10000 >= (Math.Round(Math.Min(tpVert1Pt.Y, tpVert2Pt.Y) * 10000) / 10000) And CLng(off * 10000) / 10000 <= (Math.Round(Math.Max(tpVert1Pt.Y, tpVert2Pt.Y) * 10000) / 10000) Then
                                                tpinsideA = True
                                                ' tparr holds the candidate segment as X1, Y1, X2,
                                                ' Y2, the flat two-vertex layout that
                                                ' AddLightWeightPolyline takes.
                                                ReDim tparr(3)

                                                tparr(0) = tpVert1Pt.X
                                                tparr(1) = tpVert1Pt.Y
                                                tparr(2) = tpVert2Pt.X
                                                tparr(3) = tpVert2Pt.Y
                                                templinecnt = tpCurVert
                                            End If
                                            ' Each candidate becomes a temporary polyline so
                                            ' findTempIntersectPoints can test it against lineObj,
                                            ' and it is deleted either way. A hit keeps tparr and
                                            ' ends the search; a miss erases tparr, so later
                                            ' segments are judged on their own.
                                            If Not tparr Is Nothing Then
                                                plyline = ThisDrawing.ModelSpace.AddLightWeightPolyline(tparr)
                                                plyline.Layer = "0"
                                                Call findTempIntersectPoints(plyline, lineObj, polyObj, tpptlist)
                                                If tpptlist.Count > 0 Then
                                                    plyline.Delete()
                                                    Exit For
                                                Else
                                                    Erase tparr
                                                    plyline.Delete()
                                                End If
                                            Else

                                            End If
                                        Next
                                    Else

                                        For tpCurVert = templinecnt To taperPoly.NumberOfVertices - 2
                                            Dim tpVert1Pt As Point2d
                                            Dim tpVert2Pt As Point2d
                                            tpVert1Pt = taperPoly.GetPoint2dAt(tpCurVert)
                                            tpVert2Pt = taperPoly.GetPoint2dAt(tpCurVert + 1)

                                            ' This branch takes the first segment whose start
                                            ' vertex is at or past the crossing point in X or Y.
                                            ' That segment is kept only when its own intersection
                                            ' with the alignment gives the same station, within
                                            ' DiffDist, as distFromStart.
                                            If (CLng(tpVert1Pt.X * 10000) / 10000 >= CLng(Sta * 10000) / 10000 Or (Math.Round(tpVert1Pt.Y * 10000) / 10000) >= CLng(off * 10000) / 10000) Then
                                                tpinsideA = True
                                                ReDim tparr(3)

                                                tparr(0) = tpVert1Pt.X
                                                tparr(1) = tpVert1Pt.Y
                                                tparr(2) = tpVert2Pt.X
                                                tparr(3) = tpVert2Pt.Y
                                                templinecnt = tpCurVert
                                            End If
                                            If Not tparr Is Nothing Then
                                                plyline = ThisDrawing.ModelSpace.AddLightWeightPolyline(tparr)
                                                plyline.Layer = "0"
                                                Call findTempIntersectPoints(plyline, lineObj, polyObj, tpptlist)
                                                If tpptlist.Count > 0 Then
                                                    Dim tptppt As Point3d
                                                    ' Each intersection of the candidate segment is
                                                    ' stationed the same way as the crossing itself. For
                                                    ' example, 1250.04 against 1250.00 differs by 0.04,
                                                    ' under DiffDist, so taperPtFound ends both loops.
                                                    For Each tptppt In tpptlist
                                                        Dim tempTaperPointINType As Point3d
                                                        Dim tempDistFromStart As Double
                                                        tempTaperPointINType = polyObj.GetClosestPointTo(tptppt, False)
                                                        tempDistFromStart = polyObj.GetDistAtPoint(tempTaperPointINType)
                                                        tempDistFromStart = tempDistFromStart + AlignBegSta

                                                        taperPtFound = False
                                                        If Math.Abs(tempDistFromStart - distFromStart) < DiffDist Then
                                                            taperPtFound = True
                                                            Exit For
                                                        End If

                                                    Next
                                                    plyline.Delete()
                                                    If taperPtFound Then
                                                        Exit For
                                                    End If
                                                Else
                                                    Erase tparr
                                                    plyline.Delete()
                                                End If
                                            Else

                                            End If
                                        Next
                                    End If
                                End If

                                Dim p2dBeg1(2) As Double
                                Dim p2dEnd1(2) As Double
                                ' The chosen segment's direction replaces the chord bearing.
                                ' Erasing tparr leaves it empty for the next intersection.
                                If Not tparr Is Nothing Then
                                    p2dBeg1(0) = tparr(0)
                                    p2dBeg1(1) = tparr(1)
                                    p2dEnd1(0) = tparr(2)
                                    p2dEnd1(1) = tparr(3)
                                    tpAvgBrg = BSD_Acad_Utilities.AngleFromXAxis(p2dBeg1, p2dEnd1)
                                    Erase tparr
                                End If

                                With adoRs
                                    .AddNew()
                                    .Fields("X").Value = Sta
                                    .Fields("Y").Value = off

                                    ' calc_LL converts the drawing X and Y to latitude and
                                    ' longitude only when ProjectionParam holds a value.
                                    If ProjectionParam <> "" Then
                                        tmpPt = calc_LL(Sta, off, -1, -1)
                                        .Fields("lat").Value = tmpPt.latitude
                                        .Fields("long").Value = tmpPt.Longitude
                                    End If
                                    ' A line, arc, spline or 3D polyline has no Elevation, so its Z is left
                                    ' empty.
                                    On Error Resume Next
                                    ' Resume Next stays in force through the XData reads and field
                                    ' writes until On Error GoTo err_ below. A failing assignment
                                    ' is therefore passed over rather than ending the scan.
                                    .Fields("Z").Value = em.Elevation
                                    Err.Clear()

                                    Dim Obj As Object = Nothing
                                    Dim appName As Object
                                    Dim XDataStr2 As String
                                    ' GetXData returns that application's values in Obj. Index 0
                                    ' of those values is the application name, so Obj(1) and
                                    ' Obj(2) are the first two stored values, used as code and
                                    ' description. With no such XData, Obj stays Nothing.
                                    em.GetXData("MELVOVO_LD_052412", appName, Obj)

                                    ' The string form is split on ";", and only exactly 5 parts
                                    ' override the values, in the order description, base width,
                                    ' back, ahead and elevation clearance. For example,
                                    ' "Culvert;2;1.5;1.5;0.5" sets desc to Culvert and BaseWidth
                                    ' to 2; any other part count leaves the earlier values.
                                    XDataStr2 = BSD_Acad_Utilities.GetXdata_NET_Str_Single("MELVOVO_LD_052412", em)
                                    On Error Resume Next
                                    If Not IsNothing(Obj) Then
                                        .Fields("code").Value = Obj(1)
                                        .Fields("desc").Value = Obj(2)
                                        .Fields("BaseWidth").Value = BaseWidth
                                        .Fields("BackClearance").Value = BackClearance
                                        .Fields("AheadClearance").Value = aheadClearance
                                        .Fields("ElevationClearance").Value = ElevationClearance
                                        If Not IsNothing(XDataStr2) Then

                                            Dim ExtDat As Array = XDataStr2.Split(";")

                                            If ExtDat.Length = 5 Then
                                                .Fields("desc").Value = ExtDat(0).ToString
                                                .Fields("BaseWidth").Value = ExtDat(1).ToString
                                                .Fields("BackClearance").Value = ExtDat(2).ToString
                                                .Fields("AheadClearance").Value = ExtDat(3).ToString
                                                .Fields("ElevationClearance").Value = ExtDat(4).ToString

                                            End If

                                        End If
                                        .Fields("EnterGrade").Value = EnterGrade
                                        .Fields("ExitGrade").Value = ExitGrade
                                        .Fields("UseGrade").Value = GradeCalc
                                        .Fields("XingType").Value = Obj(1)
                                        ' UseDef False skips the second XData lookup below.
                                        UseDef = False
                                    Else
                                        ' Without the first XData, the layer row supplies every
                                        ' value. The code is the row's code or, when that column
                                        ' was a single space, the layer name itself.
                                        .Fields("desc").Value = XingDesc
                                        If UseXingCode Then
                                            .Fields("code").Value = XingCode
                                            .Fields("XingType").Value = XingCode
                                        Else
                                            .Fields("code").Value = cadlay
                                            .Fields("XingType").Value = cadlay
                                        End If
                                        .Fields("BaseWidth").Value = BaseWidth
                                        .Fields("BackClearance").Value = BackClearance
                                        .Fields("AheadClearance").Value = aheadClearance
                                        .Fields("ElevationClearance").Value = ElevationClearance
                                        .Fields("EnterGrade").Value = EnterGrade
                                        .Fields("ExitGrade").Value = ExitGrade
                                        .Fields("UseGrade").Value = GradeCalc
                                        UseDef = True
                                    End If

                                    ' XData under the second application name, if present,
                                    ' replaces code, description and XingType. Otherwise the same
                                    ' layer defaults are written again.
                                    If UseDef Then
                                        em.GetXData("MELVOVO_LD_072804", appName, Obj)

                                        On Error Resume Next
                                        If Not IsNothing(Obj) Then
                                            .Fields("code").Value = Obj(1)
                                            .Fields("desc").Value = Obj(2)
                                            .Fields("XingType").Value = Obj(1)
                                        Else
                                            .Fields("desc").Value = XingDesc
                                            If UseXingCode Then
                                                .Fields("code").Value = XingCode
                                                .Fields("XingType").Value = XingCode
                                            Else
                                                .Fields("code").Value = cadlay
                                                .Fields("XingType").Value = cadlay
                                            End If
                                        End If
                                    End If
                                    On Error GoTo err_

                                    ' Type 21 marks a lightweight or 2D polyline with non-zero
                                    ' elevation; every other crossing gets 2.
                                    If StrComp(em.EntityName, "AcDbPolyline", vbTextCompare) = 0 Or StrComp(em.EntityName, "AcDb2dPolyline", vbTextCompare) = 0 Then
                                        If em.Elevation <> 0 Then
                                            .Fields("Type").Value = 21
                                        Else
                                            .Fields("Type").Value = 2
                                        End If
                                    Else
                                        .Fields("Type").Value = 2
                                    End If

                                    'IF SLAB/BOX OR PIPE THEN READ THE OFFSET  DISTANCE AND
                                    .Fields("Aid").Value = alignID
                                    ' Stations are stored multiplied by UnitSF. The offset is 0
                                    ' because each point is an intersection with the alignment
                                    ' itself.
                                    .Fields("station").Value = (distFromStart * UnitSF)
                                    .Fields("Eqstation").Value = (ptSlopeSta * UnitSF)
                                    .Fields("SlopeStation").Value = (ptSlopeSta * UnitSF)
                                    .Fields("StaDisplay").Value = 1
                                    ' When no bearing was found, or it is exactly 0, DefAngle is
                                    ' left unwritten.
                                    If tpAvgBrg > 0 Then
                                        .Fields("DefAngle").Value = tpAvgBrg
                                    End If
                                    .Fields("offset").Value = 0
                                    'to the 1st point. Then Move through the array and grab every value until you get the max then keep these as final values and write to the related file
                                    .Update()

                                End With

                                ' PrevX and PrevY feed the duplicate-station test for the
                                ' following points.
                                PrevX = System.Math.Truncate(distFromStart * UnitSF)
                                PrevY = XingDesc
                                XingCnt = XingCnt + 1
                                ' MoveLast after Update is how the new point row's pid is read.
                                ' That id links the Event_Crossing row back to the point.
                                adoRs.MoveLast()
                                ptID = adoRs.Fields("pid").Value
                                ' The order matters. The point row must be saved to have a pid,
                                ' and the Event_Crossing row must be saved before its Event_ID can
                                ' be copied into the point row, which is then saved a second time.
                                With rsLF
                                    .AddNew()
                                    .Fields("Aid").Value = alignID
                                    .Fields("EType").Value = em.EntityName
                                    .Fields("layer").Value = em.layer
                                    .Fields("cadfile").Value = ThisDrawing.FullName
                                    .Fields("Handle").Value = em.Handle
                                    .Fields("Closed").Value = "0"
                                    .Fields("RefTable_ID").Value = ptID
                                    .Fields("RefTable").Value = "Point"
                                    .Fields("Entity_ID").Value = refEntity
                                    .Update()
                                    .MoveLast()
                                    adoRs.Fields("Event_ID").Value = .Fields("Event_ID").Value
                                    adoRs.Update()
                                End With ' end of writing to 2 tables point and Event_Crossing 

' Skipped points jump here and go on with the next intersection of the same entity.
NextPoint:
                            Next
                        End If 'pp3d.Count
                    Else
                        GoTo L5
                    End If
                End If
            End With
' Every entity, whether skipped or processed, is counted here, and the cancel check repeats after
' each one.
L5:

            objcnt = objcnt + 1
            frmStatus.txtStatus.Text = (objcnt) & " Entities Scanned"
            Application.DoEvents()
            If glbExit = 1 Or Not frmStatus.Visible Then GoTo err_
        Next


        ' Resume Next lets cleanup go on past any object that is already deleted or was never set,
        ' such as plyline.
        On Error Resume Next
        adoRs.Close()
        rsLF.Close()

        lineObj.Delete()
        plyline.Delete()

        ThisDrawing.Application.ZoomPrevious()
        frmStatus.Close()
        ' Deleting the named set lets the next run's SelectionSets.Add succeed without the reuse
        ' branch.
        ThisDrawing.SelectionSets.Item("ss3DXings").Delete()
        If auto = False Then
            MsgBox("Scan successful " & vbLf & XingCnt & " crossings imported", vbInformation, "Alignment Database")
        End If
        ' The 2-second pause comes after the message box and before ltscale is restored and the
        ' view regenerated.
        System.Threading.Thread.Sleep(2000)
        ThisDrawing.SetVariable("ltscale", ltscale)
        ThisDrawing.Regen(AcRegenType.acActiveViewport)
        Exit Function
' This is both the error path and the cancel path. GoTo -1 ends the error being handled, so that
' Resume Next lets every cleanup step run even when an object was never created.
err_:
        On Error GoTo -1
        On Error Resume Next
        ' ltscale and the view are restored first, so a cancelled or failed scan still leaves the
        ' variable as it was before.
        ThisDrawing.SetVariable("ltscale", ltscale)
        ThisDrawing.Regen(AcRegenType.acActiveViewport)


        ThisDrawing.SelectionSets.Item("ss3DXings").Delete()

        lineObj.Delete()
        plyline.Delete()

        ThisDrawing.Application.ZoomPrevious()

        adoRs.Close()
        rsLF.Close()
        frmStatus.Hide()
        frmStatus.Close()
        If auto = False Then
            ' glbExit 0 here means an error, or that the status form was closed without setting
            ' glbExit. A value of 1 is a user cancel, and it is reset to 0 so the next scan does
            ' not stop at once.
            If glbExit = 0 Then
                MsgBox("Scan error.Fields(" & XingCnt & " crossings imported", vbCritical, "Alignment Database")
            Else
                MsgBox("Scan Canceled " & XingCnt & " crossings imported", vbCritical, "Alignment Database")
                glbExit = 0
            End If
        End If
    End Function

End Class
