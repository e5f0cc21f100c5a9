' Helpers for reading the active AutoCAD drawing: layers, layouts and their viewports, groups,
' entities found by handle, linetype names, curve intersections, simple 2D geometry and a point
' prompt. Nearly every method opens its own transaction on the active document or the working
' database, catches exceptions, and returns Nothing, zero, an empty value or a default instead of
' raising. getPlatDWGlayerlist is the main consumer: it uses GetLayerByName while merging the
' project symbol table with the drawing's layer table, and it fills shared global collections.
' GetMidwayBetweenPoints and Get2DSegmentAngle both build on AngleFromXAxis.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Colors
Imports Microsoft.Win32
Imports System.Data.OleDb
Imports System.Runtime.InteropServices


Partial Public Module AcadUtil
    ''' <summary>
    ''' Returns the non-null Layer names from the project's LSYMTable in Layer order, and rebuilds
    ''' Globals.DrawingLayers, Globals.platViewportLayers and Skyline_Globals.AreaMapViewportLayers
    ''' from scratch as a side effect. If an error occurs, the list holds only the names added
    ''' before it, or is Nothing if it happens before templist is created.
    ''' </summary>
    Public Function getPlatDWGlayerlist(Optional ByVal doc As Document = Nothing) As List(Of String)
        Dim dbcon As OleDbConnection = Nothing

        ' The project connection string falls back to Skyline_Globals.AlignDB only when it has
        ' never been set.
        If IsNothing(Globals.ProjectConnectionString) Then Globals.ProjectConnectionString = Skyline_Globals.AlignDB
        dbcon = New OleDbConnection(Globals.ProjectConnectionString)

        Dim templist As List(Of String) = Nothing

        Try
            If IsNothing(doc) Then doc = Core.Application.DocumentManager.MdiActiveDocument
            dbcon.Open()

            ' These setting rows decide below which layers start switched on in the plat and
            ' area-map viewport lists.
            Dim dt As System.Data.DataTable = Globals.GetDefaultSettingDatatable("ViewPortLayer", "SkylinePlat", "", Nothing)
            Dim cnt As Integer = 0
            Dim db As Database = doc.Database

            templist = New List(Of String)

            ' The collections are replaced rather than cleared, so every call starts them empty
            ' before they are refilled.
            Globals.DrawingLayers = New System.Collections.ObjectModel.ObservableCollection(Of Globals.DrawingLayerSymbols)
            Globals.platViewportLayers = New System.Collections.ObjectModel.ObservableCollection(Of Globals.PlatViewportLayer)

            Skyline_Globals.AreaMapViewportLayers = New System.Collections.ObjectModel.ObservableCollection(Of Skyline_Globals.AMViewportLayer)

            Dim dtsym As System.Data.DataTable = clsMain.CreateDatatable(String.Format("select * from {0}[LSYMTable] order by [Layer]", Skyline_Globals.SchemaName, Globals.ProjID), False, Nothing)

            If dtsym.Rows.Count > 0 Then
                For i = 0 To dtsym.Rows.Count - 1
                    If Not IsDBNull(dtsym.Rows(i)("Layer")) Then

                        templist.Add(dtsym.Rows(i)("Layer"))
                        System.Windows.Forms.Application.DoEvents()
                        ' Any layer named in the symbol table but absent from the drawing is
                        ' created with the row's Color, then looked up again so that lr is not
                        ' Nothing when its name and color are read.
                        Dim lr As LayerTableRecord = GetLayerByName(dtsym.Rows(i)("Layer"))

                        If IsNothing(lr) Then
                            BSD_Acad_Utilities.CreateLayer(dtsym.Rows(i)("Layer"), 0, dtsym.Rows(i)("Color"))
                            lr = GetLayerByName(dtsym.Rows(i)("Layer"))
                        End If

                        ' cnt counts only rows with a non-null Layer, so SymID runs 1, 2, 3…
                        ' without gaps even when null rows are skipped.
                        cnt = cnt + 1
                        Dim ds As Globals.DrawingLayerSymbols = New Globals.DrawingLayerSymbols With {.SymID = cnt, .sName = lr.Name, .LayerColor = lr.Color.ColorIndex, .Image = Nothing, .LTName = Nothing, .LayerColorImage = Nothing, .LayerState = Nothing, .FrozenState = Nothing}
                        Globals.DrawingLayers.Add(ds)
                    End If
                Next
            End If

            ' The second pass covers every layer in the drawing, including ones not in LSYMTable,
            ' and follows the sorted key order of the returned list.
            Dim symtbl As SortedList(Of String, ObjectId) = AcadUtil.GetDrawingLayers()

            For Each symb As KeyValuePair(Of String, ObjectId) In symtbl
                Dim ds As New Globals.PlatViewportLayer
                Dim ams As New Skyline_Globals.AMViewportLayer

                ds.LayerName = symb.Key
                ds.ObjectID = symb.Value

                ams.LayersName = symb.Key
                ams.ObjectID = symb.Value

                ' Single quotes are doubled to fit DataTable.Select syntax: a layer named A'B
                ' becomes the filter Value = 'A''B'. A layer counts as on if at least one
                ' MapLayers row matches its name.
                Dim rows() As System.Data.DataRow = dt.Select(String.Format("Value = '{0}' and Setting = 'MapLayers'", ds.LayerName.Replace("'", "''")))

                If rows.Length > 0 Then
                    If rows.Length > 0 Then
                        ds.LayerOn = True
                    End If
                End If

                ' The same layer is checked separately against AreaMapLayers, so it can be on in
                ' one list and off in the other.
                rows = dt.Select(String.Format("Value = '{0}' and Setting = 'AreaMapLayers'", ams.LayersName.Replace("'", "''")))
                If rows.Length > 0 Then
                    If rows.Length > 0 Then
                        ams.LayerIsOn = True
                    End If
                End If

                Globals.platViewportLayers.Add(ds)
                Skyline_Globals.AreaMapViewportLayers.Add(ams)
                System.Windows.Forms.Application.DoEvents()
            Next

        Catch exp As Autodesk.AutoCAD.Runtime.Exception
        Catch ex As Exception
        Finally
            Try

            Catch exp As Autodesk.AutoCAD.Runtime.Exception
            Catch ex As Exception
            End Try
            ' The connection is closed on every path, including after a caught exception.
            If dbcon.State = ConnectionState.Open Then dbcon.Close()

        End Try

        Return templist

    End Function
    ''' <summary>
    ''' Encodes the WPF image as BMP into memory, then loads it as a GDI+ bitmap. The loaded bitmap
    ''' is copied with the Bitmap constructor because a GDI+ bitmap read from a stream depends on
    ''' that stream, and both the stream and the first bitmap are disposed when the Using blocks
    ''' end.
    ''' </summary>
    Public Function BitmapImage2Bitmap(ByVal bitmapImage As System.Windows.Media.Imaging.BitmapImage) As System.Drawing.Bitmap


        Using memstream As System.IO.MemoryStream = New System.IO.MemoryStream()
            Dim bmpEncoder As System.Windows.Media.Imaging.BitmapEncoder = New System.Windows.Media.Imaging.BmpBitmapEncoder()
            bmpEncoder.Frames.Add(System.Windows.Media.Imaging.BitmapFrame.Create(bitmapImage))
            bmpEncoder.Save(memstream)

            Using newImageBitmap As System.Drawing.Bitmap = New System.Drawing.Bitmap(memstream)
                Return New System.Drawing.Bitmap(newImageBitmap)
            End Using
        End Using

    End Function
    ''' <summary>
    ''' Parses the handle as hexadecimal, so "1A3" becomes 419. A string that is not valid hex, or a
    ''' handle that the drawing does not contain, makes the method return Nothing. An object that is
    ''' not an Entity also yields Nothing, through TryCast.
    ''' </summary>
    Public Function GetEntityByHandle(ByVal entityhandle As String) As Entity
        Dim entres As Entity = Nothing

        Try
            Dim acDoc As Document = Core.Application.DocumentManager.MdiActiveDocument
            Dim db As Database = acDoc.Database

            Dim handValue As Long = Convert.ToInt64(entityhandle, 16)
            Dim hand As New Handle(handValue)
            ' The False argument asks for the id of an existing object and does not create one.
            Dim objid As ObjectId = db.GetObjectId(False, hand, 0) 'Convert string to handle

            Using acTrans As Transaction = acDoc.TransactionManager.StartTransaction()
                Dim docLock As DocumentLock = Nothing
                Try
                    Dim acBlkRef As Entity
                    docLock = acDoc.LockDocument()
                    acBlkRef = TryCast(acTrans.GetObject(objid, OpenMode.ForRead), Entity)
                    entres = acBlkRef
                    acTrans.Commit()

                Catch exp As Autodesk.AutoCAD.Runtime.Exception
                Finally
                    acDoc.LockMode(False)
                    If docLock IsNot Nothing Then docLock.Dispose()
                End Try
            End Using

        Catch ex As Exception
            Return Nothing

        End Try

        Return entres

    End Function
    ''' <summary>
    ''' Compares group names case-sensitively, unlike the layer lookups, and keeps scanning after a
    ''' match, so if more than one group matches, the last one in dictionary order is returned.
    ''' Returns Nothing when no group matches.
    ''' </summary>
    Public Function GetEntityGroupByName(ByVal groupname As String) As DBObject
        Dim existval As DBObject = Nothing

        Dim acDoc As Document = Core.Application.DocumentManager.MdiActiveDocument
        Dim db As Database = acDoc.Database
        Dim ed As Editor = Core.Application.DocumentManager.MdiActiveDocument.Editor

        Try

            Using acTrans As Transaction = db.TransactionManager.StartTransaction()

                Dim groupDict As DBDictionary = acTrans.GetObject(db.GroupDictionaryId, OpenMode.ForRead)
                For Each dbrec As DBDictionaryEntry In groupDict
                    Dim acGroup As Group = TryCast(acTrans.GetObject(dbrec.Value, OpenMode.ForRead), Group)
                    If acGroup.Name = groupname Then
                        existval = acGroup
                    End If
                Next

            End Using

        Catch exp As Autodesk.AutoCAD.Runtime.Exception
        Catch ex As Exception
        End Try

        Return existval
    End Function
    ''' <summary>
    ''' Returns Nothing when the two 3D polylines do not meet, and a new collection of the
    ''' intersection points otherwise. If IntersectWith raises an AutoCAD exception, the result is
    ''' still the empty collection created at the start.
    ''' </summary>
    Public Function GetIntersectionPoints(ByVal poly As Polyline3d, ByVal polygon As Polyline3d) As Point3dCollection
        Dim pc As New Point3dCollection

        Try
            Dim points As New Point3dCollection()

            poly.IntersectWith(polygon, Intersect.OnBothOperands, points, IntPtr.Zero, IntPtr.Zero)

            If points.Count > 0 Then
                For Each point As Point3d In points
                    pc.Add(point)
                Next
            Else
                pc = Nothing
            End If


        Catch exp As Autodesk.AutoCAD.Runtime.Exception
        Finally

        End Try
        Return pc
    End Function
    ''' <summary>
    ''' Unlike GetIntersectionPoints, this returns an empty collection rather than Nothing when
    ''' there is no intersection.
    ''' </summary>
    Public Function GetIntersectionPolyline(ByVal poly As Polyline, ByVal polygon As Polyline) As Point3dCollection
        Dim pc As Point3dCollection = Nothing

        Dim acDoc As Document = Core.Application.DocumentManager.MdiActiveDocument
        Dim db As Database = acDoc.Database
        Dim ed As Editor = Core.Application.DocumentManager.MdiActiveDocument.Editor

        Try

            pc = New Point3dCollection()

            poly.IntersectWith(polygon, Intersect.OnBothOperands, pc, IntPtr.Zero, IntPtr.Zero)


        Catch exp As Autodesk.AutoCAD.Runtime.Exception
        Finally

        End Try
        Return pc
    End Function
    ''' <summary>
    ''' Matches names case-insensitively and returns the first match in layer-table order. The
    ''' caller gets a clone of the record, not the record opened by the transaction. Returns Nothing
    ''' when no layer matches.
    ''' </summary>
    Public Function GetLayerByName(ByVal name As String, Optional ByVal doc As Document = Nothing) As LayerTableRecord
        If IsNothing(doc) Then doc = Core.Application.DocumentManager.MdiActiveDocument
        Dim layertabrec As LayerTableRecord = Nothing

        Try
            Dim db As Database = doc.Database
            Using tr As Transaction = db.TransactionManager.StartTransaction()

                Dim layertbl As LayerTable = tr.GetObject(db.LayerTableId, OpenMode.ForRead)
                For Each layerid As ObjectId In layertbl

                    Dim layerrec As LayerTableRecord = tr.GetObject(layerid, OpenMode.ForRead)
                    If layerrec.Name.ToUpper = name.ToUpper Then
                        layertabrec = CType(layerrec.Clone(), LayerTableRecord)
                        Exit For
                    End If
                Next

            End Using
        Catch exp As Autodesk.AutoCAD.Runtime.Exception
        Finally

        End Try

        Return layertabrec
    End Function
    ''' <summary>
    ''' Returns the ACI index of the first layer whose name matches case-insensitively, or 0 when no
    ''' layer matches or an AutoCAD error occurs.
    ''' </summary>
    Public Function GetLayerColorIndex(ByVal layername As String, Optional ByVal doc As Document = Nothing) As Integer
        If IsNothing(doc) Then doc = Core.Application.DocumentManager.MdiActiveDocument

        Dim clr As Integer = 0

        Try
            Dim db As Database = doc.Database
            Using tr As Transaction = db.TransactionManager.StartTransaction()

                Dim layertbl As LayerTable = tr.GetObject(db.LayerTableId, OpenMode.ForRead)
                For Each layerid As ObjectId In layertbl

                    Dim layerrec As LayerTableRecord = tr.GetObject(layerid, OpenMode.ForRead)
                    If layerrec.Name.ToUpper = layername.ToUpper Then
                        clr = layerrec.Color.ColorIndex
                        Exit For
                    End If
                Next
                tr.Commit()
            End Using
        Catch exp As Autodesk.AutoCAD.Runtime.Exception
        Finally

        End Try

        Return clr
    End Function
    ''' <summary>
    ''' Looks the layout up by its exact key in the working database's layout dictionary. GetAt
    ''' throws for a missing name, and the catch turns that into Nothing.
    ''' </summary>
    Public Function GetLayoutByName(ByVal lytname As String) As Layout
        Try
            Dim db As Database = HostApplicationServices.WorkingDatabase
            Dim lyt As Layout

            Using tr As Transaction = db.TransactionManager.StartTransaction()
                Dim dict As DBDictionary = TryCast(tr.GetObject(db.LayoutDictionaryId, OpenMode.ForRead), DBDictionary)
                ' ObjectId.GetObject opens the layout through the transaction started just above,
                ' which is the top transaction.
                lyt = CType(dict.GetAt(lytname).GetObject(OpenMode.ForRead), Layout)
                tr.Commit()
            End Using

            Return lyt

        Catch ex As Exception
            Return Nothing
        End Try
    End Function
    ''' <summary>
    ''' Collects every viewport id the layout reports and opens each one for write. On failure, the
    ''' message and stack trace are printed to the command line and the viewports gathered so far
    ''' are returned.
    ''' </summary>
    Public Function GetLayoutViewports(ByVal lyout As Layout) As List(Of Viewport)
        Dim viewports As New List(Of Viewport)

        Dim ed As Editor = Core.Application.DocumentManager.MdiActiveDocument.Editor
        Dim db As Database = HostApplicationServices.WorkingDatabase

        Try
            Dim LyMan As LayoutManager = LayoutManager.Current
            Using tr As Transaction = db.TransactionManager.StartTransaction
                Dim l As Layout = TryCast(tr.GetObject(lyout.ObjectId, OpenMode.ForRead), Layout)
                Dim vportIds As ObjectIdCollection = l.GetViewports()
                For Each vportId As ObjectId In vportIds
                    Dim viewport As Viewport = tr.GetObject(vportId, OpenMode.ForWrite)
                    viewports.Add(viewport)
                Next
            End Using
        Catch ex As Exception
            ed.WriteMessage(vbLf & ex.Message)
            ed.WriteMessage(vbLf & ex.StackTrace)
        End Try

        Return viewports

    End Function
    ''' <summary>
    ''' Despite the name, objid is a linetype id: the method scans the linetype table for that id
    ''' and returns its name. It returns "" for BYLAYER, BYBLOCK or an id not in the table, and
    ''' Nothing on an AutoCAD exception.
    ''' </summary>
    Public Function GetLineTypeFromLayer(ByVal objid As ObjectId, Optional ByVal doc As Document = Nothing) As String
        If IsNothing(doc) Then doc = Core.Application.DocumentManager.MdiActiveDocument

        Dim db As Database = doc.Database
        Dim olr As String = ""

        Try

            Using tr As Transaction = db.TransactionManager.StartTransaction()
                Dim ltbWork = DirectCast(tr.GetObject(db.LinetypeTableId, OpenMode.ForRead), LinetypeTable)
                Dim ltrWork As LinetypeTableRecord
                For Each id In DirectCast(ltbWork, SymbolTable)
                    If id = objid Then
                        ltrWork = TryCast(tr.GetObject(id, OpenMode.ForRead, False), LinetypeTableRecord)
                        If ltrWork IsNot Nothing Then
                            With DirectCast(ltrWork, SymbolTableRecord)
                                ' skip the BYLAYER and BYBLOCK linetypes
                                If .Name.ToUpper <> "BYLAYER" And .Name.ToUpper <> "BYBLOCK" Then
                                    olr = .Name
                                    Exit For
                                End If
                            End With
                        End If
                    End If
                Next
                tr.Commit()
            End Using
        Catch exp As Autodesk.AutoCAD.Runtime.Exception
            Return Nothing
        Catch ex As Exception
        End Try

        Return olr

    End Function
    ''' <summary>
    ''' The midpoint is reached by moving half the straight-line distance from pt1 toward pt2. For
    ''' pt1 (0,0) and pt2 (4,2), the angle is about 0.4636 radians and the distance 4.472 is halved
    ''' to 2.236 before PolarPoint is called. An AutoCAD exception returns (0,0).
    ''' </summary>
    Public Function GetMidwayBetweenPoints(pt1 As Point2d, pt2 As Point2d) As Point2d
        Dim x_Mid As Point2d = New Point2d(0, 0)

        Try
            Dim ang As Double = AcadUtil.AngleFromXAxis(pt1, pt2)
            Dim dis As Double = AcadUtil.GetDistanceBetweenTwoPoints(pt1, pt2)

            dis = dis / 2
            x_Mid = AcadUtil.PolarPoint(pt1, ang, dis)

        Catch exp As Autodesk.AutoCAD.Runtime.Exception
        End Try
        Return x_Mid
    End Function
    ''' <summary>
    ''' Opens the object for read inside a transaction that is never committed, and returns Nothing
    ''' if AutoCAD raises an exception while opening it.
    ''' </summary>
    Public Function GetObjectbyID(ByVal id As ObjectId) As DBObject
        Dim dbobj As DBObject
        Dim acDoc As Document = Core.Application.DocumentManager.MdiActiveDocument
        Using acTrans As Transaction = acDoc.TransactionManager.StartTransaction()
            Try
                If Not IsNothing(id) Then
                    Dim obj As DBObject = acTrans.GetObject(id, OpenMode.ForRead)
                    dbobj = obj
                Else
                    dbobj = Nothing
                End If
            Catch exp As Autodesk.AutoCAD.Runtime.Exception
                dbobj = Nothing
            End Try
        End Using

        Return dbobj
    End Function
    ''' <summary>
    ''' Prompts on a new line and lets the user press Enter without picking. Cancel, Enter or any
    ''' other non-OK status returns the default Point3d (0,0,0), the same value as picking the
    ''' origin.
    ''' </summary>
    Public Function GetPointFromUser(ByVal Prompt As String) As Point3d
        Dim pt3d As Point3d
        Try
            Dim acDoc As Document = Core.Application.DocumentManager.MdiActiveDocument
            Dim corner As PromptPointResult
            Dim pointopt As PromptPointOptions = New PromptPointOptions((vbLf & Prompt))
            pointopt.AllowNone = True
            corner = acDoc.Editor.GetPoint(pointopt)
            Select Case corner.Status
                Case PromptStatus.Cancel
                    pt3d = Nothing
                Exit Function

                Case PromptStatus.None
                    pt3d = Nothing
                Exit Function

                Case PromptStatus.OK
                    Dim pt As Point3d = corner.Value
                    pt3d = pt

                Case Else
                    pt3d = Nothing

            End Select

        Catch exp As Autodesk.AutoCAD.Runtime.Exception
        End Try

        Return pt3d
    End Function
    ''' <summary>
    ''' Returns the angle, in radians, of the straight segment at the given index, measured from its
    ''' start point to its end point.
    ''' </summary>
    Public Function Get2DSegmentAngle(pline As Polyline, index As Integer) As Double
        Dim lineseg As LineSegment2d = pline.GetLineSegment2dAt(index)
        Return AcadUtil.AngleFromXAxis(lineseg.StartPoint, lineseg.EndPoint)
    End Function

    ''' <summary>
    ''' Vector2d.Angle measures counter-clockwise from the positive X axis in the range 0 to 2π, so
    ''' a vector from (0,0) to (0,-1) gives 3π/2.
    ''' </summary>
    Public Function AngleFromXAxis(pt1 As Point2d, pt2 As Point2d) As Double
        Return pt1.GetVectorTo(pt2).Angle
    End Function

End Module
