Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.Colors
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry

Partial Public Module AcadUtil

    ''' <summary>
    ''' Creates an MText element in paper (layout) space at point npoint.
    ''' </summary>
    Public Function Make_MTextElement(ByVal npoint As Point3d, mtxtstr As String, ByVal iRotationAngle As Double, attach As AttachmentPoint, ByVal styleid As String, lyr As String) As ObjectId
        GC.Collect()
        ' Callers get a null ObjectId whenever an Autodesk runtime exception is caught, because
        ' the return is set only after Commit.
        Make_MTextElement = Nothing
        Dim ThisDrawing As Document = Application.DocumentManager.MdiActiveDocument
        Dim ThisDatabase As Database = ThisDrawing.Database
        Dim ed As Editor = ThisDrawing.Editor
        Dim mtxt As MText
        Dim objectID As ObjectId
        Dim matReverseRotate As Matrix3d = New Matrix3d
        Dim docLock As DocumentLock = Nothing
        Using acidTrans As Transaction = ThisDrawing.TransactionManager.StartTransaction
            Try
                docLock = ThisDrawing.LockDocument()
                Dim readMode As OpenMode = OpenMode.ForRead

                ' Create a reference to the paper space BlockTableRecord object
                Dim oBTBL As BlockTable = acidTrans.GetObject(ThisDatabase.BlockTableId, readMode)

                ' Text goes into the paper space block, whatever space the editor was in before.
                Dim oBTR As BlockTableRecord = acidTrans.GetObject(oBTBL(BlockTableRecord.PaperSpace), OpenMode.ForWrite)

                ' Switch to Paper Space
                ed.SwitchToPaperSpace()

                ' Create the MText
                mtxt = New MText()
                ' Set the justification for the text in the MText.
                mtxt.Attachment = attach
                ' Now set the position of the MText. The location will relate
                ' to the attachment point.
                mtxt.Location = npoint
                mtxt.Contents = mtxtstr

                ' Add a background fill.
                mtxt.BackgroundFill = True
                mtxt.BackgroundFillColor = Autodesk.AutoCAD.Colors.Color.FromColorIndex(ColorMethod.ByAci, 1)
                mtxt.UseBackgroundColor = True


                ' styleid must convert to an Integer. A non-numeric value throws a System
                ' exception, which the Autodesk-only catch below does not handle.
                Dim tsql As String = String.Format("Select * from {0}[TSYMTable] where TSYMID = {1}", platSchemaName, CInt(styleid))
                Dim tstable As DataTable = clsMain.CreateDatatable(tsql, False, Nothing)
                ' With no matching row, only the height is set and the text style stays at its
                ' default.
                If tstable.Rows.Count > 0 Then
                    For j = 0 To lstTextStyles.Count - 1
                        Dim tstyle As TextStyle = lstTextStyles(j)
                        ' If the row's Name matches no entry, neither style nor height is set. A
                        ' DBNull HeightAcad sets the style but not the height, and the scan goes
                        ' on.
                        If tstyle.TextStyleName = tstable.Rows(0)("Name") Then
                            mtxt.TextStyleId = GetAcadTextStyle(tstyle.TextStyleName)
                            If Not IsDBNull(tstable.Rows(0)("HeightAcad")) Then
                                If Not (tstable.Rows(0)("HeightAcad") = 0) Then
                                    mtxt.TextHeight = tstable.Rows(0)("HeightAcad")
                                Else
                                    mtxt.TextHeight = defaulttextsize
                                End If
                                Exit For
                            End If
                        End If
                    Next
                Else
                    mtxt.TextHeight = defaulttextsize
                End If

                ' An assignment the runtime rejects is ignored, and the text keeps its current
                ' layer.
                Try
                    mtxt.Layer = lyr
                Catch ex As Autodesk.AutoCAD.Runtime.Exception
                End Try
                ' Extents are read before the rotation at the end, so minPt and maxPt bound the
                ' text lying flat along X.
                Dim geoExt As Extents3d = mtxt.GeometricExtents

                Dim minPt As Point3d = geoExt.MinPoint
                Dim maxPt As Point3d = geoExt.MaxPoint

                Dim npointlocation As New Point3d(0, 0, 0)

                Dim displacementvector As Vector3d

                ' The shift is the unrotated text width along X. For extents X 10 to 40 the width
                ' is 30, so BaseLeft and MiddleCenter move the text by -30 and BaseRight by +30.
                ' Other attachments keep the default zero vector and do not move.
                If attach = AttachmentPoint.BaseLeft Then
                    displacementvector = npointlocation.GetVectorTo(New Point3d(minPt.X - maxPt.X, 0, 0))
                ElseIf attach = AttachmentPoint.BaseRight Then
                    displacementvector = npointlocation.GetVectorTo(New Point3d(maxPt.X - minPt.X, 0, 0))
                ElseIf attach = AttachmentPoint.MiddleCenter Then
                    displacementvector = npointlocation.GetVectorTo(New Point3d(minPt.X - maxPt.X, 0, 0))

                End If


                ' The shift runs before the rotation about npoint, so the shift follows the
                ' rotated baseline.
                mtxt.TransformBy(Matrix3d.Displacement(displacementvector))
                mtxt.TransformBy(Matrix3d.Rotation(DegreesToRadians(iRotationAngle), Vector3d.ZAxis, npoint))
                objectID = oBTR.AppendEntity(mtxt)
                acidTrans.AddNewlyCreatedDBObject(mtxt, True)
                ' Save the changes and dispose of the transaction
                acidTrans.Commit()
                Make_MTextElement = objectID

            Catch ex As Autodesk.AutoCAD.Runtime.Exception
            Finally
                If docLock IsNot Nothing Then docLock.Dispose()
            End Try
        End Using
        GC.Collect()
    End Function
    Function MakeTextElement(pPoint As Point3d, strText As String, txtStyle As String, layername As String, justification As AttachmentPoint, iRotationAngle As Integer) As ObjectId
        Dim matReverseRotate As Matrix3d = New Matrix3d
        Dim acDoc As Document = Application.DocumentManager.MdiActiveDocument
        Dim acCurDb As Database = acDoc.Database
        ' There is no catch. On any failure the transaction is disposed without Commit, so nothing
        ' is added and the exception reaches the caller.
        Using acTrans As Transaction = acDoc.TransactionManager.StartTransaction
            Dim oBTBL As BlockTable = acTrans.GetObject(acCurDb.BlockTableId, OpenMode.ForRead)
            Dim oBTR As BlockTableRecord = acTrans.GetObject(oBTBL(BlockTableRecord.PaperSpace), OpenMode.ForWrite)
            Using acText As New DBText()
                acText.Justify = justification
                acText.SetDatabaseDefaults()
                acText.TextStyleId = GetAcadTextStyle(txtStyle)
                ' A style height of zero is replaced by defaulttextsize.
                If GetAcadTextStyleSize(txtStyle) = 0 Then
                    acText.Height = defaulttextsize
                Else
                    acText.Height = GetAcadTextStyleSize(txtStyle)
                End If
                acText.TextString = strText
                acText.Layer = layername
                acText.Position = pPoint
                ' The rotation is in whole degrees about the insertion point.
                matReverseRotate = Matrix3d.Rotation(DegreesToRadians(iRotationAngle), Vector3d.ZAxis, pPoint)
                acText.TransformBy(matReverseRotate)
                MakeTextElement = oBTR.AppendEntity(acText)
                acTrans.AddNewlyCreatedDBObject(acText, True)
                acTrans.Commit()
            End Using
        End Using
    End Function

    ''' <summary>
    ''' This returns the transform matrix that converts any point in model space
    ''' (only if it lies on the plane of the passed in viewport) to the coordinate
    ''' system of the paper space the viewport lies in. 
    ''' </summary>
    ''' <param name="vp">The viewport</param>
    ''' <returns></returns>
    Public Function ModelToPaper(ByVal vp As Viewport) As Matrix3d
        Try
            ' Let me draw a diagram...
            '
            '                                                  TOP
            '                               ------------- (1,1,h)
            '                              /            /|
            '                             /            / |
            '                            /------------/  |
            '                            | |          |  |
            '                            | ~~~~~~~~(3)|~~~~~~~~~~(2)
            '                            | |          |  |
            '                            | |          |/ VIEW
            '                            O |----------/> DIR
            '                            |(0,0, 0) (1,0,0) RIGHT
            '                            |
            '                            |
            '                            |
            '                            |
            '                            |
            '                         FRONT

            ' (0,0,0), (1,0,0), (1,1,h) and (0,0,h) lay on a plane parallel to the viewport
            ' As we are looking down the view direction (from the viewport's target to its
            ' center point) the view right and view up vectors define the x and y axes of the
            ' coordinate axes. We'll put that at the target point to get our transform to UCS.

            Dim vDir As Vector3d = vp.ViewDirection
            Dim ptViewCenter As Point2d = vp.ViewCenter
            Dim ptCenter As New Point3d(ptViewCenter.X, ptViewCenter.Y, 0)
            Dim ptTarget As Point3d = vp.ViewTarget
            Dim ptCenterPt As Point3d = vp.CenterPoint
            Dim dAngle As Double = -vp.TwistAngle
            Dim dHeight As Double = vp.ViewHeight

            Dim dVpHgt As Double = vp.Height
            Dim dVpWid As Double = vp.Width

            ' For example, a ViewHeight of 200 model units in a viewport 50 units high gives a
            ' ratio of 4. A viewport height of zero gives Infinity here, not an exception.
            Dim dViewRatio As Double = dHeight / dVpHgt
            Dim dViewportlens As Double = vp.LensLength

            ' Bring the best normal as close as possible to the world z-axis and still be
            ' perpendicular to the view direction since this guarantees that our viewport
            ' is as upright on the screen as possible.
            Dim vVpNorm As Vector3d = vDir.GetNormal()
            ' This cross product is zero when the view direction is parallel to Z, as in a plan
            ' view. The branches below then fall back to fixed axes.
            Dim vVpRight As Vector3d = Vector3d.ZAxis.CrossProduct(vDir)
            Dim vVpUp As Vector3d

            If Not vVpRight.IsZeroLength() Then
                vVpRight = vVpRight.GetNormal()
                vVpUp = vVpNorm.CrossProduct(vVpRight)
            ElseIf vVpNorm.Z < 0 Then ' we're looking at the bottom of the plan
                vVpRight = Vector3d.XAxis * -1 '(-1, 0, 0)
                vVpUp = Vector3d.YAxis
                vVpNorm = Vector3d.ZAxis * -1 '(0, 0, -1)
            Else ' we're looking at the top of the plan
                vVpRight = Vector3d.XAxis ' (1, 0, 0)
                vVpUp = Vector3d.YAxis
                vVpNorm = Vector3d.ZAxis
            End If

            ' Now we need a transform that will take us from our plan area to the
            ' source directly above and looking down (assuming 0 degrees for the
            ' view twist) another to rotate us about our center (to account for the
            ' twist) and yet another to go from our reposition source to the actual
            ' location on screen (including view direction - which sets which way
            ' the z-axis will point).

            ' Do the scaling first
            Dim matTemp As Matrix3d = Matrix3d.Displacement(Point3d.Origin - ptCenterPt)
            ' PreMultiplyBy applies its argument after the matrix it is called on, so this moves
            ' ptCenterPt to the origin and then scales about the origin.
            matTemp = matTemp.PreMultiplyBy(Matrix3d.Scaling(dViewRatio, Point3d.Origin))

            ' Translate back to the center (but sitting on the plan)
            Dim matPlanToVpCenter As Matrix3d = Matrix3d.Displacement(ptCenter - Point3d.Origin)

            ' And the rotate and then reposition our plan plane and view direction
            Dim matUcsVpCenter As Matrix3d = Matrix3d.AlignCoordinateSystem(
            Point3d.Origin, Vector3d.XAxis, Vector3d.YAxis, Vector3d.ZAxis,
            Point3d.Origin, vVpRight, vVpUp, vVpNorm
        )

            matPlanToVpCenter = matUcsVpCenter.PreMultiplyBy(matPlanToVpCenter)
            matPlanToVpCenter = Matrix3d.Displacement(ptTarget - Point3d.Origin).PreMultiplyBy(matPlanToVpCenter)

            ' Now we twist around our view direction so that we're 'upright'
            matPlanToVpCenter = Matrix3d.Rotation(dAngle, vVpNorm, ptTarget).PreMultiplyBy(matPlanToVpCenter)
            Dim matPerspective As Matrix3d = Matrix3d.Identity

            ' Determine whether the viewport is in perspective mode and, if so, use the lens length to help create the matrix.
            If vp.PerspectiveOn Then
                Dim dHpHt As Double = dHeight
                Dim dHpWid As Double = dVpWid / dVpHgt
                Dim dViewAngle As Double = 1 / 42

                Dim dHalfView As Double = dHpHt * dViewportlens * Math.Sqrt(1 + dHpWid * dHpWid) * dViewAngle
                Dim dTarget As Double = vDir.Length()

                ' Assuming that the point is moved back just so that the view contains the
                ' whole composition, then defining a point at a distance equivalent to how
                ' far back we've been pushed.
                Dim dD As Double = dTarget - dHalfView


                ' Now define a matrix which mirrors that in the front clipping plane
                Dim persp = New Double(15) {}
                persp(0) = 1.0
                persp(1) = 0.0
                persp(2) = 0.0
                persp(3) = 0.0
                persp(4) = 0.0
                persp(5) = 1.0
                persp(6) = 0.0
                persp(7) = 0.0
                persp(8) = 0.0
                persp(9) = 0.0
                persp(10) = (dHalfView - dD) / dHalfView
                persp(11) = dD * (dTarget - dHalfView) / dHalfView
                persp(12) = 0.0
                persp(13) = 0.0
                persp(14) = -1.0 / dHalfView
                persp(15) = dTarget / dHalfView

                matPerspective = New Matrix3d(persp)

            End If

            ' Steps apply right to left: undo the plan-to-view placement, then apply the
            ' perspective, then undo the centre scaling.
            Dim matModelToView As Matrix3d = matTemp.Inverse().PreMultiplyBy(
            matPerspective.PreMultiplyBy(matPlanToVpCenter.Inverse())
        )

            Return matModelToView

        Catch ex As Autodesk.AutoCAD.Runtime.Exception
            ' Callers get the exception rather than a matrix that PaperToModel could not invert.
            Throw
        End Try
    End Function
    Public Sub ModifyStyle(name As String, FontName As String)
        Dim doc As Document = Application.DocumentManager.MdiActiveDocument
        Dim db As Database = doc.Database
        Dim ed As Editor = doc.Editor

        Using trans As Transaction = db.TransactionManager.StartTransaction()
            Try
                Dim acTexSty As TextStyleTable = TryCast(trans.GetObject(db.TextStyleTableId, OpenMode.ForRead), TextStyleTable)
                For Each tsymbol As ObjectId In acTexSty
                    Dim tstyle As TextStyleTableRecord = TryCast(trans.GetObject(tsymbol, OpenMode.ForWrite), TextStyleTableRecord)
                    ' The match ignores case, and only the first matching style is changed.
                    If name.ToUpper = tstyle.Name.ToUpper Then
                        Dim oldfnt As Autodesk.AutoCAD.GraphicsInterface.FontDescriptor = tstyle.Font
                        ' Only the typeface changes. Bold, italic, character set and pitch are
                        ' copied from the old font.
                        Dim newfnt As New Autodesk.AutoCAD.GraphicsInterface.FontDescriptor(FontName, oldfnt.Bold, oldfnt.Italic, oldfnt.CharacterSet, oldfnt.PitchAndFamily)
                        tstyle.Font = newfnt
                        doc.Editor.Regen()
                        ed.Regen()
                        Exit For
                    End If
                Next
                trans.Commit()
            Catch ex As Autodesk.AutoCAD.Runtime.Exception
                Throw
            End Try
        End Using
    End Sub

    Public Sub MoveObject(ByVal ent As Entity, Optional ByVal XVal As Double = 0, Optional ByVal YVal As Double = 0, Optional ByVal ZVal As Double = 0)
        Dim doc As Document = Application.DocumentManager.MdiActiveDocument
        Dim db As Database = doc.Database
        Dim ed As Editor = doc.Editor

        ' Start the transaction
        Using myTrans As Transaction = db.TransactionManager.StartTransaction()
            Dim oBTBL As BlockTable = myTrans.GetObject(db.BlockTableId, OpenMode.ForRead)

            Dim oBTR As BlockTableRecord = myTrans.GetObject(oBTBL(BlockTableRecord.ModelSpace), OpenMode.ForWrite)

            Dim ent2 As Entity = myTrans.GetObject(ent.ObjectId, OpenMode.ForRead)
            ent2.UpgradeOpen()

            Dim npointlocation As New Point3d(0, 0, 0)

            Dim displacementvector As Vector3d
            ' The vector from the origin to (XVal, YVal, ZVal) equals those offsets. With the
            ' defaults of zero, the entity is not moved.
            displacementvector = npointlocation.GetVectorTo(New Point3d(XVal, YVal, ZVal))

            ent2.TransformBy(Matrix3d.Displacement(displacementvector))
            ent2.DowngradeOpen()

            ' Commit the changes
            myTrans.Commit()
            ed.UpdateScreen()
        End Using
    End Sub

    Function NormalizeVector(ByVal vec As Vector3d) As Vector3d
        ' A zero-length vector makes len zero, and every component becomes NaN. For example, (3,
        ' 4, 0) has length 5 and gives (0.6, 0.8, 0).
        Dim len As Double = Math.Sqrt(vec.X * vec.X + vec.Y * vec.Y + vec.Z * vec.Z)
        Dim xval As Double = vec.X / len
        Dim yval As Double = vec.Y / len
        Dim zval As Double = vec.Z / len
        NormalizeVector = New Vector3d(xval, yval, zval)
    End Function

    Public Sub openDWG(ByVal dwgname As String, Optional ByVal isreadonly As Boolean = False)
        ' All exceptions are swallowed, so a failed open gives the caller no sign of failure.
        Try
            Dim docmgr As DocumentCollection = Application.DocumentManager
            Dim doc As Document = Application.DocumentManager.MdiActiveDocument
            Dim db As Database = If(doc IsNot Nothing, doc.Database, Nothing)
            If isreadonly = False Then
                docmgr.Open(dwgname, False)
            Else
                docmgr.Open(dwgname, True) ' Open the drawing read-only
            End If
            docmgr = Application.DocumentManager

            ' Only a document whose Name equals dwgname exactly is made active here.
            For x As Integer = 0 To docmgr.Count - 1
                Dim tmpdoc As Document = docmgr(x)
                If tmpdoc.Name = dwgname Then
                    docmgr.MdiActiveDocument = tmpdoc
                End If
            Next
            ZoomExtends()


        Catch ex As Autodesk.AutoCAD.Runtime.Exception
        Catch ex2 As Exception
        End Try

    End Sub

    Public Function PaperToModel(ByVal vp As Viewport) As Matrix3d
        Return ModelToPaper(vp).Inverse
    End Function
    Public Function PointIsInPolygon(ByVal polygon As System.Drawing.Point() _
    , ByVal target_point As System.Drawing.Point) As Boolean
        ' GraphicsPath defaults to alternate (even-odd) fill, so areas that overlap twice in a
        ' self-crossing polygon test as outside.
        Dim ngraphicsPath As New System.Drawing.Drawing2D.GraphicsPath()
        ngraphicsPath.AddPolygon(polygon)
        Return ngraphicsPath.IsVisible(target_point)
    End Function
    Public Function PolarPoint(ByVal basepoint As Point2d, ByVal angle As Double, ByVal distance As Double) As Point2d
        Dim po As New Point2d
        po = PolarPoints(basepoint, angle, distance)
        PolarPoint = po
    End Function
    Public Function PolarPoint(ByVal basepoint As Point3d, ByVal angle As Double, ByVal distance As Double) As Point3d
        Dim po As New Point3d
        ' The angle is in radians, measured counterclockwise from +X, and Z is kept. For example,
        ' base (1, 2), angle pi/2 and distance 3 give (1, 5).
        po = New Point3d(basepoint.X + distance * Math.Cos(angle), basepoint.Y + distance * Math.Sin(angle), basepoint.Z)
        PolarPoint = po
    End Function
    Public Function PolarPoints(ByVal pPt As Point2d, ByVal dAng As Double, ByVal dDist As Double)
        Return New Point2d(pPt.X + dDist * Math.Cos(dAng), pPt.Y + dDist * Math.Sin(dAng))
    End Function
    Public Function PolarPoints(ByVal pPt As Point3d _
                   , ByVal dAng As Double, ByVal dDist As Double)
        Return New Point3d(pPt.X + dDist * Math.Cos(dAng), pPt.Y + dDist * Math.Sin(dAng), pPt.Z)
    End Function
    Public Function PolygonArea(ByVal points() As Point2d) As Single
        ' The result is narrowed to Single, which keeps about seven significant digits.
        Return Math.Abs(SignedPolygonArea(points))
    End Function
    Public Sub PurgeAllLayers()
        Try
            Dim doc As Document = Application.DocumentManager.MdiActiveDocument
            Dim db As Database = doc.Database
            Using acTrans As Transaction = db.TransactionManager.StartTransaction()
                Try
                    Dim acLyrTbl As LayerTable

                    acLyrTbl = TryCast(acTrans.GetObject(db.LayerTableId,
                                                 OpenMode.ForRead), LayerTable)
                    ' Create a collection to hold the layer
                    ' table record Ids (and names)
                    Dim acObjIdColl As ObjectIdCollection = New ObjectIdCollection

                    For Each acObjId As ObjectId In acLyrTbl
                        ' Add each layer table record to our ID collection
                        acObjIdColl.Add(acObjId)
                    Next
                    ' Purge removes from the collection every ID that is still referenced, so the
                    ' loop below erases only unreferenced layers. Any failed Erase lands in the
                    ' catch before Commit, so no layer is erased at all.
                    db.Purge(acObjIdColl)

                    ' Iterate through the non-purgeable layers and
                    ' attempt to delete them
                    For Each acObjId As Object In acObjIdColl
                        Dim acObj As DBObject = acTrans.GetObject(CType(acObjId, ObjectId),
                                                                  OpenMode.ForWrite)

                        ' If and when the Erase call is succesful then
                        ' the layer has been purged
                        acObj.Erase()
                    Next

                    ' Commit the changes
                    acTrans.Commit()
                Catch ex As Autodesk.AutoCAD.Runtime.Exception
                End Try
            End Using

        Catch ex As Autodesk.AutoCAD.Runtime.Exception
        Catch ex2 As Exception
        End Try

    End Sub
    Public Sub PurgeAllTextStyles()
        Try
            Dim doc As Document = Application.DocumentManager.MdiActiveDocument
            Dim db As Database = doc.Database

            Using acTrans As Transaction = db.TransactionManager.StartTransaction
                Try
                    Dim acTextStyleTbl As TextStyleTable

                    acTextStyleTbl = acTrans.GetObject(db.TextStyleTableId,
                                                       OpenMode.ForWrite)

                    ' Create a collection to hold the text style
                    ' table record Ids (and names)
                    Dim acObjIdColl As New ObjectIdCollection

                    For Each acObjId As ObjectId In acTextStyleTbl
                        ' Add each text style table record to our ID collection
                        acObjIdColl.Add(acObjId)
                    Next

                    ' Purge keeps only unreferenced styles in the collection. One failing Erase
                    ' skips the Commit, and every erase is then rolled back.
                    db.Purge(acObjIdColl)

                    ' Iterate through the non-purgeable text styles and
                    ' attempt to delete them
                    For Each acObjId As Object In acObjIdColl

                        Dim acObj As DBObject = acTrans.GetObject(CType(acObjId, ObjectId),
                                                                  OpenMode.ForWrite)

                        ' If and when the Erase call is succesful then
                        ' the text style has been purged
                        acObj.Erase()

                    Next

                    acTrans.Commit()
                Catch ex As Autodesk.AutoCAD.Runtime.Exception
                End Try
            End Using

        Catch ex As Autodesk.AutoCAD.Runtime.Exception
        Catch ex2 As Exception
        End Try
    End Sub

End Module
