' Helpers for the active AutoCAD drawing that find points along 3D polylines, check whether
' layouts, linetypes, page setups and text styles exist by case-insensitive name, set an entity's
' linetype or linetype scale, draw 2D and 3D polylines, and add aligned dimensions. Every method
' except DrawAlignDimension gets the active document from the document manager and works inside
' its own transaction. DrawAlignDimension instead uses the database and transaction the caller
' passes in, and leaves committing to the caller. Some methods also take a document lock and
' release it in a Finally block. Most failures are swallowed, so callers get a default such as
' False, Nothing or the origin instead of an exception.
Imports System.Diagnostics.Eventing
Imports System.Security.AccessControl
Imports System.Text.Json
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Runtime

Imports Autodesk.AutoCAD.Internal
Imports BSD_Acad_Utilities

Imports Autodesk.AutoCAD.BoundaryRepresentation
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.ApplicationServices.Application
Imports Autodesk.AutoCAD.ApplicationServices.Document
Imports System.Runtime.InteropServices
Imports Autodesk.AutoCAD.Colors
Imports System.Windows.Forms

Imports DevExpress.XtraEditors
Imports DevExpress.Utils
Imports System.Net.Mail
Imports DevExpress.XtraVerticalGrid.ViewInfo
Imports ADODB
Imports Acadapp = Autodesk.AutoCAD.ApplicationServices.Core.Application


Partial Public Module AcadUtil

    ''' <summary>
    ''' Returns the point that lies a given distance along a 3D polyline, measured from its first
    ''' vertex. If pline is given, that polyline is used. Otherwise a new polyline is built in model
    ''' space from pnts and committed. Either way its ObjectId is added to newlstModel. For example,
    ''' points (0,0,0), (10,0,0), (10,5,0) with distance 12 give (10,2,0).
    ''' </summary>
    Public Function GetPointAtDistance(distance As Double, Optional ByVal pnts As Point3dCollection = Nothing, Optional ByVal pline As Polyline3d = Nothing) As Point3d
        ' Stays at the origin if anything fails, such as a distance outside the polyline's length
        ' or both optional arguments being Nothing.
        Dim splinePoint As Point3d = New Point3d(0, 0, 0)
        Try

            Dim mline3d As Polyline3d = Nothing
            Dim doc As Document = Acadapp.DocumentManager.MdiActiveDocument
            Dim db As Database = doc.Database

            Using acTrans As Transaction = doc.TransactionManager.StartTransaction()
                Dim docLock As DocumentLock = Nothing
                Try
                    'lock current document
                    docLock = doc.LockDocument()
                    ' In the pnts branch the polyline is added to model space first, then each
                    ' vertex is appended and registered with the transaction, so the vertices join
                    ' an entity that is already in the database.
                    If IsNothing(pline) Then
                        'Open the Block table for read
                        Dim acBlkTbl As BlockTable
                        acBlkTbl = acTrans.GetObject(db.BlockTableId,
                                                     OpenMode.ForRead)


                        Dim acBlkTblRec As BlockTableRecord
                        acBlkTblRec = TryCast(acTrans.GetObject(acBlkTbl(BlockTableRecord.ModelSpace),
                                                        OpenMode.ForWrite), BlockTableRecord)

                        Dim polyline As New Polyline3d()

                        acBlkTblRec.AppendEntity(polyline)
                        acTrans.AddNewlyCreatedDBObject(polyline, True)
                        For Each pnt As Point3d In pnts
                            Dim vertex As New PolylineVertex3d(pnt)
                            polyline.AppendVertex(vertex)
                            acTrans.AddNewlyCreatedDBObject(vertex, True)
                        Next



                        mline3d = polyline

                        ' The point is read before Commit, while the new polyline is still open in
                        ' this transaction.
                        splinePoint = mline3d.GetPointAtDist(distance)
                        newlstModel.Add(mline3d.ObjectId)

                    Else

                        mline3d = pline
                        newlstModel.Add(mline3d.ObjectId)
                        ' Returning here leaves the transaction uncommitted when the Using block
                        ' disposes it, so this branch writes nothing to the drawing.
                        Return mline3d.GetPointAtDist(distance)
                    End If
                    ' Only the pnts branch reaches this point, so only a polyline built from
                    ' points is kept in model space.
                    acTrans.Commit()
                Catch ex As Autodesk.AutoCAD.Runtime.Exception
                    'failed
                Finally
                    ' The Finally block releases the lock on every path, including the early
                    ' Return and a caught exception.
                    doc.LockMode(False)
                    If docLock IsNot Nothing Then docLock.Dispose()
                End Try
            End Using

        Catch ex As Autodesk.AutoCAD.Runtime.Exception
            'do Nothing
        Catch ex As System.Exception
            'do Nothing
        End Try
        Return splinePoint
    End Function
    ''' <summary>
    ''' Same lookup as GetPointAtDistance, but without a document lock and without recording
    ''' anything in newlstModel. The transaction is never committed, so a polyline built from pnts
    ''' exists only long enough to measure along and is discarded when the transaction is disposed.
    ''' </summary>
    Public Function GetPointAtDistanceOnCurve(distance As Double, Optional ByVal pnts As Point3dCollection = Nothing, Optional ByVal pline As Polyline3d = Nothing) As Point3d

        Try

            Dim curve As Autodesk.AutoCAD.DatabaseServices.Curve = Nothing
            Dim doc As Document = Acadapp.DocumentManager.MdiActiveDocument
            Dim db As Database = doc.Database

            Using acTrans As Transaction = doc.TransactionManager.StartTransaction()
                Dim acBlkTblRec As BlockTableRecord


                ' If both pnts and pline are Nothing, the For Each below throws, and the outer
                ' Catch returns the origin.
                If IsNothing(pline) Then
                    'Open the Block table for read
                    Dim acBlkTbl As BlockTable
                    acBlkTbl = acTrans.GetObject(db.BlockTableId,
                                                     OpenMode.ForRead)


                    acBlkTblRec = TryCast(acTrans.GetObject(acBlkTbl(BlockTableRecord.ModelSpace),
                                                        OpenMode.ForWrite), BlockTableRecord)

                    Dim polyline As Polyline3d = Nothing
                    polyline = New Polyline3d()
                    acBlkTblRec.AppendEntity(polyline)
                    acTrans.AddNewlyCreatedDBObject(polyline, True)
                    For Each pnt As Point3d In pnts
                        Dim vertex As New PolylineVertex3d(pnt)
                        polyline.AppendVertex(vertex)
                        acTrans.AddNewlyCreatedDBObject(vertex, True)
                    Next

                    curve = polyline
                Else
                    curve = pline
                End If

                ' GetPointAtDist throws when the distance is negative or longer than the curve.
                ' That exception is caught below and turned into the origin point.
                Return curve.GetPointAtDist(distance)

            End Using

        Catch ex As Autodesk.AutoCAD.Runtime.Exception
            'do Nothing
            Return New Point3d(0, 0, 0)
        Catch ex As System.Exception
            'do Nothing
            Return New Point3d(0, 0, 0)
        End Try

    End Function

    ''' <summary>
    ''' Looks for a layout with this name in the drawing's layout dictionary, ignoring case, so
    ''' "layout1" matches "Layout1". It returns False if the name is absent or if any exception
    ''' occurs.
    ''' </summary>
    Public Function DoesLayoutExist(layoutname As String) As Boolean

        Dim found As Boolean = False
        Try
            Dim doc As Document = Acadapp.DocumentManager.MdiActiveDocument
            Dim db As Database = doc.Database

            Using acTrans As Transaction = db.TransactionManager.StartTransaction
                Dim docLock As DocumentLock = Nothing
                Try
                    'lock current document
                    docLock = doc.LockDocument()
                    Using acDic As DBDictionary = TryCast(acTrans.GetObject(db.LayoutDictionaryId, OpenMode.ForRead), DBDictionary)

                        ' The dictionary keys are the layout names, so only the keys are compared
                        ' and no layout objects are opened.
                        For Each entry As DBDictionaryEntry In acDic
                            If entry.Key.ToUpper = layoutname.ToUpper Then
                                found = True
                                Exit For
                            End If
                        Next
                    End Using
                    acTrans.Commit()
                Catch ex As Autodesk.AutoCAD.Runtime.Exception
                    'do Nothing
                Finally
                    doc.LockMode(False)
                    If docLock IsNot Nothing Then docLock.Dispose()
                End Try
            End Using

            Return found
        Catch ex As Autodesk.AutoCAD.Runtime.Exception
            Return found

        Catch ex As System.Exception
            Return found
        End Try
    End Function


    ''' <summary>
    ''' Sets the linetype scale of an entity in the active drawing. The entity is opened again by
    ''' its ObjectId in this transaction, so the ent argument only supplies the id. Only AutoCAD
    ''' runtime exceptions are caught, and the change is lost if one occurs before Commit.
    ''' </summary>
    Public Sub SetObjectLinetypeScale(ent As Entity, scalevalue As Double)
        Dim doc As Document = Acadapp.DocumentManager.MdiActiveDocument
        Dim db As Database = doc.Database
        Try
            Using actrans As Transaction = db.TransactionManager.StartTransaction

                Dim blktbl As BlockTable = actrans.GetObject(db.BlockTableId,
                                                         OpenMode.ForRead)

                Dim blktblrec As BlockTableRecord = actrans.GetObject(blktbl(BlockTableRecord.PaperSpace),
                                                       OpenMode.ForWrite)

                Dim existent As Entity = actrans.GetObject(ent.ObjectId, OpenMode.ForRead)

                ' UpgradeOpen switches the entity from read to write so LinetypeScale can be set.
                ' DowngradeOpen then returns it to read before the commit.
                existent.UpgradeOpen()
                existent.LinetypeScale = scalevalue
                existent.DowngradeOpen()

                actrans.Commit()

            End Using
        Catch ex As Autodesk.AutoCAD.Runtime.Exception
            'do Nothing
        End Try
    End Sub


    ''' <summary>
    ''' Assigns the linetype with id ltid to the entity with id entid, and commits the change. No
    ''' value is ever assigned to the function result, so callers always receive Nothing.
    ''' </summary>
    Public Function SetLineType(entid As ObjectId, ltid As ObjectId)
        Dim doc As Document = Acadapp.DocumentManager.MdiActiveDocument
        Dim db As Database = doc.Database
        Dim ltexists As Boolean = False
        Try
            Using actrans As Transaction = db.TransactionManager.StartTransaction

                Dim existent As Entity = actrans.GetObject(entid, OpenMode.ForWrite)
                existent.LinetypeId = ltid
                actrans.Commit()

            End Using
        Catch ex As Autodesk.AutoCAD.Runtime.Exception
            'do Nothing
        End Try
    End Function
    ''' <summary>
    ''' Checks every record in the linetype table for a name matching ltstr, ignoring case. The loop
    ''' does not stop at the first match, but the result is the same. Any AutoCAD runtime exception
    ''' makes the function return False.
    ''' </summary>
    Public Function DoesLTypeExist(ltstr As String) As Boolean
        Dim doc As Document = Acadapp.DocumentManager.MdiActiveDocument
        Dim db As Database = doc.Database
        Dim ltexists As Boolean = False
        Try
            Using actrans As Transaction = db.TransactionManager.StartTransaction
                Dim ltbl As LinetypeTable = actrans.GetObject(db.LinetypeTableId, OpenMode.ForRead)
                For Each ltid As ObjectId In ltbl
                    ' TryCast with False for openErased skips erased records. A record that is not
                    ' a linetype record becomes Nothing and is ignored.
                    Dim ltr As LinetypeTableRecord = TryCast(actrans.GetObject(ltid, OpenMode.ForRead, False), LinetypeTableRecord)
                    If Not ltr Is Nothing Then
                        Dim strname As SymbolTableRecord = ltr
                        If strname.Name.ToUpper = ltstr.ToUpper Then
                            ltexists = True
                        End If
                    End If
                Next
                actrans.Commit()
            End Using
        Catch ex As Autodesk.AutoCAD.Runtime.Exception
            Return False
        End Try
        Return ltexists
    End Function

    ''' <summary>
    ''' Searches the plot settings dictionary, which holds the drawing's named page setups, for
    ''' setupname, ignoring case. Any exception gives False.
    ''' </summary>
    Public Function DoesSetupExist(setupname As String) As Boolean

        Try
            Dim doc As Document = Acadapp.DocumentManager.MdiActiveDocument
            Dim db As Database = doc.Database

            Dim found As Boolean = False
            Using acTrans As Transaction = db.TransactionManager.StartTransaction()

                Dim acDic As DBDictionary = acTrans.GetObject(db.PlotSettingsDictionaryId, OpenMode.ForRead)
                For Each entry As DBDictionaryEntry In acDic
                    If entry.Key.ToUpper = setupname.ToUpper Then
                        found = True
                        Exit For
                    End If
                Next

                acTrans.Commit()
            End Using


            Return found
        Catch ex As Autodesk.AutoCAD.Runtime.Exception
            Return False

        Catch ex As System.Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Opens each text style record and compares its name with stylename, ignoring case. The search
    ''' stops at the first match. An AutoCAD runtime exception resets the result to False.
    ''' </summary>
    Public Function DoesStyleExist(stylename As String) As Boolean
        Dim found As Boolean = False
        Dim doc As Document = Acadapp.DocumentManager.MdiActiveDocument
        Dim db As Database = doc.Database
        Dim acTxtSty As TextStyleTable
        Using acTrans As Transaction = db.TransactionManager.StartTransaction()
            Try


                acTxtSty = TryCast(acTrans.GetObject(db.TextStyleTableId, Autodesk.AutoCAD.DatabaseServices.OpenMode.ForRead), TextStyleTable)
                For Each objID As ObjectId In acTxtSty
                    ' Lets Windows Forms process pending messages between records while the loop
                    ' runs.
                    System.Windows.Forms.Application.DoEvents()
                    Dim acTextSty As TextStyleTableRecord = acTrans.GetObject(objID, Autodesk.AutoCAD.DatabaseServices.OpenMode.ForRead)


                    If stylename.ToUpper = acTextSty.Name.ToUpper Then
                        found = True
                        Exit For
                    End If
                Next

                acTrans.Commit()
            Catch ex As Autodesk.AutoCAD.Runtime.Exception
                found = False
            End Try
        End Using

        Return found

    End Function


    ''' <summary>
    ''' Creates a lightweight 2D polyline from pnts on the named layer, in paper space by default or
    ''' in model space when Mspace is True. It returns the committed polyline, or Nothing on an
    ''' AutoCAD runtime exception. Each point's Z is dropped, and the spline argument is not used.
    ''' </summary>
    Function Draw2DPoly(pnts As Point3dCollection, ByVal layername As String, Optional ByVal isClosed As Boolean = False, Optional ByVal Mspace As Boolean = False, Optional ByVal spline As Boolean = False, Optional ByVal Thickness As Double = 0) As DBObject
        Dim splinePoint As DBObject = Nothing
        Dim doc As Document = Acadapp.DocumentManager.MdiActiveDocument
        Dim db As Database = doc.Database
        Using acTrans As Transaction = doc.TransactionManager.StartTransaction()

            'lock current document
            Dim docLock As DocumentLock = doc.LockDocument()

            Dim mline2d As Polyline = Nothing
            Try
                'Open the Block table for read
                Dim acBlkTbl As BlockTable
                acBlkTbl = acTrans.GetObject(db.BlockTableId,
                                                 OpenMode.ForRead)
                Dim acBlkTblRec As BlockTableRecord

                ' Mspace False picks the paper space block record and True picks model space.
                If Mspace = False Then
                    acBlkTblRec = TryCast(acTrans.GetObject(acBlkTbl(BlockTableRecord.PaperSpace),
                                                    OpenMode.ForWrite), BlockTableRecord)
                Else
                    acBlkTblRec = TryCast(acTrans.GetObject(acBlkTbl(BlockTableRecord.ModelSpace),
                                                    OpenMode.ForWrite), BlockTableRecord)
                End If

                mline2d = New Polyline
                mline2d.SetDatabaseDefaults()
                If isClosed Then
                    mline2d.Closed = True
                End If

                ' The layer is created if it does not exist, so the Layer assignment below names a
                ' layer that is already in the drawing.
                If BSD_Acad_Utilities.DoesLayerExist(layername) = False Then
                    BSD_Acad_Utilities.CreateLayer(layername, 0, "Continuous")
                End If
                mline2d.Layer = layername
                mline2d.Thickness = Convert.ToDouble(Thickness)
                acBlkTblRec.AppendEntity(mline2d)

                ' The index i keeps each vertex at the end, so the vertices follow the order of
                ' pnts. A bulge of 0 and start and end widths of 0 give straight, zero-width
                ' segments.
                Dim i = 0
                For Each pnt As Point3d In pnts
                    mline2d.AddVertexAt(i, New Point2d(pnt.X, pnt.Y), 0.0R, 0.0R, 0.0R)
                    i += 1
                Next

                ' The polyline is registered with the transaction only after all vertices are
                ' added. Commit then makes it permanent.
                acTrans.AddNewlyCreatedDBObject(mline2d, True)
                acTrans.Commit()

                splinePoint = mline2d

            Catch ex As Autodesk.AutoCAD.Runtime.Exception
                ' Abort undoes the AppendEntity, so nothing from a failed call stays in the
                ' drawing.
                acTrans.Abort()
                Return Nothing
            Finally
                doc.LockMode(False)
                docLock.Dispose()
            End Try
        End Using

        Return splinePoint

    End Function


    ''' <summary>
    ''' Creates a 3D polyline from pnts on the named layer, in paper space or model space as Mspace
    ''' selects. It returns the polyline only when spline is False. When spline is True, no entity
    ''' is added, nothing is committed, and Nothing is returned.
    ''' </summary>
    Function Draw3DPoly(pnts As Point3dCollection, ByVal layername As String, Optional ByVal isClosed As Boolean = False, Optional ByVal Mspace As Boolean = False, Optional ByVal spline As Boolean = False) As DBObject
        Dim doc As Document = Acadapp.DocumentManager.MdiActiveDocument
        Dim db As Database = doc.Database

        Dim acBlkTblRec As BlockTableRecord

        Using acTrans As Transaction = doc.TransactionManager.StartTransaction()

            'Open the Block table for read
            Dim acBlkTbl As BlockTable
            acBlkTbl = acTrans.GetObject(db.BlockTableId, OpenMode.ForRead)

            ' The target space is opened for write before the Try block, so a failure here is not
            ' caught by the MsgBox handler below.
            If Mspace = False Then
                acBlkTblRec = TryCast(acTrans.GetObject(acBlkTbl(BlockTableRecord.PaperSpace),
                                                OpenMode.ForWrite), BlockTableRecord)
            Else
                acBlkTblRec = TryCast(acTrans.GetObject(acBlkTbl(BlockTableRecord.ModelSpace),
                                                OpenMode.ForWrite), BlockTableRecord)
            End If

            Dim mline As Polyline3d = Nothing
            Dim mline3d As DBObject = Nothing
            Try
                mline = New Polyline3d
                If isClosed Then mline.Closed = True

                If BSD_Acad_Utilities.DoesLayerExist(layername) = False Then
                    BSD_Acad_Utilities.CreateLayer(layername, 0, "Continuous")
                End If
                mline.SetDatabaseDefaults()
                mline.Layer = layername

                If spline = False Then

                    ' The polyline must be in the database before vertices are appended to it.
                    ' Each new vertex is then registered with the transaction.
                    acBlkTblRec.AppendEntity(mline)
                    acTrans.AddNewlyCreatedDBObject(mline, True)
                    For Each pnt As Point3d In pnts
                        Dim vertex As New PolylineVertex3d(pnt)
                        mline.AppendVertex(vertex)
                        acTrans.AddNewlyCreatedDBObject(vertex, True)
                    Next

                    acTrans.Commit()

                    mline3d = mline
                End If
            Catch ex As System.Exception
                ' Unlike the other helpers, this shows the error to the user and then returns
                ' Nothing, because mline3d is only set after a successful Commit.
                MsgBox(ex.Message, MsgBoxStyle.Information, "Error in AddLine")
            Finally


                acTrans.Dispose()
            End Try
            Return mline3d
        End Using
    End Function

    ''' <summary>
    ''' Adds an aligned dimension to the database's current space, using the caller's database and
    ''' transaction. The dimension is kept only if the caller commits tr. pt1 and pt2 are the
    ''' measured points and pt3 places the dimension line.
    ''' </summary>
    Sub DrawAlignDimension(db As Database, tr As Transaction,
                      pt1 As Point3d, pt2 As Point3d, pt3 As Point3d,
                      dimStyleName As String)
        Try
            Dim btr As BlockTableRecord =
                tr.GetObject(db.CurrentSpaceId, OpenMode.ForWrite)

            Dim dst As DimStyleTable =
                tr.GetObject(db.DimStyleTableId, OpenMode.ForRead)
            ' If the named dimension style does not exist, the method returns without adding
            ' anything and without reporting it.
            If Not dst.Has(dimStyleName) Then Return

            Dim dimStyleId As ObjectId = dst(dimStyleName)

            Dim dimstyle As DimStyleTableRecord =
                tr.GetObject(dimStyleId, OpenMode.ForRead)

            ' Empty dimension text makes the dimension show its measured value. The style id is
            ' taken from the opened record, which is the same id found in the table.
            Dim [dim] As New AlignedDimension(
            pt1, pt2, pt3, "", dimstyle.ObjectId)
            ' SetDatabaseDefaults applies the current layer, color and other defaults before the
            ' dimension is appended.
            [dim].SetDatabaseDefaults()

            btr.AppendEntity([dim])
            tr.AddNewlyCreatedDBObject([dim], True)

        Catch ex As Autodesk.AutoCAD.Runtime.Exception
            Return
        Catch ex As System.Exception
            'do Nothing
        End Try

    End Sub

End Module
