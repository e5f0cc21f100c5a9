' Clips a station-indexed alignment polyline to the range from stSta to endsta, filling the shared
' shtAlignPts (X and Y rows) and shtAlignBulge arrays. Vertices whose station falls inside the
' range are copied with their bulge. Where a straight segment straddles either limit, a new vertex
' is interpolated at the limit station. Interpolated vertices get bulge 0, and the output keeps
' the input vertex order.
Imports System.Data.OleDb
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.EditorInput


Partial Public Class glbUtils

    Public Function calc_endptSS(ByRef stSta As Double, ByRef endsta As Double) As Integer
        Dim PT As Object
        Dim i As Object
        Dim cnt As Integer
        Dim DIS1 As Double
        Dim dis2 As Double
        Dim ratio As Double
        Dim pnt As Object
        Dim dir As Double
        Dim pt1(2), pt2(2) As Double

        ' Resets the outputs to a single slot, so if nothing is added below, callers see one
        ' zeroed point.
        ReDim shtAlignPts(1, 0), shtAlignBulge(0)
        PT = UBound(alignSTAs)
        cnt = 0
        ' With fewer than two entries no clipping is done and the reset arrays stand.
        If PT > 0 Then
            For i = 0 To PT
                ' A vertex lying exactly on a limit is taken here, and the strict comparisons in
                ' the branches below keep it from being added twice.
                If stSta <= alignSSTAs(i) And alignSSTAs(i) <= endsta Then
                    ReDim Preserve shtAlignPts(1, cnt), shtAlignBulge(cnt)
                    shtAlignPts(0, cnt) = alignPTs(0, i)
                    shtAlignPts(1, cnt) = alignPTs(1, i)
                    shtAlignBulge(cnt) = alignBulg(i)
                    cnt = cnt + 1
                ElseIf (alignSSTAs(i) < stSta) And i < PT Then
                    If alignSSTAs(i + 1) > stSta Then
                        ' Arc segments are skipped, so a range that starts inside a curve gets no
                        ' start vertex.
                        If alignBulg(i) = 0 Then
                            DIS1 = Dis2D(alignPTs(0, i), alignPTs(1, i), alignPTs(0, i + 1), alignPTs(1, i + 1)) / UnitSF
                            dis2 = Dis3D(alignPTs(0, i), alignPTs(1, i), alignPTs(2, i), alignPTs(0, i + 1),
                            alignPTs(1, i + 1), alignPTs(2, i + 1)) / UnitSF
                            ratio = ((stSta - alignSSTAs(i)) / UnitSF)
                            If dis2 > 0 Then
                                ' Station distance runs along the 3D segment, so it is scaled by
                                ' plan length over slope length. For example, plan 30, slope 50
                                ' and offset 10 give a plan distance of 6.
                                DIS1 = DIS1 * ratio / dis2
                            Else
                                DIS1 = 0
                            End If
                            pt1(0) = alignPTs(0, i)
                            pt1(1) = alignPTs(1, i)
                            ' Z is zeroed so the direction is measured in plan.
                            pt1(2) = 0
                            pt2(0) = alignPTs(0, i + 1)
                            pt2(1) = alignPTs(1, i + 1)
                            pt2(2) = 0
                            dir = BSD_Acad_Utilities.AngleFromXAxis(pt1, pt2)
                            pnt = BSD_Acad_Utilities.PolarPoint(pt1, dir, DIS1)
                            ReDim Preserve shtAlignPts(1, cnt), shtAlignBulge(cnt)
                            shtAlignBulge(cnt) = 0
                            shtAlignPts(0, cnt) = pnt(0)
                            shtAlignPts(1, cnt) = pnt(1)
                            cnt = cnt + 1
                        End If
                    End If
                ElseIf (alignSSTAs(i) > endsta) And (i > 0) Then
                    ' Only the first vertex past endsta whose predecessor lies before endsta adds
                    ' the end point; later vertices fail this test.
                    If alignSSTAs(i - 1) < endsta Then
                        If alignBulg(i - 1) = 0 Then
                            DIS1 = Dis2D(alignPTs(0, i), alignPTs(1, i), alignPTs(0, i - 1), alignPTs(1, i - 1)) / UnitSF
                            dis2 = Dis3D(alignPTs(0, i), alignPTs(1, i), alignPTs(2, i), alignPTs(0, i - 1),
                            alignPTs(1, i - 1), alignPTs(2, i - 1)) / UnitSF
                            ratio = ((endsta - alignSSTAs(i - 1)) / UnitSF)
                            If dis2 > 0 Then
                                DIS1 = DIS1 * ratio / dis2
                            Else
                                DIS1 = 0
                            End If
                            ' Measures from the earlier vertex i-1 toward i, the same direction as
                            ' the start case.
                            pt1(0) = alignPTs(0, i - 1)
                            pt1(1) = alignPTs(1, i - 1)
                            pt1(2) = 0
                            pt2(0) = alignPTs(0, i)
                            pt2(1) = alignPTs(1, i)
                            pt2(2) = 0
                            dir = BSD_Acad_Utilities.AngleFromXAxis(pt1, pt2)
                            pnt = BSD_Acad_Utilities.PolarPoint(pt1, dir, DIS1)
                            ReDim Preserve shtAlignPts(1, cnt), shtAlignBulge(cnt)
                            shtAlignBulge(cnt) = 0
                            shtAlignPts(0, cnt) = pnt(0)
                            shtAlignPts(1, cnt) = pnt(1)
                            cnt = cnt + 1
                        End If
                    End If
                End If
            Next i
        End If
        ' The result is always 0; the output is left in the shared arrays.
        Return 0
    End Function

End Class
