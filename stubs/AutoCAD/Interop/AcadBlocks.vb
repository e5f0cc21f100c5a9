' Stand-in for AutoCAD's COM interop: blocks (ModelSpace, PaperSpace) with their Add* methods, and the symbol table collections.
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Colors

Namespace Autodesk.AutoCAD.Interop.Common

    Public Class AcadBlock
        Inherits AcadObject
        Implements IEnumerable

        Public Property Name As String
            Get
                Return Read(Of BlockTableRecord, String)(Id, Function(b) b.Name)
            End Get
            Set(value As String)
                Modify(Of BlockTableRecord)(Id, Sub(b) b.Name = value)
            End Set
        End Property

        Public Property Origin As Object
            Get
                Return Read(Of BlockTableRecord, Object)(Id, Function(b) Arr(b.Origin))
            End Get
            Set(value As Object)
                Dim p = ToPt(value)
                Modify(Of BlockTableRecord)(Id, Sub(b) b.Origin = p)
            End Set
        End Property

        Private Function EntityIds() As List(Of ObjectId)
            Return Read(Of BlockTableRecord, List(Of ObjectId))(Id,
                Function(b)
                    Dim l As New List(Of ObjectId)
                    For Each e As ObjectId In b
                        l.Add(e)
                    Next
                    Return l
                End Function)
        End Function

        Public ReadOnly Property Count As Integer
            Get
                Return EntityIds().Count
            End Get
        End Property

        Public Function Item(Index As Object) As AcadEntity
            Dim ids = EntityIds()
            Dim i = Convert.ToInt32(Index)
            If i < 0 OrElse i >= ids.Count Then Throw Fail("Invalid index " & i)
            Return CType(Wrap(ids(i)), AcadEntity)
        End Function

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return EntityIds().Select(Function(i) Wrap(i)).ToList().GetEnumerator()
        End Function

        Public Function AddLine(StartPoint As Object, EndPoint As Object) As AcadLine
            Return CType(Append(Id, New Line(ToPt(StartPoint), ToPt(EndPoint))), AcadLine)
        End Function

        ' New text takes the current text style (TEXTSTYLE), as AutoCAD's AddText does.
        Public Function AddText(TextString As String, InsertionPoint As Object, Height As Double) As AcadText
            Dim t As New DBText()
            t.Position = ToPt(InsertionPoint)
            t.TextString = TextString
            Return CType(Append(Id, t, Sub(tr, e)
                                          t.Height = Height
                                          If Not Id.Database.Textstyle.IsNull Then t.TextStyleId = Id.Database.Textstyle
                                      End Sub), AcadText)
        End Function

        Public Function AddMText(InsertionPoint As Object, Width As Double, Text As String) As AcadMText
            Dim t As New MText()
            t.Location = ToPt(InsertionPoint)
            t.Width = Width
            t.Contents = Text
            Return CType(Append(Id, t, Sub(tr, e)
                                          If Not Id.Database.Textstyle.IsNull Then t.TextStyleId = Id.Database.Textstyle
                                      End Sub), AcadMText)
        End Function

        Public Function AddLightWeightPolyline(VerticesList As Object) As AcadLWPolyline
            Dim a = ToDoubles(VerticesList)
            If a.Length < 4 OrElse a.Length Mod 2 <> 0 Then Throw Fail("Invalid argument: 2D points expected")
            Dim pl As New Polyline()
            For i = 0 To a.Length \ 2 - 1
                pl.AddVertexAt(i, New Point2d(a(2 * i), a(2 * i + 1)), 0, 0, 0)
            Next
            Return CType(Append(Id, pl), AcadLWPolyline)
        End Function

        Private Shared Function Points3(o As Object) As List(Of Point3d)
            Dim a = ToDoubles(o)
            If a.Length < 6 OrElse a.Length Mod 3 <> 0 Then Throw Fail("Invalid argument: 3D points expected")
            Dim l As New List(Of Point3d)
            For i = 0 To a.Length \ 3 - 1
                l.Add(New Point3d(a(3 * i), a(3 * i + 1), a(3 * i + 2)))
            Next
            Return l
        End Function

        Public Function AddPolyline(VerticesList As Object) As AcadPolyline
            Dim pts = Points3(VerticesList)
            Dim pl As New Polyline2d()
            Return CType(Append(Id, pl, Sub(tr, e)
                                           For Each p In pts
                                               Dim v As New Vertex2d(p, 0, 0, 0, 0)
                                               pl.AppendVertex(v)
                                               tr.AddNewlyCreatedDBObject(v, True)
                                           Next
                                       End Sub), AcadPolyline)
        End Function

        Public Function Add3DPoly(PointsArray As Object) As Acad3DPolyline
            Dim pts = Points3(PointsArray)
            Dim pl As New Polyline3d()
            Return CType(Append(Id, pl, Sub(tr, e)
                                           For Each p In pts
                                               Dim v As New PolylineVertex3d(p)
                                               pl.AppendVertex(v)
                                               tr.AddNewlyCreatedDBObject(v, True)
                                           Next
                                       End Sub), Acad3DPolyline)
        End Function

        Public Function AddPoint(Point As Object) As AcadPoint
            Return CType(Append(Id, New DBPoint(ToPt(Point))), AcadPoint)
        End Function

        Public Function AddCircle(Center As Object, Radius As Double) As AcadCircle
            Return CType(Append(Id, New Circle(ToPt(Center), Vector3d.ZAxis, Radius)), AcadCircle)
        End Function

        Public Function AddArc(Center As Object, Radius As Double, StartAngle As Double, EndAngle As Double) As AcadArc
            Return CType(Append(Id, New Arc(ToPt(Center), Radius, StartAngle, EndAngle)), AcadArc)
        End Function

        Public Function AddHatch(PatternType As Integer, PatternName As String, Associativity As Boolean, Optional HatchObjectType As Object = Nothing) As AcadHatch
            ' HatchObjectType is ignored, so a plain hatch is always made. AutoCAD's AddHatch
            ' makes a gradient fill when this argument asks for one.
            Dim h As New Hatch()
            Return CType(Append(Id, h, Sub(tr, e)
                                          h.SetHatchPattern(CType(PatternType, HatchPatternType), PatternName)
                                          h.Associative = Associativity
                                      End Sub), AcadHatch)
        End Function

        Public Function AddAttribute(Height As Double, Mode As AcAttributeMode, Prompt As String, InsertionPoint As Object, Tag As String, Value As String) As AcadAttribute
            Dim a As New AttributeDefinition()
            a.Position = ToPt(InsertionPoint)
            a.Prompt = Prompt
            a.Tag = Tag
            a.TextString = Value
            ' Only the invisible, constant, verify and preset bits of Mode are read here, and any
            ' other bit is dropped. AutoCAD also applies its lock-position and multiple-line
            ' attribute modes.
            a.Invisible = (Mode And AcAttributeMode.acAttributeModeInvisible) <> 0
            a.Constant = (Mode And AcAttributeMode.acAttributeModeConstant) <> 0
            a.Verifiable = (Mode And AcAttributeMode.acAttributeModeVerify) <> 0
            a.Preset = (Mode And AcAttributeMode.acAttributeModePreset) <> 0
            Return CType(Append(Id, a, Sub(tr, e) a.Height = Height), AcadAttribute)
        End Function

        ' Name is a block in the drawing, or a drawing file whose name (without folder and extension) names the block.
        ' The stand-in cannot read DWG files: an existing file's block is inserted with an empty definition.
        Public Function InsertBlock(InsertionPoint As Object, Name As String, Xscale As Double, Yscale As Double, ZScale As Double, Rotation As Double, Optional Password As Object = Nothing) As AcadBlockReference
            ' Password is not used in this stub. AutoCAD uses it to open a password-protected
            ' drawing file.
            Dim db = Id.Database
            Dim isFile = Name.Contains("\") OrElse Name.Contains("/") OrElse Name.EndsWith(".dwg", StringComparison.OrdinalIgnoreCase)
            Dim blockName = If(isFile, IO.Path.GetFileNameWithoutExtension(Name.Replace("\", "/").Split("/"c).Last()), Name)
            Dim btrId As ObjectId
            Using tr As Transaction = db.TransactionManager.StartTransaction()
                Dim bt = CType(tr.GetObject(db.BlockTableId, OpenMode.ForRead), BlockTable)
                If bt.Has(blockName) Then
                    btrId = bt(blockName)
                ElseIf isFile AndAlso IO.File.Exists(Name) Then
                    Dim rec As New BlockTableRecord()
                    rec.Name = blockName
                    bt.UpgradeOpen()
                    btrId = bt.Add(rec)
                    tr.AddNewlyCreatedDBObject(rec, True)
                Else
                    Throw Fail(If(isFile, "File not found: " & Name, "Key not found: block " & Name))
                End If
                tr.Commit()
            End Using
            Dim br As New BlockReference(ToPt(InsertionPoint), btrId)
            br.ScaleFactors = New Scale3d(Xscale, Yscale, ZScale)
            br.Rotation = Rotation
            Return CType(Append(Id, br, Sub(tr, e)
                                           Dim def = CType(tr.GetObject(btrId, OpenMode.ForRead), BlockTableRecord)
                                           For Each eid As ObjectId In def
                                               Dim ad = TryCast(tr.GetObject(eid, OpenMode.ForRead), AttributeDefinition)
                                               If ad Is Nothing OrElse ad.Constant Then Continue For
                                               Dim ar As New AttributeReference()
                                               ar.SetAttributeFromBlock(ad, br.BlockTransform)
                                               ar.TextString = ad.TextString
                                               br.AttributeCollection.AppendAttribute(ar)
                                               tr.AddNewlyCreatedDBObject(ar, True)
                                           Next
                                       End Sub), AcadBlockReference)
        End Function
    End Class

    Public Class AcadModelSpace
        Inherits AcadBlock
    End Class

    Public Class IAcadPaperSpace
        Inherits AcadBlock
    End Class

    Public Class AcadPaperSpace
        Inherits IAcadPaperSpace
    End Class

    ' A symbol table seen through COM: Item by name or index, Count, For Each, Add returning the existing record.
    Public MustInherit Class AcadTable(Of T As AcadObject)
        Inherits AcadObject
        Implements IEnumerable

        Friend MustOverride Function NewRecord() As SymbolTableRecord

        Public ReadOnly Property Count As Integer
            Get
                Return RecordIds(Id).Count
            End Get
        End Property

        Public Function Item(Index As Object) As T
            If TypeOf Index Is String Then
                Dim name = CStr(Index)
                Dim rid = Use(Of SymbolTable, ObjectId)(Id, False, Function(tr, t) FindRecord(tr, Id, name))
                If rid.IsNull Then Throw Fail("Key not found: " & name)
                Return CType(Wrap(rid), T)
            End If
            Dim ids = RecordIds(Id)
            Dim i = Convert.ToInt32(Index)
            If i < 0 OrElse i >= ids.Count Then Throw Fail("Invalid index " & i)
            Return CType(Wrap(ids(i)), T)
        End Function

        Public Function Add(Name As String) As T
            Return CType(Wrap(AddRecord(Id, Name, AddressOf NewRecord)), T)
        End Function

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return RecordIds(Id).Select(Function(i) Wrap(i)).ToList().GetEnumerator()
        End Function
    End Class

    Public Class IAcadLayers
        Inherits AcadTable(Of AcadLayer)

        Friend Overrides Function NewRecord() As SymbolTableRecord
            Return New LayerTableRecord()
        End Function
    End Class

    Public Class AcadLayers
        Inherits IAcadLayers
    End Class

    Public Class AcadTextStyles
        Inherits AcadTable(Of AcadTextStyle)

        Friend Overrides Function NewRecord() As SymbolTableRecord
            Return New TextStyleTableRecord()
        End Function
    End Class

    Public Class IAcadLineTypes
        Inherits AcadTable(Of AcadLineType)

        Friend Overrides Function NewRecord() As SymbolTableRecord
            Return New LinetypeTableRecord()
        End Function

        Public Sub Load(Name As String, FileName As String)
            Id.Database.LoadLineTypeFile(Name, FileName)
        End Sub
    End Class

    Public Class AcadLineTypes
        Inherits IAcadLineTypes
    End Class

    Public Class AcadBlocks
        Inherits AcadTable(Of AcadBlock)

        Friend Overrides Function NewRecord() As SymbolTableRecord
            Return New BlockTableRecord()
        End Function

        Public Overloads Function Add(InsertionPoint As Object, Name As String) As AcadBlock
            Dim b = MyBase.Add(Name)
            b.Origin = InsertionPoint
            Return b
        End Function
    End Class

    Public Class AcadLayer
        Inherits AcadObject

        Public Property Name As String
            Get
                Return Read(Of LayerTableRecord, String)(Id, Function(l) l.Name)
            End Get
            Set(value As String)
                Modify(Of LayerTableRecord)(Id, Sub(l) l.Name = value)
            End Set
        End Property

        Public Property Description As String
            Get
                Return Read(Of LayerTableRecord, String)(Id, Function(l) l.Description)
            End Get
            Set(value As String)
                Modify(Of LayerTableRecord)(Id, Sub(l) l.Description = value)
            End Set
        End Property

        Public Property Linetype As String
            Get
                Return Use(Of LayerTableRecord, String)(Id, False, Function(tr, l) RecordName(tr, l.LinetypeObjectId))
            End Get
            Set(value As String)
                Use(Of LayerTableRecord, Boolean)(Id, True,
                    Function(tr, l)
                        Dim lt = FindRecord(tr, Id.Database.LinetypeTableId, value)
                        If lt.IsNull Then Throw Fail("Key not found: linetype " & value)
                        l.LinetypeObjectId = lt
                        Return True
                    End Function)
            End Set
        End Property

        Public Property color As ACAD_COLOR
            Get
                Return CType(Read(Of LayerTableRecord, Integer)(Id, Function(l) l.Color.ColorIndex), ACAD_COLOR)
            End Get
            Set(value As ACAD_COLOR)
                Modify(Of LayerTableRecord)(Id, Sub(l) l.Color = Global.Autodesk.AutoCAD.Colors.Color.FromColorIndex(Global.Autodesk.AutoCAD.Colors.ColorMethod.ByAci, CShort(value)))
            End Set
        End Property

        Public Property TrueColor As AcadAcCmColor
            Get
                Return New AcadAcCmColor With {.ColorIndex = CType(CInt(color), AcColor)}
            End Get
            Set(value As AcadAcCmColor)
                ' Only the colour index is carried over, so a true (RGB) colour set through
                ' TrueColor is reduced to its index here. AutoCAD keeps the true colour on the
                ' layer.
                color = CType(CInt(value.ColorIndex), ACAD_COLOR)
            End Set
        End Property

        Public Property LayerOn As Boolean
            Get
                Return Not Read(Of LayerTableRecord, Boolean)(Id, Function(l) l.IsOff)
            End Get
            Set(value As Boolean)
                Modify(Of LayerTableRecord)(Id, Sub(l) l.IsOff = Not value)
            End Set
        End Property

        Public Property Freeze As Boolean
            Get
                Return Read(Of LayerTableRecord, Boolean)(Id, Function(l) l.IsFrozen)
            End Get
            Set(value As Boolean)
                Modify(Of LayerTableRecord)(Id, Sub(l) l.IsFrozen = value)
            End Set
        End Property

        Public Property Lock As Boolean
            Get
                Return Read(Of LayerTableRecord, Boolean)(Id, Function(l) l.IsLocked)
            End Get
            Set(value As Boolean)
                Modify(Of LayerTableRecord)(Id, Sub(l) l.IsLocked = value)
            End Set
        End Property
    End Class

    Public Class AcadTextStyle
        Inherits AcadObject

        Public Property Name As String
            Get
                Return Read(Of TextStyleTableRecord, String)(Id, Function(s) s.Name)
            End Get
            Set(value As String)
                Modify(Of TextStyleTableRecord)(Id, Sub(s) s.Name = value)
            End Set
        End Property

        Public Property fontFile As String
            Get
                Return Read(Of TextStyleTableRecord, String)(Id, Function(s) s.FileName)
            End Get
            Set(value As String)
                Modify(Of TextStyleTableRecord)(Id, Sub(s) s.FileName = value)
            End Set
        End Property

        Public Property BigFontFile As String
            Get
                Return Read(Of TextStyleTableRecord, String)(Id, Function(s) s.BigFontFileName)
            End Get
            Set(value As String)
                Modify(Of TextStyleTableRecord)(Id, Sub(s) s.BigFontFileName = value)
            End Set
        End Property

        Public Property Height As Double
            Get
                Return Read(Of TextStyleTableRecord, Double)(Id, Function(s) s.TextSize)
            End Get
            Set(value As Double)
                Modify(Of TextStyleTableRecord)(Id, Sub(s) s.TextSize = value)
            End Set
        End Property

        Public Property Width As Double
            Get
                Return Read(Of TextStyleTableRecord, Double)(Id, Function(s) s.XScale)
            End Get
            Set(value As Double)
                Modify(Of TextStyleTableRecord)(Id, Sub(s) s.XScale = value)
            End Set
        End Property

        Public Property ObliqueAngle As Double
            Get
                Return Read(Of TextStyleTableRecord, Double)(Id, Function(s) s.ObliquingAngle)
            End Get
            Set(value As Double)
                Modify(Of TextStyleTableRecord)(Id, Sub(s) s.ObliquingAngle = value)
            End Set
        End Property
    End Class

    Public Class AcadLineType
        Inherits AcadObject

        Public ReadOnly Property Name As String
            Get
                Return Read(Of LinetypeTableRecord, String)(Id, Function(l) l.Name)
            End Get
        End Property

        Public Property Description As String
            Get
                Return Read(Of LinetypeTableRecord, String)(Id, Function(l) l.AsciiDescription)
            End Get
            Set(value As String)
                Modify(Of LinetypeTableRecord)(Id, Sub(l) l.AsciiDescription = value)
            End Set
        End Property
    End Class

    Public Class AcadLayouts
        Inherits AcadObject
        Implements IEnumerable

        Private Function Entries() As List(Of KeyValuePair(Of String, ObjectId))
            Return Read(Of DBDictionary, List(Of KeyValuePair(Of String, ObjectId)))(Id,
                Function(d)
                    Dim l As New List(Of KeyValuePair(Of String, ObjectId))
                    For Each e As DBDictionaryEntry In d
                        l.Add(New KeyValuePair(Of String, ObjectId)(e.Key, e.Value))
                    Next
                    Return l
                End Function)
        End Function

        Public ReadOnly Property Count As Integer
            Get
                Return Entries().Count
            End Get
        End Property

        Public Function Item(Index As Object) As AcadLayout
            Dim es = Entries()
            If TypeOf Index Is String Then
                For Each e In es
                    If String.Equals(e.Key, CStr(Index), StringComparison.OrdinalIgnoreCase) Then Return CType(Wrap(e.Value), AcadLayout)
                Next
                Throw Fail("Key not found: layout " & CStr(Index))
            End If
            Dim i = Convert.ToInt32(Index)
            If i < 0 OrElse i >= es.Count Then Throw Fail("Invalid index " & i)
            Return CType(Wrap(es(i).Value), AcadLayout)
        End Function

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return Entries().Select(Function(e) Wrap(e.Value)).ToList().GetEnumerator()
        End Function
    End Class

    Public Class AcadLayout
        Inherits AcadObject

        Public ReadOnly Property Name As String
            Get
                Return Read(Of Layout, String)(Id, Function(l) l.LayoutName)
            End Get
        End Property

        Public ReadOnly Property ModelType As Boolean
            Get
                Return Read(Of Layout, Boolean)(Id, Function(l) l.ModelType)
            End Get
        End Property

        Public ReadOnly Property Block As AcadBlock
            Get
                Return CType(Wrap(Read(Of Layout, ObjectId)(Id, Function(l) l.BlockTableRecordId)), AcadBlock)
            End Get
        End Property
    End Class

End Namespace
