' Writes a drawn polyline alignment into the points table as one record per vertex, and inserts
' rows into TriggerEvents. Write2dAlignment walks the vertices in order. It carries the previous
' vertex, the bulge of the segment ending at the current vertex, and the running station from each
' step into the next, so every record's station and label depend on the one before. Point rows are
' keyed by NewAlignID, while the trigger rows use alignID and ProjectID. All of these, along with
' the recordset, connection and scale factor, are fields shared across the partial form class.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.ApplicationServices.Core
Imports Acap = Autodesk.AutoCAD.ApplicationServices.Core.Application
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.GraphicsInterface
Imports Autodesk.AutoCAD.Interop.Common
Imports Autodesk.AutoCAD.Runtime
Imports System.GC
Imports Exception = Autodesk.AutoCAD.Runtime.Exception
Imports Autodesk.AutoCAD.EditorInput
Imports System.Data.Common
Imports System.Security.Authentication
Imports ADODB

Partial Public Class NewAlignment
    Inherits DevExpress.XtraEditors.XtraForm

#Region "Declarations"

#End Region
    ''' <summary>
    ''' Reads the vertices as x,y,z triples from the late-bound object's Coordinates and each
    ''' segment's bulge from GetBulge, then adds one row per vertex to the recordset opened on
    ''' SqlPoint.
    ''' </summary>
    Private Sub Write2dAlignment(ByVal objalign As Object)
        Dim doc = Acap.DocumentManager.MdiActiveDocument
        Dim acadDoc As Autodesk.AutoCAD.Interop.AcadDocument

        acadDoc = doc.GetAcadDocument()

        Dim Pnt As Bsd_Point = New Bsd_Point
        Dim ssLen As Double
        With objalign
            ' Coordinates is a flat x,y,z array, so the vertex count comes from its bounds divided
            ' by 3. The loop below treats NoOfIndices - 1 as the last vertex index.
            Max = UBound(.Coordinates)
            Min = LBound(.Coordinates)
            NoOfIndices = (Max - Min) / 3

            ' Cursor type 1 and lock type 3 are ADO's keyset cursor and optimistic locking, which
            ' allow AddNew and Update and let the new row's pid be read back.
            globalRst.Open(SqlPoint, globalDbs, 1, 3)
            Try
            globalRst.AddNew()

            ppoints = objalign.Coordinates

            ' The bulge of segment 0, from vertex 0 to vertex 1, is stored on the first row and
            ' kept as LastBulge, which decides how vertex 1's station is measured.
            currentBulge = objalign.GetBulge(0)
            If currentBulge <> 0 Then
                globalRst.Fields("bulge").Value = currentBulge
            Else
                globalRst.Fields("bulge").Value = 0.0
            End If

            LastBulge = currentBulge

            globalRst.Fields("x").Value = ppoints(0)
            globalRst.Fields("y").Value = ppoints(1)
            globalRst.Fields("z").Value = ppoints(2)
            globalRst.Fields("aid").Value = NewAlignID
            ' A non-numeric entry in either text box makes CType throw inside the Try, so Finally
            ' cancels this half-filled row.
            globalRst.Fields("station").Value = CType(Tbbstation1.Text, Double)
            globalRst.Fields("eqstation").Value = CType(Tbbstation1.Text, Double)
            globalRst.Fields("slopestation").Value = CType(Tbbsstation1.Text, Double)
            globalRst.Fields("stadisplay").Value = 1
            globalRst.Fields("offset").Value = 0.0
            globalRst.Fields("type").Value = 0
            globalRst.Fields("ssid").Value = ssid
            globalRst.Fields("line_no").Value = lineno
            globalRst.Fields("event_id").Value = ENTID
            globalRst.Fields("defangle").Value = 0.0

            stastr = Format(BegStaHor, "#0+00.00")
            globalRst.Fields("desc").Value = "BEGIN STA."
            globalRst.Fields("code").Value = "CLDEF"

            ' Latitude and longitude are assigned only when a projection is set.
            If ProjectionParam <> "" Then
                Pnt = glbU.calc_LL(ppoints(0), ppoints(1), -1, -1)
                globalRst.Fields("lat").Value = Pnt.latitude
                globalRst.Fields("long").Value = Pnt.Longitude
            End If

            globalRst.Update()

            ' MoveLast followed by reading pid picks up the key of the row just added.
            globalRst.MoveLast()
            iPntID = globalRst.Fields("pid").Value
            ' BackPnt holds the previous vertex and LSta the unscaled running station. They start
            ' at the first vertex and BegStaHor, not at the text box values.
            BackPnt(0) = ppoints(0)
            BackPnt(1) = ppoints(1)
            BackPnt(2) = ppoints(2)
            insPnt(0) = ppoints(0)
            insPnt(1) = ppoints(1)
            insPnt(2) = ppoints(2)
            LSta = BegStaHor
            LastAng = ThisAng

            For index As Long = 1 To NoOfIndices - 1
                globalRst.AddNew()
                ' The last vertex starts no segment, so no bulge is read, it counts as straight,
                ' and its bulge field is left unset.
                If index <> NoOfIndices - 1 Then
                    currentBulge = objalign.GetBulge(index)
                    If currentBulge <> 0 Then
                        globalRst.Fields("bulge").Value = currentBulge
                    Else
                        globalRst.Fields("bulge").Value = 0.0
                    End If
                Else
                    currentBulge = 0
                End If
                globalRst.Fields("x").Value = ppoints(index * 3)
                globalRst.Fields("y").Value = ppoints(index * 3 + 1)
                globalRst.Fields("z").Value = ppoints(index * 3 + 2)

                If ProjectionParam <> "" Then
                    Pnt = glbU.calc_LL(ppoints(index * 3), ppoints(index * 3 + 1), -1, -1)
                    globalRst.Fields("lat").Value = Pnt.latitude
                    globalRst.Fields("long").Value = Pnt.Longitude
                End If

                globalRst.Fields("offset").Value = 0.0
                globalRst.Fields("type").Value = 0
                globalRst.Fields("code").Value = "CLDEF"
                globalRst.Fields("ssid").Value = ssid
                globalRst.Fields("line_no").Value = lineno
                globalRst.Fields("event_id").Value = ENTID
                globalRst.Fields("stadisplay").Value = 1

                NewPnt(0) = ppoints(index * 3)
                NewPnt(1) = ppoints(index * 3 + 1)
                NewPnt(2) = ppoints(index * 3 + 2)

                globalRst.Fields("aid").Value = NewAlignID

                ' The chord is measured in plan from x and y only, so a change in z adds no
                ' station length.
                tmpx = Math.Abs(NewPnt(0) - BackPnt(0))
                tmpy = Math.Abs(NewPnt(1) - BackPnt(1))
                tmpx = tmpx * tmpx
                tmpy = tmpy * tmpy
                tmp1 = Math.Sqrt((tmpx + tmpy))

                ' The segment ending here started at the previous vertex, so its shape comes from
                ' LastBulge. A straight segment adds its chord to the station.
                If LastBulge = 0 Then
                    nsta = tmp1 + LSta
                Else
                    ' For a curved incoming segment, the deflection from the incoming chord to the
                    ' outgoing chord is found here, except at the last vertex. A later P.T. label
                    ' reuses this deltaang and deltastr.
                    LastAng = acadDoc.Utility.AngleFromXAxis(BackPnt, NewPnt)
                    If index <> NoOfIndices - 1 Then
                        NextPnt(0) = ppoints((index + 1) * 3)
                        NextPnt(1) = ppoints((index + 1) * 3 + 1)
                        NextPnt(2) = ppoints((index + 1) * 3 + 2)

                        ThisAng = acadDoc.Utility.AngleFromXAxis(NewPnt, NextPnt)
                        deltaang = CalcDelta(LastAng, ThisAng, False)
                    End If
                    ' A bulge is the tangent of a quarter of the arc's included angle, so
                    ' 4*atan(|bulge|) gives that angle. The radius is chord/(2 sin(angle/2)) and
                    ' the length is radius times angle in radians. For example, bulge 1 gives an
                    ' angle of pi, and a 10-unit chord then gives radius 5 and length about
                    ' 15.708.
                    CurAng = 4 * System.Math.Atan(Math.Abs(LastBulge))
                    deltastr = glbU.AngleToString(Math.Abs(deltaang), AcAngleUnits.acDegreeMinuteSeconds, 4)

                    ' A negative deflection from CalcDelta gets " LT.", a positive one " RT.", and
                    ' zero gets no suffix.
                    If deltaang < 0 Then
                        deltastr = deltastr & " LT."
                    ElseIf deltaang > 0 Then
                        deltastr = deltastr & " RT."
                    Else
                        deltastr = deltastr
                    End If

                    Curverad = tmp1 / (2 * Math.Sin(Math.Abs(CurAng * 0.5)))
                    curvelen = (Curverad * R2D(Math.Abs(CurAng)) * 3.14159265358979) / 180.0
                    curverad2 = tmp1 / (2 * Math.Sin(Math.Abs(deltaang)))
                    curvelen2 = (curverad2 * R2D(Math.Abs(deltaang)) * 3.14159265358979) / 90.0

                    ' The station advances by the arc length, not the chord.
                    nsta = LSta + curvelen
                End If

                ' Curve after curve labels the vertex P.C.C., curve after straight P.C., and
                ' straight after curve P.T. Straight after straight gives P.I. The last vertex
                ' gets END STA.
                If currentBulge <> 0 Then
                    ' Both curve branches run only for a vertex before the last, because
                    ' currentBulge is forced to 0 at the last one. That keeps the read of vertex
                    ' index + 1 within the array.
                    If LastBulge <> 0 Then
                        LastAng = acadDoc.Utility.AngleFromXAxis(BackPnt, NewPnt)
                        NextPnt(0) = ppoints((index + 1) * 3)
                        NextPnt(1) = ppoints((index + 1) * 3 + 1)
                        NextPnt(2) = ppoints((index + 1) * 3 + 2)
                        ThisAng = acadDoc.Utility.AngleFromXAxis(NewPnt, NextPnt)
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
                        ' defangle stores deltaang passed through R2D, while desc carries the DMS
                        ' text with its side.
                        globalRst.Fields("defangle").Value = R2D(deltaang)
                        globalRst.Fields("desc").Value = "P.C.C. < " & deltastr
                    Else
                        LastAng = acadDoc.Utility.AngleFromXAxis(BackPnt, NewPnt)
                        NextPnt(0) = ppoints((index + 1) * 3)
                        NextPnt(1) = ppoints((index + 1) * 3 + 1)
                        NextPnt(2) = ppoints((index + 1) * 3 + 2)
                        ThisAng = acadDoc.Utility.AngleFromXAxis(NewPnt, NextPnt)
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
                        globalRst.Fields("defangle").Value = R2D(deltaang)
                        globalRst.Fields("desc").Value = "P.C. < " & deltastr

                    End If
                Else
                    ' For a straight segment after a curve, the P.T. row uses deltaang and
                    ' deltastr as set while the arc above was measured, since LastBulge is
                    ' non-zero here.
                    If LastBulge <> 0 Then
                        stastr = Format(nsta, "#0+00.00")
                        If index <> NoOfIndices - 1 Then
                            globalRst.Fields("defangle").Value = R2D(deltaang)
                            globalRst.Fields("desc").Value = "P.T. < " & deltastr
                        Else
                            globalRst.Fields("defangle").Value = 0.0
                            globalRst.Fields("desc").Value = "END STA."
                            ' The end station is kept, scaled by UnitSF, as both the horizontal
                            ' and the slope end station. The two are equal because the chord
                            ' ignores z.
                            endHorSta = nsta * UnitSF
                            endSlopeSta = nsta * UnitSF
                        End If
                    Else
                        If index <> NoOfIndices - 1 Then
                            LastAng = acadDoc.Utility.AngleFromXAxis(BackPnt, NewPnt)
                            NextPnt(0) = ppoints((index + 1) * 3)
                            NextPnt(1) = ppoints((index + 1) * 3 + 1)
                            NextPnt(2) = ppoints((index + 1) * 3 + 2)
                            ThisAng = acadDoc.Utility.AngleFromXAxis(NewPnt, NextPnt)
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
                            globalRst.Fields("defangle").Value = R2D(deltaang)
                            globalRst.Fields("desc").Value = "P.I. < " & deltastr
                        Else
                            stastr = Format(nsta, "#0+00.00")
                            globalRst.Fields("defangle").Value = 0.0
                            globalRst.Fields("desc").Value = "END STA."
                            endHorSta = nsta * UnitSF
                            endSlopeSta = nsta * UnitSF
                        End If
                    End If
                End If
                ' Stored stations are multiplied by UnitSF while LSta stays unscaled, so scaling
                ' does not compound from vertex to vertex. For example, a running station of 250
                ' with UnitSF 2 stores 500.
                globalRst.Fields("station").Value = nsta * UnitSF
                globalRst.Fields("eqstation").Value = nsta * UnitSF
                globalRst.Fields("slopestation").Value = nsta * UnitSF
                globalRst.Update()

                ' The current vertex and bulge become the previous ones for the next pass. Without
                ' this, every segment would be measured from the first vertex.
                LSta = nsta
                BackPnt(0) = NewPnt(0)
                BackPnt(1) = NewPnt(1)
                BackPnt(2) = NewPnt(2)

                LastBulge = currentBulge
            Next index
            Finally
                ' A row still in AddNew after an exception is cancelled so the recordset closes
                ' with no pending edit. Rows already passed to Update stay written.
                If globalRst.EditMode <> EditModeEnum.adEditNone Then globalRst.CancelUpdate()
                globalRst.Close()
            End Try
        End With
    End Sub

    ''' <summary>
    ''' Adds one 'Write Alignment' row to TriggerEvents for alignID, with the current user name, the
    ''' current time, ProjectID and the replace flag. IDRange repeats the id on both sides, so 42
    ''' gives '42-42'.
    ''' </summary>
    Private Sub InsertAligmentIntoTriggerEvent(replace As Boolean)
        Dim ra As Integer
        Dim idRange As String = alignID.ToString() + "-" + alignID.ToString()
        ' The shared connection is opened with DwgDB only if it is closed, and it stays open
        ' afterwards.
        If globalDbs.State = ADODB.ObjectStateEnum.adStateClosed Then globalDbs.Open(DwgDB)
        ' Single quotes in the user name are doubled so that a name containing an apostrophe stays
        ' inside its string literal.
        Dim sql As String = "INSERT INTO [TriggerEvents] " +
                                            "([EventName], [AID], [IDRange], [Triggered_By], [Date_Triggered], [ProjID], [Replace]) " +
                                        "VALUES " +
                                            "('Write Alignment', " + CStr(alignID) + ", '" + idRange + "', " + "'" + Environment.UserName.Replace("'", "''") + "', " + "'" + FormatDateTime(Now(), DateFormat.GeneralDate) + "', " + CStr(ProjectID) + ", " + CStr(replace) + ")"
        ' CStr of a Boolean gives "True" or "False". For SQL Server these words are turned into 1
        ' and 0, and other connection types receive the words as they are.
        If ConnectionType = BSD_DataTypes.ConnectionType.SQLServer Then sql = sql.Replace("False", 0).Replace("True", 1)
        ' ra receives the number of affected rows, which is not checked afterwards.
        globalDbs.Execute(sql, ra)
    End Sub

    ''' <summary>
    ''' Builds the same TriggerEvents insert as InsertAligmentIntoTriggerEvent, with 'KML' as the
    ''' event name.
    ''' </summary>
    Private Sub InsertKMLIntoTriggerEvent(replace As Boolean)
        Dim ra As Integer
        Dim idRange As String = alignID.ToString() + "-" + alignID.ToString()
        If globalDbs.State = ADODB.ObjectStateEnum.adStateClosed Then globalDbs.Open(DwgDB)
        Dim sql As String = "INSERT INTO [TriggerEvents] " +
                                            "([EventName], [AID], [IDRange], [Triggered_By], [Date_Triggered], [ProjID], [Replace]) " +
                                        "VALUES " +
                                            "('KML', " + CStr(alignID) + ", '" + idRange + "', " + "'" + Environment.UserName.Replace("'", "''") + "', " + "'" + FormatDateTime(Now(), DateFormat.GeneralDate) + "', " + CStr(ProjectID) + ", " + CStr(replace) + ")"
        If ConnectionType = BSD_DataTypes.ConnectionType.SQLServer Then sql = sql.Replace("False", 0).Replace("True", 1)
        globalDbs.Execute(sql, ra)
    End Sub

End Class
