' Walks the vertices of a polyline and appends one alignment point row per vertex to the shared
' ADO recordset, turning drawing geometry into stationed records. The first vertex becomes the
' begin station. Each later vertex gets a running station, a deflection angle and a label chosen
' by whether the segments before and after it are arcs or straight. Arc segments advance the
' station by an arc length derived from the bulge, and straight ones by chord length. The routine
' works through form-level fields (recordset, station counters, point buffers, IDs) rather than
' locals, so those must be set before the call and keep the last vertex's values afterwards.
Imports Autodesk.AutoCAD.ApplicationServices

Partial Public Class NewAlignment
    Inherits DevExpress.XtraEditors.XtraForm

    ''' <summary>
    ''' Returns True once every vertex is written. An AutoCAD runtime exception gives False, while
    ''' any other exception propagates after the Finally block runs. objalign is late-bound and must
    ''' expose Coordinates as flat X,Y pairs and GetBulge by vertex index.
    ''' </summary>
    Private Function WritePolyLine(objalign As Object) As Boolean
        Dim AcadDoc As Autodesk.AutoCAD.Interop.AcadDocument = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.GetAcadDocument
        Dim BSDPT As New Bsd_Point
        Try
            ThisAng = 0
            With objalign
                ' With 4 vertices Coordinates holds 8 values at indices 0 to 7, so Max is 8, Min
                ' is 0 and NoOfIndices is 4.
                Max = UBound(.Coordinates) + 1
                Min = LBound(.Coordinates)
                NoOfIndices = (Max - Min) / 2
            End With

            ' A keyset cursor with optimistic locking lets AddNew and Update append rows through
            ' this recordset.
            globalRst.Open(SqlPoint, globalDbs, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockOptimistic)

            globalRst.AddNew()
            ppoints = objalign.Coordinates

            ' A vertex's bulge describes the segment leaving it, so bulge 0 shapes the first
            ' segment and is carried into the loop as LastBulge.
            currentBulge = objalign.GetBulge(0)

            If currentBulge <> 0 Then
                globalRst.Fields("Bulge").Value = currentBulge
            Else
                globalRst.Fields("Bulge").Value = 0.0#
            End If

            LastBulge = currentBulge

            globalRst.Fields("X").Value = ppoints(0)
            globalRst.Fields("Y").Value = ppoints(1)
            globalRst.Fields("Z").Value = 0.0#

            If ProjectionParam <> "" Then
                BSDPT = glbU.calc_LL(ppoints(0), ppoints(1), -1, -1)
                globalRst.Fields("lat").Value = BSDPT.latitude
                globalRst.Fields("long").Value = BSDPT.Longitude
            End If
            globalRst.Fields("Aid").Value = NewAlignID
            globalRst.Fields("station").Value = BegStaHor
            globalRst.Fields("Eqstation").Value = BegStaHor
            globalRst.Fields("SlopeStation").Value = BegStaHor
            globalRst.Fields("offset").Value = 0.0#
            globalRst.Fields("Type").Value = 0
            globalRst.Fields("Event_ID").Value = ENTID
            globalRst.Fields("SSID").Value = ssid
            globalRst.Fields("Line_No").Value = lineno
            globalRst.Fields("StaDisplay").Value = 1 '1 no String Display, 2 String Display
            globalRst.Fields("DefAngle").Value = 0.0#

            ' Station notation splits off the last two integer digits, so 1234.5 formats as
            ' 12+34.50.
            stastr = Format(BegStaHor, "#0+00.00")
            globalRst.Fields("Desc").Value = "BEGIN STA."
            globalRst.Fields("code").Value = "CLDEF"
            globalRst.Update()

            ' Reads the pid of the begin row into iPntID after moving to the last record.
            globalRst.MoveLast()
            iPntID = globalRst.Fields("pid").Value

            ' BackPnt holds the previous vertex for chord and angle work. BackPnt, insPnt, NewPnt
            ' and NextPnt must already have at least three elements.
            BackPnt(0) = ppoints(0)
            BackPnt(1) = ppoints(1)
            BackPnt(2) = 0.0#

            insPnt(0) = ppoints(0)
            insPnt(1) = ppoints(1)
            insPnt(2) = 0.0#

            ' LSta keeps the running station in unscaled drawing units, and UnitSF is applied only
            ' when rows are written.
            LSta = BegStaHor
            LastAng = ThisAng

            ' Ict runs from the second vertex to the last, so a two-vertex polyline makes a single
            ' pass that writes the end station.
            For Ict As Long = 1 To (NoOfIndices - 1)
                globalRst.AddNew()
                ' No bulge is read for the final vertex, so currentBulge is zero on that pass.
                If Ict <> (NoOfIndices - 1) Then
                    currentBulge = objalign.GetBulge(Ict)

                    If currentBulge <> 0 Then
                        globalRst.Fields("Bulge").Value = currentBulge
                    Else
                        globalRst.Fields("Bulge").Value = 0.0#
                    End If
                Else
                    currentBulge = 0
                End If

                globalRst.Fields("X").Value = ppoints(Ict * 2)
                globalRst.Fields("Y").Value = ppoints(Ict * 2 + 1)
                globalRst.Fields("Z").Value = 0.0#
                If ProjectionParam <> "" Then
                    BSDPT = glbU.calc_LL(ppoints(Ict * 2), ppoints(Ict * 2 + 1), -1, -1)
                    globalRst.Fields("lat").Value = BSDPT.latitude
                    globalRst.Fields("long").Value = BSDPT.Longitude
                End If
                globalRst.Fields("offset").Value = 0.0#
                globalRst.Fields("Type").Value = 0
                globalRst.Fields("code").Value = "CLDEF"
                globalRst.Fields("SSID").Value = ssid
                globalRst.Fields("Line_No").Value = lineno
                globalRst.Fields("Event_ID").Value = ENTID
                globalRst.Fields("StaDisplay").Value = 1 '1 no String Display, 2 String Display

                NewPnt(0) = ppoints(Ict * 2)
                NewPnt(1) = ppoints(Ict * 2 + 1)
                NewPnt(2) = 0.0#
                globalRst.Fields("Aid").Value = NewAlignID
                ' This is the chord from the previous vertex: from (0,0) to (3,4) it is sqrt(9 +
                ' 16) = 5.
                tmpx = Math.Abs(NewPnt(0) - BackPnt(0))
                tmpy = Math.Abs(NewPnt(1) - BackPnt(1))
                tmpx = tmpx * tmpx
                tmpy = tmpy * tmpy
                tmp1 = Math.Sqrt(tmpx + tmpy)
                ' LastBulge belongs to the incoming segment, so zero means the segment just walked
                ' is straight and the station grows by its chord.
                If LastBulge = 0 Then

                    nsta = tmp1 + LSta
                Else
                    ' The turn between the incoming and outgoing directions needs a next vertex,
                    ' so it is recomputed only before the final vertex.
                    If Ict <> (NoOfIndices - 1) Then
                        LastAng = AcadDoc.Utility.AngleFromXAxis(BackPnt, NewPnt)
                        NextPnt(0) = ppoints((Ict + 1) * 2)
                        NextPnt(1) = ppoints((Ict + 1) * 2 + 1)
                        NextPnt(2) = 0.0#
                        ThisAng = AcadDoc.Utility.AngleFromXAxis(NewPnt, NextPnt)
                        deltaang = BSD_Cmath.CalcDelta(LastAng, ThisAng, False)
                    End If
                    ' The central angle is four times the arctangent of the bulge, so bulge 1
                    ' gives 4*atan(1) = π, a half circle.
                    CurAng = 4 * Math.Atan(Math.Abs(LastBulge))
                    deltastr = glbU.AngleToString(Math.Abs(deltaang), Autodesk.AutoCAD.Interop.Common.AcAngleUnits.acDegreeMinuteSeconds, 4)
                    ' A negative deflection is labelled LT. and a positive one RT., while zero
                    ' gets no suffix.
                    If deltaang < 0 Then
                        deltastr = deltastr & " LT."
                    ElseIf deltaang > 0 Then
                        deltastr = deltastr & " RT."
                    Else
                        deltastr = deltastr
                    End If

                    'Main Chord length
                    Curverad = tmp1 / (2.0# * Math.Sin(Math.Abs(CurAng * 0.5#)))
                    ' The radius is the chord over twice the sine of half the central angle, so a
                    ' 10-unit chord with bulge 1 gives 10 / (2*sin(π/2)) = 5. The arc length is
                    ' this radius times the angle, passed through R2D and π/180.
                    curvelen = Curverad * BSD_Cmath.R2D(Math.Abs(CurAng)) * 3.14159265358979 / 180.0#

                    'Actual Deflection Angle from PI
                    curverad2 = tmp1 / (2.0# * Math.Sin(Math.Abs(deltaang)))
                    curvelen2 = curverad2 * BSD_Cmath.R2D(Math.Abs(deltaang)) * 3.14159265358979 / 90.0#

                    ' Curved segments advance the station by curvelen rather than by the chord
                    ' tmp1.
                    nsta = LSta + (curvelen)
                End If

                ' The label depends on both adjoining segments. Curve after curve is P.C.C., and
                ' curve after tangent is P.C. Tangent after curve is P.T., and tangent after
                ' tangent is P.I.; the final vertex is the end.
                If Not currentBulge = 0 Then
                    If Not LastBulge = 0 Then

                        ' The deflection runs from the incoming direction BackPnt→NewPnt to the
                        ' outgoing NewPnt→NextPnt. Its R2D value goes to DefAngle, and its text
                        ' follows the label in Desc.
                        LastAng = AcadDoc.Utility.AngleFromXAxis(BackPnt, NewPnt)
                        NextPnt(0) = ppoints((Ict + 1) * 2)
                        NextPnt(1) = ppoints((Ict + 1) * 2 + 1)
                        NextPnt(2) = 0.0#
                        ThisAng = AcadDoc.Utility.AngleFromXAxis(NewPnt, NextPnt)
                        deltaang = BSD_Cmath.CalcDelta(LastAng, ThisAng, False)
                        deltastr = glbU.AngleToString(Math.Abs(deltaang), Autodesk.AutoCAD.Interop.Common.AcAngleUnits.acDegreeMinuteSeconds, 4)
                        If deltaang < 0 Then
                            deltastr = deltastr & " LT."
                        ElseIf deltaang > 0 Then
                            deltastr = deltastr & " RT."
                        Else
                            deltastr = deltastr
                        End If

                        globalRst.Fields("DefAngle").Value = BSD_Cmath.R2D(deltaang)
                        stastr = Format(nsta, "#0+00.00")
                        globalRst.Fields("Desc").Value = "P.C.C. < " & deltastr

                    Else
                        LastAng = AcadDoc.Utility.AngleFromXAxis(BackPnt, NewPnt)
                        NextPnt(0) = ppoints((Ict + 1) * 2)
                        NextPnt(1) = ppoints((Ict + 1) * 2 + 1)
                        NextPnt(2) = 0.0#
                        ThisAng = AcadDoc.Utility.AngleFromXAxis(NewPnt, NextPnt)
                        deltaang = BSD_Cmath.CalcDelta(LastAng, ThisAng, False)
                        deltastr = glbU.AngleToString(Math.Abs(deltaang), Autodesk.AutoCAD.Interop.Common.AcAngleUnits.acDegreeMinuteSeconds, 4)
                        If deltaang < 0 Then
                            deltastr = deltastr & " LT."
                        ElseIf deltaang > 0 Then
                            deltastr = deltastr & " RT."
                        Else
                            deltastr = deltastr
                        End If

                        stastr = Format(nsta, "#0+00.00")
                        globalRst.Fields("DefAngle").Value = BSD_Cmath.R2D(deltaang)
                        globalRst.Fields("Desc").Value = "P.C. < " & deltastr
                    End If
                Else

                    ' A tangent after a curve reuses the deltaang and deltastr computed earlier in
                    ' this same pass, at the arc-length step.
                    If Not LastBulge = 0 AndAlso Ict <> (NoOfIndices - 1) Then

                        stastr = Format(nsta, "#0+00.00")
                        globalRst.Fields("DefAngle").Value = BSD_Cmath.R2D(deltaang)
                        globalRst.Fields("Desc").Value = "P.T. < " & deltastr
                    Else
                        ' A tangent after a tangent at any vertex but the last computes its own
                        ' deflection here.
                        If Not Ict = (NoOfIndices - 1) Then
                            LastAng = AcadDoc.Utility.AngleFromXAxis(BackPnt, NewPnt)
                            NextPnt(0) = ppoints((Ict + 1) * 2)
                            NextPnt(1) = ppoints((Ict + 1) * 2 + 1)
                            NextPnt(2) = 0
                            ThisAng = AcadDoc.Utility.AngleFromXAxis(NewPnt, NextPnt)
                            deltaang = BSD_Cmath.CalcDelta(LastAng, ThisAng, False)
                            deltastr = glbU.AngleToString(Math.Abs(deltaang), Autodesk.AutoCAD.Interop.Common.AcAngleUnits.acDegreeMinuteSeconds, 4)
                            If deltaang < 0 Then
                                deltastr = deltastr & " LT."
                            ElseIf deltaang > 0 Then
                                deltastr = deltastr & " RT."
                            Else
                                deltastr = deltastr
                            End If

                            globalRst.Fields("DefAngle").Value = BSD_Cmath.R2D(deltaang)
                            stastr = Format(nsta, "#0+00.00")
                            globalRst.Fields("Desc").Value = "P.I. < " & deltastr
                        Else
                            ' The final vertex records zero deflection and publishes the end
                            ' station, scaled by UnitSF, in endHorSta and endSlopeSta.
                            globalRst.Fields("DefAngle").Value = 0.0#
                            stastr = Format(nsta, "#0+00.00")
                            globalRst.Fields("Desc").Value = "END STA."
                            endHorSta = (nsta) * UnitSF
                            endSlopeSta = (nsta) * UnitSF

                        End If
                    End If
                End If
                ' All three station fields receive the same scaled value.
                globalRst.Fields("station").Value = (nsta) * UnitSF
                globalRst.Fields("Eqstation").Value = (nsta) * UnitSF
                globalRst.Fields("SlopeStation").Value = (nsta) * UnitSF
                globalRst.Update()
                ' The current vertex, its station and its bulge become the previous ones for the
                ' next pass.
                LSta = nsta
                BackPnt(0) = NewPnt(0)
                BackPnt(1) = NewPnt(1)
                BackPnt(2) = 0.0#
                LastBulge = currentBulge

            Next

            globalRst.Close()
            Return True
        Catch ex As Autodesk.AutoCAD.Runtime.Exception
            Return False
        Finally
            ' Also runs after success, when globalRst is already closed. After an error it cancels
            ' a row added but not updated, because ADO raises an error when closing with an edit
            ' pending.
            If globalRst.State = ADODB.ObjectStateEnum.adStateOpen Then
                If globalRst.EditMode <> ADODB.EditModeEnum.adEditNone Then globalRst.CancelUpdate()
                globalRst.Close()
            End If
        End Try
    End Function

End Class
