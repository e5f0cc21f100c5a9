' Helpers in the shared AcadUtil module that act on the active AutoCAD document. They set
' attribute text on block references inside a block table record, fill a match-column list from
' global drawing attributes, write or read one string of extended data on an entity, and change
' the current view. Each method opens its own transaction. The zoom routines work out a view
' width, height and center and pass a changed ViewTableRecord to the editor's SetCurrentView;
' ZoomToSelectEntity, ZoomToEntity and ZoomExtends end in ZoomToWindow. Several methods swallow
' exceptions and return a default instead.
Imports System.Collections.ObjectModel
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports PMLJson


Partial Public Module AcadUtil

#Region "Others"

	' Attributes are contained within a block which is within a block which is in the dwg.
	Public Function UpdateAttributesInBlock(ByVal btrId As ObjectId, ByVal blockhandle As String,
	ByVal blockName As String, ByVal attbName As String, ByVal attbValue As String) As Integer
		' Counts the attribute references changed and is returned after commit; the result is 0
		' both when nothing matched and when any exception was caught.
		Dim updated As Integer = 0
		Try
			Dim acDoc As Document = Application.DocumentManager.MdiActiveDocument
			Using tr As Transaction = acDoc.TransactionManager.StartTransaction()
				Dim btr As BlockTableRecord = TryCast(tr.GetObject(btrId, OpenMode.ForRead), BlockTableRecord)
				' Only entities owned by btr that are block references are examined; they are
				' opened ForRead.
				For Each oid As ObjectId In btr
					Dim ent As Entity = TryCast(tr.GetObject(oid, OpenMode.ForRead), Entity)
					Dim br As BlockReference = TryCast(ent, BlockReference)
					If Not IsNothing(br) Then
						Dim innerbtr As BlockTableRecord = TryCast(tr.GetObject(br.BlockTableRecord, OpenMode.ForRead), BlockTableRecord)
						' The inner definition must match on both filters: its handle string
						' compared exactly, and its uppercased name. So blockName, and attbName
						' below, only match when passed in uppercase.
						If innerbtr.Handle.ToString = blockhandle Then
							If innerbtr.Name.ToUpper = blockName Then
								For Each attrRefId As ObjectId In br.AttributeCollection
									Dim ad As DBObject = tr.GetObject(attrRefId, OpenMode.ForRead)
									Dim ar As AttributeReference = TryCast(ad, AttributeReference)
									If Not IsNothing(ar) Then
										If ar.Tag.ToUpper = attbName Then
											' Only the matching attribute is opened for write. If
											' an exception escapes before Commit, disposing the
											' transaction aborts it, so no edits are kept.
											ar.UpgradeOpen()
											ar.TextString = attbValue
											ar.DowngradeOpen()
											' Example: three references to the block, each
											' carrying the tag once, return 3.
											updated += 1
										End If
									End If
								Next
							End If
						End If
					End If
				Next
				tr.Commit()
			End Using
			Return updated
		Catch ex As Autodesk.AutoCAD.Runtime.Exception
			Return 0
		Catch ex As System.Exception
			Return 0
		End Try
	End Function

	Public Sub UpdateAttributesInDatabase(ByVal db As Database, ByVal blockName As String, ByVal attbName As String, ByVal attbValue As String)
		Try
			Dim acDoc As Document = Application.DocumentManager.MdiActiveDocument
			Dim ed As Editor = acDoc.Editor
			Dim mspaceId As ObjectId
			Dim pspaceId As ObjectId
			' This transaction only reads the two space ids. It is committed before the updates,
			' because each update opens its own transaction.
			Using tr As Transaction = db.TransactionManager.StartTransaction()
				'Access the Block table
				Dim acBlkTbl As BlockTable = CType(tr.GetObject(db.BlockTableId, OpenMode.ForRead), BlockTable)
				'Get the Model Space block
				mspaceId = acBlkTbl(BlockTableRecord.ModelSpace)
				'Get the Paper Space block        
				pspaceId = acBlkTbl(BlockTableRecord.PaperSpace)
				tr.Commit()
			End Using
			'Update the attributes in Model space
			UpdateAttributesInBlock(mspaceId, blockName, attbName, attbValue)
			'Update the attributes in Paper space
			UpdateAttributesInBlock(pspaceId, blockName, attbName, attbValue)

			' Regen redraws the drawing so the new attribute text is displayed. Both catches
			' rethrow to the caller unchanged.
			ed.Regen()
		Catch ex As Autodesk.AutoCAD.Runtime.Exception
			Throw
		Catch ex As System.Exception
			Throw
		End Try
	End Sub

	Public Sub UpdateTagInfoMatchColumn(ByRef mc As ObservableCollection(Of String))
		Try
			' The "Don't Match" entry is added on every call without a duplicate check, so calling
			' twice on one collection adds it twice.
			mc.Add("Don't Match")
			If Not IsNothing(Globals.DwgAttributes) Then
				For i = 0 To Globals.DwgAttributes.Count - 1
					If Not Globals.DwgAttributes.Item(i).IsUsed Then
						' Only attributes not yet used are offered, and each name appears once.
						If mc.IndexOf(Globals.DwgAttributes.Item(i).Name) < 0 Then
							mc.Add(Globals.DwgAttributes.Item(i).Name)
						End If
					End If
				Next
			End If
		Catch ex As Autodesk.AutoCAD.Runtime.Exception
		Catch ex As System.Exception
		End Try
	End Sub

	''' <summary>
	''' Reads the layer table and the editor's current viewport id and changes no objects. It
	''' commits only when the layer exists and a viewport object is current.
	''' </summary>
	Public Sub VPFreezeandThaw(ByVal layername As String)
		Dim acDoc As Document = Application.DocumentManager.MdiActiveDocument
		Dim acEd As Editor = acDoc.Editor
		Dim acCurDb As Database = acDoc.Database
		Dim acTransMgr As Autodesk.AutoCAD.ApplicationServices.TransactionManager = acCurDb.TransactionManager
		Dim acTrans As Transaction = acTransMgr.StartTransaction()

		Using acTrans
			Try
				Dim acLayerTblId As ObjectId = acCurDb.LayerTableId
				Dim acLayerId As ObjectId
				Dim acLayerTbl As LayerTable = CType(acTrans.GetObject(acLayerTblId, OpenMode.ForRead), LayerTable)
				If acLayerTbl.Has(layername) Then
					Dim acObjIdColl As ObjectIdCollection = New ObjectIdCollection()
					acObjIdColl.Add(acLayerId)
					'Check to see if the current viewport is default model space, if it is we exit so users do not screw up the model space wideview
					If acEd.CurrentViewportObjectId.IsNull Then
						' Leaving inside the Using still disposes the transaction, which ends it
						' without a commit.
						Exit Sub
					End If
					acTrans.Commit()
				End If
			Catch ex As Autodesk.AutoCAD.Runtime.Exception

			End Try
		End Using
	End Sub

	''' <summary>
	''' With Read False it registers appName if needed and stores xdataStr as the entity's xdata for
	''' that app. With Read True it only returns what is stored. Either way the entity is opened
	''' ForWrite.
	''' </summary>
	Public Function XDataForObject(ByVal objid As ObjectId, ByVal appName As String, ByVal xdataStr As String, Optional ByVal Read As Boolean = False) As ResultBuffer
		Dim rb As ResultBuffer
		Dim db As Database = Application.DocumentManager.MdiActiveDocument.Database
		Using trans As Transaction = db.TransactionManager.StartTransaction()
			Dim ent As Entity = trans.GetObject(objid, OpenMode.ForWrite)
			If Not Read Then
				Dim rat As RegAppTable = trans.GetObject(db.RegAppTableId, OpenMode.ForRead)
				' AutoCAD rejects xdata whose application name is not in the RegAppTable, so the
				' name is added first.
				If Not rat.Has(appName) Then
					Dim ratr As New RegAppTableRecord
					ratr.Name = appName
					rat.UpgradeOpen()
					rat.Add(ratr)
					trans.AddNewlyCreatedDBObject(ratr, True)
				End If

				rb = New ResultBuffer
				Using rb
					' Group code 1001 carries the application name and 1000 the string. Assigning
					' XData replaces this application's existing data on the entity.
					rb.Add(New TypedValue(1001, appName))
					rb.Add(New TypedValue(1000, xdataStr))
					ent.XData = rb
				End Using
				' The buffer built above is disposed at End Using, so the stored data is read back
				' to give the caller a live buffer.
				rb = ent.GetXDataForApplication(appName)

				trans.Commit()
			Else
				' Read mode makes no changes and does not commit. The result is Nothing when the
				' entity has no data for appName.
				rb = ent.GetXDataForApplication(appName)
			End If

			trans.Dispose()
		End Using
		Return rb
	End Function

	Public Sub ZoomToSelectEntity()
		Dim acEd As Editor = Application.DocumentManager.MdiActiveDocument.Editor

		' Prompt the user to select one entity
		Dim acPEO As New PromptEntityOptions("Select an entity: ")
		' An empty Enter is refused. Cancelling gives a non-OK status, and then nothing happens.
		acPEO.AllowNone = False
		Dim acSSPrEnt As PromptEntityResult = acEd.GetEntity(acPEO)

		' If the user selects an entity
		If acSSPrEnt.Status = PromptStatus.OK Then
			' Zoom to the entity
			ZoomToEntity(acSSPrEnt.ObjectId)
		End If
	End Sub

	Public Sub ZoomToEntity(ByVal entityId As ObjectId)
		Dim acDoc As Document = Application.DocumentManager.MdiActiveDocument
		Dim acDB As Database = acDoc.Database

		Using acTrans As Transaction = acDB.TransactionManager.StartTransaction()
			Try
				Dim ent As Entity = acTrans.GetObject(entityId, OpenMode.ForRead)
				' Only the X and Y of the extents are passed on. They go to ZoomToWindow without
				' any view-direction transform.
				Dim extents As Extents3d = ent.GeometricExtents
				' Zoom to the entity
				ZoomToWindow(New Point2d(extents.MinPoint.X, extents.MinPoint.Y), New Point2d(extents.MaxPoint.X, extents.MaxPoint.Y))
				acTrans.Commit()
			Catch ex As Autodesk.AutoCAD.Runtime.Exception
				acDoc.LockMode(False)
			End Try
		End Using
	End Sub

	''' <summary>
	''' If pMin and pMax are both the origin, the drawing extents are used. A non-origin pCenter
	''' keeps the current view size and recenters on it. A nonzero dFactor scales the size, while 0
	''' leaves the size alone.
	''' </summary>
	Public Sub Zoom(ByVal pMin As Point3d, ByVal pMax As Point3d, ByVal pCenter As Point3d, ByVal dFactor As Double)
		Dim acDoc As Document = Application.DocumentManager.MdiActiveDocument
		Dim acCurDb As Database = acDoc.Database

		' CVPORT is 1 when paper space itself is active on a layout.
		Dim lCurView As Integer = Convert.ToInt32(Application.GetSystemVariable("CVPORT"))

		If acCurDb.TileMode = True Then
			If pMin.Equals(New Point3d()) And pMax.Equals(New Point3d()) Then
				pMin = acCurDb.Extmin
				pMax = acCurDb.Extmax
			End If
		Else
			' On a layout the paper space extents are used in paper space, and the model extents
			' inside a floating viewport.
			If lCurView = 1 Then
				If pMin.Equals(New Point3d()) And pMax.Equals(New Point3d()) Then
					pMin = acCurDb.Pextmin
					pMax = acCurDb.Pextmax
				End If
			Else
				If pMin.Equals(New Point3d()) And pMax.Equals(New Point3d()) Then
					pMin = acCurDb.Extmin
					pMax = acCurDb.Extmax
				End If
			End If
		End If

		Using acTrans As Transaction = acCurDb.TransactionManager.StartTransaction()
			Using acView As ViewTableRecord = acDoc.Editor.GetCurrentView()
				Dim extents As Extents3d

				Dim matWCS2DCS As Matrix3d
				' The matrix is built as display-to-world and becomes world-to-display only after
				' the Inverse call.
				matWCS2DCS = Matrix3d.PlaneToWorld(acView.ViewDirection)
				matWCS2DCS = Matrix3d.Displacement(acView.Target - Point3d.Origin) * matWCS2DCS
				matWCS2DCS = Matrix3d.Rotation(-acView.ViewTwist, acView.ViewDirection, acView.Target) * matWCS2DCS

				If pCenter.DistanceTo(Point3d.Origin) <> 0 Then
					' Example: with a current view of 100 by 50 and pCenter at (10,20), pMin is
					' (-40,-5) and pMax is (60,45).
					pMin = New Point3d(pCenter.X - (acView.Width / 2), pCenter.Y - (acView.Height / 2), 0)
					pMax = New Point3d((acView.Width / 2) + pCenter.X, (acView.Height / 2) + pCenter.Y, 0)
				End If

				' A temporary line turns two corners given in any order into axis-aligned extents.
				Using acLine As Line = New Line(pMin, pMax)
					extents = New Extents3d(acLine.Bounds.Value.MinPoint, acLine.Bounds.Value.MaxPoint)
				End Using

				Dim dViewRatio As Double
				dViewRatio = (acView.Width / acView.Height)

				matWCS2DCS = matWCS2DCS.Inverse()
				extents.TransformBy(matWCS2DCS)

				Dim width As Double
				Dim height As Double
				Dim center As Point2d

				If pCenter.DistanceTo(Point3d.Origin) <> 0 Then
					width = acView.Width
					height = acView.Height

					' pCenter is converted into display coordinates only when dFactor is 0.
					If dFactor = 0 Then
						pCenter = pCenter.TransformBy(matWCS2DCS)
					End If

					center = New Point2d(pCenter.X, pCenter.Y)
				Else
					width = extents.MaxPoint.X - extents.MinPoint.X
					height = extents.MaxPoint.Y - extents.MinPoint.Y
					center = New Point2d(((extents.MaxPoint.X + extents.MinPoint.X) * 0.5), ((extents.MaxPoint.Y + extents.MinPoint.Y) * 0.5))
				End If

				' A window wider than the view ratio gets its height raised. Example: width 200,
				' height 50 and ratio 2 give height 100. A taller window keeps its size.
				If width > (height * dViewRatio) Then height = width / dViewRatio

				' The size is applied only for a nonzero dFactor, so 1.1 adds a tenth of margin
				' and 0 only recenters.
				If dFactor <> 0 Then
					acView.Height = height * dFactor
					acView.Width = width * dFactor
				End If

				acView.CenterPoint = center

				acDoc.Editor.SetCurrentView(acView)
			End Using

			acTrans.Commit()
		End Using
	End Sub

	Public Sub ZoomExtends()
		Try
			Dim aDB As Database = Application.DocumentManager.MdiActiveDocument.Database
			' Zooms to the database extents through ZoomToWindow, then calls the late-bound
			' ZoomExtents on the application object. Errors are ignored.
			ZoomToWindow(New Point2d(aDB.Extmin.X, aDB.Extmin.Y), New Point2d(aDB.Extmax.X, aDB.Extmax.Y))
			Dim objAcad = Application.AcadApplication
			objAcad.ZoomExtents()
		Catch ex As Autodesk.AutoCAD.Runtime.Exception
		Catch ex As System.Exception
		End Try
	End Sub

	''' <summary>
	''' idCol must hold at least one id, because Item(0) seeds the extents.
	''' </summary>
	Public Sub ZoomObjects(ByVal idCol As List(Of ObjectId))
		Dim acDoc As Document = Application.DocumentManager.MdiActiveDocument
		Dim acCurDb As Database = acDoc.Database
		Dim acEd As Editor = acDoc.Editor

		Using acTrans As Transaction = acCurDb.TransactionManager.StartTransaction()
			Using acView As ViewTableRecord = acEd.GetCurrentView()


				Dim matWCS2DCS As Matrix3d
				matWCS2DCS = Matrix3d.PlaneToWorld(acView.ViewDirection)
				matWCS2DCS = Matrix3d.Displacement(acView.Target - Point3d.Origin) * matWCS2DCS
				matWCS2DCS = Matrix3d.Rotation(-acView.ViewTwist, acView.ViewDirection, acView.Target) * matWCS2DCS


				matWCS2DCS = matWCS2DCS.Inverse()

				Dim acEnt As Entity = acTrans.GetObject(idCol.Item(0), OpenMode.ForRead)
				Dim extents As Extents3d = acEnt.GeometricExtents

				' The first entity is added again, which leaves the union unchanged.
				For Each id As ObjectId In idCol
					acEnt = acTrans.GetObject(id, OpenMode.ForRead)
					Dim acExt As Extents3d = acEnt.GeometricExtents
					extents.AddExtents(acExt)
				Next


				extents.TransformBy(matWCS2DCS)

				' The view is set to exactly the union in display coordinates, with no
				' aspect-ratio adjustment, unlike Zoom.
				acView.Width = (extents.MaxPoint.X - extents.MinPoint.X)
				acView.Height = (extents.MaxPoint.Y - extents.MinPoint.Y)
				acView.CenterPoint = New Point2d(((extents.MaxPoint.X + extents.MinPoint.X) / 2), ((extents.MaxPoint.Y + extents.MinPoint.Y) / 2))


				acEd.SetCurrentView(acView)

				acTrans.Commit()
			End Using
		End Using
	End Sub

	''' <summary>
	''' The points are used directly as view coordinates. Example: min (0,0) and max (10,4) give
	''' width 10, height 4 and center (5,2). Failures are swallowed.
	''' </summary>
	Public Sub ZoomToWindow(ByVal minPoint As Point2d, ByVal maxPoint As Point2d)
		Try
			Dim acEd As Editor = Application.DocumentManager.MdiActiveDocument.Editor
			Dim db As Database = Application.DocumentManager.MdiActiveDocument.Database

			'Zoom to the POI
			Dim viewCtr As ViewTableRecord = acEd.GetCurrentView()

			Using trans As Transaction = db.TransactionManager.StartTransaction()
				viewCtr.Width = maxPoint.X - minPoint.X
				viewCtr.Height = maxPoint.Y - minPoint.Y
				viewCtr.CenterPoint = New Point2d(minPoint.X + (viewCtr.Width / 2.0),
						minPoint.Y + (viewCtr.Height / 2.0))
				acEd.SetCurrentView(viewCtr)

				trans.Commit()
			End Using
		Catch ex As Autodesk.AutoCAD.Runtime.Exception
		Catch ex As System.Exception
		Finally

		End Try
	End Sub

	Public Sub ZoomVPToScale(ByVal vpp As Viewport, ByVal scale As Double)
		Dim db As Database = Application.DocumentManager.MdiActiveDocument.Database

		Using trans As Transaction = db.TransactionManager.StartTransaction()
			Using acLyTbl As DBDictionary = TryCast(trans.GetObject(db.LayoutDictionaryId, OpenMode.ForRead), DBDictionary)
				Dim vpID As ObjectId = vpp.ObjectId
				' The viewport is reopened by its ObjectId inside this transaction, so changes go
				' through it.
				Dim acVp As Viewport = TryCast(trans.GetObject(vpID, OpenMode.ForRead), Viewport)

				If Not acVp Is Nothing Then
					acVp.UpgradeOpen()

					' CustomScale is paper units per model unit. Example: scale 50 gives 0.02, and
					' scale must be nonzero.
					acVp.CustomScale = 1 / (scale)

					' Turns the viewport on and visible, then refreshes its display.
					acVp.Visible = True
					acVp.On = True
					acVp.UpdateDisplay()
				End If
			End Using

			trans.Commit()
		End Using
	End Sub


#End Region

End Module
