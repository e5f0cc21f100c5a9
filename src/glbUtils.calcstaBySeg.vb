' Locates a plan point against one segment of the shared alignment arrays and fills the shared
' ptStation, ptSlopeSta and ptOffset fields. It also fills in a missing latitude and longitude for
' a stored point row. calcstaBySeg reads vertex coordinates from alignPTs, bulges from alignBulg
' and start stations from alignSTAs and alignSSTAs, all indexed by vertex, so these arrays must
' describe the same alignment and hold the vertex after the chosen one. A straight segment is
' measured by projecting onto its bearing, with a possible switch to the following segment at a
' sharp turn. An arc segment is measured by rebuilding its circle from the bulge. UpdatePointLL
' works on its own, through an ADODB connection to DwgDB and calc_LL.
Imports System.Data.OleDb
Imports System.Math
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Colors
Imports System.Drawing

Imports Torravio = ZALVITRO.Civil.CAD.Smart_Draw.TORRAVIO_Acad_Utilities
Imports ADODB
Imports Microsoft.Win32.Registry
Imports TORRAVIO_Acad_Utilities
Imports TORRAVIO_Cmath
Imports TORRAVIO_UnitConversion

Partial Public Class glbUtils


    ''' <summary>
    ''' Finds the station, slope station and offset of point X,Y against the alignment segment that
    ''' starts at vertex which, and leaves the results in ptStation, ptSlopeSta and ptOffset.
    ''' Returns 1 or 0, or a TORRAVIO_Station when ReturnStationVal is set; any error lands in L1,
    ''' which zeroes all three results.
    ''' </summary>
    Public Function calcstaBySeg(ByRef X As Double, ByRef Y As Double, ByRef Z As Double, ByRef which As Integer, Optional ByVal ReturnStationVal As Boolean = False) As Object
        Dim Obj As New TORRAVIO_Station
        ' Any runtime error, including an index past the end of alignPTs, jumps to L1, so callers
        ' get zeroed results rather than an exception.
        On Error GoTo L1
        Dim on_pt As Integer, lengS As Double
        Dim dist As Object, deltaz As Double, datumstation As Double, datumSSTA As Double, dist1 As Object, slopeAngle As Double
        Dim firstbrng As Object, lastbrng As Object, deltaAxis As Double
        Dim bulge As Object

        Dim beta As Object, delta As Object, mul As Object, TangentLen As Object, leng As Double
        Dim eachPT(0 To 2) As Double, nextPt(0 To 2) As Double, endPt(0 To 2) As Double
        Dim x1 As Double, x2 As Double, y1 As Double, y2 As Double, z1 As Double, z2 As Double
        Dim x3 As Double, y3 As Double, z3 As Double
        Dim pk As Integer
        Dim dum As Double
        Dim Ptest(0 To 2) As Double, checkBrng As Double
        Dim P1test(0 To 2) As Double, P2test(0 To 2) As Double, P3test(0 To 2) As Double
        Dim prevBrng As Object, nextBrng As Double
        Dim checkDistA As Double, deltaArc As Object, Offset As Double
        Dim radialP1 As Object

        Dim DistOffset As Object
        Dim dis2rec As Double
        Dim keepDist1 As Double, keepLengS As Double, keepDeltaAxis As Double, keepSlopeAngle As Double, keepOffset As Double

        Dim valid As Boolean

        Dim delPI As Double = 0.0#
        ' 5/30/2021 :  some times, due to topstation adjustments, the alignment array may be redim before re-read the info from ID
        Dim UB As Integer = UBound(alignPTs, 2)

        ' An upper bound of 0 means only one vertex is loaded, so the alignment is re-read from
        ' alignID before any segment lookup; which + 1 must still be within UB or the reads below
        ' fall into L1.
        If UB = 0 Then
            Call readAlign(alignID, 0, False)
            UB = UBound(alignPTs, 2)
        End If


        on_pt = 0
        ' The segment runs from vertex which to vertex which + 1; the Z values are used only for
        ' the slope length and grade.
        x1 = alignPTs(0, which)
        y1 = alignPTs(1, which)
        z1 = alignPTs(2, which)

        x2 = alignPTs(0, which + 1)
        y2 = alignPTs(1, which + 1)
        z2 = alignPTs(2, which + 1)

        pk = which

        ' The Z of the vertices and of the test point is set to 0, so every bearing below is
        ' measured in plan.
        eachPT(0) = x1
        eachPT(1) = y1
        eachPT(2) = 0.0#

        nextPt(0) = x2
        nextPt(1) = y2
        nextPt(2) = 0.0#

        Ptest(0) = X
        Ptest(1) = Y
        Ptest(2) = 0.0#

        'm's Distance of current selection
        dist = Dis2D(x1, y1, x2, y2)
        'in meters
        lengS = Dis3D(x1, y1, z1, x2, y2, z2)
        deltaz = Abs(z1 - z2)

        Dim slopeRatio As Object
        ' The slope angle is the segment grade in radians: a rise of 4 over a plan length of 3
        ' gives a ratio of 4/3 and about 0.927 rad. Ratios above 1e7 are treated as vertical, and
        ' a zero plan length gives a flat angle instead of a division by zero.
        If dist <> 0.0# Then
            slopeRatio = Abs(deltaz / dist)
            If slopeRatio > 10000000.0# Then
                slopeAngle = pi / 2
            Else
                slopeAngle = Atan(slopeRatio)
            End If
        Else
            slopeAngle = 0.0#
        End If

        ' bearing of the alignment segment
        firstbrng = TORRAVIO_Acad_Utilities.AngleFromXAxis(eachPT, nextPt)
        lastbrng = TORRAVIO_Acad_Utilities.AngleFromXAxis(eachPT, Ptest)

        ' Adding a full turn when the point's bearing is the smaller one keeps deltaAxis
        ' non-negative, so it is the turn from the segment direction to the direction of the
        ' point.
        If firstbrng > lastbrng Then
            lastbrng = lastbrng + TORRAVIO_Cmath.D2R(360)
        End If
        deltaAxis = lastbrng - firstbrng


        dist1 = Dis2D(x1, y1, X, Y)
        ' dist1 * Cos(deltaAxis) is the distance along the segment and dist1 * Sin(deltaAxis) the
        ' perpendicular one. Example, taking angles counterclockwise from +X: segment
        ' (0,0)-(100,0) and point (30,40) give dist1 50 and deltaAxis about 0.927, so 30 along and
        ' 40 across.
        DistOffset = dist1 * Cos(deltaAxis)

        ' The next vertex exists only when pk + 2 is at most UB. Otherwise delPI stays 0 and the
        ' sharp-turn test below is never taken.
        If pk + 2 <= UB Then
            x3 = alignPTs(0, pk + 2)
            y3 = alignPTs(1, pk + 2)
            z3 = alignPTs(2, pk + 2)

            endPt(0) = x3
            endPt(1) = y3
            endPt(2) = 0.0#

            checkBrng = TORRAVIO_Acad_Utilities.AngleFromXAxis(nextPt, endPt)
            ' delPI is the deflection from this segment to the next; only its size and its sign
            ' are used below.
            delPI = TORRAVIO_Cmath.CalcDelta(firstbrng, checkBrng, False)
        End If

        'these will be used if the PT is off the alignment
        keepDist1 = dist1
        keepLengS = lengS
        keepDeltaAxis = deltaAxis
        keepSlopeAngle = slopeAngle
        ' keepOffset is the signed perpendicular distance to the current segment; together with
        ' the sign of delPI it picks the branch taken at a sharp turn.
        keepOffset = dist1 * Sin(deltaAxis)
        bulge = alignBulg(which)
        datumstation = alignSTAs(pk)
        datumSSTA = alignSSTAs(pk)
        ' A zero bulge means a straight segment; any other bulge is an arc and is handled in the
        ' Else part.
        If bulge = 0.0# Then          '  If bulge = Existing Curvature
            ' At a deflection at or above this threshold, except on the first segment, the point
            ' is re-measured against the next segment from vertex which + 1. The branches below
            ' then use the signs of delPI and keepOffset and compare |dum| with |keepOffset|,
            ' either restoring the first segment's values or taking the station base from vertex
            ' which + 1.
            If Abs(delPI) >= 1.5707962953789685 Then
                If which <> 0 Then

                    x1 = alignPTs(0, which + 1)
                    y1 = alignPTs(1, which + 1)
                    x2 = alignPTs(0, which + 2)
                    y2 = alignPTs(1, which + 2)
                    pk = which + 1

                    eachPT(0) = x1
                    eachPT(1) = y1
                    eachPT(2) = 0.0#

                    nextPt(0) = x2
                    nextPt(1) = y2
                    nextPt(2) = 0.0#

                    Ptest(0) = X
                    Ptest(1) = Y
                    Ptest(2) = 0.0#

                    'm's Distance of current selection
                    dist = Dis2D(x1, y1, x2, y2)
                    'in meters
                    lengS = Dis3D(x1, y1, alignPTs(2, which + 1), x2, y2, alignPTs(2, which + 2))
                    deltaz = Abs(alignPTs(2, which + 1) - alignPTs(2, which + 2))

                    If dist <> 0.0# Then
                        Dim slopeRatio2 As Object = Abs(deltaz / dist)
                        If slopeRatio2 > 10000000.0# Then
                            slopeAngle = pi / 2
                        Else
                            slopeAngle = Atan(slopeRatio2)
                        End If
                    Else
                        slopeAngle = 0.0#
                    End If

                    ' bearing of the alignment segment
                    firstbrng = TORRAVIO_Acad_Utilities.AngleFromXAxis(eachPT, nextPt)
                    lastbrng = TORRAVIO_Acad_Utilities.AngleFromXAxis(eachPT, Ptest)

                    If firstbrng > lastbrng Then
                        lastbrng = lastbrng + TORRAVIO_Cmath.D2R(360)
                    End If
                    deltaAxis = lastbrng - firstbrng


                    dist1 = Dis2D(x1, y1, X, Y)
                    DistOffset = dist1 * Cos(deltaAxis)
                    dum = dist1 * Sin(deltaAxis)

                    ' When |dum| is not smaller than |keepOffset|, the saved first-segment values
                    ' come back; otherwise the datum moves to vertex pk. valid is set only in this
                    ' sign case, and it makes the station use the sine component below.
                    If delPI > 0 Then
                        If keepOffset < 0.00000001 Then
                            If Abs(dum) >= Abs(keepOffset) Then
                                dist1 = keepDist1
                                lengS = keepLengS
                                deltaAxis = keepDeltaAxis
                                slopeAngle = keepSlopeAngle
                                valid = True
                            Else
                                datumstation = alignSTAs(pk)
                                datumSSTA = alignSSTAs(pk)
                                bulge = alignBulg(pk)
                            End If
                        End If
                    Else
                        If keepOffset > 0.0# Then
                            If Abs(dum) >= Abs(keepOffset) Then
                                dist1 = keepDist1
                                lengS = keepLengS
                                deltaAxis = keepDeltaAxis
                                slopeAngle = keepSlopeAngle
                            Else
                                datumstation = alignSTAs(pk)
                                datumSSTA = alignSSTAs(pk)
                                bulge = alignBulg(pk)
                            End If
                        Else
                            ' When the next segment's offset is smaller in this sign case, the
                            ' datum stays at vertex which (pk - 1 here), while dist1 and deltaAxis
                            ' keep the next-segment values.
                            If Abs(dum) >= Abs(keepOffset) Then
                                dist1 = keepDist1
                                lengS = keepLengS
                                deltaAxis = keepDeltaAxis
                                slopeAngle = keepSlopeAngle
                            Else
                                If on_pt = 1 Then
                                    datumstation = alignSTAs(pk)
                                    datumSSTA = alignSSTAs(pk)
                                Else
                                    datumstation = alignSTAs(pk - 1)
                                    datumSSTA = alignSSTAs(pk - 1)
                                End If
                            End If
                        End If
                    End If


                End If
            Else

                If on_pt = 1 Then
                    If delPI > 0 Then
                        If keepOffset > 0.0# Then  ' XS is  beyond the end/start of alignment
                            deltaAxis = D2R(90)
                        Else
                        End If
                    Else
                        If keepOffset > 0.0# Then  ' XS is  beyond the end/start of alignment
                        Else
                            deltaAxis = D2R(90)
                        End If
                    End If

                End If
            End If

            If on_pt = 1 Then
                ptStation = datumstation
            Else
                If valid Then
                    ptStation = dist1 * Sin(deltaAxis) + datumstation
                Else
                    ' The station is the base station at the vertex plus the distance along the
                    ' segment; the example above with a base of 1000 gives 1030.
                    ptStation = dist1 * Cos(deltaAxis) + datumstation
                End If

            End If

            '#### Assign offset values ###
            If on_pt = 1 Then
                ptOffset = Dis2D(alignPTs(0, which), alignPTs(1, which), X, Y)
                If delPI < 0 Then ptOffset = -ptOffset
            Else
                ptOffset = dist1 * Sin(deltaAxis)
            End If
            '#################################

            If slopeAngle <> pi / 2 Then
                ' Horizontal distance along the segment becomes slope distance by dividing by the
                ' cosine of the grade: 30 along at a ratio of 4/3 (cosine 0.6) adds 50 to
                ' datumSSTA. An exactly vertical angle skips the division and adds 0.
                dis2rec = (dist1 * Cos(deltaAxis)) / Cos(slopeAngle)
            Else
                dis2rec = 0.0#
            End If
            ptSlopeSta = dis2rec + datumSSTA


            ' The sign is flipped, so a point on the positive-sine side gets a negative offset:
            ' the example point (30,40) ends at -40 and its mirror (30,-40) at +40.
            If ptOffset < 0.0# Then
                ptOffset = Abs(ptOffset)
            Else
                ptOffset = -ptOffset
            End If

        Else

            ' On an arc, a projection past the chord length selects this branch, which checks
            ' which; the Else branch checks pk, which equals which here. Both need a vertex before
            ' and after which, otherwise L1 zeroes the results.
            If DistOffset > dist Then

                If which + 1 > UB Then GoTo L1
                If which - 1 < 0 Then
                    GoTo L1
                End If

                leng = dist

                P1test(0) = alignPTs(0, which - 1)
                P1test(1) = alignPTs(1, which - 1)
                P1test(2) = 0

                P2test(0) = alignPTs(0, which)
                P2test(1) = alignPTs(1, which)
                P2test(2) = 0

                P3test(0) = alignPTs(0, which + 1)
                P3test(1) = alignPTs(1, which + 1)
                P3test(2) = 0


                ' bearing of the alignment segment
                prevBrng = TORRAVIO_Acad_Utilities.AngleFromXAxis(P1test, P2test)
                nextBrng = TORRAVIO_Acad_Utilities.AngleFromXAxis(P2test, P3test)

                ' beta is the included angle of the arc, taken from the bulge, and delta is the
                ' radius, taken from the chord: a bulge of 1 gives beta = pi, so a 20 m chord
                ' gives a radius of 20 / (2 * sin(pi/2)) = 10.
                beta = 4 * Atan(Abs(bulge))
                delta = leng / (2 * Sin(Abs(beta * 0.5)))
                TangentLen = delta * R2D(Abs(beta)) * pi / 180

                If bulge > 0 Then
                    ' The centre is found from vertex which, along the chord bearing turned 90
                    ' degrees toward the bulge side and turned back by half the included angle.
                    ' With a bulge of 1 the two turns cancel, and the centre is the chord
                    ' midpoint, 10 from the vertex.
                    radialP1 = BSD_Acad_Utilities.PolarPoint(P2test, (nextBrng + D2R(90)) - beta * 0.5, delta)
                Else
                    radialP1 = BSD_Acad_Utilities.PolarPoint(P2test, (nextBrng - D2R(90)) + beta * 0.5, delta)
                End If

                firstbrng = TORRAVIO_Acad_Utilities.AngleFromXAxis(radialP1, P2test)
                lastbrng = TORRAVIO_Acad_Utilities.AngleFromXAxis(radialP1, Ptest)
                deltaArc = TORRAVIO_Cmath.CalcDelta(firstbrng, lastbrng, False)
                ' The station on the arc is the station of the start vertex plus the radius times
                ' the unsigned central angle between the radii to vertex which and to the point.
                ' No slope correction is made, so the slope station equals this station.
                mul = delta * Abs(deltaArc)
                ptStation = alignSTAs(pk) + mul
                ptSlopeSta = ptStation


                checkDistA = (TORRAVIO_Cmath.Dis2D(radialP1(0), radialP1(1), X, Y))
                ' Offset is the radius minus the distance from the centre, so it is positive for a
                ' point inside the circle.
                Offset = delta - checkDistA
                If bulge > 0 Then
                    If Offset > 0 Then
                        ptOffset = -Offset
                    Else
                        ptOffset = Offset
                    End If
                Else
                    If Offset < 0 Then
                        ptOffset = Offset
                    Else
                        ptOffset = -Offset
                    End If
                End If
            Else
                If pk + 1 > UB Then GoTo L1
                If pk - 1 < 0 Then
                    GoTo L1
                End If

                leng = dist

                P1test(0) = alignPTs(0, pk - 1)
                P1test(1) = alignPTs(1, pk - 1)
                P1test(2) = 0

                P2test(0) = alignPTs(0, pk)
                P2test(1) = alignPTs(1, pk)
                P2test(2) = 0

                P3test(0) = alignPTs(0, pk + 1)
                P3test(1) = alignPTs(1, pk + 1)
                P3test(2) = 0

                ' bearing of the alignment segment
                prevBrng = TORRAVIO_Acad_Utilities.AngleFromXAxis(P1test, P2test)
                nextBrng = TORRAVIO_Acad_Utilities.AngleFromXAxis(P2test, P3test)

                beta = 4 * Atan(Abs(bulge))
                delta = leng / (2 * Sin(Abs(beta * 0.5)))
                TangentLen = delta * R2D(Abs(beta)) * pi / 180

                If bulge > 0 Then
                    radialP1 = BSD_Acad_Utilities.PolarPoint(P2test, (nextBrng + D2R(90)) - beta * 0.5, delta)
                Else
                    radialP1 = BSD_Acad_Utilities.PolarPoint(P2test, (nextBrng - D2R(90)) + beta * 0.5, delta)
                End If

                firstbrng = TORRAVIO_Acad_Utilities.AngleFromXAxis(radialP1, P2test)
                lastbrng = TORRAVIO_Acad_Utilities.AngleFromXAxis(radialP1, Ptest)
                deltaArc = TORRAVIO_Cmath.CalcDelta(firstbrng, lastbrng, False)
                mul = delta * Abs(deltaArc)
                ptStation = alignSTAs(pk) + mul
                ptSlopeSta = ptStation

                checkDistA = (TORRAVIO_Cmath.Dis2D(radialP1(0), radialP1(1), X, Y))
                Offset = delta - checkDistA
                ' In this branch the result equals Offset for a negative bulge and -Offset for a
                ' positive bulge, so a point inside a positive-bulge arc gets a negative offset.
                If bulge < 0 Then
                    If Offset > 0 Then
                        ptOffset = Offset
                    Else
                        ptOffset = -Abs(Offset)
                    End If
                Else
                    If Offset > 0 Then
                        ptOffset = -Offset
                    Else
                        ptOffset = Abs(Offset)
                    End If
                End If
            End If

        End If

        ' Both stations are rounded to 6 decimals before they are stored or returned; the offset
        ' is left unrounded.
        ptStation = Math.Round(ptStation, 6)
        ptSlopeSta = Math.Round(ptSlopeSta, 6)

        ' The returned TORRAVIO_Station carries both stations and the input coordinates but not
        ' the offset, which is available only in ptOffset.
        If Not ReturnStationVal Then
            calcstaBySeg = 1
        Else
            Obj.hStation = ptStation
            Obj.SStation = ptSlopeSta
            Obj.x = X
            Obj.y = Y
            Obj.z = Z

            calcstaBySeg = Obj
        End If
        Exit Function

L1:
        ' With ReturnStationVal the object is still returned here, holding the input X, Y, Z and
        ' zero stations, so only the 1/0 flag form tells failure apart from a real zero station.
        ptStation = 0#
        ptOffset = 0#
        ptSlopeSta = 0#

        If Not ReturnStationVal Then
            calcstaBySeg = 0
        Else
            Obj.hStation = ptStation
            Obj.SStation = ptSlopeSta
            Obj.x = X
            Obj.y = Y
            Obj.z = Z

            calcstaBySeg = Obj
        End If

    End Function


    ''' <summary>
    ''' Fills in latitude and longitude for the Point row with the given AID when both are stored as
    ''' zero, computing them from the row's x and y with calc_LL and writing them back through a
    ''' keyset cursor. On Error Resume Next lets any failure pass, and the function returns 1
    ''' regardless.
    ''' </summary>
    Function UpdatePointLL(ByRef Aid As Integer) As Integer
        Dim rcdset As Recordset
        rcdset = New ADODB.Recordset
        On Error Resume Next
        Dim SQLstring As String
        Dim i As Object
        Dim X1 As Double
        Dim Y1 As Double
        Dim F1, F2 As Double

        Dim OleDbConnection As Connection
        OleDbConnection = New ADODB.Connection
        Dim BSP As New Torravio_Point

        ' The connection is newly created, so it is opened on DwgDB here and closed at the end
        ' only if it is still open.
        If OleDbConnection.State = 0 Then
            OleDbConnection.Open(DwgDB)
        End If


        i = " "

        SQLstring = "select top 1 * from [Point]" & _
       " where ([AID] = " & Aid & ")"

        ' TOP 1 limits the loop to at most one row; an AID with no row leaves the recordset at
        ' EOF, and nothing changes.
        rcdset.Open(SQLstring, OleDbConnection, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockOptimistic)

        With rcdset
            Do While Not .EOF
                F1 = .Fields("lat").Value
                F2 = .Fields("long").Value
                ' Only rows with both values exactly zero are recomputed, so an existing latitude
                ' or longitude is not overwritten.
                If (F1 = 0) And (F2 = 0) Then
                    X1 = .Fields("x").Value
                    Y1 = .Fields("y").Value

                    BSP = calc_LL(X1, Y1, F1, F2)

                    .Fields("lat").Value = BSP.latitude
                    .Fields("long").Value = BSP.Longitude

                    .Update()
                End If

                .MoveNext()
            Loop
        End With
        rcdset.Close()

        If OleDbConnection.State = 1 Then
            OleDbConnection.Close()
        End If
        rcdset = Nothing
        Return 1
    End Function


End Class
