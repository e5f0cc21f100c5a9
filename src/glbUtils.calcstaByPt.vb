' Projects a plan point onto the alignment held in the shared arrays alignPTs, alignBulg,
' alignSTAs and alignSSTAs, and yields its plan station, offset and slope station. The caller's
' index picks the segment ending at vertex which, or the first segment for 0. The point is
' measured against that segment, or against the next one when its projection runs past the end,
' with extra rules near sharp turns. Straight segments use the angle between segment and point;
' bulged segments use the circle built from the bulge. Results go to the shared fields ptStation,
' ptOffset and ptSlopeSta, and readAlign loads the alignment when alignPTs has no column past
' index 0.
Imports System.Data.SqlClient
Imports System.Data.OleDb
Imports System.Security.Cryptography
Imports DevExpress.XtraEditors
Imports DevExpress.XtraTreeList
Imports DevExpress.XtraEditors.Repository
Imports ADODB
Imports Skyline.DataMethods.Collection
Imports Skyline.DataMethods.Serialization
Imports Autodesk.AutoCAD.Interop
Imports Autodesk.AutoCAD.ApplicationServices
Imports Skyline.DataDictionary
Imports DevExpress.Utils
Imports Skyline.Data.BSETreeList
Imports Autodesk.AutoCAD.Internal
Imports Skyline.Classes
Imports DevExpress.XtraSplashScreen
Imports DevExpress.Pdf.Native
Imports Skyline.Form
Imports Skyline.DataDictionary.DataClasses
Imports System.Reflection.Metadata
Imports Autodesk.AutoCAD.DatabaseServices

Partial Public Class glbUtils

    ''' <summary>
    ''' Returns 1 or 0 as a success flag when ReturnStationVal is False, or else a BSD_Station
    ''' holding both stations and the input coordinates. The offset is only ever placed in ptOffset.
    ''' X, Y, Z and which are read but never assigned here.
    ''' </summary>
    Public Function calcstaByPt(ByRef X As Double, ByRef Y As Double, ByRef Z As Double, ByRef which As Integer, Optional ByVal ReturnStationVal As Boolean = False) As Object
        Dim rtnSta As New BSD_Station     'This structure is for return.
        ' Any runtime error, such as an index past the array bounds for an unsuitable which, jumps
        ' to l1, which zeroes all three results.
        On Error GoTo l1

        Dim numpnts, j, k As Integer
        Dim zstart, xstart, ystart, xend, yend, zend, z1, z2 As Double
        Dim slopeLen, delta, deltaAhead, vertAng As Double
        Dim rr, ptDist, segLen, angPtLineInt, backAng, fwdPtAng As Object
        Dim bulge, arcAng, backslopedist, backPtAng, virtP, ptDelta, arcDist As Object
        Dim stasm, stefm, delAcoB, offC, pterpend1, chordAng, backLen As Double
        Dim turningCrossed As Boolean
        ' numpnts is the last column index, one less than the vertex count, so vertices run from 0
        ' to numpnts.
        numpnts = UBound(alignPTs, 2)
        If numpnts = 0 Then
            readAlign(alignID, False, False)
            numpnts = UBound(alignPTs, 2)
        End If
        j = 0
        ' For which > 0 the segment runs from vertex which-1 to which; for 0 it is the first
        ' segment. k holds the segment's start vertex, and the station and bulge arrays are read
        ' at k further down.
        If which <> 0 Then
            xstart = alignPTs(0, which - 1)
            ystart = alignPTs(1, which - 1)
            zstart = alignPTs(2, which - 1)
            xend = alignPTs(0, which)
            yend = alignPTs(1, which)
            zend = alignPTs(2, which)
            k = which - 1
        Else
            xstart = alignPTs(0, which)
            ystart = alignPTs(1, which)
            zstart = alignPTs(2, which)
            xend = alignPTs(0, which + 1)
            yend = alignPTs(1, which + 1)
            zend = alignPTs(2, which + 1)
            k = which
        End If
        Dim xy1(2), xy2(2), xypt1(2), xyi(2) As Double
        Dim xyar(2), xyCur(2), xyNext(2) As Double
        xy1(0) = xstart
        xy1(1) = ystart
        xy1(2) = 0.0
        xy2(0) = xend
        xy2(1) = yend
        xy2(2) = 0.0
        xypt1(0) = X
        xypt1(1) = Y
        xypt1(2) = 0.0
        deltaAhead = 0.0
        segLen = BSD_Cmath.Dis2D(xstart, ystart, xend, yend)     'Distance between points
        slopeLen = Dis3D(xstart, ystart, zstart, xend, yend, zend)
        ' vertAng becomes the grade angle atan(rise/run). A ratio over 1e7 is capped at the
        ' vertical value, and a zero-length segment counts as flat. Example: a rise of 3 over a
        ' run of 4 gives atan(0.75), whose cosine of 0.8 later turns 4 plan units into 5 slope
        ' units.
        vertAng = Math.Abs(zstart - zend)
        If segLen <> 0.0 Then
            If Math.Abs(vertAng / segLen) > 10000000.0 Then
                vertAng = 1.570796326794895
            Else
                vertAng = Math.Atan(Math.Abs((vertAng / segLen)))
            End If
        Else
            vertAng = 0.0
        End If
        backAng = BSD_Acad_Utilities.AngleFromXAxis(xy1, xy2)
        fwdPtAng = BSD_Acad_Utilities.AngleFromXAxis(xy1, xypt1)
        ' Adding a full turn when the segment angle exceeds the point angle keeps delta in 0..2π.
        ' With angles taken counterclockwise, sin(delta) is then positive only for points left of
        ' the direction of travel.
        If backAng > fwdPtAng Then
            fwdPtAng += D2R(360)
        End If
        delta = fwdPtAng - backAng
        ' Example with counterclockwise angles: for segment (0,0)-(10,0) and point (4,3), delta is
        ' atan(3/4) and ptDist is 5, so the along distance is 4 and the perpendicular distance is
        ' 3.
        ptDist = Dis2D(xstart, ystart, X, Y)    'Point linear distance
        ' Cosine of delta gives the distance along the segment from its start, and sine (z2
        ' below) the perpendicular distance. Both use the point's plan distance ptDist.
        angPtLineInt = ptDist * Math.Cos(delta) 'point distance from start point
        ' deltaAhead is the turn from this segment into the one leaving vertex k+1. It stays 0
        ' unless k+2 is below numpnts, and a value of 0 leaves the sharp-turn handling below
        ' unused.
        If (k + 2) < numpnts Then
            xyi(0) = alignPTs(0, k + 2)
            xyi(1) = alignPTs(1, k + 2)
            xyi(2) = 0.0
            Dim fwdAngnext As Double
            fwdAngnext = BSD_Acad_Utilities.AngleFromXAxis(xy2, xyi)
            deltaAhead = CalcDelta(backAng, fwdAngnext, False)
        End If
        ' d, d1, d2 and d3 keep the first segment's distance, slope length, angle and grade, so
        ' the sharp-turn rules can restore them after the next segment has been tried.
        Dim d, d1, d2, d3 As Double
        d = CDbl(ptDist)
        d1 = slopeLen
        d2 = delta
        d3 = vertAng
        ' z2 is the signed perpendicular distance to the first segment, and the sharp-turn rules
        ' use its sign as the side test.
        z2 = ptDist * Math.Sin(delta)

        'calculate nearest intersection on curve
        If Math.Abs(alignBulg(k)) > 0 Then
            ' A nonzero bulge at k makes this segment an arc. Under the polyline bulge convention
            ' the bulge is the tangent of a quarter of the included angle, so arcAng is that
            ' angle, rr is the radius from chord = 2·rr·sin(arcAng/2), and backslopedist is the
            ' arc length.
            backLen = segLen
            xyCur(0) = alignPTs(0, k)
            xyCur(1) = alignPTs(1, k)
            xyCur(2) = 0.0
            xyNext(0) = alignPTs(0, k + 1)
            xyNext(1) = alignPTs(1, k + 1)
            xyNext(2) = 0.0
            chordAng = BSD_Acad_Utilities.AngleFromXAxis(xyCur, xyNext)
            bulge = alignBulg(k)
            ' Example: a bulge of 1 gives arcAng = 4·atan(1) = π, a half circle, so a chord of 10
            ' gives rr = 5 and an arc length of 5π, about 15.71.
            arcAng = 4 * Math.Atan(Math.Abs(bulge))
            rr = backLen / (2 * Math.Sin(Math.Abs(arcAng * 0.5)))
            ' R2D followed by the pi/180 factor converts back to radians, so this is rr times the
            ' angle in radians.
            backslopedist = rr * BSD_Cmath.R2D(Math.Abs(arcAng)) * pi / 180.0
            ' The center lies rr from the chord start, turned 90° less half the arc angle off the
            ' chord. It goes left of the chord for a positive bulge and right for a negative one.
            If bulge > 0.0 Then
                virtP = BSD_Acad_Utilities.PolarPoint(xyCur, chordAng + D2R(90) - (arcAng * 0.5), rr)
            Else
                virtP = BSD_Acad_Utilities.PolarPoint(xyCur, chordAng - D2R(90) + (arcAng * 0.5), rr)
            End If
            backAng = BSD_Acad_Utilities.AngleFromXAxis(virtP, xyCur)
            fwdPtAng = BSD_Acad_Utilities.AngleFromXAxis(virtP, xypt1)
            ' arcDist is the arc length from the arc start to the radial line through the point.
            ' If it exceeds the whole arc, the point lies beyond the arc's end, so it is measured
            ' against the segment starting at vertex which instead.
            ptDelta = CalcDelta(backAng, fwdPtAng, False)
            arcDist = rr * Math.Abs(ptDelta)
            If arcDist > backslopedist Then
                xstart = alignPTs(0, which)
                ystart = alignPTs(1, which)
                xend = alignPTs(0, which + 1)
                yend = alignPTs(1, which + 1)
                k = which
                xy1(0) = xstart
                xy1(1) = ystart
                xy1(2) = 0.0
                xy2(0) = xend
                xy2(1) = yend
                xy2(2) = 0.0
                xypt1(0) = X
                xypt1(1) = Y
                xypt1(2) = 0.0
                segLen = BSD_Cmath.Dis2D(xstart, ystart, xend, yend)     'Distance between points
                slopeLen = Dis3D(xstart, ystart, alignPTs(2, which), xend, yend, alignPTs(2, which + 1))
                vertAng = Math.Abs(alignPTs(2, which) - alignPTs(2, which + 1))
                If segLen <> 0.0 Then
                    If Math.Abs(vertAng / segLen) > 10000000.0 Then
                        vertAng = 1.570796326794895
                    Else
                        vertAng = Math.Atan(Math.Abs((vertAng / segLen)))
                    End If
                Else
                    vertAng = 0.0
                End If
                backAng = BSD_Acad_Utilities.AngleFromXAxis(xy1, xy2)
                fwdPtAng = BSD_Acad_Utilities.AngleFromXAxis(xy1, xypt1)
                If backAng > fwdPtAng Then
                    fwdPtAng += D2R(360)
                End If
                delta = fwdPtAng - backAng
                ptDist = Dis2D(xstart, ystart, X, Y)    'Point linear distance
                angPtLineInt = ptDist * Math.Cos(delta) 'point distance from start point
            Else
                ' Keeps angPtLineInt below segLen so the arc code further down takes its
                ' within-segment branch, which works from k.
                angPtLineInt = segLen - 1.0
            End If
        Else
            If which > 0 Then
                'calculate nearest intersection
                If which < numpnts And angPtLineInt > segLen Then
                    ' On a straight segment whose projection passes its end, measurement moves to
                    ' the segment starting at vertex which, provided which is below numpnts so
                    ' that this segment exists.
                    xyar(0) = alignPTs(0, which - 1)
                    xyar(1) = alignPTs(1, which - 1)
                    xyar(2) = 0.0
                    xyCur(0) = alignPTs(0, which)
                    xyCur(1) = alignPTs(1, which)
                    xyCur(2) = 0.0
                    xyNext(0) = alignPTs(0, which + 1)
                    xyNext(1) = alignPTs(1, which + 1)
                    xyNext(2) = 0.0

                    backPtAng = BSD_Acad_Utilities.AngleFromXAxis(xyar, xyCur)
                    chordAng = BSD_Acad_Utilities.AngleFromXAxis(xyCur, xyNext)
                    If which <> 0 Then
                        xstart = alignPTs(0, which)
                        ystart = alignPTs(1, which)
                        xend = alignPTs(0, which + 1)
                        yend = alignPTs(1, which + 1)
                        k = which
                        xy1(0) = xstart
                        xy1(1) = ystart
                        xy1(2) = 0.0
                        xy2(0) = xend
                        xy2(1) = yend
                        xy2(2) = 0.0
                        xypt1(0) = X
                        xypt1(1) = Y
                        xypt1(2) = 0.0
                        segLen = BSD_Cmath.Dis2D(xstart, ystart, xend, yend)     'Distance between points
                        slopeLen = Dis3D(xstart, ystart, alignPTs(2, which), xend, yend, alignPTs(2, which + 1))
                        vertAng = Math.Abs(alignPTs(2, which) - alignPTs(2, which + 1))
                        If segLen <> 0.0 Then
                            If Math.Abs(vertAng / segLen) > 10000000.0 Then
                                vertAng = 1.570796326794895
                            Else
                                vertAng = Math.Atan(Math.Abs((vertAng / segLen)))
                            End If
                        Else
                            vertAng = 0.0
                        End If
                        backAng = BSD_Acad_Utilities.AngleFromXAxis(xy1, xy2)
                        fwdPtAng = BSD_Acad_Utilities.AngleFromXAxis(xy1, xypt1)
                        If backAng > fwdPtAng Then
                            fwdPtAng += D2R(360)
                        End If
                        delta = fwdPtAng - backAng
                        ptDist = Dis2D(xstart, ystart, X, Y)    'Point linear distance
                        angPtLineInt = ptDist * Math.Cos(delta) 'point distance from start point
                        ' A negative projection here means the point lies past the end of the
                        ' previous segment but before the start of this one, outside the bend. j =
                        ' 1 marks such a point as lying at vertex which.
                        If angPtLineInt < 0 Then
                            j = 1
                        End If
                    End If
                End If
            End If
        End If
        'calculate station
        stasm = alignSTAs(k)
        ' k may have moved to which above, so the start stations and bulge come from the segment
        ' finally chosen.
        stefm = alignSSTAs(k)
        bulge = alignBulg(k)
        If bulge = 0.0 Then
            'line
            If Math.Abs(deltaAhead) >= 1.5707962953789685 Then
                If which <> 0 Then
                    xstart = alignPTs(0, which)
                    ystart = alignPTs(1, which)
                    xend = alignPTs(0, which + 1)
                    yend = alignPTs(1, which + 1)
                    k = which
                    xy1(0) = xstart
                    xy1(1) = ystart
                    xy1(2) = 0.0
                    xy2(0) = xend
                    xy2(1) = yend
                    xy2(2) = 0.0
                    xypt1(0) = X
                    xypt1(1) = Y
                    xypt1(2) = 0.0
                    segLen = BSD_Cmath.Dis2D(xstart, ystart, xend, yend)     'Distance between points
                    slopeLen = Dis3D(xstart, ystart, alignPTs(2, which), xend, yend, alignPTs(2, which + 1))
                    vertAng = Math.Abs(alignPTs(2, which) - alignPTs(2, which + 1))
                    If segLen <> 0.0 Then
                        If Math.Abs(vertAng / segLen) > 10000000.0 Then
                            vertAng = 1.570796326794895
                        Else
                            vertAng = Math.Atan(Math.Abs((vertAng / segLen)))
                        End If
                    Else
                        vertAng = 0.0
                    End If
                    backAng = BSD_Acad_Utilities.AngleFromXAxis(xy1, xy2)
                    fwdPtAng = BSD_Acad_Utilities.AngleFromXAxis(xy1, xypt1)
                    If backAng > fwdPtAng Then
                        fwdPtAng += D2R(360)
                    End If
                    delta = fwdPtAng - backAng
                    ptDist = Dis2D(xstart, ystart, X, Y)    'Point linear distance
                    angPtLineInt = ptDist * Math.Cos(delta) 'point distance from start point
                    ' z1 is the perpendicular distance to the next segment, compared below with z2
                    ' from the first.
                    z1 = ptDist * Math.Sin(delta)
                    If deltaAhead > 0.0 Then
                        If z2 < 1.0E-08 Then
                            ' When the point is no nearer the next segment, the first segment's
                            ' values are restored. turningCrossed then makes the station use the
                            ' sine of delta instead of the cosine.
                            If Math.Abs(z1) >= Math.Abs(z2) Then
                                ptDist = d
                                slopeLen = d1
                                delta = d2
                                vertAng = d3
                                turningCrossed = True
                            Else
                                stasm = alignSTAs(k)
                                stefm = alignSSTAs(k)
                                bulge = alignBulg(k)
                            End If
                        End If
                    Else
                        ' With a turn that is not positive, the same closeness test applies. For a
                        ' point whose z2 is not positive, j chooses whether the stations come from
                        ' vertex k or from k-1.
                        If z2 > 0.0 Then
                            If Math.Abs(z1) >= Math.Abs(z2) Then
                                ptDist = d
                                slopeLen = d1
                                delta = d2
                                vertAng = d3
                            Else
                                stasm = alignSTAs(k)
                                stefm = alignSSTAs(k)
                                bulge = alignBulg(k)
                            End If
                        Else
                            If Math.Abs(z1) >= Math.Abs(z2) Then
                                ptDist = d
                                slopeLen = d1
                                delta = d2
                                vertAng = d3
                            Else
                                If j = 1 Then
                                    stasm = alignSTAs(k)
                                    stefm = alignSSTAs(k)
                                Else
                                    stasm = alignSTAs(k - 1)
                                    stefm = alignSSTAs(k - 1)
                                End If
                            End If
                        End If
                    End If
                End If
            Else
                ' Below the threshold, a point at the vertex gets delta set to 90° in two side and
                ' turn combinations. This drives the cosine terms to about zero, so the slope
                ' station equals the start slope station.
                If j = 1 Then
                    If deltaAhead > 0.0 Then
                        If z2 > 0.0 Then
                            delta = D2R(90)
                        Else
                        End If
                    Else
                        If z2 > 0.0 Then
                        Else
                            delta = D2R(90)
                        End If
                    End If
                End If
            End If
            ' A point at the vertex takes the station of vertex which itself. Otherwise the
            ' station is the start station plus the along distance, or plus the perpendicular term
            ' after a crossed turn.
            If j = 1 Then
                ptStation = stasm
            Else
                If turningCrossed Then
                    ptStation = (ptDist * Math.Sin(delta)) + stasm
                Else
                    ptStation = (ptDist * Math.Cos(delta)) + stasm
                End If
            End If
            ' For a point at the vertex, the offset is its straight distance to vertex which, made
            ' negative when the turn is negative.
            If j = 1 Then
                ptOffset = Dis2D(alignPTs(0, which), alignPTs(1, which), X, Y)
                If deltaAhead < 0.0 Then
                    ptOffset = -ptOffset
                End If
            Else
                ptOffset = (ptDist * Math.Sin(delta))
            End If
            ' Dividing the plan along-distance by cos(vertAng) gives the distance along the slope.
            ' The exact vertical cap is skipped because its cosine is near zero.
            If vertAng <> 1.570796326794895 Then
                delAcoB = (ptDist * Math.Cos(delta)) / Math.Cos(vertAng)
            Else
                delAcoB = 0.0
            End If

            ptSlopeSta = delAcoB + stefm

            ' Flipping the sign makes points left of the direction of travel negative and right
            ' positive under counterclockwise angles, so the raw 3 in the earlier example becomes
            ' -3.
            If ptOffset < 0.0 Then
                ptOffset = Math.Abs(ptOffset)
            Else
                ptOffset = -ptOffset
            End If
        Else
            'arc
            If angPtLineInt > segLen Then
                'check if zeroDistPoint is beyond end of arc segment
                If which + 1 > numpnts Then
                    ' The arc here starts at vertex which, so both which+1 and which-1 must be
                    ' real vertices, or else the method leaves through l1 with zeroed results.
                    GoTo l1
                End If
                If which - 1 < 0 Then
                    GoTo l1
                End If
                backLen = segLen
                xyar(0) = alignPTs(0, which - 1)
                xyar(1) = alignPTs(1, which - 1)
                xyar(2) = 0
                xyCur(0) = alignPTs(0, which)
                xyCur(1) = alignPTs(1, which)
                xyCur(2) = 0
                xyNext(0) = alignPTs(0, which + 1)
                xyNext(1) = alignPTs(1, which + 1)
                xyNext(2) = 0
                backPtAng = BSD_Acad_Utilities.AngleFromXAxis(xyar, xyCur)
                chordAng = BSD_Acad_Utilities.AngleFromXAxis(xyCur, xyNext)
                arcAng = 4 * Math.Atan(Math.Abs(bulge))
                rr = backLen / (2 * Math.Sin(Math.Abs(arcAng * 0.5)))
                backslopedist = rr * BSD_Cmath.R2D(Math.Abs(arcAng)) * pi / 180.0
                If bulge > 0.0 Then
                    virtP = BSD_Acad_Utilities.PolarPoint(xyCur, chordAng + D2R(90) - (arcAng * 0.5), rr)
                Else
                    virtP = BSD_Acad_Utilities.PolarPoint(xyCur, chordAng - D2R(90) + (arcAng * 0.5), rr)
                End If
                backAng = BSD_Acad_Utilities.AngleFromXAxis(virtP, xyCur)
                fwdPtAng = BSD_Acad_Utilities.AngleFromXAxis(virtP, xypt1)

                ptDelta = CalcDelta(backAng, fwdPtAng, False)
                ' The arc station is the start station plus the arc length to the point's radial
                ' line. The slope station is set equal to it, with no grade correction on arcs.
                arcDist = rr * Math.Abs(ptDelta)
                ptStation = alignSTAs(k) + arcDist

                ptSlopeSta = ptStation
                offC = CDbl(BSD_Cmath.Dis2D(virtP(0), virtP(1), X, Y))

                ' pterpend1 is positive inside the circle and negative outside. With a positive
                ' bulge the center is on the left, so inside points get a negative offset and
                ' outside points a positive one. A negative bulge keeps the value, which mirrors
                ' the signs, so left stays negative as on lines. Example: with rr = 5 and the
                ' point 3 from the center, pterpend1 is 2 and the offset is -2.
                pterpend1 = rr - offC
                If bulge > 0.0 Then
                    If pterpend1 > 0.0 Then
                        ptOffset = -pterpend1
                    Else
                        ptOffset = Math.Abs(pterpend1)
                    End If
                Else
                    If pterpend1 < 0.0 Then
                        ptOffset = pterpend1
                    Else
                        ptOffset = pterpend1
                    End If
                End If
            Else
                ' Same end-of-range rule as above, here around vertex k. The vertex before k is
                ' read only when there is one.
                If k + 1 > numpnts Then
                    ' The arc starting at k needs vertex k+1, or else the method leaves through l1
                    ' with zeroed results.
                    GoTo l1
                End If
                backLen = segLen
                ' When k = 0 there is no previous vertex, so xyar keeps its zero-initialized
                ' values.
                If k > 0 Then
                    xyar(0) = alignPTs(0, k - 1)
                    xyar(1) = alignPTs(1, k - 1)
                    xyar(2) = 0
                End If
                xyCur(0) = alignPTs(0, k)
                xyCur(1) = alignPTs(1, k)
                xyCur(2) = 0
                xyNext(0) = alignPTs(0, k + 1)
                xyNext(1) = alignPTs(1, k + 1)
                xyNext(2) = 0
                backPtAng = BSD_Acad_Utilities.AngleFromXAxis(xyar, xyCur)
                chordAng = BSD_Acad_Utilities.AngleFromXAxis(xyCur, xyNext)
                arcAng = 4 * Math.Atan(Math.Abs(bulge))
                rr = backLen / (2 * Math.Sin(Math.Abs(arcAng * 0.5)))
                backslopedist = rr * BSD_Cmath.R2D(Math.Abs(arcAng)) * pi / 180.0
                If bulge > 0.0 Then
                    virtP = BSD_Acad_Utilities.PolarPoint(xyCur, chordAng + D2R(90) - (arcAng * 0.5), rr)
                Else
                    virtP = BSD_Acad_Utilities.PolarPoint(xyCur, chordAng - D2R(90) + (arcAng * 0.5), rr)
                End If
                backAng = BSD_Acad_Utilities.AngleFromXAxis(virtP, xyCur)
                fwdPtAng = BSD_Acad_Utilities.AngleFromXAxis(virtP, xypt1)

                ptDelta = CalcDelta(backAng, fwdPtAng, False)
                arcDist = rr * Math.Abs(ptDelta)
                ptStation = alignSTAs(k) + arcDist

                ptSlopeSta = ptStation
                offC = CDbl(BSD_Cmath.Dis2D(virtP(0), virtP(1), X, Y))

                ' This uses the same side rule as the arc branch above: a positive bulge gives
                ' inside points a negative offset, and a negative bulge gives inside points a
                ' positive one.
                pterpend1 = rr - offC
                If bulge < 0.0 Then
                    If pterpend1 > 0.0 Then
                        ptOffset = pterpend1
                    Else
                        ptOffset = -Math.Abs(pterpend1)
                    End If
                Else
                    If pterpend1 > 0.0 Then
                        ptOffset = -pterpend1
                    Else
                        ptOffset = Math.Abs(pterpend1)
                    End If
                End If

            End If
        End If
        ' Rounding to six decimals applies to both stations but not to the offset.
        ptStation = Math.Round(ptStation, 6)
        ptSlopeSta = Math.Round(ptSlopeSta, 6)
        ' In flag mode the results stay only in the shared fields; in struct mode the struct also
        ' carries the input point.
        If ReturnStationVal = False Then
            calcstaByPt = 1
            Exit Function
        Else
            rtnSta.hStation = ptStation
            rtnSta.SStation = ptSlopeSta
            rtnSta.x = X
            rtnSta.y = Y
            rtnSta.z = Z
            calcstaByPt = rtnSta
        End If
        Exit Function
' This is the error and out-of-range exit. All results are zeroed, and the method returns a flag
' of 0, or a struct with zero stations and the input point.
l1:
        ptStation = 0.0
        ptOffset = 0.0
        ptSlopeSta = 0.0
        If Not ReturnStationVal Then
            calcstaByPt = 0
            Exit Function
        Else
            rtnSta.hStation = ptStation
            rtnSta.SStation = ptSlopeSta
            rtnSta.x = X
            rtnSta.y = Y
            rtnSta.z = Z
            calcstaByPt = rtnSta
            Exit Function
        End If
        Exit Function
    End Function

End Class
