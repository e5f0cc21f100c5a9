' Clips the stored alignment to the station window stSta..endsta and writes the result into the
' shared shtAlignPts and shtAlignBulge arrays. The vertices come from alignPTs, their bulges from
' alignBulg and their stations from alignSTAs. One pass over the vertices copies those inside the
' window. Where a segment crosses either bound, it adds an interpolated vertex on that straight or
' arc segment. Shortened arcs get a new bulge so they keep the original radius and turn direction,
' and the shared arrays are reset first, so each call replaces the previous result.
Imports System.Math
Imports Skyline.Skyline_Globals

Partial Public Class glbUtils

    Public Function calc_endpt(ByRef stSta As Double, ByRef endsta As Double) As Integer
        Dim n As Object, i As Object, cnt As Integer
        Dim angBearing As Double, dist As Double, gwPoint As Object
        Dim pt1(2) As Double, pt2(2) As Double, a As Object, delta As Object, bulg As Object
        Dim dbulgh As Object, d As Double, radius As Object, chnglength As Double, topt1(2) As Double
        Dim topt2(2) As Double, ang As Object, topt3(2) As Double, newsta As Double

        ' Both arrays are reset to one zeroed slot; if no vertex lands in the window and no bound
        ' is crossed, they keep this single zero entry.
        ReDim shtAlignPts(1, 0)
        ReDim shtAlignBulge(0)

        n = UBound(alignSTAs)
        cnt = 0
        ' With only one vertex (UBound 0) there is no segment, so nothing is filled.
        If n > 0 Then
            For i = 0 To n
                ' Vertices on either bound count as inside, so a bound that falls exactly on a
                ' vertex adds no interpolated point.
                If stSta <= alignSTAs(i) And alignSTAs(i) <= endsta Then
                    'Create new arrays with only the data we want to plot
                    ReDim Preserve shtAlignPts(1, cnt)
                    ReDim Preserve shtAlignBulge(cnt)
                    shtAlignPts(0, cnt) = alignPTs(0, i)
                    shtAlignPts(1, cnt) = alignPTs(1, i)
                    shtAlignBulge(cnt) = alignBulg(i)
                    cnt = cnt + 1
                ElseIf alignSTAs(i) < stSta And i < n Then
                    If alignSTAs(i + 1) > stSta Then
                        If alignBulg(i) = 0 Then
                            'Calculate new point
                            dist = (stSta - alignSTAs(i)) / UnitSF
                            pt1(0) = alignPTs(0, i) : pt1(1) = alignPTs(1, i) : pt1(2) = 0
                            pt2(0) = alignPTs(0, i + 1) : pt2(1) = alignPTs(1, i + 1) : pt2(2) = 0
                            angBearing = BSD_Acad_Utilities.AngleFromXAxis(pt1, pt2)
                            gwPoint = BSD_Acad_Utilities.PolarPoint(pt1, angBearing, dist)
                            'Create new array when the station is a subset of what is in the database
                            'Fill shtAlignPts() and shtAlignBulge() with the new station.
                            ReDim Preserve shtAlignPts(1, cnt)
                            ReDim Preserve shtAlignBulge(cnt)
                            shtAlignBulge(cnt) = 0
                            shtAlignPts(0, cnt) = gwPoint(0)
                            shtAlignPts(1, cnt) = gwPoint(1)
                            cnt = cnt + 1
                        Else
                            d = BSD_Cmath.Dis2D(alignPTs(0, i), alignPTs(1, i), alignPTs(0, i + 1), alignPTs(1, i + 1))
                            topt1(0) = alignPTs(0, i) : topt1(1) = alignPTs(1, i) : topt1(2) = 0
                            topt2(0) = alignPTs(0, i + 1) : topt2(1) = alignPTs(1, i + 1) : topt2(2) = 0
                            ang = BSD_Acad_Utilities.AngleFromXAxis(topt1, topt2)
                            ' The included angle comes from the bulge (bulge = tan(angle/4)), then
                            ' the radius from the chord in station units; bulge 1, chord 20 and
                            ' UnitSF 1 give angle π and radius 10.
                            bulg = 4 * Atan(Abs(alignBulg(i)))
                            radius = (d * UnitSF / (2 * Sin(Abs(bulg * 0.5))))
                            ' The kept arc runs from the new start to vertex i+1, so dbulgh is its
                            ' subtended angle and chnglength its chord; radius 10 and delta 15.71
                            ' give π/2 and 14.14.
                            delta = (alignSTAs(i + 1) - stSta)
                            dbulgh = (delta / radius)
                            chnglength = (2 * radius * Sin(dbulgh * 0.5)) / UnitSF
                            ' The point is reached from the end vertex along the reversed end
                            ' tangent (ang plus half the full angle, plus 180°), turned by half
                            ' the kept angle, on the side set by the bulge sign.
                            If alignBulg(i) > 0 Then
                                newsta = ang + (bulg * 0.5) + BSD_Cmath.D2R(180)
                                gwPoint = BSD_Acad_Utilities.PolarPoint(topt2, newsta - (dbulgh * 0.5), chnglength)
                            Else
                                newsta = ang - (bulg * 0.5) + BSD_Cmath.D2R(180)
                                gwPoint = BSD_Acad_Utilities.PolarPoint(topt2, newsta + (dbulgh * 0.5), chnglength)
                            End If
                            ReDim Preserve shtAlignPts(1, cnt)
                            ReDim Preserve shtAlignBulge(cnt)
                            ' The new bulge tan(dbulgh/4) describes only the kept arc and keeps
                            ' the original sign; π/2 gives about 0.414.
                            If alignBulg(i) > 0 Then
                                shtAlignBulge(cnt) = Tan(dbulgh * 0.25)
                            Else
                                shtAlignBulge(cnt) = 0 - Tan(dbulgh * 0.25)
                            End If
                            shtAlignPts(0, cnt) = gwPoint(0)
                            shtAlignPts(1, cnt) = gwPoint(1)
                            cnt = cnt + 1
                        End If
                    End If
                ElseIf alignSTAs(i) > endsta And i > 0 Then
                    If alignSTAs(i - 1) < endsta Then
                        If alignBulg(i - 1) = 0 Then
                            ' UnitSF is shared state, so setting it to 1 here avoids dividing by
                            ' zero and stays in effect after the call.
                            If UnitSF = 0 Then UnitSF = 1
                            dist = (endsta - alignSTAs(i - 1)) / UnitSF
                            pt1(0) = alignPTs(0, i - 1) : pt1(1) = alignPTs(1, i - 1) : pt1(2) = 0
                            pt2(0) = alignPTs(0, i) : pt2(1) = alignPTs(1, i) : pt2(2) = 0
                            angBearing = BSD_Acad_Utilities.AngleFromXAxis(pt1, pt2)
                            gwPoint = BSD_Acad_Utilities.PolarPoint(pt1, angBearing, dist)
                            'Fill shtAlignPts() and shtAlignBulge() with the new station.
                            ReDim Preserve shtAlignPts(1, cnt)
                            ReDim Preserve shtAlignBulge(cnt)
                            shtAlignBulge(cnt) = 0
                            shtAlignPts(0, cnt) = gwPoint(0)
                            shtAlignPts(1, cnt) = gwPoint(1)
                            cnt = cnt + 1
                        Else
                            ' For an arc crossing endsta, the kept part runs from vertex i-1 to
                            ' the bound, so the walk starts at topt1 and turns the opposite way to
                            ' the start case.
                            d = BSD_Cmath.Dis2D(alignPTs(0, i - 1), alignPTs(1, i - 1), alignPTs(0, i), alignPTs(1, i))
                            topt1(0) = alignPTs(0, i - 1) : topt1(1) = alignPTs(1, i - 1) : topt1(2) = 0
                            topt2(0) = alignPTs(0, i) : topt2(1) = alignPTs(1, i) : topt2(2) = 0
                            If i < n Then topt3(0) = alignPTs(0, i + 1) : topt3(1) = alignPTs(1, i + 1) : topt3(2) = 0
                            ang = BSD_Acad_Utilities.AngleFromXAxis(topt1, topt2)
                            If i < n Then a = BSD_Acad_Utilities.AngleFromXAxis(topt2, topt3)
                            bulg = 4 * Atan(Abs(alignBulg(i - 1)))
                            radius = (d * UnitSF / (2 * Sin(Abs(bulg * 0.5))))
                            delta = (endsta - alignSTAs(i - 1))
                            dbulgh = (delta / radius)
                            chnglength = (2 * radius * Sin(dbulgh * 0.5)) / UnitSF
                            If alignBulg(i - 1) > 0 Then
                                newsta = ang - (bulg * 0.5)
                                gwPoint = BSD_Acad_Utilities.PolarPoint(topt1, newsta + (dbulgh * 0.5), chnglength)
                            Else
                                newsta = ang + (bulg * 0.5)
                                gwPoint = BSD_Acad_Utilities.PolarPoint(topt1, newsta - (dbulgh * 0.5), chnglength)
                            End If
                            ReDim Preserve shtAlignPts(1, cnt)
                            ReDim Preserve shtAlignBulge(cnt)
                            ' The previously stored vertex begins this arc, so its bulge is
                            ' replaced to span only to the new end point, which itself gets bulge
                            ' 0.
                            If alignBulg(i - 1) > 0 Then
                                shtAlignBulge(cnt - 1) = Tan(dbulgh * 0.25)
                            Else
                                shtAlignBulge(cnt - 1) = 0 - Tan(dbulgh * 0.25)
                            End If
                            shtAlignBulge(cnt) = 0
                            shtAlignPts(0, cnt) = gwPoint(0)
                            shtAlignPts(1, cnt) = gwPoint(1)
                            cnt = cnt + 1
                        End If
                    End If
                End If
            Next i
        End If
    End Function
End Class
