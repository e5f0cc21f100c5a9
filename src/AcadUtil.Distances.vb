' Helpers for the active AutoCAD drawing: deleting a layout by name, checking whether a block
' exists, counting and listing layers, and measuring distances. Distances are either straight
' (between two points, or between two points picked by the user) or measured along a polyline.
' GetDistanceAtPoint2D and GetDistanceAtPoint both hand off to GetDistanceFromNearestPoint, which
' builds a Polyline3d in model space from supplied points when no polyline is given. Each database
' routine opens its own transaction, and several also lock the active document. Errors are mostly
' swallowed and come back as False, 0 or a partial result. Option Strict Off lets GetObject
' results be assigned to typed variables without casts.
Option Strict Off
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Application = Autodesk.AutoCAD.ApplicationServices.Core.Application

Partial Public Module AcadUtil

#Region "Autocad-Related Utilities"

    ''' <summary>
    ''' Deletes the first layout whose name matches lytname ignoring case, after erasing its
    ''' viewports. It returns True only when at least one viewport erase succeeded, so no match, a
    ''' layout with no viewports, or any exception yields False.
    ''' </summary>
    Public Function DeleteLayout(lytname As String) As Boolean

        Try

            Dim delOK As Boolean = False

            ' Create a local instance of the AutoCAD editor
            Dim oDoc As Document = Application.DocumentManager.MdiActiveDocument
            Dim oEditor As Editor = oDoc.Editor
            Dim oDb As Database = oEditor.Document.Database
            Dim oLockDoc As Document = Application.DocumentManager.MdiActiveDocument

            ' Start a transaction
            Using oTr As Transaction = oDb.TransactionManager.StartTransaction()
                ' Declared outside the Try so the Finally block can dispose it even when
                ' LockDocument or a later step fails.
                Dim oLock As DocumentLock = Nothing
                Try
                    oLock = oLockDoc.LockDocument()
                    'Access the Layout Manager
                    Dim oLytMgr As LayoutManager = LayoutManager.Current

                    'List of layout names in the drawing
                    Dim lstLayouts As New ArrayList

                    Dim oLytDict As DBDictionary
                    oLytDict = CType(oTr.GetObject(oDb.LayoutDictionaryId,
                                                   OpenMode.ForRead),
                                                   DBDictionary)

                    'Collect the names of all layouts
                    Dim oDE As DBDictionaryEntry
                    ' Every layout name is collected first and matched in a second pass, so
                    ' nothing is erased while the dictionary is being enumerated.
                    For Each oDE In oLytDict
                        lstLayouts.Add(CType(oTr.GetObject(oDE.Value,
                                                           OpenMode.ForRead),
                                             Layout).LayoutName)
                    Next

                    Dim x As Integer
                    For x = 0 To lstLayouts.Count - 1
                        ' Both sides are upper-cased, so "Layout1" matches "LAYOUT1".
                        If lstLayouts.Item(x).ToString.ToUpper = lytname.ToString.ToUpper Then
                            Try
                                Dim oLyt As Layout
                                ' The layout is found through the layout manager by its stored
                                ' name and opened for write so that its viewports can be reached.
                                oLyt = CType(oTr.GetObject(oLytMgr.GetLayoutId(lstLayouts.Item(x)),
                                               OpenMode.ForWrite),
                                           Layout)
                                Dim oVps As ObjectIdCollection = oLyt.GetViewports

                                For Each oVp As ObjectId In oVps
                                    ' A failed erase of one viewport is ignored and the loop moves
                                    ' on; delOK becomes True after any successful erase.
                                    Try
                                        Dim vp As Viewport = oTr.GetObject(oVp, OpenMode.ForWrite)
                                        vp.Erase()
                                        delOK = True
                                    Catch ex As Autodesk.AutoCAD.Runtime.Exception

                                    End Try
                                Next
                                ' If this deletion throws, Exit For is skipped and the search
                                ' continues; on success the loop ends at the first match.
                                oLytMgr.DeleteLayout(oLyt.LayoutName)
                                Exit For
                            Catch ex As Autodesk.AutoCAD.Runtime.Exception

                            End Try
                        End If
                        ' DoEvents lets pending Windows messages run between entries.
                        System.Windows.Forms.Application.DoEvents()
                    Next

                    'Commit the changes and dispose of the transaction
                    oTr.Commit()

                Catch ex As Autodesk.AutoCAD.Runtime.Exception
                Finally
                    ' Restores the lock mode and releases the lock whether or not Commit was
                    ' reached; when an AutoCAD exception skips Commit, disposing the transaction
                    ' rolls back the viewport erasures.
                    oLockDoc.LockMode(False)
                    If oLock IsNot Nothing Then oLock.Dispose()
                End Try

            End Using

            System.Windows.Forms.Application.DoEvents()

            Return delOK

        Catch ex As Autodesk.AutoCAD.Runtime.Exception
            Return False
        Catch ex As System.Exception
            Return False
        End Try

    End Function

    ''' <summary>
    ''' Reports whether any block table record has a name equal to blockname ignoring case. Every
    ''' record is scanned, so layout blocks such as *Model_Space match too. Any exception returns
    ''' False.
    ''' </summary>
    Public Function doesBlockExist(blockname As String) As Boolean
        Dim found As Boolean = False
        Try
            ' The database comes from HostApplicationServices, while the lock is taken on the
            ' active document.
            Dim oDb As Database = HostApplicationServices.WorkingDatabase
            Dim oLockDoc As Document = Application.DocumentManager.MdiActiveDocument

            ' Start a transaction
            Using oTr As Transaction = oDb.TransactionManager.StartTransaction()
                Dim oLock As DocumentLock = Nothing
                Try
                    oLock = oLockDoc.LockDocument()
                    Dim bt As BlockTable = oTr.GetObject(oDb.BlockTableId, OpenMode.ForRead)
                    Dim btr As BlockTableRecord

                    ' Each record is opened read-only just to read its name, and the scan stops at
                    ' the first match.
                    For Each id As ObjectId In bt
                        btr = oTr.GetObject(id, OpenMode.ForRead)
                        If btr.Name.ToUpper = blockname.ToUpper Then
                            found = True
                            Exit For
                        End If
                    Next
                    'Commit the changes and dispose of the transaction
                    oTr.Commit()
                Catch ex As Autodesk.AutoCAD.Runtime.Exception
                    ' Abort discards the read-only transaction before returning False; the Finally
                    ' block still unlocks.
                    oTr.Abort()
                    Return False
                Catch ex As System.Exception
                    oTr.Abort()
                    Return False
                Finally
                    oLockDoc.LockMode(False)
                    If oLock IsNot Nothing Then oLock.Dispose()
                End Try
            End Using

        Catch ex As Autodesk.AutoCAD.Runtime.Exception
            Return False
        Catch ex As System.Exception
            Return False
        End Try

        Return found
    End Function


    ''' <summary>
    ''' Euclidean distance in the XY plane; Abs has no effect because each difference is squared.
    ''' Example: (1,2) and (4,6) give sqrt(9+16) = 5.
    ''' </summary>
    Public Function GetDistanceBetweenTwoPoints(pt1 As Point2d, pt2 As Point2d) As Double

        Try
            Return Math.Sqrt(Math.Pow(Math.Abs(pt2.X - pt1.X), 2) + Math.Pow(Math.Abs(pt2.Y - pt1.Y), 2))
        Catch ex As Autodesk.AutoCAD.Runtime.Exception
            Return 0.0
        Catch ex As System.Exception
            Return 0.0
        End Try
    End Function

    ''' <summary>
    ''' Uses the editor's GetDistance prompt, where the user picks two points, and shows the value
    ''' in an alert; a cancelled or failed prompt shows nothing.
    ''' </summary>
    Public Sub GetSelectedDistanceBetweenTwoPoints()
        Try
            Dim oDoc As Document = Application.DocumentManager.MdiActiveDocument
            Dim pneDistance As PromptDoubleResult = oDoc.Editor.GetDistance("" & vbLf & "Pick two points: ")
            If pneDistance.Status = PromptStatus.OK Then Application.ShowAlertDialog(vbLf & "Distance between points: " & pneDistance.Value.ToString())
        Catch ex As Autodesk.AutoCAD.Runtime.Exception

        Catch ex As System.Exception

        End Try
    End Sub

    ''' <summary>
    ''' Copies the vertices of the lightweight polyline at Z=0 and lets GetDistanceFromNearestPoint
    ''' build a 3D polyline from them and measure along it. Bulges are not copied, so arc segments
    ''' are measured as straight lines. On an exception the function falls through and returns 0.
    ''' </summary>
    Public Function GetDistanceAtPoint2D(pt As Point2d, ent As Polyline) As Double
        Try

            Dim pnts As New Point3dCollection
            Dim pt2d As Point2d
            Dim i As Integer = 0
            For i = 0 To ent.NumberOfVertices - 1
                pt2d = ent.GetPoint2dAt(i)
                pnts.Add(New Point3d(pt2d.X, pt2d.Y, 0))
            Next
            Return GetDistanceFromNearestPoint(New Point3d(pt.X, pt.Y, 0), pnts)

        Catch ex As Autodesk.AutoCAD.Runtime.Exception

        Catch ex As System.Exception

        End Try
    End Function

    ''' <summary>
    ''' Shortest distance from pt to segment p1-p2, with the nearest point returned through closest.
    ''' t is the projection of pt onto the line as a fraction of the segment, clamped to its ends.
    ''' Example: pt (1,1), p1 (0,0), p2 (2,0) gives t = 0.5, closest (1,0) and distance 1; pt (-1,1)
    ''' gives t = -0.5, so closest is p1 and the distance is sqrt 2.
    ''' </summary>
    Private Function FindDistanceToSegment(ByVal pt As Point2d, ByVal p1 As Point2d, ByVal p2 As Point2d, ByRef closest As Point2d) As Double

        ' The differences are held as Single, so results carry single precision even though the
        ' points are Double.
        Dim dx As Single = p2.X - p1.X
        Dim dy As Single = p2.Y - p1.Y
        ' A zero-length segment would make the divisor below zero, so the distance to p1 is
        ' returned directly.
        If (dx = 0) AndAlso (dy = 0) Then
            ' It's a point not a line segment.
            closest = p1
            dx = pt.X - p1.X
            dy = pt.Y - p1.Y
            Return Math.Sqrt(dx * dx + dy * dy)
        End If

        ' Calculate the t that minimizes the distance.
        Dim t As Single = ((pt.X - p1.X) * dx + (pt.Y - p1.Y) * dy) / (dx * dx + dy * dy)

        ' See if this represents one of the segment's
        ' end points or a point in the middle.
        If t < 0 Then
            closest = New Point2d(p1.X, p1.Y)
            dx = pt.X - p1.X
            dy = pt.Y - p1.Y
        ElseIf t > 1 Then
            closest = New Point2d(p2.X, p2.Y)
            dx = pt.X - p2.X
            dy = pt.Y - p2.Y
        Else
            closest = New Point2d(p1.X + t * dx, p1.Y + t * dy)
            dx = pt.X - closest.X
            dy = pt.Y - closest.Y
        End If

        Return Math.Sqrt(dx * dx + dy * dy)
    End Function

    ''' <summary>
    ''' Distance along a polyline from its start to the point on it nearest pt. When pline is
    ''' Nothing, a Polyline3d is built from pnts in model space and committed, so it stays in the
    ''' drawing; otherwise the given polyline is measured. Returns 0 on any exception, including
    ''' when both optional arguments are Nothing.
    ''' </summary>
    Public Function GetDistanceAtPoint(pt As Point3d,
                                          Optional ByVal pnts As Point3dCollection = Nothing,
                                          Optional ByVal pline As Polyline3d = Nothing) As Double
        Dim DistatPnt As Double = 0.0
        Try

            Dim iPLine As Polyline3d = Nothing
            Dim iDoc As Document = Application.DocumentManager.MdiActiveDocument
            Dim iDb As Database = iDoc.Database

            Using iTrans As Transaction = iDoc.TransactionManager.StartTransaction()
                Dim iLock As DocumentLock = Nothing
                Try
                    iLock = iDoc.LockDocument()
                    If IsNothing(pline) Then
                        Dim acBlkTbl As BlockTable
                        acBlkTbl = iTrans.GetObject(iDb.BlockTableId,
                                                    OpenMode.ForRead)

                        Dim acBlkTblRec As BlockTableRecord
                        acBlkTblRec = TryCast(iTrans.GetObject(acBlkTbl(BlockTableRecord.ModelSpace),
                                                       OpenMode.ForWrite), BlockTableRecord)

                        iPLine = New Polyline3d

                        acBlkTblRec.AppendEntity(iPLine)

                        iTrans.AddNewlyCreatedDBObject(iPLine, True)

                        ' Each vertex is registered with the transaction after being appended, as
                        ' the polyline itself was.
                        For Each pnt As Point3d In pnts
                            Dim iVert As New PolylineVertex3d(pnt)
                            iPLine.AppendVertex(iVert)
                            iTrans.AddNewlyCreatedDBObject(iVert, True)
                        Next
                        ' GetDistanceFromNearestPoint starts a transaction nested in this one, so
                        ' it can see the new polyline before it is committed; it also records the
                        ' polyline's id.
                        DistatPnt = GetDistanceFromNearestPoint(pt, pline:=iPLine)
                        ' Committing keeps the new polyline in model space.
                        iTrans.Commit()
                        Return DistatPnt
                    Else
                        iPLine = pline
                        ' This branch returns without committing; the Using block disposes the
                        ' transaction, which made no changes of its own.
                        Return GetDistanceFromNearestPoint(pt, pline:=iPLine)
                    End If

                Catch ex As Autodesk.AutoCAD.Runtime.Exception

                Finally
                    iDoc.LockMode(False)
                    If iLock IsNot Nothing Then iLock.Dispose()
                End Try

            End Using

        Catch ex As Autodesk.AutoCAD.Runtime.Exception

        Catch ex As System.Exception

        End Try

        Return DistatPnt
    End Function

    ''' <summary>
    ''' Measures how far along the polyline, from its first vertex, the point nearest pt lies.
    ''' GetClosestPointTo with extend False keeps the projection on the polyline, and GetDistAtPoint
    ''' turns that point into a length along the curve. Example: vertices (0,0,0), (10,0,0),
    ''' (10,10,0) and pt (12,5,0) give closest point (10,5,0) and 10 + 5 = 15, not the gap of 2
    ''' between pt and the polyline.
    ''' </summary>
    Public Function GetDistanceFromNearestPoint(pt As Point3d,
                                            Optional ByVal pnts As Point3dCollection = Nothing,
                                            Optional ByVal pline As Polyline3d = Nothing) As Double
        Dim DistatPnt As Double = 0.0

        GC.Collect()
        Try

            Dim iPLine As Polyline3d = Nothing
            Dim iDoc As Document = Application.DocumentManager.MdiActiveDocument
            Dim iDb As Database = iDoc.Database

            Using iTrans As Transaction = iDoc.TransactionManager.StartTransaction()
                Dim iLock As DocumentLock = Nothing
                Try
                    iLock = iDoc.LockDocument()
                    ' With no polyline passed in, one is built from pnts in model space; it
                    ' persists only if the Commit below is reached.
                    If IsNothing(pline) Then
                        Dim acBlkTbl As BlockTable
                        acBlkTbl = iTrans.GetObject(iDb.BlockTableId,
                                                        OpenMode.ForRead)

                        Dim acBlkTblRec As BlockTableRecord
                        acBlkTblRec = TryCast(iTrans.GetObject(acBlkTbl(BlockTableRecord.ModelSpace),
                                                           OpenMode.ForWrite), BlockTableRecord)

                        iPLine = New Polyline3d

                        acBlkTblRec.AppendEntity(iPLine)

                        iTrans.AddNewlyCreatedDBObject(iPLine, True)

                        For Each pnt As Point3d In pnts
                            Dim iVert As New PolylineVertex3d(pnt)
                            iPLine.AppendVertex(iVert)
                            iTrans.AddNewlyCreatedDBObject(iVert, True)
                        Next
                        ' In both branches the measured polyline's id is appended to
                        ' Skyline_Globals.newlstModel, so repeated calls with the same polyline
                        ' add the id again.
                        Skyline_Globals.newlstModel.Add(iPLine.ObjectId)

                    Else
                        iPLine = pline
                        Skyline_Globals.newlstModel.Add(iPLine.ObjectId)

                    End If
                    Dim ptClosest As Point3d = iPLine.GetClosestPointTo(pt, False)
                    DistatPnt = iPLine.GetDistAtPoint(ptClosest)

                    iTrans.Commit()
                Catch ex As System.Exception
                    ' Any exception aborts, discarding a polyline built here, and 0 is returned.
                    ' AutoCAD runtime exceptions derive from System.Exception, so they are caught
                    ' here too.
                    iTrans.Abort()
                Finally
                    iDoc.LockMode(False)
                    If iLock IsNot Nothing Then iLock.Dispose()
                End Try

            End Using

        Catch ex As Autodesk.AutoCAD.Runtime.Exception

        End Try

        GC.Collect()
        Return DistatPnt
    End Function

    ''' <summary>
    ''' No return type is declared, so under Option Strict Off the Integer count comes back as
    ''' Object. Every layer record is counted by enumeration, layer 0 included, and no lock is
    ''' taken. An AutoCAD exception returns the count reached so far.
    ''' </summary>
    Public Function GetDrawingLayerCount()

        Dim otmpCount As Integer
        Dim db As Database
        Dim doc As Document = Application.DocumentManager.MdiActiveDocument

        Try
            db = doc.Database

            Using trans As Transaction = db.TransactionManager.StartTransaction()

                Dim layTable As LayerTable
                layTable = DirectCast(trans.GetObject(db.LayerTableId, OpenMode.ForRead), LayerTable)

                For Each layId As ObjectId In layTable
                    otmpCount += 1
                Next
                trans.Commit()
            End Using
        Catch ex As Autodesk.AutoCAD.Runtime.Exception
        End Try

        Return otmpCount
    End Function

    ''' <summary>
    ''' Returns each layer's ObjectId keyed by its name, kept sorted by the SortedList's default
    ''' string comparer. As a side effect it stores the current document in Globals.workingDocument.
    ''' Names are unique within the layer table, so Add meets no duplicate keys. An AutoCAD
    ''' exception returns the entries collected before it.
    ''' </summary>
    Public Function GetDrawingLayers() As System.Collections.Generic.SortedList(Of String, ObjectId)

        Dim olayerNames As New System.Collections.Generic.SortedList(Of String, ObjectId)
        Dim db As Database
        Globals.workingDocument = GetCurrentDocument()
        Dim doc As Document = Globals.workingDocument
        Dim docLock As DocumentLock = Nothing
        Try
            'Lock the document
            docLock = doc.LockDocument()

            db = doc.Database

            Using trans As Transaction = db.TransactionManager.StartTransaction()

                'Open the Layer table.
                Dim layTable As LayerTable
                layTable = DirectCast(trans.GetObject(db.LayerTableId, OpenMode.ForRead), LayerTable)

                For Each layId As ObjectId In layTable
                    Dim layTableRec As LayerTableRecord
                    layTableRec = DirectCast(trans.GetObject(layId, OpenMode.ForWrite), LayerTableRecord)
                    olayerNames.Add(layTableRec.Name, layId)
                Next
                trans.Commit()
            End Using
        Catch ex As Autodesk.AutoCAD.Runtime.Exception
        Finally
            'Unlock the document
            doc.LockMode(False)
            If docLock IsNot Nothing Then docLock.Dispose()
        End Try

        Return olayerNames
    End Function

    ''' <summary>
    ''' Sums the straight segment lengths through pnts by building a Polyline3d in model space and
    ''' reading its Length. Returning inside Using leaves the transaction uncommitted, so disposing
    ''' it rolls the polyline back. Example: (0,0,0), (3,4,0), (3,4,12) give 5 + 12 = 17. No lock is
    ''' taken, and an exception returns 0.
    ''' </summary>
    Public Function GetPolylineLengthFromPoints(pnts As Point3dCollection) As Double
        Try
            Dim iDoc As Document = Application.DocumentManager.MdiActiveDocument
            Dim iDb As Database = iDoc.Database

            Using iTrans As Transaction = iDoc.TransactionManager.StartTransaction()
                Dim acBlkTbl As BlockTable
                acBlkTbl = iTrans.GetObject(iDb.BlockTableId,
                                                        OpenMode.ForRead)

                Dim acBlkTblRec As BlockTableRecord
                acBlkTblRec = TryCast(iTrans.GetObject(acBlkTbl(BlockTableRecord.ModelSpace),
                                                           OpenMode.ForWrite), BlockTableRecord)

                Dim iPLine As Polyline3d = Nothing

                iPLine = New Polyline3d

                acBlkTblRec.AppendEntity(iPLine)

                iTrans.AddNewlyCreatedDBObject(iPLine, True)

                For Each pnt As Point3d In pnts
                    Dim iVert As New PolylineVertex3d(pnt)
                    iPLine.AppendVertex(iVert)
                    iTrans.AddNewlyCreatedDBObject(iVert, True)
                Next
                Return iPLine.Length
            End Using

        Catch ex As Autodesk.AutoCAD.Runtime.Exception

        Catch ex As System.Exception

        End Try
    End Function

#End Region

End Module
