' Writes the vertices of a drawing polyline as rows of a point table, in vertex order, giving each
' row a running station and a label. The first vertex becomes a begin-station row. Each later
' vertex adds the length of the segment that reaches it to the running station: a straight chord,
' or an arc worked out from that segment's bulge. It is then labelled from the bulges on either
' side of it. The connection, recordset, alignment ID, starting station, unit scale and end
' stations are form fields that the method reads or sets.
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.EditorInput

Partial Public Class NewCenterlineTelecom
    Inherits DevExpress.XtraEditors.XtraForm

    ''' <summary>
    ''' Returns True once every vertex row is written and the recordset is closed. It returns False
    ''' only on an AutoCAD runtime exception; any other exception still runs the Finally block and
    ''' then leaves the method.
    ''' </summary>
    Private Function WritePolyLine(ByVal objalign) As Boolean
        ' The COM document supplies Utility.AngleFromXAxis, which gives the direction of each
        ' chord between vertices.
        Dim acDoc As Autodesk.AutoCAD.Interop.AcadDocument = Autodesk.AutoCAD.ApplicationServices.DocumentExtension.GetAcadDocument(Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument)
        Dim bpoint As New Bsd_Point
        Try
            ThisAng = 0
            With objalign
                Max = UBound(.Coordinates) + 1
                Min = LBound(.Coordinates)

                ' Coordinates holds flat X,Y pairs, so half its length is the vertex count. Eight
                ' values give Max 8, Min 0 and four vertices, and the loop then visits vertices 1
                ' to 3. With only one vertex the loop does not run and only the begin row is
                ' written.
                NoOfIndices = ((Max - Min) / 2)
                ' The recordset stays open for the whole method so each vertex is added to it, and
                ' it is closed after the last one, or when the write stops on an error.
                globalRst.Open(SqlPoint, globalDbs, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockOptimistic, -1)
                globalRst.AddNew()
                ppoints = objalign.Coordinates
                ' The bulge at index 0 describes the segment from the first vertex to the second.
                ' It is kept in LastBulge so that the next vertex knows whether it was reached
                ' along an arc.
                currentBulge = objalign.GetBulge(0)
                If currentBulge <> 0 Then
                    globalRst.Fields("Bulge").Value = currentBulge
                Else
                    globalRst.Fields("Bulge").Value = 0.0
                End If
                LastBulge = currentBulge

                globalRst.Fields("X").Value = ppoints(0)
                globalRst.Fields("Y").Value = ppoints(1)
                globalRst.Fields("Z").Value = 0.0
                If ProjectionParam <> "" Then
                    ' Latitude and longitude are written only when a projection is set; otherwise
                    ' those fields are left as the new row has them.
                    bpoint = glbU.calc_LL(ppoints(0), ppoints(1), -1, -1)
                    globalRst.Fields("lat").Value = bpoint.latitude
                    globalRst.Fields("long").Value = bpoint.Longitude
                End If
                globalRst.Fields("Aid").Value = NewAlignID
                globalRst.Fields("station").Value = BegStaHor
                globalRst.Fields("Eqstation").Value = BegStaHor
                globalRst.Fields("SlopeStation").Value = BegStaHor
                globalRst.Fields("offset").Value = 0.0
                globalRst.Fields("Type").Value = 0
                globalRst.Fields("Event_ID").Value = ENTID
                globalRst.Fields("SSID").Value = ssid
                globalRst.Fields("Line_No").Value = lineno
                globalRst.Fields("StaDisplay").Value = 1 'BEGIN STA.=1, END STA=7, P.C.=2, P.T.=5, P.C.C.=3, P.R.C.=4
                globalRst.Fields("DefAngle").Value = 0.0
                ' stastr gets the station in station notation, so 1234.5 becomes 12+34.50.
                stastr = Format(BegStaHor, "#0+00.00")
                globalRst.Fields("Desc").Value = "BEGIN STA."
                globalRst.Fields("code").Value = "CLDEF"
                globalRst.Update()
                globalRst.MoveLast()
                ' iPntID takes pid from the last record after the update, read as the begin row
                ' just added.
                iPntID = globalRst.Fields("pid").Value
                ' BackPnt holds the previous vertex. Each pass of the loop measures from it and
                ' then moves it forward, while insPnt keeps the first vertex.
                BackPnt(0) = ppoints(0)
                BackPnt(1) = ppoints(1)
                BackPnt(2) = 0.0
                insPnt(0) = ppoints(0)
                insPnt(1) = ppoints(1)
                insPnt(2) = 0.0
                ' LSta is the running station, kept unscaled. Later rows store nsta times UnitSF.
                LSta = BegStaHor
                LastAng = ThisAng
                ' The loop starts at 1 because vertex 0 was written as the begin row.
                For pts As Long = 1 To NoOfIndices - 1
                    globalRst.AddNew()
                    ' For the last vertex the bulge is not read and no Bulge field is written, so
                    ' currentBulge is set to zero, as no segment follows it.
                    If pts <> NoOfIndices - 1 Then
                        currentBulge = objalign.GetBulge(pts)
                        If currentBulge <> 0 Then
                            globalRst.Fields("Bulge").Value = currentBulge
                        Else
                            globalRst.Fields("Bulge").Value = 0.0
                        End If
                    Else
                        currentBulge = 0
                    End If
                    ' Vertex pts sits at indexes pts*2 and pts*2+1, counted from 0.
                    globalRst.Fields("X").Value = ppoints(pts * 2)
                    globalRst.Fields("Y").Value = ppoints(pts * 2 + 1)
                    globalRst.Fields("Z").Value = 0.0
                    If ProjectionParam <> "" Then
                        bpoint = glbU.calc_LL(ppoints(pts * 2), ppoints(pts * 2 + 1), -1, -1)
                        globalRst.Fields("lat").Value = bpoint.latitude
                        globalRst.Fields("long").Value = bpoint.Longitude
                    End If
                    globalRst.Fields("offset").Value = 0.0
                    globalRst.Fields("Type").Value = 0
                    globalRst.Fields("code").Value = "CLDEF"
                    globalRst.Fields("SSID").Value = ssid
                    globalRst.Fields("Line_No").Value = lineno
                    globalRst.Fields("Event_ID").Value = ENTID
                    globalRst.Fields("StaDisplay").Value = 1 'BEGIN STA.=1, END STA=7, P.C.=2, P.T.=5, P.C.C.=3, P.R.C.=4
                    NewPnt(0) = ppoints(pts * 2)
                    NewPnt(1) = ppoints(pts * 2 + 1)
                    NewPnt(2) = 0.0
                    globalRst.Fields("Aid").Value = NewAlignID
                    ' Chord length between the previous and current vertex: from (0,0) to (3,4)
                    ' gives 5.
                    tmpx = Math.Abs(NewPnt(0) - BackPnt(0))
                    tmpy = Math.Abs(NewPnt(1) - BackPnt(1))
                    tmpx *= tmpx
                    tmpy *= tmpy
                    tmp1 = Math.Sqrt(tmpx + tmpy)
                    ' A straight incoming segment adds its chord, so LSta 100 and chord 5 give
                    ' nsta 105.
                    If LastBulge = 0 Then
                        nsta = tmp1 + LSta
                    Else
                        ' For an arc, the chord directions before and after this vertex give the
                        ' deflection deltaang. At the last vertex there is no next chord, so
                        ' ThisAng is set equal to LastAng.
                        LastAng = acDoc.Utility.AngleFromXAxis(BackPnt, NewPnt)
                        If pts <> NoOfIndices - 1 Then
                            NextPnt(0) = ppoints((pts + 1) * 2)
                            NextPnt(1) = ppoints((pts + 1) * 2 + 1)
                            NextPnt(2) = 0.0
                            ThisAng = acDoc.Utility.AngleFromXAxis(NewPnt, NextPnt)
                        Else
                            ThisAng = LastAng
                        End If
                        deltaang = BSD_Cmath.CalcDelta(LastAng, ThisAng, False)
                        ' A bulge is the tangent of a quarter of the arc's included angle, so
                        ' CurAng = 4·atan(|bulge|); a bulge of 1 gives pi, a half circle.
                        CurAng = 4 * Math.Atan(Math.Abs(LastBulge))
                        deltastr = glbU.AngleToString(Math.Abs(deltaang), Autodesk.AutoCAD.Interop.Common.AcAngleUnits.acDegreeMinuteSeconds, 4)
                        If deltaang < 0 Then
                            deltastr += " LT."
                        ElseIf deltaang > 0 Then
                            deltastr += " RT."
                        Else
                            deltastr = deltastr
                        End If
                        ' Radius from chord and included angle: a chord of 10 with CurAng pi gives
                        ' 10 / (2·sin(pi/2)) = 5. The arc length, taken from this radius and
                        ' CurAng, is what advances the station instead of the chord.
                        Curverad = tmp1 / (2 * Math.Sin(Math.Abs(CurAng * 0.5)))
                        'use this to display curverad
                        curvelen = Curverad * BSD_Cmath.R2D(Math.Abs(CurAng)) * 3.14159265358979 / 180
                        'use this to display delta of PI
                        curverad2 = tmp1 / (2 * Math.Sin(Math.Abs(deltaang)))
                        curvelen2 = curverad2 * BSD_Cmath.R2D(Math.Abs(deltaang)) * 3.14159265358979 / 90

                        nsta = LSta + curvelen
                    End If
                    ' The label comes from the bulges on both sides of the vertex: arc after arc
                    ' gives P.C.C., straight then arc gives P.C., arc then straight gives P.T.,
                    ' straight on both sides gives P.I., and the last vertex gives END STA.
                    If currentBulge <> 0 Then
                        If LastBulge <> 0 Then

                            ' The incoming and outgoing chord angles are taken again here. The
                            ' next vertex always exists in this branch because currentBulge is
                            ' nonzero only before the last vertex.
                            LastAng = acDoc.Utility.AngleFromXAxis(BackPnt, NewPnt)
                            NextPnt(0) = ppoints((pts + 1) * 2)
                            NextPnt(1) = ppoints((pts + 1) * 2 + 1)
                            NextPnt(2) = 0.0
                            ThisAng = acDoc.Utility.AngleFromXAxis(NewPnt, NextPnt)

                            deltaang = BSD_Cmath.CalcDelta(LastAng, ThisAng, False)

                            deltastr = glbU.AngleToString(Math.Abs(deltaang), Autodesk.AutoCAD.Interop.Common.AcAngleUnits.acDegreeMinuteSeconds, 4)
                            If deltaang < 0 Then
                                deltastr += " LT."
                            ElseIf deltaang > 0 Then
                                deltastr += " RT."
                            Else
                                deltastr = deltastr
                            End If
                            ' DefAngle stores deltaang through R2D, while Desc carries the text
                            ' form, with LT. or RT. chosen by its sign.
                            globalRst.Fields("DefAngle").Value = BSD_Cmath.R2D(deltaang)

                            stastr = Format(nsta, "#0+00.00")
                            globalRst.Fields("Desc").Value = "P.C.C. < " & deltastr
                        Else
                            ' The station step skipped the angles for a straight incoming segment,
                            ' so they are worked out here before the P.C. label is built.
                            LastAng = acDoc.Utility.AngleFromXAxis(BackPnt, NewPnt)
                            NextPnt(0) = ppoints((pts + 1) * 2)
                            NextPnt(1) = ppoints((pts + 1) * 2 + 1)
                            NextPnt(2) = 0.0
                            ThisAng = acDoc.Utility.AngleFromXAxis(NewPnt, NextPnt)
                            deltaang = BSD_Cmath.CalcDelta(LastAng, ThisAng, False)

                            deltastr = glbU.AngleToString(Math.Abs(deltaang), Autodesk.AutoCAD.Interop.Common.AcAngleUnits.acDegreeMinuteSeconds, 4)
                            If deltaang < 0 Then
                                deltastr += " LT."
                            ElseIf deltaang > 0 Then
                                deltastr += " RT."
                            Else
                                deltastr = deltastr
                            End If
                            stastr = Format(nsta, "#0+00.00")
                            globalRst.Fields("DefAngle").Value = BSD_Cmath.R2D(deltaang)
                            globalRst.Fields("Desc").Value = "P.C. < " & deltastr
                        End If

                    Else
                        ' The last vertex always gets END STA., whatever kind of segment reached
                        ' it.
                        If LastBulge = 0 Or pts = NoOfIndices - 1 Then
                            If pts = NoOfIndices - 1 Then
                                globalRst.Fields("DefAngle").Value = 0.0
                                stastr = Format(nsta, "#0+00.00")
                                globalRst.Fields("Desc").Value = "END STA."
                                ' The end stations are kept scaled by UnitSF, like the station
                                ' fields written below.
                                endHorSta = nsta * UnitSF
                                endSlopeSta = nsta * UnitSF
                            Else
                                LastAng = acDoc.Utility.AngleFromXAxis(BackPnt, NewPnt)
                                NextPnt(0) = ppoints((pts + 1) * 2)
                                NextPnt(1) = ppoints((pts + 1) * 2 + 1)
                                NextPnt(2) = 0.0
                                ThisAng = acDoc.Utility.AngleFromXAxis(NewPnt, NextPnt)
                                deltaang = BSD_Cmath.CalcDelta(LastAng, ThisAng, False)

                                deltastr = glbU.AngleToString(Math.Abs(deltaang), Autodesk.AutoCAD.Interop.Common.AcAngleUnits.acDegreeMinuteSeconds, 4)
                                If deltaang < 0 Then
                                    deltastr += " LT."
                                ElseIf deltaang > 0 Then
                                    deltastr += " RT."
                                Else
                                    deltastr = deltastr
                                End If
                                ' Two straight segments meet here, so the deflection between them
                                ' is labelled as a P.I.
                                globalRst.Fields("DefAngle").Value = BSD_Cmath.R2D(deltaang)
                                stastr = Format(nsta, "#0+00.00")
                                globalRst.Fields("Desc").Value = "P.I. < " & deltastr
                            End If

                        Else

                            ' P.T. reuses the deltaang and deltastr left by the arc branch of the
                            ' station step, which ran because LastBulge is nonzero here.
                            stastr = Format(nsta, "#0+00.00")
                            globalRst.Fields("DefAngle").Value = BSD_Cmath.R2D(deltaang)
                            globalRst.Fields("Desc").Value = "P.T. < " & deltastr
                        End If
                    End If
                    ' All three station fields of an inner or end row get the same scaled value.
                    globalRst.Fields("station").Value = nsta * UnitSF
                    globalRst.Fields("Eqstation").Value = nsta * UnitSF

                    globalRst.Fields("SlopeStation").Value = nsta * UnitSF

                    globalRst.Update()
                    ' Advancing LSta, BackPnt and LastBulge makes this vertex the start of the
                    ' next segment.
                    LSta = nsta

                    BackPnt(0) = NewPnt(0)
                    BackPnt(1) = NewPnt(1)
                    BackPnt(2) = 0.0
                    LastBulge = currentBulge
                Next
                ' After this normal close the Finally block finds the recordset closed and skips
                ' its own close.
                globalRst.Close()

            End With
            WritePolyLine = True
        Catch ex As Autodesk.AutoCAD.Runtime.Exception
            ' Only AutoCAD runtime exceptions are turned into a False result.
            WritePolyLine = False
        Finally
            If (globalRst.State And ADODB.ObjectStateEnum.adStateOpen) <> 0 Then
                ' A row begun by AddNew but not yet updated is cancelled first, so Close is not
                ' called with an edit pending.
                If globalRst.EditMode <> ADODB.EditModeEnum.adEditNone Then globalRst.CancelUpdate()
                globalRst.Close()
            End If
        End Try
    End Function
End Class
