Imports Autodesk.AutoCAD.Interop
Imports Autodesk.AutoCAD.Interop.Common

Partial Public Class glbDraw

#Region "Public Classes"



    Public Function PerpML(ByRef station As Object, ByRef lin As AcadLWPolyline, ByRef txt As AcadText, ByRef SF As Double, bStart As Boolean, ByRef i As Integer, Optional ByRef txt2 As AcadText = Nothing,
                           Optional ByRef mp As AcadBlockReference = Nothing, Optional ByRef pt As Object = Nothing, Optional ByRef MLength As Double = 0, Optional ByRef perp As Boolean = True, Optional ByRef bMaskText As Boolean = False) As Double
        '----------------------------------------------------------------------------
        TORRAVIO_General_Utilities.SetUpErrorHandling("PerpML")
        '-----------------------------------------------------------------------------
        'Perpendiculate a matchline to the alignment
        Dim sc As Integer
        sc = ThisDrawing.ActiveSpace
        Dim dX As Double
        Dim ptt As Object
        Dim pttPP() As Double
        Dim spt(2) As Double
        Dim ept(2) As Double
        Dim vtx0, vtx1 As Object
        Dim v, w As Object
        Dim pt1(), pt2() As Double
        Dim pt3, pt4 As Object
        Dim ML1, ML2, ttt As Object
        Dim intlist3() As Double
        Dim intlist4() As Double
        Dim col As AcadPViewport

        Dim ro As Object
        Dim mla As Object
        Dim mlb As Object

        If GroupStaType = 0 Then
            glbu1.calc_ptFromHSta(station, 10) 'Passing 10 because we won't rotate the matchline here. We rotate the labels separately always always in 3DDB?!
        Else
            glbu1.calc_ptFromSSta(station, 10) 'Passing 10 because we won't rotate the matchline here. We rotate the labels separately always always in 3DDB?!
        End If

        spt(0) = ptCalcX
        spt(1) = ptCalcY
        spt(2) = 0

        'Compute angle of the matchline
        vtx0 = lin.Coordinate(0)
        vtx1 = lin.Coordinate(1)
        pt1 = New Double(2) {}
        pt2 = New Double(2) {}
        pt1(0) = vtx0(0)
        pt1(1) = vtx0(1)
        pt1(2) = 0
        pt2(0) = vtx1(0)
        pt2(1) = vtx1(1)
        pt2(2) = 0
        ro = BSD_Acad_Utilities.AngleFromXAxis(pt1, pt2)
        ' The point half the polyline length from the first vertex toward the second; this is the
        ' midpoint for a two-vertex line.
        ptt = BSD_Acad_Utilities.PolarPoint(pt1, ro, lin.Length / 2)
        pttPP = New Double(1) {}
        pttPP(0) = ptt(0)
        pttPP(1) = ptt(1)

        'Compute angle of plan to the right of the found point, this is a tangent to the point found

        On Error Resume Next

        ' A second point 0.00001 past the station gives the alignment's direction there; spt must
        ' already hold the first point, since this call overwrites ptCalcX and ptCalcY.
        If GroupStaType = 0 Then
            glbu1.calc_ptFromHSta((station + 0.00001), 10) 'Passing 10 because we won't rotate the matchline here. We rotate the labels separately always always in 3DDB?!
        Else
            glbu1.calc_ptFromSSta((station + 0.00001), 10) 'Passing 10 because we won't rotate the matchline here. We rotate the labels separately always always in 3DDB?!
        End If

        ept(0) = ptCalcX
        ept(1) = ptCalcY
        ept(2) = 0

        Dim dwg As AcadDocument = ThisDrawing
        Dim plState As AcadUtility = dwg.Utility

        ' Model space must be active inside the viewport for these translations; it is switched
        ' back off at the end.
        dwg.MSpace = True
        pt3 = spt
        pt4 = ept

        'TRANSLATE TO DCS, NEED TO ACCOUNT FOR ALL FACTORS
        'THEN TRANSLATE TO WCS

        col = ThisDrawing.ActivePViewport

        ' Both points go world to display to paper-space coordinates, so the angle is the one seen
        ' on the sheet through the active viewport.
        v = plState.TranslateCoordinates(pt3, AcCoordinateSystem.acWorld, AcCoordinateSystem.acDisplayDCS, False)
        v = plState.TranslateCoordinates(v, AcCoordinateSystem.acDisplayDCS, AcCoordinateSystem.acPaperSpaceDCS, False)
        w = plState.TranslateCoordinates(pt4, AcCoordinateSystem.acWorld, AcCoordinateSystem.acDisplayDCS, False)
        w = plState.TranslateCoordinates(w, AcCoordinateSystem.acDisplayDCS, AcCoordinateSystem.acPaperSpaceDCS, False)

        'CALC ANGLE OF DCS
        dX = BSD_Acad_Utilities.AngleFromXAxis(v, w)


        ' An angle of exactly 180 degrees (to 10 places) is treated as 0, so it falls into the
        ' last branch below.
        If Math.Round(R2D(dX), 10) = 180 Then
            dX = 0
        End If

        intlist3 = New Double(1) {}
        intlist4 = New Double(1) {}

        aligndir = US.GetSettings("AlignmentDB", "SheetExtract", "Direction", (True), "<DEFAULT>", "<NA>")

        ' Rebuilds the line centred on the station point, half the length on each side; for
        ' example, a length of 100 puts each end 50 from v.
        If MLength > 0 Then 'Based on length (this is used in MAP automated mode

            ' With this license type the ends lie along the sheet X axis; otherwise they lie along
            ' the sheet Y axis.
            If licenseType = 4 Then
                ML1 = BSD_Acad_Utilities.PolarPoint(v, 0, MLength / 2)
                ML2 = BSD_Acad_Utilities.PolarPoint(v, 3.141576, MLength / 2)
            Else
                ML1 = BSD_Acad_Utilities.PolarPoint(v, 1.570796327, MLength / 2)
                ML2 = BSD_Acad_Utilities.PolarPoint(v, -1.570796327, MLength / 2)
            End If

            intlist4(0) = ML2(0)
            intlist3(0) = ML1(0)
            intlist4(1) = ML2(1)
            intlist3(1) = ML1(1)

            lin.Coordinate(0) = intlist3
            lin.Coordinate(1) = intlist4

        End If

        On Error Resume Next

        ' Folds the on-sheet direction by quadrant into the turn applied to the line, text and
        ' marker; the result differs with the sheet direction setting.
        If dX > (PI / 2.0#) And dX < PI Then
            dX = dX + (PI)
        ElseIf dX > PI And dX < (3.0# * PI / 2.0#) Then
            If aligndir Then 'Conv(RD)
                dX = (PI / 2.0#) - (dX - PI)
            Else
                dX = (dX - (PI / 2.0#) + (3.0# * PI / 2.0#)) 'Conv(Cal)
            End If
        ElseIf dX > (3.0# * PI / 2.0#) And dX < (2.0# * PI) Then
            If aligndir Then 'Conv(RD)
                dX = (PI / 2.0#) - ((3.0# * PI / 2.0#) - dX)
            Else
                dX = -dX
            End If
        Else
            If aligndir Then
                dX = dX + PI
            Else
                dX = dX - PI
            End If
        End If

        If perp Then

            ' Without a set length, the midpoint is moved onto the station point before turning,
            ' and ML1 is then its first end, for the marker; with one, the ends already sit around it.
            If MLength = 0 Then
                lin.Move(ptt, v)
                ML1 = BSD_Acad_Utilities.PolarPoint(v, ro, -lin.Length / 2)
            End If

            lin.Rotate(v, dX)
            lin.Update()

            If Not bMaskText Then
                ' With this direction setting the text turns half a turn less than the line.
                If aligndir Then
                    txt.Rotate(v, dX - (PI))
                Else
                    txt.Rotate(v, dX)
                End If
                txt.Update()
            Else
                CreateWipeout(txt, i, "MATCHLINE", "MatchlineMask1", dX, v)
            End If

            If Not IsNothing(txt2) Then

                If Not bMaskText Then
                    If aligndir Then
                        txt2.Rotate(v, dX - (PI))
                    Else
                        txt2.Rotate(v, dX)
                    End If

                    txt2.Update()
                Else
                    CreateWipeout(txt2, i, "MATCHLINE", "MatchlineMask1", dX, v)
                End If

                If aligndir Then
                    If bStart Then
                        mla = BSD_Acad_Utilities.PolarPoint(v, dX, -(txt2.Height))
                        mlb = BSD_Acad_Utilities.PolarPoint(v, dX, ((txt2.Height * 2.0#)))
                    Else
                        mla = BSD_Acad_Utilities.PolarPoint(v, dX, -(txt2.Height))
                        mlb = BSD_Acad_Utilities.PolarPoint(v, dX, ((-txt2.Height * 0.5)))
                    End If
                Else
                    If bStart Then
                        mla = BSD_Acad_Utilities.PolarPoint(v, dX, txt2.Height)
                        mlb = BSD_Acad_Utilities.PolarPoint(v, dX, -(txt2.Height * 2.0#))
                    Else
                        mla = BSD_Acad_Utilities.PolarPoint(v, dX, txt2.Height)
                        mlb = BSD_Acad_Utilities.PolarPoint(v, dX, ((txt2.Height * 0.5)))
                    End If
                End If

            End If

        End If

        If perp = True Or MLength > 0 Then

            If Not IsNothing(mp) Then
                ' The marker's insertion point goes to the ML1 end of the line before it is
                ' turned.
                mp.Move(mp.InsertionPoint, ML1)
                mp.Update()
                If perp = True Then
                    mp.Rotate(v, dX)
                    mp.Update()
                End If
            End If

        End If


        ttt = Nothing
        ML1 = Nothing
        ML2 = Nothing
        pt3 = Nothing

        dwg.MSpace = False

    End Function
#End Region

End Class
