' Projects a plan point onto a 3D alignment polyline held in the shared array tempAlignPTs and
' derives its horizontal station, offset and slope (along-grade) station. It first measures the
' point against the segment ending at vertex which, or the first segment when which is 0. When the
' point projects past that segment's end, or the next vertex turns 90 degrees or more, it measures
' again against the following segment and keeps one of the two results. Station bases come from
' the shared arrays alignSTAsVertical and alignSSTAsVertical, or from alignSTAs and alignSSTAs at
' sharp turns. Results go to the shared ptStation, ptOffset and ptSlopeSta, and the return value
' is either a 1/0 flag or a TORRAVIO_Station holding the stations and input coordinates.
Imports DevExpress.XtraEditors
Imports DevExpress.Utils
Imports ZALVITRO.ZALVITRO_Cmath
Imports System.Windows.Forms
Imports System.Drawing
Imports ZALVITRO.TORRAVIO_Acad_Utilities
Imports ZALVITRO.ZALVITRO_Enumerations
Imports System.Net.Mime.MediaTypeNames
Imports System.Security.Cryptography
Imports DevExpress.DirectX.NativeInterop.DXGI
Imports DevExpress.XtraGrid.Columns
Imports System.Reflection.Emit
Imports System.Windows.Forms.VisualStyles.VisualStyleElement
Imports DevExpress.XtraPrinting.Drawing
Imports DevExpress.Pdf.Native
Imports DevExpress.XtraEditors.DXErrorProvider
Imports ZALVITRO
Imports ZALVITRO.ZALVITRO_Acad_Utilities
Imports Autodesk.AutoCAD.ApplicationServices.Core
Imports Autodesk.AutoCAD.Interop.Common
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.EditorInput

Partial Public Class glbUtils
    ''' <summary>
    ''' Calculates the vertical station and slope station values of a point along the alignment
    ''' </summary>
    Public Function calcstaVertical(ByVal X As Double, ByVal Y As Double, ByVal Z As Double, ByRef which As Integer, Optional ReturnStationVal As Boolean = False)
        ' Port is filled only for the return value, and its x, y, z copy the inputs on both
        ' success and failure; Z is used nowhere else.
        Dim Port As New TORRAVIO_Station
        ' Any runtime error jumps to errHand, which zeroes the shared results instead of throwing.
        ' This includes an index past the last vertex, or which being 0 on a polyline with one
        ' vertex.
        On Error GoTo errHand
        Dim I As Integer
        Dim k As Object

        Dim C, tmpSSta, vertScale, elevD As Double

        Dim gw_slope As Object, LOS_port_slope As Double

        Dim ws(2), Pt1(2), Pt2(2), Port_w(2), PtObj(2) As Double

        Dim rad_angle As Double
        Dim nextAZ, nextPtE, nextPtSta As Double

        Dim nextPT(2) As Double
        Dim currPT(2) As Double
        Dim prevPT(2) As Double
        Dim azCalc1, az1, az2, test As Double

        Dim sCalc As Integer = 0

        '
        ' This function calculates the station and offset of PtObj(0),PtObj(1),PtObj(2) with respect
        ' to the polyline defined by the alignment vertices.  Station and Offset are left in the
        ' global values ptStation and ptOffset

        '
        ' Look backwards to see if the point can be found before the odd ball vertex
        '
        Dim sp_Cord As Double
        Dim sp_Sta As Double
        Dim ss_Sta As Double
        Dim els_Cord As Double
        Dim com As Double
        Dim angl3 As Double
        Dim newDir As Boolean

        Dim cbulg As Object
        Dim complBulg1 As Double
        Dim tmp_rad_chord As Double
        Dim tmpAngDiff As Double
        Dim tmp_rad_vertAngle As Double
        ' pteMax is the last vertex index; rows 0 and 1 of tempAlignPTs hold plan coordinates and
        ' row 2 holds elevation.
        Dim pteMax As Integer = UBound(tempAlignPTs, 2)
        Dim direcOccur As Double = 0

        If which <> 0 Then
            Pt1(0) = tempAlignPTs(0, which - 1)
            Pt1(1) = tempAlignPTs(1, which - 1)
            elevD = tempAlignPTs(2, which - 1)

            Pt2(0) = tempAlignPTs(0, which)
            Pt2(1) = tempAlignPTs(1, which)
            rad_angle = tempAlignPTs(2, which)

            I = which - 1
        Else
            Pt1(0) = tempAlignPTs(0, which)
            Pt1(1) = tempAlignPTs(1, which)
            elevD = tempAlignPTs(2, which)

            Pt2(0) = tempAlignPTs(0, which + 1)
            Pt2(1) = tempAlignPTs(1, which + 1)
            rad_angle = tempAlignPTs(2, which + 1)

            I = which
        End If

        '
        ' Insert the segment vertices into the local arrays ws and Port_w
        ' and the point into the local array PtObj
        '
        ws(0) = Pt1(0)
        ws(1) = Pt1(1)
        ' Z is zeroed in ws, Port_w and PtObj so every azimuth is measured in plan.
        ws(2) = 0

        Port_w(0) = Pt2(0)
        Port_w(1) = Pt2(1)
        Port_w(2) = 0

        PtObj(0) = X
        PtObj(1) = Y
        PtObj(2) = 0

        '
        ' Determine the direction defined by the first two vertices
        '
        k = Dis2D(Pt1(0), Pt1(1), Pt2(0), Pt2(1))
        ' k is the plan length, sp_Cord the 3D chord and els_Cord the rise, so gw_slope is rise
        ' over run. For example, a run of 4 and a rise of 3 give 0.75, and atan gives 0.6435 rad.
        ' A ratio above 1e7 is clamped to pi/2, and a zero-length plan segment counts as flat.
        sp_Cord = Dis3D(Pt1(0), Pt1(1), elevD, Pt2(0), Pt2(1), rad_angle)
        els_Cord = Math.Abs(elevD - rad_angle)

        If k <> 0 Then
            gw_slope = Math.Abs(els_Cord / k)
            If gw_slope > 10000000 Then
                LOS_port_slope = 1.570796326794895 'tan t= infinity / tan (pi/2) = infinity
            Else
                LOS_port_slope = Math.Atan(gw_slope)
            End If
        Else
            LOS_port_slope = 0
        End If

        '
        '**********************************************************************
        ' check to see if the point can be found before the last station
        '   of the polyline.  This is accomplished by seeing if the point
        '   is between this point and the last vertex
        '**********************************************************************
        '
        Dim nextSSAZ As Double
        Dim w_mo As Double


        azCalc1 = BSD_Acad_Utilities.AngleFromXAxis(ws, Port_w)
        nextAZ = BSD_Acad_Utilities.AngleFromXAxis(ws, PtObj)
        ' test is the angle between the segment and the line from its start to the point.
        ' C*cos(test) is the projection along the segment (w_mo), and C*sin(test) is the
        ' perpendicular offset (com). For example, C=10 and test=0.6 give w_mo 8.25 and com 5.65.
        test = azCalc1 - nextAZ

        C = Dis2D(Pt1(0), Pt1(1), X, Y)
        w_mo = C * Math.Cos(test)

        ' The turn is only measured while vertex I+2 exists. Otherwise direcOccur
        ' stays 0 and the sharp-turn branch is skipped.
        If I + 2 <= pteMax Then
            nextPtE = tempAlignPTs(0, I + 2)
            nextPtSta = tempAlignPTs(1, I + 2)
            tmpSSta = tempAlignPTs(2, I + 2)

            nextPT(0) = nextPtE
            nextPT(1) = nextPtSta
            nextPT(2) = 0

            nextSSAZ = BSD_Acad_Utilities.AngleFromXAxis(Port_w, nextPT)
            direcOccur = (CalcDelta(azCalc1, nextSSAZ, False))
        End If


        ' The first segment's measurements are kept so the sharp-turn branch can restore them when
        ' the point sits closer to this segment.
        sp_Sta = C
        tmp_rad_chord = sp_Cord
        tmpAngDiff = test
        tmp_rad_vertAngle = LOS_port_slope


        com = C * Math.Sin(test)

        '*********************************
        If which > 0 Then
            If which < pteMax And w_mo > k Then
                prevPT(0) = tempAlignPTs(0, which - 1)
                prevPT(1) = tempAlignPTs(1, which - 1)
                prevPT(2) = 0
                currPT(0) = tempAlignPTs(0, which)
                currPT(1) = tempAlignPTs(1, which)
                currPT(2) = 0
                nextPT(0) = tempAlignPTs(0, which + 1)
                nextPT(1) = tempAlignPTs(1, which + 1)
                nextPT(2) = 0

                az1 = BSD_Acad_Utilities.AngleFromXAxis(prevPT, currPT)
                az2 = BSD_Acad_Utilities.AngleFromXAxis(currPT, nextPT)

                ' test direction change at the current vertex
                If which <> 0 Then
                    Pt1(0) = tempAlignPTs(0, which)
                    Pt1(1) = tempAlignPTs(1, which)

                    Pt2(0) = tempAlignPTs(0, which + 1)
                    Pt2(1) = tempAlignPTs(1, which + 1)

                    I = which
                    ws(0) = Pt1(0)
                    ws(1) = Pt1(1)
                    ws(2) = 0

                    Port_w(0) = Pt2(0)
                    Port_w(1) = Pt2(1)
                    Port_w(2) = 0

                    PtObj(0) = X
                    PtObj(1) = Y
                    PtObj(2) = 0

                    k = Dis2D(Pt1(0), Pt1(1), Pt2(0), Pt2(1))
                    sp_Cord = Dis3D(Pt1(0), Pt1(1), tempAlignPTs(2, which), Pt2(0), Pt2(1), tempAlignPTs(2, which + 1))
                    els_Cord = Math.Abs(tempAlignPTs(2, which) - tempAlignPTs(2, which + 1))

                    If k <> 0 Then
                        gw_slope = Math.Abs(els_Cord / k)
                        If gw_slope > 10000000 Then
                            LOS_port_slope = 1.570796326794895 'tan t= infinity / tan (pi/2) = infinity
                        Else
                            LOS_port_slope = Math.Atan(gw_slope)
                        End If
                    Else
                        LOS_port_slope = 0
                    End If

                    azCalc1 = BSD_Acad_Utilities.AngleFromXAxis(ws, Port_w)
                    nextAZ = BSD_Acad_Utilities.AngleFromXAxis(ws, PtObj)
                    test = azCalc1 - nextAZ

                    C = Dis2D(Pt1(0), Pt1(1), X, Y)
                    w_mo = C * Math.Cos(test)

                    ' A negative projection on the next segment as well means the point lies in
                    ' the gap outside the corner, behind both segments. sCalc = 1 then pins the
                    ' station to the vertex.
                    If w_mo < 0 Then
                        sCalc = 1
                    End If
                End If
            End If
        End If

        tmpSSta = alignSTAsVertical(I) 'this is the vert sta
        ss_Sta = alignSSTAsVertical(I) 'this is the slope sta

        'this checks if the direction change at the next vertex is 90 degrees or more
        If Math.Round(Math.Abs(direcOccur), 6) >= Math.Round(1.5707962953789685, 6) Then
            ' With which = 0 the first-segment values are left unchanged. angl3 is the offset from
            ' the next segment and is weighed against com.
            If which <> 0 Then
                Pt1(0) = tempAlignPTs(0, which)
                Pt1(1) = tempAlignPTs(1, which)

                Pt2(0) = tempAlignPTs(0, which + 1)
                Pt2(1) = tempAlignPTs(1, which + 1)

                I = which
                ws(0) = Pt1(0)
                ws(1) = Pt1(1)
                ws(2) = 0

                Port_w(0) = Pt2(0)
                Port_w(1) = Pt2(1)
                Port_w(2) = 0

                PtObj(0) = X
                PtObj(1) = Y
                PtObj(2) = 0

                k = Dis2D(Pt1(0), Pt1(1), Pt2(0), Pt2(1))

                sp_Cord = Dis3D(Pt1(0), Pt1(1), tempAlignPTs(2, which), Pt2(0), Pt2(1), tempAlignPTs(2, which + 1))
                els_Cord = Math.Abs(tempAlignPTs(2, which) - tempAlignPTs(2, which + 1))

                If k <> 0 Then
                    gw_slope = Math.Abs(els_Cord / k)
                    If gw_slope > 10000000 Then
                        LOS_port_slope = 1.570796326794895 'tan t= infinity / tan (pi/2) = infinity
                    Else
                        LOS_port_slope = Math.Atan(gw_slope)
                    End If

                Else
                    LOS_port_slope = 0
                End If

                azCalc1 = BSD_Acad_Utilities.AngleFromXAxis(ws, Port_w)
                nextAZ = BSD_Acad_Utilities.AngleFromXAxis(ws, PtObj)
                test = azCalc1 - nextAZ

                C = Dis2D(Pt1(0), Pt1(1), X, Y)
                w_mo = C * Math.Cos(test)

                angl3 = C * Math.Sin(test)

                ' For a positive turn with com below 1e-8, the segment with the smaller absolute
                ' offset wins. If |angl3| >= |com| the first segment is restored; otherwise the
                ' plan station arrays are read at vertex I. For com at or above 1e-8 the first
                ' segment is always restored, and angl3 is cleared so the station is added rather
                ' than subtracted.
                If direcOccur > 0 Then

                    If com < 1.0E-008 Then
                        If Math.Abs(angl3) >= Math.Abs(com) Then
                            C = sp_Sta
                            sp_Cord = tmp_rad_chord
                            test = tmpAngDiff
                            LOS_port_slope = tmp_rad_vertAngle
                            newDir = True
                        Else
                            tmpSSta = alignSTAs(I)
                            ss_Sta = alignSSTAs(I)
                            cbulg = alignBulg(I)
                        End If
                    Else
                        C = sp_Sta
                        sp_Cord = tmp_rad_chord
                        test = tmpAngDiff
                        LOS_port_slope = tmp_rad_vertAngle
                        angl3 = 0
                    End If


                Else
                    ' For a zero or negative turn, the same smaller-offset rule applies without
                    ' checking the sign of com.
                    If Math.Abs(angl3) >= Math.Abs(com) Then
                        C = sp_Sta
                        sp_Cord = tmp_rad_chord
                        test = tmpAngDiff
                        LOS_port_slope = tmp_rad_vertAngle
                    Else
                        tmpSSta = alignSTAs(I)
                        ss_Sta = alignSSTAs(I)
                        cbulg = alignBulg(I)
                    End If
                End If
            End If

        Else
            '***********************************
            If sCalc = 1 Then
                ' In the corner gap, test becomes 90 degrees when direcOccur > 0 with com > 0, or
                ' direcOccur <= 0 with com <= 0. C*cos(test) is then about zero, so the slope
                ' station equals ss_Sta, matching the station pinned to the vertex.
                If direcOccur > 0 Then
                    If com > 0 Then
                        complBulg1 = 90
                        test = D2R(complBulg1)
                    Else

                    End If
                Else
                    If com > 0 Then

                    Else

                        complBulg1 = 90
                        test = D2R(complBulg1)
                    End If
                End If
            End If
        End If
        ' calculate station
        '
        If sCalc = 1 Then
            ptStation = tmpSSta
        Else
            ' angl3 is nonzero only after the sharp-turn branch, so subtraction happens only
            ' there, and only when both offsets are positive. Otherwise the projection is added to
            ' the base: a base of 100 with C=10 and test=0.6 gives 108.25.
            If com > 0 And angl3 > 0 Then 'this is for the mid of a pt and a pt
                ptStation = tmpSSta - C * Math.Cos(test)
            Else
                ptStation = C * Math.Cos(test) + tmpSSta
            End If
        End If

        '**************************************************************************
        If sCalc = 1 Then
            ' In the corner gap the offset is the straight distance to vertex which, negated for a
            ' negative turn.
            ptOffset = Dis2D(tempAlignPTs(0, which), tempAlignPTs(1, which), X, Y)
            If direcOccur < 0 Then ptOffset = -ptOffset
        Else
            ptOffset = C * Math.Sin(test)
        End If

        ' vertScale turns the plan projection into a distance along the grade. A plan distance of
        ' 30 on a 3:4 grade (cos 0.8) gives 37.5, which is added to ss_Sta. A segment clamped to
        ' vertical contributes 0.
        If LOS_port_slope <> 1.570796326794895 Then
            vertScale = ((C * Math.Cos(test)) / Math.Cos(LOS_port_slope))
        Else
            vertScale = 0
        End If

        ptSlopeSta = (vertScale) + ss_Sta

        ' With the segment azimuth in the last quadrant and the point azimuth in the first, the
        ' raw test spans the 0/2π wrap, so the offset is recomputed from an angle near zero. For
        ' example, azCalc1 6.0 and nextAZ 0.2 give -0.483 rad instead of 5.8. This happens only
        ' when |angl3| <= |com|.
        If azCalc1 > 4.712364 And azCalc1 < 6.283152 Then
            'quarter 4
            If nextAZ >= 0 And nextAZ < 1.570788 Then
                'quarter 1
                If Math.Abs(angl3) <= Math.Abs(com) Then
                    'angl3 distance is <= the com distance
                    ptOffset = C * Math.Sin(-(nextAZ + 6.283152 - azCalc1))
                End If
            End If
        End If
        ' In flag mode the function returns 1 on success and 0 from errHand, and callers read the
        ' results from the shared fields.
        If ReturnStationVal = False Then
            Return 1
        Else
            Port.hStation = ptStation
            Port.SStation = ptSlopeSta
            Port.x = X
            Port.y = Y
            Port.z = Z
            Return Port
        End If
        Exit Function

errHand:

        ' On failure all three shared results become zero. In object mode Port carries zero
        ' stations and the input coordinates, so only the flag shows the failure.
        ptStation = 0
        ptOffset = 0
        ptSlopeSta = 0
        If ReturnStationVal = False Then
            Return 0
        Else
            Port.hStation = ptStation
            Port.SStation = ptSlopeSta
            Port.x = X
            Port.y = Y
            Port.z = Z
            Return Port
        End If

    End Function


End Class
