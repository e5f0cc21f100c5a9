' Fits a temporary rectangular template along a station range and measures how far a chord of the
' reference polyline lies from the template's centre line. GetLineCoordinates supplies the
' rectangle, which is drawn in model space and rotated. Each of its four sides is then drawn on
' its own so it can be intersected with pPolyline. While the sides cross the polyline too often,
' the end station is pulled back in 2% steps and the rectangle is rebuilt. The template centre is
' then compared with the midpoint between the vertices of the global plinepts array nearest the
' quarter and three-quarter stations, and the signed distance is appended to lstVOffset; other
' results leave through the ByRef arguments.
Imports Autodesk.AutoCAD.Interop.Common
Imports Autodesk.AutoCAD.Geometry
Imports DevExpress.XtraEditors
Imports DMX = DevExpress.XtraVerticalGrid
Imports DevExpress.XtraGrid.Views


Partial Public Class NewSmartGroup
    Inherits XtraForm

    ''' <summary>
    ''' dLinearUnits is reduced in place when the template must shrink, and dCurrent is replaced by
    ''' the shortened end station. The side midpoints and bModifed are written whenever no exception
    ''' occurs. is2D is only forwarded to GetLineCoordinates.
    ''' </summary>
    Private Sub ConstructSmartTemp(ByRef pPolyline As Object, ByRef dStart As Double, ByRef dCurrent As Double, ByRef dLinearUnits As Double, ByRef deltaPTList As ArrayList, ByRef endStation As Double, ByRef lstVOffset As ArrayList, ByRef MidLeftPtX As Double, ByRef MidLeftPtY As Double, ByRef MidRightPtX As Double, ByRef MidRightPtY As Double, ByRef bModifed As Boolean, ByVal is2D As Boolean)
        Dim curBorders As New BSD_Borders_cls
        Dim ang_rot#(2), pntRot#(2), templt#(7), tempPlineArr#(), rotPT#, pnt1#(2), pnt2#(2), pnt3#(2), pnt4#(2), rotPT2#, tempPT#, tempPT3#, midPT#, tempPT2#, tempPT4#, midPT2#, templt1#(3), templt2#(3), templt3#(3), templt4#(3), lenL1#, lenL2#, lenL3#, lenL4#, templt5#(3), templt6#(3), lenL5#, lenL6#
        Dim tempLine(), tempLine2(), tempLine3(), tempLine4() As Double
        Dim bBreaklayer As Boolean = False
        Dim bHit As Boolean = False, dLastSt#, j%
        Dim bGhost As Boolean = False, tempPLine As AcadLWPolyline, tempPLine2 As AcadLWPolyline, tempPLine3 As AcadLWPolyline, tempPLine4 As AcadLWPolyline, rotatedRec As AcadLWPolyline
        Dim intersectPT, intersectPT2, intersectPT3, intersectPT4, fAng#
        Dim rem_ln#, dLastVOffset#, rem_str$, iUnits%, rem_units#
        Dim i As Short
        ' Keeps the starting length so each shrink step is 2% of it rather than of the reduced
        ' value: 100 becomes 98, then 96, then 94, not 96.04.
        Dim curLinearUnits As Double = dLinearUnits
        Dim rot_pt#(1), int_pt#(1), ptOFFSET#(1), ptOnPline#(1), recPts#(3), recPts2#(3), recPts3#(3), dRetDist#, tempTest$, dTemp#, sngOff!
        Dim lntype#(3), lntype2#(3), int_pts(), fAng2#, ptOfLine()
        Dim MidLineLeft, MidLineRight
        Dim dblTerminals#(7), leftTerminal#(2), rightTerminal#(1), MidLineCoords#(3), tempMidPT#(1), tempMidPT2#(1)
        Dim polyPts() As Double, sta1 As BSD_Station, sta2 As BSD_Station, Dis#, i1%, rem_ln2#, dLast2#
        Dim exitLoop As Boolean = False
        Dim leftPTs#(3), rightPTs#(2), tpts#(), tmp_pts()
        Dim rt1Ang#, rt2Ang#, M1x#, M1y#, M2x#, M2y#
        Dim lastNum As Double, dLastDistLeft As Double, dLastDistRight As Double, sta As BSD_Station
        Dim dSide As Double, dOffset As Double, ghostDist As Double, rem_ln3 As Double, rem_units2 As Double, countNoFind As Integer = 0
        Dim rt3Ang#, TVpoints, curL#, height2#, dLenNew#, dLenOld#
        Dim LineType As Integer, exitLoopRight As Boolean = False
        Dim curPoly As AcadLWPolyline, coords As Object


        Try
            ' The corners in templt and the rotation base point and angle (ang_rot, fAng) applied
            ' next come from GetLineCoordinates.
            Call GetLineCoordinates(dStart, dCurrent, ang_rot, fAng, templt, templt1, templt2, templt3, templt4, is2D)

            tempPLine = Skyline_Globals.ThisDrawing.ModelSpace.AddLightWeightPolyline(templt)
            tempPLine.Rotate(ang_rot, fAng)
            tempPLine.Closed = True 'Close polyline

            ' The outer loop normally runs once and repeats only through the Continue Do below,
            ' the first time a large offset is recorded.
            Do
                ' tempLt holds the rotated corners as eight values, x,y for vertices 0 to 3. The
                ' next lines split them into four one-side polylines: 3-0, 0-1, 1-2 and 2-3.
                tempLt = tempPLine.Coordinates

                templt1(0) = tempLt(6) : templt1(1) = tempLt(7) : templt1(2) = tempLt(0) : templt1(3) = tempLt(1)
                tempPLine2 = Skyline_Globals.ThisDrawing.ModelSpace.AddLightWeightPolyline(templt1)

                templt4(0) = tempLt(0) : templt4(1) = tempLt(1) : templt4(2) = tempLt(2) : templt4(3) = tempLt(3)
                rotatedRec = Skyline_Globals.ThisDrawing.ModelSpace.AddLightWeightPolyline(templt4)

                templt2(0) = tempLt(2) : templt2(1) = tempLt(3) : templt2(2) = tempLt(4) : templt2(3) = tempLt(5)
                tempPLine3 = Skyline_Globals.ThisDrawing.ModelSpace.AddLightWeightPolyline(templt2)

                templt3(0) = tempLt(4) : templt3(1) = tempLt(5) : templt3(2) = tempLt(6) : templt3(3) = tempLt(7)
                tempPLine4 = Skyline_Globals.ThisDrawing.ModelSpace.AddLightWeightPolyline(templt3)

                intersectPT = System.DBNull.Value : intersectPT2 = System.DBNull.Value : intersectPT3 = System.DBNull.Value : intersectPT4 = System.DBNull.Value

                ' IntersectWith returns a flat x,y,z list, so one hit gives UBound 2 and two hits
                ' give UBound 5. Each side is deleted as soon as it has been tested.
                intersectPT = pPolyline.IntersectWith(tempPLine4, AcExtendOption.acExtendNone)
                tempPLine4.Delete()

                intersectPT2 = pPolyline.IntersectWith(rotatedRec, AcExtendOption.acExtendNone)
                rotatedRec.Delete()

                intersectPT3 = pPolyline.IntersectWith(tempPLine2, AcExtendOption.acExtendNone)
                tempPLine2.Delete()

                intersectPT4 = pPolyline.IntersectWith(tempPLine3, AcExtendOption.acExtendNone)
                tempPLine3.Delete()

                dTemp = 0

                Do
                    ' The template is accepted when sides 2-3 and 0-1 have no hits and sides 3-0
                    ' and 1-2 have at most one each.
                    If UBound(intersectPT) <= 0 And UBound(intersectPT2) <= 0 And UBound(intersectPT3) <= 3 And UBound(intersectPT4) <= 3 Then Exit Do

                    ' With two or more hits on side 3-0, the angle from its first hit to its last
                    ' is measured, and a run within 3 degrees of 90 or 270 is also accepted. With
                    ' 2 hits, UBound 5 / 3 rounds to 2 in the Short, so index (2-1)*3 = 3 is the
                    ' second hit; with 3 hits, 8/3 rounds to 3, giving index 6.
                    If UBound(intersectPT3) > 3 Then
                        i = UBound(intersectPT3) / 3
                        Dim ptI As New Point3d(intersectPT3(0), intersectPT3(1), intersectPT3(2))
                        Dim ptI2 As New Point3d(intersectPT3(((i - 1) * 3)), intersectPT3(((i - 1) * 3) + 1), intersectPT3(((i - 1) * 3) + 2))
                        dTemp = BSD_Acad_Utilities.AngleFromXAxis(ptI, ptI2, True)

                        If Math.Abs(dTemp - 90) < 3 Or Math.Abs(dTemp - 270) < 3 Then Exit Do
                    End If

                    ' The same near-vertical test is applied to side 1-2.
                    If UBound(intersectPT4) > 3 Then
                        i = UBound(intersectPT4) / 3
                        Dim ptI As New Point3d(intersectPT4(0), intersectPT4(1), intersectPT4(2))
                        Dim ptI2 As New Point3d(intersectPT4(((i - 1) * 3)), intersectPT4(((i - 1) * 3) + 1), intersectPT4(((i - 1) * 3) + 2))
                        dTemp = BSD_Acad_Utilities.AngleFromXAxis(ptI, ptI2, True)

                        If Math.Abs(dTemp - 90) < 3 Or Math.Abs(dTemp - 270) < 3 Then Exit Do
                    End If

                    ' Reaching here means the template crosses the polyline too often, so it is
                    ' shortened and rebuilt. bGhost is cleared so an offset on the new template
                    ' can be saved again.
                    bBreaklayer = True
                    bGhost = False

                    ' Each pass removes 2% of the original length, and the end is clamped to
                    ' endStation. Once the length reaches zero or less, exitLoop stops both the
                    ' shrinking and the later repeat of the outer loop, leaving the current
                    ' template in use. Example: start 100, length 10 gives ends 109.8, 109.6 and
                    ' so on.
                    dLinearUnits = dLinearUnits - curLinearUnits * 0.01 * 2 ' 2% of line
                    If dLinearUnits > 0.0 Then
                        dLastSt = dStart + dLinearUnits

                        If dLastSt >= endStation Then dLastSt = endStation

                    Else
                        exitLoop = True
                        Exit Do
                    End If

                    ' The old rectangle is deleted before its replacement is drawn, so only one
                    ' template entity exists at a time.
                    tempPLine.Delete()
                    ' The template is rebuilt from dStart to the shortened end, and the four side
                    ' tests are repeated for the check at the top of the loop.
                    Call GetLineCoordinates(dStart, dLastSt, ang_rot, fAng, templt, templt1, templt2, templt3, templt4, is2D)

                    tempPLine = Skyline_Globals.ThisDrawing.ModelSpace.AddLightWeightPolyline(templt)
                    tempPLine.Rotate(ang_rot, fAng)
                    tempPLine.Closed = True

                    tempLt = tempPLine.Coordinates

                    templt1(0) = tempLt(6) : templt1(1) = tempLt(7) : templt1(2) = tempLt(0) : templt1(3) = tempLt(1)
                    tempPLine2 = Skyline_Globals.ThisDrawing.ModelSpace.AddLightWeightPolyline(templt1)

                    templt4(0) = tempLt(0) : templt4(1) = tempLt(1) : templt4(2) = tempLt(2) : templt4(3) = tempLt(3)
                    rotatedRec = Skyline_Globals.ThisDrawing.ModelSpace.AddLightWeightPolyline(templt4)

                    templt2(0) = tempLt(2) : templt2(1) = tempLt(3) : templt2(2) = tempLt(4) : templt2(3) = tempLt(5)
                    tempPLine3 = Skyline_Globals.ThisDrawing.ModelSpace.AddLightWeightPolyline(templt2)

                    templt3(0) = tempLt(4) : templt3(1) = tempLt(5) : templt3(2) = tempLt(6) : templt3(3) = tempLt(7)
                    tempPLine4 = Skyline_Globals.ThisDrawing.ModelSpace.AddLightWeightPolyline(templt3)

                    intersectPT = System.DBNull.Value : intersectPT2 = System.DBNull.Value : intersectPT3 = System.DBNull.Value : intersectPT4 = System.DBNull.Value

                    intersectPT = pPolyline.IntersectWith(tempPLine4, AcExtendOption.acExtendNone)
                    tempPLine4.Delete()

                    intersectPT2 = pPolyline.IntersectWith(rotatedRec, AcExtendOption.acExtendNone)
                    rotatedRec.Delete()

                    intersectPT3 = pPolyline.IntersectWith(tempPLine2, AcExtendOption.acExtendNone)
                    tempPLine2.Delete()

                    intersectPT4 = pPolyline.IntersectWith(tempPLine3, AcExtendOption.acExtendNone)
                    tempPLine3.Delete()
                Loop

                'note that it is possible to start increasing the length again, this guards against that
                If bBreaklayer Then dCurrent = dLastSt

                ' MidLineCoords runs from the midpoint of side 2-3 to the midpoint of side 0-1,
                ' which is the template's centre line. Its midpoint, tempMidPT, is the rectangle's
                ' centre.
                MidLineCoords(0) = (templt3(0) + templt3(2)) / 2
                MidLineCoords(1) = (templt3(1) + templt3(3)) / 2

                MidLineCoords(2) = (templt4(0) + templt4(2)) / 2
                MidLineCoords(3) = (templt4(1) + templt4(3)) / 2

                curPoly = Skyline_Globals.ThisDrawing.ModelSpace.AddLightWeightPolyline(MidLineCoords)

                tempMidPT(0) = (MidLineCoords(0) + MidLineCoords(2)) / 2
                tempMidPT(1) = (MidLineCoords(1) + MidLineCoords(3)) / 2
                curPoly.Delete()

                ' The target stations are 25% and 75% of the polyline length, measured from the
                ' first vertex of plinepts.
                dLastDistLeft = pPolyline.Length / 4
                dLastDistRight = (pPolyline.Length / 4) * 3

                ' plinepts is read as flat x,y pairs. Each vertex's station is taken relative to
                ' sta1 at the first vertex, so rem_ln is the distance from the start.
                sta1 = glbU.calcsta(Skyline_Globals.plinepts(0), Skyline_Globals.plinepts(1), 0, glbU.calcdis(Skyline_Globals.plinepts(0), Skyline_Globals.plinepts(1)), True) 'find startpoint of polyline
                For i1 = 2 To UBound(Skyline_Globals.plinepts) Step 2
                    sta2 = glbU.calcsta(Skyline_Globals.plinepts(i1), Skyline_Globals.plinepts(i1 + 1), 0, glbU.calcdis(Skyline_Globals.plinepts(i1), Skyline_Globals.plinepts(i1 + 1)), True)
                    rem_ln = (sta2.hStation - sta1.hStation)

                    If rem_ln = dLastDistLeft Then 'check to see if we match exactly
                        leftPTs(0) = Skyline_Globals.plinepts(i1) : leftPTs(1) = Skyline_Globals.plinepts(i1 + 1)
                        Exit For

                    ElseIf rem_ln > dLastDistLeft Then 'if we have passed the 25% point, we want to see if we have passed more or less than half of the distance traveled between the point just prior and just after
                        ' This is the station halfway between the previous vertex and this one. If
                        ' it lies past the quarter point, the previous vertex is used;
                        ' otherwise this vertex is used.
                        rem_ln2 = ((rem_ln - lastNum) / 2) + lastNum

                        ' Example: previous vertex at 40, this one at 60. For a target of 45, the
                        ' halfway value 50 is greater than 45, so the nearer previous vertex is
                        ' used. For a target of 55, 50 is less than 55, so this vertex is used.
                        If rem_ln2 > dLastDistLeft Then 'We've gone too far, use previous two points for xline
                            leftPTs(0) = Skyline_Globals.plinepts(i1 - 2) : leftPTs(1) = Skyline_Globals.plinepts(i1 - 1)
                        Else 'We are past half way, so use these points
                            leftPTs(0) = Skyline_Globals.plinepts(i1) : leftPTs(1) = Skyline_Globals.plinepts(i1 + 1)
                        End If

                        Exit For
                    Else
                        lastNum = rem_ln 'keep track of the last station before 25% point
                    End If
                Next i1

                ' The counters are reset so the backward search starts with lastNum at 0.
                rem_ln2 = 0 : rem_ln = 0 : lastNum = 0 'reset counters

                'Right point
                For i1 = UBound(Skyline_Globals.plinepts) To 1 Step -2 'loop through the polyline from last point to first
                    ' The loop walks back from the last vertex, with i1 on each y index. rem_ln is
                    ' again measured from the first vertex.
                    sta = glbU.calcsta(Skyline_Globals.plinepts(i1 - 1), Skyline_Globals.plinepts(i1), 0, glbU.calcdis(Skyline_Globals.plinepts(i1 - 1), Skyline_Globals.plinepts(i1)), True)
                    rem_ln = (sta.hStation - sta1.hStation)

                    If rem_ln = dLastDistRight Then 'check to see if we match exactly
                        leftPTs(2) = Skyline_Globals.plinepts(i1 - 1) : leftPTs(3) = Skyline_Globals.plinepts(i1)
                        Exit For

                    ElseIf rem_ln < dLastDistRight Then 'if we are less than the 75% point, we want to see if we have passed more or less than half of the distance traveled between the point just prior and just after

                        ' rem_ln2 lies halfway between this vertex and the later one seen just
                        ' before. Example: this vertex at 60, later one at 80, target 75: 70 is
                        ' less than 75, so the later vertex at i1+1 is taken; for a target of 65,
                        ' this vertex is taken. On the first pass there is no later vertex, and
                        ' the i1 test keeps i1+2 inside the array.
                        rem_ln2 = ((lastNum - rem_ln) / 2) + rem_ln

                        If rem_ln2 < dLastDistRight And i1 <> UBound(Skyline_Globals.plinepts) Then 'if less, take these points
                            leftPTs(2) = Skyline_Globals.plinepts(i1 + 1) : leftPTs(3) = Skyline_Globals.plinepts(i1 + 2)
                        Else 'if more, take previous
                            leftPTs(2) = Skyline_Globals.plinepts(i1 - 1) : leftPTs(3) = Skyline_Globals.plinepts(i1)
                        End If

                        Exit For
                    Else
                        lastNum = rem_ln
                    End If
                Next i1

                tempPLine2 = Skyline_Globals.ThisDrawing.ModelSpace.AddLightWeightPolyline(leftPTs)

                ' leftPTs holds both chosen vertices, the quarter point first and then the
                ' three-quarter point. tempMidPT2 is the midpoint of the chord between them.
                tempMidPT2(0) = (leftPTs(0) + leftPTs(2)) / 2
                tempMidPT2(1) = (leftPTs(1) + leftPTs(3)) / 2
                tempPLine2.Delete()

                ' If the centre is equally far from both vertices, and they differ in x and y, the
                ' offset is simply the vector from the chord midpoint to the centre.
                rem_ln = BSD_Cmath.Dis2D(leftPTs(0), leftPTs(1), tempMidPT(0), tempMidPT(1))
                rem_units = BSD_Cmath.Dis2D(leftPTs(2), leftPTs(3), tempMidPT(0), tempMidPT(1))

                If rem_ln = rem_units And leftPTs(0) <> leftPTs(2) And leftPTs(1) <> leftPTs(3) Then

                    ptOFFSET(0) = tempMidPT(0) - tempMidPT2(0)
                    ptOFFSET(1) = tempMidPT(1) - tempMidPT2(1)

                    int_pt(0) = tempMidPT2(0) : int_pt(1) = tempMidPT2(1)
                Else
                    'Explicit check for MidLine 4/12/2017
                    If MidLineCoords(2) <> MidLineCoords(0) Then

                        ' rt3Ang is the slope of the centre line, not an angle. A vertical centre
                        ' line is checked first to avoid dividing by zero, and then the foot point
                        ' is (centre x, chord y).
                        rt3Ang = (MidLineCoords(3) - MidLineCoords(1)) / (MidLineCoords(2) - MidLineCoords(0))

                        ' int_pt becomes the foot of the perpendicular from the chord midpoint
                        ' onto the centre line. A zero slope gives (chord x, centre y). Otherwise,
                        ' equating y = m(x-cx)+cy with y = -(x-px)/m+py solves x(m+1/m) = m*cx +
                        ' px/m + py - cy, and int_pt(1) follows from the perpendicular line.
                        If rt3Ang = 0 Then

                            int_pt(0) = tempMidPT2(0) : int_pt(1) = tempMidPT(1)
                        Else
                            'Very specific for this use. 
                            int_pt(0) = ((rt3Ang * tempMidPT(0)) + (tempMidPT2(0) / rt3Ang) + tempMidPT2(1) - tempMidPT(1)) / ((1 / rt3Ang) + rt3Ang)
                            int_pt(1) = ((-1 / rt3Ang) * (int_pt(0) - tempMidPT2(0))) + tempMidPT2(1)
                        End If

                    Else
                        int_pt(0) = tempMidPT(0) : int_pt(1) = tempMidPT2(1)
                    End If


                    ' ptOFFSET is the vector from the centre to the foot point, with a zero
                    ' component written when they share x or y. If they match in both coordinates,
                    ' no branch runs and ptOFFSET keeps its earlier value, which starts at zero.
                    If int_pt(0) <> tempMidPT(0) And int_pt(1) <> tempMidPT(1) Then

                        ptOFFSET(0) = int_pt(0) - tempMidPT(0)
                        ptOFFSET(1) = int_pt(1) - tempMidPT(1)

                    ElseIf int_pt(0) = tempMidPT(0) Then

                        ptOFFSET(0) = 0
                        ptOFFSET(1) = int_pt(1) - tempMidPT(1)

                    ElseIf int_pt(1) = tempMidPT(1) Then
                        ptOFFSET(0) = int_pt(0) - tempMidPT(0)
                        ptOFFSET(1) = 0

                    End If
                End If

                ' An offset counts only when both components exceed 0.1 in magnitude. The first
                ' time one does, the centre, the foot point and the side 2-3 midpoint are saved
                ' and the outer loop runs again; bGhost then blocks a second save unless shrinking
                ' resets it. If nothing is ever saved, these values stay zero.
                If Math.Abs(ptOFFSET(0)) > 0.1 And Math.Abs(ptOFFSET(1)) > 0.1 Then
                    If bGhost = False Then
                        bGhost = True
                        tempPT = tempMidPT(0)
                        tempPT2 = tempMidPT(1)

                        tempPT3 = int_pt(0)
                        tempPT4 = int_pt(1)

                        midPT = MidLineCoords(0)
                        midPT2 = MidLineCoords(1)


                        ' When shrinking has already run out, the loop ends here instead of
                        ' repeating.
                        If exitLoop = False Then Continue Do

                    End If
                End If

                ' In every other case the outer loop is left after one pass.
                Exit Do
            Loop

            'This code finds the MidPoint of the left and right sides of the smart template.
            ReDim pnt1(2)
            ReDim pnt2(2)
            ReDim pnt3(2)
            ReDim pnt4(2)

            ' The corners are read from the final template, which may be the shortened one.
            coords = tempPLine.Coordinates

            pnt1(0) = coords(0)
            pnt1(1) = coords(1)
            pnt1(2) = 0
            pnt2(0) = coords(2)
            pnt2(1) = coords(3)
            pnt2(2) = 0
            pnt3(0) = coords(4)
            pnt3(1) = coords(5)
            pnt3(2) = 0
            pnt4(0) = coords(6)
            pnt4(1) = coords(7)
            pnt4(2) = 0

            ' These are half the lengths of sides 1-2 and 3-0. Used with those sides' angles, they
            ' place the returned right and left side midpoints.
            lenL1 = BSD_Cmath.Dis2D(coords(2), coords(3), coords(4), coords(5)) * 0.5
            lenL2 = BSD_Cmath.Dis2D(coords(6), coords(7), coords(0), coords(1)) * 0.5

            rt1Ang = BSD_Acad_Utilities.AngleFromXAxis(pnt2, pnt3)
            rt2Ang = BSD_Acad_Utilities.AngleFromXAxis(pnt1, pnt4)

            MidLineRight = BSD_Acad_Utilities.PolarPoint(pnt2, rt1Ang, lenL1)
            MidLineLeft = BSD_Acad_Utilities.PolarPoint(pnt1, rt2Ang, lenL2)

            MidLeftPtX = MidLineLeft(0)
            MidLeftPtY = MidLineLeft(1)
            MidRightPtX = MidLineRight(0)
            MidRightPtY = MidLineRight(1)

            ' bModifed is set on every run that gets this far, whether or not the template was
            ' shortened.
            bModifed = True

            tempPLine.Delete()

            ' The sign compares the foot point's distance to the side 2-3 midpoint with the
            ' centre's distance to it: farther gives -1, nearer gives +1, and equal leaves iUnits
            ' at 0. Offsets of 0.1 or less give 0. Example: centre 5 away, foot 7 away, 2 apart,
            ' so -2 is added.
            rem_units = BSD_Cmath.Dis2D(tempPT3, tempPT4, midPT, midPT2)
            rem_ln = BSD_Cmath.Dis2D(tempPT, tempPT2, midPT, midPT2)

            rem_ln2 = BSD_Cmath.Dis2D(tempPT, tempPT2, tempPT3, tempPT4)

            If rem_ln2 > 0.1 Then
                If rem_units > rem_ln Then
                    iUnits = -1
                ElseIf rem_units < rem_ln Then
                    iUnits = 1
                End If
            Else
                iUnits = 0
            End If


            rem_units = iUnits * rem_ln2

            lstVOffset.Add(rem_units)

        Catch ex As Autodesk.AutoCAD.Runtime.Exception
            MsgBox(ex.Message)
        End Try
    End Sub



End Class
