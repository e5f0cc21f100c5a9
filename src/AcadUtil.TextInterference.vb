' Moves a drawing entity step by step until a window over its bounds stops crossing other objects,
' converts points between model space and a paper-space viewport, and writes attribute values in
' nested block references. TextInterferencex slides the entity along X or Y by a fixed step.
' TextInterferenceConcentric swings MText around a centre point, widens the radius after each full
' turn, and can also keep it moving while a corner lies inside a polyline. Both commit each move
' in its own transaction and then re-read the bounds before the next test. Both translate
' functions build the same model-to-paper matrix from viewport properties: the model-space one
' applies its inverse to the first viewport of a layout, and the paper-space one applies it
' forward to a viewport passed in. UpdateAttributesInBlock recurses through block definitions,
' opening a transaction at each level.
Imports System.Collections.ObjectModel
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices.DatabaseVariables
Imports Autodesk.AutoCAD.Colors
Imports Autodesk.AutoCAD.Interop
Imports ADODB
Imports Microsoft.VisualBasic.FileIO
Partial Public Module AcadUtil


    ''' <summary>
    ''' Returns xdist when at least one move was made and 0 otherwise, since retLensth is
    ''' overwritten with the same step on every pass and not summed; for example, three moves of 2.5
    ''' return 2.5, not 7.5. The While loop ends only when the crossing list is empty or the only
    ''' other hits are allowed ones.
    ''' </summary>
    Public Function TextInterferencex(ByVal ent As Entity, ByVal xdist As Double, ByVal abovelinedist As Double, Optional ByVal ignoreBockreference As Boolean = True, Optional ByVal ishorizontal As Boolean = True) As Double
        Try
            Dim retLensth As Double = 0
            Dim doc As Document = Application.DocumentManager.MdiActiveDocument
            Dim db As Database = doc.Database
            Dim ed As Editor = doc.Editor

            Dim extents As Extents3d

            Dim stillinterference As Boolean = True
            Dim trycount As Integer = 1
            Dim capacity As Double = 0
            Dim distcount As Double = 0

            ' The first window comes from the bounds of the object passed in; later windows come
            ' from the committed database object.
            extents = ent.Bounds

            While stillinterference
                distcount = distcount + xdist
                ' The four corners of the bounding box form the crossing window; the two derived
                ' corners get Z = 0.
                Dim pltcol As New Point3dCollection
                pltcol.Add(extents.MinPoint)
                pltcol.Add(New Point3d(extents.MinPoint.X, extents.MaxPoint.Y, 0))
                pltcol.Add(extents.MaxPoint)
                pltcol.Add(New Point3d(extents.MaxPoint.X, extents.MinPoint.Y, 0))

                Dim lst As ObservableCollection(Of ObjectId) = Skyline.SelectByCrossing(pltcol)

                Dim isBlock As Boolean = False
                ' isBlock True means "nothing in the way". With two or more hits, every id other
                ' than ent is checked. If ignoreBockreference is set, a BlockReference leaves
                ' isBlock True, and any other type sets it False and stops. If ignoreBockreference
                ' is not set, the first other id sets it False. So {ent, block} ends the search,
                ' while {ent, block, line} forces a move whatever the order. A single hit counts
                ' as clear only when it is ent itself.
                For i As Integer = 0 To lst.Count - 1 Step 1
                    If lst.Count > 1 Then
                        If lst(i) <> ent.ObjectId Then
                            Dim objtype As Type = GetObjectbyID(lst(i)).GetType
                            If ignoreBockreference Then
                                If objtype.Name <> "BlockReference" Then
                                    isBlock = False
                                    Exit For
                                Else
                                    isBlock = True
                                End If
                            Else
                                isBlock = False
                                Exit For
                            End If
                        End If
                    Else
                        If lst(i) = ent.ObjectId Then
                            isBlock = True
                        End If
                    End If
                Next

                ' A move happens when something is hit and isBlock is still False. The ElseIf
                ' below catches the empty list and the clear case.
                If lst.Count > 0 And isBlock = False Then
                    Dim vec1 As Matrix3d = New Matrix3d
                    Using tr As Transaction = db.TransactionManager.StartTransaction
                        Try
                            Dim bt As BlockTable = tr.GetObject(db.BlockTableId, OpenMode.ForRead)
                            Dim btr As BlockTableRecord = tr.GetObject(bt(BlockTableRecord.ModelSpace), OpenMode.ForWrite)

                            Dim p3d As New Point3d(0, 0, 0)
                            Dim vec As Vector3d
                            ' The displacement is xdist along X, or along Y when ishorizontal is
                            ' False; a negative xdist moves left or down.
                            If ishorizontal Then
                                If xdist < 0 Then
                                    vec = p3d.GetVectorTo(New Point3d(xdist, 0, 0))
                                Else
                                    vec = p3d.GetVectorTo(New Point3d(xdist, 0, 0))
                                End If
                                retLensth = vec.X
                            Else
                                If xdist < 0 Then
                                    vec = p3d.GetVectorTo(New Point3d(0, xdist, 0))
                                Else
                                    vec = p3d.GetVectorTo(New Point3d(0, xdist, 0))
                                End If
                                retLensth = vec.Y
                            End If

                            ' The entity is opened for read and then upgraded for the
                            ' displacement. Committing before the bounds are re-read lets the next
                            ' crossing test see the new position.
                            Dim ent1 As Entity = tr.GetObject(ent.ObjectId, OpenMode.ForRead)
                            ent1.UpgradeOpen()
                            ent1.TransformBy(Matrix3d.Displacement(vec))
                            ent1.DowngradeOpen()
                            tr.Commit()
                            extents = GetObjectbyID(ent.ObjectId).Bounds

                        Catch ex As Autodesk.AutoCAD.Runtime.Exception
                            ' A failure returns 0, but moves committed on earlier passes stay in
                            ' the drawing.
                            Return 0
                        Catch ex As System.Exception
                            Return 0
                        End Try

                    End Using
                ElseIf lst.Count = 0 OrElse isBlock = True Then
                    isBlock = False
                    stillinterference = False
                End If
            End While

            Return retLensth

        Catch ex As Autodesk.AutoCAD.Runtime.Exception
            Return 0
        Catch ex As System.Exception
            Return 0
        End Try

    End Function

    ''' <summary>
    ''' Always returns 0, because retLensth is never reassigned; the result is the moved and
    ''' re-attached MText. The rotationincrement argument is replaced below by a random step, and
    ''' concincrement is added to the orbit radius after each full turn.
    ''' </summary>
    Public Function TextInterferenceConcentric(ByVal ent As MText, ByVal ctrpt As Point3d, ByVal rotationincrement As Double, ByVal concincrement As Double, Optional ByVal ignoreBockreference As Boolean = True, Optional ByVal ply As Entity = Nothing) As Double
        Try
            Dim retLensth As Double = 0
            Dim doc As Document = Application.DocumentManager.MdiActiveDocument
            Dim db As Database = doc.Database
            Dim ed As Editor = doc.Editor

            Dim extents As Extents3d

            Dim stillinterference As Boolean = True
            Dim trycount As Integer = 1
            Dim capacity As Double = 0
            Dim rotatecount As Integer = 1
            Dim rndgen As New Random
            ' Random.Next excludes its upper bound, so the step is a whole number of degrees from
            ' 40 to 54.
            rotationincrement = rndgen.Next(40, 55)
            Dim angincrement As Double = 0
            extents = ent.Bounds
            ' The orbit radius is the distance from ctrpt to the MText insertion point, and it
            ' stays fixed until a full turn is done.
            Dim ctrToent As Double = Globals.GetDistanceBetweenPoints(ctrpt, New Point3d(ent.Location.X, ent.Location.Y, ent.Location.Z))

            While stillinterference
                ' Here the corners are listed counter-clockwise: min, bottom-right, max, top-left.
                Dim pltcol As New Point3dCollection
                pltcol.Add(extents.MinPoint)
                pltcol.Add(New Point3d(extents.MaxPoint.X, extents.MinPoint.Y, 0))
                pltcol.Add(extents.MaxPoint)
                pltcol.Add(New Point3d(extents.MinPoint.X, extents.MaxPoint.Y, 0))

                Dim lst As ObservableCollection(Of ObjectId) = Skyline.SelectByCrossing(pltcol)

                Dim isBlock As Boolean = False
                ' Same test as in TextInterferencex: isBlock stays True only when every other hit
                ' is an allowed BlockReference, or when the single hit is ent itself.
                For i As Integer = 0 To lst.Count - 1 Step 1
                    If lst.Count > 1 Then
                        If lst(i) <> ent.ObjectId Then
                            Dim objtype As Type = GetObjectbyID(lst(i)).GetType
                            If ignoreBockreference Then
                                If objtype.Name <> "BlockReference" Then
                                    isBlock = False
                                    Exit For
                                Else
                                    isBlock = True
                                End If
                            Else
                                isBlock = False
                                Exit For
                            End If
                        End If
                    Else
                        If lst(i) = ent.ObjectId Then
                            isBlock = True
                        End If
                    End If
                Next

                Dim isinply As Boolean = False
                ' If any window corner lies inside ply, the text is moved even when nothing else
                ' crosses it.
                If Not IsNothing(ply) Then
                    For i As Integer = 0 To pltcol.Count - 1 Step 1
                        If IsPointInPoly(New Point2d(pltcol(i).X, pltcol(i).Y), TryCast(ply, Polyline)) Then
                            isinply = True
                            Exit For
                        End If
                    Next
                End If

                ' This Do block runs once, because Exit Do follows it; Continue Do is the only way
                ' to run the test again in the same While pass.
                Do
                    ' And binds tighter than Or, so this reads (hits and not clear) Or inside the
                    ' polygon.
                    If lst.Count > 0 And isBlock = False Or isinply = True Then
                        Dim vec1 As Matrix3d = New Matrix3d
                        Using tr As Transaction = db.TransactionManager.StartTransaction
                            Try
                                Dim bt As BlockTable = tr.GetObject(db.BlockTableId, OpenMode.ForRead)
                                Dim btr As BlockTableRecord = tr.GetObject(bt(BlockTableRecord.ModelSpace), OpenMode.ForWrite)

                                Dim p3d As New Point3d(ent.Location.X, ent.Location.Y, ent.Location.Z)
                                ' The new point is on the circle of radius ctrToent, at the
                                ' current angle plus the step. For example, with centre (0,0),
                                ' location (10,0) and a 45 degree step, it goes to about
                                ' (7.07,7.07).
                                Dim p3d2 As Point3d = PolarPoint(ctrpt, AngleFromXAxis(New Point2d(ctrpt.X, ctrpt.Y), New Point2d(ent.Location.X, ent.Location.Y)) + Globals.DegreesToRadians(rotationincrement), ctrToent)

                                Dim vec As Vector3d = p3d.GetVectorTo(p3d2)

                                Dim ent1 As Entity = tr.GetObject(ent.ObjectId, OpenMode.ForRead)
                                ent1.UpgradeOpen()
                                ent1.TransformBy(Matrix3d.Displacement(vec))
                                extents = ent1.Bounds
                                ' Text whose right edge is past the centre gets MiddleLeft. Text
                                ' lying fully left of the centre gets MiddleRight. A right edge
                                ' exactly on the centre falls to the inner Else and also gets
                                ' MiddleLeft.
                                If extents.MaxPoint.X > ctrpt.X Then
                                    ent.Attachment = AttachmentPoint.MiddleLeft
                                ElseIf extents.MinPoint.X < ctrpt.X Then
                                    If extents.MaxPoint.X < ctrpt.X Then
                                        ent.Attachment = AttachmentPoint.MiddleRight
                                    Else
                                        ent.Attachment = AttachmentPoint.MiddleLeft
                                    End If
                                End If
                                ent1.DowngradeOpen()

                                tr.Commit()
                                ' rotatecount adds up degrees, starting from 1. With 45 degree
                                ' steps, it reaches 361 after eight moves; it is then reset to 1,
                                ' and the radius grows by concincrement.
                                rotatecount = rotatecount + rotationincrement
                                If rotatecount >= 360 Then
                                    rotatecount = 1
                                    ctrToent = ctrToent + concincrement
                                End If

                            Catch ex As Autodesk.AutoCAD.Runtime.Exception
                                Return 0
                            Catch ex As System.Exception
                                Return 0
                            End Try

                        End Using
                    Else
                        ' Nothing is in the way: the loop is marked finished, and the attachment
                        ' is set once more from the final bounds.
                        isBlock = False
                        stillinterference = False

                        ' This transaction has no local Try, so a failure here reaches the outer
                        ' handlers and returns 0.
                        Using tr As Transaction = db.TransactionManager.StartTransaction
                            Dim ent1 As Entity = tr.GetObject(ent.ObjectId, OpenMode.ForRead)
                            ent1.UpgradeOpen()
                            extents = ent1.Bounds
                            If extents.MaxPoint.X > ctrpt.X Then
                                ent.Attachment = AttachmentPoint.MiddleLeft
                            ElseIf extents.MinPoint.X < ctrpt.X Then
                                If extents.MaxPoint.X < ctrpt.X Then
                                    ent.Attachment = AttachmentPoint.MiddleRight
                                Else
                                    ent.Attachment = AttachmentPoint.MiddleLeft
                                End If
                            End If
                            ent1.DowngradeOpen()
                            tr.Commit()
                            ' The window is rebuilt from the re-attached bounds, because a change
                            ' of attachment can shift the text around its insertion point.
                            extents = ent.Bounds
                            pltcol = New Point3dCollection
                            pltcol.Add(extents.MinPoint)
                            pltcol.Add(New Point3d(extents.MaxPoint.X, extents.MinPoint.Y, 0))
                            pltcol.Add(extents.MaxPoint)
                            pltcol.Add(New Point3d(extents.MinPoint.X, extents.MaxPoint.Y, 0))
                            If Not IsNothing(ply) Then
                                For i As Integer = 0 To pltcol.Count - 1 Step 1
                                    If IsPointInPoly(New Point2d(pltcol(i).X, pltcol(i).Y), TryCast(ply, Polyline)) Then
                                        isinply = True
                                        Exit For
                                    End If
                                Next
                                ' Continue Do runs the test again with isinply True, so one more
                                ' rotation is made. The While loop then ends, because
                                ' stillinterference is already False.
                                If isinply Then
                                    Continue Do
                                End If

                            Else
                                ' With no polygon to check, the search ends here. With a polygon
                                ' that holds no corner, Exit Do is reached and the While condition
                                ' ends it.
                                Exit While
                            End If

                        End Using
                    End If
                    Exit Do
                Loop

            End While
            Return retLensth

        Catch ex As Autodesk.AutoCAD.Runtime.Exception
            Return 0
        Catch ex As System.Exception
            Return 0
        End Try

    End Function

    ''' <summary>
    ''' transpt must hold at least three values. The point is mapped from paper space into model
    ''' space through the layout's first viewport, using the inverse of the model-to-paper matrix.
    ''' </summary>
    Public Function TranslatePointToModelSpace(transpt() As Double, ByVal layoutname As String) As Geometry.Point3d
        Dim pointInput As New Autodesk.AutoCAD.Geometry.Point3d(transpt(0), transpt(1), transpt(2))
        Dim pointOutput As Autodesk.AutoCAD.Geometry.Point3d
        Dim doc As Document = Application.DocumentManager.MdiActiveDocument
        Dim db As Database = doc.Database
        Dim ed As Editor = doc.Editor

        Dim paperSpaceLayout As Layout = GetLayoutByName(layoutname)
        GC.Collect()
        Dim vp As Viewport

        Using tr As Transaction = db.TransactionManager.StartTransaction()
            Try
                'get active viewport
                Dim vpids As ObjectIdCollection = paperSpaceLayout.GetViewports()
                Dim activeviewportid As ObjectId = ed.CurrentViewportObjectId
                ' Only the first id that GetViewports returns is used. If there are none, vp stays
                ' Nothing and the error is passed on to the caller.
                For Each currentvpid As ObjectId In vpids
                    ' The viewport is opened ForWrite but only its properties are read.
                    vp = tr.GetObject(currentvpid, OpenMode.ForWrite)
                    Exit For
                Next
                'format: matrix to go from modelspace to pspace: T * R * S
                Dim pspaceCenter As Geometry.Point3d = vp.CenterPoint 'viewport center in paperspace 
                Dim viewVector As Geometry.Vector3d = vp.ViewDirection 'view direction from target point
                Dim viewCtr2d As Geometry.Point2d = vp.ViewCenter 'view center (view target point) in DCS
                Dim viewTarget As Geometry.Point3d = vp.ViewTarget 'viewtarget in modelspace
                Dim viewTwist As Double = vp.TwistAngle 'twist angle
                Dim viewHeight As Double = vp.ViewHeight ' viewheight in modelspace units
                Dim viewWidth As Double = vp.ViewHeight * vp.Width / vp.Height ' viewwidth in modelspace units

                'translate modelspace coordinates to align with paperspace viewportcollectio origin
                Dim pMatrix As Geometry.Matrix3d = Geometry.Matrix3d.PlaneToWorld(viewVector)
                ' PreMultiplyBy(X) gives X times the current matrix, so each new factor is applied
                ' after the earlier ones. Here the view plane is placed at the view target.
                pMatrix = pMatrix.PreMultiplyBy(Geometry.Matrix3d.Displacement(viewTarget - Geometry.Point3d.Origin))
                ' The twist is applied last, as a rotation about the view direction through the
                ' target.
                Dim mspaceToPspaceROTMat As Geometry.Matrix3d = pMatrix.PreMultiplyBy(Geometry.Matrix3d.Rotation(-viewTwist, viewVector, viewTarget))
                ' create scale matrix to account for modelspace:paperspace ratio
                pMatrix = Geometry.Matrix3d.Displacement(pspaceCenter - New Geometry.Point3d(viewCtr2d.X, viewCtr2d.Y, 0))
                ' The scale is paper units per model unit about the viewport centre, applied after
                ' the view centre is moved onto that centre. For example, a viewport 100 units
                ' high showing 500 model units gives 0.2.
                Dim mspaceToPspaceSCLMat As Geometry.Matrix3d = pMatrix.PreMultiplyBy(Geometry.Matrix3d.Scaling(vp.Height / vp.ViewHeight, pspaceCenter))
                'translate from modelspace to paperspace
                pMatrix = mspaceToPspaceROTMat.Inverse()
                ' The full model-to-paper matrix is the scale step times the inverted placement.
                Dim mspaceToPspaceTransfMat As Geometry.Matrix3d = pMatrix.PreMultiplyBy(mspaceToPspaceSCLMat)
                'apply inverse transformation matrix to convert to modelspace
                pointOutput = pointInput.TransformBy(mspaceToPspaceTransfMat.Inverse())
                tr.Commit()
            Catch ex As Autodesk.AutoCAD.Runtime.Exception
                ed.WriteMessage("Error: ")
                ' AutoCAD errors write a short prefix to the command line and are then re-thrown
                ' unchanged.
                Throw
            Catch ex As System.Exception
                Throw
            Finally
                GC.Collect()
            End Try
        End Using
        Return pointOutput
    End Function

    ''' <summary>
    ''' Uses the given viewport's properties to map a model-space point into paper space, applying
    ''' the same matrix forward.
    ''' </summary>
    Public Function TranslatePointToPaperSpace(transpt() As Double, ByVal layoutname As String, ByVal vp As Viewport) As Geometry.Point3d
        Dim pointInput As New Autodesk.AutoCAD.Geometry.Point3d(transpt(0), transpt(1), transpt(2))
        Dim pointOutput As Autodesk.AutoCAD.Geometry.Point3d
        Dim doc As Document = Application.DocumentManager.MdiActiveDocument
        Dim db As Database = doc.Database
        Dim ed As Editor = doc.Editor

        Dim paperSpaceLayout As Layout = GetLayoutByName(layoutname)
        GC.Collect()


        Using tr As Transaction = db.TransactionManager.StartTransaction()
            Try
                'format: matrix to go from modelspace to pspace: T * R * S
                Dim pspaceCenter As Geometry.Point3d = vp.CenterPoint 'viewport center in paperspace 
                Dim viewVector As Geometry.Vector3d = vp.ViewDirection 'view direction from target point
                Dim viewCtr2d As Geometry.Point2d = vp.ViewCenter 'view center (view target point) in DCS
                Dim viewTarget As Geometry.Point3d = vp.ViewTarget 'viewtarget in modelspace
                Dim viewTwist As Double = vp.TwistAngle 'twist angle
                Dim viewHeight As Double = vp.ViewHeight ' viewheight in modelspace units
                Dim viewWidth As Double = vp.ViewHeight * vp.Width / vp.Height ' viewwidth in modelspace units

                'translate modelspace coordinates to align with paperspace viewportcollectio origin
                Dim pMatrix As Geometry.Matrix3d = Geometry.Matrix3d.PlaneToWorld(viewVector)
                pMatrix = pMatrix.PreMultiplyBy(Geometry.Matrix3d.Displacement(viewTarget - Geometry.Point3d.Origin))
                Dim mspaceToPspaceROTMat As Geometry.Matrix3d = pMatrix.PreMultiplyBy(Geometry.Matrix3d.Rotation(-viewTwist, viewVector, viewTarget))
                ' create scale matrix to account for modelspace:paperspace ratio
                pMatrix = Geometry.Matrix3d.Displacement(pspaceCenter - New Geometry.Point3d(viewCtr2d.X, viewCtr2d.Y, 0))
                Dim mspaceToPspaceSCLMat As Geometry.Matrix3d = pMatrix.PreMultiplyBy(Geometry.Matrix3d.Scaling(vp.Height / vp.ViewHeight, pspaceCenter))
                'translate from modelspace to paperspace
                pMatrix = mspaceToPspaceROTMat.Inverse()
                Dim mspaceToPspaceTransfMat As Geometry.Matrix3d = pMatrix.PreMultiplyBy(mspaceToPspaceSCLMat)
                'apply transformation matrix to convert to paperspace
                pointOutput = pointInput.TransformBy(mspaceToPspaceTransfMat)
                tr.Commit()
            Catch ex As Autodesk.AutoCAD.Runtime.Exception
                ed.WriteMessage("Error: ")
            Catch ex As System.Exception
            Finally
                GC.Collect()
            End Try
        End Using
        Return pointOutput
    End Function

    ''' <summary>
    ''' Block names and tags are upper-cased before comparison, so blockName and attbName match only
    ''' when passed in upper case. For example, "DOOR" matches a block named "door", but "Door"
    ''' matches nothing.
    ''' </summary>
    Public Sub UpdateAttributesInBlock(btRecordId As ObjectId, blockName As String, attbName As String, attbValue As String)
        Try
            Dim localDB As Database = HostApplicationServices.WorkingDatabase
            ' Each recursive call starts its own transaction while the caller's is still open.
            ' Every exception is passed on to the caller.
            Using localTransaction As Transaction = localDB.TransactionManager.StartTransaction
                Dim blockTableRecord As BlockTableRecord = DirectCast(localTransaction.GetObject(btRecordId, OpenMode.ForRead), BlockTableRecord)
                ' Iterates the entity ids stored in the block definition; entries that are not
                ' entities are skipped.
                For Each objId As ObjectId In blockTableRecord
                    Dim ent As Entity = TryCast(localTransaction.GetObject(objId, OpenMode.ForRead), Entity)
                    If ent IsNot Nothing Then
                        Dim blockReference As BlockReference = TryCast(ent, BlockReference)
                        If blockReference IsNot Nothing Then
                            Dim btr As BlockTableRecord = DirectCast(localTransaction.GetObject(blockReference.BlockTableRecord, OpenMode.ForRead), BlockTableRecord)
                            If btr.Name.ToUpper = blockName Then
                                ' Only the attributes on this reference are changed, not the
                                ' attribute definitions in its block.
                                For Each attId As ObjectId In blockReference.AttributeCollection
                                    Dim dbObj As DBObject = localTransaction.GetObject(attId, OpenMode.ForRead)
                                    Dim attRef As AttributeReference = TryCast(dbObj, AttributeReference)
                                    If attRef IsNot Nothing Then
                                        If attRef.Tag.ToUpper = attbName Then
                                            ' Each attribute is opened for read and upgraded only
                                            ' when its tag matches.
                                            attRef.UpgradeOpen()
                                            attRef.TextString = attbValue
                                            attRef.DowngradeOpen()
                                        End If
                                    End If
                                Next
                            End If
                            ' Every block reference found has its definition searched in turn,
                            ' whether or not its name matched, so matches nested at any depth are
                            ' reached.
                            UpdateAttributesInBlock(blockReference.BlockTableRecord, blockName, attbName, attbValue)
                        End If
                    End If
                Next
                ' When this is a recursive call, the commit folds into the caller's open
                ' transaction.
                localTransaction.Commit()
            End Using
        Catch ex As Autodesk.AutoCAD.Runtime.Exception
            Throw
        Catch ex As System.Exception
            Throw
        End Try

    End Sub

End Module
