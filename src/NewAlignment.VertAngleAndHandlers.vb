' Records a selected polyline's vertices as alignment point rows, computes slope angles, and
' handles the NewAlignment form's editor and toolbar events. WritePolylineold walks the polyline
' one vertex at a time and carries the previous point, bulge and station from pass to pass, so
' each row gets a running station and a label such as P.C., P.C.C., P.T., P.I. or END STA.
' SelectAlignmentNET prompts for one polyline inside a transaction. CalcVertAngle, with ArcSin,
' turns a 3D segment into a signed vertical angle. The remaining handlers re-run CheckEnableSelect
' when an input changes, save the default material, reopen the materials dialog and show or hide
' the parent alignment picker for reroutes.
Imports DevExpress.XtraBars

Imports Autodesk.AutoCAD
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry

Partial Public Class NewAlignment
    Inherits DevExpress.XtraEditors.XtraForm


        ''' <summary>
        ''' Passed to Application.ShowModalDialog by BtnEditMaterials_ItemClick, so it must hold the
        ''' materials form before that button is clicked.
        ''' </summary>
        Public MainForm As Object

    ''' <summary>
    ''' Adds one recordset row per polyline vertex. The first row is the begin station, taken from
    ''' the form's station boxes. Each later row's station is the previous station plus the length
    ''' of the segment arriving at it, and the row also gets a deflection angle and a label.
    ''' Geometry comes from the flat Coordinates array (x0, y0, x1, y1, ...) and from GetBulge.
    ''' </summary>
    Private Function WritePolylineold(ByVal objalign As Object)

            Dim acadapp As Autodesk.AutoCAD.Interop.AcadDocument
            acadapp = Application.DocumentManager.MdiActiveDocument.GetAcadDocument

            Dim lwpPoly As Object = objalign

            ' Coordinates holds x,y pairs, so the vertex count is half the array length; e.g.
            ' indices 0..5 give Max 6, Min 0 and NoOfIndices 3.
            Max = UBound(lwpPoly.Coordinates) + 1
            Min = LBound(lwpPoly.Coordinates)
            NoOfIndices = (Max - Min) / 2

            ' Opened once for the whole walk; every vertex row below is added and updated through
            ' this same recordset.
            globalRst.Open(SqlPoint, globalDbs, 1, 3)

            globalRst.AddNew()
            ppoints = objalign.Coordinates

        ' A bulge belongs to the segment that starts at its vertex, so bulge 0 describes the first
        ' segment; zero means that segment is straight.
        currentBulge = objalign.GetBulge(0)
        If Not currentBulge = 0 Then

            globalRst.Fields("bulge").Value = currentBulge

        Else
            globalRst.Fields("bulge").Value = 0.0
        End If

        ' From here on LastBulge always describes the segment arriving at the vertex being
        ' written, which decides whether its station advances by chord or by arc length.
        LastBulge = currentBulge

        globalRst.Fields("x").Value = ppoints(0)
        globalRst.Fields("y").Value = ppoints(1)
        globalRst.Fields("z").Value = 0.0


        ' Latitude and longitude are written only when a projection is set; otherwise those fields
        ' are left unset.
        If ProjectionParam <> "" Then
            glbU.calc_LL(ppoints(0), ppoints(1), lat, lng)

            globalRst.Fields("lat").Value = lat
            globalRst.Fields("long").Value = lng

        End If

        globalRst.Fields("aid").Value = NewAlignID
        ' CDbl throws on an empty or non-numeric station box, and the exception leaves the method
        ' after the recordset was opened and a row added.
        globalRst.Fields("station").Value = CDbl(Tbbstation1.Text)
        globalRst.Fields("eqstation").Value = CDbl(tbBstation1.Text)
        globalRst.Fields("slopestation").Value = CDbl(TbbsStation1.Text)

            globalRst.Fields("offset").Value = 0.0

            globalRst.Fields("type").Value = 0

            globalRst.Fields("event_id").Value = ENTID
            globalRst.Fields("ssid").Value = ssid
            globalRst.Fields("line_no").Value = lineno
            globalRst.Fields("stadisplay").Value = 1
            globalRst.Fields("defangle").Value = 0.0
            stastr = Format(BegStaHor, "#0+00.00")
            globalRst.Fields("desc").Value = "BEGIN STA."
            globalRst.Fields("code").Value = "CLDEF"
            globalRst.Update()
            ' MoveLast after Update is relied on to land on the row just inserted, whose pid is
            ' read into iPntID.
            globalRst.MoveLast()

            iPntID = globalRst.Fields("pid").Value

            BackPnt(0) = ppoints(0)
            BackPnt(1) = ppoints(1)
            BackPnt(2) = 0


            insPnt(0) = ppoints(0)
            insPnt(1) = ppoints(1)
            insPnt(2) = 0
            ' Stationing of later rows starts from BegStaHor, not from the text boxes used for the
            ' first row.
            LSta = BegStaHor
            LastAng = ThisAng

            ' Runs once per remaining vertex; with a single vertex the range 1 To 0 is empty and
            ' only the begin row is written.
            For I = 1 To NoOfIndices - 1

                globalRst.AddNew()
                If I <> NoOfIndices - 1 Then

                    currentBulge = objalign.GetBulge(I)

                    If Not currentBulge = 0 Then
                        globalRst.Fields("bulge").Value = currentBulge
                    Else

                        globalRst.Fields("bulge").Value = 0.0
                    End If

                Else
                    ' The last vertex starts no segment, so its bulge is forced to 0 and its bulge
                    ' field is left unset; this also keeps every branch below that reads vertex I
                    ' + 1 from running on the last vertex.
                    currentBulge = 0
                End If

                globalRst.Fields("x").Value = ppoints(I * 2)
                globalRst.Fields("y").Value = ppoints(I * 2 + 1)

                globalRst.Fields("z").Value = 0.0

                If ProjectionParam <> "" Then
                    glbU.calc_LL(ppoints(I * 2), ppoints(I * 2 + 1), lat, lng)

                    globalRst.Fields("lat").Value = lat
                    globalRst.Fields("long").Value = lng

                End If

                globalRst.Fields("offset").Value = 0.0
                globalRst.Fields("type").Value = 0
                globalRst.Fields("code").Value = "CLDEF"
                globalRst.Fields("ssid").Value = ssid
                globalRst.Fields("line_no").Value = lineno
                globalRst.Fields("event_id").Value = ENTID
                globalRst.Fields("stadisplay").Value = 1


                NewPnt(0) = ppoints(I * 2)
                NewPnt(1) = ppoints(I * 2 + 1)
                NewPnt(2) = 0


                globalRst.Fields("aid").Value = NewAlignID

            tmpx = Math.Abs(NewPnt(0) - BackPnt(0))
            tmpy = Math.Abs(NewPnt(1) - BackPnt(1))
            tmpx = tmpx * tmpx
            tmpy = tmpy * tmpy
            ' Straight-line chord between the previous and the current vertex.
            tmp1 = Math.Sqrt(tmpx + tmpy)

            ' Straight incoming segment: the station advances by the chord.
            If LastBulge = 0 Then
                nsta = tmp1 + LSta

            Else

                pt1 = New Point2d(BackPnt(0), BackPnt(1))
                pt2 = New Point2d(NewPnt(0), NewPnt(1))

                ' The deflection angle is the change of direction from the incoming chord to the
                ' outgoing chord; the last vertex has no outgoing chord, so its deflection is zero.
                LastAng = pt1.GetVectorTo(pt2).Angle

                If I <> NoOfIndices - 1 Then
                    NextPnt(0) = ppoints((I + 1) * 2)
                    NextPnt(1) = ppoints((I + 1) * 2 + 1)
                    NextPnt(2) = 0

                    pt1 = New Point2d(NewPnt(0), NewPnt(1))
                    pt2 = New Point2d(NextPnt(0), NextPnt(1))

                    ThisAng = pt1.GetVectorTo(pt2).Angle

                    deltaang = BSD_Cmath.CalcDelta(LastAng, ThisAng, False)
                Else
                    deltaang = 0
                End If

                ' Included arc angle from the bulge (bulge = tan(angle/4)); e.g. bulge 1 gives
                ' 4*Atan(1) = pi, a half circle.
                CurAng = 4 * Math.Atan(Math.Abs(LastBulge))

                ' This text and deltaang are reused unchanged for the P.T. label below when the
                ' segment leaving this vertex is straight.
                deltastr = acadapp.Utility.AngleToString(Math.Abs(deltaang), 1, 4)

                ' The sign of the deflection picks the side: negative reads LT., positive reads
                ' RT., and zero leaves no text at all.
                If deltaang < 0 Then
                    deltastr &= " LT."
                ElseIf deltaang > 0 Then
                    deltastr &= " RT."
                Else
                    deltastr = ""
                End If

                ' Radius from chord and included angle, R = c / (2 sin(angle/2)); chord 10 with
                ' bulge 1 gives R = 10 / (2 * sin(pi/2)) = 5.
                Curverad = tmp1 / (2 * (Math.Sin(Math.Abs(CurAng * 0.5))))

                curvelen = Curverad * BSD_Cmath.R2D(System.Math.Abs(CurAng)) * 3.14159265358979 / 180

                curverad2 = tmp1 / (2 * Math.Sin(Math.Abs(deltaang)))

                curvelen2 = curverad2 * BSD_Cmath.R2D(Math.Abs(deltaang)) * 3.14159265358979 / 90

                nsta = LSta + curvelen

            End If

            ' Labels the vertex by the segments on either side: an arc after an arc is P.C.C., an
            ' arc after a straight is P.C., a straight after an arc is P.T., and a straight after
            ' a straight is P.I. The last vertex is always END STA., whatever arrives at it.
            If Not currentBulge = 0 Then

                If Not LastBulge = 0 Then

                    pt1 = New Point2d(BackPnt(0), BackPnt(1))
                    pt2 = New Point2d(NewPnt(0), NewPnt(1))

                    LastAng = pt1.GetVectorTo(pt2).Angle

                    NextPnt(0) = ppoints((I + 1) * 2)
                    NextPnt(1) = ppoints((I + 1) * 2 + 1)
                    NextPnt(2) = 0

                    pt1 = New Point2d(NewPnt(0), NewPnt(1))
                    pt2 = New Point2d(NextPnt(0), NextPnt(1))

                    ThisAng = pt1.GetVectorTo(pt2).Angle

                    deltaang = BSD_Cmath.CalcDelta(LastAng, ThisAng, False)

                    deltastr = acadapp.Utility.AngleToString(Math.Abs(deltaang), 1, 4)

                    If deltaang < 0 Then
                        deltastr &= " LT."
                    ElseIf deltaang > 0 Then
                        deltastr &= " RT."
                    Else
                        deltastr = ""
                    End If

                    ' The stored angle is BSD_Cmath.R2D of the signed delta, so the sign keeps
                    ' left or right while the description shows only the absolute value.
                    globalRst.Fields("defangle").Value = BSD_Cmath.R2D(deltaang)
                    stastr = Format(nsta, "#0+00.00")
                    globalRst.Fields("desc").Value = "P.C.C. < " & deltastr

                Else


                    pt1 = New Point2d(BackPnt(0), BackPnt(1))
                    pt2 = New Point2d(NewPnt(0), NewPnt(1))

                    LastAng = pt1.GetVectorTo(pt2).Angle

                    NextPnt(0) = ppoints((I + 1) * 2)
                    NextPnt(1) = ppoints((I + 1) * 2 + 1)
                    NextPnt(2) = 0

                    pt1 = New Point2d(NewPnt(0), NewPnt(1))
                    pt2 = New Point2d(NextPnt(0), NextPnt(1))

                    ThisAng = pt1.GetVectorTo(pt2).Angle

                    deltaang = BSD_Cmath.CalcDelta(LastAng, ThisAng, False)

                    deltastr = acadapp.Utility.AngleToString(Math.Abs(deltaang), 1, 4)

                    If deltaang < 0 Then
                        deltastr &= " LT."
                    ElseIf deltaang > 0 Then
                        deltastr &= " RT."
                    Else
                        deltastr = ""
                    End If


                    stastr = Format(nsta, "#0+00.00")

                    globalRst.Fields("defangle").Value = BSD_Cmath.R2D(deltaang)

                    globalRst.Fields("desc").Value = "P.C. < " & deltastr

                End If
            Else

                If Not LastBulge = 0 And Not I = NoOfIndices - 1 Then
                    stastr = Format(nsta, "#0+00.00")
                    globalRst.Fields("defangle").Value = BSD_Cmath.R2D(deltaang)
                    globalRst.Fields("desc").Value = "P.T. < " & deltastr
                Else

                    If Not I = NoOfIndices - 1 Then
                        pt1 = New Point2d(BackPnt(0), BackPnt(1))
                        pt2 = New Point2d(NewPnt(0), NewPnt(1))

                        LastAng = pt1.GetVectorTo(pt2).Angle

                        NextPnt(0) = ppoints((I + 1) * 2)
                        NextPnt(1) = ppoints((I + 1) * 2 + 1)
                        NextPnt(2) = 0

                        pt1 = New Point2d(NewPnt(0), NewPnt(1))
                        pt2 = New Point2d(NextPnt(0), NextPnt(1))

                        ThisAng = pt1.GetVectorTo(pt2).Angle

                        deltaang = BSD_Cmath.CalcDelta(LastAng, ThisAng, False)

                        deltastr = acadapp.Utility.AngleToString(Math.Abs(deltaang), 1, 4)

                        If deltaang < 0 Then
                            deltastr &= " LT."
                        ElseIf deltaang > 0 Then
                            deltastr &= " RT."
                        Else
                            deltastr = ""
                        End If

                        globalRst.Fields("defangle").Value = BSD_Cmath.R2D(deltaang)
                        stastr = Format(nsta, "#0+00.00")
                        globalRst.Fields("desc").Value = "P.I. < " & deltastr
                    Else
                        globalRst.Fields("defangle").Value = 0.0
                        stastr = Format(nsta, "#0+00.00")
                        globalRst.Fields("desc").Value = "END STA."
                        ' End stations are scaled by UnitSf, like the station fields of every
                        ' vertex row.
                        endHorSta = nsta * UnitSf
                        endSlopeSta = nsta * UnitSf

                    End If
                End If


            End If

            ' All three station fields receive the same scaled running station for vertex rows.
            globalRst.Fields("station").Value = nsta * UnitSf
            globalRst.Fields("eqstation").Value = nsta * UnitSf
            globalRst.Fields("slopestation").Value = nsta * UnitSf

            globalRst.Update()
            ' Carries the current vertex, station and bulge forward; the next pass measures from
            ' them.
            LSta = nsta

            BackPnt(0) = NewPnt(0)
            BackPnt(1) = NewPnt(1)
            BackPnt(2) = 0
            LastBulge = currentBulge


        Next

        lwpPoly = Nothing
    End Function
    ''' <summary>
    ''' Prompts for a single LWPOLYLINE or POLYLINE inside a transaction and reports whether it is a
    ''' lightweight 2D polyline or a 3D polyline; for a 3D one it reads each vertex position into a
    ''' local collection.
    ''' </summary>
    Private Sub SelectAlignmentNET()

        Dim doc As Document = Application.DocumentManager.MdiActiveDocument
        Dim db As Database
        Dim transMgr As Autodesk.AutoCAD.DatabaseServices.TransactionManager = doc.TransactionManager
        Dim trans As Transaction = transMgr.StartTransaction()

        Dim ed As Editor

        ' provide filter for polylines
        Dim TypeVal As New TypedValue(DxfCode.Start, "LWPOLYLINE,POLYLINE")
        Dim typeVals(0) As TypedValue
        typeVals(0) = TypeVal

        Dim Filter As New SelectionFilter(typeVals)

        Dim o As PromptSelectionOptions = _
            New PromptSelectionOptions()

        ' SingleOnly ends the prompt after one pick, so only the first selected object is used.
        o.SingleOnly = True

        o.MessageForAdding = "Select Alignment Centerline"

        db = doc.Database
        ed = doc.Editor
        Dim ss As PromptSelectionResult = ed.GetSelection(o, _
            Filter)
        Dim objId As SelectedObject
        Dim objAlignment As DBObject


        ' A cancelled or failed prompt leaves Value as Nothing, and no object is opened.
        If Not IsNothing(ss.Value) Then
            objId = ss.Value(0)
            objAlignment = trans.GetObject(objId.ObjectId, OpenMode.ForRead)

            ' Polyline is the lightweight type; an old-style 2D POLYLINE passes the filter but
            ' matches neither test.
            If TypeOf objAlignment Is Polyline Then
                MsgBox("2d Centerline")
            ElseIf TypeOf objAlignment Is Polyline3d Then
                MsgBox("3d Centerline")
                Dim AlignPoints As New Point3dCollection
                Dim AlignPoly As Polyline3d = objAlignment
                ' Iterating a Polyline3d yields vertex ObjectIds, and each is opened through the
                ' same transaction.
                For Each vertexId As ObjectId In AlignPoly
                    Dim polyvert As PolylineVertex3d = trans.GetObject(vertexId, OpenMode.ForRead)
                    AlignPoints.Add(polyvert.Position)
                Next
            End If

        End If

        ' The transaction is disposed without Commit; only reads were made through it.
        trans.Dispose()
        transMgr.Dispose()


    End Sub

    ''' <summary>
    ''' Returns the slope angle in degrees from StartPT to EndPT, positive when EndPT is higher and
    ''' negative when lower, rounded to 8 places. Only indices 0 to 2 (x, y, z) are read. For
    ''' example, (0,0,0) to (3,0,4) gives a horizontal leg of 3 and a slope length of 5. ArcSin(3/5)
    ''' is about 36.87, so the result is 180 - 90 - 36.87 = 53.13 degrees.
    ''' </summary>
    Function CalcVertAngle(ByVal StartPT() As Double, ByVal EndPT() As Double) As Double


        'Length of chord
        Dim LengthofChord As Double

        Dim tpt1 As Double
        Dim tpt2 As Double


        tpt1 = EndPT(0) - StartPT(0)
        tpt2 = EndPT(1) - StartPT(1)

        LengthofChord = Math.Pow(Math.Abs(tpt1), 2) + Math.Pow(Math.Abs(tpt2), 2)
        LengthofChord = Math.Sqrt(LengthofChord)

        Dim LegHor As Double

        ' LegHor repeats the horizontal distance already computed for LengthofChord.
        tpt1 = EndPT(0) - StartPT(0)
        tpt2 = EndPT(1) - StartPT(1)
        LegHor = Math.Pow(Math.Abs(tpt1), 2) + Math.Pow(Math.Abs(tpt2), 2)
        LegHor = Math.Sqrt(LegHor)

        ' With a fixed 90 degree angle the cosine term is nearly zero, so LegAB becomes the
        ' slope length Sqrt(L^2 + dz^2).
        Dim AngHor As Double = 90

        'DEVELOPMENT OF THE ELEVATION DIFFERENCE
        Dim LegVert As Double
        LegVert = EndPT(2) - StartPT(2)

        'CALCULATION OF THE ANGLE IN RADIANS

        Dim TheRad As Double
        Dim CosTerm As Double

        TheRad = AngHor / 180 * 3.14159265358979
        CosTerm = 2 * LegHor * LegVert *
                        System.Math.Cos(TheRad)

        'CALCULATING OF THE SLOPE LENGTH

        Dim LegAB As Double

        ' Coincident points make LegHor and LegAB both zero, so the ratio below is 0/0 and the
        ' result is NaN.
        LegAB = Math.Sqrt(Math.Pow(LegHor, 2) + Math.Pow(LegVert, 2) - CosTerm)

        'CALCULATION OF ARCSIN

        Dim ArcSinRad As Double

        ' The ratio is the horizontal leg over the slope length, so the arcsine is the angle at
        ' the upper end of the triangle, and 90 minus it is the slope angle. When the argument is
        ' exactly 1, as for a level segment, ArcSin's quotient is infinite, Atan returns pi/2 and
        ' the result is 0.
        ArcSinRad = ArcSin((LegHor / LegAB) * Math.Sin(TheRad))

        'ArcSinRad * (180/PI)

        Dim ArcSinDeg As Double

        ArcSinDeg = 180 / 3.14159265358979
        ArcSinDeg = ArcSinRad * ArcSinDeg

        'CALCULATION OF THE VERTICAL ANGLE

        Dim VertAng As Double

        VertAng = 180 - AngHor - ArcSinDeg

        ' The triangle uses only magnitudes, so the sign is applied here from the z comparison;
        ' equal z gives a positive value.
        If EndPT(2) < StartPT(2) Then
            CalcVertAngle = -Math.Round(VertAng, 8)
        Else
            CalcVertAngle = Math.Round(VertAng, 8)
        End If


    End Function

    ''' <summary>
    ''' Arcsine through asin(x) = atan(x / sqrt(1 - x^2)): |x| = 1 gives plus or minus pi/2 through
    ''' an infinite quotient, and |x| &gt; 1 gives NaN.
    ''' </summary>
    Private Function ArcSin(ByVal X As Double) As Double
        ArcSin = Math.Atan(X / Math.Sqrt(1 - X ^ 2))
    End Function

    ''' <summary>
    ''' Shared by eight editors; a change in any of them re-runs CheckEnableSelect.
    ''' </summary>
    Private Sub tbname_EditValueChanged(sender As Object, e As EventArgs) Handles _
        tbDesc.EditValueChanged, tbName.EditValueChanged, _
        TbBegMp.EditValueChanged, TbBstation2.EditValueChanged, _
        TbBSstation2.EditValueChanged, LUMatdesc.EditValueChanged, _
        Tbbstation1.EditValueChanged, Tbbsstation1.EditValueChanged

        Call CheckEnableSelect()

    End Sub

    Private Sub NewAlignmentForm_LostFocus(sender As Object, e As EventArgs) Handles Me.LostFocus

        HasLostFocus = True

    End Sub


    Private Sub btnDefault_ItemClick(sender As Object, e As ItemClickEventArgs) Handles btnDefault.ItemClick
        ' Passes the material lookup's current EditValue as DefaultMatKey under the AlignmentDB
        ' and AlignDBDefaults keys, as is, even when nothing is selected.
        US.SaveSettings("AlignmentDB", "AlignDBDefaults", "DefaultMatKey", LUMatdesc.EditValue,
                                "ALIGNDB", "ALIGNDB", "GLOBAL", "DEFAULT MATERIAL KEY (MATKEY)", "GLOBAL", False)
    End Sub

    Private Sub BtnEditMaterials_ItemClick(ByVal sender As System.Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles BtnEditMaterials.ItemClick
        ' The flag is set before the dialog opens, and because ShowModalDialog blocks,
        ' GetMaterials runs only after the dialog has closed.
        bNewAlignment = True
        Application.ShowModalDialog(MainForm)
        GetMaterials()
    End Sub
    Private Sub cbLineType_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles cbLineType.SelectedIndexChanged
        ' Only the exact text Reroute shows the parent alignment picker and calls
        ' glbU.GetAlignments and then PopulateAid(0); a null selection or any other item hides the
        ' picker.
        If cbLineType.SelectedItem IsNot Nothing AndAlso cbLineType.SelectedItem.ToString() = "Reroute" Then
            lblParent.Visible = True
            CboAlignments.Visible = True
            glbU.GetAlignments()
            PopulateAid(0)
        Else
            lblParent.Visible = False
            CboAlignments.Visible = False
        End If
    End Sub
End Class
