' Stand-in for AutoCAD's managed API: Autodesk.AutoCAD.DatabaseServices entities (Entity, text, blocks, dimensions, hatch, viewport, table, leader, wipeout).
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Runtime

Namespace Autodesk.AutoCAD.DatabaseServices

    ''' <summary>
    ''' Imitates AutoCAD's drawable entity classes. Each entity keeps its properties in memory and
    ''' resolves layer and linetype names through the database's symbol tables. Each entity also
    ''' builds approximate extents, pick distances and intersection segments from its own geometry.
    ''' Block references reach their definition's entities through a computed block transform, and
    ''' tables keep their cells in nested lists. Text sizes are estimated from character count and
    ''' height rather than from font metrics, so the extents here are rough, and several AutoCAD
    ''' operations listed below do less than the real classes.
    ''' </summary>
    Public Enum AttachmentPoint
        TopLeft = 1
        TopCenter = 2
        TopRight = 3
        MiddleLeft = 4
        MiddleCenter = 5
        MiddleRight = 6
        BottomLeft = 7
        BottomCenter = 8
        BottomRight = 9
        BaseLeft = 10
        BaseCenter = 11
        BaseRight = 12
        BaseAlign = 13
        BottomAlign = 14
        MiddleAlign = 15
        TopAlign = 16
        BaseFit = 17
        BottomFit = 18
        MiddleFit = 19
        TopFit = 20
        BaseMid = 21
        BottomMid = 22
        MiddleMid = 23
        TopMid = 24
    End Enum

    Public Enum TextHorizontalMode
        TextLeft = 0
        TextCenter = 1
        TextRight = 2
        TextAlign = 3
        TextMid = 4
        TextFit = 5
    End Enum

    Public Enum TextVerticalMode
        TextBase = 0
        TextBottom = 1
        TextVerticalMid = 2
        TextTop = 3
    End Enum

    Public Class HyperLink
        Public Property Name As String = ""
        Public Property Description As String = ""
        Public Property SubLocation As String = ""
    End Class

    Public Class HyperLinkCollection
        Inherits Collections.ObjectModel.Collection(Of HyperLink)
    End Class

    Public Class FullSubentityPath
        Private ReadOnly _ids As ObjectId()
        ''' <summary>
        ''' The subentity id is discarded here, unlike AutoCAD, where the path keeps it and returns
        ''' it through SubentId.
        ''' </summary>
        Public Sub New(ids As ObjectId(), subentId As SubentityId)
            _ids = ids
        End Sub
        Public Function GetObjectIds() As ObjectId()
            Return CType(_ids.Clone(), ObjectId())
        End Function
    End Class

    Public Structure SubentityId
    End Structure

    ''' <summary>A drawable object owned by a block (model space, a layout or a block definition).</summary>
    Public MustInherit Class Entity
        Inherits DBObject
        Friend _layer As String
        Friend _colorIndex As Integer = 256
        Private _linetypeId As ObjectId
        Private _linetype As String = "ByLayer"
        Public Property LinetypeScale As Double = 1
        Public Property LineWeight As LineWeight = LineWeight.ByLayer
        Public Property Visible As Boolean = True
        Public Property Transparency As Colors.Transparency
        Public Property PlotStyleName As String = "ByLayer"
        Public ReadOnly Property Hyperlinks As New HyperLinkCollection()
        Private _highlighted As Boolean

        Friend Function Db() As Database
            Return If(_db, HostApplicationServices.WorkingDatabase)
        End Function
        Public Property Layer As String
            Get
                Return If(_layer, "0")
            End Get
            Set(value As String)
                Dim d = Db()
                If d IsNot Nothing Then
                    Dim r = CType(d.LayerTableId.Lookup(), SymbolTable).Find(value)
                    If r Is Nothing Then Throw New Exception(ErrorStatus.KeyNotFound, "no layer " & value)
                    value = r.Name
                End If
                _layer = value
            End Set
        End Property
        Public Property LayerId As ObjectId
            Get
                Dim d = Db()
                If d Is Nothing Then Return ObjectId.Null
                Dim r = CType(d.LayerTableId.Lookup(), SymbolTable).Find(Layer)
                Return If(r Is Nothing, ObjectId.Null, r.ObjectId)
            End Get
            Set(value As ObjectId)
                Dim r = TryCast(value.Lookup(), LayerTableRecord)
                If r Is Nothing Then Throw New Exception(ErrorStatus.InvalidInput, "not a layer")
                _layer = r.Name
            End Set
        End Property
        Public Property ColorIndex As Integer
            Get
                Return _colorIndex
            End Get
            Set(value As Integer)
                If value < 0 OrElse value > 257 Then Throw New Exception(ErrorStatus.InvalidInput, "color index out of range")
                _colorIndex = value
            End Set
        End Property
        Public Property Color As Colors.Color
            Get
                If _colorIndex = 256 Then Return Colors.Color.FromColorIndex(Colors.ColorMethod.ByLayer, 256)
                If _colorIndex = 0 Then Return Colors.Color.FromColorIndex(Colors.ColorMethod.ByBlock, 0)
                Return Colors.Color.FromColorIndex(Colors.ColorMethod.ByAci, CShort(_colorIndex))
            End Get
            Set(value As Colors.Color)
                ' Only the color index is kept, so a true (RGB) or color-book color collapses to
                ' its index here, unlike AutoCAD, which stores the full color on the entity.
                _colorIndex = value.ColorIndex
            End Set
        End Property
        Public Property Linetype As String
            Get
                Return _linetype
            End Get
            Set(value As String)
                Dim d = Db()
                If d IsNot Nothing Then
                    Dim r = CType(d.LinetypeTableId.Lookup(), SymbolTable).Find(value)
                    If r Is Nothing Then Throw New Exception(ErrorStatus.KeyNotFound, "no linetype " & value)
                    _linetypeId = r.ObjectId : value = r.Name
                End If
                _linetype = value
            End Set
        End Property
        Public Property LinetypeId As ObjectId
            Get
                Return _linetypeId
            End Get
            Set(value As ObjectId)
                Dim r = TryCast(value.Lookup(), LinetypeTableRecord)
                If r Is Nothing Then Throw New Exception(ErrorStatus.InvalidInput, "not a linetype")
                _linetypeId = value : _linetype = r.Name
            End Set
        End Property
        Public ReadOnly Property BlockId As ObjectId
            Get
                Return OwnerId
            End Get
        End Property
        Public ReadOnly Property BlockName As String
            Get
                Dim b = TryCast(OwnerId.Lookup(), BlockTableRecord)
                Return If(b Is Nothing, "", b.Name)
            End Get
        End Property
        Public Sub SetDatabaseDefaults()
            SetDatabaseDefaults(HostApplicationServices.WorkingDatabase)
        End Sub
        Public Sub SetDatabaseDefaults(sourceDatabase As Database)
            If sourceDatabase Is Nothing Then _layer = "0" : Return
            _layer = sourceDatabase.LayerName(sourceDatabase.Clayer)
            _colorIndex = 256
            _linetype = "ByLayer" : _linetypeId = sourceDatabase.ByLayerLinetype
            LinetypeScale = 1
        End Sub
        Friend Sub OnAdded()
            If _layer Is Nothing Then _layer = _db.LayerName(_db.Clayer)
            If _linetypeId.IsNull Then _linetypeId = _db.ByLayerLinetype
        End Sub
        ''' <summary>
        ''' Highlight and Unhighlight only flip a private flag, and the path overloads ignore both
        ''' the path and highlightAll; AutoCAD redraws the entity or the chosen subentity
        ''' highlighted in the editor.
        ''' </summary>
        Public Sub Highlight()
            _highlighted = True
        End Sub
        Public Sub Highlight(path As FullSubentityPath, highlightAll As Boolean)
            _highlighted = True
        End Sub
        Public Sub Unhighlight()
            _highlighted = False
        End Sub
        Public Sub Unhighlight(path As FullSubentityPath, highlightAll As Boolean)
            _highlighted = False
        End Sub
        ''' <summary>
        ''' Empty here, so an entity type that does not override it stays unchanged, unlike AutoCAD,
        ''' where TransformBy transforms the entity's geometry.
        ''' </summary>
        Public Overridable Sub TransformBy(transform As Matrix3d)
        End Sub
        Public Function GetTransformedCopy(transform As Matrix3d) As Entity
            Dim c = CType(Clone(), Entity)
            c.TransformBy(transform)
            Return c
        End Function
        ''' <summary>Breaks the entity into simpler ones: polylines into lines and arcs, blocks into their (transformed) entities.</summary>
        Public Overridable Sub Explode(entitySet As DBObjectCollection)
            Dim segs = IntersectSegs()
            If segs Is Nothing Then Throw New Exception(ErrorStatus.NotApplicable, "cannot explode " & DxfName)
            For Each s In segs
                Dim e As Entity
                If s.IsArc Then
                    Dim a1 = If(s.Sw >= 0, s.A1, s.A1 + s.Sw)
                    e = New Arc(s.C, s.R, a1, a1 + Math.Abs(s.Sw))
                Else
                    e = New Line(s.P1, s.P2)
                End If
                e._layer = _layer : e._colorIndex = _colorIndex
                entitySet.Add(e)
            Next
        End Sub
        Public ReadOnly Property GeometricExtents As Extents3d
            Get
                Dim r = Extents3d.FromPoints(ExtentPoints())
                If Not r.HasValue Then Throw New Exception(ErrorStatus.NullExtents, "no extents")
                Return r.Value
            End Get
        End Property
        Public Overrides ReadOnly Property Bounds As Extents3d?
            Get
                Return Extents3d.FromPoints(ExtentPoints())
            End Get
        End Property
        Friend Overridable Function ExtentPoints() As IEnumerable(Of Point3d)
            Return Enumerable.Empty(Of Point3d)()
        End Function
        ''' <summary>The pieces used for intersections; Nothing when the entity has none.</summary>
        Friend Overridable Function IntersectSegs() As List(Of Seg)
            Return Nothing
        End Function
        ''' <summary>How far a picked point is from the entity (0 inside text and blocks).</summary>
        Friend Overridable Function PickDistance(p As Point3d) As Double
            Dim b = Bounds
            If Not b.HasValue Then Return Double.MaxValue
            Dim mn = b.Value.MinPoint, mx = b.Value.MaxPoint
            Dim dx = Math.Max(0, Math.Max(mn.X - p.X, p.X - mx.X)), dy = Math.Max(0, Math.Max(mn.Y - p.Y, p.Y - mx.Y))
            Return Math.Sqrt(dx * dx + dy * dy)
        End Function

        Public Sub IntersectWith(entityPointer As Entity, intersectType As Intersect, points As Point3dCollection, thisGraphicSystemMarker As IntPtr, otherGraphicSystemMarker As IntPtr)
            For Each p In Intersections(entityPointer, intersectType)
                points.Add(p)
            Next
        End Sub
        ''' <summary>
        ''' The projection plane is ignored and the intersection is computed in place, unlike
        ''' AutoCAD, which projects both entities onto the plane before intersecting them.
        ''' </summary>
        Public Sub IntersectWith(entityPointer As Entity, intersectType As Intersect, projectionPlane As Plane, points As Point3dCollection, thisGraphicSystemMarker As IntPtr, otherGraphicSystemMarker As IntPtr)
            IntersectWith(entityPointer, intersectType, points, thisGraphicSystemMarker, otherGraphicSystemMarker)
        End Sub
        Public Sub IntersectWith(entityPointer As Entity, intersectType As Intersect, points As Point3dCollection, thisGraphicSystemMarker As Long, otherGraphicSystemMarker As Long)
            IntersectWith(entityPointer, intersectType, points, IntPtr.Zero, IntPtr.Zero)
        End Sub
        Friend Function Intersections(other As Entity, mode As Intersect) As List(Of Point3d)
            Dim res As New List(Of Point3d)
            Dim a = IntersectSegs(), b = other.IntersectSegs()
            If a Is Nothing OrElse b Is Nothing Then Return res
            Dim extA = mode = Intersect.ExtendThis OrElse mode = Intersect.ExtendBoth
            Dim extB = mode = Intersect.ExtendArgument OrElse mode = Intersect.ExtendBoth
            For i = 0 To a.Count - 1
                For j = 0 To b.Count - 1
                    Dim ea = extA AndAlso EndPiece(Me, a, i), eb = extB AndAlso EndPiece(other, b, j)
                    For Each p In Seg.Intersect(a(i), ea, b(j), eb)
                        If Not res.Any(Function(q) q.DistanceTo(p) < 0.00000001) Then res.Add(p)
                    Next
                Next
            Next
            Return res
        End Function
        Private Shared Function EndPiece(e As Entity, s As List(Of Seg), i As Integer) As Boolean
            Dim c = TryCast(e, Curve)
            If c Is Nothing OrElse c.Closed Then Return False
            Return i = 0 OrElse i = s.Count - 1
        End Function

        '--- the host's listing of the drawing
        Friend Function Describe() As String
            Dim d = Details()
            Return DxfName & " " & Handle.ToString() & " layer=" & Layer & If(String.IsNullOrEmpty(d), "", " " & d)
        End Function
        Friend Overridable Function Details() As String
            Return ""
        End Function
        Friend Shared Function N(d As Double) As String
            Return d.ToString("0.####", Globalization.CultureInfo.InvariantCulture)
        End Function
        Friend Shared Function FmtP(pt As Point3d) As String
            Return "(" & N(pt.X) & "," & N(pt.Y) & "," & N(pt.Z) & ")"
        End Function
        Friend Shared Function FmtP2(pt As Point2d) As String
            Return "(" & N(pt.X) & "," & N(pt.Y) & ")"
        End Function
    End Class

    Public Class DBPoint
        Inherits Entity
        Public Property Position As Point3d
        Public Property Normal As Vector3d = Vector3d.ZAxis
        Public Property Thickness As Double
        Public Sub New()
        End Sub
        Public Sub New(position As Point3d)
            Me.Position = position
        End Sub
        Public Overrides ReadOnly Property DxfName As String
            Get
                Return "POINT"
            End Get
        End Property
        Public Overrides Sub TransformBy(transform As Matrix3d)
            Position = Position.TransformBy(transform)
        End Sub
        Friend Overrides Function ExtentPoints() As IEnumerable(Of Point3d)
            Return {Position}
        End Function
        Friend Overrides Function Details() As String
            Return FmtP(Position)
        End Function
    End Class

    '---------------------------------------------------------------- text

    Public Class DBText
        Inherits Entity
        Private _pos, _align As Point3d
        Public Property TextString As String = ""
        Public Property Height As Double = 0.2
        Public Property WidthFactor As Double = 1
        Public Property Rotation As Double
        Public Property Oblique As Double
        Public Property HorizontalMode As TextHorizontalMode = TextHorizontalMode.TextLeft
        Public Property VerticalMode As TextVerticalMode = TextVerticalMode.TextBase
        Public Property Normal As Vector3d = Vector3d.ZAxis
        Public Property Thickness As Double
        Public Property IsMirroredInX As Boolean
        Public Property IsMirroredInY As Boolean
        Public Property Annotative As AnnotativeStates
        Private _styleId As ObjectId
        Public Sub New()
        End Sub
        Public Overrides ReadOnly Property DxfName As String
            Get
                Return "TEXT"
            End Get
        End Property
        Public Property Position As Point3d
            Get
                Return _pos
            End Get
            Set(value As Point3d)
                _pos = value
            End Set
        End Property
        Public Property AlignmentPoint As Point3d
            Get
                Return If(IsDefaultAlignment, _pos, _align)
            End Get
            Set(value As Point3d)
                _align = value
            End Set
        End Property
        Public ReadOnly Property IsDefaultAlignment As Boolean
            Get
                Return HorizontalMode = TextHorizontalMode.TextLeft AndAlso VerticalMode = TextVerticalMode.TextBase
            End Get
        End Property
        Public Property TextStyleId As ObjectId
            Get
                If _styleId.IsNull AndAlso Db() IsNot Nothing Then Return Db().Textstyle
                Return _styleId
            End Get
            Set(value As ObjectId)
                _styleId = value
            End Set
        End Property
        Public ReadOnly Property TextStyleName As String
            Get
                Dim r = TryCast(TextStyleId.Lookup(), TextStyleTableRecord)
                Return If(r Is Nothing, "Standard", r.Name)
            End Get
        End Property
        Public Property Justify As AttachmentPoint
            Get
                Select Case HorizontalMode
                    Case TextHorizontalMode.TextAlign : Return AttachmentPoint.BaseAlign
                    Case TextHorizontalMode.TextFit : Return AttachmentPoint.BaseFit
                    Case TextHorizontalMode.TextMid : Return AttachmentPoint.BaseMid
                End Select
                Dim h = CInt(HorizontalMode)
                Select Case VerticalMode
                    Case TextVerticalMode.TextTop : Return CType(1 + h, AttachmentPoint)
                    Case TextVerticalMode.TextVerticalMid : Return CType(4 + h, AttachmentPoint)
                    Case TextVerticalMode.TextBottom : Return CType(7 + h, AttachmentPoint)
                    Case Else : Return CType(10 + h, AttachmentPoint)
                End Select
            End Get
            Set(value As AttachmentPoint)
                Dim v = CInt(value)
                If v <= 12 Then
                    HorizontalMode = CType((v - 1) Mod 3, TextHorizontalMode)
                    VerticalMode = If(v <= 3, TextVerticalMode.TextTop, If(v <= 6, TextVerticalMode.TextVerticalMid, If(v <= 9, TextVerticalMode.TextBottom, TextVerticalMode.TextBase)))
                Else
                    Dim k = (v - 13) \ 4, row = (v - 13) Mod 4
                    HorizontalMode = If(k = 0, TextHorizontalMode.TextAlign, If(k = 1, TextHorizontalMode.TextFit, TextHorizontalMode.TextMid))
                    VerticalMode = {TextVerticalMode.TextBase, TextVerticalMode.TextBottom, TextVerticalMode.TextVerticalMid, TextVerticalMode.TextTop}(row)
                End If
            End Set
        End Property
        Public Sub SetFromStyle()
            Dim r = TryCast(TextStyleId.Lookup(), TextStyleTableRecord)
            If r Is Nothing Then Return
            If r.TextSize > 0 Then Height = r.TextSize
            WidthFactor = r.XScale : Oblique = r.ObliquingAngle
        End Sub
        ''' <summary>
        ''' Does nothing here; AutoCAD recomputes the text's Position from its AlignmentPoint for
        ''' text that is not left/base justified.
        ''' </summary>
        Public Sub AdjustAlignment(alignmentDatabase As Database)
        End Sub
        Public Overrides Sub TransformBy(transform As Matrix3d)
            Dim x = transform.ApplyVector(New Vector3d(Math.Cos(Rotation), Math.Sin(Rotation), 0))
            Dim scale = x.Length
            _pos = _pos.TransformBy(transform) : _align = _align.TransformBy(transform)
            Rotation = New Vector2d(x.X, x.Y).Angle
            Height *= scale
        End Sub
        Friend Overridable Function TextWidth() As Double
            Return Math.Max(1, TextString.Length) * Height * WidthFactor * 0.8
        End Function
        Friend Overrides Function ExtentPoints() As IEnumerable(Of Point3d)
            Dim w = TextWidth(), h = Height
            Dim ox = 0.0, oy = 0.0
            Select Case HorizontalMode
                Case TextHorizontalMode.TextCenter, TextHorizontalMode.TextMid : ox = -w / 2
                Case TextHorizontalMode.TextRight : ox = -w
            End Select
            Select Case VerticalMode
                Case TextVerticalMode.TextVerticalMid : oy = -h / 2
                Case TextVerticalMode.TextTop : oy = -h
            End Select
            Dim basePt = AlignmentPoint
            Dim c = Math.Cos(Rotation), s = Math.Sin(Rotation)
            Return {New Point2d(ox, oy), New Point2d(ox + w, oy), New Point2d(ox + w, oy + h), New Point2d(ox, oy + h)}.Select(Function(q) New Point3d(basePt.X + q.X * c - q.Y * s, basePt.Y + q.X * s + q.Y * c, basePt.Z))
        End Function
        Friend Overrides Function Details() As String
            Return "'" & TextString & "' at " & FmtP(AlignmentPoint) & " h=" & N(Height) & If(Rotation <> 0, " rot=" & N(Rotation), "")
        End Function
    End Class

    Public Class AttributeDefinition
        Inherits DBText
        Public Property Tag As String = ""
        Public Property Prompt As String = ""
        Public Property Constant As Boolean
        Public Property Invisible As Boolean
        Public Property Preset As Boolean
        Public Property Verifiable As Boolean
        Public Property LockPositionInBlock As Boolean
        Public Sub New()
        End Sub
        Public Sub New(position As Point3d, text As String, tag As String, prompt As String, style As ObjectId)
            Me.Position = position : TextString = text : Me.Tag = tag : Me.Prompt = prompt : TextStyleId = style
        End Sub
        Public Overrides ReadOnly Property DxfName As String
            Get
                Return "ATTDEF"
            End Get
        End Property
    End Class

    Public Class AttributeReference
        Inherits DBText
        Public Property Tag As String = ""
        Public Property Invisible As Boolean
        Public ReadOnly Property IsConstant As Boolean
        Public Sub New()
        End Sub
        Public Sub New(position As Point3d, text As String, tag As String, style As ObjectId)
            Me.Position = position : TextString = text : Me.Tag = tag : TextStyleId = style
        End Sub
        Public Overrides ReadOnly Property DxfName As String
            Get
                Return "ATTRIB"
            End Get
        End Property
        Public Sub SetAttributeFromBlock(attDef As AttributeDefinition, blockTransform As Matrix3d)
            Tag = attDef.Tag : TextString = attDef.TextString : Height = attDef.Height : Rotation = attDef.Rotation
            HorizontalMode = attDef.HorizontalMode : VerticalMode = attDef.VerticalMode : TextStyleId = attDef.TextStyleId
            _layer = attDef._layer : Invisible = attDef.Invisible : _IsConstant = attDef.Constant
            Position = attDef.Position.TransformBy(blockTransform) : AlignmentPoint = attDef.AlignmentPoint.TransformBy(blockTransform)
        End Sub
    End Class

    Public Class MText
        Inherits Entity
        Public Property Location As Point3d
        Public Property Contents As String = ""
        Public Property TextHeight As Double = 0.2
        Public Property Width As Double
        Public Property Height As Double
        Public Property Rotation As Double
        Public Property Attachment As AttachmentPoint = AttachmentPoint.TopLeft
        Public Property BackgroundFill As Boolean
        Public Property BackgroundFillColor As Colors.Color
        Public Property UseBackgroundColor As Boolean
        Public Property BackgroundScaleFactor As Double = 1.5
        Public Property ShowBorders As Boolean
        Public Property LineSpacingFactor As Double = 1
        Public Property Normal As Vector3d = Vector3d.ZAxis
        Public Property Annotative As AnnotativeStates
        Private _styleId As ObjectId
        Public Sub New()
        End Sub
        Public Overrides ReadOnly Property DxfName As String
            Get
                Return "MTEXT"
            End Get
        End Property
        Public Property TextStyleId As ObjectId
            Get
                If _styleId.IsNull AndAlso Db() IsNot Nothing Then Return Db().Textstyle
                Return _styleId
            End Get
            Set(value As ObjectId)
                _styleId = value
            End Set
        End Property
        ''' <summary>Contents without formatting codes.</summary>
        Public ReadOnly Property Text As String
            Get
                Dim s = Global.System.Text.RegularExpressions.Regex.Replace(Contents, "\\P", vbLf)
                s = Global.System.Text.RegularExpressions.Regex.Replace(s, "\\[A-Za-z][^;\\{}]*;", "")
                Return s.Replace("{", "").Replace("}", "")
            End Get
        End Property
        Public Property Direction As Vector3d
            Get
                Return New Vector3d(Math.Cos(Rotation), Math.Sin(Rotation), 0)
            End Get
            Set(value As Vector3d)
                Rotation = New Vector2d(value.X, value.Y).Angle
            End Set
        End Property
        Public ReadOnly Property ActualWidth As Double
            Get
                Dim lines = Text.Split(ChrW(10))
                Dim w = lines.Max(Function(l) l.Length) * TextHeight * 0.8
                Return If(Width > 0, Math.Min(Width, w), w)
            End Get
        End Property
        Public ReadOnly Property ActualHeight As Double
            Get
                Return Text.Split(ChrW(10)).Length * TextHeight * 1.6667 * LineSpacingFactor - TextHeight * 0.6667
            End Get
        End Property
        ''' <summary>
        ''' Only the plain text survives, with line feeds turned into \P paragraph codes; AutoCAD
        ''' also converts the RTF formatting into MText format codes.
        ''' </summary>
        Public Sub SetContentsRtf(rtfString As String)
            Using rtb As New Global.System.Windows.Forms.RichTextBox()
                Try
                    rtb.Rtf = rtfString
                    Contents = rtb.Text.Replace(vbLf, "\P")
                Catch ex As ArgumentException
                    Contents = rtfString
                End Try
            End Using
        End Sub
        Public Sub SetFromStyle()
            Dim r = TryCast(TextStyleId.Lookup(), TextStyleTableRecord)
            If r IsNot Nothing AndAlso r.TextSize > 0 Then TextHeight = r.TextSize
        End Sub
        ''' <summary>
        ''' Only the attachment changes, so the text box shifts around an unchanged Location;
        ''' AutoCAD also moves Location so the text stays where it was on screen.
        ''' </summary>
        Public Sub SetAttachmentMovingLocation(value As AttachmentPoint)
            Attachment = value
        End Sub
        Public Overrides Sub TransformBy(transform As Matrix3d)
            Dim x = transform.ApplyVector(Direction)
            Location = Location.TransformBy(transform)
            Rotation = New Vector2d(x.X, x.Y).Angle
            TextHeight *= x.Length : Width *= x.Length
        End Sub
        Friend Overrides Function ExtentPoints() As IEnumerable(Of Point3d)
            Dim w = ActualWidth, h = ActualHeight
            Dim a = CInt(Attachment)
            Dim col = (a - 1) Mod 3, row = (a - 1) \ 3
            Dim ox = -w * col / 2.0, oy = -h * (2 - Math.Min(row, 2)) / 2.0
            Dim c = Math.Cos(Rotation), s = Math.Sin(Rotation)
            Dim basePt = Location
            Return {New Point2d(ox, oy), New Point2d(ox + w, oy), New Point2d(ox + w, oy + h), New Point2d(ox, oy + h)}.Select(Function(q) New Point3d(basePt.X + q.X * c - q.Y * s, basePt.Y + q.X * s + q.Y * c, basePt.Z))
        End Function
        Friend Overrides Function Details() As String
            Return "'" & Contents & "' at " & FmtP(Location) & " h=" & N(TextHeight)
        End Function
    End Class

    '---------------------------------------------------------------- block references, tables

    Public Structure Scale3d
        Public ReadOnly Property X As Double
        Public ReadOnly Property Y As Double
        Public ReadOnly Property Z As Double
        Public Sub New(factor As Double)
            X = factor : Y = factor : Z = factor
        End Sub
        Public Sub New(x As Double, y As Double, z As Double)
            Me.X = x : Me.Y = y : Me.Z = z
        End Sub
    End Structure

    Public Class AttributeCollection
        Implements IEnumerable
        Private ReadOnly _owner As BlockReference
        Friend Sub New(owner As BlockReference)
            _owner = owner
        End Sub
        Public ReadOnly Property Count As Integer
            Get
                Return _owner._atts.Count
            End Get
        End Property
        Default Public ReadOnly Property Item(index As Integer) As ObjectId
            Get
                Return _owner._atts(index).ObjectId
            End Get
        End Property
        Public Function AppendAttribute(attribute As AttributeReference) As ObjectId
            If _owner._db IsNot Nothing Then
                _owner._db.NoteWrite(_owner)
                _owner._db.AddObject(attribute, _owner.ObjectId)
            End If
            _owner._atts.Add(attribute)
            Return attribute.ObjectId
        End Function
        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return _owner._atts.Where(Function(a) Not a.IsErased).Select(Function(a) a.ObjectId).ToList().GetEnumerator()
        End Function
    End Class

    Public Class BlockReference
        Inherits Entity
        Friend _atts As New List(Of AttributeReference)
        Public Property Position As Point3d
        Public Property Rotation As Double
        Public Property ScaleFactors As New Scale3d(1)
        Public Property Normal As Vector3d = Vector3d.ZAxis
        Public Property BlockTableRecord As ObjectId
        Public Sub New()
        End Sub
        Public Sub New(position As Point3d, blockTableRecord As ObjectId)
            Me.Position = position : Me.BlockTableRecord = blockTableRecord
        End Sub
        Public Overrides ReadOnly Property DxfName As String
            Get
                Return "INSERT"
            End Get
        End Property
        Public ReadOnly Property Name As String
            Get
                Dim b = TryCast(BlockTableRecord.Lookup(), BlockTableRecord)
                Return If(b Is Nothing, "", b.Name)
            End Get
        End Property
        Public ReadOnly Property AttributeCollection As AttributeCollection
            Get
                Return New AttributeCollection(Me)
            End Get
        End Property
        ''' <summary>
        ''' Always False here, even for references that AutoCAD would report as dynamic block
        ''' references.
        ''' </summary>
        Public ReadOnly Property IsDynamicBlock As Boolean
            Get
                Return False
            End Get
        End Property
        ''' <summary>
        ''' Returns the reference's own block record; AutoCAD returns the dynamic block definition,
        ''' which differs from BlockTableRecord for anonymous copies of dynamic blocks.
        ''' </summary>
        Public ReadOnly Property DynamicBlockTableRecord As ObjectId
            Get
                Return BlockTableRecord
            End Get
        End Property
        Public ReadOnly Property BlockTransform As Matrix3d
            Get
                Dim b = TryCast(BlockTableRecord.Lookup(), BlockTableRecord)
                Dim o = If(b Is Nothing, Point3d.Origin, b.Origin)
                Dim sc = New Matrix3d(New Double() {ScaleFactors.X, 0, 0, 0, 0, ScaleFactors.Y, 0, 0, 0, 0, ScaleFactors.Z, 0, 0, 0, 0, 1})
                Return Matrix3d.Displacement(Position.GetAsVector()) * Matrix3d.Rotation(Rotation, Vector3d.ZAxis, Point3d.Origin) * sc * Matrix3d.Displacement(-o.GetAsVector())
            End Get
        End Property
        Public Overrides Sub TransformBy(transform As Matrix3d)
            Dim x = transform.ApplyVector(New Vector3d(Math.Cos(Rotation), Math.Sin(Rotation), 0))
            Position = Position.TransformBy(transform)
            Rotation = New Vector2d(x.X, x.Y).Angle
            ScaleFactors = New Scale3d(ScaleFactors.X * x.Length, ScaleFactors.Y * x.Length, ScaleFactors.Z * x.Length)
            For Each a In _atts
                a.TransformBy(transform)
            Next
        End Sub
        Friend Function BlockEntities() As IEnumerable(Of Entity)
            Dim b = TryCast(BlockTableRecord.Lookup(), BlockTableRecord)
            If b Is Nothing Then Return Enumerable.Empty(Of Entity)()
            Dim m = BlockTransform
            Return b.Entities.Where(Function(e) Not TypeOf e Is AttributeDefinition).Select(Function(e) e.GetTransformedCopy(m)).ToList()
        End Function
        Friend Overrides Function ExtentPoints() As IEnumerable(Of Point3d)
            Dim l = BlockEntities().SelectMany(Function(e) e.ExtentPoints()).ToList()
            l.AddRange(_atts.SelectMany(Function(a) a.ExtentPoints()))
            If l.Count = 0 Then l.Add(Position)
            Return l
        End Function
        Friend Overrides Function IntersectSegs() As List(Of Seg)
            Return BlockEntities().Select(Function(e) e.IntersectSegs()).Where(Function(s) s IsNot Nothing).SelectMany(Function(s) s).ToList()
        End Function
        Public Overrides Sub Explode(entitySet As DBObjectCollection)
            For Each e In BlockEntities()
                entitySet.Add(e)
            Next
        End Sub
        Public Sub ExplodeToOwnerSpace()
            Dim b = TryCast(OwnerId.Lookup(), BlockTableRecord)
            For Each e In BlockEntities()
                b.AppendEntity(e)
            Next
        End Sub
        Friend Overrides Function OwnedObjects() As IEnumerable(Of DBObject)
            Return _atts
        End Function
        Friend Overrides Sub RemoveChild(id As ObjectId)
            _atts.RemoveAll(Function(a) a.ObjectId = id)
        End Sub
        Friend Overrides Sub CloneParts()
            _atts = _atts.Select(Function(a) CType(a.Clone(), AttributeReference)).ToList()
        End Sub
        Public Overrides Sub [Erase](erasing As Boolean)
            MyBase.Erase(erasing)
            For Each a In _atts
                a._erased = erasing
            Next
        End Sub
        Friend Overrides Function Details() As String
            Return "'" & Name & "' at " & FmtP(Position) & If(Rotation <> 0, " rot=" & N(Rotation), "") & String.Concat(_atts.Select(Function(a) " " & a.Tag & "=" & a.TextString))
        End Function
    End Class

    Public Enum CellAlignment
        TopLeft = 1
        TopCenter = 2
        TopRight = 3
        MiddleLeft = 4
        MiddleCenter = 5
        MiddleRight = 6
        BottomLeft = 7
        BottomCenter = 8
        BottomRight = 9
    End Enum

    Public Class Cell
        Public Property TextString As String = ""
        Public Property TextHeight As Double? = 0.18
        Public Property TextStyleId As ObjectId?
        Public Property Alignment As CellAlignment? = CellAlignment.TopLeft
        Public Property Value As Object
            Get
                Return TextString
            End Get
            Set(value As Object)
                TextString = Convert.ToString(value, Globalization.CultureInfo.InvariantCulture)
            End Set
        End Property
    End Class

    Public Class Column
        Public Property Width As Double = 2.5
    End Class

    Public Class Row
        Public Property Height As Double = 0.5
    End Class

    Public Class CellRange
        Private ReadOnly _t As Table
        Private ReadOnly _r, _c As Integer
        Friend Sub New(t As Table, r As Integer, c As Integer)
            _t = t : _r = r : _c = c
        End Sub
        Default Public ReadOnly Property Item(row As Integer, col As Integer) As Cell
            Get
                Return _t.CellAt(row, col)
            End Get
        End Property
    End Class

    Public Class TableStyle
        Inherits DBObject
        Public Property Name As String = "Standard"
        Public Property Description As String = ""
        Public Overrides ReadOnly Property DxfName As String
            Get
                Return "TABLESTYLE"
            End Get
        End Property
        ''' <summary>
        ''' This method and SetTextStyle ignore their arguments here; AutoCAD stores the text height
        ''' or text style in the style for the given row types.
        ''' </summary>
        Public Sub SetTextHeight(height As Double, rowTypes As Integer)
        End Sub
        Public Sub SetTextStyle(textStyleId As ObjectId, rowTypes As Integer)
        End Sub
        Public Function PostTableStyleToDatabase(db As Database, styleName As String) As ObjectId
            Return CType(db.TableStyleDictionaryId.Lookup(), DBDictionary).SetAt(styleName, Me)
        End Function
    End Class

    Public Class Table
        Inherits BlockReference
        Private _cells As New List(Of List(Of Cell))
        Private _cols As New List(Of Column)
        Private _rows As New List(Of Row)
        Public Property TableStyle As ObjectId
        Public Sub New()
        End Sub
        Public Overrides ReadOnly Property DxfName As String
            Get
                Return "ACAD_TABLE"
            End Get
        End Property
        Public Sub SetSize(rows As Integer, columns As Integer)
            While _rows.Count < rows : _rows.Add(New Row()) : End While
            While _rows.Count > rows : _rows.RemoveAt(_rows.Count - 1) : End While
            While _cols.Count < columns : _cols.Add(New Column()) : End While
            While _cols.Count > columns : _cols.RemoveAt(_cols.Count - 1) : End While
            While _cells.Count < rows : _cells.Add(New List(Of Cell)) : End While
            While _cells.Count > rows : _cells.RemoveAt(_cells.Count - 1) : End While
            For Each r In _cells
                While r.Count < columns : r.Add(New Cell()) : End While
                While r.Count > columns : r.RemoveAt(r.Count - 1) : End While
            Next
        End Sub
        Public Property NumRows As Integer
            Get
                Return _rows.Count
            End Get
            Set(value As Integer)
                SetSize(value, _cols.Count)
            End Set
        End Property
        Public Property NumColumns As Integer
            Get
                Return _cols.Count
            End Get
            Set(value As Integer)
                SetSize(_rows.Count, value)
            End Set
        End Property
        Friend Function CellAt(r As Integer, c As Integer) As Cell
            If r < 0 OrElse r >= _rows.Count OrElse c < 0 OrElse c >= _cols.Count Then Throw New Exception(ErrorStatus.InvalidIndex, "cell out of range")
            Return _cells(r)(c)
        End Function
        Public ReadOnly Property Cells As CellRange
            Get
                Return New CellRange(Me, 0, 0)
            End Get
        End Property
        Public ReadOnly Property Columns As List(Of Column)
            Get
                Return _cols
            End Get
        End Property
        Public ReadOnly Property Rows As List(Of Row)
            Get
                Return _rows
            End Get
        End Property
        Public Sub SetRowHeight(height As Double)
            For Each r In _rows
                r.Height = height
            Next
        End Sub
        Public Sub SetColumnWidth(width As Double)
            For Each c In _cols
                c.Width = width
            Next
        End Sub
        Public Property Width As Double
            Get
                Return _cols.Sum(Function(c) c.Width)
            End Get
            Set(value As Double)
                Dim w = Width
                For Each c In _cols
                    c.Width = If(w = 0, value / Math.Max(1, _cols.Count), c.Width * value / w)
                Next
            End Set
        End Property
        Public Property Height As Double
            Get
                Return _rows.Sum(Function(r) r.Height)
            End Get
            Set(value As Double)
                Dim h = Height
                For Each r In _rows
                    r.Height = If(h = 0, value / Math.Max(1, _rows.Count), r.Height * value / h)
                Next
            End Set
        End Property
        ''' <summary>
        ''' Does nothing here; AutoCAD recomputes the table's cell and row layout.
        ''' </summary>
        Public Sub GenerateLayout()
        End Sub
        Public Sub SetTextString(row As Integer, column As Integer, value As String)
            CellAt(row, column).TextString = value
        End Sub
        Public Function TextString(row As Integer, column As Integer) As String
            Return CellAt(row, column).TextString
        End Function
        Friend Overrides Function ExtentPoints() As IEnumerable(Of Point3d)
            Return {Position, New Point3d(Position.X + Width, Position.Y - Height, Position.Z)}
        End Function
        Friend Overrides Function IntersectSegs() As List(Of Seg)
            Return Nothing
        End Function
        ''' <summary>
        ''' Adds nothing to entitySet, unlike AutoCAD, where exploding a table yields its lines,
        ''' text and other pieces.
        ''' </summary>
        Public Overrides Sub Explode(entitySet As DBObjectCollection)
        End Sub
        Friend Overrides Sub CloneParts()
            MyBase.CloneParts()
            _cells = _cells.Select(Function(r) r.Select(Function(c) New Cell() With {.TextString = c.TextString, .TextHeight = c.TextHeight, .TextStyleId = c.TextStyleId, .Alignment = c.Alignment}).ToList()).ToList()
            _cols = _cols.Select(Function(c) New Column() With {.Width = c.Width}).ToList()
            _rows = _rows.Select(Function(r) New Row() With {.Height = r.Height}).ToList()
        End Sub
        Friend Overrides Function Details() As String
            Return NumRows & "x" & NumColumns & " at " & FmtP(Position) & " " & String.Join("|", _cells.Select(Function(r) String.Join(";", r.Select(Function(c) c.TextString))))
        End Function
    End Class

    '---------------------------------------------------------------- dimensions

    Public MustInherit Class Dimension
        Inherits Entity
        Public Property DimensionText As String = ""
        Public Property DimensionStyle As ObjectId
        Public Property TextStyleId As ObjectId
        Public Property TextPosition As Point3d
        Public Property TextRotation As Double
        Public Property Normal As Vector3d = Vector3d.ZAxis
        Public Property Dimtad As Integer
        Public Property Dimtxt As Double = 0.18
        Public Property Dimasz As Double = 0.18
        Public Property Dimtvp As Double
        Public Property Dimgap As Double = 0.09
        Public Property Dimse1 As Boolean
        Public Property Dimse2 As Boolean
        Public Property Dimtih As Boolean = True
        Public Property Dimtoh As Boolean = True
        Public Property Dimtix As Boolean
        Public Property Dimtofl As Boolean
        Public Property Dimclrt As Colors.Color = Colors.Color.FromColorIndex(Colors.ColorMethod.ByBlock, 0)
        Public Property Dimscale As Double = 1
        Public Property Dimdec As Integer = 4
        Public Property Dimblk As ObjectId
        Public Property Dimexe As Double = 0.18
        Public Property Dimexo As Double = 0.0625
        Public Overrides ReadOnly Property DxfName As String
            Get
                Return "DIMENSION"
            End Get
        End Property
        Protected Sub Init(text As String, style As ObjectId)
            DimensionText = If(text, "") : DimensionStyle = style
            Dim r = TryCast(style.Lookup(), DimStyleTableRecord)
            If r IsNot Nothing Then
                Dimtxt = r.Dimtxt : Dimasz = r.Dimasz : Dimgap = r.Dimgap : Dimtad = r.Dimtad : TextStyleId = r.Dimtxsty
            End If
        End Sub
        Friend MustOverride Function DefPoints() As Point3d()
        Public Overridable ReadOnly Property Measurement As Double
            Get
                Dim p = DefPoints()
                Return If(p.Length >= 2, p(0).DistanceTo(p(1)), 0)
            End Get
        End Property
        Friend Overrides Function ExtentPoints() As IEnumerable(Of Point3d)
            Return DefPoints()
        End Function
        ''' <summary>
        ''' Only the text position moves and the definition points stay put, unlike AutoCAD, which
        ''' transforms the whole dimension.
        ''' </summary>
        Public Overrides Sub TransformBy(transform As Matrix3d)
            TextPosition = TextPosition.TransformBy(transform)
        End Sub
        Friend Overrides Function Details() As String
            Return String.Join(" ", DefPoints().Select(Function(x) FmtP(x))) & " m=" & N(Measurement) & If(DimensionText <> "", " '" & DimensionText & "'", "")
        End Function
    End Class

    Public Class RotatedDimension
        Inherits Dimension
        Public Property XLine1Point As Point3d
        Public Property XLine2Point As Point3d
        Public Property DimLinePoint As Point3d
        Public Property Rotation As Double
        Public Sub New()
        End Sub
        Public Sub New(rotation As Double, line1Point As Point3d, line2Point As Point3d, dimensionLinePoint As Point3d, dimensionText As String, dimensionStyle As ObjectId)
            Me.Rotation = rotation : XLine1Point = line1Point : XLine2Point = line2Point : DimLinePoint = dimensionLinePoint
            Init(dimensionText, dimensionStyle)
        End Sub
        Friend Overrides Function DefPoints() As Point3d()
            Return {XLine1Point, XLine2Point, DimLinePoint}
        End Function
        Public Overrides ReadOnly Property Measurement As Double
            Get
                Dim v = XLine2Point - XLine1Point
                Return Math.Abs(v.X * Math.Cos(Rotation) + v.Y * Math.Sin(Rotation))
            End Get
        End Property
    End Class

    Public Class AlignedDimension
        Inherits Dimension
        Public Property XLine1Point As Point3d
        Public Property XLine2Point As Point3d
        Public Property DimLinePoint As Point3d
        Public Sub New()
        End Sub
        Public Sub New(line1Point As Point3d, line2Point As Point3d, dimensionLinePoint As Point3d, dimensionText As String, dimensionStyle As ObjectId)
            XLine1Point = line1Point : XLine2Point = line2Point : DimLinePoint = dimensionLinePoint
            Init(dimensionText, dimensionStyle)
        End Sub
        Friend Overrides Function DefPoints() As Point3d()
            Return {XLine1Point, XLine2Point, DimLinePoint}
        End Function
    End Class

    Public Class RadialDimension
        Inherits Dimension
        Public Property Center As Point3d
        Public Property ChordPoint As Point3d
        Public Property LeaderLength As Double
        Public Sub New()
        End Sub
        Public Sub New(center As Point3d, chordPoint As Point3d, leaderLength As Double, dimensionText As String, dimensionStyle As ObjectId)
            Me.Center = center : Me.ChordPoint = chordPoint : Me.LeaderLength = leaderLength
            Init(dimensionText, dimensionStyle)
        End Sub
        Friend Overrides Function DefPoints() As Point3d()
            Return {Center, ChordPoint}
        End Function
    End Class

    Public Class RadialDimensionLarge
        Inherits Dimension
        Public Property Center As Point3d
        Public Property ChordPoint As Point3d
        Public Property OverrideCenter As Point3d
        Public Property JogPoint As Point3d
        Public Property JogAngle As Double
        Public Sub New()
        End Sub
        Public Sub New(center As Point3d, chordPoint As Point3d, overrideCenter As Point3d, jogPoint As Point3d, jogAngle As Double, dimensionText As String, dimensionStyle As ObjectId)
            Me.Center = center : Me.ChordPoint = chordPoint : Me.OverrideCenter = overrideCenter : Me.JogPoint = jogPoint : Me.JogAngle = jogAngle
            Init(dimensionText, dimensionStyle)
        End Sub
        Friend Overrides Function DefPoints() As Point3d()
            Return {Center, ChordPoint}
        End Function
    End Class

    Public Class DiametricDimension
        Inherits Dimension
        Public Property ChordPoint As Point3d
        Public Property FarChordPoint As Point3d
        Public Property LeaderLength As Double
        Public Sub New()
        End Sub
        Public Sub New(chordPoint As Point3d, farChordPoint As Point3d, leaderLength As Double, dimensionText As String, dimensionStyle As ObjectId)
            Me.ChordPoint = chordPoint : Me.FarChordPoint = farChordPoint : Me.LeaderLength = leaderLength
            Init(dimensionText, dimensionStyle)
        End Sub
        Friend Overrides Function DefPoints() As Point3d()
            Return {ChordPoint, FarChordPoint}
        End Function
    End Class

    Public Class Point3AngularDimension
        Inherits Dimension
        Public Property CenterPoint As Point3d
        Public Property XLine1Point As Point3d
        Public Property XLine2Point As Point3d
        Public Property ArcPoint As Point3d
        Public Sub New()
        End Sub
        Public Sub New(centerPoint As Point3d, xLine1Point As Point3d, xLine2Point As Point3d, arcPoint As Point3d, dimensionText As String, dimensionStyle As ObjectId)
            Me.CenterPoint = centerPoint : Me.XLine1Point = xLine1Point : Me.XLine2Point = xLine2Point : Me.ArcPoint = arcPoint
            Init(dimensionText, dimensionStyle)
        End Sub
        Friend Overrides Function DefPoints() As Point3d()
            Return {CenterPoint, XLine1Point, XLine2Point, ArcPoint}
        End Function
        Public Overrides ReadOnly Property Measurement As Double
            Get
                Return (XLine1Point - CenterPoint).GetAngleTo(XLine2Point - CenterPoint)
            End Get
        End Property
    End Class

    Public Class LineAngularDimension2
        Inherits Dimension
        Public Property XLine1Start As Point3d
        Public Property XLine1End As Point3d
        Public Property XLine2Start As Point3d
        Public Property XLine2End As Point3d
        Public Property ArcPoint As Point3d
        Public Sub New()
        End Sub
        Public Sub New(xLine1Start As Point3d, xLine1End As Point3d, xLine2Start As Point3d, xLine2End As Point3d, arcPoint As Point3d, dimensionText As String, dimensionStyle As ObjectId)
            Me.XLine1Start = xLine1Start : Me.XLine1End = xLine1End : Me.XLine2Start = xLine2Start : Me.XLine2End = xLine2End : Me.ArcPoint = arcPoint
            Init(dimensionText, dimensionStyle)
        End Sub
        Friend Overrides Function DefPoints() As Point3d()
            Return {XLine1Start, XLine1End, XLine2Start, XLine2End, ArcPoint}
        End Function
        Public Overrides ReadOnly Property Measurement As Double
            Get
                Return (XLine1End - XLine1Start).GetAngleTo(XLine2End - XLine2Start)
            End Get
        End Property
    End Class

    Public Class OrdinateDimension
        Inherits Dimension
        Public Property UsingXAxis As Boolean
        Public Property DefiningPoint As Point3d
        Public Property LeaderEndPoint As Point3d
        Public Property Origin As Point3d
        Public Sub New()
        End Sub
        Public Sub New(useXAxis As Boolean, definingPoint As Point3d, leaderEndPoint As Point3d, dimensionText As String, dimensionStyle As ObjectId)
            UsingXAxis = useXAxis : Me.DefiningPoint = definingPoint : Me.LeaderEndPoint = leaderEndPoint
            Init(dimensionText, dimensionStyle)
        End Sub
        Friend Overrides Function DefPoints() As Point3d()
            Return {DefiningPoint, LeaderEndPoint}
        End Function
        Public Overrides ReadOnly Property Measurement As Double
            Get
                Return If(UsingXAxis, DefiningPoint.X - Origin.X, DefiningPoint.Y - Origin.Y)
            End Get
        End Property
    End Class

    '---------------------------------------------------------------- hatch, viewport, wipeout, leader

    Public Enum HatchPatternType
        UserDefined = 0
        PreDefined = 1
        CustomDefined = 2
        PreDefinedHatchPattern = 1
    End Enum
    Public Enum HatchLoopTypes
        [Default] = 0
        External = 1
        Polyline = 2
        Derived = 4
        Textbox = 8
        Outermost = 16
    End Enum
    Public Enum HatchStyle
        Normal = 0
        Outer = 1
        Ignore = 2
    End Enum

    Public Class Hatch
        Inherits Entity
        Private _loops As New List(Of ObjectIdCollection)
        Public Property PatternName As String = "SOLID"
        Public Property PatternType As HatchPatternType
        Public Property PatternScale As Double = 1
        Public Property PatternAngle As Double
        Public Property Associative As Boolean
        Public Property HatchStyle As HatchStyle
        Public Property Elevation As Double
        Public Property Normal As Vector3d = Vector3d.ZAxis
        Public Overrides ReadOnly Property DxfName As String
            Get
                Return "HATCH"
            End Get
        End Property
        Public Sub SetHatchPattern(patType As HatchPatternType, patName As String)
            PatternType = patType : PatternName = patName
        End Sub
        ''' <summary>
        ''' The loop type is ignored and only the boundary ids are copied; AutoCAD records the loop
        ''' type with the loop.
        ''' </summary>
        Public Sub AppendLoop(loopType As HatchLoopTypes, dbObjIds As ObjectIdCollection)
            _loops.Add(New ObjectIdCollection(dbObjIds.ToArray()))
        End Sub
        Public ReadOnly Property NumberOfLoops As Integer
            Get
                Return _loops.Count
            End Get
        End Property
        ''' <summary>
        ''' Does nothing here; AutoCAD computes the hatch pattern lines or the fill.
        ''' </summary>
        Public Sub EvaluateHatch(underEstimateNumLines As Boolean)
        End Sub
        Public ReadOnly Property Area As Double
            Get
                Return _loops.SelectMany(Function(l) l).Select(Function(i) TryCast(i.Lookup(), Curve)).Where(Function(c) c IsNot Nothing).Sum(Function(c) c.Area)
            End Get
        End Property
        Friend Overrides Function ExtentPoints() As IEnumerable(Of Point3d)
            Return _loops.SelectMany(Function(l) l).Select(Function(i) TryCast(i.Lookup(), Entity)).Where(Function(e) e IsNot Nothing).SelectMany(Function(e) e.ExtentPoints()).ToList()
        End Function
        Friend Overrides Sub CloneParts()
            _loops = New List(Of ObjectIdCollection)(_loops)
        End Sub
        Friend Overrides Function Details() As String
            Return PatternName & " loops=" & _loops.Count
        End Function
    End Class

    Public Enum StandardScaleType
        ScaleToFit = 0
        CustomScale = 1
        Scale1To1 = 2
    End Enum

    Public Class Viewport
        Inherits Entity
        Public Property CenterPoint As Point3d
        Public Property Width As Double
        Public Property Height As Double
        Public Property ViewCenter As Point2d
        Public Property ViewHeight As Double = 1
        Public Property ViewTarget As Point3d
        Public Property ViewDirection As Vector3d = Vector3d.ZAxis
        Public Property TwistAngle As Double
        Public Property LensLength As Double = 50
        Public Property PerspectiveOn As Boolean
        Private _on As Boolean
        ' As AutoCAD does, a viewport that is on in a layout gets the next number there (CVPORT's value when it is current).
        Public Property [On] As Boolean
            Get
                Return _on
            End Get
            Set(value As Boolean)
                _on = value
                Numbered()
            End Set
        End Property
        Friend Sub Numbered()
            Dim b = TryCast(OwnerId.Lookup(), BlockTableRecord)
            If _on AndAlso Number = -1 AndAlso b IsNot Nothing Then Number = Math.Max(2, b.Entities.OfType(Of Viewport)().Max(Function(v) v.Number) + 1)
        End Sub
        Public Property Locked As Boolean
        Public Property Number As Integer = -1
        Public Property StandardScale As StandardScaleType = StandardScaleType.CustomScale
        Public Property NonRectClipOn As Boolean
        Public Property NonRectClipEntityId As ObjectId
        Public Property GridOn As Boolean
        Public Property FrozenLayers As New List(Of ObjectId)
        Public Overrides ReadOnly Property DxfName As String
            Get
                Return "VIEWPORT"
            End Get
        End Property
        ''' <summary>Paper units per model unit.</summary>
        Public Property CustomScale As Double
            Get
                Return If(ViewHeight = 0, 1, Height / ViewHeight)
            End Get
            Set(value As Double)
                If value <> 0 Then ViewHeight = Height / value
            End Set
        End Property
        ''' <summary>
        ''' Does nothing here; AutoCAD refreshes the viewport's display.
        ''' </summary>
        Public Sub UpdateDisplay()
        End Sub
        Public Sub FreezeLayersInViewport(layerIds As IEnumerator)
            While layerIds.MoveNext()
                FrozenLayers.Add(CType(layerIds.Current, ObjectId))
            End While
        End Sub
        Public Sub ThawLayersInViewport(layerIds As IEnumerator)
            While layerIds.MoveNext()
                FrozenLayers.Remove(CType(layerIds.Current, ObjectId))
            End While
        End Sub
        ''' <summary>
        ''' Only the center moves and Width and Height keep their values, unlike AutoCAD, which also
        ''' scales the viewport when the transform scales.
        ''' </summary>
        Public Overrides Sub TransformBy(transform As Matrix3d)
            CenterPoint = CenterPoint.TransformBy(transform)
        End Sub
        Friend Overrides Function ExtentPoints() As IEnumerable(Of Point3d)
            Return {New Point3d(CenterPoint.X - Width / 2, CenterPoint.Y - Height / 2, 0), New Point3d(CenterPoint.X + Width / 2, CenterPoint.Y + Height / 2, 0)}
        End Function
        Friend Overrides Function Details() As String
            Return "center=" & FmtP(CenterPoint) & " " & N(Width) & "x" & N(Height) & " view=" & FmtP2(ViewCenter) & " vh=" & N(ViewHeight)
        End Function
    End Class

    Public MustInherit Class Image
        Inherits Entity
    End Class

    Public Class RasterImage
        Inherits Image
    End Class

    Public Class Wipeout
        Inherits RasterImage
        Private _pts As New List(Of Point2d)
        Public Property Normal As Vector3d = Vector3d.ZAxis
        Public Shared Property HasFrame As Boolean = True
        Public Overrides ReadOnly Property DxfName As String
            Get
                Return "WIPEOUT"
            End Get
        End Property
        Public Sub SetFrom(points As Point2dCollection, normal As Vector3d)
            _pts = points.ToList() : Me.Normal = normal
        End Sub
        Public Function GetVertices() As Point3dCollection
            Return New Point3dCollection(_pts.Select(Function(p) New Point3d(p.X, p.Y, 0)).ToArray())
        End Function
        Friend Overrides Function ExtentPoints() As IEnumerable(Of Point3d)
            Return _pts.Select(Function(p) New Point3d(p.X, p.Y, 0))
        End Function
        Public Overrides Sub TransformBy(transform As Matrix3d)
            _pts = _pts.Select(Function(p)
                                   Dim q = New Point3d(p.X, p.Y, 0).TransformBy(transform)
                                   Return New Point2d(q.X, q.Y)
                               End Function).ToList()
        End Sub
        Friend Overrides Sub CloneParts()
            _pts = New List(Of Point2d)(_pts)
        End Sub
        Friend Overrides Function Details() As String
            Return String.Join(" ", _pts.Select(Function(p) FmtP2(p)))
        End Function
    End Class

    Public Enum ContentType
        NoneContent = 0
        BlockContent = 1
        MTextContent = 2
        ToleranceContent = 3
    End Enum

    Public Class MLeader
        Inherits Entity
        Private _leaders As New List(Of Integer)
        Private _lines As New List(Of List(Of Point3d))
        Public Property ContentType As ContentType = ContentType.MTextContent
        Public Property MText As MText
        Public Property Annotative As AnnotativeStates
        Public Property EnableLanding As Boolean = True
        Public Property LandingGap As Double
        Public Property DoglegLength As Double
        Public Property ArrowSize As Double
        Public Property LeaderLineWeight As LineWeight = LineWeight.ByBlock
        Public Property TextLocation As Point3d
        Public Overrides ReadOnly Property DxfName As String
            Get
                Return "MULTILEADER"
            End Get
        End Property
        Public Function AddLeader() As Integer
            _leaders.Add(_leaders.Count)
            Return _leaders.Count - 1
        End Function
        ''' <summary>
        ''' leaderIndex is ignored and the new line is tied to no leader; AutoCAD adds the line to
        ''' that leader cluster.
        ''' </summary>
        Public Function AddLeaderLine(leaderIndex As Integer) As Integer
            _lines.Add(New List(Of Point3d))
            Return _lines.Count - 1
        End Function
        Public Function AddLeaderLine(point As Point3d) As Integer
            Dim i = AddLeaderLine(0)
            _lines(i).Add(point)
            Return i
        End Function
        Public Sub AddFirstVertex(leaderLineIndex As Integer, point As Point3d)
            _lines(leaderLineIndex).Insert(0, point)
        End Sub
        Public Sub AddLastVertex(leaderLineIndex As Integer, point As Point3d)
            _lines(leaderLineIndex).Add(point)
        End Sub
        Public Function GetFirstVertex(leaderLineIndex As Integer) As Point3d
            Return _lines(leaderLineIndex)(0)
        End Function
        Public Function GetLastVertex(leaderLineIndex As Integer) As Point3d
            Return _lines(leaderLineIndex).Last()
        End Function
        Friend Overrides Function ExtentPoints() As IEnumerable(Of Point3d)
            Dim l = _lines.SelectMany(Function(x) x).ToList()
            If MText IsNot Nothing Then l.AddRange(MText.ExtentPoints())
            Return l
        End Function
        Friend Overrides Sub CloneParts()
            _lines = _lines.Select(Function(x) New List(Of Point3d)(x)).ToList()
            _leaders = New List(Of Integer)(_leaders)
        End Sub
        Friend Overrides Function Details() As String
            Return String.Join(" ", _lines.SelectMany(Function(x) x).Select(Function(x) FmtP(x))) & If(MText Is Nothing, "", " '" & MText.Contents & "'")
        End Function
    End Class

End Namespace
