' Stand-in for AutoCAD's managed API: Autodesk.AutoCAD.DatabaseServices.Database (one in-memory drawing), layouts and plot settings.
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Runtime

Namespace Autodesk.AutoCAD.DatabaseServices

    Public Class Database
        Implements IDisposable
        Private ReadOnly _objects As New Dictionary(Of Long, DBObject)
        Private _next As Long = &H20
        Private ReadOnly _tm As TransactionManager
        Friend ReadOnly Property ModelSpaceId As ObjectId
        Friend ReadOnly Property PaperSpaceId As ObjectId
        Public ReadOnly Property BlockTableId As ObjectId
        Public ReadOnly Property LayerTableId As ObjectId
        Public ReadOnly Property LinetypeTableId As ObjectId
        Public ReadOnly Property TextStyleTableId As ObjectId
        Public ReadOnly Property DimStyleTableId As ObjectId
        Public ReadOnly Property RegAppTableId As ObjectId
        Public ReadOnly Property ViewportTableId As ObjectId
        Public ReadOnly Property ViewTableId As ObjectId
        Public ReadOnly Property UcsTableId As ObjectId
        Public ReadOnly Property NamedObjectsDictionaryId As ObjectId
        Public ReadOnly Property GroupDictionaryId As ObjectId
        Public ReadOnly Property LayoutDictionaryId As ObjectId
        Public ReadOnly Property PlotSettingsDictionaryId As ObjectId
        Public ReadOnly Property TableStyleDictionaryId As ObjectId
        Public ReadOnly Property MLeaderStyleDictionaryId As ObjectId
        Public ReadOnly Property ContinuousLinetype As ObjectId
        Public ReadOnly Property ByLayerLinetype As ObjectId
        Public ReadOnly Property ByBlockLinetype As ObjectId
        Public Property Clayer As ObjectId
        Public Property Textstyle As ObjectId
        Public Property Dimstyle As ObjectId
        Public Property Celtype As ObjectId
        Public Property Tablestyle As ObjectId
        Public Property Insbase As Point3d
        Public Property Ltscale As Double = 1
        Public Property Textsize As Double = 0.2
        Public Property PlotStyleMode As Boolean = True
        Public Property Filename As String = ""
        Public Property Pdmode As Integer
        Public Property Pdsize As Double
        ''' <summary>True for a document's drawing: committed objects are echoed by the host.</summary>
        Friend Property Echo As Boolean
        Friend _tileMode As Boolean = True
        Friend _currentLayout As String = "Model"

        Public Sub New()
            Me.New(True, False)
        End Sub
        Public Sub New(buildDefaultDrawing As Boolean, noDocument As Boolean)
            _tm = If(noDocument, New TransactionManager(Me), New ApplicationServices.TransactionManager(Me))
            _NamedObjectsDictionaryId = AddRoot(New DBDictionary())
            _BlockTableId = AddRoot(New BlockTable())
            _LayerTableId = AddRoot(New LayerTable())
            _LinetypeTableId = AddRoot(New LinetypeTable())
            _TextStyleTableId = AddRoot(New TextStyleTable())
            _DimStyleTableId = AddRoot(New DimStyleTable())
            _RegAppTableId = AddRoot(New RegAppTable())
            _ViewportTableId = AddRoot(New ViewportTable())
            _ViewTableId = AddRoot(New ViewTable())
            _UcsTableId = AddRoot(New UcsTable())
            Dim nod = CType(NamedObjectsDictionaryId.Lookup(), DBDictionary)
            _GroupDictionaryId = nod.SetAt("ACAD_GROUP", New DBDictionary())
            _LayoutDictionaryId = nod.SetAt("ACAD_LAYOUT", New DBDictionary())
            _PlotSettingsDictionaryId = nod.SetAt("ACAD_PLOTSETTINGS", New DBDictionary())
            _TableStyleDictionaryId = nod.SetAt("ACAD_TABLESTYLE", New DBDictionary())
            _MLeaderStyleDictionaryId = nod.SetAt("ACAD_MLEADERSTYLE", New DBDictionary())
            CType(TableStyleDictionaryId.Lookup(), DBDictionary).SetAt("Standard", New TableStyle())
            _Tablestyle = CType(TableStyleDictionaryId.Lookup(), DBDictionary).GetAt("Standard")
            _ByBlockLinetype = AddRecord(LinetypeTableId, New LinetypeTableRecord() With {.Name = "ByBlock"})
            _ByLayerLinetype = AddRecord(LinetypeTableId, New LinetypeTableRecord() With {.Name = "ByLayer"})
            _ContinuousLinetype = AddRecord(LinetypeTableId, New LinetypeTableRecord() With {.Name = "Continuous", .AsciiDescription = "Solid line"})
            _Celtype = ByLayerLinetype
            _Clayer = AddRecord(LayerTableId, New LayerTableRecord() With {.Name = "0", .LinetypeObjectId = ContinuousLinetype})
            _Textstyle = AddRecord(TextStyleTableId, New TextStyleTableRecord() With {.Name = "Standard", .FileName = "txt"})
            _Dimstyle = AddRecord(DimStyleTableId, New DimStyleTableRecord() With {.Name = "Standard"})
            AddRecord(RegAppTableId, New RegAppTableRecord() With {.Name = "ACAD"})
            AddRecord(ViewportTableId, New ViewportTableRecord() With {.Name = "*Active"})
            _ModelSpaceId = AddRecord(BlockTableId, New BlockTableRecord() With {.Name = BlockTableRecord.ModelSpace})
            _PaperSpaceId = AddRecord(BlockTableId, New BlockTableRecord() With {.Name = BlockTableRecord.PaperSpace})
            MakeLayout("Model", ModelSpaceId, 0)
            MakeLayout("Layout1", PaperSpaceId, 1)
            ' the paper-space overall viewport, first of Layout1's viewports
            Dim vp As New Viewport() With {.CenterPoint = New Point3d(6, 4.5, 0), .Width = 12, .Height = 9, .ViewCenter = New Point2d(6, 4.5), .ViewHeight = 9, .Number = 1, .On = True}
            vp._layer = "0"
            AddObject(vp, PaperSpaceId)
            CType(PaperSpaceId.Lookup(), BlockTableRecord)._ents.Add(vp.ObjectId)
        End Sub
        Private Function AddRoot(o As DBObject) As ObjectId
            AddObject(o, ObjectId.Null, False)
            If Not NamedObjectsDictionaryId.IsNull AndAlso TypeOf o Is SymbolTable Then o._ownerId = ObjectId.Null
            Return o.ObjectId
        End Function
        Private Function AddRecord(tableId As ObjectId, r As SymbolTableRecord) As ObjectId
            Dim t = CType(tableId.Lookup(), SymbolTable)
            AddObject(r, tableId, False)
            t._ids.Add(r.ObjectId)
            Return r.ObjectId
        End Function
        Friend Function MakeLayout(name As String, btrId As ObjectId, tab As Integer) As ObjectId
            Dim l As New Layout(btrId = ModelSpaceId) With {._layoutName = name, ._btrId = btrId, .TabOrder = tab}
            Dim d = CType(LayoutDictionaryId.Lookup(), DBDictionary)
            Dim id = d.SetAt(name, l)
            CType(btrId.Lookup(), BlockTableRecord)._layoutId = id
            Return id
        End Function

        '--- the object store
        Friend Function Lookup(h As Long) As DBObject
            Dim o As DBObject = Nothing
            _objects.TryGetValue(h, o)
            Return o
        End Function
        Friend Function AllObjects() As IEnumerable(Of DBObject)
            Return _objects.Values.ToList()
        End Function
        Friend Sub AddObject(o As DBObject, owner As ObjectId)
            AddObject(o, owner, True)
        End Sub
        Friend Sub AddObject(o As DBObject, owner As ObjectId, record As Boolean)
            If o._db IsNot Nothing Then Return
            o._db = Me : o._handle = _next : _next += 1
            o._ownerId = owner
            _objects(o._handle) = o
            If TypeOf o Is Entity Then CType(o, Entity).OnAdded()
            If record AndAlso _tm.TopTransaction IsNot Nothing Then _tm.TopTransaction.NoteAdded(o)
            For Each c In o.OwnedObjects().ToList()
                AddObject(c, o.ObjectId, record)
            Next
            If record AndAlso _tm.TopTransaction Is Nothing Then Committed(New List(Of DBObject) From {o}, New List(Of DBObject))
        End Sub
        ''' <summary>Takes an object back out of the drawing (an aborted addition).</summary>
        Friend Sub DiscardObject(o As DBObject)
            If o._db IsNot Me Then Return
            Dim owner = o._ownerId.Lookup()
            If owner IsNot Nothing Then owner.RemoveChild(o.ObjectId)
            _objects.Remove(o._handle)
            o._db = Nothing : o._handle = 0 : o._ownerId = ObjectId.Null
        End Sub
        Friend Sub NoteWrite(o As DBObject)
            Dim t = _tm.TopTransaction
            If t IsNot Nothing Then t.NoteWrite(o)
        End Sub
        Friend Sub Committed(added As List(Of DBObject), changed As List(Of DBObject))
            If added.Count + changed.Count > 0 Then ApplicationServices.SystemVariables.MarkModified(Me)
            If Not Echo Then Return
            For Each o In added
                If o._db Is Me AndAlso Not o.IsErased AndAlso TypeOf o Is Entity AndAlso Not TypeOf o Is Vertex AndAlso Not TypeOf o Is AttributeReference Then
                    AcadHost.HostSession.EchoLine(CType(o, Entity).Describe())
                End If
            Next
            For Each o In changed
                If o._db Is Me AndAlso o.IsErased AndAlso TypeOf o Is Entity Then AcadHost.HostSession.EchoLine("ERASED " & o.Handle.ToString())
            Next
        End Sub
        Friend Function HasRegApp(app As String) As Boolean
            Return CType(RegAppTableId.Lookup(), SymbolTable).Has(app)
        End Function
        Friend Function RegAppName(app As String) As String
            Dim r = CType(RegAppTableId.Lookup(), SymbolTable).Find(app)
            Return If(r Is Nothing, app, r.Name)
        End Function
        Friend Function LayerName(id As ObjectId) As String
            Dim r = TryCast(id.Lookup(), LayerTableRecord)
            Return If(r Is Nothing, "0", r.Name)
        End Function
        Friend Function LayoutDictionary() As DBDictionary
            Return CType(LayoutDictionaryId.Lookup(), DBDictionary)
        End Function
        Friend Function FindLayout(name As String) As Layout
            Dim d = LayoutDictionary()
            If Not d.Contains(name) Then Return Nothing
            Return CType(d.GetAt(name).Lookup(), Layout)
        End Function
        ''' <summary>Model space entities then each layout's, in drawing order.</summary>
        Friend Function AllEntities() As IEnumerable(Of Entity)
            Dim l As New List(Of Entity)
            For Each e In LayoutDictionary().Entries().OrderBy(Function(x) CType(x.Value.Lookup(), Layout).TabOrder)
                Dim lay = CType(e.Value.Lookup(), Layout)
                Dim b = TryCast(lay.BlockTableRecordId.Lookup(), BlockTableRecord)
                If b IsNot Nothing Then l.AddRange(b.Entities)
            Next
            Return l
        End Function
        Friend Function LayoutNameOf(e As Entity) As String
            Dim b = TryCast(e._ownerId.Lookup(), BlockTableRecord)
            If b Is Nothing OrElse b._layoutId.IsNull Then Return ""
            Return CType(b._layoutId.Lookup(), Layout).LayoutName
        End Function

        '--- public API
        Public ReadOnly Property TransactionManager As TransactionManager
            Get
                Return _tm
            End Get
        End Property
        Public Property TileMode As Boolean
            Get
                Return _tileMode
            End Get
            Set(value As Boolean)
                _tileMode = value
                If value Then
                    _currentLayout = "Model"
                ElseIf String.Equals(_currentLayout, "Model", StringComparison.OrdinalIgnoreCase) Then
                    Dim first = LayoutDictionary().Entries().Select(Function(x) CType(x.Value.Lookup(), Layout)).Where(Function(x) Not x.ModelType).OrderBy(Function(x) x.TabOrder).FirstOrDefault()
                    If first IsNot Nothing Then _currentLayout = first.LayoutName
                End If
            End Set
        End Property
        Public ReadOnly Property CurrentSpaceId As ObjectId
            Get
                Dim l = FindLayout(_currentLayout)
                Return If(l Is Nothing, ModelSpaceId, l.BlockTableRecordId)
            End Get
        End Property
        Public ReadOnly Property CurrentViewportTableRecordId As ObjectId
            Get
                Return CType(ViewportTableId.Lookup(), SymbolTable)("*Active")
            End Get
        End Property
        Private Function Ext(btrId As ObjectId) As Extents3d
            Dim r As Extents3d? = Nothing
            For Each e In CType(btrId.Lookup(), BlockTableRecord).Entities
                If TypeOf e Is Viewport Then Continue For
                Dim b = e.Bounds
                If Not b.HasValue Then Continue For
                If r.HasValue Then
                    Dim x = r.Value : x.AddExtents(b.Value) : r = x
                Else
                    r = b
                End If
            Next
            Return If(r, New Extents3d(New Point3d(1.0E+20, 1.0E+20, 1.0E+20), New Point3d(-1.0E+20, -1.0E+20, -1.0E+20)))
        End Function
        Public ReadOnly Property Extmin As Point3d
            Get
                Return Ext(ModelSpaceId).MinPoint
            End Get
        End Property
        Public ReadOnly Property Extmax As Point3d
            Get
                Return Ext(ModelSpaceId).MaxPoint
            End Get
        End Property
        Public ReadOnly Property Pextmin As Point3d
            Get
                Return Ext(PaperSpaceId).MinPoint
            End Get
        End Property
        Public ReadOnly Property Pextmax As Point3d
            Get
                Return Ext(PaperSpaceId).MaxPoint
            End Get
        End Property
        ''' <summary>
        ''' This does nothing in this stub, because Extmin, Extmax, Pextmin and Pextmax are
        ''' recomputed from the entities on every read; in AutoCAD this call recomputes the stored
        ''' extents.
        ''' </summary>
        Public Sub UpdateExt(bestFit As Boolean)
        End Sub

        Public Function GetObjectId(createIfNotFound As Boolean, objHandle As Handle, xRefId As Integer) As ObjectId
            Dim o = Lookup(objHandle.Value)
            If o Is Nothing Then Throw New Exception(ErrorStatus.UnknownHandle, "unknown handle " & objHandle.ToString())
            Return o.ObjectId
        End Function
        Public Function TryGetObjectId(objHandle As Handle, ByRef id As ObjectId) As Boolean
            Dim o = Lookup(objHandle.Value)
            If o Is Nothing Then Return False
            id = o.ObjectId
            Return True
        End Function

        ''' <summary>Writes the drawing's listing (one line per entity); there is no DWG format here.</summary>
        Public Sub SaveAs(fileName As String, version As DwgVersion)
            Dim lines As New List(Of String)
            For Each e In AllEntities()
                lines.Add(e.Describe())
            Next
            IO.File.WriteAllLines(fileName, lines)
            Filename = fileName
        End Sub
        Public Sub SaveAs(fileName As String, bBakAndRename As Boolean, version As DwgVersion, security As Object)
            SaveAs(fileName, version)
        End Sub
        ''' <summary>
        ''' This stub only checks that the file exists and records its name, and no objects are
        ''' read; AutoCAD loads the drawing's contents into the database.
        ''' </summary>
        Public Sub ReadDwgFile(fileName As String, mode As FileOpenMode, allowCPConversion As Boolean, password As String)
            If Not IO.File.Exists(fileName) Then Throw New Exception(ErrorStatus.FileNotFound, "file not found: " & fileName)
            Filename = fileName
        End Sub
        Public Sub ReadDwgFile(fileName As String, share As IO.FileShare, allowCPConversion As Boolean, password As String)
            ReadDwgFile(fileName, FileOpenMode.OpenForReadAndAllShare, allowCPConversion, password)
        End Sub
        ''' <summary>
        ''' This does nothing in this stub; in AutoCAD it finishes reading the input file and can
        ''' release it.
        ''' </summary>
        Public Sub CloseInput(closeFile As Boolean)
        End Sub
        ''' <summary>Copies the source drawing's model space into a new block definition.</summary>
        Public Function Insert(blockName As String, dataBase As Database, preserveSourceDatabase As Boolean) As ObjectId
            Dim bt = CType(BlockTableId.Lookup(), BlockTable)
            Dim btr As BlockTableRecord
            If bt.Has(blockName) Then
                btr = CType(bt(blockName).Lookup(), BlockTableRecord)
            Else
                btr = New BlockTableRecord() With {.Name = blockName, .Origin = dataBase.Insbase}
                bt.Add(btr)
            End If
            For Each e In CType(dataBase.ModelSpaceId.Lookup(), BlockTableRecord).Entities
                btr.AppendEntity(CType(e.Clone(), Entity))
            Next
            Return btr.ObjectId
        End Function
        ''' <summary>
        ''' This stub only adds a block record that is flagged as external and carries the path,
        ''' without reading the file; AutoCAD loads the referenced drawing's contents into that
        ''' block.
        ''' </summary>
        Public Function AttachXref(fileName As String, blockName As String) As ObjectId
            Dim bt = CType(BlockTableId.Lookup(), BlockTable)
            Dim btr As New BlockTableRecord() With {.Name = blockName, .PathName = fileName, .IsFromExternalReference = True}
            Return bt.Add(btr)
        End Function
        ''' <summary>
        ''' This stub only clears the external flag on each block, and insertBind is ignored;
        ''' AutoCAD merges the xref's symbol tables into the host drawing as it binds.
        ''' </summary>
        Public Sub BindXrefs(xrefIds As ObjectIdCollection, insertBind As Boolean)
            For Each id In xrefIds
                Dim b = TryCast(id.Lookup(), BlockTableRecord)
                If b IsNot Nothing Then b.IsFromExternalReference = False
            Next
        End Sub
        ''' <summary>Loads linetype definitions ("*NAME,description" lines) from a .lin file.</summary>
        Public Sub LoadLineTypeFile(ltName As String, fileName As String)
            If Not IO.File.Exists(fileName) Then Throw New Exception(ErrorStatus.FileNotFound, "file not found: " & fileName)
            Dim lt = CType(LinetypeTableId.Lookup(), LinetypeTable)
            Dim found = False
            For Each line In IO.File.ReadAllLines(fileName)
                If Not line.StartsWith("*") Then Continue For
                Dim parts = line.Substring(1).Split({","c}, 2)
                Dim n = parts(0).Trim()
                If ltName <> "*" AndAlso Not String.Equals(n, ltName, StringComparison.OrdinalIgnoreCase) Then Continue For
                found = True
                If Not lt.Has(n) Then
                    Dim r As New LinetypeTableRecord() With {.Name = n, .AsciiDescription = If(parts.Length > 1, parts(1).Trim(), "")}
                    lt.Add(r)
                ElseIf ltName <> "*" Then
                    Throw New Exception(ErrorStatus.DuplicateRecordName, "linetype already loaded: " & n)
                End If
            Next
            If Not found Then Throw New Exception(ErrorStatus.UndefinedLineType, "linetype not in file: " & ltName)
        End Sub
        ''' <summary>Removes from ids those still referenced by the drawing.</summary>
        Public Sub Purge(ids As ObjectIdCollection)
            Dim ents = AllObjects().OfType(Of Entity)().Where(Function(e) Not e.IsErased).ToList()
            For i = ids.Count - 1 To 0 Step -1
                Dim o = ids(i).Lookup()
                Dim used = False
                If TypeOf o Is LayerTableRecord Then
                    Dim n = CType(o, LayerTableRecord).Name
                    used = n = "0" OrElse Clayer = o.ObjectId OrElse ents.Any(Function(e) String.Equals(e.Layer, n, StringComparison.OrdinalIgnoreCase))
                ElseIf TypeOf o Is BlockTableRecord Then
                    used = CType(o, BlockTableRecord).IsLayout OrElse ents.OfType(Of BlockReference)().Any(Function(b) b.BlockTableRecord = o.ObjectId)
                ElseIf TypeOf o Is TextStyleTableRecord Then
                    used = Textstyle = o.ObjectId OrElse ents.OfType(Of DBText)().Any(Function(t) t.TextStyleId = o.ObjectId) OrElse ents.OfType(Of MText)().Any(Function(t) t.TextStyleId = o.ObjectId)
                ElseIf TypeOf o Is LinetypeTableRecord Then
                    used = o.ObjectId = ContinuousLinetype OrElse o.ObjectId = ByLayerLinetype OrElse o.ObjectId = ByBlockLinetype OrElse ents.Any(Function(e) e.LinetypeId = o.ObjectId)
                End If
                If used Then ids.RemoveAt(i)
            Next
        End Sub
        ''' <summary>
        ''' This overload does nothing in this stub, so the graph is left unchanged; AutoCAD drops
        ''' the referenced objects from the graph.
        ''' </summary>
        Public Sub Purge(ids As ObjectIdGraph)
        End Sub
        ''' <summary>
        ''' The new database gets this drawing's model space as a block definition named "x", not in
        ''' its own model space; AutoCAD's Wblock() copies the whole drawing into the new database's
        ''' model space.
        ''' </summary>
        Public Function Wblock() As Database
            Dim d As New Database(True, True)
            d.Insert("x", Me, True)
            Return d
        End Function
        Public ReadOnly Property IsDisposed As Boolean
        ''' <summary>
        ''' This stub only sets IsDisposed, and the object store stays populated and usable
        ''' afterwards.
        ''' </summary>
        Public Sub Dispose() Implements IDisposable.Dispose
            _IsDisposed = True
        End Sub
    End Class

    Public Class ObjectIdGraph
    End Class

    '---------------------------------------------------------------- layouts and plotting

    Public Enum PlotType
        Display = 0
        Extents = 1
        Limits = 2
        View = 3
        Window = 4
        Layout = 5
    End Enum
    Public Enum PlotRotation
        Degrees000 = 0
        Degrees090 = 1
        Degrees180 = 2
        Degrees270 = 3
    End Enum
    Public Enum PlotPaperUnit
        Inches = 0
        Millimeters = 1
        Pixels = 2
    End Enum
    Public Enum StdScaleType
        ScaleToFit = 0
        StdScale1To1 = 16
    End Enum
    Public Enum ShadePlotResLevel
        Draft = 0
        Preview = 1
        Normal = 2
        Presentation = 3
        Maximum = 4
        Custom = 5
    End Enum
    Public Enum PlotSettingsShadePlotType
        AsDisplayed = 0
        Wireframe = 1
        Hidden = 2
        Rendered = 3
    End Enum

    Public Class PlotSettings
        Inherits DBObject
        Public Property ModelType As Boolean
        Public Property PlotSettingsName As String = ""
        Public Property PlotConfigurationName As String = "None"
        Public Property CanonicalMediaName As String = ""
        Public Property CurrentStyleSheet As String = ""
        Public Property PlotType As PlotType = PlotType.Layout
        Public Property PlotRotation As PlotRotation
        Public Property PlotPaperUnits As PlotPaperUnit
        Public Property PlotCentered As Boolean
        Public Property PlotOrigin As Point2d
        Public Property UseStandardScale As Boolean
        Public Property StdScaleType As StdScaleType
        Public Property ScaleLineweights As Boolean
        Public Property ShowPlotStyles As Boolean
        Public Property ShadePlot As PlotSettingsShadePlotType
        Public Property ShadePlotResLevel As ShadePlotResLevel
        Public Property PrintLineweights As Boolean
        Public Property PlotTransparency As Boolean
        Public Property PlotPlotStyles As Boolean
        Public Property DrawViewportsFirst As Boolean
        Public Property PlotHidden As Boolean
        Public Property PlotViewportBorders As Boolean
        Public Sub New()
        End Sub
        Public Sub New(modelType As Boolean)
            Me.ModelType = modelType
        End Sub
        Public Overridable Sub CopyFrom(other As DBObject)
            Dim p = TryCast(other, PlotSettings)
            If p Is Nothing Then Return
            For Each pr In GetType(PlotSettings).GetProperties()
                If pr.CanWrite AndAlso pr.DeclaringType Is GetType(PlotSettings) AndAlso pr.Name <> "ModelType" Then pr.SetValue(Me, pr.GetValue(p))
            Next
        End Sub
        Public Sub AddToPlotSettingsDictionary(db As Database)
            CType(db.PlotSettingsDictionaryId.Lookup(), DBDictionary).SetAt(If(PlotSettingsName = "", "Setup" & db.AllObjects().Count, PlotSettingsName), Me)
        End Sub
    End Class

    Public Class PlotSettingsValidator
        Private Shared ReadOnly _current As New PlotSettingsValidator()
        Public Shared ReadOnly Property Current As PlotSettingsValidator
            Get
                Return _current
            End Get
        End Property
        ''' <summary>
        ''' The setters in this class only assign the value; AutoCAD's validator checks the value
        ''' against the device and media and can throw.
        ''' </summary>
        Public Sub SetPlotType(ps As PlotSettings, t As PlotType)
            ps.PlotType = t
        End Sub
        Public Sub SetCurrentStyleSheet(ps As PlotSettings, name As String)
            ps.CurrentStyleSheet = name
        End Sub
        Public Sub SetPlotConfigurationName(ps As PlotSettings, plotDeviceName As String, mediaName As String)
            ps.PlotConfigurationName = plotDeviceName
            If mediaName IsNot Nothing Then ps.CanonicalMediaName = mediaName
        End Sub
        Public Sub SetCanonicalMediaName(ps As PlotSettings, mediaName As String)
            ps.CanonicalMediaName = mediaName
        End Sub
        Public Sub SetPlotCentered(ps As PlotSettings, isCentered As Boolean)
            ps.PlotCentered = isCentered
        End Sub
        Public Sub SetPlotOrigin(ps As PlotSettings, origin As Point2d)
            ps.PlotOrigin = origin
        End Sub
        Public Sub SetUseStandardScale(ps As PlotSettings, useStandard As Boolean)
            ps.UseStandardScale = useStandard
        End Sub
        Public Sub SetStdScaleType(ps As PlotSettings, t As StdScaleType)
            ps.StdScaleType = t
        End Sub
        Public Sub SetPlotPaperUnits(ps As PlotSettings, u As PlotPaperUnit)
            ps.PlotPaperUnits = u
        End Sub
        Public Sub SetPlotRotation(ps As PlotSettings, r As PlotRotation)
            ps.PlotRotation = r
        End Sub
        ''' <summary>
        ''' This does nothing in this stub.
        ''' </summary>
        Public Sub SetZoomToPaperOnUpdate(ps As PlotSettings, doZoom As Boolean)
        End Sub
        ''' <summary>
        ''' This does nothing in this stub.
        ''' </summary>
        Public Sub RefreshLists(ps As PlotSettings)
        End Sub
        ''' <summary>
        ''' This stub returns a fixed list; AutoCAD returns the plot devices installed on the
        ''' machine.
        ''' </summary>
        Public Function GetPlotDeviceList() As Collections.Specialized.StringCollection
            Return New Collections.Specialized.StringCollection() From {"None", "DWG To PDF.pc3"}
        End Function
        ''' <summary>
        ''' This stub returns a single media name whatever the settings' device is; AutoCAD lists
        ''' the media that the chosen device supports.
        ''' </summary>
        Public Function GetCanonicalMediaNameList(ps As PlotSettings) As Collections.Specialized.StringCollection
            Return New Collections.Specialized.StringCollection() From {"ANSI_B_(11.00_x_17.00_Inches)"}
        End Function
    End Class

    Public Class Layout
        Inherits PlotSettings
        Friend _layoutName As String = ""
        Friend _btrId As ObjectId
        Public Sub New()
        End Sub
        Friend Sub New(modelType As Boolean)
            MyBase.New(modelType)
        End Sub
        Public Property LayoutName As String
            Get
                Return _layoutName
            End Get
            Set(value As String)
                Dim d = TryCast(_ownerId.Lookup(), DBDictionary)
                If d IsNot Nothing Then
                    Dim i = d._vals.IndexOf(ObjectId)
                    If i >= 0 Then d._keys(i) = value
                End If
                _layoutName = value
            End Set
        End Property
        Public ReadOnly Property BlockTableRecordId As ObjectId
            Get
                Return _btrId
            End Get
        End Property
        Public Property TabOrder As Integer
        Public Property TabSelected As Boolean
        Public Property Annotative As AnnotativeStates
        ''' <summary>
        ''' Every layout reports a fixed 12 by 9 area in this stub, matching the default viewport;
        ''' AutoCAD returns the layout's own limits.
        ''' </summary>
        Public ReadOnly Property Limits As Extents2d
            Get
                Return New Extents2d(0, 0, 12, 9)
            End Get
        End Property
        ''' <summary>Viewport ids of this layout, the overall paper viewport first.</summary>
        Public Function GetViewports() As ObjectIdCollection
            Dim c As New ObjectIdCollection()
            Dim b = TryCast(_btrId.Lookup(), BlockTableRecord)
            If b IsNot Nothing AndAlso Not ModelType Then
                For Each e In b.Entities.OfType(Of Viewport)().OrderBy(Function(v) v.Number)
                    c.Add(e.ObjectId)
                Next
            End If
            Return c
        End Function
        Public Overrides Sub CopyFrom(other As DBObject)
            MyBase.CopyFrom(other)
        End Sub
        ''' <summary>
        ''' This does nothing in this stub; in AutoCAD it sets up the layout's default plot settings
        ''' and viewports.
        ''' </summary>
        Public Sub Initialize()
        End Sub
    End Class

    Public Structure Extents2d
        Public ReadOnly Property MinPoint As Point2d
        Public ReadOnly Property MaxPoint As Point2d
        Public Sub New(minX As Double, minY As Double, maxX As Double, maxY As Double)
            MinPoint = New Point2d(minX, minY) : MaxPoint = New Point2d(maxX, maxY)
        End Sub
        Public Sub New(min As Point2d, max As Point2d)
            MinPoint = min : MaxPoint = max
        End Sub
    End Structure

    Public Class LayoutManager
        Private Shared ReadOnly _current As New LayoutManager()
        Public Shared ReadOnly Property Current As LayoutManager
            Get
                Return _current
            End Get
        End Property
        Private Shared ReadOnly Property Db As Database
            Get
                Return HostApplicationServices.WorkingDatabase
            End Get
        End Property
        Public Property CurrentLayout As String
            Get
                Return Db._currentLayout
            End Get
            Set(value As String)
                Dim l = Db.FindLayout(value)
                If l Is Nothing Then Throw New Exception(ErrorStatus.InvalidInput, "no layout " & value)
                Db._currentLayout = l.LayoutName
                Db._tileMode = l.ModelType
                For Each e In Db.LayoutDictionary().Entries()
                    CType(e.Value.Lookup(), Layout).TabSelected = (e.Value = l.ObjectId)
                Next
            End Set
        End Property
        Public ReadOnly Property LayoutCount As Integer
            Get
                Return Db.LayoutDictionary().Count
            End Get
        End Property
        Public Function GetLayoutId(name As String) As ObjectId
            Dim l = Db.FindLayout(name)
            Return If(l Is Nothing, ObjectId.Null, l.ObjectId)
        End Function
        Public Function LayoutExists(name As String) As Boolean
            Return Db.FindLayout(name) IsNot Nothing
        End Function
        Public Function CreateLayout(name As String) As ObjectId
            If LayoutExists(name) Then Throw New Exception(ErrorStatus.DuplicateRecordName, "layout exists: " & name)
            Dim bt = CType(Db.BlockTableId.Lookup(), BlockTable)
            Dim n = 0
            While bt.Has("*Paper_Space" & n)
                n += 1
            End While
            Dim btr As New BlockTableRecord() With {.Name = "*Paper_Space" & n}
            bt.Add(btr)
            Dim tabs = Db.LayoutDictionary().Entries().Select(Function(e) CType(e.Value.Lookup(), Layout).TabOrder).Max()
            Dim id = Db.MakeLayout(name, btr.ObjectId, tabs + 1)
            Dim vp As New Viewport() With {.CenterPoint = New Point3d(6, 4.5, 0), .Width = 12, .Height = 9, .ViewCenter = New Point2d(6, 4.5), .ViewHeight = 9, .Number = 1, .On = True}
            btr.AppendEntity(vp)
            Return id
        End Function
        Public Sub DeleteLayout(name As String)
            Dim l = Db.FindLayout(name)
            If l Is Nothing OrElse l.ModelType Then Throw New Exception(ErrorStatus.InvalidInput, "cannot delete layout " & name)
            If String.Equals(Db._currentLayout, l.LayoutName, StringComparison.OrdinalIgnoreCase) Then Db._currentLayout = "Model" : Db._tileMode = True
            Dim b = l.BlockTableRecordId.Lookup()
            l.Erase()
            If b IsNot Nothing AndAlso b.ObjectId <> Db.PaperSpaceId Then b.Erase()
        End Sub
        Public Sub RenameLayout(oldName As String, newName As String)
            Dim l = Db.FindLayout(oldName)
            If l Is Nothing Then Throw New Exception(ErrorStatus.InvalidInput)
            If String.Equals(Db._currentLayout, oldName, StringComparison.OrdinalIgnoreCase) Then Db._currentLayout = newName
            l.LayoutName = newName
        End Sub
        Public Sub CopyLayout(copyName As String, newName As String)
            Dim src = Db.FindLayout(copyName)
            Dim id = CreateLayout(newName)
            If src IsNot Nothing Then CType(id.Lookup(), Layout).CopyFrom(src)
        End Sub
    End Class

End Namespace
