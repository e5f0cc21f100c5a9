' Projects a plan point onto an alignment held in the class's shared arrays (alignPTs as x/y/z
' rows by vertex, alignBulg, alignSTAs, alignSSTAs) and writes its horizontal station, offset and
' slope station into the shared fields ptStation, ptOffset and ptSlopeSta. The caller picks the
' segment through which, and the code first measures against that segment, then may move to the
' following segment when the point projects past a corner or past the end of an arc. Straight
' pieces use a projection along the chord, while bulged pieces locate the arc centre and measure
' arc length and radial distance. Any runtime error, and the curve branch's bounds guards, end at
' L1, where all three outputs are zeroed.
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports System.Security.Cryptography
Partial Public Class glbUtils

    ''' <summary>
    ''' Returns 1 or 0 as a status, or a TORRAVIO_Station filled from the results when
    ''' ReturnStationVal is True; the Z argument is only copied into that object and plays no part
    ''' in the station maths.
    ''' </summary>
    Public Function calcsta(ByVal X As Double, ByVal Y As Double, ByVal Z As Double, ByRef which As Integer, Optional ByVal ReturnStationVal As Boolean = False)
        ' Built on every call but returned only when ReturnStationVal is True, on both the success
        ' and the failure path.
        Dim pta As New TORRAVIO_Station
        ' Any exception below, such as an index outside alignPTs, transfers to L1 instead of
        ' propagating to the caller.
        On Error GoTo L1
        Dim h As Integer = 0
        Dim xstart, xend, ystart, yend, zstart, zend As Double
        Dim N, Ang1, Ang2, dx, l, ca, a As Object
        Dim dy, slopeLen, deltaz, X_SL, temp_Csta, calc_sta As Double
        Dim Teta1, bulge, curveDelta, radius, arcLen, backAng, ptCenter As Object
        Dim chordLen, chordAng, centerDist, dist, firstOffset As Double
        Dim tempRad, CheckVal As Double
        Dim pt1(2), pt2(2), pt3(2), pt4(2) As Double
        Dim ptBC(2), ptPC(2), ptEC(2) As Double
        Dim i, j As Integer
        Dim tempDist, tempAngle, tempGrade, tempSlopeLen As Double
        Dim nextX, nextY, nextZ, delta As Double
        Dim tm As Double = 0

        ' j is the last vertex column; when it is zero the alignment is reread from alignID before
        ' measuring, so readAlign must fill alignPTs for the following indexing to succeed.
        j = UBound(alignPTs, 2)
        If j = 0 Then
            Call readAlign(alignID, False, False)
            j = UBound(alignPTs, 2)
        End If
        i = 0
        ' A nonzero which selects the segment ending at vertex which, and zero selects the first
        ' segment; h is always the start vertex, e.g. which = 3 measures from vertex 2 to vertex 3
        ' with h = 2.
        If which <> 0 Then
            xstart = alignPTs(0, which - 1)
            ystart = alignPTs(1, which - 1)
            zstart = alignPTs(2, which - 1)
            xend = alignPTs(0, which)
            yend = alignPTs(1, which)
            zend = alignPTs(2, which)
            h = which - 1
        Else
            xstart = alignPTs(0, which)
            ystart = alignPTs(1, which)
            zstart = alignPTs(2, which)
            xend = alignPTs(0, which + 1)
            yend = alignPTs(1, which + 1)
            zend = alignPTs(2, which + 1)
            h = which
        End If

        ' Z is zeroed so every angle and distance below is measured in plan.
        pt1(0) = xstart : pt1(1) = ystart : pt1(2) = 0
        pt2(0) = xend : pt2(1) = yend : pt2(2) = 0
        pt3(0) = X : pt3(1) = Y : pt3(2) = 0

        ' N is the plan chord length and tempRad the grade angle atan(|dz|/N); e.g. dz = 2 over N
        ' = 100 gives a = 0.02 and tempRad about 0.019997, a ratio above 1e7 is clamped to a right
        ' angle, and a zero-length segment gets grade 0.
        N = TORRAVIO_Cmath.Dis2D(xstart, ystart, xend, yend)
        slopeLen = TORRAVIO_Cmath.Dis3D(xstart, ystart, zstart, xend, yend, zend)
        deltaz = Math.Abs(zstart - zend)
        If (N) <> 0.0 Then
            a = Math.Abs(deltaz / N)
            If a > 10000000.0 Then
                tempRad = 1.570796326794895
            Else
                tempRad = Math.Atan(a)
            End If
        Else
            tempRad = 0
        End If
        ' delta is the angle between the segment direction and the direction to the point, so ca
        ' is the distance along the segment; e.g. l = 10 with cos(delta) = 0.8 gives ca = 8 and a
        ' perpendicular part of 6.
        Ang1 = TORRAVIO_Acad_Utilities.AngleFromXAxis(pt1, pt2)
        Ang2 = TORRAVIO_Acad_Utilities.AngleFromXAxis(pt1, pt3)
        delta = Ang1 - Ang2
        l = TORRAVIO_Cmath.Dis2D(xstart, ystart, X, Y)
        ca = l * Math.Cos(delta)

        ''for offset determination adjust station azimuth because it could be radial station to radial station. May not be 90-deg to this azimuth
        If h + 2 <= j Then
            ' When a vertex after the segment end exists, tm holds the deflection from this
            ' segment's bearing to the next one; otherwise tm stays 0 and the right-angle test
            ' further down cannot pass.
            nextX = alignPTs(0, h + 2)
            nextY = alignPTs(1, h + 2)
            nextZ = alignPTs(2, h + 2)

            pt4(0) = nextX : pt4(1) = nextY : pt4(2) = 0
            CheckVal = TORRAVIO_Acad_Utilities.AngleFromXAxis(pt2, pt4)

            tm = TORRAVIO_Cmath.CalcDelta(Ang1, CheckVal, False)
        End If

        ' The first-segment measurements are kept so a later branch can fall back to them. firstOffset is
        ' the signed perpendicular distance from that segment.
        tempDist = l
        tempSlopeLen = slopeLen
        tempAngle = delta
        tempGrade = tempRad
        firstOffset = l * Math.Sin(delta)
        ' A nonzero bulge at the start vertex marks this segment as an arc rather than a straight
        ' piece.
        If (Math.Abs(alignBulg(h)) > 0) Then
            ''This means the point is on a curve.
            chordLen = N
            ptPC(0) = alignPTs(0, h) : ptPC(1) = alignPTs(1, h) : ptPC(2) = 0
            ptEC(0) = alignPTs(0, h + 1) : ptEC(1) = alignPTs(1, h + 1) : ptEC(2) = 0
            chordAng = TORRAVIO_Acad_Utilities.AngleFromXAxis(ptPC, ptEC)
            bulge = alignBulg(h)
            ' Following the AutoCAD polyline convention, bulge is the tangent of a quarter of the
            ' included angle, and the radius follows from the chord; e.g. bulge 1 gives curveDelta
            ' = pi, a semicircle whose radius is half the chord.
            curveDelta = 4 * Math.Atan(Math.Abs(bulge))
            radius = chordLen / (2 * Math.Sin(Math.Abs(curveDelta * 0.5)))
            arcLen = radius * TORRAVIO_Cmath.R2D(Math.Abs(curveDelta)) * pi / 180

            ' The centre lies one radius from the PC, turned a quarter turn off the chord and back
            ' by half the included angle; a positive bulge turns to the left of the chord and a
            ' negative one to the right.
            If bulge > 0.0 Then
                ptCenter = TORRAVIO_Acad_Utilities.PolarPoint(ptPC, (chordAng + TORRAVIO_Cmath.D2R(90)) - (curveDelta * 0.5), radius)
            Else
                ptCenter = TORRAVIO_Acad_Utilities.PolarPoint(ptPC, (chordAng - TORRAVIO_Cmath.D2R(90)) + (curveDelta * 0.5), radius)
            End If
            ' Teta1 is the angle swept at the centre from the PC radial to the point's radial, so
            ' dx is the arc length from the PC to the point.
            Ang1 = TORRAVIO_Acad_Utilities.AngleFromXAxis(ptCenter, ptPC)
            Ang2 = TORRAVIO_Acad_Utilities.AngleFromXAxis(ptCenter, pt3)
            Teta1 = TORRAVIO_Cmath.CalcDelta(Ang1, Ang2, False)
            dx = radius * Math.Abs(Teta1)
            ' The arc distance to the point's radial is longer than the arc, so the point lies
            ' beyond the curve end and the next segment, when there is one, is used instead.
            If dx > arcLen And which < j Then
                ' The grade, projection and start index h are all recomputed for segment which to
                ' which+1, so the station lookup below uses that segment's start values.
                xstart = alignPTs(0, which)
                ystart = alignPTs(1, which)
                xend = alignPTs(0, which + 1)
                yend = alignPTs(1, which + 1)
                h = which
                pt1(0) = xstart : pt1(1) = ystart : pt1(2) = 0
                pt2(0) = xend : pt2(1) = yend : pt2(2) = 0
                pt3(0) = X : pt3(1) = Y : pt3(2) = 0
                N = TORRAVIO_Cmath.Dis2D(xstart, ystart, xend, yend)
                slopeLen = TORRAVIO_Cmath.Dis3D(xstart, ystart, alignPTs(2, which), xend, yend, alignPTs(2, which + 1))
                deltaz = Math.Abs(alignPTs(2, which) - alignPTs(2, which + 1))
                If (N) <> 0.0 Then
                    a = Math.Abs(deltaz / N)
                    If a > 10000000.0 Then
                        tempRad = 1.570796326794895
                    Else
                        tempRad = Math.Atan(a)
                    End If
                Else
                    tempRad = 0
                End If
                Ang1 = TORRAVIO_Acad_Utilities.AngleFromXAxis(pt1, pt2)
                Ang2 = TORRAVIO_Acad_Utilities.AngleFromXAxis(pt1, pt3)
                delta = Ang1 - Ang2
                l = TORRAVIO_Cmath.Dis2D(xstart, ystart, X, Y)
                ca = l * Math.Cos(delta)
            Else
                ' Setting ca just under the chord length makes the later curve branch take its
                ' h-based path rather than the which-based one.
                ca = N - 1.0
            End If
        Else
            ''Not on the curve
            If which > 0 Then
                ' On a straight piece whose projection runs past its end, measurement moves to the
                ' next segment when one exists; if the point then projects behind that segment's
                ' start (ca < 0), i = 1 marks it as lying in the wedge outside the corner.
                If which < j And ca > N Then
                    ptBC(0) = alignPTs(0, which - 1)
                    ptBC(1) = alignPTs(1, which - 1)
                    ptBC(2) = 0
                    ptPC(0) = alignPTs(0, which)
                    ptPC(1) = alignPTs(1, which)
                    ptPC(2) = 0
                    ptEC(0) = alignPTs(0, which + 1)
                    ptEC(1) = alignPTs(1, which + 1)
                    ptEC(2) = 0
                    backAng = TORRAVIO_Acad_Utilities.AngleFromXAxis(ptBC, ptPC)
                    chordAng = TORRAVIO_Acad_Utilities.AngleFromXAxis(ptPC, ptEC)
                    If which <> 0 Then
                        xstart = alignPTs(0, which)
                        ystart = alignPTs(1, which)
                        xend = alignPTs(0, which + 1)
                        yend = alignPTs(1, which + 1)

                        h = which
                        pt1(0) = xstart : pt1(1) = ystart : pt1(2) = 0
                        pt2(0) = xend : pt2(1) = yend : pt2(2) = 0
                        pt3(0) = X : pt3(1) = Y : pt3(2) = 0
                        N = TORRAVIO_Cmath.Dis2D(xstart, ystart, xend, yend)
                        slopeLen = TORRAVIO_Cmath.Dis3D(xstart, ystart, alignPTs(2, which), xend, yend, alignPTs(2, which + 1))
                        deltaz = Math.Abs(alignPTs(2, which) - alignPTs(2, which + 1))
                        If (N) <> 0.0 Then
                            a = Math.Abs(deltaz / N)
                            If a > 10000000.0 Then
                                tempRad = 1.570796326794895
                            Else
                                tempRad = Math.Atan(a)
                            End If
                        Else
                            tempRad = 0
                        End If
                        Ang1 = TORRAVIO_Acad_Utilities.AngleFromXAxis(pt1, pt2)
                        Ang2 = TORRAVIO_Acad_Utilities.AngleFromXAxis(pt1, pt3)
                        delta = Ang1 - Ang2
                        l = TORRAVIO_Cmath.Dis2D(xstart, ystart, X, Y)
                        ca = l * Math.Cos(delta)
                        If ca < 0 Then i = 1
                    End If
                End If
            End If
        End If
        ''Get the sta at begining of align or curve point
        calc_sta = alignSTAs(h)
        X_SL = alignSSTAs(h)
        bulge = alignBulg(h)
        If bulge = 0.0 Then ''condition when the point is on a straight alignment piece
            ''this worked on site but not in the office with the new l when l is < 0
            If (Math.Round(Math.Abs(tm), 6) >= Math.Round(1.5707962953789685, 6)) Then
                ''stuff near endpoints of alignment
                If which <> 0 Then
                    xstart = alignPTs(0, which)
                    ystart = alignPTs(1, which)
                    xend = alignPTs(0, which + 1)
                    yend = alignPTs(1, which + 1)
                    h = which
                    pt1(0) = xstart : pt1(1) = ystart : pt1(2) = 0
                    pt2(0) = xend : pt2(1) = yend : pt2(2) = 0
                    pt3(0) = X : pt3(1) = Y : pt3(2) = 0
                    N = TORRAVIO_Cmath.Dis2D(xstart, ystart, xend, yend)
                    slopeLen = TORRAVIO_Cmath.Dis3D(xstart, ystart, alignPTs(2, which), xend, yend, alignPTs(2, which + 1))
                    deltaz = Math.Abs(alignPTs(2, which) - alignPTs(2, which + 1))
                    Dim same As Boolean = False
                    If (N) <> 0.0 Then
                        a = Math.Abs(deltaz / N)
                        If a > 10000000.0 Then
                            tempRad = 1.570796326794895
                        Else
                            tempRad = Math.Atan(a)
                        End If
                    Else
                        tempRad = 0
                    End If
                    Ang1 = TORRAVIO_Acad_Utilities.AngleFromXAxis(pt1, pt2)
                    Ang2 = TORRAVIO_Acad_Utilities.AngleFromXAxis(pt1, pt3)
                    delta = Ang1 - Ang2
                    l = TORRAVIO_Cmath.Dis2D(xstart, ystart, X, Y)
                    ca = l * Math.Cos(delta)
                    dy = l * Math.Sin(delta)

                    If tm > 0 Then ''pt3-4 is radial, meaning bearings 4-5 and 5-6 are different
                        ' When the point's offset from the remeasured segment is at least its
                        ' offset from the first segment, the saved first-segment distance, angle,
                        ' slope length and grade are restored so the point stays on the first
                        ' segment; otherwise the remeasured values stand.
                        If firstOffset < 0.00000001 Then
                            ''solves for when point is on the second alignment (2-3) near pt 3, but lists the station as 1-2
                            If Math.Abs(dy) >= Math.Abs(firstOffset) Then
                                l = tempDist
                                slopeLen = tempSlopeLen
                                delta = tempAngle
                                tempRad = tempGrade
                                same = True
                            Else
                                calc_sta = alignSTAs(h)
                                X_SL = alignSSTAs(h)
                                bulge = alignBulg(h)
                            End If
                        End If
                    Else
                        If Math.Abs(dy) >= Math.Abs(firstOffset) Then
                            l = tempDist
                            slopeLen = tempSlopeLen
                            delta = tempAngle
                            tempRad = tempGrade
                        Else
                            calc_sta = alignSTAs(h)
                            X_SL = alignSSTAs(h)
                            bulge = alignBulg(h)
                        End If
                    End If
                End If
            Else
                ''removes the blinking of the selected point when moving along the button edge
                If i = 1 Then
                    If tm > 0 Then
                        If firstOffset > 0 Then
                            delta = TORRAVIO_Cmath.D2R(90)
                        Else
                        End If
                    Else
                        If firstOffset > 0 Then
                        Else
                            delta = TORRAVIO_Cmath.D2R(90)
                        End If
                    End If
                End If
            End If
            ' A corner-wedge point is pinned to the start station of segment h.
            If i = 1 Then
                ptStation = calc_sta
            Else
                ' Station is the start station plus the along-segment distance, except that
                ' distance is subtracted when both the first offset and dy are positive.
                If firstOffset > 0 And dy > 0 Then
                    ptStation = calc_sta - (l * Math.Cos(delta))
                Else
                    ptStation = (l * Math.Cos(delta)) + calc_sta
                End If
            End If

            If i = 1 Then
                ' In the corner wedge the offset is the plan distance from vertex which, negated
                ' when the deflection tm is negative.
                ptOffset = TORRAVIO_Cmath.Dis2D(alignPTs(0, which), alignPTs(1, which), X, Y)
                If tm < 0 Then ptOffset = -ptOffset
            Else
                ptOffset = l * Math.Sin(delta)
            End If

            ' Dividing the plan distance by the cosine of the grade gives the distance along the
            ' slope; e.g. 100 along a grade of 0.02 rad gives about 100.02, and a vertical segment
            ' contributes 0.
            If tempRad <> 1.570796326794895 Then
                temp_Csta = (l * Math.Cos(delta)) / Math.Cos(tempRad)
            Else
                temp_Csta = 0
            End If
            ptSlopeSta = temp_Csta + X_SL
            ''assume backside. Assume point is in the second quad of the circle, if pt is before verticle points on circle then it is assumed to be on the vertical side of the circle.
            If Ang1 > 4.712364 And Ang1 < 6.283152 And (Ang2 >= 0 And Ang2 < 1.570788) And Math.Abs(dy) <= Math.Abs(firstOffset) Then
                ptOffset = l * Math.Sin(-(Ang2 + 6.283152 - Ang1))
            End If
        Else
            ''Point is on a curve point.

            If (ca > N) Then
                ''This is for curve point that lie between bearings when the station is wrong if you just use the line that the point actually lies on.
                If (which + 1) > j Then GoTo L1
                If (which - 1) < 0 Then GoTo L1
                chordLen = N

                'ptBC = bc
                ptBC(0) = alignPTs(0, which - 1)
                ptBC(1) = alignPTs(1, which - 1)
                ptBC(2) = 0
                'ptPC = p.c.(point we are on)
                ptPC(0) = alignPTs(0, which)
                ptPC(1) = alignPTs(1, which)
                ptPC(2) = 0
                'ptEC = ec
                ptEC(0) = alignPTs(0, which + 1)
                ptEC(1) = alignPTs(1, which + 1)
                ptEC(2) = 0
                backAng = TORRAVIO_Acad_Utilities.AngleFromXAxis(ptBC, ptPC)
                chordAng = TORRAVIO_Acad_Utilities.AngleFromXAxis(ptPC, ptEC)
                curveDelta = 4 * Math.Atan(Math.Abs(bulge))
                radius = chordLen / (2 * Math.Sin(Math.Abs(curveDelta * 0.5)))
                arcLen = radius * TORRAVIO_Cmath.R2D(Math.Abs(curveDelta)) * pi / 180

                If bulge > 0.0 Then
                    ptCenter = TORRAVIO_Acad_Utilities.PolarPoint(ptPC, (chordAng + TORRAVIO_Cmath.D2R(90)) - (curveDelta * 0.5), radius)
                Else
                    ptCenter = TORRAVIO_Acad_Utilities.PolarPoint(ptPC, (chordAng - TORRAVIO_Cmath.D2R(90)) + (curveDelta * 0.5), radius)
                End If

                Ang1 = TORRAVIO_Acad_Utilities.AngleFromXAxis(ptCenter, ptPC)
                Ang2 = TORRAVIO_Acad_Utilities.AngleFromXAxis(ptCenter, pt3)
                Teta1 = TORRAVIO_Cmath.CalcDelta(Ang1, Ang2, False)
                dx = radius * Math.Abs(Teta1)
                ' Station is the arc's start station plus the arc distance to the point's radial,
                ' and the slope station is set equal to it, so no grade correction is applied on
                ' arcs.
                ptStation = alignSTAs(h) + dx
                ptSlopeSta = ptStation
                centerDist = TORRAVIO_Cmath.Dis2D(ptCenter(0), ptCenter(1), X, Y)
                ' dist is positive for a point inside the circle; with a positive bulge that gives
                ' a negative offset, e.g. radius 50 and centre distance 47 give dist 3 and offset
                ' -3.
                dist = radius - centerDist
                If bulge > 0.0 Then
                    If dist > 0 Then
                        ptOffset = -dist
                    Else
                        ptOffset = Math.Abs(dist)
                    End If
                Else
                    ' For a negative bulge the offset is dist itself, positive inside the circle
                    ' and negative outside.
                    If dist < 0 Then
                        ptOffset = dist
                    Else
                        ptOffset = dist
                    End If
                End If
            Else
                ' The arc starting at h is measured here, with the same bounds guards as the
                ' branch above.
                If (h + 1) > j Then GoTo L1
                If (h - 1) < 0 Then GoTo L1
                chordLen = N

                'ptBC = bc
                ptBC(0) = alignPTs(0, h - 1)
                ptBC(1) = alignPTs(1, h - 1)
                ptBC(2) = 0
                'ptPC = p.c.(point we are on)
                ptPC(0) = alignPTs(0, h)
                ptPC(1) = alignPTs(1, h)
                ptPC(2) = 0
                'ptEC = ec
                ptEC(0) = alignPTs(0, h + 1)
                ptEC(1) = alignPTs(1, h + 1)
                ptEC(2) = 0
                backAng = TORRAVIO_Acad_Utilities.AngleFromXAxis(ptBC, ptPC)
                chordAng = TORRAVIO_Acad_Utilities.AngleFromXAxis(ptPC, ptEC)
                curveDelta = 4 * Math.Atan(Math.Abs(bulge))
                radius = chordLen / (2 * Math.Sin(Math.Abs(curveDelta * 0.5)))
                arcLen = radius * TORRAVIO_Cmath.R2D(Math.Abs(curveDelta)) * pi / 180

                If bulge > 0.0 Then
                    ptCenter = TORRAVIO_Acad_Utilities.PolarPoint(ptPC, (chordAng + TORRAVIO_Cmath.D2R(90)) - (curveDelta * 0.5), radius)
                Else
                    ptCenter = TORRAVIO_Acad_Utilities.PolarPoint(ptPC, (chordAng - TORRAVIO_Cmath.D2R(90)) + (curveDelta * 0.5), radius)
                End If

                Ang1 = TORRAVIO_Acad_Utilities.AngleFromXAxis(ptCenter, ptPC)
                Ang2 = TORRAVIO_Acad_Utilities.AngleFromXAxis(ptCenter, pt3)
                Teta1 = TORRAVIO_Cmath.CalcDelta(Ang1, Ang2, False)
                dx = radius * Math.Abs(Teta1)
                ptStation = alignSTAs(h) + dx
                ptSlopeSta = ptStation
                centerDist = TORRAVIO_Cmath.Dis2D(ptCenter(0), ptCenter(1), X, Y)
                dist = radius - centerDist
                ' Same sign rule as the branch above: inside the circle is negative for a positive
                ' bulge and positive for a negative bulge.
                If bulge < 0.0 Then
                    If dist > 0 Then
                        ptOffset = dist
                    Else
                        ptOffset = -Math.Abs(dist)
                    End If
                Else
                    If dist > 0 Then
                        ptOffset = -dist
                    Else
                        ptOffset = Math.Abs(dist)
                    End If
                End If
            End If
        End If

        ' Results stay in the shared fields; the return value is either a success flag or a
        ' station object carrying them.
        If ReturnStationVal = False Then
            Return 1
        Else
            pta.hStation = ptStation
            pta.SStation = ptSlopeSta
            pta.x = X
            pta.y = Y
            pta.z = Z
            Return pta
        End If

' Reached only by a runtime error or a failed bounds guard, since the success path always returns
' first; all three shared outputs are reset to 0 before returning 0 or a station object with zero
' stations.
L1:
        ptStation = 0
        ptOffset = 0
        ptSlopeSta = 0

        If ReturnStationVal = False Then
            Return 0
        Else
            pta.hStation = ptStation
            pta.SStation = ptSlopeSta
            pta.x = X
            pta.y = Y
            pta.z = Z
            Return pta
        End If

    End Function

End Class
