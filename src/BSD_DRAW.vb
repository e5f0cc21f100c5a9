' Creates text, MText and line entities in a named layout's block through one long-lived
' transaction, tags each with an eight-value extended data buffer, and returns the entity's
' bounds; a few helpers instead draw straight into model space with their own short transactions.
' The constructor starts the shared transaction Mytrans on the active document, each Draw method
' opens the layout's block table record through it and appends the new entity there, and only
' Dispose commits it, so callers must construct, draw, then call Dispose for the drawn entities to
' persist. A text style is resolved on the first text call and reused by every later one on the
' same instance. Each Draw method adds the new ObjectId to the caller's all_oids collection, which
' SetXdata_NET can later restamp.
Imports System.Math
Imports System.Runtime.CompilerServices
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Interop.Common

Public Class BSD_DRAW
	Dim MyDwg As Document
	Dim MytransMan As Autodesk.AutoCAD.DatabaseServices.TransactionManager
	''' <summary>
	''' Started in New and kept open across all drawing calls; entities appended through it are
	''' committed only when Dispose runs.
	''' </summary>
	Public Mytrans As Transaction
	Dim MyBt As BlockTable
	Dim MyBtr As BlockTableRecord
	''' <summary>
	''' Bounds of the entity most recently drawn; a Draw call whose layout lookup fails returns this
	''' leftover value, which is the default Extents3d before any successful call.
	''' </summary>
	Dim Extm As Extents3d
	Dim acLayoutMgr As LayoutManager

	''' <summary>
	''' Set after the first CreateTextStyle call so the style is resolved once per instance; later
	''' calls reuse TextStyleid and do not read their TextStyleName argument.
	''' </summary>
	Dim Tstyle As Boolean
	Dim TextStyleid As ObjectId

	Public Sub New()
		MyDwg = Application.DocumentManager.MdiActiveDocument
		MytransMan = MyDwg.TransactionManager
		' Because the transaction is opened here and not per call, objects opened for write
		' through it stay open until Dispose commits it.
		Mytrans = MytransMan.StartTransaction
		acLayoutMgr = LayoutManager.Current
		Me.Tstyle = False
	End Sub

	''' <summary>
	''' Draws a single-line DBText into the named layout's block, tagged with extended data, and
	''' returns its bounds. The alignment becomes horizontal and vertical modes, the style is
	''' resolved once, the layout is found through the current LayoutManager, and the text is
	''' appended through Mytrans.
	''' </summary>
	Public Function DrawOwnerShipText(ByVal LayoutName As String, PT() As Double, ByVal TextStyleName As String, ByVal TextString As String, ByVal TextHeight As Double, ByVal TextRotation As Double, ByVal TextWidthFactor As Double, ByVal LayerName As String,
							ByVal xdataType() As Short, ByVal xdata() As Object, ByVal all_oids As ObjectIdCollection, Optional ByVal TextAlignment As AcAlignment = AcAlignment.acAlignmentLeft) As Extents3d
		' Change Autocad constant to .net constant
		Dim acTxtHighPos As TextHorizontalMode = TextHorizontalMode.TextLeft
		Dim acTxtVertPos As TextVerticalMode = TextVerticalMode.TextBottom
		' Cases that name no vertical position (Aligned, Fit) keep the TextBottom set above;
		' Center maps to centre-bottom, while Middle and MiddleCenter map to centre-middle.
		Select Case TextAlignment
			Case AcAlignment.acAlignmentLeft
				acTxtHighPos = TextHorizontalMode.TextLeft
				acTxtVertPos = TextVerticalMode.TextBottom
			Case AcAlignment.acAlignmentRight
				acTxtHighPos = TextHorizontalMode.TextRight
				acTxtVertPos = TextVerticalMode.TextBottom
			Case AcAlignment.acAlignmentAligned
				acTxtHighPos = TextHorizontalMode.TextAlign
			Case AcAlignment.acAlignmentTopCenter
				acTxtHighPos = TextHorizontalMode.TextCenter
				acTxtVertPos = TextVerticalMode.TextTop
			Case AcAlignment.acAlignmentTopLeft
				acTxtHighPos = TextHorizontalMode.TextLeft
				acTxtVertPos = TextVerticalMode.TextTop
			Case AcAlignment.acAlignmentTopRight
				acTxtHighPos = TextHorizontalMode.TextRight
				acTxtVertPos = TextVerticalMode.TextTop
			Case AcAlignment.acAlignmentMiddleCenter
				acTxtHighPos = TextHorizontalMode.TextCenter
				acTxtVertPos = TextVerticalMode.TextVerticalMid
			Case AcAlignment.acAlignmentMiddleLeft
				acTxtHighPos = TextHorizontalMode.TextLeft
				acTxtVertPos = TextVerticalMode.TextVerticalMid
			Case AcAlignment.acAlignmentMiddleRight
				acTxtHighPos = TextHorizontalMode.TextRight
				acTxtVertPos = TextVerticalMode.TextVerticalMid
			Case AcAlignment.acAlignmentBottomCenter
				acTxtHighPos = TextHorizontalMode.TextCenter
				acTxtVertPos = TextVerticalMode.TextBottom
			Case AcAlignment.acAlignmentBottomLeft
				acTxtHighPos = TextHorizontalMode.TextLeft
				acTxtVertPos = TextVerticalMode.TextBottom
			Case AcAlignment.acAlignmentBottomRight
				acTxtHighPos = TextHorizontalMode.TextRight
				acTxtVertPos = TextVerticalMode.TextBottom
			Case AcAlignment.acAlignmentCenter
				acTxtHighPos = TextHorizontalMode.TextCenter
				acTxtVertPos = TextVerticalMode.TextBottom
			Case AcAlignment.acAlignmentFit
				acTxtHighPos = TextHorizontalMode.TextFit
			Case AcAlignment.acAlignmentMiddle
				acTxtHighPos = TextHorizontalMode.TextCenter
				acTxtVertPos = TextVerticalMode.TextVerticalMid
			Case Else
				' Default case.
				acTxtHighPos = TextHorizontalMode.TextLeft
				acTxtVertPos = TextVerticalMode.TextBottom
		End Select

		If Me.Tstyle = False Then
			' CreateTextStyle runs in its own transaction on the working database, using
			' TextStyleName both as the style name and as the font name argument.
			TextStyleid = CreateTextStyle(TextStyleName, TextStyleName, 0)
			Me.Tstyle = True
		End If

		Dim curLayout As Layout
		' The lock is released in the outer Finally, which also runs when the inner Catch returns
		' early.
		Dim myDwLockPl = MyDwg.LockDocument

		Try
			Try
				acLayoutMgr = LayoutManager.Current
				' GetLayoutId throws for a name that matches no layout; the message is shown and
				' the previous Extm is returned without drawing anything.
				Dim curLayoutId As ObjectId = acLayoutMgr.GetLayoutId(LayoutName)
				curLayout = Mytrans.GetObject(curLayoutId, OpenMode.ForRead)
			Catch ex As Autodesk.AutoCAD.Runtime.Exception
				MsgBox(ex.Message)
				Return Extm
			End Try

			' Opening the layout's block for write through Mytrans keeps it open until Dispose, so
			' later calls can append to it too.
			Me.MyBtr = TryCast(Mytrans.GetObject(curLayout.BlockTableRecordId, OpenMode.ForWrite), BlockTableRecord)
			Me.MyBt = MyDwg.Database.BlockTableId.GetObject(OpenMode.ForRead)
			Dim dimText As New DBText
			dimText.TextStyleId = TextStyleid
			dimText.TextString = TextString
			dimText.Height = TextHeight
			dimText.Layer = LayerName
			dimText.WidthFactor = TextWidthFactor
			dimText.HorizontalMode = acTxtHighPos
			dimText.VerticalMode = acTxtVertPos
			' Only X and Y of PT are read, so PT needs at least two elements and the text always
			' sits at Z = 0.
			dimText.AlignmentPoint = New Point3d(PT(0), PT(1), 0)
			dimText.Rotation = TextRotation

			Dim doc As Document = Application.DocumentManager.MdiActiveDocument
			Dim db As Database = doc.Database

			' Eight values from four type codes: each xdataType(k) appears twice, paired first
			' with xdata(0) and then with xdata(k). With xdata = {A, B, C, D} and types {t0, t1,
			' t2, t3} the buffer is (t0,A), (t0,A), (t1,A), (t1,B), (t2,A), (t2,C), (t3,A),
			' (t3,D). Both arrays need at least four elements.
			Dim xdataValue(7) As TypedValue
			xdataValue(0) = New TypedValue(xdataType(0), xdata(0))
			xdataValue(1) = New TypedValue(xdataType(0), xdata(0))
			xdataValue(2) = New TypedValue(xdataType(1), xdata(0))
			xdataValue(3) = New TypedValue(xdataType(1), xdata(1))
			xdataValue(4) = New TypedValue(xdataType(2), xdata(0))
			xdataValue(5) = New TypedValue(xdataType(2), xdata(2))
			xdataValue(6) = New TypedValue(xdataType(3), xdata(0))
			xdataValue(7) = New TypedValue(xdataType(3), xdata(3))
			Dim rb As New ResultBuffer(xdataValue)

			' The name in xdata(0) must be in the RegAppTable before an XData buffer naming it is
			' assigned, so registration and assignment share this transaction, which nests inside
			' Mytrans; an existing name is only opened.
			Using tr As Transaction = db.TransactionManager.StartTransaction()
				Dim rat As RegAppTable = CType(tr.GetObject(db.RegAppTableId, OpenMode.ForRead), RegAppTable)
				If rat.Has(xdata(0)) Then
					Dim regAppRec As RegAppTableRecord = CType(tr.GetObject(rat(xdata(0)), OpenMode.ForWrite), RegAppTableRecord)
				Else
					' The table was opened for read, so it must be upgraded before Add can write
					' the new record.
					rat.UpgradeOpen()
					Dim racel As New RegAppTableRecord()
					racel.Name = xdata(0)
					rat.Add(racel)
					tr.AddNewlyCreatedDBObject(racel, True)
				End If

				dimText.XData = rb

				tr.Commit()
			End Using

			' Stored in Extm so the same bounds are also what a later call returns if its layout
			' lookup fails.
			Me.Extm = dimText.Bounds
			' AppendEntity returns the new ObjectId, which is collected for the caller and can be
			' passed to SetXdata_NET.
			all_oids.Add(MyBtr.AppendEntity(dimText))
			Mytrans.AddNewlyCreatedDBObject(dimText, True)

		Finally
			myDwLockPl.Dispose()
		End Try

		Return Extm
	End Function

	''' <summary>
	''' Same flow as DrawOwnerShipText, plus a colour lookup: the LayerColor stored for LayerName in
	''' the Layer table of the ADODB connection globalDbs is applied to the text, and the layer is
	''' created in the drawing when missing.
	''' </summary>
	Public Function DrawSurfFeatureText(ByVal LayoutName As String, PT() As Double, ByVal TextStyleName As String, ByVal TextString As String, ByVal TextHeight As Double,
									ByVal TextRotation As Double, ByVal TextWidthFactor As Double, ByVal LayerName As String, ByVal xdataType() As Short, ByVal xdata() As Object, ByVal all_oids As ObjectIdCollection, Optional ByVal TextAlignment As AcAlignment = AcAlignment.acAlignmentLeft) As Extents3d

		' Change Autocad constant to .net constant
		Dim acTxtHighPos As TextHorizontalMode = TextHorizontalMode.TextLeft
		Dim acTxtVertPos As TextVerticalMode = TextVerticalMode.TextBottom

		Select Case TextAlignment
			Case AcAlignment.acAlignmentLeft
				acTxtHighPos = TextHorizontalMode.TextLeft
				acTxtVertPos = TextVerticalMode.TextBottom
			Case AcAlignment.acAlignmentRight
				acTxtHighPos = TextHorizontalMode.TextRight
				acTxtVertPos = TextVerticalMode.TextBottom
			Case AcAlignment.acAlignmentAligned
				acTxtHighPos = TextHorizontalMode.TextAlign
			Case AcAlignment.acAlignmentTopCenter
				acTxtHighPos = TextHorizontalMode.TextCenter
				acTxtVertPos = TextVerticalMode.TextTop
			Case AcAlignment.acAlignmentTopLeft
				acTxtHighPos = TextHorizontalMode.TextLeft
				acTxtVertPos = TextVerticalMode.TextTop
			Case AcAlignment.acAlignmentTopRight
				acTxtHighPos = TextHorizontalMode.TextRight
				acTxtVertPos = TextVerticalMode.TextTop
			Case AcAlignment.acAlignmentMiddleCenter
				acTxtHighPos = TextHorizontalMode.TextCenter
				acTxtVertPos = TextVerticalMode.TextVerticalMid
			Case AcAlignment.acAlignmentMiddleLeft
				acTxtHighPos = TextHorizontalMode.TextLeft
				acTxtVertPos = TextVerticalMode.TextVerticalMid
			Case AcAlignment.acAlignmentMiddleRight
				acTxtHighPos = TextHorizontalMode.TextRight
				acTxtVertPos = TextVerticalMode.TextVerticalMid
			Case AcAlignment.acAlignmentBottomCenter
				acTxtHighPos = TextHorizontalMode.TextCenter
				acTxtVertPos = TextVerticalMode.TextBottom
			Case AcAlignment.acAlignmentBottomLeft
				acTxtHighPos = TextHorizontalMode.TextLeft
				acTxtVertPos = TextVerticalMode.TextBottom
			Case AcAlignment.acAlignmentBottomRight
				acTxtHighPos = TextHorizontalMode.TextRight
				acTxtVertPos = TextVerticalMode.TextBottom
			Case AcAlignment.acAlignmentCenter
				acTxtHighPos = TextHorizontalMode.TextCenter
				acTxtVertPos = TextVerticalMode.TextBottom
			Case AcAlignment.acAlignmentFit
				acTxtHighPos = TextHorizontalMode.TextFit
			Case AcAlignment.acAlignmentMiddle
				acTxtHighPos = TextHorizontalMode.TextCenter
				acTxtVertPos = TextVerticalMode.TextVerticalMid
			Case Else
				' Default case.
				acTxtHighPos = TextHorizontalMode.TextLeft
				acTxtVertPos = TextVerticalMode.TextBottom
		End Select

		If Me.Tstyle = False Then
			Me.TextStyleid = CreateTextStyle(TextStyleName, TextStyleName, 0)
			Me.Tstyle = True
		End If

		' State 0 is the ADODB closed state; the connection is opened with DwgDB as its connection
		' string only when closed, and left open afterwards for later calls.
		If globalDbs.State = 0 Then
			globalDbs.Open(DwgDB, "", "", -1)
		End If

		Dim curLayout As Layout
		Dim myDwLockPl = MyDwg.LockDocument

		Try
			Try
				acLayoutMgr = LayoutManager.Current
				Dim curLayoutId As ObjectId = acLayoutMgr.GetLayoutId(LayoutName)
				curLayout = Mytrans.GetObject(curLayoutId, OpenMode.ForRead)
			Catch ex As Autodesk.AutoCAD.Runtime.Exception
				MsgBox(ex.Message)
				Return Extm
			End Try

			Me.MyBt = MyDwg.Database.BlockTableId.GetObject(OpenMode.ForRead)
			Me.MyBtr = TryCast(Mytrans.GetObject(curLayout.BlockTableRecordId, OpenMode.ForWrite), BlockTableRecord)

			Dim dimText As New DBText
			dimText.TextStyleId = TextStyleid
			dimText.TextString = TextString
			dimText.Height = TextHeight
			' A Nothing LayerName skips the colour lookup and layer creation, leaving the text on
			' the database's default layer.
			If Not IsNothing(LayerName) Then
				' The layer name is bound as a parameter (adVarWChar, up to 255 characters)
				' instead of being concatenated into the SQL.
				Dim sql As String = "Select LayerColor from [Layer] where LayerName = ?"
				Dim cmd As New ADODB.Command
				cmd.ActiveConnection = globalDbs
				cmd.CommandText = sql
				cmd.Parameters.Append(cmd.CreateParameter("LayerName", ADODB.DataTypeEnum.adVarWChar, ADODB.ParameterDirectionEnum.adParamInput, 255, LayerName))
				Dim q As New ADODB.Recordset
				q.Open(cmd, , ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockOptimistic, -1)
				Try
				' The colour is applied only for exactly one matching row; no match or duplicate
				' rows keep the entity's default colour. The keyset cursor is what makes
				' RecordCount return a real count.
				If q.RecordCount = 1 Then
					dimText.ColorIndex = q.Fields("LayerColor").Value
				End If
				Finally
					' Closing in Finally releases the recordset even when reading the field
					' throws.
					q.Close()
				End Try
				' A layer must exist before Layer can be set to it, so it is created first when
				' absent.
				If BSD_Acad_Utilities.DoesLayerExist(LayerName) = False Then
					BSD_Acad_Utilities.CreateLayer(LayerName, 0, "Continuous")
				End If
				dimText.Layer = LayerName
			End If
			dimText.WidthFactor = TextWidthFactor
			dimText.HorizontalMode = acTxtHighPos
			dimText.VerticalMode = acTxtVertPos
			dimText.AlignmentPoint = New Point3d(PT(0), PT(1), 0)
			dimText.Rotation = TextRotation

			Dim doc As Document = Application.DocumentManager.MdiActiveDocument
			Dim db As Database = doc.Database

			Dim xdataValue(7) As TypedValue
			xdataValue(0) = New TypedValue(xdataType(0), xdata(0))
			xdataValue(1) = New TypedValue(xdataType(0), xdata(0))
			xdataValue(2) = New TypedValue(xdataType(1), xdata(0))
			xdataValue(3) = New TypedValue(xdataType(1), xdata(1))
			xdataValue(4) = New TypedValue(xdataType(2), xdata(0))
			xdataValue(5) = New TypedValue(xdataType(2), xdata(2))
			xdataValue(6) = New TypedValue(xdataType(3), xdata(0))
			xdataValue(7) = New TypedValue(xdataType(3), xdata(3))
			Dim rb As New ResultBuffer(xdataValue)

			Using tr As Transaction = db.TransactionManager.StartTransaction()
				Dim rat As RegAppTable = CType(tr.GetObject(db.RegAppTableId, OpenMode.ForRead), RegAppTable)
				If rat.Has(xdata(0)) Then
					Dim regAppRec As RegAppTableRecord = CType(tr.GetObject(rat(xdata(0)), OpenMode.ForWrite), RegAppTableRecord)
				Else
					rat.UpgradeOpen()
					Dim racel As New RegAppTableRecord()
					racel.Name = xdata(0)
					rat.Add(racel)
					tr.AddNewlyCreatedDBObject(racel, True)
				End If

				dimText.XData = rb

				tr.Commit()
			End Using

			' As in the other Draw methods, the bounds are read before the text is appended to the
			' layout.
			Me.Extm = dimText.Bounds
			all_oids.Add(Me.MyBtr.AppendEntity(dimText))
			Mytrans.AddNewlyCreatedDBObject(dimText, True)

		Finally

			myDwLockPl.Dispose()

		End Try

		Return Extm
	End Function

	''' <summary>
	''' Draws a single-line station label; unlike the other text methods it takes an AttachmentPoint
	''' applied through Justify, sets an oblique angle, can attach a hyperlink, and reports xdata
	''' and bounds failures instead of letting them escape.
	''' </summary>
	Public Function DrawStationText(ByVal LayoutName As String, PT() As Double, ByVal TextStyleName As String, ByVal TextString As String, ByVal TextHeight As Double,
										ByVal TextRotation As Double, ByVal TextWidthFactor As Double, ByVal LayerName As String,
										ByVal xdataType() As Short, ByVal xdata() As Object, ByVal all_oids As ObjectIdCollection, Optional ByVal TextAlignment As AttachmentPoint = AttachmentPoint.BottomLeft,
										Optional ByVal textOblique As Double = 0, Optional ByVal strHyperLink As String = "") As Extents3d
		' Change Autocad constant to .net constant
		Dim acTxtHighPos As TextHorizontalMode = TextHorizontalMode.TextLeft
		Dim acTxtVertPos As TextVerticalMode = TextVerticalMode.TextBottom

		Dim acDoc As Document = Application.DocumentManager.MdiActiveDocument
		Dim acDb As Database = acDoc.Database

		'No Stationing
		If TextString = "" Then
			Exit Function
		End If

		If Me.Tstyle = False Then
			' A Nothing style name stops the call before any style is created, so Tstyle stays
			' False and a later call can still supply one.
			If TextStyleName Is Nothing Then
				MsgBox("Please select Text Style first.", MsgBoxStyle.Information, "Sheet Extract")
				Exit Function
			End If
			Me.TextStyleid = CreateTextStyle(TextStyleName, TextStyleName, 0)
			Me.Tstyle = True
		End If

		Dim curLayout As Layout
		Dim myDwLockPl = MyDwg.LockDocument

		Try
			Try
				acLayoutMgr = LayoutManager.Current
				Dim curLayoutId As ObjectId = acLayoutMgr.GetLayoutId(LayoutName)
				curLayout = Mytrans.GetObject(curLayoutId, OpenMode.ForRead)
			Catch ex As Autodesk.AutoCAD.Runtime.Exception
				MsgBox(ex.Message)
				Return Extm
			End Try

			Me.MyBtr = TryCast(Mytrans.GetObject(curLayout.BlockTableRecordId, OpenMode.ForWrite), BlockTableRecord)
			Me.MyBt = MyDwg.Database.BlockTableId.GetObject(OpenMode.ForRead)
			Dim dimText As New DBText
			dimText.TextStyleId = TextStyleid
			dimText.TextString = TextString
			dimText.Height = TextHeight

			' The layer is created when missing; a Nothing LayerName leaves the default layer.
			If Not IsNothing(LayerName) Then
				If BSD_Acad_Utilities.DoesLayerExist(LayerName) = False Then
					BSD_Acad_Utilities.CreateLayer(LayerName, 0, "Continuous")
				End If
				dimText.Layer = LayerName
			End If
			dimText.WidthFactor = TextWidthFactor
			' Justify sets both the horizontal and the vertical mode from one AttachmentPoint
			' value.
			dimText.Justify = TextAlignment
			dimText.AlignmentPoint = New Point3d(PT(0), PT(1), 0)
			dimText.Rotation = TextRotation
			' textOblique is passed through BSD_Cmath.D2R before assignment, since Oblique is an
			' angle in radians.
			dimText.Oblique = BSD_Cmath.D2R(textOblique)

			Dim xdataValue(7) As TypedValue
			xdataValue(0) = New TypedValue(xdataType(0), xdata(0))
			xdataValue(1) = New TypedValue(xdataType(0), xdata(0))
			xdataValue(2) = New TypedValue(xdataType(1), xdata(0))
			xdataValue(3) = New TypedValue(xdataType(1), xdata(1))
			xdataValue(4) = New TypedValue(xdataType(2), xdata(0))
			xdataValue(5) = New TypedValue(xdataType(2), xdata(2))
			xdataValue(6) = New TypedValue(xdataType(3), xdata(0))
			xdataValue(7) = New TypedValue(xdataType(3), xdata(3))
			Dim rb As New ResultBuffer(xdataValue)

			' A failure while registering the name or assigning XData is shown but not rethrown,
			' so the text is still appended, possibly without extended data.
			Try
				Using tr As Transaction = acDb.TransactionManager.StartTransaction()
					Dim rat As RegAppTable = CType(tr.GetObject(acDb.RegAppTableId, OpenMode.ForRead), RegAppTable)
					If rat.Has(xdata(0)) Then
						Dim regAppRec As RegAppTableRecord = CType(tr.GetObject(rat(xdata(0)), OpenMode.ForWrite), RegAppTableRecord)
					Else
						rat.UpgradeOpen()
						Dim racel As New RegAppTableRecord()
						racel.Name = xdata(0)
						rat.Add(racel)
						tr.AddNewlyCreatedDBObject(racel, True)
					End If
					dimText.XData = rb
					tr.Commit()
				End Using

			Catch ex As Autodesk.AutoCAD.Runtime.Exception
				MsgBox(ex.Message)
			End Try

			' An exception from Bounds is swallowed and leaves Extm at its previous value, which
			' the method then returns.
			Try
				Me.Extm = dimText.Bounds
			Catch ex As Autodesk.AutoCAD.Runtime.Exception
			End Try

			all_oids.Add(Me.MyBtr.AppendEntity(dimText))
			Mytrans.AddNewlyCreatedDBObject(dimText, True)

			' The hyperlink is added after the text is appended, while Mytrans still holds it open
			' for write; its description repeats the label text.
			If strHyperLink <> "" Then
				Dim aHyperLink As New HyperLink
				aHyperLink.Description = TextString
				aHyperLink.Name = strHyperLink
				dimText.Hyperlinks.Add(aHyperLink)
			End If
		Finally

			myDwLockPl.Dispose()

		End Try


		Return Extm

	End Function

	''' <summary>
	''' Stamps the same eight-value buffer the Draw methods build onto every entity in all_oids,
	''' registering xdata(0) as the application name first. All entities are opened for write in one
	''' transaction, so an exception on any ObjectId leaves it uncommitted and discards every
	''' change, a new registration included.
	''' </summary>
	Public Sub SetXdata_NET(ByVal xdataType() As Short, ByVal xdata() As Object, all_oids As ObjectIdCollection)
		Dim keyName As String = xdata(0)
		Dim doc As Document = Application.DocumentManager.MdiActiveDocument
		Dim db As Database = doc.Database

		Dim xdataValue(7) As TypedValue
		xdataValue(0) = New TypedValue(xdataType(0), xdata(0))
		xdataValue(1) = New TypedValue(xdataType(0), xdata(0))
		xdataValue(2) = New TypedValue(xdataType(1), xdata(0))
		xdataValue(3) = New TypedValue(xdataType(1), xdata(1))
		xdataValue(4) = New TypedValue(xdataType(2), xdata(0))
		xdataValue(5) = New TypedValue(xdataType(2), xdata(2))
		xdataValue(6) = New TypedValue(xdataType(3), xdata(0))
		xdataValue(7) = New TypedValue(xdataType(3), xdata(3))
		Dim rb As New ResultBuffer(xdataValue)

		Using tr As Transaction = db.TransactionManager.StartTransaction()
			Dim rat As RegAppTable = CType(tr.GetObject(db.RegAppTableId, OpenMode.ForRead), RegAppTable)
			If rat.Has(keyName) Then
				Dim regAppRec As RegAppTableRecord = CType(tr.GetObject(rat(keyName), OpenMode.ForWrite), RegAppTableRecord)
			Else
				rat.UpgradeOpen()
				Dim racel As New RegAppTableRecord()
				racel.Name = keyName
				rat.Add(racel)
				tr.AddNewlyCreatedDBObject(racel, True)
			End If
			' An empty collection still registers the name and commits.
			For Each anOid As ObjectId In all_oids
				Dim ent As Entity = CType(tr.GetObject(anOid, OpenMode.ForWrite), Entity)
				ent.XData = rb
			Next
			tr.Commit()
		End Using
	End Sub

	''' <summary>
	''' Returns the ObjectId of the text style called name, creating it when missing. A new style
	''' gets the Arial font, keeping bold, italic, character set and pitch from the new record's
	''' default descriptor, and becomes the database's current style. A nonzero FontHeight fixes the
	''' style's text height; 0 leaves it unset.
	''' </summary>
	Public Function CreateTextStyle(ByVal name As String, ByVal FontName As String, Optional ByVal FontHeight As Double = 0) As ObjectId
		Dim db As Database
		db = HostApplicationServices.WorkingDatabase
		Using tr As Transaction = db.TransactionManager.StartTransaction()
			Dim tt As TextStyleTable = CType(tr.GetObject(db.TextStyleTableId, OpenMode.ForRead), TextStyleTable)
			' Starts as the null ObjectId, which is what comes back when a COMException is caught
			' before the lookup or Add completes.
			Dim styleId As ObjectId = New ObjectId()
			Try
				If tt.Has(name) Then
					styleId = tt(name)
				Else
					Dim tempStyle As New TextStyleTableRecord()
					tempStyle.Name = name
					If FontHeight <> 0 Then
						tempStyle.TextSize = FontHeight
					End If
					' Set preferred font
					Dim f As Autodesk.AutoCAD.GraphicsInterface.FontDescriptor = tempStyle.Font
					Dim f2 As Autodesk.AutoCAD.GraphicsInterface.FontDescriptor
					f2 = New Autodesk.AutoCAD.GraphicsInterface.FontDescriptor("Arial", f.Bold, f.Italic, f.CharacterSet, f.PitchAndFamily)
					tempStyle.Font = f2
					tt.UpgradeOpen()
					styleId = tt.Add(tempStyle)
					tr.AddNewlyCreatedDBObject(tempStyle, True)
					db.Textstyle = styleId
				End If
				tr.Commit()
			Catch e As System.Runtime.InteropServices.COMException
				MsgBox("Error Code = " & e.ErrorCode)
			End Try
			Return styleId
		End Using
	End Function

	''' <summary>
	''' Adds a 3D line to model space in its own transaction and returns True only after it commits.
	''' Any exception is shown and gives False, and the transaction is disposed either way,
	''' discarding uncommitted work. Both arrays need three elements.
	''' </summary>
	Public Function AddLine(ByVal sPT() As Double, ByVal ePT() As Double) As Boolean
		Dim start3d As Point3d = New Point3d(sPT(0), sPT(1), sPT(2))
		Dim end3d As Point3d = New Point3d(ePT(0), ePT(1), ePT(2))

		Dim doc As Document = Application.DocumentManager.MdiActiveDocument
		Dim db As Database = doc.Database
		Dim tr As Transaction = db.TransactionManager.StartTransaction()
		Dim bt As BlockTable = db.BlockTableId.GetObject(OpenMode.ForRead)
		Dim btr As BlockTableRecord = bt.Item(BlockTableRecord.ModelSpace).GetObject(OpenMode.ForWrite)
		Dim line As Line = Nothing
		Dim bLine As Boolean = False
		Try
			line = New Line(start3d, end3d)
			btr.AppendEntity(line)
			tr.AddNewlyCreatedDBObject(line, True)
			tr.Commit()
			bLine = True
		Catch ex As System.Exception
			MsgBox(ex.Message, MsgBoxStyle.Information, "Error in AddLine")
		Finally
			tr.Dispose()
		End Try
		Return bLine
	End Function

	''' <summary>
	''' Builds a polyline in model space from a flat X, Y array. Each vertex is inserted at index 0,
	''' so the stored order is the reverse of the input: {0,0, 10,0, 10,5} gives vertices (10,5),
	''' (10,0), (0,0). An odd array length makes the last PLPoints2d(i + 1) index past the end and
	''' raise IndexOutOfRangeException, which propagates because the Catch takes only AutoCAD
	''' runtime exceptions.
	''' </summary>
	Public Function AddLightweightPolyline(ByVal PLPoints2d() As Double) As Polyline
		Dim i As Long

		Dim doc As Document = Application.DocumentManager.MdiActiveDocument
		Dim db As Database = doc.Database

		Dim mypoly As New Polyline
		Dim bt As BlockTable
		Try
			Dim tr As Transaction = db.TransactionManager.StartTransaction()
			Using (tr)

				bt = tr.GetObject(db.BlockTableId, OpenMode.ForRead)

				Dim btr As BlockTableRecord = tr.GetObject(bt(BlockTableRecord.ModelSpace), OpenMode.ForWrite)
				' Applies the working database's current layer, colour and similar defaults before
				' the entity is appended.
				mypoly.SetDatabaseDefaults()

				For i = 0 To UBound(PLPoints2d) Step 2
					mypoly.AddVertexAt(0, New Point2d(PLPoints2d(i), PLPoints2d(i + 1)), 0, 0, 0)
				Next

				btr.AppendEntity(mypoly)
				tr.AddNewlyCreatedDBObject(mypoly, True)
				tr.Commit()

				AddLightweightPolyline = mypoly

			End Using
		Catch ex As Autodesk.AutoCAD.Runtime.Exception
			' An AutoCAD runtime exception, raised before or at Commit, makes the result Nothing
			' and the Using discards the transaction.
			AddLightweightPolyline = Nothing
		End Try
	End Function

	''' <summary>
	''' Behaves exactly like AddLightweightPolyline: same reversed vertex order, same even-length
	''' requirement, Nothing on an AutoCAD runtime exception.
	''' </summary>
	Public Function AddPolyline(ByVal PLPoints2d() As Double) As Polyline
		Dim i As Long

		Dim doc As Document = Application.DocumentManager.MdiActiveDocument
		Dim db As Database = doc.Database

		Dim mypoly As New Polyline
		Dim bt As BlockTable
		Try
			Dim tr As Transaction = db.TransactionManager.StartTransaction()
			Using (tr)

				bt = tr.GetObject(db.BlockTableId, OpenMode.ForRead)

				Dim btr As BlockTableRecord = tr.GetObject(bt(BlockTableRecord.ModelSpace), OpenMode.ForWrite)
				mypoly.SetDatabaseDefaults()

				For i = 0 To UBound(PLPoints2d) Step 2
					mypoly.AddVertexAt(0, New Point2d(PLPoints2d(i), PLPoints2d(i + 1)), 0, 0, 0)
				Next

				btr.AppendEntity(mypoly)
				tr.AddNewlyCreatedDBObject(mypoly, True)
				tr.Commit()

				AddPolyline = mypoly

			End Using
		Catch ex As Autodesk.AutoCAD.Runtime.Exception
			AddPolyline = Nothing
		End Try
	End Function

	''' <summary>
	''' Appends a DBPoint at the three given coordinates to model space with database defaults, in
	''' its own committed transaction.
	''' </summary>
	Public Function AddPoint(ByVal Points3d() As Double) As AcadPoint
		Dim doc As Document = Application.DocumentManager.MdiActiveDocument
		Dim db As Database = doc.Database

		Using tr As Transaction = db.TransactionManager.StartTransaction()
			Dim bt As BlockTable
			bt = tr.GetObject(db.BlockTableId, OpenMode.ForRead)

			Dim btr As BlockTableRecord
			btr = tr.GetObject(bt(BlockTableRecord.ModelSpace), OpenMode.ForWrite)
			Dim dbpt As New Autodesk.AutoCAD.DatabaseServices.DBPoint(New Point3d(Points3d(0), Points3d(1), Points3d(2)))
			dbpt.SetDatabaseDefaults()
			btr.AppendEntity(dbpt)
			tr.AddNewlyCreatedDBObject(dbpt, True)
			tr.Commit()
		End Using
	End Function

	''' <summary>
	''' Commits the shared transaction, making every entity drawn by the Draw methods permanent,
	''' then drops the references. Afterwards Mytrans is Nothing, so any further Draw call or a
	''' second Dispose raises NullReferenceException.
	''' </summary>
	Public Sub Dispose()
		Me.Mytrans.Commit()
		Me.Mytrans = Nothing
		Me.MytransMan = Nothing
	End Sub

	''' <summary>
	''' Draws MText instead of DBText, with the same layout lookup, xdata and Mytrans flow.
	''' TextWidthFactor is used as the MText column width, and the contents go through
	''' SetContentsRtf.
	''' </summary>
	Public Function DrawStationMText(ByVal LayoutName As String, PT() As Double, ByVal TextStyleName As String, ByVal TextString As String, ByVal TextHeight As Double,
										ByVal TextRotation As Double, ByVal TextWidthFactor As Double, ByVal LayerName As String,
										ByVal xdataType() As Short, ByVal xdata() As Object, ByVal all_oids As ObjectIdCollection, Optional ByVal TextAlignment As AcAlignment = AcAlignment.acAlignmentLeft) As Extents3d

		Dim acTxtHighPos As AttachmentPoint

		' Every case but Middle maps to a bottom-row attachment point. Any alignment not listed falls back to
		' BottomLeft.
		Select Case TextAlignment
			Case AcAlignment.acAlignmentLeft
				acTxtHighPos = AttachmentPoint.BottomLeft
			Case AcAlignment.acAlignmentAligned
				acTxtHighPos = AttachmentPoint.BottomAlign
			Case AcAlignment.acAlignmentBottomCenter
				acTxtHighPos = AttachmentPoint.BottomCenter
			Case AcAlignment.acAlignmentBottomLeft
				acTxtHighPos = AttachmentPoint.BottomLeft
			Case AcAlignment.acAlignmentBottomRight
				acTxtHighPos = AttachmentPoint.BottomRight
			Case AcAlignment.acAlignmentCenter
				acTxtHighPos = AttachmentPoint.BottomCenter
			Case AcAlignment.acAlignmentFit
				acTxtHighPos = AttachmentPoint.BottomFit
			Case AcAlignment.acAlignmentMiddle
				acTxtHighPos = AttachmentPoint.MiddleCenter
			Case Else
				' Default case.
				acTxtHighPos = AttachmentPoint.BottomLeft
		End Select

		If Me.Tstyle = False Then
			Me.TextStyleid = CreateTextStyle(TextStyleName, TextStyleName, 0)
			Me.Tstyle = True
		End If

		Dim curLayout As Layout
		Dim myDwLockPl = MyDwg.LockDocument
		Try
			Try
				acLayoutMgr = LayoutManager.Current
				Dim curLayoutId As ObjectId = acLayoutMgr.GetLayoutId(LayoutName)
				curLayout = Mytrans.GetObject(curLayoutId, OpenMode.ForRead)
			Catch ex As Autodesk.AutoCAD.Runtime.Exception
				MsgBox(ex.Message)
				Return Extm
			End Try

			Me.MyBtr = TryCast(Mytrans.GetObject(curLayout.BlockTableRecordId, OpenMode.ForWrite), BlockTableRecord)
			Me.MyBt = MyDwg.Database.BlockTableId.GetObject(OpenMode.ForRead)

			Dim dimMText As New MText
			' Location is the anchor the Attachment point refers to; Z is fixed at 0.
			dimMText.Location = New Point3d(PT(0), PT(1), 0)
			dimMText.TextStyleId = TextStyleid
			Dim strContents As String
			If TextString.Contains("\ul") Then
				strContents = TextString & "\ulnone "
			Else
				strContents = TextString
			End If
			dimMText.SetContentsRtf(strContents)
			' Unlike the text methods with a layer check, the layer is assigned without creating
			' it first.
			dimMText.Layer = LayerName
			dimMText.Width = TextWidthFactor
			dimMText.TextHeight = TextHeight
			dimMText.Attachment = acTxtHighPos
			dimMText.Rotation = TextRotation

			Dim doc As Document = Application.DocumentManager.MdiActiveDocument
			Dim db As Database = doc.Database

			Dim xdataValue(7) As TypedValue
			xdataValue(0) = New TypedValue(xdataType(0), xdata(0))
			xdataValue(1) = New TypedValue(xdataType(0), xdata(0))
			xdataValue(2) = New TypedValue(xdataType(1), xdata(0))
			xdataValue(3) = New TypedValue(xdataType(1), xdata(1))
			xdataValue(4) = New TypedValue(xdataType(2), xdata(0))
			xdataValue(5) = New TypedValue(xdataType(2), xdata(2))
			xdataValue(6) = New TypedValue(xdataType(3), xdata(0))
			xdataValue(7) = New TypedValue(xdataType(3), xdata(3))
			Dim rb As New ResultBuffer(xdataValue)

			Using tr As Transaction = db.TransactionManager.StartTransaction()
				Dim rat As RegAppTable = CType(tr.GetObject(db.RegAppTableId, OpenMode.ForRead), RegAppTable)
				If rat.Has(xdata(0)) Then
					Dim regAppRec As RegAppTableRecord = CType(tr.GetObject(rat(xdata(0)), OpenMode.ForWrite), RegAppTableRecord)
				Else
					rat.UpgradeOpen()
					Dim racel As New RegAppTableRecord()
					racel.Name = xdata(0)
					rat.Add(racel)
					tr.AddNewlyCreatedDBObject(racel, True)
				End If

				dimMText.XData = rb

				tr.Commit()
			End Using

			Me.Extm = dimMText.Bounds
			all_oids.Add(Me.MyBtr.AppendEntity(dimMText))
			Mytrans.AddNewlyCreatedDBObject(dimMText, True)

		Finally
			myDwLockPl.Dispose()
		End Try

		Return Extm

	End Function

	''' <summary>
	''' Draws a line between two 3D points into the named layout's block, tagged with the same
	''' eight-value buffer, and returns its bounds; like the text methods it is committed only by
	''' Dispose.
	''' </summary>
	Public Function DrawPSLINE(ByVal LayoutName As String, startPT() As Double, EndPT() As Double, ByVal LayerName As String,
							ByVal xdataType() As Short, ByVal xdata() As Object, all_oids As ObjectIdCollection) As Extents3d

		Dim curLayout As Layout
		Dim myDwLockPl = MyDwg.LockDocument
		Try
			Try
				acLayoutMgr = LayoutManager.Current
				Dim curLayoutId As ObjectId = acLayoutMgr.GetLayoutId(LayoutName)
				curLayout = Mytrans.GetObject(curLayoutId, OpenMode.ForRead)
			Catch ex As Autodesk.AutoCAD.Runtime.Exception
				MsgBox(ex.Message)
				Return Extm
			End Try

			Me.MyBtr = TryCast(Mytrans.GetObject(curLayout.BlockTableRecordId, OpenMode.ForWrite), BlockTableRecord)
			Me.MyBt = MyDwg.Database.BlockTableId.GetObject(OpenMode.ForRead)

			Dim psline As New Line

			' Both point arrays need three elements; unlike the text methods, Z is taken from the
			' input.
			psline.StartPoint = New Point3d(startPT(0), startPT(1), startPT(2))
			psline.EndPoint = New Point3d(EndPT(0), EndPT(1), EndPT(2))
			' The layer is assigned as given, without creating it first.
			psline.Layer = LayerName

			Dim doc As Document = Application.DocumentManager.MdiActiveDocument
			Dim db As Database = doc.Database

			Dim xdataValue(7) As TypedValue
			xdataValue(0) = New TypedValue(xdataType(0), xdata(0))
			xdataValue(1) = New TypedValue(xdataType(0), xdata(0))
			xdataValue(2) = New TypedValue(xdataType(1), xdata(0))
			xdataValue(3) = New TypedValue(xdataType(1), xdata(1))
			xdataValue(4) = New TypedValue(xdataType(2), xdata(0))
			xdataValue(5) = New TypedValue(xdataType(2), xdata(2))
			xdataValue(6) = New TypedValue(xdataType(3), xdata(0))
			xdataValue(7) = New TypedValue(xdataType(3), xdata(3))
			Dim rb As New ResultBuffer(xdataValue)

			Using tr As Transaction = db.TransactionManager.StartTransaction()
				Dim rat As RegAppTable = CType(tr.GetObject(db.RegAppTableId, OpenMode.ForRead), RegAppTable)
				If rat.Has(xdata(0)) Then
					Dim regAppRec As RegAppTableRecord = CType(tr.GetObject(rat(xdata(0)), OpenMode.ForWrite), RegAppTableRecord)
				Else
					rat.UpgradeOpen()
					Dim racel As New RegAppTableRecord()
					racel.Name = xdata(0)
					rat.Add(racel)
					tr.AddNewlyCreatedDBObject(racel, True)
				End If

				psline.XData = rb

				tr.Commit()
			End Using

			' For a line the bounds span its endpoints: (0,0,0) to (5,2,0) gives a minimum of
			' (0,0,0) and a maximum of (5,2,0).
			Me.Extm = psline.Bounds
			all_oids.Add(Me.MyBtr.AppendEntity(psline))
			Mytrans.AddNewlyCreatedDBObject(psline, True)

		Finally

			myDwLockPl.Dispose()

		End Try

		Return Extm

	End Function


End Class
