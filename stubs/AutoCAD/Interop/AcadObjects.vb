' Stand-in for AutoCAD's COM interop: AcadObject, AcadEntity and the entity interfaces, over the managed objects.
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Colors

Namespace Autodesk.AutoCAD.Interop.Common

    Public Class AcadObject
        Friend Id As ObjectId

        Public ReadOnly Property Handle As String
            Get
                Return Read(Of DBObject, String)(Id, Function(o) o.Handle.ToString())
            End Get
        End Property

        Public ReadOnly Property ObjectName As String
            Get
                Return Read(Of DBObject, String)(Id, AddressOf ClassName)
            End Get
        End Property

        ' The handle's value stands for the object id: unique within the drawing and mapped back by ObjectIdToObject.
        Public ReadOnly Property ObjectID As Long
            Get
                Return Convert.ToInt64(Handle, 16)
            End Get
        End Property

        Public ReadOnly Property OwnerID As Long
            Get
                Dim owner = Read(Of DBObject, ObjectId)(Id, Function(o) o.OwnerId)
                Return Read(Of DBObject, Long)(owner, Function(o) Convert.ToInt64(o.Handle.ToString(), 16))
            End Get
        End Property

        Public ReadOnly Property Document As Object
            Get
                Return DocOf(Id.Database)
            End Get
        End Property

        Public ReadOnly Property Application As Object
            Get
                Return Autodesk.AutoCAD.ApplicationServices.Application.AcadApplication
            End Get
        End Property

        Public Sub Delete()
            Modify(Of DBObject)(Id, Sub(o) o.Erase())
        End Sub

        Public Sub [Erase]()
            Delete()
        End Sub

        ' XDataType: group codes (1001 first for each application); XDataValue: the values, same length.
        Public Sub SetXData(XDataType As Object, XDataValue As Object)
            Dim codes = Items(XDataType), vals = Items(XDataValue)
            If codes.Length = 0 OrElse codes.Length <> vals.Length Then Throw Fail("Invalid argument: xdata arrays")
            If Convert.ToInt32(codes(0)) <> 1001 Then Throw Fail("Invalid argument: xdata must start with group code 1001")
            Dim given As New List(Of TypedValue)
            For i = 0 To codes.Length - 1
                given.Add(ToTyped(Convert.ToInt32(codes(i)), vals(i)))
            Next
            Dim newGroups = Groups(given)
            Use(Of DBObject, Boolean)(Id, True,
                Function(tr, o)
                    Dim apps As New HashSet(Of String)(StringComparer.OrdinalIgnoreCase)
                    For Each g In newGroups
                        RegisterApp(tr, Id.Database, AppOf(g))
                        apps.Add(AppOf(g))
                    Next
                    Dim all As New List(Of TypedValue)
                    If o.XData IsNot Nothing Then
                        For Each g In Groups(o.XData.AsArray())
                            If Not apps.Contains(AppOf(g)) Then all.AddRange(g)
                        Next
                    End If
                    For Each g In newGroups
                        all.AddRange(g)
                    Next
                    o.XData = New ResultBuffer(all.ToArray())
                    Return True
                End Function)
        End Sub

        ' AppName "" returns every application's xdata. Nothing found leaves both arrays Nothing (COM's Empty).
        Public Sub GetXData(AppName As String, ByRef XDataType As Object, ByRef XDataValue As Object)
            Dim found = Read(Of DBObject, List(Of TypedValue))(Id,
                Function(o)
                    Dim l As New List(Of TypedValue)
                    If o.XData Is Nothing Then Return l
                    For Each g In Groups(o.XData.AsArray())
                        If String.IsNullOrEmpty(AppName) OrElse String.Equals(AppOf(g), AppName, StringComparison.OrdinalIgnoreCase) Then l.AddRange(g)
                    Next
                    Return l
                End Function)
            If found.Count = 0 Then
                XDataType = Nothing
                XDataValue = Nothing
                Return
            End If
            XDataType = found.Select(Function(t) t.TypeCode).ToArray()
            XDataValue = found.Select(Function(t) FromTyped(t)).ToArray()
        End Sub
    End Class

    Public Class AcadEntity
        Inherits AcadObject

        Public ReadOnly Property EntityName As String
            Get
                Return ObjectName
            End Get
        End Property

        Public Property Layer As String
            Get
                Return Read(Of Entity, String)(Id, Function(e) e.Layer)
            End Get
            Set(value As String)
                Modify(Of Entity)(Id, Sub(e) e.Layer = value)
            End Set
        End Property

        Public Property Linetype As String
            Get
                Return Read(Of Entity, String)(Id, Function(e) e.Linetype)
            End Get
            Set(value As String)
                Modify(Of Entity)(Id, Sub(e) e.Linetype = value)
            End Set
        End Property

        Public Property LinetypeScale As Double
            Get
                Return Read(Of Entity, Double)(Id, Function(e) e.LinetypeScale)
            End Get
            Set(value As Double)
                Modify(Of Entity)(Id, Sub(e) e.LinetypeScale = value)
            End Set
        End Property

        Public Property color As ACAD_COLOR
            Get
                Return CType(Read(Of Entity, Integer)(Id, Function(e) e.ColorIndex), ACAD_COLOR)
            End Get
            Set(value As ACAD_COLOR)
                Modify(Of Entity)(Id, Sub(e) e.ColorIndex = CInt(value))
            End Set
        End Property

        Public Property TrueColor As AcadAcCmColor
            Get
                ' The color built here carries only the entity's color index, so a true RGB or
                ' color-book color on the entity is lost; AutoCAD's AcCmColor also holds those and
                ' reports them with the RGB color method. The setter likewise applies only the
                ' index.
                Return New AcadAcCmColor With {.ColorIndex = CType(Read(Of Entity, Integer)(Id, Function(e) e.ColorIndex), AcColor)}
            End Get
            Set(value As AcadAcCmColor)
                Modify(Of Entity)(Id, Sub(e) e.ColorIndex = CInt(value.ColorIndex))
            End Set
        End Property

        Public Property Visible As Boolean
            Get
                Return Read(Of Entity, Boolean)(Id, Function(e) e.Visible)
            End Get
            Set(value As Boolean)
                Modify(Of Entity)(Id, Sub(e) e.Visible = value)
            End Set
        End Property

        Public ReadOnly Property Hyperlinks As AcadHyperlinks
            Get
                Return New AcadHyperlinks With {.Owner = Id}
            End Get
        End Property

        ' No display to refresh: the drawing holds the object as soon as it is changed.
        Public Sub Update()
        End Sub

        Public Sub Highlight(Optional HighlightFlag As Boolean = True)
            Modify(Of Entity)(Id, Sub(e)
                                      If HighlightFlag Then e.Highlight() Else e.Unhighlight()
                                  End Sub)
        End Sub

        Friend Sub Transform(m As Matrix3d)
            Modify(Of Entity)(Id, Sub(e) e.TransformBy(m))
        End Sub

        Public Sub Move(FromPoint As Object, ToPoint As Object)
            Transform(Matrix3d.Displacement(ToPt(FromPoint).GetVectorTo(ToPt(ToPoint))))
        End Sub

        Public Sub Rotate(BasePoint As Object, RotationAngle As Double)
            Transform(Matrix3d.Rotation(RotationAngle, Vector3d.ZAxis, ToPt(BasePoint)))
        End Sub

        Public Sub ScaleEntity(BasePoint As Object, ScaleFactor As Double)
            Transform(Matrix3d.Scaling(ScaleFactor, ToPt(BasePoint)))
        End Sub

        ' Copy and Mirror put a new entity in the same block as the original, as AutoCAD does.
        Friend Function CloneInOwner(m As Matrix3d?) As Object
            Dim owner = Read(Of Entity, ObjectId)(Id, Function(e) e.OwnerId)
            Dim copy = Read(Of Entity, Entity)(Id, Function(e) CType(e.Clone(), Entity))
            If m.HasValue Then copy.TransformBy(m.Value)
            Using tr As Transaction = owner.Database.TransactionManager.StartTransaction()
                Dim btr = CType(tr.GetObject(owner, OpenMode.ForWrite), BlockTableRecord)
                btr.AppendEntity(copy)
                tr.AddNewlyCreatedDBObject(copy, True)
                tr.Commit()
            End Using
            Return Wrap(copy.ObjectId)
        End Function

        Public Function Copy() As Object
            Return CloneInOwner(Nothing)
        End Function

        Public Function Mirror(Point1 As Object, Point2 As Object) As Object
            Return CloneInOwner(Matrix3d.Mirroring(New Line3d(ToPt(Point1), ToPt(Point2))))
        End Function

        Public Sub GetBoundingBox(ByRef MinPoint As Object, ByRef MaxPoint As Object)
            Dim ext = Read(Of Entity, Extents3d)(Id, Function(e) e.GeometricExtents)
            MinPoint = Arr(ext.MinPoint)
            MaxPoint = Arr(ext.MaxPoint)
        End Sub

        ' The intersection points as one flat array x1, y1, z1, x2, ... (empty when the objects do not meet).
        Public Function IntersectWith(IntersectObject As Object, [option] As AcExtendOption) As Object
            Dim other = CType(IntersectObject, AcadEntity)
            Dim mode As Intersect
            Select Case [option]
                Case AcExtendOption.acExtendThisEntity : mode = Intersect.ExtendThis
                Case AcExtendOption.acExtendOtherEntity : mode = Intersect.ExtendArgument
                Case AcExtendOption.acExtendBoth : mode = Intersect.ExtendBoth
                Case Else : mode = Intersect.OnBothOperands
            End Select
            Dim pts As New Point3dCollection()
            Using tr As Transaction = Id.Database.TransactionManager.StartTransaction()
                Dim a = CType(tr.GetObject(Id, OpenMode.ForRead), Entity)
                Dim b = CType(tr.GetObject(other.Id, OpenMode.ForRead), Entity)
                a.IntersectWith(b, mode, pts, IntPtr.Zero, IntPtr.Zero)
                tr.Commit()
            End Using
            Dim res As New List(Of Double)
            For Each p As Point3d In pts
                res.AddRange(Arr(p))
            Next
            Return res.ToArray()
        End Function
    End Class

    Public Class AcadAcCmColor
        Public Property ColorIndex As AcColor = AcColor.acByLayer

        ''' <summary>
        ''' Unlike AutoCAD, where ColorMethod can also be set and can report acColorMethodByRGB,
        ''' this stub derives it read-only from the index and so gives only by-layer, by-block or
        ''' ACI.
        ''' </summary>
        Public ReadOnly Property ColorMethod As AcColorMethod
            Get
                Select Case ColorIndex
                    Case AcColor.acByLayer : Return AcColorMethod.acColorMethodByLayer
                    Case AcColor.acByBlock : Return AcColorMethod.acColorMethodByBlock
                    Case Else : Return AcColorMethod.acColorMethodByACI
                End Select
            End Get
        End Property
    End Class

    Public Class AcadHyperlinks
        Friend Owner As ObjectId

        Public ReadOnly Property Count As Integer
            Get
                Return Read(Of Entity, Integer)(Owner, Function(e) e.Hyperlinks.Count)
            End Get
        End Property

        Public Function Item(Index As Integer) As AcadHyperlink
            ' The stub does not check the index here, so a bad index fails only when a field of
            ' the returned link is read or set, unlike AutoCAD's Item, which raises an error at
            ' once.
            Return New AcadHyperlink With {.Owner = Owner, .Index = Index}
        End Function

        Public Function Add(Name As String, Optional Description As Object = Nothing, Optional NamedLocation As Object = Nothing) As AcadHyperlink
            Dim n = Use(Of Entity, Integer)(Owner, True,
                Function(tr, e)
                    Dim h As New HyperLink()
                    h.Name = Name
                    h.Description = If(Description Is Nothing, "", CStr(Description))
                    h.SubLocation = If(NamedLocation Is Nothing, "", CStr(NamedLocation))
                    e.Hyperlinks.Add(h)
                    Return e.Hyperlinks.Count - 1
                End Function)
            Return Item(n)
        End Function
    End Class

    Public Class AcadHyperlink
        Friend Owner As ObjectId
        Friend Index As Integer

        Private Function Field(f As Func(Of HyperLink, String)) As String
            Return Read(Of Entity, String)(Owner, Function(e) f(e.Hyperlinks(Index)))
        End Function

        Private Sub SetField(a As Action(Of HyperLink))
            Modify(Of Entity)(Owner, Sub(e) a(e.Hyperlinks(Index)))
        End Sub

        Public Property URL As String
            Get
                Return Field(Function(h) h.Name)
            End Get
            Set(value As String)
                SetField(Sub(h) h.Name = value)
            End Set
        End Property

        Public Property URLDescription As String
            Get
                Return Field(Function(h) h.Description)
            End Get
            Set(value As String)
                SetField(Sub(h) h.Description = value)
            End Set
        End Property

        Public Property URLNamedLocation As String
            Get
                Return Field(Function(h) h.SubLocation)
            End Get
            Set(value As String)
                SetField(Sub(h) h.SubLocation = value)
            End Set
        End Property
    End Class

End Namespace
