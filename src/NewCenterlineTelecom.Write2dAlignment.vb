' Writes a drawn telecom centerline to the project database. Write2dAlignment walks the vertices
' of an AutoCAD polyline and adds one point row per vertex, holding its coordinates, bulge,
' running station, deflection angle and a label: BEGIN STA., P.C., P.C.C., P.T., P.I. or END STA.
' The two trigger-event routines each insert one TriggerEvents row for alignID, asking for
' follow-up work on that alignment. Every routine works through form-level shared state rather
' than parameters: the ADODB connection globalDbs, the recordset globalRst, the IDs and start
' station, UnitSF, and the running angle and point buffers. Write2dAlignment opens globalRst on
' globalDbs without checking it, while the trigger routines open globalDbs when it is closed.
Imports Autodesk.AutoCAD.Interop
Imports Autodesk.AutoCAD.Interop.Common
Imports Autodesk.AutoCAD.ApplicationServices.Core
Imports bsd_database_updates.InsertUpdateData
Imports ADODB

Partial Public Class NewCenterlineTelecom
    Inherits DevExpress.XtraEditors.XtraForm


#Region "Drawing centerline of Telecom Event Start 2D"
    '*******************************************************
    'Procedure: Write2dAlignment
    'Purpose  : This draws the 2D view of the centerline onto the drawing as well as writes out the alignment to the database.
    'Inputs   :
    '           objAlign    Object
    'Date     : Sept 25, 2014
    'Changes  :
    '*******************************************************

    Private Sub Write2dAlignment(ByVal objalign As Object)

        ' Only the document's Utility.AngleFromXAxis is used, to get the plan direction between
        ' two vertices.
        Dim objDoc As AcadDocument = CType(Autodesk.AutoCAD.ApplicationServices.DocumentExtension.GetAcadDocument(Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument), AcadDocument)
        Dim ptres As Bsd_Point = New Bsd_Point

        With objalign
            ' Coordinates is read as a flat array of x,y,z triples. For n vertices UBound minus
            ' LBound is 3n-1, and vertex k starts at index 3k.
            Max = UBound(.Coordinates)
            Min = LBound(.Coordinates)
        End With

        NoOfIndices = (Max - Min) / 3
        'The first elecment of the objAlign.Coordinates array is the first x value
        'The 2nd and 3rd are the y,z values so the next x-value starts at [3]
        globalRst.Open(SqlPoint, globalDbs, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockOptimistic)
        ' The recordset is opened before this Try, so a failed Open skips the cleanup in Finally.
        Try

        With globalRst
            .AddNew()

            ppoints = objalign.Coordinates

            ' A bulge is the tangent of a quarter of the arc's included angle for the segment
            ' leaving a vertex, and 0 means a straight segment. The first row gets the bulge
            ' leaving vertex 0.
            currentBulge = objalign.GetBulge(0)
            If currentBulge = 0 Then
                .Fields("bulge").Value = 0.0
            Else
                .Fields("bulge").Value = currentBulge
            End If

            ' LastBulge holds the bulge of the segment arriving at the vertex being processed. The
            ' loop uses it to choose between adding the chord length or the arc length to the
            ' station.
            LastBulge = currentBulge
            .Fields("x").Value = ppoints(0)
            .Fields("y").Value = ppoints(1)
            .Fields("z").Value = ppoints(2)
            .Fields("aid").Value = NewAlignID
            ' CDbl throws on non-numeric text, and the pending new row is then cancelled in
            ' Finally. The running station LSta is seeded separately from BegStaHor.
            .Fields("station").Value = CDbl(Tbbstation1.Text)
            .Fields("eqstation").Value = CDbl(Tbbstation1.Text)
            .Fields("slopestation").Value = CDbl(Tbbstation1.Text)
            .Fields("stadisplay").Value = 1
            .Fields("offset").Value = 0.0
            .Fields("type").Value = 0
            .Fields("ssid").Value = ssid
            .Fields("line_no").Value = lineno
            .Fields("event_id").Value = ENTID
            .Fields("defangle").Value = 0.0
            stastr = Format(BegStaHor, "#0+00.00")
            .Fields("desc").Value = "BEGIN STA."
            .Fields("code").Value = "CLDEF"
            If ProjectionParam <> "" Then
                ' Latitude and longitude are written only when a projection is set.
                ptres = glbU.calc_LL(ppoints(0), ppoints(1), -1, -1)
                .Fields("lat").Value = ptres.latitude
                .Fields("long").Value = ptres.Longitude
            End If
            .Update()

            ' Reading pid after MoveLast relies on the row just added being the last one in the
            ' keyset.
            .MoveLast()

            iPntID = .Fields("pid").Value
            BackPnt(0) = ppoints(0)
            BackPnt(1) = ppoints(1)
            BackPnt(2) = ppoints(2)
            insPnt(0) = ppoints(0)
            insPnt(1) = ppoints(1)
            insPnt(2) = ppoints(2)
            LSta = BegStaHor
            LastAng = ThisAng

            ' The final vertex, x = NoOfIndices - 1, has no outgoing segment. Its bulge is neither
            ' read nor written, and it always falls through to the END STA. label.
            For x As Long = 1 To NoOfIndices - 1
                .AddNew()
                If x <> NoOfIndices - 1 Then
                    currentBulge = objalign.GetBulge(x)
                    If currentBulge = 0 Then
                        .Fields("bulge").Value = 0.0
                    Else
                        .Fields("bulge").Value = currentBulge
                    End If

                End If

                .Fields("x").Value = ppoints(x * 3)
                .Fields("y").Value = ppoints(x * 3 + 1)
                .Fields("z").Value = ppoints(x * 3 + 2)
                If ProjectionParam <> "" Then
                    ptres = glbU.calc_LL(ppoints(x * 3), ppoints(x * 3 + 1), -1, -1)
                    .Fields("lat").Value = ptres.latitude
                    .Fields("long").Value = ptres.Longitude
                End If

                .Fields("offset").Value = 0.0
                .Fields("type").Value = 0
                .Fields("code").Value = "CLDEF"
                .Fields("ssid").Value = ssid
                .Fields("line_no").Value = lineno
                .Fields("event_id").Value = ENTID
                .Fields("stadisplay").Value = 1
                NewPnt(0) = ppoints(x * 3)
                NewPnt(1) = ppoints(x * 3 + 1)
                NewPnt(2) = ppoints(x * 3 + 2)
                .Fields("aid").Value = NewAlignID

                '===============================
                'calculate distance between pts
                '=============================
                tmpx = Math.Abs(NewPnt(0) - BackPnt(0))
                ' The chord length is taken in plan only, ignoring z. For example, (0,0) to (3,4)
                ' gives 5.
                tmpy = Math.Abs(NewPnt(1) - BackPnt(1))
                tmpx = tmpx * tmpx
                tmpy = tmpy * tmpy
                tmp1 = Math.Sqrt(tmpx + tmpy)
                ' The segment arriving at this vertex is straight, so the station advances by the
                ' chord.
                If LastBulge = 0 Then
                    nsta = tmp1 + LSta
                Else
                    ' The deflection computed here, between the incoming and outgoing chord
                    ' directions, also feeds the P.T. label further down when the outgoing segment
                    ' is straight.
                    LastAng = objDoc.Utility.AngleFromXAxis(BackPnt, NewPnt)

                    If x <> NoOfIndices - 1 Then
                        NextPnt(0) = ppoints((x + 1) * 3)
                        NextPnt(1) = ppoints((x + 1) * 3 + 1)
                        NextPnt(2) = ppoints((x + 1) * 3 + 2)

                        ThisAng = objDoc.Utility.AngleFromXAxis(NewPnt, NextPnt)
                        deltaang = CalcDelta(LastAng, ThisAng, False)
                    End If
                    ' The included arc angle is recovered from the bulge. Bulge 1 gives 4·atan(1)
                    ' = π, a half circle, and a chord of 10 then gives a radius of 10 /
                    ' (2·sin(π/2)) = 5. curvelen multiplies that radius by the angle, taken
                    ' through R2D and scaled by π/180.
                    CurAng = 4 * Math.Atan(Math.Abs(LastBulge))
                    deltastr = glbU.AngleToString(Math.Abs(deltaang), AcAngleUnits.acDegreeMinuteSeconds, 4)
                    ' A negative deflection is labelled LT., a positive one RT., and zero gets no
                    ' suffix.
                    If deltaang < 0 Then
                        deltastr = deltastr & " LT."
                    ElseIf deltaang > 0 Then
                        deltastr = deltastr & " RT."

                    Else : deltastr = deltastr
                    End If

                    Curverad = tmp1 / (2 * Math.Sin(Math.Abs(CurAng * 0.5)))
                    curvelen = Curverad * R2D(Math.Abs(CurAng)) * 3.14159265358979 / 180

                    curverad2 = tmp1 / (2 * Math.Sin(Math.Abs(deltaang)))
                    curvelen2 = curverad2 * R2D(Math.Abs(deltaang)) * 3.14159265358979 / 90

                    ' Along a curve the station advances by the arc length, not the chord, so
                    ' stations follow the drawn path.
                    nsta = LSta + curvelen
                End If

                ' The label depends on the outgoing (currentBulge) and incoming (LastBulge)
                ' segments. Curve to curve gives P.C.C., straight to curve gives P.C., curve to
                ' straight gives P.T., and straight to straight gives P.I.
                If currentBulge <> 0 AndAlso x <> NoOfIndices - 1 Then
                    If LastBulge <> 0 Then
                        LastAng = objDoc.Utility.AngleFromXAxis(BackPnt, NewPnt)

                        NextPnt(0) = ppoints((x + 1) * 3)
                        NextPnt(1) = ppoints((x + 1) * 3 + 1)
                        NextPnt(2) = ppoints((x + 1) * 3 + 2)

                        ThisAng = objDoc.Utility.AngleFromXAxis(NewPnt, NextPnt)
                        deltaang = CalcDelta(LastAng, ThisAng, False)
                        deltastr = glbU.AngleToString(Math.Abs(deltaang), AcAngleUnits.acDegreeMinuteSeconds, 4)
                        If deltaang < 0 Then
                            deltastr = deltastr & " LT."
                        ElseIf deltaang > 0 Then
                            deltastr = deltastr & " RT."

                        Else
                            deltastr = deltastr
                        End If


                        stastr = Format(nsta, "#0+00.00")
                        ' defangle keeps the sign of the deflection, while the description carries
                        ' only its magnitude plus LT./RT.
                        .Fields("defangle").Value = R2D(deltaang)
                        .Fields("desc").Value = "P.C.C. < " & deltastr
                    Else ' last bulge = 0
                        LastAng = objDoc.Utility.AngleFromXAxis(BackPnt, NewPnt)
                        NextPnt(0) = ppoints((x + 1) * 3)
                        NextPnt(1) = ppoints((x + 1) * 3 + 1)
                        NextPnt(2) = ppoints((x + 1) * 3 + 2)

                        ThisAng = objDoc.Utility.AngleFromXAxis(NewPnt, NextPnt)
                        deltaang = CalcDelta(LastAng, ThisAng, False)
                        deltastr = glbU.AngleToString(Math.Abs(deltaang), AcAngleUnits.acDegreeMinuteSeconds, 4)
                        If deltaang < 0 Then
                            deltastr = deltastr & " LT."
                        ElseIf deltaang > 0 Then
                            deltastr = deltastr & " RT."
                        Else : deltastr = deltastr
                        End If


                        stastr = Format(nsta, "#0+00.00")
                        .Fields("defangle").Value = R2D(deltaang)
                        .Fields("desc").Value = "P.C. < " & deltastr

                    End If        'LastBulge <> 0

                Else  ' currentbulge = 0
                    ' No new angle is computed here. A non-zero LastBulge on a vertex that is not
                    ' the last guarantees the arc branch above already set deltaang and deltastr
                    ' for this vertex.
                    If LastBulge <> 0 AndAlso x <> NoOfIndices - 1 Then

                        stastr = Format(nsta, "#0+00.00")
                        .Fields("defangle").Value = R2D(deltaang)
                        .Fields("desc").Value = "P.T. < " & deltastr

                    Else
                        If x <> NoOfIndices - 1 Then
                            LastAng = objDoc.Utility.AngleFromXAxis(BackPnt, NewPnt)

                            NextPnt(0) = ppoints((x + 1) * 3)
                            NextPnt(1) = ppoints((x + 1) * 3 + 1)
                            NextPnt(2) = ppoints((x + 1) * 3 + 2)
                            ThisAng = objDoc.Utility.AngleFromXAxis(NewPnt, NextPnt)
                            deltaang = CalcDelta(LastAng, ThisAng, False)
                            deltastr = glbU.AngleToString(Math.Abs(deltaang), AcAngleUnits.acDegreeMinuteSeconds, 4)
                            If deltaang < 0 Then
                                deltastr = deltastr & " LT."
                            ElseIf deltaang > 0 Then
                                deltastr = deltastr & " RT."
                            Else : deltastr = deltastr
                            End If

                            stastr = Format(nsta, "#0+00.00")
                            .Fields("defangle").Value = R2D(deltaang)
                            .Fields("desc").Value = "P.I. < " & deltastr

                        Else
                            stastr = Format(nsta, "#0+00.00")
                            .Fields("defangle").Value = 0.0
                            .Fields("desc").Value = "END STA."
                            ' The end stations are scaled by UnitSF and kept in the shared fields
                            ' endHorSta and endSlopeSta.
                            endHorSta = nsta * UnitSF
                            endSlopeSta = endHorSta
                        End If
                    End If
                End If

                ' All three station fields get the same scaled value. LSta below stays unscaled,
                ' so UnitSF is applied once per row and never compounds.
                .Fields("station").Value = nsta * UnitSF
                .Fields("eqstation").Value = nsta * UnitSF
                .Fields("slopestation").Value = nsta * UnitSF   'display station without stationing adjustment

                .Update()
                LSta = nsta
                ' The current vertex becomes the back point, and its outgoing bulge becomes the
                ' next vertex's incoming bulge.
                BackPnt(0) = NewPnt(0)
                BackPnt(1) = NewPnt(1)
                BackPnt(2) = NewPnt(2)
                LastBulge = currentBulge
            Next

        End With
        Finally
            ' If a failure left a new row pending, CancelUpdate discards it before closing. Rows
            ' already saved with Update stay in the table.
            If globalRst.State = ObjectStateEnum.adStateOpen Then
                If globalRst.EditMode <> EditModeEnum.adEditNone Then globalRst.CancelUpdate()
                globalRst.Close()
            End If
        End Try
    End Sub
#End Region
    ''' <summary>
    ''' Queues a 'Write Alignment' event for alignID. IDRange names a single-ID range, e.g. alignID
    ''' 42 gives "42-42".
    ''' </summary>
    Private Sub InsertAligmentIntoTriggerEvent(replace As Boolean)
        Dim sSQL As String
        Dim range As String
        Dim ret As Integer

        range = alignID.ToString & "-" & alignID.ToString

        ' A State of 0 is adStateClosed, so the connection is opened on demand from DwgDB.
        If globalDbs.State = 0 Then
            globalDbs.Open(DwgDB)
        End If

        ' Single quotes in the user name are doubled to keep the literal intact. CStr renders the
        ' replace flag as True or False.
        sSQL = "INSERT INTO [TriggerEvents] ([EventName], [AID], [IDRange], [Triggered_By], [Date_Triggered], [ProjID], [Replace]) " _
             & "VALUES ('Write Alignment', " & CStr(alignID) & ", '" & range & "', '" & Environment.UserName.Replace("'", "''") _
             & "', '" & FormatDateTime(Now, DateFormat.GeneralDate) & "', " & CStr(ProjectID) & ", " & CStr(replace) & ")"

        ' For SQL Server the True/False text is turned into 1/0 by replacing it across the whole
        ' statement string.
        If ConnectionType = ConnectionType.SQLServer Then
            sSQL = sSQL.Replace("False", CStr(0)).Replace("True", CStr(1))
        End If

        ' ret receives the number of records affected and is not checked.
        globalDbs.Execute(sSQL, ret)

    End Sub

    ''' <summary>
    ''' Same as InsertAligmentIntoTriggerEvent, except that the event name is 'KML'.
    ''' </summary>
    Private Sub InsertKMLIntoTriggerEvent(replace As Boolean)
        Dim sSQL As String
        Dim range As String
        Dim ret As Integer

        range = alignID.ToString & "-" & alignID.ToString

        ' A State of 0 means closed, so the connection is reopened from DwgDB before inserting.
        If globalDbs.State = 0 Then
            globalDbs.Open(DwgDB)
        End If

        sSQL = "INSERT INTO [TriggerEvents] ([EventName], [AID], [IDRange], [Triggered_By], [Date_Triggered], [ProjID], [Replace]) " _
             & "VALUES ('KML', " & CStr(alignID) & ", '" & range & "', '" & Environment.UserName.Replace("'", "''") _
             & "', '" & FormatDateTime(Now, DateFormat.GeneralDate) & "', " & CStr(ProjectID) & ", " & CStr(replace) & ")"

        ' SQL Server receives the flag as 1/0 instead of True/False.
        If ConnectionType = ConnectionType.SQLServer Then
            sSQL = sSQL.Replace("False", CStr(0)).Replace("True", CStr(1))
        End If

        globalDbs.Execute(sSQL, ret)

    End Sub
End Class
