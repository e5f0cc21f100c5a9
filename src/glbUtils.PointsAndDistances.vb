' Locates points along an alignment held in shared arrays: alignPTs keeps vertex coordinates by
' row (0 X, 1 Y, 2 Z), alignSTAs and alignSSTAs keep a station per vertex and are searched as if
' ascending, and alignBulg keeps a bulge per segment. The two station functions find the segment
' containing a station and write the point and its direction into the shared ptCalcX, ptCalcY,
' ptCalcZ and ptCalcAng fields instead of returning it. The distance functions go the other way,
' from a point to the nearest vertex or segment, storing every distance in the shared dislst and
' the chosen index in the shared which. The arrays must be filled before any of these is called.
Imports System.Math
Imports BSE.Windows.Forms
Imports ADODB
Imports System.Diagnostics.Process
Imports DevExpress.XtraEditors.Controls
Imports BSELicenseManagementForm
Imports DevExpress.XtraEditors
Imports DevExpress.Skins
Imports DevExpress.LookAndFeel

Partial Public Class glbUtils


#Region "RENTAVIO TAKE OFF"



    ''' <summary>
    ''' Converts a horizontal station to X, Y and direction in the shared ptCalc fields. It returns
    ''' 1 when the station is snapped to a vertex and 0 otherwise, including when no segment
    ''' contains it; in that case the shared fields are left as they were.
    ''' </summary>
    Function calc_ptFromHSta(ByVal stSta As Double, Optional ByRef staprec As Double = 10) As Integer
        'new horizontal sta
        Dim high As Object = UBound(alignSTAs)
        Dim p As Integer = 0
        ' At least two vertices are needed; with one or none nothing is written.
        If (high > 0) Then
            Dim a2tmp As Double
            Dim frdraw, se As Long
            Dim stepdir As Integer
            Dim i As Object
            Dim ang, pst(2), pend(2) As Double
            Dim ptcalc As Object
            ' aligndir chooses whether vertices are scanned from first to last or from last to
            ' first, so it decides which vertex an early match snaps to.
            If (aligndir) Then
                se = 0
                frdraw = high
                stepdir = 1
            Else
                se = high
                frdraw = 0
                stepdir = -1
            End If
            For i = se To frdraw Step stepdir
                ' staprec is recomputed from the text of stSta on every pass and reaches the
                ' caller through ByRef, so any value passed in is discarded.
                staprec = Len(stSta) - InStr(1, stSta, ".", vbTextCompare) + 1
                ' A station at or before this vertex, even after rounding the vertex station to
                ' staprec digits, takes the vertex itself with direction 0.
                If (stSta <= alignSTAs(i) Or stSta <= Math.Round(alignSTAs(i), CInt(staprec))) Then
                    ptCalcX = alignPTs(0, i)
                    ptCalcY = alignPTs(1, i)
                    ptCalcAng = 0
                    p = p + 1
                    Return 1
                Else
                    ' The i < high guard keeps the i + 1 lookups inside the arrays.
                    If (alignSTAs(i) < stSta And i < high) Then
                        If (alignSTAs(i + 1) > stSta Or alignSTAs(i + 1) = stSta) Then
                            ' The offset from the segment start is divided by UnitSF to turn
                            ' station units into drawing units.
                            a2tmp = (stSta - alignSTAs(i)) / UnitSF
                            If (alignBulg(i) = 0) Then

                                pst(0) = alignPTs(0, i)
                                pst(1) = alignPTs(1, i)
                                pst(2) = 0
                                pend(0) = alignPTs(0, i + 1)
                                pend(1) = alignPTs(1, i + 1)
                                pend(2) = 0
                                ang = TORRAVIO_Acad_Utilities.AngleFromXAxis(pst, pend)
                                ptCalcAng = ang
                                ptcalc = TORRAVIO_Acad_Utilities.PolarPoint(pst, ang, a2tmp)
                                ptCalcX = ptcalc(0)
                                ptCalcY = ptcalc(1)
                                p = p + 1
                                Return 0
                            Else


                                ' The chord is measured in drawing units, so the radius below is
                                ' multiplied by UnitSF to express it in station units.
                                Dim chord As Double = TORRAVIO_Cmath.Dis2D(alignPTs(0, i), alignPTs(1, i), alignPTs(0, i + 1), alignPTs(1, i + 1))
                                pst(0) = alignPTs(0, i)
                                pst(1) = alignPTs(1, i)
                                pst(2) = 0
                                pend(0) = alignPTs(0, i + 1)
                                pend(1) = alignPTs(1, i + 1)
                                pend(2) = 0
                                ang = TORRAVIO_Acad_Utilities.AngleFromXAxis(pst, pend)
                                ' The included angle is four times the arctangent of the bulge,
                                ' and the radius is half the chord over the sine of half that
                                ' angle. For bulge 1, theta = pi (a half circle) and radius =
                                ' chord / 2. UnitSF brings the radius to station units.
                                Dim theta As Double = 4 * Math.Atan(Math.Abs(alignBulg(i)))
                                Dim radius As Double = chord * UnitSF * 0.5 / Math.Sin(2 * Math.Atan(Math.Abs(alignBulg(i))))
                                ' The point is measured back from the end vertex. For example,
                                ' with radius 5 and the station 7.854 before the end, arcangle =
                                ' pi/2, and the chord back to the point is 2*5*sin(pi/4) = 7.07
                                ' drawing units when UnitSF is 1.
                                Dim delsta1 As Double = alignSTAs(i + 1) - stSta
                                Dim arcangle As Double = delsta1 / radius
                                Dim distance As Double = 2 * radius * Math.Sin(arcangle * 0.5) / UnitSF

                                ' Adding half the included angle to the chord direction gives the
                                ' tangent at the end vertex, and the extra 180 degrees reverses
                                ' it. The chord back to the point leaves that reversed tangent at
                                ' half the remaining arc angle, and the tangent at the point
                                ' itself is the end tangent turned back by the whole arc angle.
                                If (alignBulg(i) > 0) Then
                                    ang = ang + theta * 0.5 + TORRAVIO_Cmath.D2R(180)
                                    ptcalc = TORRAVIO_Acad_Utilities.PolarPoint(pend, (ang - arcangle * 0.5), distance)
                                    ptCalcAng = ang - arcangle + TORRAVIO_Cmath.D2R(180)
                                Else
                                    ang = ang - theta * 0.5 + TORRAVIO_Cmath.D2R(180)
                                    ptcalc = TORRAVIO_Acad_Utilities.PolarPoint(pend, ang + arcangle * 0.5, distance)
                                    ptCalcAng = ang + arcangle + TORRAVIO_Cmath.D2R(180)
                                End If

                                ptCalcX = ptcalc(0)
                                ptCalcY = ptcalc(1)
                                p = p + 1
                                Return 0
                            End If
                        End If
                    End If
                End If

            Next

        End If
        Return 0
    End Function

    ''' <summary>
    ''' Converts a sloped station to X, Y and Z in the shared ptCalc fields, interpolating along the
    ''' 3D segment. Every path returns 0.
    ''' </summary>
    Function calc_ptFromSSta(ByVal stSta As Double, Optional ByRef staprec As Double = 10) As Integer
        'new sloped sta
        Dim delta As Integer
        Dim high As Object = UBound(alignSTAs)
        Dim p As Integer = 0
        ' staprec only receives the position of the decimal point in the text of stSta; this
        ' function does not use it afterwards.
        staprec = InStr(1, stSta, ".", vbTextCompare)
        If (high > 0) Then


            ' The scan always runs from the first vertex to the last, whatever aligndir is.
            For i As Object = 0 To high Step 1
                If (stSta <= alignSSTAs(i)) Then

                    ptCalcX = alignPTs(0, i)
                    ptCalcY = alignPTs(1, i)
                    ptCalcZ = alignPTs(2, i)
                    ptCalcAng = 0
                    p = p + 1
                    GoTo nextst

                Else
                    If (alignSSTAs(i) < stSta And i < high) Then
                        If (alignSSTAs(i + 1) > stSta Or alignSSTAs(i + 1) = stSta) Then


                            Dim hdis, vdis, ap, ang As Double
                            Dim pst(2), pend(2), adis As Double
                            Dim ptcalc As Object

                            ' The slope offset adis is scaled by the horizontal-to-3D length
                            ' ratio. For a segment from (0,0,0) to (3,0,4) with UnitSF 1: hdis =
                            ' 3, vdis = 5 and adis = 2.5 give ap = 1.5 and h1 = sqrt(6.25 - 2.25)
                            ' = 2, so the point is (1.5, 0, 2).
                            hdis = TORRAVIO_Cmath.Dis2D(alignPTs(0, i), alignPTs(1, i), alignPTs(0, i + 1), alignPTs(1, i + 1)) / UnitSF
                            vdis = TORRAVIO_Cmath.Dis3D(alignPTs(0, i), alignPTs(1, i), alignPTs(2, i), alignPTs(0, i + 1), alignPTs(1, i + 1), alignPTs(2, i + 1)) / UnitSF
                            adis = (stSta - alignSSTAs(i)) / UnitSF

                            ' A zero-length segment yields no horizontal advance instead of a
                            ' division by zero.
                            If (vdis > 0) Then
                                ap = hdis * adis / vdis
                            Else
                                ap = 0
                            End If

                            Dim h1 As Double


                            ' The rise is negative when the segment descends or is level; Abs
                            ' shields Sqrt from rounding that makes ap slightly larger than adis.
                            If (alignPTs(2, i) < alignPTs(2, i + 1)) Then
                                h1 = Math.Sqrt(Math.Abs((adis ^ 2) - (ap ^ 2)))

                            Else
                                h1 = -Math.Sqrt(Math.Abs((adis ^ 2) - (ap ^ 2)))
                            End If

                            pst(0) = alignPTs(0, i)
                            pst(1) = alignPTs(1, i)
                            pst(2) = 0
                            pend(0) = alignPTs(0, i + 1)
                            pend(1) = alignPTs(1, i + 1)
                            pend(2) = 0
                            ang = TORRAVIO_Acad_Utilities.AngleFromXAxis(pst, pend)
                            ptCalcAng = ang
                            ptcalc = TORRAVIO_Acad_Utilities.PolarPoint(pst, ang, ap)
                            ptCalcX = ptcalc(0)
                            ptCalcY = ptcalc(1)
                            ptCalcZ = alignPTs(2, i) + h1
                            p = p + 1
                            delta = 0
                            GoTo nextst
                        End If
                    End If
                End If


            Next

        End If
        delta = 0
nextst:
        Return delta
    End Function
    ''' <summary>
    ''' Returns the index of the vertex nearest the point and stores each vertex distance in dislst.
    ''' </summary>
    Function calcdis(ByVal PtX As Double, ByVal PtY As Double) As Long
        Dim dis As Double
        Dim d As Long
        ' Only vertices within 100000 can be chosen. When none qualifies, or there are fewer than
        ' two vertices, which keeps its previous value.
        Dim dmax As Double = 100000
        Dim Northing, Easting As Double
        d = UBound(alignPTs, 2)
        If (d > 0) Then
            ReDim dislst(d)
            For i As Long = 0 To d
                Easting = alignPTs(0, i)
                Northing = alignPTs(1, i)
                dis = TORRAVIO_Cmath.Dis2D(Easting, Northing, PtX, PtY)
                dislst(i) = dis
                ' Because the test uses <=, equal distances are resolved in favour of the later
                ' vertex.
                If dis <= dmax Then
                    which = i
                    dmax = dis
                End If

            Next
        End If

        Return which
    End Function
    ''' <summary>
    ''' Works like calcdis, but measures to the vertices of tempAlignPTs and overwrites the same
    ''' dislst and which.
    ''' </summary>
    Function calcdisVertical(ByVal PtX As Double, ByVal PtY As Double) As Long
        Dim dis As Double
        Dim d As Long
        Dim dmax As Double = 100000
        Dim Northing, Easting As Double
        d = UBound(tempAlignPTs, 2)
        If (d > 0) Then
            ReDim dislst(d)
            For i As Long = 0 To d
                Easting = tempAlignPTs(0, i)
                Northing = tempAlignPTs(1, i)
                dis = TORRAVIO_Cmath.Dis2D(Easting, Northing, PtX, PtY)
                dislst(i) = dis
                If dis <= dmax Then
                    which = i
                    dmax = dis
                End If

            Next
        End If

        Return which
    End Function
    ''' <summary>
    ''' Returns the index of the segment nearest the point, counting only segments onto which the
    ''' point projects perpendicularly.
    ''' </summary>
    Function calcdis2Seg(ByVal PtX As Double, ByVal PtY As Double) As Long
        Dim dis As Double
        Dim d As Long
        Dim dmax As Double = 100000
        Dim X1, Y1, X2, Y2 As Double
        ' -1 is returned when there are fewer than two vertices or no segment with the point's
        ' perpendicular foot on it lies within 100000.
        which = -1
        d = UBound(alignPTs, 2)
        If (d > 0) Then
            ' One entry per segment, from vertex i to vertex i + 1, so dislst has one entry fewer
            ' than there are vertices.
            ReDim dislst(d - 1)
            For i As Long = 0 To d - 1
                X1 = alignPTs(0, i)
                Y1 = alignPTs(1, i)
                X2 = alignPTs(0, i + 1)
                Y2 = alignPTs(1, i + 1)
                dis = DistancePointLine(PtX, PtY, X1, Y1, X2, Y2)
                dislst(i) = dis
                ' Segments marked -1 by DistancePointLine are skipped; the strict < resolves equal
                ' distances in favour of the earlier segment.
                If dis >= 0 And dis < dmax Then
                    which = i
                    dmax = dis
                End If

            Next
        End If

        Return which
    End Function
    Function lineMagnitude(ByVal x1 As Double, ByVal y1 As Double, ByVal x2 As Double, ByVal y2 As Double) As Double
        Return Sqrt((x2 - x1) ^ 2 + (y2 - y1) ^ 2)
    End Function

    '    Calculate the distance between
    '    a point And a line segment.
    Function DistancePointLine(ByVal px As Double, ByVal py As Double, ByVal x1 As Double, ByVal y1 As Double, ByVal x2 As Double, ByVal y2 As Double) As Double
        ' Returns -1 when the segment is shorter than 1e-8 or the perpendicular foot falls outside
        ' it.
        Dim A As Double = lineMagnitude(x1, y1, x2, y2)
        If A < 0.00000001 Then
            DistancePointLine = -1
        Else
            ' u is the projection parameter along the segment, with 0 at the start and 1 at the
            ' end. A foot within 1e-5 of the start is rejected, but the end itself is accepted.
            Dim u As Double = ((px - x1) * (x2 - x1) + (py - y1) * (y2 - y1))
            u = u / (A * A)
            If u < 0.00001 Or u > 1 Then
                DistancePointLine = -1
            Else
                ' For point (5,3) and segment (0,0)-(10,0): u = 50/100 = 0.5, the foot is (5,0)
                ' and the distance is 3.
                Dim ix As Double = x1 + u * (x2 - x1)
                Dim iy As Double = y1 + u * (y2 - y1)
                DistancePointLine = lineMagnitude(px, py, ix, iy)
            End If
        End If
    End Function


#End Region

End Class
