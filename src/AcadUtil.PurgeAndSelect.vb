' Helpers for the active AutoCAD document: erasing a named group or an unreferenced text style,
' regenerating the display, switching layout or current layer, attaching string xdata, listing
' linetypes with preview images, and detecting or clearing overlap between an entity and its
' neighbours. Each public member fetches MdiActiveDocument itself and, apart from RegenDrawing,
' works inside its own transaction, so the calls need no set order. SelectByCrossing is the base
' of the overlap checks: DoesTextHaveInterference and TextInterference turn an entity's bounding
' box into a four-corner polygon and select what crosses it, and TextInterference keeps shifting
' the entity until that polygon is clear. Most members swallow exceptions and report failure only
' through a False, Nothing or 0.0 result.
#Region "Imports directives"
Imports System.Collections.ObjectModel
Imports Autodesk.AutoCAD
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Runtime
Imports acApp = Autodesk.AutoCAD.ApplicationServices.Core.Application
Imports acColor = Autodesk.AutoCAD.Colors.Color
Imports acException = Autodesk.AutoCAD.Runtime.Exception
Imports AcWindMgd = Autodesk.AutoCAD.Windows
Imports Microsoft.VisualBasic.ApplicationServices
Imports System.Windows.Forms
Imports Microsoft.VisualBasic.CompilerServices
Imports System.Text.RegularExpressions
Imports System.Windows.Media

#End Region

Partial Public Module AcadUtil
    ''' <summary>
    ''' Erases the first group whose name matches Groupname exactly (case-sensitive). The result is
    ''' True whenever the transaction commits, even if no group matched, and False only when an
    ''' exception was swallowed.
    ''' </summary>
    Public Function PurgeGroup(Groupname As String) As Boolean
        Dim RetVal As Boolean = False
        Dim sdb As Document = acApp.DocumentManager.MdiActiveDocument
        Dim db As Database = sdb.Database
        Dim ed As Editor = acApp.DocumentManager.MdiActiveDocument.Editor
        Try
            Using tr As Transaction = db.TransactionManager.StartTransaction()
                Dim dictionary As DBDictionary = DirectCast(tr.GetObject(db.GroupDictionaryId, OpenMode.ForWrite), DBDictionary)
                For Each entry As DBDictionaryEntry In dictionary
                    Dim pgroup As Autodesk.AutoCAD.DatabaseServices.Group = TryCast(tr.GetObject(entry.Value, OpenMode.ForWrite), Autodesk.AutoCAD.DatabaseServices.Group)
                    If pgroup.Name = Groupname Then
                        pgroup.Erase()
                        ' Group names are unique keys in the group dictionary, so the search can
                        ' stop at the first match.
                        Exit For
                    End If
                Next
                tr.Commit()
            End Using
            RetVal = True
        Catch ex As Autodesk.AutoCAD.Runtime.Exception

        Catch ex2 As System.Exception

        End Try
        Return RetVal
    End Function
    ''' <summary>
    ''' Erases a text style whose name matches layername ignoring case, but only if nothing in the
    ''' drawing still refers to it; any failure is swallowed and the transaction is disposed
    ''' uncommitted, so nothing changes.
    ''' </summary>
    Public Sub PurgeStyle(layername As String)
        Try
            Dim sdb As Document = acApp.DocumentManager.MdiActiveDocument
            Dim db As Database = sdb.Database
            Dim col As New ObjectIdCollection
            Using loTrans As Transaction = db.TransactionManager.StartTransaction
                Try
                    Dim laytbl As TextStyleTable = TryCast(loTrans.GetObject(db.TextStyleTableId, OpenMode.ForRead), TextStyleTable)
                    For Each ItId As ObjectId In laytbl
                        ' Lets the Windows Forms message loop run while the style table is walked.
                        System.Windows.Forms.Application.DoEvents()
                        Dim loLayer As TextStyleTableRecord = loTrans.GetObject(ItId, OpenMode.ForWrite)
                        If layername.ToUpper = loLayer.Name.ToUpper Then
                            col.Add(loLayer.ObjectId)
                        End If

                    Next
                    ' Database.Purge removes from col every id that is still referenced, so only
                    ' unreferenced styles remain to be erased below; a style in use is silently
                    ' kept.
                    db.Purge(col)
                    For Each id As ObjectId In col
                        Dim objx As DBObject = loTrans.GetObject(id, OpenMode.ForWrite)
                        objx.Erase()
                    Next
                    loTrans.Commit()
                Catch ex As Autodesk.AutoCAD.Runtime.Exception
                End Try
            End Using
        Catch ex As Autodesk.AutoCAD.Runtime.Exception
        Catch ex2 As System.Exception
        End Try
    End Sub
    ''' <summary>
    ''' Regenerates the active document's display so changes made through the database become
    ''' visible.
    ''' </summary>
    Public Sub RegenDrawing()
        Dim sdb As Document = acApp.DocumentManager.MdiActiveDocument
        Dim db As Database = sdb.Database
        sdb.Editor.Regen()

    End Sub
    ''' <summary>
    ''' Returns the ids of entities crossed by or inside the polygon pntCol. A cancelled or empty
    ''' selection gives an empty collection; an exception outside the inner Try makes the function
    ''' end without a Return and yield Nothing, which is why callers wrap it in If(..., New ...).
    ''' </summary>
    Public Function SelectByCrossing(pntCol As Point3dCollection) As ObservableCollection(Of ObjectId)
        Try
            Dim doc As Document = acApp.DocumentManager.MdiActiveDocument
            Dim db As Database = doc.Database
            Dim ed As Editor = doc.Editor
            Dim selres As PromptSelectionResult = Nothing
            Dim col As New ObservableCollection(Of ObjectId)
            Using tr As Transaction = db.TransactionManager.StartTransaction
                Try
                    selres = ed.SelectCrossingPolygon(pntCol)
                    ' A status other than OK (for example nothing found) leaves col empty.
                    If selres.Status = PromptStatus.OK AndAlso selres.Value.GetObjectIds.Count > 0 Then
                        For Each id As ObjectId In selres.Value.GetObjectIds
                            col.Add(id)
                        Next
                    End If
                Catch ex As Autodesk.AutoCAD.Runtime.Exception
                End Try
            End Using
            Return col
        Catch ex As Autodesk.AutoCAD.Runtime.Exception
        Catch ex2 As System.Exception
        End Try

    End Function
    ''' <summary>
    ''' Builds one entry per linetype in the drawing, pairing its name with the preview image of the
    ''' first DrawingLayers item that has the same LTName, or Nothing if none does. An AutoCAD
    ''' exception returns Nothing; any other exception returns the entries gathered so far.
    ''' </summary>
    Public Function SelectLineTypeFromDrawing() As ObservableCollection(Of DrawingLayerSymbols)
        Dim sourceimage As ImageSource = Nothing
        Dim doc As Document = acApp.DocumentManager.MdiActiveDocument
        Dim db As Database = doc.Database

        Dim dls_col As New ObservableCollection(Of DrawingLayerSymbols)
        Dim filter As New ObservableCollection(Of String)
        Try
            Using Tr As Transaction = db.TransactionManager.StartTransaction
                Dim ltrectable As LinetypeTable = DirectCast(Tr.GetObject(db.LinetypeTableId, OpenMode.ForRead), LinetypeTable)

                For Each ObjId As ObjectId In ltrectable
                    Dim record As LinetypeTableRecord = TryCast(Tr.GetObject(ObjId, OpenMode.ForRead, False), LinetypeTableRecord)
                    If record Is Nothing = False Then
                        Dim ltr As SymbolTableRecord = record
                        Dim dls As New DrawingLayerSymbols
                        ' ByLayer and ByBlock are pseudo-linetypes that stand for inherited
                        ' settings, so they are left out; the test ignores case.
                        If ltr.Name.ToUpper = "BYLAYER" = False And ltr.Name.ToUpper = "BYBLOCK" = False Then
                            ' filter holds the names already turned into entries, keeping one
                            ' named entry per linetype.
                            If filter.IndexOf(ltr.Name) < 0 Then
                                sourceimage = Nothing
                                ' The DrawingLayers match is exact and case-sensitive, unlike the
                                ' ByLayer/ByBlock test above.
                                For X = 0 To DrawingLayers.Count - 1
                                    If DrawingLayers(X).LTName = ltr.Name Then
                                        sourceimage = DrawingLayers(X).Image
                                        Exit For
                                    End If
                                Next
                                dls = New DrawingLayerSymbols With {.LTName = ltr.Name, .Image = sourceimage}
                                filter.Add(ltr.Name)
                            End If
                            dls_col.Add(dls)
                        End If
                    End If

                Next
                Tr.Commit()
            End Using
        Catch ex As Autodesk.AutoCAD.Runtime.Exception
            Return Nothing
        Catch ex2 As System.Exception

        End Try
        Return dls_col
    End Function
    ''' <summary>
    ''' Makes the layout named lyt current. The document lock is taken first because layout changes
    ''' need it when the call does not come from a command; on failure the transaction is aborted
    ''' and the exception swallowed.
    ''' </summary>
    Public Sub SetCurrentLayout(lyt As String)
        Dim doc As Document = acApp.DocumentManager.MdiActiveDocument
        Dim db As Database = doc.Database

        Using doc.LockDocument
            Using tr As Transaction = db.TransactionManager.StartTransaction
                Try
                    LayoutManager.Current.CurrentLayout = lyt
                    tr.Commit()
                Catch ex As Autodesk.AutoCAD.Runtime.Exception
                    tr.Abort()
                Catch ex2 As System.Exception
                    tr.Abort()
                End Try
            End Using
        End Using
    End Sub
    ''' <summary>
    ''' Sets the current layer (CLAYER) by name. An unknown name leaves the transaction uncommitted,
    ''' so the current layer stays as it was and no error is raised.
    ''' </summary>
    Public Sub SetLayerCurrent(sLayerName As String)
        Try
            Dim doc As Document = acApp.DocumentManager.MdiActiveDocument
            Dim db As Database = doc.Database
            Using trans As Transaction = db.TransactionManager.StartTransaction()
                Dim layerTbl As LayerTable = DirectCast(trans.GetObject(db.LayerTableId, OpenMode.ForRead), LayerTable)
                If layerTbl.Has(sLayerName) Then
                    db.Clayer = layerTbl(sLayerName)
                    trans.Commit()
                End If
            End Using
        Catch ex As Autodesk.AutoCAD.Runtime.Exception
        Catch ex2 As System.Exception
        End Try
    End Sub
    ''' <summary>
    ''' Attaches one string value as xdata to ent, reopening it for write by ObjectId in a new
    ''' transaction so the caller's copy of ent need not be write-open.
    ''' </summary>
    Public Sub SetXdata(ent As Entity, cat As String, value As String)
        Dim doc As Document
        Dim db As Database
        Try
            doc = acApp.DocumentManager.MdiActiveDocument
            db = doc.Database
            Using trans As Transaction = db.TransactionManager.StartTransaction()
                Dim Ent1 As DBObject
                Ent1 = CType(trans.GetObject(ent.ObjectId, OpenMode.ForWrite), DBObject)
                ' Xdata can only be stored under an application name that exists in the RegApp
                ' table, so the registration happens before XData is assigned.
                AddRegAppTableRec("SkylinePermit")
                ' Group code 1001 carries the application name (taken from cat) and 1000 the
                ' string value; assigning XData replaces any earlier xdata of that application on
                ' the object.
                Dim resBuf As ResultBuffer = New ResultBuffer(New TypedValue(1001, cat), New TypedValue(1000, value))
                Ent1.XData = resBuf
                resBuf.Dispose()
                trans.Commit()
            End Using
        Catch ex As Autodesk.AutoCAD.Runtime.Exception
        Catch ex2 As System.Exception
        End Try
    End Sub
    ''' <summary>
    ''' Shoelace-style signed area by trapezoids: each edge adds (x2 - x1) * (y2 + y1) / 2. For the
    ''' square (0,0),(1,0),(1,1),(0,1), only the edge from (1,1) to (0,1) adds anything, (0 - 1) * 2
    ''' / 2 = -1, so counterclockwise order gives a negative area and clockwise a positive one.
    ''' </summary>
    Private Function SignedPolygonArea(points() As Point2d) As Single
        ' Add the first point to the end.
        ReDim Preserve points(points.Length)
        points(points.Length - 1) = points(0)

        ' Get the areas.
        Dim area As Single = 0
        ' Runs to Length - 2 so that points(i + 1) reaches the closing copy of the first point.
        For i As Integer = 0 To points.Length - 2
            area = CSng(area + (points(i + 1).X - points(i).X) *
                (points(i + 1).Y + points(i).Y) / 2)
        Next i

        ' Return the result.
        Return area
    End Function
    ''' <summary>
    ''' True when any entity other than ent crosses ent's bounding rectangle. The rectangle is built
    ''' at Z = 0 from the extents' X and Y, so only plan position matters; an AutoCAD exception
    ''' leaves the result False.
    ''' </summary>
    Public Function DoesTextHaveInterference(ent As Entity)
        Dim doc As Document = acApp.DocumentManager.MdiActiveDocument
        Dim db As Database = doc.Database
        Dim ed As Editor = doc.Editor
        Dim Extents As Extents3d
        Dim rtrn As Boolean = True
        Dim iterations As Integer = 1
        Dim TextLength As Double = 0.0
        Dim isInterfering As Boolean = False
        Try
            Extents = ent.Bounds
            Dim pntCol As New Point3dCollection
            pntCol.Add(Extents.MinPoint)
            pntCol.Add(New Point3d(Extents.MinPoint.X, Extents.MaxPoint.Y, 0.0))
            pntCol.Add(Extents.MaxPoint)
            pntCol.Add(New Point3d(Extents.MaxPoint.X, Extents.MinPoint.Y, 0.0))
            ' SelectByCrossing can return Nothing, which is replaced by an empty collection so the
            ' loop simply does not run.
            Dim Selection As ObservableCollection(Of ObjectId) = If(AcadUtil.SelectByCrossing(pntCol), New ObservableCollection(Of ObjectId))
            For X = 0 To Selection.Count - 1
                If Selection.Count > 0 Then
                    ' ent itself always lies in its own box, so only a different id counts as
                    ' interference; a selection holding just ent gives False.
                    If Selection(X) <> ent.ObjectId Then
                        isInterfering = True
                        Exit For
                    Else
                        isInterfering = False
                    End If
                End If
            Next
        Catch ex As Autodesk.AutoCAD.Runtime.Exception
        End Try
        Return isInterfering
    End Function
    ''' <summary>
    ''' Repeatedly moves ent by (xdist, ydist) until its bounding rectangle is free of other
    ''' entities, or, with ignoreBockreference, touched only by block references that pass the ply
    ''' distance test. The return is xdist if at least one move happened and 0.0 if none did or an
    ''' exception occurred; it is not a total, so with xdist = 2 three moves still return 2.
    ''' </summary>
    Public Function TextInterference(ent As Entity, xdist As Double, ydist As Double, abovelinedist As Double, Optional ignoreBockreference As Boolean = True, Optional ply As Entity = Nothing) As Double
        Try
            Dim rtrn As Double = 0.0
            Dim doc As Document = acApp.DocumentManager.MdiActiveDocument
            Dim db As Database = doc.Database
            Dim ed As Editor = doc.Editor
            Dim Extents As Extents3d
            Dim NotReady As Boolean = True
            Dim iterations As Integer = 1
            Dim TextLength As Double = 0.0
            Dim isInterfering As Boolean = False
            Dim accumlateThelength As Double = 0.0
            ' Extents is refreshed after every move, so each pass tests the entity's new position.
            Extents = ent.Bounds
            Dim mtx As Autodesk.AutoCAD.Geometry.Matrix3d
            While NotReady
                accumlateThelength += xdist
                Dim pntCol As New Point3dCollection
                pntCol.Add(Extents.MinPoint)
                pntCol.Add(New Point3d(Extents.MinPoint.X, Extents.MaxPoint.Y, 0.0))
                pntCol.Add(Extents.MaxPoint)
                pntCol.Add(New Point3d(Extents.MaxPoint.X, Extents.MinPoint.Y, 0.0))
                Dim Selection As ObservableCollection(Of ObjectId) = If(AcadUtil.SelectByCrossing(pntCol), New ObservableCollection(Of ObjectId))
                Dim bfound As Boolean = False
                For X = 0 To Selection.Count - 1
                    ' With two or more hits, every id other than ent decides the pass: a non-block
                    ' hit, or any hit when blocks are not ignored, means ent must move again.
                    If Selection.Count > 1 Then
                        If Selection(X) <> ent.ObjectId Then
                            Dim typeofobject As System.Type = GetObjectbyID(Selection(X)).GetType
                            If ignoreBockreference Then
                                'check to see if the interferance is a block
                                If typeofobject.Name <> "BlockReference" Then
                                    bfound = False
                                    Exit For
                                Else
                                    'make a check here to see if the distance from the line to the text is greater than the comparison
                                    If AcadUtil.ComparePointToEntity(ply, GetObjectbyID(Selection(X)).Bounds.Value.MinPoint) > AcadUtil.ComparePointToEntity(ply, GetObjectbyID(Selection(X)).Bounds.Value.MaxPoint) Then
                                        bfound = False
                                        Exit For
                                    End If
                                    bfound = True
                                End If
                            Else
                                bfound = False
                                Exit For
                            End If
                        End If
                    Else
                        ' With a single hit, the box is clear only if that hit is ent itself.
                        If Selection(X) = ent.ObjectId Then
                            bfound = True
                        End If
                    End If
                Next
                ' An empty selection stops the loop as well, since there is then nothing to move
                ' away from.
                If Selection.Count > 0 And bfound = False Then
                    Using trans As Transaction = db.TransactionManager.StartTransaction
                        Try
                            Dim bt As BlockTable
                            bt = trans.GetObject(db.BlockTableId, OpenMode.ForRead)
                            Dim ms As BlockTableRecord
                            ms = trans.GetObject(bt(BlockTableRecord.ModelSpace), OpenMode.ForWrite)
                            Dim centerPoint As Point3d = New Point3d(0, 0, 0)
                            Dim pointTo As Point3d = New Point3d(xdist, ydist, 0)
                            Dim vect As Autodesk.AutoCAD.Geometry.Vector3d
                            vect = centerPoint.GetVectorTo(pointTo)
                            rtrn = vect.X

                            Dim ent2 As Entity = trans.GetObject(ent.ObjectId, OpenMode.ForRead)
                            ' The entity is opened for read and upgraded only for the
                            ' displacement, then downgraded before the commit.
                            ent2.UpgradeOpen()
                            ent2.TransformBy(Matrix3d.Displacement(vect))
                            ent2.DowngradeOpen()

                            trans.Commit()
                            ' The new bounds are read back after the commit so the next crossing
                            ' selection uses the moved position.
                            Extents = GetObjectbyID(ent.ObjectId).Bounds
                        Catch ex As Autodesk.AutoCAD.Runtime.Exception
                            Return 0.0
                        Catch ex2 As System.Exception
                            Return 0.0
                        End Try
                    End Using
                Else
                    bfound = False
                    NotReady = False
                End If
            End While
            Return rtrn
        Catch ex As Autodesk.AutoCAD.Runtime.Exception
            Return 0.0
        Catch ex As System.Exception
            Return 0.0
        End Try
    End Function

    ''' <summary>
    ''' Distance from pt to the nearest point of the curve ent.
    ''' </summary>
    Public Function ComparePointToEntity(ent As Entity, pt As Point3d) As Double
        ' Casts ent to Curve, so a non-curve entity throws; extend False keeps the closest point
        ' on the curve itself rather than on its extension.
        Return DirectCast(ent, Curve).GetClosestPointTo(pt, False).DistanceTo(pt)
    End Function

End Module
