' Stand-in for AutoCAD's managed API: Autodesk.AutoCAD.DatabaseServices (database, ids, transactions, xdata, symbol tables, dictionaries).
Imports System.Reflection
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Runtime

Namespace Autodesk.AutoCAD.DatabaseServices

    Public Enum OpenMode
        ForRead = 0
        ForWrite = 1
        ForNotify = 2
    End Enum

    Public Enum DxfCode
        Invalid = -9999
        XDictionary = -6
        PReactors = -5
        [Operator] = -4
        XDataStart = -3
        FirstEntityId = -2
        [End] = -1
        Start = 0
        Text = 1
        BlockName = 2
        AttributeTag = 2
        SymbolTableName = 2
        AttributePrompt = 3
        LinetypeName = 6
        TextStyleName = 7
        LayerName = 8
        Handle = 5
        XCoordinate = 10
        YCoordinate = 20
        ZCoordinate = 30
        Real = 40
        TxtSize = 40
        Angle = 50
        Color = 62
        Int16 = 70
        Int32 = 90
        Subclass = 100
        ControlString = 102
        SoftPointerId = 330
        HardOwnershipId = 360
        LayoutName = 410
        ExtendedDataAsciiString = 1000
        ExtendedDataRegAppName = 1001
        ExtendedDataControlString = 1002
        ExtendedDataLayerName = 1003
        ExtendedDataBinaryChunk = 1004
        ExtendedDataHandle = 1005
        ExtendedDataXCoordinate = 1010
        ExtendedDataWorldXCoordinate = 1011
        ExtendedDataWorldXDisp = 1012
        ExtendedDataWorldXDir = 1013
        ExtendedDataReal = 1040
        ExtendedDataDist = 1041
        ExtendedDataScale = 1042
        ExtendedDataInteger16 = 1070
        ExtendedDataInteger32 = 1071
    End Enum

    Public Enum Intersect
        OnBothOperands = 0
        ExtendThis = 1
        ExtendArgument = 2
        ExtendBoth = 3
    End Enum

    Public Enum FindFileHint
        [Default] = 0
        FontFile = 1
        CompiledShapeFile = 2
        TrueTypeFontFile = 3
        EmbeddedImageFile = 4
        XRefDrawing = 5
        PatternFile = 6
        ARXApplication = 7
        FontMapFile = 8
        UnderlayFile = 9
    End Enum

    Public Enum FileOpenMode
        OpenForReadAndReadShare = 1
        OpenForReadAndWriteNoShare = 2
        OpenForReadAndAllShare = 3
        OpenTryForReadShare = 4
    End Enum

    Public Enum DwgVersion
        Current = 36
        Newest = 36
        AC1015 = 23
        AC1800 = 25
        AC1021 = 27
        AC1024 = 29
        AC1027 = 31
        AC1032 = 33
        MC0To0 = 0
    End Enum

    Public Structure Handle
        Public ReadOnly Property Value As Long
        Public Sub New(value As Long)
            Me.Value = value
        End Sub
        Public Overrides Function ToString() As String
            Return Value.ToString("X")
        End Function
        Public Shared Operator =(a As Handle, b As Handle) As Boolean
            Return a.Value = b.Value
        End Operator
        Public Shared Operator <>(a As Handle, b As Handle) As Boolean
            Return a.Value <> b.Value
        End Operator
    End Structure

    Public Structure ObjectId
        Implements IComparable(Of ObjectId)
        Private ReadOnly _db As Database
        Private ReadOnly _h As Long
        Friend Sub New(db As Database, h As Long)
            _db = db : _h = h
        End Sub
        Public Shared ReadOnly Property Null As ObjectId
            Get
                Return New ObjectId()
            End Get
        End Property
        Public ReadOnly Property IsNull As Boolean
            Get
                Return _h = 0
            End Get
        End Property
        Public ReadOnly Property IsValid As Boolean
            Get
                Return _h <> 0 AndAlso _db IsNot Nothing AndAlso _db.Lookup(_h) IsNot Nothing
            End Get
        End Property
        Public ReadOnly Property IsErased As Boolean
            Get
                Dim o = Lookup()
                Return o Is Nothing OrElse o.IsErased
            End Get
        End Property
        Public ReadOnly Property IsEffectivelyErased As Boolean
            Get
                ' In this stub only the object's own erased flag counts, unlike AutoCAD, where an
                ' object also counts as effectively erased when one of its owners is erased.
                Return IsErased
            End Get
        End Property
        Public ReadOnly Property Database As Database
            Get
                Return _db
            End Get
        End Property
        Public ReadOnly Property Handle As Handle
            Get
                Return New Handle(_h)
            End Get
        End Property
        Public ReadOnly Property OldIdPtr As IntPtr
            Get
                ' This stub hands back the handle value wrapped as a pointer, unlike AutoCAD,
                ' where this is the address of the native object.
                Return New IntPtr(_h)
            End Get
        End Property
        Public ReadOnly Property ObjectClass As RXClass
            Get
                Dim o = Lookup()
                Return If(o Is Nothing, Nothing, RXClass.GetClass(o.GetType()))
            End Get
        End Property
        Friend Function Lookup() As DBObject
            If _db Is Nothing OrElse _h = 0 Then Return Nothing
            Return _db.Lookup(_h)
        End Function
        Public Function GetObject(mode As OpenMode) As DBObject
            Return GetObject(mode, False, False)
        End Function
        Public Function GetObject(mode As OpenMode, openErased As Boolean) As DBObject
            Return GetObject(mode, openErased, False)
        End Function
        ''' <summary>
        ''' This stub needs no active transaction and ignores forceOpenOnLockedLayer, unlike
        ''' AutoCAD, where this call goes through the top transaction and throws
        ''' NoActiveTransactions when none is open. AutoCAD also refuses to open an entity on a
        ''' locked layer for write unless the flag is set.
        ''' </summary>
        Public Function GetObject(mode As OpenMode, openErased As Boolean, forceOpenOnLockedLayer As Boolean) As DBObject
            If IsNull Then Throw New Exception(ErrorStatus.NullObjectId)
            Dim o = Lookup()
            If o Is Nothing Then Throw New Exception(ErrorStatus.UnknownHandle)
            If o.IsErased AndAlso Not openErased Then Throw New Exception(ErrorStatus.WasErased)
            If mode = OpenMode.ForWrite Then _db.NoteWrite(o)
            Return o
        End Function
        Public Shared Operator =(a As ObjectId, b As ObjectId) As Boolean
            Return a._h = b._h AndAlso (a._h = 0 OrElse a._db Is b._db)
        End Operator
        Public Shared Operator <>(a As ObjectId, b As ObjectId) As Boolean
            Return Not a = b
        End Operator
        Public Overrides Function Equals(obj As Object) As Boolean
            Return TypeOf obj Is ObjectId AndAlso Me = CType(obj, ObjectId)
        End Function
        Public Overrides Function GetHashCode() As Integer
            Return _h.GetHashCode()
        End Function
        Public Function CompareTo(other As ObjectId) As Integer Implements IComparable(Of ObjectId).CompareTo
            Return _h.CompareTo(other._h)
        End Function
        Public Overrides Function ToString() As String
            Return "(" & _h.ToString() & ")"
        End Function
    End Structure

    Public Class RXClass
        Public ReadOnly Property Name As String
        Public ReadOnly Property DxfName As String
        Friend ReadOnly Property ClrType As Type
        Private Sub New(t As Type, dxf As String)
            ClrType = t : Name = "AcDb" & t.Name : DxfName = dxf
        End Sub
        Public Shared Function GetClass(t As Type) As RXClass
            Dim dxf = ""
            Try
                Dim o = TryCast(Global.System.Runtime.Serialization.FormatterServices.GetUninitializedObject(t), DBObject)
                If o IsNot Nothing Then dxf = o.DxfName
            Catch
            End Try
            Return New RXClass(t, dxf)
        End Function
        Public Function IsDerivedFrom(other As RXClass) As Boolean
            Return other IsNot Nothing AndAlso other.ClrType.IsAssignableFrom(ClrType)
        End Function
        Public Overrides Function Equals(obj As Object) As Boolean
            Dim o = TryCast(obj, RXClass)
            Return o IsNot Nothing AndAlso o.ClrType Is ClrType
        End Function
        Public Overrides Function GetHashCode() As Integer
            Return ClrType.GetHashCode()
        End Function
    End Class

    Public Structure TypedValue
        Public ReadOnly Property TypeCode As Short
        Public ReadOnly Property Value As Object
        Public Sub New(typeCode As Integer)
            Me.TypeCode = CShort(typeCode)
        End Sub
        Public Sub New(typeCode As Integer, value As Object)
            Me.TypeCode = CShort(typeCode) : Me.Value = value
        End Sub
        Public Overrides Function ToString() As String
            Return "(" & TypeCode.ToString() & "," & If(Value Is Nothing, "", Convert.ToString(Value, Globalization.CultureInfo.InvariantCulture)) & ")"
        End Function
        Public Shared Operator =(a As TypedValue, b As TypedValue) As Boolean
            Return a.TypeCode = b.TypeCode AndAlso Object.Equals(a.Value, b.Value)
        End Operator
        Public Shared Operator <>(a As TypedValue, b As TypedValue) As Boolean
            Return Not a = b
        End Operator
        ''' <summary>Coerces an xdata value to the type AutoCAD stores for its group code.</summary>
        Friend Function Normalized() As TypedValue
            Dim c = TypeCode, v = Value
            Select Case c
                Case 1000 To 1003, 1005
                    If v IsNot Nothing AndAlso Not TypeOf v Is String Then v = Convert.ToString(v, Globalization.CultureInfo.InvariantCulture)
                    If c = 1005 AndAlso TypeOf v Is String Then v = CStr(v).ToUpperInvariant()
                Case 1040 To 1042
                    v = Convert.ToDouble(v, Globalization.CultureInfo.InvariantCulture)
                Case 1070
                    v = Convert.ToInt16(v)
                Case 1071
                    v = Convert.ToInt32(v)
                Case 1010 To 1013
                    If TypeOf v Is Double() Then v = New Point3d(CType(v, Double()))
                    If TypeOf v Is Object() Then v = New Point3d(CType(v, Object()).Select(Function(o) CDbl(o)).ToArray())
                    If TypeOf v Is Vector3d Then v = New Point3d(CType(v, Vector3d).ToArray())
            End Select
            Return New TypedValue(c, v)
        End Function
    End Structure

    Public Class ResultBuffer
        Implements IEnumerable, IDisposable
        Private ReadOnly _items As New List(Of TypedValue)
        Public Sub New()
        End Sub
        Public Sub New(ParamArray values As TypedValue())
            If values IsNot Nothing Then _items.AddRange(values)
        End Sub
        Public Sub Add(value As TypedValue)
            _items.Add(value)
        End Sub
        Public Function AsArray() As TypedValue()
            Return _items.ToArray()
        End Function
        Public Function GetEnumerator() As ResultBufferEnumerator
            Return New ResultBufferEnumerator(_items)
        End Function
        Private Function GetEnumerator1() As IEnumerator Implements IEnumerable.GetEnumerator
            Return GetEnumerator()
        End Function
        ''' <summary>
        ''' The body is empty in this stub, unlike AutoCAD, where disposing a ResultBuffer frees the
        ''' native buffer it wraps.
        ''' </summary>
        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub
        Public Overrides Function ToString() As String
            Return "(" & String.Join("", _items.Select(Function(t) t.ToString())) & ")"
        End Function
    End Class

    Public Class ResultBufferEnumerator
        Implements IEnumerator
        Private ReadOnly _items As List(Of TypedValue)
        Private _i As Integer = -1
        Friend Sub New(items As List(Of TypedValue))
            _items = items
        End Sub
        Public ReadOnly Property Current As TypedValue
            Get
                Return _items(_i)
            End Get
        End Property
        Private ReadOnly Property Current1 As Object Implements IEnumerator.Current
            Get
                Return Current
            End Get
        End Property
        Public Function MoveNext() As Boolean Implements IEnumerator.MoveNext
            _i += 1
            Return _i < _items.Count
        End Function
        Public Sub Reset() Implements IEnumerator.Reset
            _i = -1
        End Sub
    End Class

    Public Structure Extents3d
        Public ReadOnly Property MinPoint As Point3d
        Public ReadOnly Property MaxPoint As Point3d
        Public Sub New(min As Point3d, max As Point3d)
            MinPoint = min : MaxPoint = max
        End Sub
        Public Sub [Set](min As Point3d, max As Point3d)
            _MinPoint = min : _MaxPoint = max
        End Sub
        Public Sub AddPoint(p As Point3d)
            _MinPoint = New Point3d(Math.Min(MinPoint.X, p.X), Math.Min(MinPoint.Y, p.Y), Math.Min(MinPoint.Z, p.Z))
            _MaxPoint = New Point3d(Math.Max(MaxPoint.X, p.X), Math.Max(MaxPoint.Y, p.Y), Math.Max(MaxPoint.Z, p.Z))
        End Sub
        Public Sub AddExtents(e As Extents3d)
            AddPoint(e.MinPoint) : AddPoint(e.MaxPoint)
        End Sub
        Public Sub TransformBy(m As Matrix3d)
            Dim a = MinPoint, b = MaxPoint
            Dim first = True
            For Each x In {a.X, b.X}
                For Each y In {a.Y, b.Y}
                    For Each z In {a.Z, b.Z}
                        Dim p = New Point3d(x, y, z).TransformBy(m)
                        If first Then
                            _MinPoint = p : _MaxPoint = p : first = False
                        Else
                            AddPoint(p)
                        End If
                    Next
                Next
            Next
        End Sub
        Public Overrides Function ToString() As String
            Return "(" & MinPoint.ToString() & "," & MaxPoint.ToString() & ")"
        End Function
        Friend Shared Function FromPoints(pts As IEnumerable(Of Point3d)) As Extents3d?
            Dim r As Extents3d? = Nothing
            For Each p In pts
                If r.HasValue Then
                    Dim e = r.Value : e.AddPoint(p) : r = e
                Else
                    r = New Extents3d(p, p)
                End If
            Next
            Return r
        End Function
    End Structure

    Public Class ObjectIdCollection
        Inherits Collections.ObjectModel.Collection(Of ObjectId)
        Implements IDisposable
        Public Sub New()
        End Sub
        Public Sub New(ids As ObjectId())
            For Each i In ids
                MyBase.Add(i)
            Next
        End Sub
        Public Shadows Function Add(id As ObjectId) As Integer
            MyBase.Add(id)
            Return Count - 1
        End Function
        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub
    End Class

    Public Class DBObjectCollection
        Inherits Collections.ObjectModel.Collection(Of DBObject)
        Implements IDisposable
        Public Shadows Function Add(o As DBObject) As Integer
            MyBase.Add(o)
            Return Count - 1
        End Function
        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub
    End Class

    Public Class DisposableWrapper
        Implements IDisposable
        Public ReadOnly Property IsDisposed As Boolean
        Public Sub Dispose() Implements IDisposable.Dispose
            _IsDisposed = True
        End Sub
        Public Property AutoDelete As Boolean
        Public ReadOnly Property UnmanagedObject As IntPtr
            Get
                ' This is always IntPtr.Zero in this stub, unlike AutoCAD, where it is the pointer
                ' to the wrapped native object.
                Return IntPtr.Zero
            End Get
        End Property
    End Class

    Public Class RXObject
        Inherits DisposableWrapper
        Public Overridable Function Clone() As Object
            Return MemberwiseClone()
        End Function
    End Class

    ''' <summary>Any object a drawing database holds. Its state lives in the one in-memory database.</summary>
    Partial Public Class DBObject
        Inherits GraphicsInterface.Drawable
        Friend _db As Database
        Friend _handle As Long
        Friend _ownerId As ObjectId
        Friend _erased As Boolean
        Friend _xdata As New List(Of TypedValue)

        Public ReadOnly Property Database As Database
            Get
                Return _db
            End Get
        End Property
        Public ReadOnly Property ObjectId As ObjectId
            Get
                Return If(_db Is Nothing, ObjectId.Null, New ObjectId(_db, _handle))
            End Get
        End Property
        Public ReadOnly Property Id As ObjectId
            Get
                Return ObjectId
            End Get
        End Property
        Public ReadOnly Property Handle As Handle
            Get
                Return New Handle(_handle)
            End Get
        End Property
        Public ReadOnly Property OwnerId As ObjectId
            Get
                Return _ownerId
            End Get
        End Property
        Public ReadOnly Property IsErased As Boolean
            Get
                Return _erased
            End Get
        End Property
        Public ReadOnly Property IsNewObject As Boolean
            Get
                Return _db Is Nothing
            End Get
        End Property
        Public ReadOnly Property IsWriteEnabled As Boolean
            Get
                ' Always True in this stub, unlike AutoCAD, where it is True only while the object
                ' is open for write.
                Return True
            End Get
        End Property
        Public ReadOnly Property IsReadEnabled As Boolean
            Get
                ' Always True in this stub, unlike AutoCAD, where it depends on how the object is
                ' currently open.
                Return True
            End Get
        End Property
        Public ReadOnly Property ExtensionDictionary As ObjectId
            Get
                ' Always ObjectId.Null in this stub, unlike AutoCAD, where it returns the id of
                ' the extension dictionary once one has been created.
                Return ObjectId.Null
            End Get
        End Property
        ''' <summary>The DXF entity or object name (group code 0).</summary>
        Public Overridable ReadOnly Property DxfName As String
            Get
                ' This stub upper-cases the managed class name, so a Polyline reports POLYLINE.
                ' AutoCAD instead returns the registered DXF name, which is LWPOLYLINE for that
                ' class.
                Return Me.GetType().Name.ToUpperInvariant()
            End Get
        End Property
        ''' <summary>Subclass markers (group code 100), base first.</summary>
        Friend Overridable ReadOnly Property SubclassMarkers As String()
            Get
                Dim l As New List(Of String)
                Dim t = Me.GetType()
                While t IsNot Nothing AndAlso t IsNot GetType(GraphicsInterface.Drawable)
                    ' AutoCAD's markers for these classes differ from their managed names.
                    Dim n = Array.IndexOf({"DBObject", "DBPoint", "Polyline2d", "Polyline3d", "DBText", "AttributeReference"}, t.Name)
                    If t.Namespace = GetType(DBObject).Namespace Then l.Insert(0, If(n >= 0, {"AcDbObject", "AcDbPoint", "AcDb2dPolyline", "AcDb3dPolyline", "AcDbText", "AcDbAttribute"}(n), "AcDb" & t.Name))
                    t = t.BaseType
                End While
                Return l.ToArray()
            End Get
        End Property

        Public Sub UpgradeOpen()
            If _db IsNot Nothing Then _db.NoteWrite(Me)
        End Sub
        ''' <summary>
        ''' The body is empty in this stub, unlike AutoCAD, where the object drops back from write
        ''' to read access.
        ''' </summary>
        Public Sub DowngradeOpen()
        End Sub
        Public Sub UpgradeFromNotify()
        End Sub
        Public Sub DowngradeToNotify(wasWritable As Boolean)
        End Sub
        Public Sub [Erase]()
            [Erase](True)
        End Sub
        Public Overridable Sub [Erase](erasing As Boolean)
            If _erased = erasing Then
                If erasing Then Throw New Exception(ErrorStatus.WasErased)
                Return
            End If
            If _db IsNot Nothing Then _db.NoteWrite(Me)
            _erased = erasing
        End Sub
        ''' <summary>
        ''' The body is empty in this stub, unlike AutoCAD, where this closes an object opened
        ''' outside a transaction and commits its changes.
        ''' </summary>
        Public Sub Close()
        End Sub
        ''' <summary>
        ''' The body is empty in this stub, unlike AutoCAD, where this closes the object and throws
        ''' away the changes made since it was opened.
        ''' </summary>
        Public Sub Cancel()
        End Sub

        ''' <summary>All xdata: for each application a 1001 entry and its values.</summary>
        Public Property XData As ResultBuffer
            Get
                If _xdata.Count = 0 Then Return Nothing
                Return New ResultBuffer(_xdata.ToArray())
            End Get
            Set(value As ResultBuffer)
                If value Is Nothing Then Return
                Dim arr = value.AsArray()
                Dim i = 0
                While i < arr.Length
                    If arr(i).TypeCode <> 1001 Then Throw New Exception(ErrorStatus.InvalidResBuf, "xdata must start with a 1001 application name")
                    Dim app = CStr(arr(i).Value)
                    Dim db = If(_db, HostApplicationServices.WorkingDatabase)
                    If db IsNot Nothing AndAlso Not db.HasRegApp(app) Then Throw New Exception(ErrorStatus.RegisteredApplicationIdNotFound, "application not registered: " & app)
                    Dim vals As New List(Of TypedValue)
                    i += 1
                    While i < arr.Length AndAlso arr(i).TypeCode <> 1001
                        vals.Add(arr(i).Normalized()) : i += 1
                    End While
                    If _db IsNot Nothing Then _db.NoteWrite(Me)
                    ReplaceXData(app, vals)
                End While
            End Set
        End Property
        Private Sub ReplaceXData(app As String, vals As List(Of TypedValue))
            Dim s = FindApp(app)
            If s >= 0 Then
                Dim e = s + 1
                While e < _xdata.Count AndAlso _xdata(e).TypeCode <> 1001
                    e += 1
                End While
                _xdata.RemoveRange(s, e - s)
            End If
            If vals.Count > 0 Then
                Dim stored = app
                If s < 0 Then s = _xdata.Count
                Dim db = If(_db, HostApplicationServices.WorkingDatabase)
                If db IsNot Nothing Then stored = db.RegAppName(app)
                _xdata.Insert(s, New TypedValue(1001, stored))
                _xdata.InsertRange(s + 1, vals)
            End If
        End Sub
        Private Function FindApp(app As String) As Integer
            For i = 0 To _xdata.Count - 1
                If _xdata(i).TypeCode = 1001 AndAlso String.Equals(CStr(_xdata(i).Value), app, StringComparison.OrdinalIgnoreCase) Then Return i
            Next
            Return -1
        End Function
        Public Function GetXDataForApplication(applicationName As String) As ResultBuffer
            Dim s = FindApp(applicationName)
            If s < 0 Then Return Nothing
            Dim rb As New ResultBuffer(_xdata(s))
            Dim i = s + 1
            While i < _xdata.Count AndAlso _xdata(i).TypeCode <> 1001
                rb.Add(_xdata(i)) : i += 1
            End While
            Return rb
        End Function
        Friend Function XDataApps() As IEnumerable(Of String)
            Return _xdata.Where(Function(t) t.TypeCode = 1001).Select(Function(t) CStr(t.Value))
        End Function

        Public Overrides Function Clone() As Object
            Dim c = CType(MemberwiseClone(), DBObject)
            c._db = Nothing : c._handle = 0 : c._ownerId = ObjectId.Null : c._erased = False
            c._xdata = New List(Of TypedValue)(_xdata)
            c.CloneParts()
            Return c
        End Function
        ''' <summary>Deep-copies the lists a clone must not share.</summary>
        Friend Overridable Sub CloneParts()
        End Sub
        ''' <summary>Objects owned by this one that join the database with it (vertices, attributes).</summary>
        Friend Overridable Function OwnedObjects() As IEnumerable(Of DBObject)
            Return Enumerable.Empty(Of DBObject)()
        End Function
        ''' <summary>Removes a child id from this container (used when an addition is rolled back).</summary>
        Friend Overridable Sub RemoveChild(id As ObjectId)
        End Sub

        Friend Function Snapshot() As Dictionary(Of FieldInfo, Object)
            Dim d As New Dictionary(Of FieldInfo, Object)
            Dim t = Me.GetType()
            While t IsNot Nothing AndAlso t IsNot GetType(Object)
                For Each f In t.GetFields(BindingFlags.Instance Or BindingFlags.Public Or BindingFlags.NonPublic Or BindingFlags.DeclaredOnly)
                    d(f) = CopyValue(f.GetValue(Me))
                Next
                t = t.BaseType
            End While
            Return d
        End Function
        Friend Sub Restore(d As Dictionary(Of FieldInfo, Object))
            For Each kv In d
                kv.Key.SetValue(Me, CopyValue(kv.Value))
            Next
        End Sub
        Private Shared Function CopyValue(v As Object) As Object
            If v Is Nothing Then Return Nothing
            Dim t = v.GetType()
            If t.IsGenericType AndAlso (t.GetGenericTypeDefinition() Is GetType(List(Of )) OrElse t.GetGenericTypeDefinition() Is GetType(Dictionary(Of ,))) Then
                If t.GetGenericTypeDefinition() Is GetType(Dictionary(Of ,)) Then
                    Return Activator.CreateInstance(t, v, t.GetProperty("Comparer").GetValue(v))
                End If
                Return Activator.CreateInstance(t, v)
            End If
            If TypeOf v Is Array Then Return CType(v, Array).Clone()
            Return v
        End Function
    End Class

    Public Class Transaction
        Implements IDisposable
        Private ReadOnly _tm As TransactionManager
        Friend ReadOnly Added As New List(Of DBObject)
        Friend ReadOnly Saved As New Dictionary(Of DBObject, Dictionary(Of FieldInfo, Object))
        Friend Parent As Transaction
        Private _done As Boolean
        Friend Sub New(tm As TransactionManager, parent As Transaction)
            _tm = tm : Me.Parent = parent
        End Sub
        Public ReadOnly Property TransactionManager As TransactionManager
            Get
                Return _tm
            End Get
        End Property
        Public Function GetObject(id As ObjectId, mode As OpenMode) As DBObject
            Return id.GetObject(mode, False, False)
        End Function
        Public Function GetObject(id As ObjectId, mode As OpenMode, openErased As Boolean) As DBObject
            Return id.GetObject(mode, openErased, False)
        End Function
        Public Function GetObject(id As ObjectId, mode As OpenMode, openErased As Boolean, forceOpenOnLockedLayer As Boolean) As DBObject
            Return id.GetObject(mode, openErased, forceOpenOnLockedLayer)
        End Function
        ''' <summary>Hands a new object to the transaction; objects not yet in the database have no owner to join.</summary>
        Public Sub AddNewlyCreatedDBObject(obj As DBObject, add As Boolean)
            If obj Is Nothing Then Throw New ArgumentNullException(NameOf(obj))
            If obj._db Is Nothing Then
                If add Then _tm.Database.AddObject(obj, ObjectId.Null)
            ElseIf Not add Then
                _tm.Database.DiscardObject(obj)
            End If
        End Sub
        Friend Sub NoteAdded(o As DBObject)
            Added.Add(o)
        End Sub
        Friend Sub NoteWrite(o As DBObject)
            Dim t = Me
            While t IsNot Nothing
                If t.Added.Contains(o) OrElse t.Saved.ContainsKey(o) Then Return
                t = t.Parent
            End While
            Saved(o) = o.Snapshot()
        End Sub
        Public Sub Commit()
            If _done Then Throw New Exception(ErrorStatus.InvalidInput, "transaction already ended")
            _done = True
            _tm.EndTransaction(Me)
            If Parent IsNot Nothing Then
                Parent.Added.AddRange(Added)
                For Each kv In Saved
                    If Not Parent.Saved.ContainsKey(kv.Key) AndAlso Not Parent.Added.Contains(kv.Key) Then Parent.Saved(kv.Key) = kv.Value
                Next
            Else
                _tm.Database.Committed(Added, Saved.Keys.ToList())
            End If
        End Sub
        Public Sub Abort()
            If _done Then Return
            _done = True
            _tm.EndTransaction(Me)
            For Each kv In Saved
                kv.Key.Restore(kv.Value)
            Next
            For i = Added.Count - 1 To 0 Step -1
                _tm.Database.DiscardObject(Added(i))
            Next
        End Sub
        Public Sub Dispose() Implements IDisposable.Dispose
            If Not _done Then Abort()
        End Sub
        Public ReadOnly Property IsDisposed As Boolean
            Get
                Return _done
            End Get
        End Property
    End Class

    Public Class TransactionManager
        Implements IDisposable
        Private ReadOnly _stack As New List(Of Transaction)
        Friend ReadOnly Database As Database
        Friend Sub New(db As Database)
            Database = db
        End Sub
        Public Overridable Function StartTransaction() As Transaction
            Dim t As New Transaction(Me, TopTransaction)
            _stack.Add(t)
            Return t
        End Function
        Public Function StartOpenCloseTransaction() As Transaction
            ' This stub returns an ordinary nested Transaction, unlike AutoCAD, where an
            ' OpenCloseTransaction opens and closes objects directly rather than through the
            ' transaction stack.
            Return StartTransaction()
        End Function
        Public ReadOnly Property TopTransaction As Transaction
            Get
                Return If(_stack.Count = 0, Nothing, _stack(_stack.Count - 1))
            End Get
        End Property
        Public ReadOnly Property NumberOfActiveTransactions As Integer
            Get
                Return _stack.Count
            End Get
        End Property
        Friend Sub EndTransaction(t As Transaction)
            ' a transaction ends all transactions started inside it
            Dim i = _stack.IndexOf(t)
            If i >= 0 Then _stack.RemoveRange(i, _stack.Count - i)
        End Sub
        ''' <summary>
        ''' This stub works with no transaction open, unlike AutoCAD, where
        ''' TransactionManager.GetObject throws NoActiveTransactions when no transaction is active.
        ''' </summary>
        Public Function GetObject(id As ObjectId, mode As OpenMode) As DBObject
            Return id.GetObject(mode)
        End Function
        Public Function GetObject(id As ObjectId, mode As OpenMode, openErased As Boolean) As DBObject
            Return id.GetObject(mode, openErased)
        End Function
        Public Sub AddNewlyCreatedDBObject(obj As DBObject, add As Boolean)
            If TopTransaction Is Nothing Then Throw New Exception(ErrorStatus.NoActiveTransactions)
            TopTransaction.AddNewlyCreatedDBObject(obj, add)
        End Sub
        ''' <summary>
        ''' The body is empty in this stub, unlike AutoCAD, where this queues the modified entities
        ''' for a screen update.
        ''' </summary>
        Public Sub QueueForGraphicsFlush()
        End Sub
        ''' <summary>
        ''' The body is empty in this stub, unlike AutoCAD, where this pushes the queued graphics to
        ''' the display.
        ''' </summary>
        Public Sub FlushGraphics()
        End Sub
        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub
    End Class

    Public Class HostApplicationServices
        Private Shared ReadOnly _current As New HostApplicationServices()
        Public Shared ReadOnly Property Current As HostApplicationServices
            Get
                Return _current
            End Get
        End Property
        Private Shared _working As Database
        Friend Shared ReadOnly Property CurrentWorking As Database
            Get
                Return _working
            End Get
        End Property
        ''' <summary>The active drawing's database unless set otherwise.</summary>
        Public Shared Property WorkingDatabase As Database
            Get
                If _working Is Nothing Then Dim d = ApplicationServices.Core.Application.DocumentManager
                Return _working
            End Get
            Set(value As Database)
                _working = value
            End Set
        End Property
        Public ReadOnly Property UserRegistryProductRootKey As String
            Get
                ' This stub returns a fixed key, unlike AutoCAD, where the key depends on the
                ' running product and its language.
                Return "Software\Autodesk\AutoCAD\R24.0\ACAD-4101:409"
            End Get
        End Property
        Public ReadOnly Property MachineRegistryProductRootKey As String
            Get
                Return UserRegistryProductRootKey
            End Get
        End Property
        ''' <summary>Support folders searched by FindFile after the drawing's folder and the current folder.</summary>
        Public Shared ReadOnly Property SupportPaths As New List(Of String)
        Public Function FindFile(fileName As String, db As Database, hint As FindFileHint) As String
            Dim dirs As New List(Of String)
            If IO.Path.IsPathRooted(fileName) Then
                If IO.File.Exists(fileName) Then Return fileName
                fileName = IO.Path.GetFileName(fileName)
            End If
            If db IsNot Nothing AndAlso Not String.IsNullOrEmpty(db.Filename) Then dirs.Add(IO.Path.GetDirectoryName(IO.Path.GetFullPath(db.Filename)))
            dirs.Add(Environment.CurrentDirectory)
            dirs.AddRange(SupportPaths)
            dirs.Add(AppDomain.CurrentDomain.BaseDirectory)
            For Each d In dirs
                If String.IsNullOrEmpty(d) Then Continue For
                Dim p = IO.Path.Combine(d, fileName)
                If IO.File.Exists(p) Then Return p
            Next
            Throw New Exception(ErrorStatus.FileNotFound, "file not found: " & fileName)
        End Function
    End Class

    Public NotInheritable Class SymbolUtilityServices
        Public Const BlockModelSpaceName As String = "*Model_Space"
        Public Const BlockPaperSpaceName As String = "*Paper_Space"
        Public Shared Sub ValidateSymbolName(name As String, allowVerticalBar As Boolean)
            If String.IsNullOrEmpty(name) OrElse name.Length > 255 OrElse name.Trim() <> name Then Throw New Exception(ErrorStatus.InvalidSymbolTableName, "invalid name: " & name)
            For Each c In "<>/\"":;?*,=`"
                If name.Contains(c) Then Throw New Exception(ErrorStatus.InvalidSymbolTableName, "invalid name: " & name)
            Next
            If Not allowVerticalBar AndAlso name.Contains("|") Then Throw New Exception(ErrorStatus.InvalidSymbolTableName, "invalid name: " & name)
        End Sub
        Public Shared Function IsBlockModelSpaceName(name As String) As Boolean
            Return String.Equals(name, BlockModelSpaceName, StringComparison.OrdinalIgnoreCase)
        End Function
        Public Shared Function IsBlockPaperSpaceName(name As String) As Boolean
            Return name IsNot Nothing AndAlso name.StartsWith(BlockPaperSpaceName, StringComparison.OrdinalIgnoreCase)
        End Function
        Public Shared Function GetBlockModelSpaceId(db As Database) As ObjectId
            Return db.ModelSpaceId
        End Function
        Public Shared Function GetBlockPaperSpaceId(db As Database) As ObjectId
            Return db.PaperSpaceId
        End Function
    End Class

    '---------------------------------------------------------------- symbol tables

    Public MustInherit Class SymbolTable
        Inherits DBObject
        Implements IEnumerable
        Friend _ids As New List(Of ObjectId)
        Public Function Has(name As String) As Boolean
            Return Find(name) IsNot Nothing
        End Function
        Public Function Has(id As ObjectId) As Boolean
            Return _ids.Contains(id) AndAlso Not id.IsErased
        End Function
        Friend Function Find(name As String) As SymbolTableRecord
            If name Is Nothing Then Return Nothing
            For Each oid In _ids
                Dim r = CType(oid.Lookup(), SymbolTableRecord)
                If r IsNot Nothing AndAlso Not r.IsErased AndAlso String.Equals(r.Name, name, StringComparison.OrdinalIgnoreCase) Then Return r
            Next
            Return Nothing
        End Function
        Default Public ReadOnly Property Item(name As String) As ObjectId
            Get
                Dim r = Find(name)
                If r Is Nothing Then Throw New Exception(ErrorStatus.KeyNotFound, "not found: " & name)
                Return r.ObjectId
            End Get
        End Property
        Public Function Add(value As SymbolTableRecord) As ObjectId
            If value Is Nothing Then Throw New ArgumentNullException(NameOf(value))
            If String.IsNullOrEmpty(value.Name) Then Throw New Exception(ErrorStatus.InvalidSymbolTableName)
            If Has(value.Name) Then Throw New Exception(ErrorStatus.DuplicateRecordName, "duplicate record name: " & value.Name)
            If _db Is Nothing Then Throw New Exception(ErrorStatus.NoDatabase)
            _db.NoteWrite(Me)
            _db.AddObject(value, ObjectId)
            _ids.Add(value.ObjectId)
            Return value.ObjectId
        End Function
        Friend Overrides Sub RemoveChild(id As ObjectId)
            _ids.Remove(id)
        End Sub
        Public Function GetEnumerator() As SymbolTableEnumerator
            Return New SymbolTableEnumerator(_ids.Where(Function(i) Not i.IsErased OrElse IncludingErased).ToList())
        End Function
        Private Function GetEnumerator1() As IEnumerator Implements IEnumerable.GetEnumerator
            Return GetEnumerator()
        End Function
        Public Property IncludingErased As Boolean
    End Class

    Public Class SymbolTableEnumerator
        Implements IEnumerator, IDisposable
        Private ReadOnly _ids As List(Of ObjectId)
        Private _i As Integer = -1
        Friend Sub New(ids As List(Of ObjectId))
            _ids = ids
        End Sub
        Public ReadOnly Property Current As ObjectId
            Get
                Return _ids(_i)
            End Get
        End Property
        Private ReadOnly Property Current1 As Object Implements IEnumerator.Current
            Get
                Return Current
            End Get
        End Property
        Public Function MoveNext() As Boolean Implements IEnumerator.MoveNext
            _i += 1
            Return _i < _ids.Count
        End Function
        Public Sub Reset() Implements IEnumerator.Reset
            _i = -1
        End Sub
        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub
    End Class

    Public MustInherit Class SymbolTableRecord
        Inherits DBObject
        Public Property Name As String = ""
        Public ReadOnly Property IsDependent As Boolean
            Get
                Return Name.Contains("|")
            End Get
        End Property
        ' Only xref records (an attached xref block or a record dependent on one) are resolved.
        Public ReadOnly Property IsResolved As Boolean
            Get
                Return IsDependent OrElse (TypeOf Me Is BlockTableRecord AndAlso CType(Me, BlockTableRecord).IsFromExternalReference)
            End Get
        End Property
    End Class

    Public Class BlockTable
        Inherits SymbolTable
        Public Overrides ReadOnly Property DxfName As String
            Get
                Return "TABLE"
            End Get
        End Property
    End Class
    Public Class LayerTable
        Inherits SymbolTable
    End Class
    Public Class LinetypeTable
        Inherits SymbolTable
    End Class
    Public Class TextStyleTable
        Inherits SymbolTable
    End Class
    Public Class DimStyleTable
        Inherits SymbolTable
    End Class
    Public Class RegAppTable
        Inherits SymbolTable
    End Class
    Public Class ViewportTable
        Inherits SymbolTable
    End Class
    Public Class ViewTable
        Inherits SymbolTable
    End Class
    Public Class UcsTable
        Inherits SymbolTable
    End Class

    Public Class BlockTableRecord
        Inherits SymbolTableRecord
        Implements IEnumerable
        Public Const ModelSpace As String = "*Model_Space"
        Public Const PaperSpace As String = "*Paper_Space"
        Friend _ents As New List(Of ObjectId)
        Friend _layoutId As ObjectId
        Friend _drawOrder As ObjectId
        Public Property Origin As Point3d
        Public Property Comments As String = ""
        Public Property PathName As String = ""
        Public Property IsUnloaded As Boolean
        Public Property Explodable As Boolean = True
        Public Property IsFromExternalReference As Boolean
        Public ReadOnly Property IsLayout As Boolean
            Get
                Return Name.StartsWith("*Model_Space", StringComparison.OrdinalIgnoreCase) OrElse Name.StartsWith("*Paper_Space", StringComparison.OrdinalIgnoreCase)
            End Get
        End Property
        Public ReadOnly Property IsAnonymous As Boolean
            Get
                Return Name.StartsWith("*")
            End Get
        End Property
        Public ReadOnly Property LayoutId As ObjectId
            Get
                Return _layoutId
            End Get
        End Property
        Public ReadOnly Property HasAttributeDefinitions As Boolean
            Get
                Return _ents.Any(Function(i) TypeOf i.Lookup() Is AttributeDefinition AndAlso Not i.IsErased)
            End Get
        End Property
        Public Function AppendEntity(entity As Entity) As ObjectId
            If entity Is Nothing Then Throw New ArgumentNullException(NameOf(entity))
            If _db Is Nothing Then Throw New Exception(ErrorStatus.NoDatabase)
            If entity._db IsNot Nothing Then Throw New Exception(ErrorStatus.AlreadyInDb)
            _db.NoteWrite(Me)
            _db.AddObject(entity, ObjectId)
            _ents.Add(entity.ObjectId)
            If TypeOf entity Is Viewport Then CType(entity, Viewport).Numbered()
            Return entity.ObjectId
        End Function
        Friend Overrides Sub RemoveChild(id As ObjectId)
            _ents.Remove(id)
        End Sub
        Public ReadOnly Property DrawOrderTableId As ObjectId
            Get
                If _drawOrder.IsNull AndAlso _db IsNot Nothing Then
                    Dim d As New DrawOrderTable() With {.BlockId = ObjectId}
                    _db.AddObject(d, ObjectId, False)
                    _drawOrder = d.ObjectId
                End If
                Return _drawOrder
            End Get
        End Property
        Public Function GetEnumerator() As BlockTableRecordEnumerator
            Return New BlockTableRecordEnumerator(_ents.Where(Function(i) Not i.IsErased OrElse IncludingErased).ToList())
        End Function
        Private Function GetEnumerator1() As IEnumerator Implements IEnumerable.GetEnumerator
            Return GetEnumerator()
        End Function
        Public Property IncludingErased As Boolean
        ''' <summary>
        ''' This stub ignores both arguments and scans every object for references that point
        ''' straight at this record. In AutoCAD, passing directOnly as False also returns references
        ''' that are nested inside other blocks.
        ''' </summary>
        Public Function GetBlockReferenceIds(directOnly As Boolean, forceValidity As Boolean) As ObjectIdCollection
            Dim c As New ObjectIdCollection()
            If _db IsNot Nothing Then
                For Each o In _db.AllObjects().OfType(Of BlockReference)()
                    If Not o.IsErased AndAlso o.BlockTableRecord = ObjectId Then c.Add(o.ObjectId)
                Next
            End If
            Return c
        End Function
        Friend ReadOnly Property Entities As IEnumerable(Of Entity)
            Get
                Return _ents.Select(Function(i) TryCast(i.Lookup(), Entity)).Where(Function(e) e IsNot Nothing AndAlso Not e.IsErased)
            End Get
        End Property
        Friend Overrides Sub CloneParts()
            _ents = New List(Of ObjectId)
        End Sub
    End Class

    Public Class BlockTableRecordEnumerator
        Inherits SymbolTableEnumerator
        Friend Sub New(ids As List(Of ObjectId))
            MyBase.New(ids)
        End Sub
    End Class

    Public Class DrawOrderTable
        Inherits DBObject
        Public Property BlockId As ObjectId
        Private Function Btr() As BlockTableRecord
            Return CType(BlockId.Lookup(), BlockTableRecord)
        End Function
        Public Sub MoveToBottom(ids As ObjectIdCollection)
            Dim b = Btr()
            _db.NoteWrite(b)
            For i = ids.Count - 1 To 0 Step -1
                If b._ents.Remove(ids(i)) Then b._ents.Insert(0, ids(i))
            Next
        End Sub
        Public Sub MoveToTop(ids As ObjectIdCollection)
            Dim b = Btr()
            _db.NoteWrite(b)
            For Each oid In ids
                If b._ents.Remove(oid) Then b._ents.Add(oid)
            Next
        End Sub
        Public Function GetFullDrawOrder(honorSortentsMask As Byte) As ObjectIdCollection
            Return New ObjectIdCollection(Btr()._ents.ToArray())
        End Function
    End Class

    Public Class LayerTableRecord
        Inherits SymbolTableRecord
        Public Property Color As Colors.Color = Colors.Color.FromColorIndex(Colors.ColorMethod.ByAci, 7)
        Public Property IsFrozen As Boolean
        Public Property IsOff As Boolean
        Public Property IsLocked As Boolean
        Public Property IsPlottable As Boolean = True
        Public Property IsHidden As Boolean
        Public Property ViewportVisibilityDefault As Boolean
        Public Property LinetypeObjectId As ObjectId
        Public Property LineWeight As LineWeight = LineWeight.ByLineWeightDefault
        Public Property Description As String = ""
        Public Property Transparency As Colors.Transparency
        Public ReadOnly Property IsUsed As Boolean
            Get
                ' This stub computes the value live from the current layer and from the entities
                ' on the layer. In AutoCAD the value is meaningful only after
                ' Database.GenerateUsageData has been called.
                Return _db IsNot Nothing AndAlso (_db.Clayer = ObjectId OrElse _db.AllObjects().OfType(Of Entity)().Any(Function(e) Not e.IsErased AndAlso String.Equals(e.Layer, Name, StringComparison.OrdinalIgnoreCase)))
            End Get
        End Property
    End Class

    Public Class LinetypeTableRecord
        Inherits SymbolTableRecord
        Public Property AsciiDescription As String = ""
        Public Property Comments As String = ""
        Public Property PatternLength As Double
        Public Property NumDashes As Integer
        Public Property IsScaledToFit As Boolean
    End Class

    Public Class TextStyleTableRecord
        Inherits SymbolTableRecord
        Public Property Font As GraphicsInterface.FontDescriptor
        Public Property FileName As String = "txt"
        Public Property BigFontFileName As String = ""
        Public Property TextSize As Double
        Public Property PriorSize As Double = 0.2
        Public Property XScale As Double = 1
        Public Property ObliquingAngle As Double
        Public Property FlagBits As Byte
        Public Property IsShapeFile As Boolean
        Public Property IsVertical As Boolean
        Public Property Annotative As AnnotativeStates
    End Class

    Public Class DimStyleTableRecord
        Inherits SymbolTableRecord
        Public Property Dimtxt As Double = 0.18
        Public Property Dimasz As Double = 0.18
        Public Property Dimgap As Double = 0.09
        Public Property Dimtad As Integer
        Public Property Dimscale As Double = 1
        Public Property Dimtxsty As ObjectId
        Public Property Dimdec As Integer = 4
        Public Property Dimclrt As Colors.Color = Colors.Color.FromColorIndex(Colors.ColorMethod.ByBlock, 0)
        Public Property Dimtih As Boolean = True
        Public Property Dimtoh As Boolean = True
        Public Property Dimtix As Boolean
        Public Property Dimtofl As Boolean
        Public Property Dimtvp As Double
        Public Property Dimse1 As Boolean
        Public Property Dimse2 As Boolean
        Public Property Dimexe As Double = 0.18
        Public Property Dimexo As Double = 0.0625
        Public Property Dimblk As ObjectId
        Public Property Dimlunit As Integer = 2
        Public Property Dimaunit As Integer
        Public Property Dimlfac As Double = 1
    End Class

    Public Class RegAppTableRecord
        Inherits SymbolTableRecord
    End Class

    Public Class UcsTableRecord
        Inherits SymbolTableRecord
    End Class

    Public MustInherit Class AbstractViewTableRecord
        Inherits SymbolTableRecord
        Public Property CenterPoint As Point2d
        Public Property Height As Double = 9
        Public Property Width As Double = 12
        Public Property ViewDirection As Vector3d = Vector3d.ZAxis
        Public Property Target As Point3d
        Public Property ViewTwist As Double
        Public Property LensLength As Double = 50
        Public Property PerspectiveEnabled As Boolean
        Public Property FrontClipDistance As Double
        Public Property BackClipDistance As Double
    End Class

    Public Class ViewTableRecord
        Inherits AbstractViewTableRecord
        Public Property IsPaperspaceView As Boolean
    End Class

    Public Class ViewportTableRecord
        Inherits AbstractViewTableRecord
    End Class

    '---------------------------------------------------------------- dictionaries, groups

    Public Structure DBDictionaryEntry
        Public ReadOnly Property Key As String
        Public ReadOnly Property Value As ObjectId
        Public Sub New(key As String, value As ObjectId)
            Me.Key = key : Me.Value = value
        End Sub
        ''' <summary>Lets For Each ... As DictionaryEntry run over a DBDictionary.</summary>
        Public Shared Widening Operator CType(e As DBDictionaryEntry) As DictionaryEntry
            Return New DictionaryEntry(e.Key, e.Value)
        End Operator
    End Structure

    Public Class DBDictionary
        Inherits DBObject
        Implements IEnumerable
        Friend _keys As New List(Of String)
        Friend _vals As New List(Of ObjectId)
        Public Overrides ReadOnly Property DxfName As String
            Get
                Return "DICTIONARY"
            End Get
        End Property
        Private Function IndexOf(key As String) As Integer
            For i = 0 To _keys.Count - 1
                If String.Equals(_keys(i), key, StringComparison.OrdinalIgnoreCase) AndAlso Not _vals(i).IsErased Then Return i
            Next
            Return -1
        End Function
        Public ReadOnly Property Count As Integer
            Get
                Return Entries().Count
            End Get
        End Property
        Public Function Contains(key As String) As Boolean
            Return IndexOf(key) >= 0
        End Function
        Public Function Contains(id As ObjectId) As Boolean
            Return _vals.Contains(id) AndAlso Not id.IsErased
        End Function
        Public Function GetAt(key As String) As ObjectId
            Dim i = IndexOf(key)
            If i < 0 Then Throw New Exception(ErrorStatus.KeyNotFound, "key not found: " & key)
            Return _vals(i)
        End Function
        Public Function NameAt(id As ObjectId) As String
            Dim i = _vals.IndexOf(id)
            If i < 0 Then Throw New Exception(ErrorStatus.KeyNotFound)
            Return _keys(i)
        End Function
        Public Function SetAt(searchKey As String, newValue As DBObject) As ObjectId
            If _db Is Nothing Then Throw New Exception(ErrorStatus.NoDatabase)
            _db.NoteWrite(Me)
            If newValue._db Is Nothing Then _db.AddObject(newValue, ObjectId) Else newValue._ownerId = ObjectId
            Dim i = IndexOf(searchKey)
            If i >= 0 Then
                _vals(i) = newValue.ObjectId
            Else
                _keys.Add(searchKey) : _vals.Add(newValue.ObjectId)
            End If
            Return newValue.ObjectId
        End Function
        Public Sub Remove(key As String)
            Dim i = IndexOf(key)
            If i < 0 Then Throw New Exception(ErrorStatus.KeyNotFound)
            _db.NoteWrite(Me)
            _keys.RemoveAt(i) : _vals.RemoveAt(i)
        End Sub
        Public Sub Remove(id As ObjectId)
            Dim i = _vals.IndexOf(id)
            If i < 0 Then Throw New Exception(ErrorStatus.KeyNotFound)
            _db.NoteWrite(Me)
            _keys.RemoveAt(i) : _vals.RemoveAt(i)
        End Sub
        Friend Overrides Sub RemoveChild(id As ObjectId)
            Dim i = _vals.IndexOf(id)
            If i >= 0 Then _keys.RemoveAt(i) : _vals.RemoveAt(i)
        End Sub
        Friend Function Entries() As List(Of DBDictionaryEntry)
            Dim l As New List(Of DBDictionaryEntry)
            For i = 0 To _keys.Count - 1
                If Not _vals(i).IsErased Then l.Add(New DBDictionaryEntry(_keys(i), _vals(i)))
            Next
            Return l
        End Function
        Public Function GetEnumerator() As IEnumerator(Of DBDictionaryEntry)
            Return Entries().GetEnumerator()
        End Function
        Private Function GetEnumerator1() As IEnumerator Implements IEnumerable.GetEnumerator
            Return GetEnumerator()
        End Function
    End Class

    Public Class Xrecord
        Inherits DBObject
        Public Property Data As ResultBuffer
    End Class

    Public Class Group
        Inherits DBObject
        Friend _ids As New List(Of ObjectId)
        Public Property Description As String = ""
        Public Property Selectable As Boolean = True
        Public Sub New()
        End Sub
        Public Sub New(description As String, selectable As Boolean)
            Me.Description = description : Me.Selectable = selectable
        End Sub
        Public Property Name As String
            Get
                Dim d = TryCast(_ownerId.Lookup(), DBDictionary)
                If d Is Nothing Then Return ""
                Try
                    Return d.NameAt(ObjectId)
                Catch ex As Exception
                    Return ""
                End Try
            End Get
            Set(value As String)
                Dim d = TryCast(_ownerId.Lookup(), DBDictionary)
                If d Is Nothing Then Return
                Dim i = d._vals.IndexOf(ObjectId)
                If i >= 0 Then d._keys(i) = value
            End Set
        End Property
        Public ReadOnly Property NumEntities As Integer
            Get
                Return _ids.Count
            End Get
        End Property
        Public ReadOnly Property IsAnonymous As Boolean
            Get
                Return Name.StartsWith("*")
            End Get
        End Property
        Public Sub Append(id As ObjectId)
            If _db IsNot Nothing Then _db.NoteWrite(Me)
            If Not _ids.Contains(id) Then _ids.Add(id)
        End Sub
        Public Sub Append(ids As ObjectIdCollection)
            For Each i In ids
                Append(i)
            Next
        End Sub
        Public Sub InsertAt(index As Integer, id As ObjectId)
            If _db IsNot Nothing Then _db.NoteWrite(Me)
            If Not _ids.Contains(id) Then _ids.Insert(Math.Min(index, _ids.Count), id)
        End Sub
        Public Sub InsertAt(index As Integer, ids As ObjectIdCollection)
            If _db IsNot Nothing Then _db.NoteWrite(Me)
            Dim k = Math.Min(index, _ids.Count)
            For Each i In ids
                If Not _ids.Contains(i) Then _ids.Insert(k, i) : k += 1
            Next
        End Sub
        Public Sub Remove(id As ObjectId)
            _ids.Remove(id)
        End Sub
        Public Sub Clear()
            _ids.Clear()
        End Sub
        Public Function Has(ent As Entity) As Boolean
            Return _ids.Contains(ent.ObjectId)
        End Function
        Public Function GetAllEntityIds() As ObjectId()
            Return _ids.Where(Function(i) Not i.IsErased).ToArray()
        End Function
        Friend Overrides Sub CloneParts()
            _ids = New List(Of ObjectId)(_ids)
        End Sub
    End Class

    Public Enum LineWeight
        ByLineWeightDefault = -3
        ByBlock = -2
        ByLayer = -1
        LineWeight000 = 0
        LineWeight005 = 5
        LineWeight009 = 9
        LineWeight013 = 13
        LineWeight015 = 15
        LineWeight018 = 18
        LineWeight020 = 20
        LineWeight025 = 25
        LineWeight030 = 30
        LineWeight035 = 35
        LineWeight040 = 40
        LineWeight050 = 50
        LineWeight053 = 53
        LineWeight060 = 60
        LineWeight070 = 70
        LineWeight080 = 80
        LineWeight090 = 90
        LineWeight100 = 100
        LineWeight106 = 106
        LineWeight120 = 120
        LineWeight140 = 140
        LineWeight158 = 158
        LineWeight200 = 200
        LineWeight211 = 211
    End Enum

    Public Enum AnnotativeStates
        NotApplicable = 0
        [False] = 1
        [True] = 2
    End Enum

End Namespace
