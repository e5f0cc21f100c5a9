' Stand-in for AutoCAD's COM interop: AcadUtility (angles, polar points, coordinate systems, prompts through the Editor).
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Interop.Common

Namespace Autodesk.AutoCAD.Interop

    Public Class IAcadUtility
        Friend Owner As AcadDocument

        ' Angle of the line from Point1 to Point2, measured from the X axis, in 0 .. 2 pi.
        Public Function AngleFromXAxis(Point1 As Object, Point2 As Object) As Double
            Return AcadLine.AngleOf(ToPt(Point1), ToPt(Point2))
        End Function

        Public Function PolarPoint(Point As Object, Angle As Double, Distance As Double) As Object
            Dim p = ToPt(Point)
            Return New Double() {p.X + Distance * Math.Cos(Angle), p.Y + Distance * Math.Sin(Angle), p.Z}
        End Function

        ' As AutoCAD's angtos: the angle is taken modulo a full turn; degrees-minutes-seconds read 45d30'15"
        ' (precision 0: degrees only, 1-2: minutes, 3-4: seconds, 5 and up: decimals of seconds).
        Public Function AngleToString(Angle As Double, Unit As AcAngleUnits, precision As Integer) As String
            Dim a = Angle Mod (2 * Math.PI)
            If a < 0 Then a += 2 * Math.PI
            Dim inv = Globalization.CultureInfo.InvariantCulture
            Dim prec = Math.Max(0, Math.Min(8, precision))
            Select Case Unit
                Case AcAngleUnits.acRadians
                    Return a.ToString("F" & prec, inv) & "r"
                Case AcAngleUnits.acGrads
                    Return (a * 200 / Math.PI).ToString("F" & prec, inv) & "g"
                Case AcAngleUnits.acDegreeMinuteSeconds
                    Dim deg = a * 180 / Math.PI
                    If prec = 0 Then Return CLng(Math.Round(deg)) Mod 360 & "d"
                    If prec <= 2 Then
                        Dim mins = CLng(Math.Round(deg * 60))
                        Return (mins \ 60) Mod 360 & "d" & mins Mod 60 & "'"
                    End If
                    Dim decs = Math.Max(0, prec - 4)
                    Dim secsTotal = Math.Round(deg * 3600, decs)
                    Dim d = CLng(Math.Floor(secsTotal / 3600))
                    Dim m = CLng(Math.Floor((secsTotal - d * 3600) / 60))
                    Dim s = secsTotal - d * 3600 - m * 60
                    Return d Mod 360 & "d" & m & "'" & s.ToString("F" & decs, inv) & """"
                Case Else
                    Return (a * 180 / Math.PI).ToString("F" & prec, inv)
            End Select
        End Function

        ' World, display (the current view or active layout viewport) and paper space display coordinates.
        Public Function TranslateCoordinates(Point As Object, FromCoordSystem As AcCoordinateSystem, ToCoordSystem As AcCoordinateSystem, Displacement As Integer, Optional OCSNormal As Object = Nothing) As Object
            Dim p = ToPt(Point)
            Dim isDisp = Displacement <> 0
            If FromCoordSystem = ToCoordSystem Then Return Arr(p)
            Dim w = ToWorld(p, FromCoordSystem, isDisp, OCSNormal)
            Return Arr(FromWorld(w, ToCoordSystem, isDisp, OCSNormal))
        End Function

        Private Function Apply(m As Matrix3d, p As Point3d, isDisp As Boolean) As Point3d
            If isDisp Then Return Point3d.Origin + p.GetAsVector().TransformBy(m)
            Return p.TransformBy(m)
        End Function

        Private Function ToWorld(p As Point3d, cs As AcCoordinateSystem, isDisp As Boolean, normal As Object) As Point3d
            Select Case cs
                Case AcCoordinateSystem.acWorld : Return p
                Case AcCoordinateSystem.acUCS : Return Apply(Owner.Doc.Editor.CurrentUserCoordinateSystem, p, isDisp)
                Case AcCoordinateSystem.acOCS : Return Apply(Matrix3d.PlaneToWorld(Normal3(normal)), p, isDisp)
                Case AcCoordinateSystem.acDisplayDCS : Return Apply(DcsToWcs(), p, isDisp)
                Case Else : Return Apply(DcsToWcs(), Apply(PsToDcs(), p, isDisp), isDisp)
            End Select
        End Function

        Private Function FromWorld(p As Point3d, cs As AcCoordinateSystem, isDisp As Boolean, normal As Object) As Point3d
            Select Case cs
                Case AcCoordinateSystem.acWorld : Return p
                Case AcCoordinateSystem.acUCS : Return Apply(Owner.Doc.Editor.CurrentUserCoordinateSystem.Inverse(), p, isDisp)
                Case AcCoordinateSystem.acOCS : Return Apply(Matrix3d.WorldToPlane(Normal3(normal)), p, isDisp)
                Case AcCoordinateSystem.acDisplayDCS : Return Apply(DcsToWcs().Inverse(), p, isDisp)
                Case Else : Return Apply(PsToDcs().Inverse(), Apply(DcsToWcs().Inverse(), p, isDisp), isDisp)
            End Select
        End Function

        Private Shared Function Normal3(o As Object) As Vector3d
            If o Is Nothing OrElse TypeOf o Is Reflection.Missing Then Return Vector3d.ZAxis
            Return ToPt(o).GetAsVector()
        End Function

        ' DCS: origin at the view target, Z along the view direction, turned by the view twist.
        Private Function DcsToWcs() As Matrix3d
            Dim vp = Owner.ActiveViewportId()
            Dim dir As Vector3d, target As Point3d, twist As Double
            If Not vp.IsNull Then
                Dim v = Read(Of Viewport, Object())(vp, Function(x) New Object() {x.ViewDirection, x.ViewTarget, x.TwistAngle})
                dir = CType(v(0), Vector3d) : target = CType(v(1), Point3d) : twist = CDbl(v(2))
            Else
                Dim view = Owner.Doc.Editor.GetCurrentView()
                dir = view.ViewDirection : target = view.Target : twist = view.ViewTwist
            End If
            Return Matrix3d.Rotation(-twist, dir, target) * Matrix3d.Displacement(target - Point3d.Origin) * Matrix3d.PlaneToWorld(dir)
        End Function

        ' PSDCS to DCS of the active layout viewport: scaled about the viewport's centre onto its view centre.
        Private Function PsToDcs() As Matrix3d
            Dim vp = Owner.ActiveViewportId()
            If vp.IsNull Then Throw Fail("Paper space DCS needs an active model space viewport in a layout")
            Dim v = Read(Of Viewport, Object())(vp, Function(x) New Object() {x.CenterPoint, x.ViewCenter, x.Height, x.ViewHeight})
            Dim center = CType(v(0), Point3d), viewCenter = CType(v(1), Point2d)
            Dim scale = CDbl(v(2)) / CDbl(v(3))
            Return Matrix3d.Displacement(New Vector3d(viewCenter.X, viewCenter.Y, 0)) * Matrix3d.Scaling(1 / scale, Point3d.Origin) * Matrix3d.Displacement(Point3d.Origin - center)
        End Function

        ' Prompts: answered from the host's command line through the document's Editor. Cancel or nothing picked raises a COMException.
        Public Sub GetEntity(ByRef [Object] As Object, ByRef PickedPoint As Object, Optional Prompt As Object = Nothing)
            Dim opts As New PromptEntityOptions(If(Prompt Is Nothing, "Select object: ", CStr(Prompt)))
            Dim res = Owner.Doc.Editor.GetEntity(opts)
            If res.Status <> PromptStatus.OK Then Throw Fail("Method 'GetEntity' of object 'IAcadUtility' failed")
            [Object] = Wrap(res.ObjectId)
            PickedPoint = Arr(res.PickedPoint)
        End Sub

        Public Function GetPoint(Optional Point As Object = Nothing, Optional Prompt As Object = Nothing) As Object
            Dim opts As New PromptPointOptions(If(Prompt Is Nothing, "Specify point: ", CStr(Prompt)))
            If Point IsNot Nothing AndAlso Not TypeOf Point Is Reflection.Missing Then
                opts.BasePoint = ToPt(Point)
                opts.UseBasePoint = True
            End If
            Dim res = Owner.Doc.Editor.GetPoint(opts)
            If res.Status <> PromptStatus.OK Then Throw Fail("Method 'GetPoint' of object 'IAcadUtility' failed")
            Return Arr(res.Value)
        End Function

        Public Function GetString(HasSpaces As Integer, Optional Prompt As Object = Nothing) As String
            Dim opts As New PromptStringOptions(If(Prompt Is Nothing, "", CStr(Prompt)))
            opts.AllowSpaces = HasSpaces <> 0
            Dim res = Owner.Doc.Editor.GetString(opts)
            If res.Status <> PromptStatus.OK Then Throw Fail("Method 'GetString' of object 'IAcadUtility' failed")
            Return res.StringResult
        End Function

        Public Sub Prompt(Message As String)
            Owner.Doc.Editor.WriteMessage(Message)
        End Sub
    End Class

    ''' <summary>
    ''' Here AcadUtility is a class that only inherits IAcadUtility and adds nothing. In AutoCAD's
    ''' interop assembly, AcadUtility and IAcadUtility are both COM interfaces, and the class behind
    ''' them is AcadUtilityClass.
    ''' </summary>
    Public Class AcadUtility
        Inherits IAcadUtility
    End Class

End Namespace
