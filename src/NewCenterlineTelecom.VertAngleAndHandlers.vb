' Turns a drawn polyline centerline into stationed point rows in a database recordset, and holds
' helper routines and event handlers for the new-alignment form. WritePolylineold walks the
' vertices in order. For each straight leg it adds the chord length to the running station, and
' for each bulged leg it adds the arc length. It labels each vertex by how its arriving and
' leaving segments combine. It relies on recordset, connection, IDs and unit scale that are set
' outside it before the call. SelectAlignmentNET prompts for one polyline and, for a 3D polyline,
' reads its vertex positions in a read-only transaction. CalcVertAngle gives a signed slope angle
' in degrees between two 3D points, and the handlers keep the form's controls and settings in step
' with user edits.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry

Imports Autodesk.Windows
Imports Autodesk.AutoCAD.EditorInput
Imports DevExpress.XtraEditors
Imports DevExpress.XtraBars
Imports ADODB

Imports System.ComponentModel
Imports Autodesk.AutoCAD.Runtime


Partial Public Class NewCenterlineTelecom
    Inherits DevExpress.XtraEditors.XtraForm

    ''' <summary>
    ''' Held as Object but cast to Form when the materials editor is shown, so it must hold a Form
    ''' by then or the cast throws.
    ''' </summary>
    Public MainForm As Object

    ''' <summary>
    ''' Inserts one recordset row per vertex of objalign, which must expose a flat Coordinates array
    ''' and GetBulge. The first row is BEGIN STA and the last is END STA, and each row between gets
    ''' a station and a curve or angle label.
    ''' </summary>
    Private Function WritePolylineold(objalign As Object)

        Dim pDoc As Autodesk.AutoCAD.Interop.AcadDocument = CType(Autodesk.AutoCAD.ApplicationServices.DocumentExtension.GetAcadDocument(Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument), Autodesk.AutoCAD.Interop.AcadDocument)

        With objalign
            ' Coordinates is flat x,y pairs: 4 vertices give indices 0..7, so Max = 8, Min = 0 and
            ' NoOfIndices = 4.
            Max = UBound(.Coordinates) + 1
            Min = LBound(.Coordinates)
            NoOfIndices = (Max - Min) / 2
            'Open table
            globalRst.Open(SqlPoint, globalDbs, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockOptimistic)
            'Start new
            globalRst.AddNew()
            ' Vertex k sits at ppoints(2k) and ppoints(2k + 1).
            ppoints = objalign.Coordinates
            ' The bulge of vertex 0 describes the leg leaving it, and LastBulge carries it into
            ' the loop so the first leg is measured as arc or line.
            currentBulge = .GetBulge(0) 'first vertex
            If currentBulge <> 0.0# Then
                globalRst.Fields("bulge").Value = currentBulge
            Else
                globalRst.Fields("bulge").Value = 0.0#
            End If
            LastBulge = currentBulge
            'WRITE POINT 0
            globalRst.Fields("x").Value = ppoints(0) ' point.X
            globalRst.Fields("y").Value = ppoints(1) ' point.Y
            globalRst.Fields("z").Value = 0.0# ' point.Z
            If ProjectionParam <> "" Then
                glbU.calc_LL(ppoints(0), ppoints(1), lat, lng)
                globalRst.Fields("lat").Value = lat
                globalRst.Fields("long").Value = lng
            End If
            globalRst.Fields("aid").Value = NewAlignID
            ' CDbl on the start-station text throws if the text is not numeric, and only this
            ' first row takes its station from the text box.
            globalRst.Fields("station").Value = CDbl(Tbbstation1.Text)
            globalRst.Fields("eqstation").Value = CDbl(Tbbstation1.Text)
            globalRst.Fields("slopestation").Value = CDbl(Tbbstation1.Text)
            globalRst.Fields("offset").Value = 0.0#
            globalRst.Fields("type").Value = 0 'normal stationing station
            globalRst.Fields("event_id").Value = ENTID
            globalRst.Fields("ssid").Value = ssid
            globalRst.Fields("line_no").Value = lineno
            globalRst.Fields("stadisplay").Value = 1
            globalRst.Fields("defangle").Value = 0.0#

            stastr = Format(BegStaHor, "#0+00.00")
            globalRst.Fields("desc").Value = "BEGIN STA."
            globalRst.Fields("code").Value = "CLDEF"
            globalRst.Update()

            ' After Update, the pid of the last record is taken as the key of the row just added.
            globalRst.MoveLast()
            iPntID = globalRst.Fields("pid").Value

            ' BackPnt holds the previous vertex, and each loop pass measures from it to the
            ' current one.
            BackPnt(0) = ppoints(0)
            BackPnt(1) = ppoints(1)
            BackPnt(2) = 0.0#

            'Keep first point to calculate the insertion angle
            insPnt(0) = ppoints(0)
            insPnt(1) = ppoints(1)
            insPnt(2) = 0.0#

            ' LSta accumulates stations in drawing units, and UnitSF is applied only when values
            ' are stored.
            LSta = BegStaHor
            LastAng = ThisAng

            ' Vertex 0 was written above, so the loop starts at 1 and runs to the last vertex.
            For i As Long = 1 To NoOfIndices - 1
                'Start new
                globalRst.AddNew()


                ' The last vertex has no leaving leg, so currentBulge is forced to zero and its
                ' bulge field is not set here.
                If i <> NoOfIndices - 1 Then
                    'if last vertex, no bulge (of course)
                    currentBulge = .GetBulge(i)
                    If currentBulge <> 0.0# Then
                        globalRst.Fields("bulge").Value = currentBulge
                    Else
                        globalRst.Fields("bulge").Value = 0.0#
                    End If
                Else
                    currentBulge = 0.0#
                End If

                'WRITE THIS POINT
                globalRst.Fields("x").Value = ppoints(i * 2)
                globalRst.Fields("y").Value = ppoints(i * 2 + 1)
                globalRst.Fields("z").Value = 0.0#

                If ProjectionParam <> "" Then
                    glbU.calc_LL(ppoints(i * 2), ppoints(i * 2 + 1), lat, lng)
                    globalRst.Fields("lat").Value = lat
                    globalRst.Fields("long").Value = lng
                End If
                globalRst.Fields("offset").Value = 0.0#
                globalRst.Fields("type").Value = 0 'normal stationing station
                globalRst.Fields("code").Value = "CLDEF"
                globalRst.Fields("ssid").Value = ssid
                globalRst.Fields("line_no").Value = lineno
                globalRst.Fields("event_id").Value = ENTID
                globalRst.Fields("stadisplay").Value = 1

                NewPnt(0) = ppoints(i * 2)
                NewPnt(1) = ppoints(i * 2 + 1)
                NewPnt(2) = 0.0#
                globalRst.Fields("aid").Value = NewAlignID
                'NEED TO CALCULATE DISTANCE BETWEEN VERTICES TO CALCULATE STATION
                'a^2 + b^2 = c^2

                tmpx = Math.Abs(NewPnt(0) - BackPnt(0))
                tmpy = Math.Abs(NewPnt(1) - BackPnt(1))
                tmpx *= tmpx
                tmpy *= tmpy

                tmp1 = Math.Sqrt(tmpx + tmpy)

                ' LastBulge belongs to the leg arriving at this vertex, so it decides whether the
                ' station advances by chord or by arc length.
                If LastBulge = 0.0# Then
                    nsta = tmp1 + LSta
                Else
                    'THESE ARE NEEDED FOR PC SECTION
                    pt1 = New Point2d(BackPnt(0), BackPnt(1))
                    pt2 = New Point2d(NewPnt(0), NewPnt(1))
                    LastAng = pt1.GetVectorTo(pt2).Angle

                    ' At the last vertex there is no next leg, so the outgoing direction is taken
                    ' to be the incoming one.
                    If i + 1 < NoOfIndices Then
                        NextPnt(0) = ppoints((i + 1) * 2)
                        NextPnt(1) = ppoints((i + 1) * 2 + 1)
                        NextPnt(2) = 0.0#

                        pt1 = New Point2d(NewPnt(0), NewPnt(1))
                        pt2 = New Point2d(NextPnt(0), NextPnt(1))
                        ThisAng = pt1.GetVectorTo(pt2).Angle
                    Else
                        ThisAng = LastAng
                    End If

                    deltaang = BSD_Cmath.CalcDelta(LastAng, ThisAng, False)

                    ' A bulge is the tangent of a quarter of the included angle, so bulge 1 gives
                    ' CurAng = 4·atan(1) = π, a half circle.
                    CurAng = 4.0# * Math.Atan(Math.Abs(LastBulge))

                    ' The deflection text is degrees-minutes-seconds at precision 4, suffixed LT.
                    ' for a negative delta and RT. for a positive one, and left empty for zero.
                    deltastr = pDoc.Utility.AngleToString(Math.Abs(deltaang), Autodesk.AutoCAD.Interop.Common.AcAngleUnits.acDegreeMinuteSeconds, 4)
                    If deltaang < 0.0# Then
                        deltastr &= " LT."
                    ElseIf deltaang > 0.0# Then
                        deltastr &= " RT."
                    Else
                        deltastr = ""
                    End If

                    ' Radius from chord and included angle: for a chord of 10 and CurAng = π,
                    ' Curverad = 10 / (2·sin(π/2)) = 5.
                    Curverad = tmp1 / (2.0# * Math.Sin(Math.Abs(CurAng * 0.5#)))
                    curvelen = Curverad * BSD_Cmath.R2D(Math.Abs(CurAng)) * Math.PI / 180

                    curverad2 = tmp1 / (2.0# * Math.Sin(Math.Abs(deltaang)))
                    curvelen2 = curverad2 * BSD_Cmath.R2D(Math.Abs(deltaang)) * Math.PI / 90

                    ' An arc leg advances the station by curvelen rather than by the chord tmp1.
                    nsta = LSta + curvelen
                End If

                ' currentBulge describes the segment leaving this vertex and LastBulge the segment
                ' arriving at it, and together they pick the label. Arc after arc is P.C.C., arc
                ' after line is P.C., line after arc is P.T., line after line is P.I., and the
                ' last vertex is END STA.
                If currentBulge <> 0.0# Then 'currently in arc
                    If LastBulge <> 0.0# Then  'existing arc
                        'REDO THIS ON NEW ANGLE SET <NEW PC> P.I. <NEW PT>
                        pt1 = New Point2d(BackPnt(0), BackPnt(1))
                        pt2 = New Point2d(NewPnt(0), NewPnt(1))
                        LastAng = pt1.GetVectorTo(pt2).Angle

                        ' currentBulge is nonzero only when i is not the last vertex, so vertex i
                        ' + 1 exists here.
                        NextPnt(0) = ppoints((i + 1) * 2)
                        NextPnt(1) = ppoints((i + 1) * 2 + 1)
                        NextPnt(2) = 0.0#

                        pt1 = New Point2d(NewPnt(0), NewPnt(1))
                        pt2 = New Point2d(NextPnt(0), NextPnt(1))
                        ThisAng = pt1.GetVectorTo(pt2).Angle

                        deltaang = BSD_Cmath.CalcDelta(LastAng, ThisAng, False)

                        deltastr = pDoc.Utility.AngleToString(Math.Abs(deltaang), Autodesk.AutoCAD.Interop.Common.AcAngleUnits.acDegreeMinuteSeconds, 4)
                        If deltaang < 0.0# Then
                            deltastr &= " LT."
                        ElseIf deltaang > 0.0# Then
                            deltastr &= " RT."
                        Else
                            deltastr = ""
                        End If
                        globalRst.Fields("defangle").Value = BSD_Cmath.R2D(deltaang)
                        'SOMETHING WRONG WITH NEXT STA-NEW DEFLECTION
                        stastr = Format(nsta, "#0+00.00")
                        ' stastr is formatted like 1234.5 → 12+34.50, station-plus notation.
                        globalRst.Fields("desc").Value = "P.C.C. < " & deltastr
                    Else
                        'THESE ARE NEEDED FOR PC SECTION
                        pt1 = New Point2d(BackPnt(0), BackPnt(1))
                        pt2 = New Point2d(NewPnt(0), NewPnt(1))
                        LastAng = pt1.GetVectorTo(pt2).Angle

                        NextPnt(0) = ppoints((i + 1) * 2)
                        NextPnt(1) = ppoints((i + 1) * 2 + 1)
                        NextPnt(2) = 0.0#

                        pt1 = New Point2d(NewPnt(0), NewPnt(1))
                        pt2 = New Point2d(NextPnt(0), NextPnt(1))
                        ThisAng = pt1.GetVectorTo(pt2).Angle

                        deltaang = BSD_Cmath.CalcDelta(LastAng, ThisAng, False)

                        deltastr = pDoc.Utility.AngleToString(Math.Abs(deltaang), Autodesk.AutoCAD.Interop.Common.AcAngleUnits.acDegreeMinuteSeconds, 4)
                        If deltaang < 0.0# Then
                            deltastr &= " LT."
                        ElseIf deltaang > 0.0# Then
                            deltastr &= " RT."
                        Else
                            deltastr = ""
                        End If
                        stastr = Format(nsta, "#0+00.00")
                        globalRst.Fields("defangle").Value = BSD_Cmath.R2D(deltaang)
                        globalRst.Fields("desc").Value = "P.C. < " & deltastr
                    End If
                Else
                    'NOT IN AN ARC-WRITE DELTA STATION AT < NEW PT
                    If LastBulge <> 0.0# And i <> NoOfIndices - 1 Then
                        stastr = Format(nsta, "#0+00.00")
                        globalRst.Fields("defangle").Value = BSD_Cmath.R2D(deltaang)
                        globalRst.Fields("desc").Value = "P.T. < " & deltastr
                    Else
                        ' The P.I. case recomputes both leg directions, because on a
                        ' line-after-line vertex the station block set no angles.
                        If i <> NoOfIndices - 1 Then
                            'REDO THIS ON NEW ANGLE SET
                            pt1 = New Point2d(BackPnt(0), BackPnt(1))
                            pt2 = New Point2d(NewPnt(0), NewPnt(1))
                            LastAng = pt1.GetVectorTo(pt2).Angle
                            NextPnt(0) = ppoints((i + 1) * 2)
                            NextPnt(1) = ppoints((i + 1) * 2 + 1)
                            NextPnt(2) = 0.0#

                            pt1 = New Point2d(NewPnt(0), NewPnt(1))
                            pt2 = New Point2d(NextPnt(0), NextPnt(1))
                            ThisAng = pt1.GetVectorTo(pt2).Angle

                            deltaang = BSD_Cmath.CalcDelta(LastAng, ThisAng, False)

                            deltastr = pDoc.Utility.AngleToString(Math.Abs(deltaang), Autodesk.AutoCAD.Interop.Common.AcAngleUnits.acDegreeMinuteSeconds, 4)
                            If deltaang < 0.0# Then
                                deltastr &= " LT."
                            ElseIf deltaang > 0.0# Then
                                deltastr &= " RT."
                            Else
                                deltastr = ""
                            End If
                            globalRst.Fields("defangle").Value = BSD_Cmath.R2D(deltaang)
                            stastr = Format(nsta, "#0+00.00")
                            globalRst.Fields("desc").Value = "P.I. < " & deltastr

                        Else
                            globalRst.Fields("defangle").Value = 0.0#
                            stastr = Format(nsta, "#0+00.00")
                            globalRst.Fields("desc").Value = "END STA."
                            ' The end stations are kept scaled, matching what is written to the
                            ' station fields below.
                            endHorSta = nsta * UnitSF
                            endSlopeSta = nsta * UnitSF
                        End If
                    End If
                End If

                ' Station, equation station and slope station all get the same scaled value here.
                globalRst.Fields("station").Value = nsta * UnitSF
                globalRst.Fields("eqstation").Value = nsta * UnitSF
                globalRst.Fields("slopestation").Value = nsta * UnitSF
                globalRst.Update()

                'For next calculation
                LSta = nsta

                BackPnt(0) = NewPnt(0)
                BackPnt(1) = NewPnt(1)
                BackPnt(2) = 0.0#

                LastBulge = currentBulge

            Next i

        End With
    End Function

    ''' <summary>
    ''' Prompts for a single polyline and branches on its runtime type, gathering vertex positions
    ''' for a 3D polyline inside a transaction that is never committed.
    ''' </summary>
    Private Sub SelectAlignmentNET()

        Dim acCurDb As Database
        Dim acDoc As Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        Dim acTransMgr As Autodesk.AutoCAD.DatabaseServices.TransactionManager = acDoc.TransactionManager
        ' The transaction is started before the prompt, so the Dispose calls at the end run on the
        ' cancel path too.
        Dim acTrans As Transaction = acTransMgr.StartTransaction

        Dim acEd As Editor
        Dim dbObj As DBObject
        Dim popt As PromptSelectionOptions

        Dim Psr As PromptSelectionResult

        popt = New PromptSelectionOptions
        ' SingleOnly ends the prompt after one pick, so at most the first selected object is used.
        popt.SingleOnly = True
        popt.MessageForAdding = "Select Alignment Centerline"

        Dim selectedObj As SelectedObject

        Dim filterlist(0) As TypedValue
        ' DXF start names filter the pick. LWPOLYLINE opens as Polyline, while POLYLINE can be a
        ' 2D or 3D polyline, and a 2D one matches neither branch below.
        filterlist(0) = New TypedValue(DxfCode.Start, "LWPOLYLINE,POLYLINE")
        Dim filter As SelectionFilter = New SelectionFilter(filterlist)

        acCurDb = acDoc.Database
        acEd = acDoc.Editor
        Psr = acEd.GetSelection(popt, filter)

        ' Value is Nothing when the user cancels or selects nothing, and then the method just
        ' cleans up.
        If Not IsNothing(Psr.Value) Then

            selectedObj = Psr.Value(0)

            dbObj = acTrans.GetObject(selectedObj.ObjectId, OpenMode.ForRead)

            If TypeOf (dbObj) Is Polyline Then

                MsgBox("2d Centerline")

            ElseIf TypeOf (dbObj) Is Polyline3d Then

                Dim acplinep As Polyline3d

                MsgBox("3d Centerline")
                Dim acPoints As New Point3dCollection()
                acplinep = CType(dbObj, Polyline3d)
                ' Enumerating a Polyline3d yields vertex ObjectIds, and each is opened in the same
                ' transaction to read its Position.
                For Each vertexId As ObjectId In acplinep

                    Dim acPolylineVertex3d As PolylineVertex3d = CType(acTrans.GetObject(vertexId, OpenMode.ForRead), PolylineVertex3d)
                    Dim acPoint3d As Point3d = acPolylineVertex3d.Position
                    acPoints.Add(acPoint3d)
                Next

            End If
        End If

        ' Disposing without Commit aborts the transaction, which loses nothing here because every
        ' object was opened for read.
        acTrans.Dispose()
        acTransMgr.Dispose()

    End Sub
    ''' <summary>
    ''' Returns the slope angle of the leg from StartPT to EndPT in degrees, rounded to 8 places,
    ''' negative when EndPT is lower. From (0,0,0) to (3,0,4) the horizontal is 3 and the slope 5,
    ''' so it returns 53.13010235.
    ''' </summary>
    Public Function CalcVertAngle(StartPT() As Double, EndPT() As Double) As Double

        Dim LegHor As Double
        Dim LegSlp As Double

        ' Both legs are the horizontal XY distance, and the vertical rise is kept separately in
        ' LegVert.
        LegHor = Math.Sqrt(Math.Pow(Math.Abs(EndPT(0) - StartPT(0)), 2) + Math.Pow(Math.Abs(EndPT(1) - StartPT(1)), 2))
        LegSlp = Math.Sqrt(Math.Pow(Math.Abs(EndPT(0) - StartPT(0)), 2) + Math.Pow(Math.Abs(EndPT(1) - StartPT(1)), 2))
        Dim AngHor As Double
        Dim LegVert As Double
        AngHor = 90.0#
        LegVert = EndPT(2) - StartPT(2)

        Dim LegAB As Double
        Dim LegBc As Double
        Dim TriAng As Double
        Dim TheRad As Double
        Dim sOrg As Double
        Dim TriAng2 As Double

        ' Law of cosines with a right angle between horizontal and vertical. Math.Cos(π/2) is
        ' about 6e-17 rather than zero, so sOrg is tiny and LegAB is the 3D length.
        TheRad = ((AngHor) / ((180.0#))) * Math.PI
        sOrg = 2 * LegSlp * LegVert * Math.Cos(TheRad)
        LegAB = Math.Sqrt(Math.Pow(LegSlp, 2) + Math.Pow(LegVert, 2) - sOrg)
        ' The sine rule gives the angle opposite the horizontal leg, measured at the upper point
        ' between the slope and the vertical.
        sOrg = ArcSin((LegSlp / LegAB) * (Math.Sin(TheRad)))
        TriAng = (180.0# / Math.PI) * sOrg
        ' The triangle's remaining angle is the one between the slope and the horizontal. LegAB
        ' uses squares, so this is a magnitude and the sign comes from comparing Z.
        TriAng2 = 180.0# - AngHor - TriAng

        If EndPT(2) < StartPT(2) Then
            CalcVertAngle = -Math.Round(TriAng2, 8)
        Else
            CalcVertAngle = Math.Round(TriAng2, 8)
        End If

    End Function

    ''' <summary>
    ''' Arcsine via atan(X/√(1−X²)). At X = ±1 the division yields ±Infinity and Atan returns ±π/2,
    ''' while |X| &gt; 1 gives NaN.
    ''' </summary>
    Private Function ArcSin(ByVal X As Double) As Double
        Return Math.Atan(X / Math.Sqrt(1.0# - Math.Pow(X, 2)))
    End Function

    ''' <summary>
    ''' Any edit in the six listed editors re-runs CheckEnableSelect, so the select action's state
    ''' tracks the current inputs.
    ''' </summary>
    Private Sub tbname_EditValueChanged(sender As Object, e As EventArgs) Handles LUMatdesc.EditValueChanged, tbDesc.EditValueChanged, tbName.EditValueChanged, Tbbstation1.EditValueChanged, TbBegMp.EditValueChanged, TbBstation2.EditValueChanged
        CheckEnableSelect()
    End Sub

    Private Sub NewAlignmentForm_LostFocus(sender As Object, e As EventArgs) Handles Me.LostFocus
        ' The flag is only set here and is not cleared in this handler.
        HasLostFocus = True
    End Sub

    Private Sub btnDefault_ItemClick(sender As Object, e As ItemClickEventArgs) Handles btnDefault.ItemClick
        With US
            ' Stores the chosen material lookup value as the global default material key.
            .SaveSettings("AlignmentDB", "AlignDBDefaults", "DefaultMatKey", LUMatdesc.EditValue, "ALIGNDB", "ALIGNDB", "GLOBAL", "DEFAULT MATERIAL KEY (MATKEY)", "GLOBAL", False)
        End With

    End Sub

    Private Sub BtnEditMaterials_ItemClick(sender As Object, e As ItemClickEventArgs) Handles BtnEditMaterials.ItemClick
        ' The flag is set before the editor opens. ShowModalDialog blocks, so GetMaterials reloads
        ' the list only after that form closes, picking up any edits.
        bNewAlignment = True
        Autodesk.AutoCAD.ApplicationServices.Application.ShowModalDialog(CType(MainForm, Form))
        GetMaterials()
    End Sub

    Private Sub cbLineType_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cbLineType.SelectedIndexChanged
        ' The exact text "Reroute" shows the parent alignment picker and fills it, and any other
        ' line type hides it.
        If cbLineType.Text = "Reroute" Then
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
