' Stand-in for AutoCAD's COM interop: shared plumbing that maps the COM objects onto the managed drawing.
Imports System.Runtime.InteropServices
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry

Namespace Autodesk.AutoCAD.Interop.Common

    Friend Module ComUtil
        Private ReadOnly Wrappers As New Dictionary(Of ObjectId, AcadObject)

        ' COM callers catch COMException for failed calls (DISP_E_EXCEPTION).
        Friend Function Fail(msg As String) As COMException
            Return New COMException(msg, &H80020009)
        End Function

        Friend Function ToDoubles(o As Object) As Double()
            If TypeOf o Is Point3d Then Return Arr(CType(o, Point3d))
            If TypeOf o Is Point2d Then Dim p = CType(o, Point2d) : Return New Double() {p.X, p.Y}
            Dim a = TryCast(o, Array)
            If a Is Nothing Then Throw Fail("Invalid argument: array of doubles expected")
            Dim r As New List(Of Double)
            For Each v In a
                r.Add(Convert.ToDouble(v))
            Next
            Return r.ToArray()
        End Function

        ''' <summary>
        ''' AutoCAD's COM methods take a point as a three-element array of doubles. This stub also
        ''' accepts a Point3d, a Point2d or a two-element array, and sets Z to 0, so a short point
        ''' passes here where AutoCAD expects three values.
        ''' </summary>
        Friend Function ToPt(o As Object) As Point3d
            If TypeOf o Is Point3d Then Return CType(o, Point3d)
            Dim a = ToDoubles(o)
            If a.Length < 2 Then Throw Fail("Invalid argument: point expected")
            Return New Point3d(a(0), a(1), If(a.Length > 2, a(2), 0))
        End Function

        Friend Function Arr(p As Point3d) As Double()
            Return New Double() {p.X, p.Y, p.Z}
        End Function

        Friend Function Items(o As Object) As Object()
            If o Is Nothing Then Return New Object() {}
            Dim a = TryCast(o, Array)
            If a Is Nothing Then Return New Object() {o}
            Dim r As New List(Of Object)
            For Each v In a
                r.Add(v)
            Next
            Return r.ToArray()
        End Function

        ' Opens one object in its own transaction, runs f and commits.
        Friend Function Use(Of T As DBObject, R)(id As ObjectId, write As Boolean, f As Func(Of Transaction, T, R)) As R
            If id.IsNull Then Throw Fail("Object was erased or is not valid")
            Try
                Using tr As Transaction = id.Database.TransactionManager.StartTransaction()
                    Dim o As T = CType(tr.GetObject(id, If(write, OpenMode.ForWrite, OpenMode.ForRead)), T)
                    Dim res As R = f(tr, o)
                    tr.Commit()
                    Return res
                End Using
            Catch ex As Runtime.Exception
                ' COM callers see every failure as a COMException.
                Throw New COMException(ex.Message, ex)
            End Try
        End Function

        Friend Function Read(Of T As DBObject, R)(id As ObjectId, f As Func(Of T, R)) As R
            Return Use(Of T, R)(id, False, Function(tr, o) f(o))
        End Function

        Friend Sub Modify(Of T As DBObject)(id As ObjectId, a As Action(Of T))
            Use(Of T, Boolean)(id, True, Function(tr, o)
                                             a(o)
                                             Return True
                                         End Function)
        End Sub

        ' Appends a new entity to a block table record and commits, as AutoCAD's COM Add* methods do.
        Friend Function Append(owner As ObjectId, ent As Entity, Optional after As Action(Of Transaction, Entity) = Nothing) As AcadObject
            Dim db = owner.Database
            Using tr As Transaction = db.TransactionManager.StartTransaction()
                Dim btr = CType(tr.GetObject(owner, OpenMode.ForWrite), BlockTableRecord)
                ent.SetDatabaseDefaults(db)
                btr.AppendEntity(ent)
                tr.AddNewlyCreatedDBObject(ent, True)
                If after IsNot Nothing Then after(tr, ent)
                tr.Commit()
            End Using
            Return Wrap(ent.ObjectId)
        End Function

        Friend Function Wrap(id As ObjectId) As AcadObject
            If id.IsNull Then Return Nothing
            SyncLock Wrappers
                Dim w As AcadObject = Nothing
                If Wrappers.TryGetValue(id, w) Then Return w
            End SyncLock
            Dim made = Read(Of DBObject, AcadObject)(id, AddressOf Make)
            made.Id = id
            SyncLock Wrappers
                Wrappers(id) = made
            End SyncLock
            Return made
        End Function

        Private Function Make(x As DBObject) As AcadObject
            If TypeOf x Is AttributeReference Then Return New AcadAttributeReference()
            If TypeOf x Is AttributeDefinition Then Return New AcadAttribute()
            If TypeOf x Is DBText Then Return New AcadText()
            If TypeOf x Is MText Then Return New AcadMText()
            If TypeOf x Is Line Then Return New AcadLine()
            If TypeOf x Is Polyline Then Return New AcadLWPolyline()
            If TypeOf x Is Polyline2d Then Return New AcadPolyline()
            If TypeOf x Is Polyline3d Then Return New Acad3DPolyline()
            If TypeOf x Is Circle Then Return New AcadCircle()
            If TypeOf x Is Arc Then Return New AcadArc()
            If TypeOf x Is DBPoint Then Return New AcadPoint()
            If TypeOf x Is Spline Then Return New AcadSpline()
            If TypeOf x Is Hatch Then Return New AcadHatch()
            If TypeOf x Is Viewport Then Return New AcadPViewport()
            If TypeOf x Is BlockReference Then Return New AcadBlockReference()
            ' Ellipses, dimensions, regions, solids and other entity kinds not listed above get a
            ' plain AcadEntity wrapper here, whereas AutoCAD gives each its own COM class, such as
            ' AcadEllipse or AcadRegion.
            If TypeOf x Is Entity Then Return New AcadEntity()
            If TypeOf x Is LayerTableRecord Then Return New AcadLayer()
            If TypeOf x Is TextStyleTableRecord Then Return New AcadTextStyle()
            If TypeOf x Is LinetypeTableRecord Then Return New AcadLineType()
            If TypeOf x Is BlockTableRecord Then
                Dim n = CType(x, BlockTableRecord).Name
                If String.Equals(n, BlockTableRecord.ModelSpace, StringComparison.OrdinalIgnoreCase) Then Return New AcadModelSpace()
                If n.StartsWith("*Paper_Space", StringComparison.OrdinalIgnoreCase) Then Return New AcadPaperSpace()
                Return New AcadBlock()
            End If
            If TypeOf x Is Layout Then Return New AcadLayout()
            ' Dictionaries, groups, xrecords and other non-entity objects not matched above get a
            ' plain AcadObject here, unlike AutoCAD, which returns AcadDictionary, AcadGroup or
            ' AcadXRecord.
            Return New AcadObject()
        End Function

        ' The DXF class name AutoCAD reports as ObjectName/EntityName (AcDbLine, AcDbPolyline, ...).
        Friend Function ClassName(x As DBObject) As String
            If TypeOf x Is AttributeReference Then Return "AcDbAttribute"
            If TypeOf x Is DBText Then Return If(TypeOf x Is AttributeDefinition, "AcDbAttributeDefinition", "AcDbText")
            If TypeOf x Is DBPoint Then Return "AcDbPoint"
            If TypeOf x Is Polyline2d Then Return "AcDb2dPolyline"
            If TypeOf x Is Polyline3d Then Return "AcDb3dPolyline"
            If TypeOf x Is DBDictionary Then Return "AcDbDictionary"
            ' For most classes the managed type name gives AutoCAD's name, but not for all: a
            ' Solid3d comes out as AcDbSolid3d here, while AutoCAD reports AcDb3dSolid.
            Return "AcDb" & x.GetType().Name
        End Function

        Friend Function DocOf(db As Database) As AcadDocument
            For Each d As Document In Application.DocumentManager
                If d.Database Is db Then Return CType(d.AcadDocument, AcadDocument)
            Next
            Return Nothing
        End Function

        ' Symbol table lookups ignore case, as AutoCAD's do.
        Friend Function FindRecord(tr As Transaction, tableId As ObjectId, name As String) As ObjectId
            Dim tbl = CType(tr.GetObject(tableId, OpenMode.ForRead), SymbolTable)
            If name Is Nothing OrElse Not tbl.Has(name) Then Return ObjectId.Null
            Return tbl(name)
        End Function

        Friend Function RecordName(tr As Transaction, id As ObjectId) As String
            If id.IsNull Then Return ""
            Return CType(tr.GetObject(id, OpenMode.ForRead), SymbolTableRecord).Name
        End Function

        Friend Function RecordIds(tableId As ObjectId) As List(Of ObjectId)
            Return Read(Of SymbolTable, List(Of ObjectId))(tableId,
                Function(t)
                    Dim l As New List(Of ObjectId)
                    For Each i As ObjectId In t
                        l.Add(i)
                    Next
                    Return l
                End Function)
        End Function

        ' Returns the record named name, adding it with make when missing (COM Layers.Add and the like).
        Friend Function AddRecord(tableId As ObjectId, name As String, make As Func(Of SymbolTableRecord)) As ObjectId
            If String.IsNullOrEmpty(name) Then Throw Fail("Invalid input: empty name")
            Using tr As Transaction = tableId.Database.TransactionManager.StartTransaction()
                Dim tbl = CType(tr.GetObject(tableId, OpenMode.ForRead), SymbolTable)
                Dim id As ObjectId
                If tbl.Has(name) Then
                    id = tbl(name)
                Else
                    Dim rec = make()
                    rec.Name = name
                    tbl.UpgradeOpen()
                    id = tbl.Add(rec)
                    tr.AddNewlyCreatedDBObject(rec, True)
                End If
                tr.Commit()
                Return id
            End Using
        End Function

        Friend Sub RegisterApp(tr As Transaction, db As Database, app As String)
            Dim rat = CType(tr.GetObject(db.RegAppTableId, OpenMode.ForRead), RegAppTable)
            If rat.Has(app) Then Return
            Dim rec As New RegAppTableRecord()
            rec.Name = app
            rat.UpgradeOpen()
            rat.Add(rec)
            tr.AddNewlyCreatedDBObject(rec, True)
        End Sub

        ' COM xdata arrays to TypedValues, with the value shapes the DXF group codes ask for.
        Friend Function ToTyped(code As Integer, v As Object) As TypedValue
            If v Is Nothing Then Throw Fail("Invalid argument: xdata value missing for group code " & code)
            Select Case code
                Case 1010 To 1013 : Return New TypedValue(code, ToPt(v))
                Case 1040 To 1042 : Return New TypedValue(code, Convert.ToDouble(v))
                Case 1070 : Return New TypedValue(code, Convert.ToInt16(v))
                Case 1071 : Return New TypedValue(code, Convert.ToInt32(v))
                Case 1004 : Return New TypedValue(code, v)
                Case Else : Return New TypedValue(code, Convert.ToString(v))
            End Select
        End Function

        Friend Function FromTyped(tv As TypedValue) As Object
            If TypeOf tv.Value Is Point3d Then Return Arr(CType(tv.Value, Point3d))
            Return tv.Value
        End Function

        ' Splits an xdata list into its application groups (each starting with code 1001).
        Friend Function Groups(tvs As IEnumerable(Of TypedValue)) As List(Of List(Of TypedValue))
            Dim res As New List(Of List(Of TypedValue))
            For Each tv In tvs
                If tv.TypeCode = 1001 OrElse res.Count = 0 Then res.Add(New List(Of TypedValue))
                res(res.Count - 1).Add(tv)
            Next
            Return res
        End Function

        Friend Function AppOf(g As List(Of TypedValue)) As String
            Return If(g.Count > 0 AndAlso g(0).TypeCode = 1001, Convert.ToString(g(0).Value), "")
        End Function
    End Module

End Namespace
