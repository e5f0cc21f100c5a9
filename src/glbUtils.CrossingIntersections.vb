' Provides AutoCAD helpers for an alignment polyline and the entities that cross it. They turn a
' crossing entity into a lightweight polyline, collect the points where it meets the alignment,
' and find the PI segment that holds a crossing by comparing distances along the polyline. COM
' entities are matched to managed ObjectIds by parsing their hexadecimal handle strings.
' getPIindex reads the class-level alignPTs array and writes the class-level ptStation, so
' alignPTs must be filled before it is called. Each method opens its own transaction on the active
' document's database.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.ApplicationServices.Core
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Interop.Common

Partial Public Class glbUtils


    ''' <summary>
    ''' Opens the polyline by its ObjectId for write and erases it unless it is already erased.
    ''' poly2d must be database-resident, such as the polyline that the 3D polyline branch of
    ''' ConvertXingLayertoPolyline appends to model space. TryCast turns an object of another type
    ''' into Nothing rather than an exception.
    ''' </summary>
    Public Sub ErasePolyline(poly2d As Polyline)
        Dim doc As Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        Dim acCurDb As Database = doc.Database
        Dim ed As Editor = doc.Editor

        ' Start a transaction
        Using trans As Transaction = acCurDb.TransactionManager.StartTransaction
            ' Find the existing polyline in the drawing
            Dim poly As Polyline = TryCast(trans.GetObject(poly2d.Id, OpenMode.ForWrite), Polyline)

            ' If its not nothing and not erased
            If Not poly Is Nothing Then
                If Not poly.IsErased Then
                    poly.Erase(True)
                End If
            End If

            ' The commit is reached even when nothing was erased; a transaction that changed
            ' nothing leaves the drawing as it was.
            trans.Commit()
        End Using
    End Sub
    ''' <summary>
    ''' Lists each entity of the current space that lies on layerName, writing its handle, type and
    ''' layer to the command line. It works in two passes: one read-only transaction collects the
    ''' ObjectIds, then each id gets its own short transaction, so one bad entity only skips itself.
    ''' </summary>
    Public Sub ProcessReuiredLayer(ByVal layerName As String)
        Dim doc As Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        Dim acCurDb As Database = doc.Database
        Dim ed As Editor = doc.Editor

        ' Carries ids from the read pass to the per-entity pass; it stays empty when collection
        ' fails part-way before any match.
        Dim idsToModify As New List(Of ObjectId)()

        ' --- READ PASS ---
        ' We only read entity IDs here.
        Using trans As Transaction = acCurDb.TransactionManager.StartTransaction()
            Try

                ' Look up the layer table record by name
                Dim acLyrTbl As LayerTable = trans.GetObject(acCurDb.LayerTableId, OpenMode.ForRead)
                If Not acLyrTbl.Has(layerName) Then
                    ed.WriteMessage(vbLf & "Layer '" & layerName & "' not found.")
                    ' Returning inside the Using disposes the transaction without Commit, which
                    ' aborts it; nothing was opened for write, so the drawing is unchanged and the
                    ' second pass never runs.
                    Return
                End If

                ' Open Model Space (or Paper Space) as readable
                Dim modelSpace As BlockTableRecord =
                                trans.GetObject(acCurDb.CurrentSpaceId, OpenMode.ForRead)

                ' CurrentSpaceId is model space or the active paper layout, so only entities of
                ' the space in use are scanned; enumerating the record yields their ObjectIds.
                For Each entId As ObjectId In modelSpace
                    ' 1a) Validate each ObjectId first 
                    If Not entId.IsValid OrElse entId.IsNull Then
                        Continue For
                    End If

                    ' 1b) Try opening the object for read (inside nested Try/Catch)
                    Dim ent As Entity = Nothing
                    Try
                        ' With openErased False, an erased object throws instead of opening, and
                        ' the Catch below skips it.
                        ent = TryCast(trans.GetObject(entId, OpenMode.ForRead, False), Entity)
                    Catch ex As System.Exception
                        Continue For
                    End Try

                    If ent Is Nothing Then Continue For
                    ' Plain string equality with the stored layer name; under the default Option
                    ' Compare Binary a layerName differing only in case matches no entity.
                    If ent.Layer = layerName Then
                        idsToModify.Add(entId)
                    End If
                Next
                ' The ids collected here stay usable after this read-only transaction ends.
                trans.Commit()
            Catch ex As System.InvalidOperationException
                ed.WriteMessage(vbLf & "Error collecting entities.")
            End Try
        End Using

        ' --- PROCESS EACH ENTITY ID IN SMALL TRANSACTIONS
        For Each marker As ObjectId In idsToModify
            ' A fresh transaction per id lets a failure on one entity be caught and reported
            ' without ending the loop.
            Using trans As Transaction = acCurDb.TransactionManager.StartTransaction()
                Try
                    ' openErased True here, so an entity erased between the two passes still opens
                    ' instead of throwing.
                    Dim ent As Entity = TryCast(trans.GetObject(marker, OpenMode.ForRead, True), Entity)
                    ' Continue For leaves the Using block, which disposes and so aborts this
                    ' transaction before the next id.
                    If ent Is Nothing Then Continue For

                    ' If you want to do a read/clone:
                    Dim safeCopy = TryCast(ent.Clone(), Entity)
                    ' The clone is an in-memory copy outside the database that nothing else owns,
                    ' so it is disposed right after printing.
                    If safeCopy IsNot Nothing Then
                        ' Safely do whatever read-only inspection you need
                        SafeProcessEntity(safeCopy, ed)
                        safeCopy.Dispose()
                    End If

                    trans.Commit()
                    ' KeepAlive keeps trans referenced up to this point, so the garbage collector
                    ' cannot reclaim it before Commit has returned.
                    System.GC.KeepAlive(trans)
                Catch
                    ' Any exception for this id lands here; the id is written through ObjectId's
                    ' string form.
                    ed.WriteMessage(vbLf & String.Format("Skipped invalid entity {0}.", marker))
                End Try
            End Using
        Next

    End Sub
    ''' <summary>
    ''' Writes one line with handle, runtime type name and layer; it only reads properties, so it
    ''' works on the detached clone passed in by ProcessReuiredLayer.
    ''' </summary>
    Private Sub SafeProcessEntity(ByVal ent As Entity, ByVal ed As Editor)
        ' Example printing (read-only):
        ed.WriteMessage(vbLf & String.Format("Entity {0} of type {1} in layer {2}",
                    ent.Handle, ent.[GetType]().Name, ent.Layer))

    End Sub

    ''' <summary>
    ''' Returns the index of the PI that starts the alignment segment holding the crossing point.
    ''' The alignment is the managed polyline behind obj's handle, and the PIs are the columns of
    ''' alignPTs, with X in row 0 and Y in row 1. The crossing and each PI are projected onto the
    ''' polyline and compared by distance from its start. For example, with PI stations 0, 50 and
    ''' 120 and a crossing at 80, columns 0 and 1 lie before it, column 2 sets index to 2, and the
    ''' result is 1.
    ''' </summary>
    Public Function getPIindex(obj As AcadLWPolyline, ByVal pointCrossing As Point3d) As Integer
        Dim doc As Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        Dim db As Database = doc.Database

        Dim ed As Editor = doc.Editor
        Dim ptGetAlignmntNearestPt As Point3d
        Dim paramPIstationFirst As Double
        Dim index As Integer
        ' Start a transaction
        Dim db_Trans As Transaction = db.TransactionManager.StartTransaction
        Try
            Dim polyGraph As Polyline
            Dim i As Long

            Dim ptX As Double
            Dim ptY As Double

            Dim pidist As Double
            Dim PiPtLocation As Integer

            Dim parami As Double

            ' obj.Handle is the COM entity's handle as hex text; parsed base 16 into a Handle,
            ' GetObjectId with createIfNotFound False gives the managed ObjectId of the same
            ' drawing object.
            Dim Ids As Long = Convert.ToInt64(obj.Handle, 16)
            Dim objId3 As New Handle(Ids)
            Dim polyGraphId As ObjectId = db.GetObjectId(False, objId3, 0)
            Using db_Trans

                polyGraph = CType(db_Trans.GetObject(polyGraphId, OpenMode.ForRead), Autodesk.AutoCAD.DatabaseServices.Polyline)

                ptGetAlignmntNearestPt = polyGraph.GetClosestPointTo(pointCrossing, False)
                ' ptStation is a class-level field, so the crossing's station stays available to
                ' other members after this returns.
                ptStation = polyGraph.GetDistAtPoint(ptGetAlignmntNearestPt)

                ' UBound over dimension 2 gives the last PI column; with a single PI (i = 0) the
                ' loop is skipped and the result is -1.
                i = UBound(alignPTs, 2)
                pidist = ptStation

                'find the two PIs between which intersect point lies
                If i > 0 Then
                    For lstart = 0 To i
                        ptX = alignPTs(0, lstart)
                        ptY = alignPTs(1, lstart)
                        ' parami is never assigned, so each PI point has Z 0; GetClosestPointTo
                        ' still projects it onto the polyline.
                        Dim ptPI As New Point3d(ptX, ptY, parami)

                        ptGetAlignmntNearestPt = polyGraph.GetClosestPointTo(ptPI, False)
                        paramPIstationFirst = polyGraph.GetDistAtPoint(ptGetAlignmntNearestPt)
                        ' PIs before the crossing only update PiPtLocation, which does not feed
                        ' the result.
                        If paramPIstationFirst < pidist Then
                            PiPtLocation = lstart

                        Else
                            ' A PI at or past the crossing; column 0 alone does not stop the
                            ' search, so when the first PI is already past the crossing, the next
                            ' PI at or past it sets index and the result is 0.
                            index = lstart
                            If index > 0 Then

                                Exit For
                            End If
                        End If
                    Next
                End If

                ' Abort ends the transaction without committing; nothing was opened for write.
                db_Trans.Abort()
            End Using

            ' index stays 0 when every PI lies before the crossing, or when only column 0 is at or
            ' past it; both give -1, the same value as the error return.
            Return index - 1
        Catch ex As System.Exception
            ' After the message the function returns -1. A failure then looks like "no segment
            ' found".
            If Not db_Trans.IsDisposed Then db_Trans.Dispose()
            MsgBox(ex.Message)
            Return -1
        End Try
    End Function
    ''' <summary>
    ''' Resolves elem and tempobj from their COM handles, returns tempobj's managed polyline through
    ''' poly, and adds to points each place where it meets elem. Intersect.OnBothOperands keeps only
    ''' points lying on both curves as drawn, with neither extended. The branch is chosen from
    ''' elem's EntityName so that elem is opened as its own managed type. points is added to rather
    ''' than replaced, so a caller reusing one collection gathers points from several calls.
    ''' </summary>
    Public Sub findIntersectPoints(elem As AcadEntity, tempobj As AcadLWPolyline, ByRef poly As Polyline, ByRef points As Point3dCollection)

        Dim doc As Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        Dim db As Database = doc.Database
        Dim ed As Editor = doc.Editor

        Dim Idso As Long = Convert.ToInt64(elem.Handle, 16)
        Dim objIDS As New Handle(Idso)
        Dim objIdelem As ObjectId = db.GetObjectId(False, objIDS, 0)

        Dim Ids As Long = Convert.ToInt64(tempobj.Handle, 16)
        Dim objId3 As New Handle(Ids)
        Dim newAlignmentId As ObjectId = db.GetObjectId(False, objId3, 0)

        Try

            ' The plane through the current UCS origin, normal to the UCS Z axis, is the
            ' projection plane handed to IntersectWith; the curves are intersected as projected
            ' onto it.
            Dim ucsPlane As New Plane(ed.CurrentUserCoordinateSystem.CoordinateSystem3d.Origin,
                                   ed.CurrentUserCoordinateSystem.CoordinateSystem3d.Zaxis)
            Using tr1 As Transaction = db.TransactionManager.StartTransaction()

                'opening each element and finding the intersection points with the Main alignment and the main alignment pi points lying on opposite side of crossing
                Try

                    ' poly is the caller's ByRef variable; it receives the object as opened in
                    ' tr1, whose Using block ends at the end of this method.
                    poly = CType(tr1.GetObject(newAlignmentId, OpenMode.ForRead),
                                  Polyline)
                    If poly Is Nothing Then
                        Throw New System.Exception("obj is Nothing before use")

                    ElseIf poly.IsDisposed Then
                        Throw New System.Exception("obj is disposed before use")
                    End If
                    ' StrComp with CompareMethod.Text ignores case, so the "AcDbspline" test below
                    ' still matches a spline's EntityName.
                    If StrComp(elem.EntityName, "AcDbLine", CompareMethod.Text) = 0 Then
                        Dim lineAcad As Autodesk.AutoCAD.DatabaseServices.Line

                        lineAcad = CType(tr1.GetObject(objIdelem,
                                            OpenMode.ForRead),
                                            Autodesk.AutoCAD.DatabaseServices.Line)

                        ' Find intersection points of polyline2 and the line.
                        poly.IntersectWith(lineAcad, Intersect.OnBothOperands,
                                           ucsPlane,
                                           points, IntPtr.Zero, IntPtr.Zero)


                    ElseIf StrComp(elem.EntityName, "AcDbArc", CompareMethod.Text) = 0 Then
                        Dim arcAcad As Autodesk.AutoCAD.DatabaseServices.Arc
                        arcAcad = CType(tr1.GetObject(objIdelem, OpenMode.ForRead),
                                         Autodesk.AutoCAD.DatabaseServices.Arc)

                        ' Find intersection points of polyline2 and my Arc.
                        poly.IntersectWith(arcAcad, Intersect.OnBothOperands,
                                           ucsPlane, points, IntPtr.Zero, IntPtr.Zero)

                    ElseIf StrComp(elem.EntityName, "AcDbspline", CompareMethod.Text) = 0 Then
                        Dim splineAcad As Autodesk.AutoCAD.DatabaseServices.Spline
                        splineAcad = CType(tr1.GetObject(objIdelem, OpenMode.ForRead),
                                          Autodesk.AutoCAD.DatabaseServices.Spline)

                        poly.IntersectWith(splineAcad, Intersect.OnBothOperands,
                                           ucsPlane, points, IntPtr.Zero, IntPtr.Zero)

                    ElseIf StrComp(elem.EntityName, "AcDb3dPolyline", CompareMethod.Text) = 0 Then
                        Dim poly3dAcad As Autodesk.AutoCAD.DatabaseServices.Polyline3d
                        poly3dAcad = CType(tr1.GetObject(objIdelem, OpenMode.ForRead), Autodesk.AutoCAD.DatabaseServices.Polyline3d)

                        ' Find intersection points of polyline2 and the 3D polyline.
                        poly.IntersectWith(poly3dAcad, Intersect.OnBothOperands,
                                           ucsPlane, points, IntPtr.Zero, IntPtr.Zero)

                    ElseIf StrComp(elem.EntityName, "AcDb2dPolyline", CompareMethod.Text) = 0 Then
                        Dim poly2dAcad As Polyline2d
                        poly2dAcad = CType(tr1.GetObject(objIdelem, OpenMode.ForRead), Polyline2d)

                        ' Find intersection points of polyline2 and the 2D polyline.
                        poly.IntersectWith(poly2dAcad, Intersect.OnBothOperands,
                                           ucsPlane, points, IntPtr.Zero, IntPtr.Zero)

                    Else
                        ' Every other entity type is cast to Polyline; a type that is not one
                        ' makes CType throw, the inner message box shows it, and points gains
                        ' nothing.
                        Dim polyAcad As Polyline
                        polyAcad = CType(tr1.GetObject(objIdelem, OpenMode.ForRead), Polyline)

                        ' Find intersection points of polyline2 and the polyline.
                        poly.IntersectWith(polyAcad, Intersect.OnBothOperands,
                                           ucsPlane, points, IntPtr.Zero, IntPtr.Zero)
                    End If

                    ' Committing ends the read-only transaction.
                    tr1.Commit()

                Catch ex As System.Exception
                    MsgBox(ex.Message)

                End Try
            End Using

        Catch ex As System.Exception
            ' The outer handler covers the UCS plane and transaction start, which sit outside the
            ' inner Try.
            MsgBox(ex.Message)

        End Try

    End Sub
    ''' <summary>
    ''' Turns the crossing entity into a lightweight polyline in poly, and sets bClosed to True when
    ''' the source is closed. bClosed is never set to False here, so its incoming value carries over
    ''' for open sources. The line and default branches replace poly with a new object. The arc,
    ''' spline, 2D and 3D polyline branches add vertices into the poly the caller passes, so for
    ''' them poly must already exist, and for a 3D polyline it must not yet belong to a database.
    ''' </summary>
    Public Sub ConvertXingLayertoPolyline(elem As AcadEntity, ByRef poly As Polyline, ByRef bClosed As Boolean)
        Try
            Dim doc As Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
            Dim db As Database = doc.Database
            Dim ed As Editor = doc.Editor
            Dim objIdelem As ObjectId

            Dim Idso As Long = Convert.ToInt64(elem.Handle, 16)
            Dim objIDS As New Handle(Idso)
            objIdelem = db.GetObjectId(False, objIDS, 0)

            'Open database
            Using trxTransaction As Transaction = db.TransactionManager.StartTransaction()
                ' Model space is opened for write in every branch, but only the 3D polyline branch
                ' appends to it.
                Dim bt As BlockTable = trxTransaction.GetObject(db.BlockTableId,
                                                            OpenMode.ForRead),
                btr As BlockTableRecord = trxTransaction.GetObject(bt(BlockTableRecord.ModelSpace),
                                                               OpenMode.ForWrite)

                If StrComp(elem.EntityName, "AcDbLine", CompareMethod.Text) = 0 Then
                    Dim lineAcad As Autodesk.AutoCAD.DatabaseServices.Line

                    lineAcad = CType(trxTransaction.GetObject(objIdelem, OpenMode.ForWrite), Autodesk.AutoCAD.DatabaseServices.Line)
                    If lineAcad.Closed Then
                        bClosed = True
                    End If


                    Dim newPolyline As Polyline = New Polyline

                    ' Only X and Y of the endpoints are kept, with zero bulge and widths, so the
                    ' result is a straight two-vertex polyline.
                    newPolyline.AddVertexAt(0, New Point2d(lineAcad.StartPoint.X, lineAcad.StartPoint.Y), 0, 0, 0)
                    newPolyline.AddVertexAt(1, New Point2d(lineAcad.EndPoint.X, lineAcad.EndPoint.Y), 0, 0, 0)

                    poly = newPolyline

                ElseIf StrComp(elem.EntityName, "AcDbArc", CompareMethod.Text) = 0 Then
                    Dim arcAcad As Autodesk.AutoCAD.DatabaseServices.Arc
                    Dim acadLW As Polyline
                    Dim maxPts As Integer
                    Dim ptPolyline As Point2d
                    arcAcad = CType(trxTransaction.GetObject(objIdelem, OpenMode.ForWrite),
                                     Autodesk.AutoCAD.DatabaseServices.Arc)
                    If arcAcad.Closed Then
                        bClosed = True
                    End If
                    ' AcadUtil.ConvertToLwPolyline works from the arc's ObjectId; only vertex
                    ' positions are copied below with bulge 0, so any arc span between copied
                    ' vertices becomes a straight segment in poly.
                    acadLW = AcadUtil.ConvertToLwPolyline(arcAcad.ObjectId)
                    maxPts = acadLW.NumberOfVertices
                    For i As Integer = 0 To maxPts - 1
                        ptPolyline = acadLW.GetPoint2dAt(i)

                        ' Inserting at index i, counting from 0, places these vertices ahead of
                        ' any that poly already holds, so poly should start empty.
                        poly.AddVertexAt(i, ptPolyline, 0, 0, 0)
                    Next

                ElseIf StrComp(elem.EntityName, "AcDbspline", CompareMethod.Text) = 0 Then
                    Dim splineAcad As Autodesk.AutoCAD.DatabaseServices.Spline
                    Dim acadLW As Polyline
                    Dim maxPts As Integer
                    Dim ptPolyline As Point2d
                    splineAcad = CType(trxTransaction.GetObject(objIdelem, OpenMode.ForWrite),
                                      Autodesk.AutoCAD.DatabaseServices.Spline)
                    If splineAcad.Closed Then
                        bClosed = True
                    End If

                    ' Same conversion as the arc branch: positions only, with bulges dropped.
                    acadLW = AcadUtil.ConvertToLwPolyline(splineAcad.ObjectId)
                    maxPts = acadLW.NumberOfVertices
                    For i As Integer = 0 To maxPts - 1
                        ptPolyline = acadLW.GetPoint2dAt(i)
                        poly.AddVertexAt(i, ptPolyline, 0, 0, 0)
                    Next

                ElseIf StrComp(elem.EntityName, "AcDb3dPolyline", CompareMethod.Text) = 0 Then
                    Dim poly3dAcad As Autodesk.AutoCAD.DatabaseServices.Polyline3d
                    Dim ptList As New List(Of Point2d)
                    poly3dAcad = CType(trxTransaction.GetObject(objIdelem, OpenMode.ForWrite), Autodesk.AutoCAD.DatabaseServices.Polyline3d)
                    If poly3dAcad.Closed Then
                        bClosed = True
                    End If

                    ' Enumerating a Polyline3d yields the ObjectIds of its vertices, each opened
                    ' read-only for its position.
                    For Each vId In poly3dAcad
                        Dim idVertex As ObjectId = vId
                        Dim vertex3d As PolylineVertex3d = trxTransaction.GetObject(idVertex, OpenMode.ForRead)
                        ' Only X and Y are kept, so elevation is dropped.
                        ptList.Add(New Point2d(vertex3d.Position.X, vertex3d.Position.Y))
                    Next

                    ' poly is appended to model space and registered with the transaction before
                    ' its vertices are added, so after Commit this converted polyline stays in the
                    ' drawing.
                    btr.AppendEntity(poly)
                    trxTransaction.AddNewlyCreatedDBObject(poly, True)
                    ' Reopening by the new ObjectId for write gives the database-resident object,
                    ' so the vertices added next are saved with the commit.
                    poly = trxTransaction.GetObject(poly.ObjectId, OpenMode.ForWrite)

                    For j = 0 To ptList.Count - 1
                        poly.AddVertexAt(j, ptList(j), 0, 0, 0)
                    Next
                ElseIf StrComp(elem.EntityName, "AcDb2dPolyline", CompareMethod.Text) = 0 Then
                    Dim poly2dAcad As Polyline2d
                    poly2dAcad = CType(trxTransaction.GetObject(objIdelem, OpenMode.ForRead), Polyline2d)
                    If poly2dAcad.Closed Then
                        bClosed = True
                    End If

                    Dim counter As Integer = 0
                    ' Enumerating a Polyline2d yields vertex ObjectIds; counter supplies the
                    ' insertion index in source order.
                    For Each vert In poly2dAcad

                        Dim dbObj As ObjectId = vert
                        Dim pVert As Vertex2d = DirectCast(trxTransaction.GetObject(dbObj, OpenMode.ForRead), Vertex2d)
                        ' The vertex bulge is kept, so arc segments in the source polyline stay
                        ' arcs.
                        poly.AddVertexAt(counter, New Point2d(pVert.Position.X, pVert.Position.Y), pVert.Bulge, 0, 0)
                        counter += 1
                    Next


                Else
                    Dim plineAcad As Polyline
                    ' Opened read-only, since only Closed and Clone are used.
                    plineAcad = CType(trxTransaction.GetObject(objIdelem, OpenMode.ForRead), Polyline)
                    If plineAcad.Closed Then
                        bClosed = True
                    End If
                    ' poly is replaced by a copy outside the database, as in the line branch, so the
                    ' caller's ErasePolyline does not erase the drawing's own polyline.
                    poly = CType(plineAcad.Clone(), Polyline)

                End If
                ' The single commit at the end; an exception in any branch skips it, so a polyline
                ' appended by the 3D branch is then discarded with the aborted transaction.
                trxTransaction.Commit()

            End Using

        Catch ex As System.Exception
            ' Any failure is shown in a message box, and poly and bClosed keep whatever was set
            ' before it.
            MsgBox(ex.Message)

        End Try

    End Sub

End Class
