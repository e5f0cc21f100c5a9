' Scans the active drawing for lines, polylines, arcs and splines on the crossing layers listed in
' AllXLay, and records where each one crosses the current alignment. The alignment is rebuilt as a
' temporary lightweight polyline from alignPTs and alignBulg, and findIntersectPoints intersects
' each candidate with it. The 2D polyline that findIntersectPoints fills gives each hit a station:
' the distance along it plus AlignBegSta. Each accepted hit adds a point row with coordinates,
' code, clearances, stations and deflection angle, then an Event_Crossing row linked back to it.
' ADBod_061504 xdata is copied to LinearAttrib. Closing the status form or setting glbExit to 1
' ends the scan through the shared errout cleanup, which any error also reaches.
Imports ADODB
Imports System.Math
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.ApplicationServices.Core
Imports Autodesk.AutoCAD.ApplicationServices.Application
Imports System.IO
Imports Autodesk.AutoCAD.Geometry
Imports bsd_database_updates.BSD_Acad_Utilities
Imports acApp = Autodesk.AutoCAD.ApplicationServices.Application
Imports Autodesk.AutoCAD.Colors
Imports Autodesk.AutoCAD.Interop
Imports Autodesk.AutoCAD.Interop.Common
Imports System.IO.Path
Imports BSELicenseManagement
Imports Microsoft.Win32

Partial Public Class glbUtils
	''' <summary>
	''' Hndl is the handle of one more entity to leave out of the scan, besides the temporary
	''' alignment polyline. WriteEntDef decides whether GetEntity stores each entity; being ByRef,
	''' the caller sees it turned off when the user accepts the prompt for large sets. auto_Renamed
	''' suppresses only the final success message, not the error or cancel messages.
	''' </summary>
	Public Function NEWScanX(Hndl As String, Optional ByRef WriteEntDef As Boolean = True, Optional ByRef auto_Renamed As Boolean = False) As Integer

		Dim Work_Codes As String
		Dim Work_Code_Desc As String
		Dim Laycode As String
		Dim cntr As Integer
		Dim ct2 As Integer

		Dim Eastg As Object
		Dim Northg As Object
		Dim PLElev As Double

		Dim HorCrossFound As Integer
		Dim alignxt As Long
		Dim tpoly As AcadLWPolyline
		Dim frmStatus As New frmStatus
		Dim BseItm As Object
		Dim i As Object
		Dim tpid As Long
		Dim ptcrscnt As Integer
		Dim prfnd As Integer
		Dim ptXYZ As Point3d
		Dim stepCnt As Object
		Dim hitCnt As Object

		Dim xdataarr As Object
		Dim Modlok As ADODB.Recordset
		Dim Crossing_Rs As New ADODB.Recordset
		Dim ptBL_Rs As New ADODB.Recordset
		Dim PLinesDB_Rs As New ADODB.Recordset
		Dim LineAttribDB_Rs As New ADODB.Recordset

		Dim CrosAttrib As Integer

		Dim tstr As String
		Dim eta As Acad3DPolyline

		Dim basewidth As Double
		Dim BackClear As Double
		Dim AheadClear As Double
		Dim ElevClear As Double

		Dim EnterGrade As Double
		Dim ExitGrade As Double
		Dim UseGrade As Boolean

		Dim strLays As String

		Dim PlineCoord(2) As Double
		Dim SSPlineCoord(2) As Double

		Dim alinpolyEntityData() As Double
		Dim dist As Double
		Dim PltypDef As Integer
		Dim alinpoly2dPline As Polyline
		Dim elev As Double
		Dim dis3D As Double
		Dim xdata2 As Object
		Dim ADBod As Object
		Dim FoundXingCode As Boolean
		Dim RefID As Integer
		Dim temppoly As AcadLWPolyline
		Dim ssBug As Object
		Dim dbpty As Bsd_Point
		Dim PlinePointDist As Double

		Dim Xdatas As String
		Dim xArray As Object
		Dim TempSta As Double
		Dim TempDesc As String

		Dim startPt As Object
		Dim endPt As Object
		Dim origStartPt As Object
		Dim origEndPt As Object

		dbpty = New Bsd_Point

		FoundXingCode = False

		ThisDrawing = acApp.DocumentManager.MdiActiveDocument.GetAcadDocument()

		' Minimum plan distance in drawing units between two intersections of the same entity; a
		' closer one is ignored.
		PlinePointDist = 0.1

		PlineCoord(0) = 0
		PlineCoord(1) = 0
		PlineCoord(2) = 0
		SSPlineCoord(0) = 0
		SSPlineCoord(1) = 0
		SSPlineCoord(2) = 0

		Dim TheDate As String
		TheDate = FormatDateTime(Now, vbShortDate)

		' A RefID of 0 means the drawing is not registered yet, so one is created once the
		' connection is known to be open.
		RefID = GetREFID(ThisDrawing.Name, ThisDrawing.Path)
		' State 0 is a closed ADO connection; it must be opened before CreateRefID and the
		' recordsets use it.
		If globalDbs.State = 0 Then
			globalDbs.Open(DwgDB)
		End If


		' start here and figure out if the drawing is in the db
		If RefID = 0 Then
			RefID = CreateRefID(globalDbs, ThisDrawing.Name, ThisDrawing.Path)
		End If

		' The "top 1" queries only open the tables for AddNew. A keyset cursor with optimistic
		' locking allows Update and reading the pid generated for the new row.
		Crossing_Rs.Open("select top 1 * from [point]", globalDbs, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockOptimistic)
		PLinesDB_Rs.Open("select top 1 * from [Event_Crossing]", globalDbs, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockOptimistic)
		LineAttribDB_Rs.Open("select * from [LinearAttrib]", globalDbs, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockOptimistic)

		plinepts = bsd_util.ConvertAll(alignPTs)

		ThisDrawing.ActiveLayout = ThisDrawing.Layouts.Item("Model")
		tpoly = ThisDrawing.ModelSpace.AddLightWeightPolyline(plinepts)

		Dim i1 As Integer
		' Column i1 of alignPTs pairs with alignBulg(i1), so arc segments of the alignment keep
		' their curvature. This matters for both the intersections and the station distances.
		For i1 = 0 To UBound(alignPTs, 2)
			If alignBulg(i1) <> 0 Then
				tpoly.SetBulge(i1, alignBulg(i1))
			End If
		Next

		tpoly.Layer = "0"
		tpoly.Update()

		prfnd = 0
		HorCrossFound = 0
		CrosAttrib = 2
		glbExit = 0

		frmStatus.Show()

		Dim flags(1) As Short
		Dim values(1) As Object


		flags(0) = 100
		' The filter uses DXF group 100 (subclass) for the six entity kinds and group 8 for layer
		' names. Names are comma-joined because tstr is empty before the first one: AllXLay names
		' "GAS", "", "WATER" give "GAS,WATER".
		values(0) = "AcDbLine,AcDbPolyline,AcDb2dPolyline,AcDb3dPolyline,AcDbArc,AcDbSpline"
		For cntr = 0 To UBound(AllXLay, 2)
			If AllXLay(0, cntr) <> "" Then
				strLays = strLays & tstr & AllXLay(0, cntr)
				tstr = ","
			End If
		Next
		flags(1) = 8
		values(1) = strLays
		' Adding fails when a selection set named ssCrossing survives an earlier run; that one is
		' then reused after clearing.
		On Error Resume Next
		Dim SS As AcadSelectionSet = ThisDrawing.SelectionSets.Add("ssCrossing")
		If Err.Number <> 0 Then
			SS = ThisDrawing.SelectionSets.Item("ssCrossing")
			SS.Clear()
		End If
		On Error GoTo errout
		ssBug = Convert3Dto2D() 'BugFix
		SS.Select(AcSelect.acSelectionSetAll, , , flags, values)

		' With more than 6000 candidates, the user may switch off entity definitions, which speeds
		' up the scan but stops GetEntity from storing them.
		If SS.Count > 6000 And WriteEntDef = True Then
			Dim rspns As Short = MsgBox("There are " & SS.Count & " Possible Crossings, To Increase Scan Speed Do you wish to Turn Off Entity Definition Feature?" & vbLf & "You will not be able to regenerate the crossing entities", vbYesNo + vbQuestion, "Question?")
			If rspns = vbYes Then
				WriteEntDef = False
			End If

		End If

		Dim minx As Integer = 0
		Dim MinStation As Double = 0.0
		For Each BseItm In SS

			' Cancel is checked before each entity as well as after it.
			If glbExit = 1 Or Not frmStatus.Visible Then GoTo errout
			Dim PltypPaperMdlsp As Boolean
			PltypPaperMdlsp = False

			ProcessReuiredLayer(BseItm.Layer)

			i = BseItm

			ct2 = 0


			' Skips the alignment polyline itself and the excluded entity.
			If tpoly.Handle <> BseItm.Handle And BseItm.Handle <> Hndl Then
				'Test the type of entity so you dont get an error
				If StrComp(i.EntityName, "AcDbLine", vbTextCompare) = 0 Or StrComp(i.EntityName, "AcDbPolyline", vbTextCompare) = 0 Or StrComp(i.EntityName, "AcDb2dPolyline", vbTextCompare) = 0 _
				Or StrComp(i.EntityName, "AcDb3dPolyline", vbTextCompare) = 0 Or StrComp(i.EntityName, "AcDbArc", vbTextCompare) = 0 Or StrComp(i.EntityName, "AcDbSpline", vbTextCompare) = 0 Then

					Laycode = i.Layer
					' The AllXLay row layout is: 0 layer, 1 description, 2 work code, 3 base
					' width, 4 back clearance, 5 ahead clearance, 6 elevation clearance, 7 enter
					' grade, 8 exit grade, 9 use grade. Names match case-insensitively, and the
					' first match wins. A work code of a single space makes the layer name serve
					' as code.
					For cntr = 0 To UBound(AllXLay, 2)

						If StrComp(Laycode, AllXLay(0, cntr), vbTextCompare) = 0 Then

							If AllXLay(2, cntr) <> " " Then
								Work_Codes = AllXLay(2, cntr)
								PltypPaperMdlsp = True
							Else
								PltypPaperMdlsp = False
							End If
							Work_Code_Desc = AllXLay(1, cntr)
							basewidth = AllXLay(3, cntr)
							BackClear = AllXLay(4, cntr)
							AheadClear = AllXLay(5, cntr)
							ElevClear = AllXLay(6, cntr)
							EnterGrade = AllXLay(7, cntr)
							ExitGrade = AllXLay(8, cntr)
							UseGrade = AllXLay(9, cntr)
							ct2 = 1
							If ct2 = 1 Then Exit For
						End If
					Next


					' An entity on a layer with no AllXLay row still reaches ExitForScan, so
					' progress keeps counting.
					If ct2 = 0 Then GoTo ExitForScan

					' The alignment polyline is moved to the candidate's plane so the intersection
					' is found at its height. A lightweight polyline gives its Elevation and a 3D
					' polyline the Z of its first vertex; anything else uses 0.
					PLElev = tpoly.Elevation
					If StrComp(i.EntityName, "AcDbPolyline", vbTextCompare) = 0 Then
						tpoly.Elevation = i.Elevation
					ElseIf StrComp(i.EntityName, "AcDb3dPolyline", vbTextCompare) = 0 Then
						eta = BseItm
						tpoly.Elevation = eta.Coordinates(2)
					ElseIf StrComp(i.EntityName, "AcDbLine", vbTextCompare) = 0 Then 'xing line segment
						' A crossing line is changed in the drawing itself: both end points are
						' written back with Z = 0 until the intersection is found.
						tpoly.Elevation = 0
						startPt = BseItm.StartPoint
						endPt = BseItm.EndPoint
						origStartPt = BseItm.StartPoint
						origEndPt = BseItm.EndPoint
						startPt(2) = 0
						endPt(2) = 0
						BseItm.StartPoint = startPt
						BseItm.EndPoint = endPt
						BseItm.Update()
					Else
						tpoly.Elevation = 0
					End If

					tpoly.Update()

					Dim pntsInter As New Point3dCollection
					' alinpoly2dPline is not assigned anywhere else in this method. The value this
					' call leaves in it is used for every station below.
					findIntersectPoints(BseItm, tpoly, alinpoly2dPline, pntsInter)
					' The line's real end points are restored as soon as the intersections are
					' known.
					If StrComp(i.EntityName, "AcDbLine", vbTextCompare) = 0 Then
						BseItm.StartPoint = origStartPt
						BseItm.EndPoint = origEndPt
						BseItm.Update()
					End If

					If ct2 = 1 Then
						stepCnt = 0
						hitCnt = 0
						ptcrscnt = 0

						If pntsInter.Count > 0 Then
							' The fourth argument tells GetEntity whether the entity crosses the
							' alignment. The returned tpid links the LinearAttrib and
							' Event_Crossing rows to the entity.
							If WriteEntDef = True Then tpid = GetEntity(globalDbs, BseItm, 0, True, RefID, TheDate)

						Else
							If WriteEntDef = True Then tpid = GetEntity(globalDbs, BseItm, 0, False, RefID, TheDate)


						End If


						' Element 3 of the ADBod_061504 xdata array is stored as the entity's
						' Attributes.
						BseItm.GetXData("ADBod_061504", ADBod, xdata2)

						If ADBod IsNot Nothing And xdata2 IsNot Nothing Then
							Select Case VarType(ADBod)
								Case vbEmpty
								Case Else
									Modlok = LineAttribDB_Rs
									Modlok.AddNew()
									Modlok.Fields("Entity_ID").value = tpid
									Modlok.Fields("Attributes").value = xdata2(3)
									Modlok.Update()
									Modlok = Nothing

							End Select
						End If

						' The previous-intersection point starts at the origin for each entity. A
						' first hit within 0.1 of (0,0), such as (0.05, 0.02), is therefore
						' skipped.
						PlineCoord(0) = 0
						PlineCoord(1) = 0
						PlineCoord(2) = 0
						If pntsInter.Count > 0 Then
							For Each ptXYZ In pntsInter
								Eastg = ptXYZ.X
								Northg = ptXYZ.Y
								elev = ptXYZ.Z

								' ptcrscnt grows by 2 per hit, and the duplicate check runs once
								' it exceeds Count - 1. With one hit it applies at once (2 > 0);
								' with three hits it applies from the second (4 > 2).
								ptcrscnt = ptcrscnt + 2
								stepCnt = stepCnt + 3
								hitCnt = hitCnt + 1

								SSPlineCoord(0) = Eastg
								SSPlineCoord(1) = Northg
								SSPlineCoord(2) = elev

								'Check against previous XING with same offset
								dis3D = BSD_Cmath.Dis2D(PlineCoord(0), PlineCoord(1), Eastg, Northg)

								PlineCoord(0) = Eastg
								PlineCoord(1) = Northg
								PlineCoord(2) = elev


								If dis3D >= PlinePointDist Then


									' The station is the distance along the unextended 2D
									' alignment to the closest point, plus AlignBegSta. A point
									' 250.4 along with AlignBegSta 1000 gives 1250.4.
									' calc_SStaFromHSta derives ptSlopeSta from that value.
									Dim ptXYZSta As Point3d = alinpoly2dPline.GetClosestPointTo(ptXYZ, False)

									dist = alinpoly2dPline.GetDistAtPoint(ptXYZSta)

									dist = dist + AlignBegSta
									calc_SStaFromHSta(dist, ptSlopeSta)

									If ptcrscnt > pntsInter.Count - 1 Then
										' TempSta and TempDesc keep their values across entities.
										' With UnitSF 1, a hit at 1250.4 after a recorded 1250.9
										' with the same description truncates to 1250 both times
										' and is skipped.
										If Math.Truncate((dist * (UnitSF))) = TempSta And Work_Code_Desc = TempDesc Then
											Continue For
										End If

									End If

									Dim pto As New Point3d(Eastg, Northg, elev)


									Dim bolConvertXing As Boolean = False
									Dim xingPline As New Polyline
									' The crossing entity becomes a 2D polyline so that the
									' segment holding this hit can give a deflection angle.
									ConvertXingLayertoPolyline(BseItm, xingPline, bolConvertXing)
									Dim tempDefAng As Double
									tempDefAng = 0.0
									Dim ipntsdefangle As New Point3dCollection
									minx = 0
									Dim slopedetectx As Boolean = False
									If xingPline IsNot Nothing Then
										' An arc or spline that ConvertXingLayertoPolyline cannot convert leaves
										' xingPline empty, with no vertex to read.
										On Error Resume Next
										Dim ptbegin = xingPline.GetPoint2dAt(0)
										Dim ptend = xingPline.GetPoint2dAt(xingPline.NumberOfVertices - 1)
										On Error GoTo errout

										Dim ptdefangle1(2) As Double
										Dim ptdefangle2(2) As Double
										ptdefangle1(0) = ptbegin.X
										ptdefangle1(1) = ptbegin.Y
										ptdefangle2(0) = ptend.X
										ptdefangle2(1) = ptend.Y
										Dim angdegree = BSD_Acad_Utilities.AngleFromXAxis(ptdefangle1, ptdefangle2)

										' A two-vertex polyline has only one segment, so it is
										' used without testing.
										If xingPline.NumberOfVertices = 2 Then
											Dim pt1 = xingPline.GetPoint2dAt(0)
											Dim pt2 = xingPline.GetPoint2dAt(1)
											ReDim alinpolyEntityData(3)
											alinpolyEntityData(0) = pt1.X
											alinpolyEntityData(1) = pt1.Y
											alinpolyEntityData(2) = pt2.X
											alinpolyEntityData(3) = pt2.Y

										Else
											' Coordinates are rounded to four decimals through
											' CLng(v * 10000) / 10000, so 12.34567 compares as
											' 12.3457. A segment qualifies when the hit's X lies
											' within its X range or its Y within its Y range.
											For PltypDef = minx To xingPline.NumberOfVertices - 2
												Dim pt1 = xingPline.GetPoint2dAt(PltypDef)
												Dim pt2 = xingPline.GetPoint2dAt(PltypDef + 1)


												If ((CLng(Eastg * 10000) / 10000 >= CLng(Min(pt1.X, pt2.X) * 10000) / 10000 And CLng(Eastg * 10000) / 10000 <= CLng(Max(pt1.X, pt2.X) * 10000) / 10000) _
												Or (CLng(Northg * 10000) / 10000 >= CLng(Min(pt1.Y, pt2.Y) * 10000) / 10000 And CLng(Northg * 10000) / 10000 <= CLng(Max(pt1.Y, pt2.Y) * 10000) / 10000)) Then
													slopedetectx = True
													ReDim alinpolyEntityData(3)
													alinpolyEntityData(0) = pt1.X
													alinpolyEntityData(1) = pt1.Y
													alinpolyEntityData(2) = pt2.X
													alinpolyEntityData(3) = pt2.Y
													minx = PltypDef
												End If
												' Each candidate segment is drawn as a temporary
												' polyline and intersected with the alignment. The
												' first one that intersects is kept, and Exit For
												' leaves it until the next search or the next entity.
												If alinpolyEntityData IsNot Nothing Then

													' Only one temporary segment polyline exists at a
													' time; the previous one is removed before the next
													' is drawn.
													If Not temppoly Is Nothing Then temppoly.Delete()
													temppoly = ThisDrawing.ModelSpace.AddLightWeightPolyline(alinpolyEntityData)
													temppoly.Layer = "0"

													findTempIntersectPoints(temppoly, tpoly, alinpoly2dPline, ipntsdefangle)

													If ipntsdefangle.Count > 0 Then
														Exit For
													End If
													alinpolyEntityData = Nothing

													temppoly.Delete()
													temppoly = Nothing
												End If
											Next
										End If


										' The angle runs from the first to the second point of the
										' chosen segment. The segment is then cleared so the next
										' hit starts without one.
										If alinpolyEntityData IsNot Nothing Then
											Dim tempAng1(2) As Double
											Dim tempAng2(2) As Double
											tempAng1(0) = alinpolyEntityData(0)
											tempAng1(1) = alinpolyEntityData(1)
											tempAng2(0) = alinpolyEntityData(2)
											tempAng2(1) = alinpolyEntityData(3)
											tempDefAng = BSD_Acad_Utilities.AngleFromXAxis(tempAng1, tempAng2)

											alinpolyEntityData = Nothing


										End If
										If alinpolyEntityData IsNot Nothing Then
											Dim tempAng1(2) As Double
											Dim tempAng2(2) As Double
											tempAng1(0) = alinpolyEntityData(0)
											tempAng1(1) = alinpolyEntityData(1)
											tempAng2(0) = alinpolyEntityData(2)
											tempAng2(1) = alinpolyEntityData(3)
											tempDefAng = BSD_Acad_Utilities.AngleFromXAxis(tempAng1, tempAng2)

											alinpolyEntityData = Nothing
										End If


										Crossing_Rs.AddNew()
										Crossing_Rs.Fields("X").Value = Eastg
										Crossing_Rs.Fields("Y").Value = Northg

										' Latitude and longitude are written only when a
										' projection is set.
										If ProjectionParam <> "" Then
											dbpty = calc_LL(Eastg, Northg, -1, -1)
											Crossing_Rs.Fields("lat").Value = dbpty.latitude
											Crossing_Rs.Fields("long").Value = dbpty.Longitude
										End If
										' Z comes from the entity's elevation, not from the
										' intersection point. A line, arc, spline or 3D polyline has no
										' Elevation, so its Z is left empty.
										On Error Resume Next
										Crossing_Rs.Fields("Z").Value = BseItm.Elevation
										'Can we overwrite with XDATA?
										Err.Clear()
										xArray = Nothing

										' With MELVOVO_LD_052412 xdata, code and XingType come from
										' element 1 and desc from element 2. Clearances and grades
										' come from the layer table, unless a five-part string under
										' that name gives desc and the clearances.
										BseItm.GetXData("MELVOVO_LD_052412", xdataarr, xArray)
										Xdatas = GetXdata_NET_Str_Single("MELVOVO_LD_052412", BseItm)

										' Resume Next stays in effect until errout is restored
										' below. A missing xdata element or a failed field write
										' then leaves that field unset and does not stop the scan.
										On Error Resume Next

										If Not IsNothing(xArray) Then

											Crossing_Rs.Fields("code").Value = xArray(1)
											Crossing_Rs.Fields("desc").Value = xArray(2)
											Crossing_Rs.Fields("BaseWidth").Value = basewidth
											Crossing_Rs.Fields("BackClearance").Value = BackClear
											Crossing_Rs.Fields("AheadClearance").Value = AheadClear
											Crossing_Rs.Fields("ElevationClearance").Value = ElevClear

											If Not IsNothing(Xdatas) Then
												Dim xsplit As Array = Xdatas.Split(";")
												' A string such as "Fiber;2;5;5;3" sets desc Fiber,
												' base width 2, back 5, ahead 5 and elevation 3. Any
												' other part count keeps the layer values.
												If xsplit.Length = 5 Then
													Crossing_Rs.Fields("desc").Value = xsplit(0).ToString
													Crossing_Rs.Fields("BaseWidth").Value = xsplit(1).ToString
													Crossing_Rs.Fields("BackClearance").Value = xsplit(2).ToString
													Crossing_Rs.Fields("AheadClearance").Value = xsplit(3).ToString
													Crossing_Rs.Fields("ElevationClearance").Value = xsplit(4).ToString
												End If
											End If

											Crossing_Rs.Fields("EnterGrade").Value = EnterGrade
											Crossing_Rs.Fields("ExitGrade").Value = ExitGrade
											Crossing_Rs.Fields("UseGrade").Value = UseGrade
											Crossing_Rs.Fields("XingType").Value = xArray(1)
											' FoundXingCode is True only when MELVOVO_LD_052412 is
											' absent. The MELVOVO_LD_072804 xdata is then tried
											' before falling back to the layer values.
											FoundXingCode = False
										Else
											Crossing_Rs.Fields("desc").Value = Work_Code_Desc

											If PltypPaperMdlsp Then
												Crossing_Rs.Fields("code").Value = Work_Codes
												Crossing_Rs.Fields("XingType").Value = Work_Codes
											Else
												Crossing_Rs.Fields("code").Value = Laycode
												Crossing_Rs.Fields("XingType").Value = Laycode
											End If

											Crossing_Rs.Fields("BaseWidth").Value = basewidth
											Crossing_Rs.Fields("BackClearance").Value = BackClear
											Crossing_Rs.Fields("AheadClearance").Value = AheadClear
											Crossing_Rs.Fields("ElevationClearance").Value = ElevClear
											Crossing_Rs.Fields("EnterGrade").Value = EnterGrade
											Crossing_Rs.Fields("ExitGrade").Value = ExitGrade
											Crossing_Rs.Fields("UseGrade").Value = UseGrade
											FoundXingCode = True
										End If


										' With no MELVOVO_LD_072804 xdata either, this repeats the
										' layer-based code, description and type already written.
										If FoundXingCode = True Then
											'Check xdata_072804
											BseItm.GetXData("MELVOVO_LD_072804", xdataarr, xArray)
											On Error Resume Next
											If Not IsNothing(xArray) Then
												Crossing_Rs.Fields("code").Value = xArray(1)
												Crossing_Rs.Fields("desc").Value = xArray(2)
												Crossing_Rs.Fields("XingType").Value = xArray(1)
											Else
												Crossing_Rs.Fields("desc").Value = Work_Code_Desc
												If PltypPaperMdlsp Then
													Crossing_Rs.Fields("code").Value = Work_Codes
													Crossing_Rs.Fields("XingType").Value = Work_Codes
												Else
													Crossing_Rs.Fields("code").Value = Laycode
													Crossing_Rs.Fields("XingType").Value = Laycode
												End If

											End If
										End If
										On Error GoTo errout

										' Type 21 marks a lightweight or 2D polyline with a
										' nonzero Elevation; every other case gets CrosAttrib,
										' which is 2.
										If StrComp(BseItm.EntityName, "AcDbPolyline", vbTextCompare) = 0 Or StrComp(BseItm.EntityName, "AcDb2dPolyline", vbTextCompare) = 0 Then
											If BseItm.Elevation <> 0 Then
												Crossing_Rs.Fields("Type").Value = 21
											Else
												Crossing_Rs.Fields("Type").Value = CrosAttrib
											End If
										Else
											Crossing_Rs.Fields("Type").Value = CrosAttrib
										End If

										' Station and Eqstation both store the scaled horizontal
										' station; offset is always 0 because the hit lies on the
										' alignment.
										Crossing_Rs.Fields("StaDisplay").Value = 1
										Crossing_Rs.Fields("Aid").Value = alignID
										Crossing_Rs.Fields("station").Value = dist * (UnitSF)
										Crossing_Rs.Fields("Eqstation").Value = dist * (UnitSF)
										Crossing_Rs.Fields("SlopeStation").Value = ptSlopeSta * (UnitSF)

										' DefAngle stays unset when tempDefAng is 0, which
										' includes the case where no segment met the alignment.
										If tempDefAng > 0 Then
											Crossing_Rs.Fields("DefAngle").Value = tempDefAng
										End If
										Crossing_Rs.Fields("offset").Value = 0.0

										' The point row must be saved before its pid can be read
										' for the event row. TempSta and TempDesc are set only
										' after a row is written, so skipped hits never become the
										' reference.
										Crossing_Rs.Update()
										TempSta = Math.Truncate((dist * (UnitSF)))
										TempDesc = Work_Code_Desc

										prfnd = prfnd + 1


										alignxt = Crossing_Rs.Fields("pid").Value
										PLinesDB_Rs.AddNew()
										PLinesDB_Rs.Fields("AID").Value = alignID
										PLinesDB_Rs.Fields("EType").Value = BseItm.EntityName.ToString
										PLinesDB_Rs.Fields("Layer").Value = BseItm.Layer.ToString
										PLinesDB_Rs.Fields("CADFile").Value = ThisDrawing.FullName.ToString
										PLinesDB_Rs.Fields("Handle").Value = BseItm.Handle.ToString
										PLinesDB_Rs.Fields("Closed").Value = "0"
										PLinesDB_Rs.Fields("RefTable_ID").Value = alignxt
										PLinesDB_Rs.Fields("RefTable").Value = "Point"
										PLinesDB_Rs.Fields("Entity_ID").Value = tpid
										PLinesDB_Rs.Fields("ProjID").Value = ProjectID

										PLinesDB_Rs.Update()

										'Link Point to Event
										Crossing_Rs.Fields("Event_ID").Value = PLinesDB_Rs.Fields("Event_ID").Value
										Crossing_Rs.Update()

										' Only a polyline made from a 3D polyline is in the drawing to erase.
										On Error Resume Next
										ErasePolyline(xingPline)
										On Error GoTo errout

									End If

								End If

							Next
						End If


					End If
				End If
			End If
			i = Nothing
ExitForScan:
			' Removes a segment polyline kept by the Exit For in the segment search.
			If Not temppoly Is Nothing Then temppoly.Delete()
			temppoly = Nothing
			frmStatus.IncreaseProgress(1, SS.Count)
			HorCrossFound = HorCrossFound + 1
			frmStatus.txtStatus.Text = prfnd & " Crossings Imported"
			frmStatus.Refresh()

			' DoEvents lets the status form handle a close, so the check below can see it within
			' the same entity.
			System.Windows.Forms.Application.DoEvents()


			If glbExit = 1 Or Not frmStatus.Visible Then GoTo errout


		Next

		' Normal end: recordsets are closed, the alignment polyline is removed and the selection
		' set is deleted, so the next run can add it afresh.
		PLinesDB_Rs.Close()
		Crossing_Rs.Close()
		LineAttribDB_Rs.Close()
		If tpoly IsNot Nothing Then tpoly.Delete()

		frmStatus.Close()

		ThisDrawing.SelectionSets.Item("ssCrossing").Delete()

		' Only the success message is suppressed for automatic runs.
		If Not auto_Renamed Then
			MsgBox("Scan successful " & vbLf & prfnd & " crossings imported", vbInformation, "Alignment Database")
		End If


		Exit Function
' Reached on cancel, when the status form is closed, or on an error during the scan. glbExit tells
' cancel apart from the other cases and is reset to 0.
errout:
		' Mirrors the normal clean-up for a cancelled or failed scan, then reports how many
		' crossings were written before it stopped.
		ThisDrawing.Regen(AcRegenType.acActiveViewport)
		ThisDrawing.SelectionSets.Item("ssCrossing").Delete()
		PLinesDB_Rs.Close()
		Crossing_Rs.Close()
		LineAttribDB_Rs.Close()
		tpoly.Delete()
		frmStatus.Hide()
		frmStatus.Close()
		readXLayers(False, False)

		If glbExit = 0 Then
			MsgBox("Scan error " & prfnd & " crossings imported", vbOKOnly Or vbCritical, "Alignment Database")
		Else
			MsgBox("Scan Canceled " & prfnd & " crossings imported", vbOKOnly Or vbCritical, "Alignment Database")
			glbExit = 0
		End If

		Exit Function

	End Function


End Class
