' Stand-in for AutoCAD's COM interop: AcadApplication, AcadDocument(s), the selection sets, over the managed documents.
Imports System.Runtime.InteropServices
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Interop.Common

Namespace Autodesk.AutoCAD.Interop

    Public Class IAcadApplication
        Public ReadOnly Property ActiveDocument As AcadDocument
            Get
                Dim d = Application.DocumentManager.MdiActiveDocument
                Return If(d Is Nothing, Nothing, CType(d.AcadDocument, AcadDocument))
            End Get
        End Property

        Public ReadOnly Property Documents As AcadDocuments
            Get
                Return New AcadDocuments()
            End Get
        End Property

        Public ReadOnly Property Name As String
            Get
                Return "AutoCAD"
            End Get
        End Property

        Public ReadOnly Property Path As String
            Get
                ' Gives the folder that holds this assembly, while AutoCAD's Path gives the folder
                ' of its own program files.
                Return IO.Path.GetDirectoryName(GetType(IAcadApplication).Assembly.Location)
            End Get
        End Property

        ''' <summary>
        ''' Setting Visible only stores the flag here; in AutoCAD it shows or hides the application
        ''' window.
        ''' </summary>
        Public Property Visible As Boolean = True

        ' Zooming changes only what the screen shows; the stand-in has no screen.
        Public Sub ZoomExtents()
        End Sub

        Public Sub ZoomAll()
        End Sub

        Public Sub ZoomPrevious()
        End Sub

        Public Sub ZoomWindow(LowerLeft As Object, UpperRight As Object)
        End Sub
    End Class

    Public Class AcadApplication
        Inherits IAcadApplication
    End Class

    Public Class AcadDocuments
        Implements IEnumerable

        Private Shared Function Docs() As List(Of AcadDocument)
            Dim l As New List(Of AcadDocument)
            For Each d As Document In Application.DocumentManager
                l.Add(CType(d.AcadDocument, AcadDocument))
            Next
            Return l
        End Function

        Public ReadOnly Property Count As Integer
            Get
                Return Docs().Count
            End Get
        End Property

        Public Function Item(Index As Object) As AcadDocument
            Dim l = Docs()
            If TypeOf Index Is String Then
                Dim r = l.FirstOrDefault(Function(d) String.Equals(d.Name, CStr(Index), StringComparison.OrdinalIgnoreCase) OrElse String.Equals(d.FullName, CStr(Index), StringComparison.OrdinalIgnoreCase))
                If r Is Nothing Then Throw Fail("Key not found: document " & CStr(Index))
                Return r
            End If
            Return l(Convert.ToInt32(Index))
        End Function

        Public Function Open(Name As String, Optional [ReadOnly] As Object = Nothing, Optional Password As Object = Nothing) As AcadDocument
            ' The Password argument is ignored here, while AutoCAD uses it to open a
            ' password-protected drawing.
            Dim d = Application.DocumentManager.Open(Name, If([ReadOnly] Is Nothing, False, CBool([ReadOnly])))
            Return CType(d.AcadDocument, AcadDocument)
        End Function

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return Docs().GetEnumerator()
        End Function
    End Class

    Public Class IAcadDocument
        Friend Doc As Document
        Private ReadOnly _sets As New AcadSelectionSets()

        Friend ReadOnly Property Db As Database
            Get
                Return Doc.Database
            End Get
        End Property

        Friend Function BlockId(name As String) As ObjectId
            Using tr As Transaction = Db.TransactionManager.StartTransaction()
                Dim bt = CType(tr.GetObject(Db.BlockTableId, OpenMode.ForRead), BlockTable)
                Dim id = bt(name)
                tr.Commit()
                Return id
            End Using
        End Function

        Public ReadOnly Property ModelSpace As AcadModelSpace
            Get
                Return CType(Wrap(BlockId(BlockTableRecord.ModelSpace)), AcadModelSpace)
            End Get
        End Property

        Public ReadOnly Property PaperSpace As AcadPaperSpace
            Get
                Return CType(Wrap(BlockId(BlockTableRecord.PaperSpace)), AcadPaperSpace)
            End Get
        End Property

        Public ReadOnly Property Blocks As AcadBlocks
            Get
                Return New AcadBlocks With {.Id = Db.BlockTableId}
            End Get
        End Property

        Public ReadOnly Property Layers As AcadLayers
            Get
                Return New AcadLayers With {.Id = Db.LayerTableId}
            End Get
        End Property

        Public ReadOnly Property Linetypes As AcadLineTypes
            Get
                Return New AcadLineTypes With {.Id = Db.LinetypeTableId}
            End Get
        End Property

        Public ReadOnly Property TextStyles As AcadTextStyles
            Get
                Return New AcadTextStyles With {.Id = Db.TextStyleTableId}
            End Get
        End Property

        Public ReadOnly Property Layouts As AcadLayouts
            Get
                Return New AcadLayouts With {.Id = Db.LayoutDictionaryId}
            End Get
        End Property

        Public ReadOnly Property SelectionSets As AcadSelectionSets
            Get
                _sets.Owner = CType(Me, AcadDocument)
                Return _sets
            End Get
        End Property

        Public ReadOnly Property Utility As AcadUtility
            Get
                Return New AcadUtility With {.Owner = CType(Me, AcadDocument)}
            End Get
        End Property

        Public ReadOnly Property Application As AcadApplication
            Get
                Return CType(ApplicationServices.Application.AcadApplication, AcadApplication)
            End Get
        End Property

        Public Property ActiveLayer As AcadLayer
            Get
                Return CType(Wrap(Db.Clayer), AcadLayer)
            End Get
            Set(value As AcadLayer)
                Db.Clayer = value.Id
            End Set
        End Property

        Public Property ActiveTextStyle As AcadTextStyle
            Get
                Return CType(Wrap(Db.Textstyle), AcadTextStyle)
            End Get
            Set(value As AcadTextStyle)
                Db.Textstyle = value.Id
            End Set
        End Property

        Public Property ActiveLayout As AcadLayout
            Get
                Dim lm = LayoutManager.Current
                Return CType(Wrap(lm.GetLayoutId(lm.CurrentLayout)), AcadLayout)
            End Get
            Set(value As AcadLayout)
                LayoutManager.Current.CurrentLayout = value.Name
            End Set
        End Property

        Public Property ActiveSpace As AcActiveSpace
            Get
                Return If(Db.TileMode, AcActiveSpace.acModelSpace, AcActiveSpace.acPaperSpace)
            End Get
            Set(value As AcActiveSpace)
                Db.TileMode = (value = AcActiveSpace.acModelSpace)
            End Set
        End Property

        Private _msViewport As ObjectId

        ' True while a layout's floating viewport is active (MSPACE); the stand-in tracks which one here and in CVPORT.
        Public Property MSpace As Boolean
            Get
                Return Not Db.TileMode AndAlso Not _msViewport.IsNull AndAlso ActiveViewportId() = _msViewport
            End Get
            Set(value As Boolean)
                If Db.TileMode Then Throw Fail("MSpace applies to a paper space layout only")
                If value Then
                    Dim vp = ActiveViewportId()
                    If vp.IsNull Then Throw Fail("No model space viewport in the layout")
                    _msViewport = vp
                    Dim n = Read(Of Viewport, Integer)(vp, Function(v) v.Number)
                    If n >= 2 Then ApplicationServices.Application.SetSystemVariable("CVPORT", n)
                Else
                    _msViewport = ObjectId.Null
                    ApplicationServices.Application.SetSystemVariable("CVPORT", 1)
                End If
            End Set
        End Property

        Public ReadOnly Property ActivePViewport As AcadPViewport
            Get
                Dim vp = ActiveViewportId()
                If vp.IsNull Then Throw Fail("No active viewport in paper space")
                Return CType(Wrap(vp), AcadPViewport)
            End Get
        End Property

        ' The layout viewport model space is seen through: the one MSpace activated, else the current one, else the first floating one.
        Friend Function ActiveViewportId() As ObjectId
            If Db.TileMode Then Return ObjectId.Null
            Dim lm = LayoutManager.Current
            Dim ids = Read(Of Layout, ObjectIdCollection)(lm.GetLayoutId(lm.CurrentLayout), Function(l) l.GetViewports())
            Dim floating As New List(Of ObjectId)
            For Each i As ObjectId In ids
                If Not i.IsErased AndAlso Read(Of Viewport, Integer)(i, Function(v) v.Number) <> 1 Then floating.Add(i)
            Next
            If floating.Contains(_msViewport) Then Return _msViewport
            Dim cur = Doc.Editor.CurrentViewportObjectId
            If floating.Contains(cur) Then Return cur
            Return If(floating.Count > 0, floating(0), ObjectId.Null)
        End Function

        Public ReadOnly Property FullName As String
            Get
                Return Doc.Name
            End Get
        End Property

        Public ReadOnly Property Name As String
            Get
                Return IO.Path.GetFileName(Doc.Name)
            End Get
        End Property

        Public ReadOnly Property Path As String
            Get
                Return If(IO.Path.GetDirectoryName(Doc.Name), "")
            End Get
        End Property

        ' TEXTSTYLE and CLAYER name the drawing's current records; the rest are the host's system variables.
        Public Function GetVariable(Name As String) As Object
            Select Case Name.ToUpperInvariant()
                Case "TEXTSTYLE" : Return Read(Of SymbolTableRecord, String)(Db.Textstyle, Function(r) r.Name)
                Case "CLAYER" : Return Read(Of SymbolTableRecord, String)(Db.Clayer, Function(r) r.Name)
                Case Else : Return ApplicationServices.Application.GetSystemVariable(Name)
            End Select
        End Function

        Public Sub SetVariable(Name As String, Value As Object)
            Select Case Name.ToUpperInvariant()
                Case "TEXTSTYLE" : ActiveTextStyle = TextStyles.Item(CStr(Value))
                Case "CLAYER" : ActiveLayer = Layers.Item(CStr(Value))
                Case Else : ApplicationServices.Application.SetSystemVariable(Name, Value)
            End Select
        End Sub

        Public Function HandleToObject(Handle As String) As AcadObject
            Dim id As ObjectId
            Try
                id = Db.GetObjectId(False, New Handle(Convert.ToInt64(Handle, 16)), 0)
            Catch ex As System.Exception
                Throw Fail("Invalid handle: " & Handle)
            End Try
            If id.IsNull OrElse id.IsErased Then Throw Fail("Invalid handle: " & Handle)
            Return Wrap(id)
        End Function

        Public Function ObjectIdToObject(ObjectID As Long) As AcadObject
            ' The number is formatted as hexadecimal and looked up as a handle, whereas in AutoCAD
            ' an ObjectID is the object's session id, distinct from its handle.
            Return HandleToObject(ObjectID.ToString("X"))
        End Function

        Public Sub Regen(WhichViewports As AcRegenType)
            ' WhichViewports is ignored and every call runs one Editor.Regen, whereas AutoCAD
            ' regenerates either the active viewport or all viewports depending on the argument.
            Doc.Editor.Regen()
        End Sub

        Public Sub Save()
            Db.SaveAs(Doc.Name, DwgVersion.Current)
        End Sub

        Public Sub SaveAs(FullFileName As String, Optional SaveAsType As Object = Nothing, Optional vSecurityParams As Object = Nothing)
            ' SaveAsType and vSecurityParams are ignored, so the drawing is always written in the
            ' current DWG format, whereas AutoCAD saves in the format that SaveAsType names.
            Db.SaveAs(FullFileName, DwgVersion.Current)
        End Sub

        Public Sub Close(Optional SaveChanges As Object = Nothing, Optional FileName As Object = Nothing)
            If SaveChanges IsNot Nothing AndAlso CBool(SaveChanges) Then
                Doc.CloseAndSave(If(FileName Is Nothing, Doc.Name, CStr(FileName)))
            Else
                Doc.CloseAndDiscard()
            End If
        End Sub
    End Class

    Public Class AcadDocument
        Inherits IAcadDocument
    End Class

    Public Class IAcadSelectionSets
        Implements IEnumerable

        Friend Owner As AcadDocument
        Private ReadOnly _sets As New List(Of AcadSelectionSet)

        Public ReadOnly Property Count As Integer
            Get
                Return _sets.Count
            End Get
        End Property

        ' Adding a name already in use fails, as in AutoCAD (callers catch it and take Item instead).
        Public Function Add(Name As String) As AcadSelectionSet
            If _sets.Any(Function(x) String.Equals(x.Name, Name, StringComparison.OrdinalIgnoreCase)) Then Throw Fail("Duplicate record name: selection set " & Name)
            Dim s As New AcadSelectionSet With {.Name = Name, .Owner = Owner, .Sets = Me}
            _sets.Add(s)
            Return s
        End Function

        Public Function Item(Index As Object) As AcadSelectionSet
            If TypeOf Index Is String Then
                Dim s = _sets.FirstOrDefault(Function(x) String.Equals(x.Name, CStr(Index), StringComparison.OrdinalIgnoreCase))
                If s Is Nothing Then Throw Fail("Key not found: selection set " & CStr(Index))
                Return s
            End If
            Dim i = Convert.ToInt32(Index)
            If i < 0 OrElse i >= _sets.Count Then Throw Fail("Invalid index " & i)
            Return _sets(i)
        End Function

        Friend Sub Remove(s As AcadSelectionSet)
            _sets.Remove(s)
        End Sub

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return _sets.ToList().GetEnumerator()
        End Function
    End Class

    Public Class AcadSelectionSets
        Inherits IAcadSelectionSets
    End Class

    Public Class IAcadSelectionSet
        Implements IEnumerable

        Friend Owner As AcadDocument
        Friend Sets As IAcadSelectionSets
        Friend ReadOnly Ids As New List(Of ObjectId)
        Public Property Name As String

        Public ReadOnly Property Count As Integer
            Get
                Return Ids.Count
            End Get
        End Property

        Public Function Item(Index As Object) As AcadEntity
            Return CType(Wrap(Ids(Convert.ToInt32(Index))), AcadEntity)
        End Function

        Friend Shared Function Filter(FilterType As Object, FilterData As Object) As SelectionFilter
            Dim codes = Items(FilterType), vals = Items(FilterData)
            If codes.Length = 0 Then Return Nothing
            If codes.Length <> vals.Length Then Throw Fail("Invalid argument: filter arrays")
            Dim tvs As New List(Of TypedValue)
            For i = 0 To codes.Length - 1
                tvs.Add(New TypedValue(Convert.ToInt32(codes(i)), vals(i)))
            Next
            Return New SelectionFilter(tvs.ToArray())
        End Function

        Private Sub Take(res As PromptSelectionResult)
            If res.Status <> PromptStatus.OK OrElse res.Value Is Nothing Then Return
            For Each i As ObjectId In res.Value.GetObjectIds()
                If Not Ids.Contains(i) Then Ids.Add(i)
            Next
        End Sub

        ' acSelectionSetAll takes every entity matching the filter (DXF codes 0, 8, 100, 410, 1000, 1001 ...);
        ' window and crossing test the entities' extents against the two corners.
        Public Sub [Select](Mode As AcSelect, Optional Point1 As Object = Nothing, Optional Point2 As Object = Nothing, Optional FilterType As Object = Nothing, Optional FilterData As Object = Nothing)
            If TypeOf Point1 Is Reflection.Missing Then Point1 = Nothing
            If TypeOf Point2 Is Reflection.Missing Then Point2 = Nothing
            If TypeOf FilterType Is Reflection.Missing Then FilterType = Nothing
            If TypeOf FilterData Is Reflection.Missing Then FilterData = Nothing
            Dim ed = Owner.Doc.Editor
            Dim flt = Filter(FilterType, FilterData)
            Dim res = If(flt Is Nothing, ed.SelectAll(), ed.SelectAll(flt))
            Select Case Mode
                Case AcSelect.acSelectionSetAll
                    Take(res)
                Case AcSelect.acSelectionSetWindow, AcSelect.acSelectionSetCrossing
                    If res.Status <> PromptStatus.OK Then Return
                    Dim a = ToPt(Point1), b = ToPt(Point2)
                    Dim x0 = Math.Min(a.X, b.X), x1 = Math.Max(a.X, b.X), y0 = Math.Min(a.Y, b.Y), y1 = Math.Max(a.Y, b.Y)
                    For Each i As ObjectId In res.Value.GetObjectIds()
                        Dim ext As Extents3d
                        Try
                            ext = Read(Of Entity, Extents3d)(i, Function(e) e.GeometricExtents)
                        Catch ex As System.Exception
                            Continue For
                        End Try
                        Dim inside = ext.MinPoint.X >= x0 AndAlso ext.MaxPoint.X <= x1 AndAlso ext.MinPoint.Y >= y0 AndAlso ext.MaxPoint.Y <= y1
                        Dim touches = ext.MinPoint.X <= x1 AndAlso ext.MaxPoint.X >= x0 AndAlso ext.MinPoint.Y <= y1 AndAlso ext.MaxPoint.Y >= y0
                        If (inside OrElse (Mode = AcSelect.acSelectionSetCrossing AndAlso touches)) AndAlso Not Ids.Contains(i) Then Ids.Add(i)
                    Next
                Case Else
                    Throw Fail("Selection mode not supported by the stand-in: " & Mode.ToString())
            End Select
        End Sub

        ' The user picks at the host's command line, as for Editor.GetSelection.
        Public Sub SelectOnScreen(Optional FilterType As Object = Nothing, Optional FilterData As Object = Nothing)
            Dim flt = Filter(If(TypeOf FilterType Is Reflection.Missing, Nothing, FilterType), If(TypeOf FilterData Is Reflection.Missing, Nothing, FilterData))
            Dim ed = Owner.Doc.Editor
            Take(If(flt Is Nothing, ed.GetSelection(), ed.GetSelection(flt)))
        End Sub

        Public Sub AddItems(Items As Object)
            For Each o In ComUtil.Items(Items)
                Dim id = CType(o, AcadObject).Id
                If Not Ids.Contains(id) Then Ids.Add(id)
            Next
        End Sub

        Public Sub RemoveItems(Objects As Object)
            For Each o In ComUtil.Items(Objects)
                Ids.Remove(CType(o, AcadObject).Id)
            Next
        End Sub

        Public Sub Clear()
            Ids.Clear()
        End Sub

        ' Erases the selected entities from the drawing and empties the set.
        Public Sub [Erase]()
            For Each i In Ids
                Modify(Of DBObject)(i, Sub(o) o.Erase())
            Next
            Ids.Clear()
        End Sub

        ''' <summary>
        ''' HighlightFlag is ignored and nothing is highlighted, unlike AutoCAD, which turns
        ''' highlighting of the set's objects on or off.
        ''' </summary>
        Public Sub Highlight(HighlightFlag As Boolean)
        End Sub

        Public Sub Delete()
            Ids.Clear()
            Sets.Remove(CType(Me, AcadSelectionSet))
        End Sub

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return Ids.Where(Function(i) Not i.IsErased).Select(Function(i) Wrap(i)).ToList().GetEnumerator()
        End Function
    End Class

    Public Class AcadSelectionSet
        Inherits IAcadSelectionSet
    End Class

End Namespace
