' Stand-in for AutoCAD's COM interop: the entity interfaces (text, lines, polylines, blocks, ...) over the managed entities.
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry

Namespace Autodesk.AutoCAD.Interop.Common

    Public Class AcadText
        Inherits AcadEntity

        Public Property TextString As String
            Get
                Return Read(Of DBText, String)(Id, Function(t) t.TextString)
            End Get
            Set(value As String)
                Modify(Of DBText)(Id, Sub(t) t.TextString = value)
            End Set
        End Property

        Public Property InsertionPoint As Object
            Get
                Return Read(Of DBText, Object)(Id, Function(t) Arr(t.Position))
            End Get
            Set(value As Object)
                Dim p = ToPt(value)
                Modify(Of DBText)(Id, Sub(t) t.Position = p)
            End Set
        End Property

        ' Left-aligned text has no alignment point: it reads 0,0,0 and a new value is ignored (AutoCAD keeps it read-only).
        ' For the other alignments the text sits at the alignment point (aligned and fit text span from the insertion point to it).
        Public Property TextAlignmentPoint As Object
            Get
                Return Read(Of DBText, Object)(Id, Function(t) If(IsLeft(t), Arr(Point3d.Origin), Arr(t.AlignmentPoint)))
            End Get
            Set(value As Object)
                Dim p = ToPt(value)
                Modify(Of DBText)(Id, Sub(t)
                                          If IsLeft(t) Then Return
                                          t.AlignmentPoint = p
                                          If t.HorizontalMode <> TextHorizontalMode.TextAlign AndAlso t.HorizontalMode <> TextHorizontalMode.TextFit Then t.Position = p
                                      End Sub)
            End Set
        End Property

        Private Shared Function IsLeft(t As DBText) As Boolean
            Return t.HorizontalMode = TextHorizontalMode.TextLeft AndAlso t.VerticalMode = TextVerticalMode.TextBase
        End Function

        Private Sub SetModes(h As Integer, v As Integer)
            Modify(Of DBText)(Id, Sub(t)
                                      Dim wasLeft = IsLeft(t)
                                      t.HorizontalMode = CType(h, TextHorizontalMode)
                                      t.VerticalMode = CType(v, TextVerticalMode)
                                      If wasLeft AndAlso Not IsLeft(t) Then t.AlignmentPoint = t.Position
                                  End Sub)
        End Sub

        Public Property Alignment As AcAlignment
            Get
                Dim hv = Read(Of DBText, Integer())(Id, Function(t) New Integer() {CInt(t.HorizontalMode), CInt(t.VerticalMode)})
                Select Case hv(1)
                    Case 3 : Return CType(6 + hv(0), AcAlignment)
                    Case 2 : Return CType(9 + hv(0), AcAlignment)
                    Case 1 : Return CType(12 + hv(0), AcAlignment)
                    Case Else : Return CType(hv(0), AcAlignment)
                End Select
            End Get
            Set(value As AcAlignment)
                Dim a = CInt(value)
                If a <= 5 Then
                    SetModes(a, 0)
                Else
                    SetModes((a - 6) Mod 3, If(a <= 8, 3, If(a <= 11, 2, 1)))
                End If
            End Set
        End Property

        Public Property HorizontalAlignment As AcHorizontalAlignment
            Get
                Return CType(Read(Of DBText, Integer)(Id, Function(t) CInt(t.HorizontalMode)), AcHorizontalAlignment)
            End Get
            Set(value As AcHorizontalAlignment)
                SetModes(CInt(value), Read(Of DBText, Integer)(Id, Function(t) CInt(t.VerticalMode)))
            End Set
        End Property

        Public Property VerticalAlignment As AcVerticalAlignment
            Get
                Return CType(Read(Of DBText, Integer)(Id, Function(t) CInt(t.VerticalMode)), AcVerticalAlignment)
            End Get
            Set(value As AcVerticalAlignment)
                SetModes(Read(Of DBText, Integer)(Id, Function(t) CInt(t.HorizontalMode)), CInt(value))
            End Set
        End Property

        Public Property Height As Double
            Get
                Return Read(Of DBText, Double)(Id, Function(t) t.Height)
            End Get
            Set(value As Double)
                Modify(Of DBText)(Id, Sub(t) t.Height = value)
            End Set
        End Property

        Public Property Rotation As Double
            Get
                Return Read(Of DBText, Double)(Id, Function(t) t.Rotation)
            End Get
            Set(value As Double)
                Modify(Of DBText)(Id, Sub(t) t.Rotation = value)
            End Set
        End Property

        Public Property ScaleFactor As Double
            Get
                Return Read(Of DBText, Double)(Id, Function(t) t.WidthFactor)
            End Get
            Set(value As Double)
                Modify(Of DBText)(Id, Sub(t) t.WidthFactor = value)
            End Set
        End Property

        Public Property ObliqueAngle As Double
            Get
                Return Read(Of DBText, Double)(Id, Function(t) t.Oblique)
            End Get
            Set(value As Double)
                Modify(Of DBText)(Id, Sub(t) t.Oblique = value)
            End Set
        End Property

        Public Property StyleName As String
            Get
                Return Use(Of DBText, String)(Id, False, Function(tr, t) RecordName(tr, t.TextStyleId))
            End Get
            Set(value As String)
                Use(Of DBText, Boolean)(Id, True,
                    Function(tr, t)
                        Dim sid = FindRecord(tr, Id.Database.TextStyleTableId, value)
                        If sid.IsNull Then Throw Fail("Key not found: text style " & value)
                        t.TextStyleId = sid
                        Return True
                    End Function)
            End Set
        End Property
    End Class

    Public Class AcadAttribute
        Inherits AcadText

        Public Property TagString As String
            Get
                Return Read(Of AttributeDefinition, String)(Id, Function(a) a.Tag)
            End Get
            Set(value As String)
                Modify(Of AttributeDefinition)(Id, Sub(a) a.Tag = value)
            End Set
        End Property

        Public Property PromptString As String
            Get
                Return Read(Of AttributeDefinition, String)(Id, Function(a) a.Prompt)
            End Get
            Set(value As String)
                Modify(Of AttributeDefinition)(Id, Sub(a) a.Prompt = value)
            End Set
        End Property
    End Class

    Public Class AcadAttributeReference
        Inherits AcadText

        Public Property TagString As String
            Get
                Return Read(Of AttributeReference, String)(Id, Function(a) a.Tag)
            End Get
            Set(value As String)
                Modify(Of AttributeReference)(Id, Sub(a) a.Tag = value)
            End Set
        End Property
    End Class

    Public Class AcadMText
        Inherits AcadEntity

        Public Property TextString As String
            Get
                Return Read(Of MText, String)(Id, Function(t) t.Contents)
            End Get
            Set(value As String)
                Modify(Of MText)(Id, Sub(t) t.Contents = value)
            End Set
        End Property

        Public Property InsertionPoint As Object
            Get
                Return Read(Of MText, Object)(Id, Function(t) Arr(t.Location))
            End Get
            Set(value As Object)
                Dim p = ToPt(value)
                Modify(Of MText)(Id, Sub(t) t.Location = p)
            End Set
        End Property

        Public Property Width As Double
            Get
                Return Read(Of MText, Double)(Id, Function(t) t.Width)
            End Get
            Set(value As Double)
                Modify(Of MText)(Id, Sub(t) t.Width = value)
            End Set
        End Property

        Public Property Height As Double
            Get
                Return Read(Of MText, Double)(Id, Function(t) t.TextHeight)
            End Get
            Set(value As Double)
                Modify(Of MText)(Id, Sub(t) t.TextHeight = value)
            End Set
        End Property

        Public Property Rotation As Double
            Get
                Return Read(Of MText, Double)(Id, Function(t) t.Rotation)
            End Get
            Set(value As Double)
                Modify(Of MText)(Id, Sub(t) t.Rotation = value)
            End Set
        End Property

        Public Property AttachmentPoint As AcAttachmentPoint
            Get
                Return CType(Read(Of MText, Integer)(Id, Function(t) CInt(t.Attachment)), AcAttachmentPoint)
            End Get
            Set(value As AcAttachmentPoint)
                Modify(Of MText)(Id, Sub(t) t.Attachment = CType(CInt(value), AttachmentPoint))
            End Set
        End Property

        Public Property StyleName As String
            Get
                Return Use(Of MText, String)(Id, False, Function(tr, t) RecordName(tr, t.TextStyleId))
            End Get
            Set(value As String)
                Use(Of MText, Boolean)(Id, True,
                    Function(tr, t)
                        Dim sid = FindRecord(tr, Id.Database.TextStyleTableId, value)
                        If sid.IsNull Then Throw Fail("Key not found: text style " & value)
                        t.TextStyleId = sid
                        Return True
                    End Function)
            End Set
        End Property
    End Class

    Public Class AcadLine
        Inherits AcadEntity

        Public Property StartPoint As Object
            Get
                Return Read(Of Line, Object)(Id, Function(l) Arr(l.StartPoint))
            End Get
            Set(value As Object)
                Dim p = ToPt(value)
                Modify(Of Line)(Id, Sub(l) l.StartPoint = p)
            End Set
        End Property

        Public Property EndPoint As Object
            Get
                Return Read(Of Line, Object)(Id, Function(l) Arr(l.EndPoint))
            End Get
            Set(value As Object)
                Dim p = ToPt(value)
                Modify(Of Line)(Id, Sub(l) l.EndPoint = p)
            End Set
        End Property

        Public ReadOnly Property Length As Double
            Get
                Return Read(Of Line, Double)(Id, Function(l) l.StartPoint.DistanceTo(l.EndPoint))
            End Get
        End Property

        Public ReadOnly Property Angle As Double
            Get
                Return Read(Of Line, Double)(Id, Function(l) AngleOf(l.StartPoint, l.EndPoint))
            End Get
        End Property

        Friend Shared Function AngleOf(a As Point3d, b As Point3d) As Double
            Dim ang = Math.Atan2(b.Y - a.Y, b.X - a.X)
            Return If(ang < 0, ang + 2 * Math.PI, ang)
        End Function
    End Class

    Public Class AcadCircle
        Inherits AcadEntity

        Public Property Center As Object
            Get
                Return Read(Of Circle, Object)(Id, Function(c) Arr(c.Center))
            End Get
            Set(value As Object)
                Dim p = ToPt(value)
                Modify(Of Circle)(Id, Sub(c) c.Center = p)
            End Set
        End Property

        Public Property Radius As Double
            Get
                Return Read(Of Circle, Double)(Id, Function(c) c.Radius)
            End Get
            Set(value As Double)
                Modify(Of Circle)(Id, Sub(c) c.Radius = value)
            End Set
        End Property
    End Class

    Public Class AcadArc
        Inherits AcadEntity

        Public ReadOnly Property Center As Object
            Get
                Return Read(Of Arc, Object)(Id, Function(a) Arr(a.Center))
            End Get
        End Property

        Public ReadOnly Property Radius As Double
            Get
                Return Read(Of Arc, Double)(Id, Function(a) a.Radius)
            End Get
        End Property

        Public ReadOnly Property StartAngle As Double
            Get
                Return Read(Of Arc, Double)(Id, Function(a) a.StartAngle)
            End Get
        End Property

        Public ReadOnly Property EndAngle As Double
            Get
                Return Read(Of Arc, Double)(Id, Function(a) a.EndAngle)
            End Get
        End Property

        Public ReadOnly Property StartPoint As Object
            Get
                Return Read(Of Arc, Object)(Id, Function(a) Arr(a.StartPoint))
            End Get
        End Property

        Public ReadOnly Property EndPoint As Object
            Get
                Return Read(Of Arc, Object)(Id, Function(a) Arr(a.EndPoint))
            End Get
        End Property
    End Class

    Public Class AcadPoint
        Inherits AcadEntity

        Public Property Coordinates As Object
            Get
                Return Read(Of DBPoint, Object)(Id, Function(p) Arr(p.Position))
            End Get
            Set(value As Object)
                Dim pt = ToPt(value)
                Modify(Of DBPoint)(Id, Sub(p) p.Position = pt)
            End Set
        End Property
    End Class

    ' The stand-in's splines are defined by their fit points, so the control points read are those points.
    Public Class AcadSpline
        Inherits AcadEntity

        Public ReadOnly Property NumberOfFitPoints As Integer
            Get
                Return Read(Of Spline, Integer)(Id, Function(sp) sp.NumFitPoints)
            End Get
        End Property

        Public ReadOnly Property FitPoints As Object
            Get
                Return Read(Of Spline, Object)(Id,
                    Function(sp)
                        Dim r As New List(Of Double)
                        For i = 0 To sp.NumFitPoints - 1
                            r.AddRange(Arr(sp.GetFitPointAt(i)))
                        Next
                        Return r.ToArray()
                    End Function)
            End Get
        End Property

        Public ReadOnly Property NumberOfControlPoints As Integer
            Get
                Return NumberOfFitPoints
            End Get
        End Property

        Public ReadOnly Property ControlPoints As Object
            Get
                Return FitPoints
            End Get
        End Property
    End Class

    ' Lightweight polyline: Coordinates are x, y pairs; Elevation gives z.
    Public Class IAcadLWPolyline
        Inherits AcadEntity

        Public Property Coordinates As Object
            Get
                Return Read(Of Polyline, Object)(Id,
                    Function(pl)
                        Dim r As New List(Of Double)
                        For i = 0 To pl.NumberOfVertices - 1
                            Dim p = pl.GetPoint2dAt(i)
                            r.Add(p.X) : r.Add(p.Y)
                        Next
                        Return r.ToArray()
                    End Function)
            End Get
            Set(value As Object)
                Dim a = ToDoubles(value)
                Modify(Of Polyline)(Id, Sub(pl)
                                            Dim n = a.Length \ 2
                                            For i = 0 To n - 1
                                                Dim p As New Point2d(a(2 * i), a(2 * i + 1))
                                                If i < pl.NumberOfVertices Then pl.SetPointAt(i, p) Else pl.AddVertexAt(i, p, 0, 0, 0)
                                            Next
                                            While pl.NumberOfVertices > n
                                                pl.RemoveVertexAt(pl.NumberOfVertices - 1)
                                            End While
                                        End Sub)
            End Set
        End Property

        Public Property Coordinate(Index As Integer) As Object
            Get
                Return Read(Of Polyline, Object)(Id, Function(pl) pl.GetPoint2dAt(Index).ToArray())
            End Get
            Set(value As Object)
                Dim a = ToDoubles(value)
                Modify(Of Polyline)(Id, Sub(pl) pl.SetPointAt(Index, New Point2d(a(0), a(1))))
            End Set
        End Property

        Public Sub AddVertex(Index As Integer, point As Object)
            Dim a = ToDoubles(point)
            Modify(Of Polyline)(Id, Sub(pl) pl.AddVertexAt(Index, New Point2d(a(0), a(1)), 0, 0, 0))
        End Sub

        Public Sub SetWidth(SegmentIndex As Integer, StartWidth As Double, EndWidth As Double)
            Modify(Of Polyline)(Id, Sub(pl)
                                        pl.SetStartWidthAt(SegmentIndex, StartWidth)
                                        pl.SetEndWidthAt(SegmentIndex, EndWidth)
                                    End Sub)
        End Sub

        Public Sub GetWidth(SegmentIndex As Integer, ByRef StartWidth As Double, ByRef EndWidth As Double)
            Dim w = Read(Of Polyline, Double())(Id, Function(pl) New Double() {pl.GetStartWidthAt(SegmentIndex), pl.GetEndWidthAt(SegmentIndex)})
            StartWidth = w(0) : EndWidth = w(1)
        End Sub

        Public Sub SetBulge(Index As Integer, bulge As Double)
            Modify(Of Polyline)(Id, Sub(pl) pl.SetBulgeAt(Index, bulge))
        End Sub

        Public Function GetBulge(Index As Integer) As Double
            Return Read(Of Polyline, Double)(Id, Function(pl) pl.GetBulgeAt(Index))
        End Function

        Public Property ConstantWidth As Double
            Get
                Return Read(Of Polyline, Double)(Id, Function(pl) pl.ConstantWidth)
            End Get
            Set(value As Double)
                Modify(Of Polyline)(Id, Sub(pl) pl.ConstantWidth = value)
            End Set
        End Property

        Public Property Elevation As Double
            Get
                Return Read(Of Polyline, Double)(Id, Function(pl) pl.Elevation)
            End Get
            Set(value As Double)
                Modify(Of Polyline)(Id, Sub(pl) pl.Elevation = value)
            End Set
        End Property

        Public Property Thickness As Double
            Get
                Return Read(Of Polyline, Double)(Id, Function(pl) pl.Thickness)
            End Get
            Set(value As Double)
                Modify(Of Polyline)(Id, Sub(pl) pl.Thickness = value)
            End Set
        End Property

        Public Property Closed As Boolean
            Get
                Return Read(Of Polyline, Boolean)(Id, Function(pl) pl.Closed)
            End Get
            Set(value As Boolean)
                Modify(Of Polyline)(Id, Sub(pl) pl.Closed = value)
            End Set
        End Property

        Public ReadOnly Property Length As Double
            Get
                Return Read(Of Polyline, Double)(Id, Function(pl) pl.Length)
            End Get
        End Property

        Public ReadOnly Property Area As Double
            Get
                Return Read(Of Polyline, Double)(Id, Function(pl) pl.Area)
            End Get
        End Property
    End Class

    Public Class AcadLWPolyline
        Inherits IAcadLWPolyline
    End Class

    ' The old-style 2D polyline (AddPolyline): Coordinates are x, y, z triples.
    Public Class AcadPolyline
        Inherits AcadEntity

        Friend Function Vertices(tr As Transaction, pl As Polyline2d) As List(Of Vertex2d)
            Dim r As New List(Of Vertex2d)
            For Each vid As ObjectId In pl
                r.Add(CType(tr.GetObject(vid, OpenMode.ForRead), Vertex2d))
            Next
            Return r
        End Function

        Public Property Coordinates As Object
            Get
                Return Use(Of Polyline2d, Object)(Id, False,
                    Function(tr, pl)
                        Dim r As New List(Of Double)
                        For Each v In Vertices(tr, pl)
                            r.AddRange(Arr(v.Position))
                        Next
                        Return r.ToArray()
                    End Function)
            End Get
            Set(value As Object)
                Dim a = ToDoubles(value)
                Use(Of Polyline2d, Boolean)(Id, True,
                    Function(tr, pl)
                        Dim vs = Vertices(tr, pl)
                        For i = 0 To Math.Min(vs.Count, a.Length \ 3) - 1
                            vs(i).UpgradeOpen()
                            vs(i).Position = New Point3d(a(3 * i), a(3 * i + 1), a(3 * i + 2))
                        Next
                        Return True
                    End Function)
            End Set
        End Property

        Public Property Coordinate(Index As Integer) As Object
            Get
                Return Use(Of Polyline2d, Object)(Id, False, Function(tr, pl) Arr(Vertices(tr, pl)(Index).Position))
            End Get
            Set(value As Object)
                Dim p = ToPt(value)
                Use(Of Polyline2d, Boolean)(Id, True,
                    Function(tr, pl)
                        Dim v = Vertices(tr, pl)(Index)
                        v.UpgradeOpen()
                        v.Position = p
                        Return True
                    End Function)
            End Set
        End Property

        Private Sub EditVertex(Index As Integer, a As Action(Of Vertex2d))
            Use(Of Polyline2d, Boolean)(Id, True,
                Function(tr, pl)
                    Dim v = Vertices(tr, pl)(Index)
                    v.UpgradeOpen()
                    a(v)
                    Return True
                End Function)
        End Sub

        Public Sub SetWidth(SegmentIndex As Integer, StartWidth As Double, EndWidth As Double)
            EditVertex(SegmentIndex, Sub(v)
                                         v.StartWidth = StartWidth
                                         v.EndWidth = EndWidth
                                     End Sub)
        End Sub

        Public Sub SetBulge(Index As Integer, bulge As Double)
            EditVertex(Index, Sub(v) v.Bulge = bulge)
        End Sub

        Public Function GetBulge(Index As Integer) As Double
            Return Use(Of Polyline2d, Double)(Id, False, Function(tr, pl) Vertices(tr, pl)(Index).Bulge)
        End Function

        Public Property ConstantWidth As Double
            Get
                Return Read(Of Polyline2d, Double)(Id, Function(pl) pl.ConstantWidth)
            End Get
            Set(value As Double)
                Modify(Of Polyline2d)(Id, Sub(pl) pl.ConstantWidth = value)
            End Set
        End Property

        Public Property Type As AcPolylineType
            Get
                Return CType(Read(Of Polyline2d, Integer)(Id, Function(pl) CInt(pl.PolyType)), AcPolylineType)
            End Get
            Set(value As AcPolylineType)
                Modify(Of Polyline2d)(Id, Sub(pl) pl.PolyType = CType(CInt(value), Poly2dType))
            End Set
        End Property

        Public Property Elevation As Double
            Get
                Return Read(Of Polyline2d, Double)(Id, Function(pl) pl.Elevation)
            End Get
            Set(value As Double)
                Modify(Of Polyline2d)(Id, Sub(pl) pl.Elevation = value)
            End Set
        End Property

        Public Property Closed As Boolean
            Get
                Return Read(Of Polyline2d, Boolean)(Id, Function(pl) pl.Closed)
            End Get
            Set(value As Boolean)
                Modify(Of Polyline2d)(Id, Sub(pl) pl.Closed = value)
            End Set
        End Property

        Public ReadOnly Property Length As Double
            Get
                Return Read(Of Polyline2d, Double)(Id, Function(pl) pl.Length)
            End Get
        End Property
    End Class

    Public Class Acad3DPolyline
        Inherits AcadEntity

        Private Function Vertices(tr As Transaction, pl As Polyline3d) As List(Of PolylineVertex3d)
            Dim r As New List(Of PolylineVertex3d)
            For Each vid As ObjectId In pl
                r.Add(CType(tr.GetObject(vid, OpenMode.ForRead), PolylineVertex3d))
            Next
            Return r
        End Function

        Public Property Coordinates As Object
            Get
                Return Use(Of Polyline3d, Object)(Id, False,
                    Function(tr, pl)
                        Dim r As New List(Of Double)
                        For Each v In Vertices(tr, pl)
                            r.AddRange(Arr(v.Position))
                        Next
                        Return r.ToArray()
                    End Function)
            End Get
            Set(value As Object)
                Dim a = ToDoubles(value)
                Use(Of Polyline3d, Boolean)(Id, True,
                    Function(tr, pl)
                        Dim vs = Vertices(tr, pl)
                        For i = 0 To Math.Min(vs.Count, a.Length \ 3) - 1
                            vs(i).UpgradeOpen()
                            vs(i).Position = New Point3d(a(3 * i), a(3 * i + 1), a(3 * i + 2))
                        Next
                        Return True
                    End Function)
            End Set
        End Property

        Public Property Coordinate(Index As Integer) As Object
            Get
                Return Use(Of Polyline3d, Object)(Id, False, Function(tr, pl) Arr(Vertices(tr, pl)(Index).Position))
            End Get
            Set(value As Object)
                Dim p = ToPt(value)
                Use(Of Polyline3d, Boolean)(Id, True,
                    Function(tr, pl)
                        Dim v = Vertices(tr, pl)(Index)
                        v.UpgradeOpen()
                        v.Position = p
                        Return True
                    End Function)
            End Set
        End Property

        Public Property Closed As Boolean
            Get
                Return Read(Of Polyline3d, Boolean)(Id, Function(pl) pl.Closed)
            End Get
            Set(value As Boolean)
                Modify(Of Polyline3d)(Id, Sub(pl) pl.Closed = value)
            End Set
        End Property

        Public ReadOnly Property Length As Double
            Get
                Return Read(Of Polyline3d, Double)(Id, Function(pl) pl.Length)
            End Get
        End Property
    End Class

    Public Class AcadHatch
        Inherits AcadEntity

        Public Sub AppendOuterLoop(ObjectArray As Object)
            Dim ids As New ObjectIdCollection()
            For Each o In Items(ObjectArray)
                ids.Add(CType(o, AcadObject).Id)
            Next
            Modify(Of Hatch)(Id, Sub(h) h.AppendLoop(HatchLoopTypes.Outermost, ids))
        End Sub

        Public Sub Evaluate()
            Modify(Of Hatch)(Id, Sub(h) h.EvaluateHatch(True))
        End Sub

        Public ReadOnly Property PatternName As String
            Get
                Return Read(Of Hatch, String)(Id, Function(h) h.PatternName)
            End Get
        End Property

        Public Property PatternScale As Double
            Get
                Return Read(Of Hatch, Double)(Id, Function(h) h.PatternScale)
            End Get
            Set(value As Double)
                Modify(Of Hatch)(Id, Sub(h) h.PatternScale = value)
            End Set
        End Property

        Public Property PatternAngle As Double
            Get
                Return Read(Of Hatch, Double)(Id, Function(h) h.PatternAngle)
            End Get
            Set(value As Double)
                Modify(Of Hatch)(Id, Sub(h) h.PatternAngle = value)
            End Set
        End Property
    End Class

    Public Class AcadPViewport
        Inherits AcadEntity

        Public Property Center As Object
            Get
                Return Read(Of Viewport, Object)(Id, Function(v) Arr(v.CenterPoint))
            End Get
            Set(value As Object)
                Dim p = ToPt(value)
                Modify(Of Viewport)(Id, Sub(v) v.CenterPoint = p)
            End Set
        End Property

        ''' <summary>
        ''' Height and Width can only be read here, while AutoCAD's paper space viewport lets both
        ''' be set.
        ''' </summary>
        Public ReadOnly Property Height As Double
            Get
                Return Read(Of Viewport, Double)(Id, Function(v) v.Height)
            End Get
        End Property

        Public ReadOnly Property Width As Double
            Get
                Return Read(Of Viewport, Double)(Id, Function(v) v.Width)
            End Get
        End Property

        Public Property CustomScale As Double
            Get
                Return Read(Of Viewport, Double)(Id, Function(v) v.CustomScale)
            End Get
            Set(value As Double)
                Modify(Of Viewport)(Id, Sub(v) v.CustomScale = value)
            End Set
        End Property
    End Class

    Public Class AcadBlockReference
        Inherits AcadEntity

        Public Property InsertionPoint As Object
            Get
                Return Read(Of BlockReference, Object)(Id, Function(b) Arr(b.Position))
            End Get
            Set(value As Object)
                Dim p = ToPt(value)
                Modify(Of BlockReference)(Id, Sub(b) b.Position = p)
            End Set
        End Property

        Public ReadOnly Property Name As String
            Get
                Return Read(Of BlockReference, String)(Id, Function(b) b.Name)
            End Get
        End Property

        Public Property Rotation As Double
            Get
                Return Read(Of BlockReference, Double)(Id, Function(b) b.Rotation)
            End Get
            Set(value As Double)
                Modify(Of BlockReference)(Id, Sub(b) b.Rotation = value)
            End Set
        End Property

        ''' <summary>
        ''' XScaleFactor can only be read here, while AutoCAD lets a block reference's X scale
        ''' factor be set too.
        ''' </summary>
        Public ReadOnly Property XScaleFactor As Double
            Get
                Return Read(Of BlockReference, Double)(Id, Function(b) b.ScaleFactors.X)
            End Get
        End Property

        ' The stand-in drawing has no dynamic blocks.
        Public ReadOnly Property IsDynamicBlock As Boolean
            Get
                Return False
            End Get
        End Property

        Public Function GetDynamicBlockProperties() As Object
            Return New Object() {}
        End Function

        Public ReadOnly Property HasAttributes As Boolean
            Get
                Return CType(GetAttributes(), Object()).Length > 0
            End Get
        End Property

        Public Function GetAttributes() As Object
            Dim ids = Read(Of BlockReference, List(Of ObjectId))(Id,
                Function(b)
                    Dim l As New List(Of ObjectId)
                    For Each aid As ObjectId In b.AttributeCollection
                        l.Add(aid)
                    Next
                    Return l
                End Function)
            Return ids.Select(Function(i) CObj(Wrap(i))).ToArray()
        End Function
    End Class

End Namespace
