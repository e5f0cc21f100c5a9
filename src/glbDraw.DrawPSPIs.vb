' Places PI band labels as paper-space text in the active AutoCAD drawing for one sheet, described
' by a sheet data row. It first reads the band settings while the global settings connection is
' open and closes that connection before drawing. It then prepares the text style and layer, and
' derives an anchor point on the band from the border geometry, the sheet index and the distance
' arguments. Next it walks the global station arrays. For each station inside the sheet's range it
' builds a label string, spaces the label along the band, tags the text with xdata, and can draw a
' leader back to the alignment point. The position routines return their results through the
' shared ptCalcX/Y/Z globals, so each call is read back right after it is made.
Imports System.Data.OleDb
Imports System.IO
Imports Autodesk.AutoCAD.Interop
Imports Autodesk.AutoCAD.Interop.Common
Imports System.Runtime.InteropServices
Imports System.Math
Imports DevExpress.XtraEditors

Partial Public Class glbDraw
	''' <summary>
	''' Returns without setting a result. It writes back through ByRef: hgt is replaced by the
	''' height setting, lyr is trimmed, and SF is forced to 1 when viewport scaling is off. ind is
	''' compared with 0 and with the last sheet index to apply the GroupBeg and GroupEnd shifts.
	''' </summary>
	Public Function DrawPSPIs(ByRef pt As Object, ByRef hgt As Double,
							  ByRef lyr As String, ByRef SF As Double, ByRef ind As Integer,
							  ByRef dist As Double, ByVal shtrow As DataRow) As Integer

		' The connection is opened only while the settings below are read. It is closed again
		' before any text is drawn, and also on the early exit when no drawing is active.
		If Skyline_Globals.globalDbs.State = ADODB.ObjectStateEnum.adStateClosed Then
			Skyline_Globals.globalDbs.Open(Skyline_Globals.DwgDB)
		End If

		Try
			' Gets the COM document for the active drawing. If there is none, the connection is
			' closed and the function exits without drawing.
			Skyline_Globals.ThisDrawing = Autodesk.AutoCAD.ApplicationServices.DocumentExtension.GetAcadDocument(Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument)
		Catch etd As System.Exception
			MsgBox("No Active .dwg Open. Please Open a .dwg file.", MsgBoxStyle.Information, Title:="Information")
			If Skyline_Globals.globalDbs.State = ADODB.ObjectStateEnum.adStateOpen Then
				Skyline_Globals.globalDbs.Close()
			End If
			Exit Function
		End Try

		' "0", "1" or "2" selects when a leader is drawn in the leader step at the end of the
		' loop.
		Dim usePIbandString As String = Skyline_Globals.US.GetSettings("AlignmentDB", "SheetExtract", "StationLeaderStations", "2", "<DEFAULT>", "<NA>")
		Dim bSpace As Boolean = Skyline_Globals.US.GetSettings("AlignmentDB", "SheetExtract", "Comma", True, "<DEFAULT>", "<NA>")
		Dim bCaps As Boolean = Skyline_Globals.US.GetSettings("AlignmentDB", "SheetExtract", "Upper", False, "<DEFAULT>", "<NA>")
		' When True, labels advance to the right along the band (angle 0). Otherwise they advance
		' to the left.
		Dim vDir As Object = Skyline_Globals.US.GetSettings("AlignmentDB", "SheetExtract", "Direction", True, "<DEFAULT>", "<NA>")
		Dim bSpacePI As Boolean = Skyline_Globals.US.GetSettings("AlignmentDB", "PIBand", "IncludeSpaces", False, "<DEFAULT>", "<NA>")

		Dim pitextlayer As String = Skyline_Globals.US.GetSettings("AlignmentDB", "SheetExtract", "PILayer", "TEXT_PI", "<DEFAULT>", "<NA>")
		Dim bMatchcode As Boolean = Skyline_Globals.US.GetSettings("AlignmentDB", "SheetExtract", "MatchCode", False, "<DEFAULT>", "<NA>")
		Dim pitextRotation As Double = Skyline_Globals.US.GetSettings("AlignmentDB", "SheetExtract", "PITextAngle", "90.0", "<DEFAULT>", "<NA>")
		' When this is positive it replaces the default spacing buffer of 1.4 text heights.
		Dim PIGap As Double = Skyline_Globals.US.GetSettings("AlignmentDB", "SheetExtract", "HorGap", "0.0", "<DEFAULT>", "<NA>")
		hgt = Skyline_Globals.US.GetSettings("AlignmentDB", "SheetExtract", "PITextSize", 0.08, "<DEFAULT>", "<NA>")
		Dim pitextFontWidth As String = Skyline_Globals.US.GetSettings("AlignmentDB", "SheetExtract", "PIWidth", 1.0, "<DEFAULT>", "<NA>")
		Dim blnPIFormat As Boolean = Skyline_Globals.US.GetSettings("AlignmentDB", "PIBand", "PIFormat", False, "<DEFAULT>", "<NA>")
		Dim blnShowPrefix As Boolean = Skyline_Globals.US.GetSettings("AlignmentDB", "PIBand", "PIShowPrefix", True, "<DEFAULT>", "<NA>")
		Dim pitextFontFace As String = Skyline_Globals.US.GetSettings("AlignmentDB", "PIBand", "PIFont", "Romans", "<DEFAULT>", "<NA>")
		Dim sPILSuffix As String = Skyline_Globals.US.GetSettings("AlignmentDB", "PIBand", "PILSuffix", "LT.", "<DEFAULT>", "<NA>")
		Dim sPIRSuffix As String = Skyline_Globals.US.GetSettings("AlignmentDB", "PIBand", "PIRSuffix", "RT.", "<DEFAULT>", "<NA>")
		Dim sPISymbol As String = Skyline_Globals.US.GetSettings("AlignmentDB", "PIBand", "PISymbol", "<", "<DEFAULT>", "<NA>")
		Dim bIncludeDEFCOL As Boolean = Skyline_Globals.US.GetSettings("AlignmentDB", "PIBand", "IncludeDef", False, "<DEFAULT>", "<NA>")

		Dim vUnderline As Object = Skyline_Globals.US.GetSettings("AlignmentDB", "PIBand", "PIUnderline", False, "<DEFAULT>", "<NA>")


		Dim bCBLeader As Boolean = Skyline_Globals.US.GetSettings("AlignmentDB", "PIBand", "CBLeader_pi", False, "<DEFAULT>", "<NA>")
		Dim iPIStaPrec As String = Skyline_Globals.US.GetSettings("AlignmentDB", "PIBand", "PIStaPrec", "0", "<DEFAULT>", "<NA>")

		Dim iStaPrec As Integer
		Dim scaleFac As Double
		Dim PIStyleIndex As Integer

		PIStyleIndex = Skyline_Globals.US.GetSettings("AlignmentDB", "PIBand", "PITextStyle", -1, "<DEFAULT>", "<NA>")
		Dim blnDropSS As Boolean

		blnDropSS = Skyline_Globals.US.GetSettings("AlignmentDB", "PIBand", "PIFormatDropSS", False, "<DEFAULT>", "<NA>")

		' Throws if the stored precision setting is not numeric.
		iStaPrec = CInt(iPIStaPrec)
		Dim blnShowStations As Boolean = Skyline_Globals.US.GetSettings("AlignmentDB", "PIBand", "PIShowStations", True, "<DEFAULT>", "<NA>")

		If Skyline_Globals.globalDbs.State = ADODB.ObjectStateEnum.adStateOpen Then
			Skyline_Globals.globalDbs.Close()
		End If

		'
		'If PI band text style wasn't previously set then it's a new drawing, create it.
		'
		Dim pitextStyleName As String
		Dim buffer As Double
		Dim pitextcolor As Integer
		Dim pitextVJust As String
		Dim pitextHJust As String
		Dim ActiveTextStyle As AcadTextStyle
		Dim textalignment As AcAlignment
		Dim BoldIndeces As Integer
		Dim insertBold As Boolean
		' A positive index loads a stored text style record. Otherwise the fallback "PITEXT" style
		' is built from the individual settings read above.
		If PIStyleIndex > 0 Then
			' The record is pipe-delimited in this order: name, layer, color, width, rotation,
			' height, font, horizontal justification, gap, bold, vertical justification. Field 8
			' feeds both PIGap and buffer.
			Dim vTextStyle As String = findTextStyle(PIStyleIndex)
			Dim currText As Object = Skyline_Globals.ThisDrawing.GetVariable("textstyle")
			Dim TextStyles() As String
			If Len(vTextStyle) > 1 Then
				TextStyles = Split(vTextStyle, "|")
				pitextStyleName = Trim(TextStyles(0))
				pitextlayer = Trim(TextStyles(1))
				pitextcolor = TextStyles(2)
				pitextFontWidth = CDbl(TextStyles(3))
				pitextRotation = TextStyles(4)
				hgt = TextStyles(5)
				pitextFontFace = Trim(TextStyles(6))
				pitextHJust = TextStyles(7)
				PIGap = TextStyles(8)
				buffer = TextStyles(8)
				BoldIndeces = TextStyles(9)
				insertBold = False
				If BoldIndeces > 0 Then
					insertBold = True
				End If
				pitextVJust = TextStyles(10)

				ActiveTextStyle =
					Skyline_Globals.ThisDrawing.TextStyles.Add(pitextStyleName)

				'set the font file.
				If InStr(1, pitextFontFace, ".", CompareMethod.Text) = 0 Then
					pitextFontFace += ".shx"
				End If

				pitextFontFace = StrConv(pitextFontFace, VbStrConv.Lowercase)
				' A bare TrueType name is given the Windows Fonts folder. For example, "arial.ttf"
				' becomes windir\Fonts\arial.ttf.
				If pitextFontFace.EndsWith(".ttf") Then
					If Not pitextFontFace.Contains("\") Then
						Try
							pitextFontFace = Environment.GetEnvironmentVariable("windir") & "\Fonts\" & pitextFontFace

						Catch etc As System.Exception
							MsgBox("Font not found!", MsgBoxStyle.Information, Title:="PI Band")
							Exit Function

						End Try
					End If
				End If


				' A COM error from the font assignment or from creating the layer ends the
				' function with a message.
				Try
					ActiveTextStyle.fontFile = pitextFontFace
					Skyline_Globals.ThisDrawing.ActiveTextStyle = ActiveTextStyle

					'	set the PI Band layer as defined in the align/parcel mgr dlg
					Dim piLayer As Autodesk.AutoCAD.Interop.Common.AcadLayer
					piLayer = Skyline_Globals.ThisDrawing.Layers.Add(Trim(pitextlayer))
					SetTextStyleColor(piLayer, pitextcolor)
				Catch etc As COMException
					MsgBox(etc.Message & "! Please check Font of Text Style '" & pitextStyleName & "'",
						MsgBoxStyle.Information +
						MsgBoxStyle.OkOnly, Title:="PI")
					Exit Function
				End Try
			Else
				' Only the current style name is used here. No style, layer or justification is
				' set up, so pitextHJust stays Nothing when it reaches the alignment lookup.
				pitextStyleName = CStr(currText)
			End If

		Else
			' On the fallback path pitextcolor stays 0 and pitextHJust is unset, so the alignment
			' falls back to bottom-left.
			textalignment = Nothing
			pitextStyleName = "PITEXT"
			ActiveTextStyle = Skyline_Globals.ThisDrawing.TextStyles.Add(pitextStyleName)
			'set the font file.
			If InStr(1, pitextFontFace, ".", CompareMethod.Text) = 0 Then
				pitextFontFace += ".shx"
			End If

			pitextFontFace = StrConv(pitextFontFace, VbStrConv.Lowercase)
			If pitextFontFace.EndsWith(".ttf") Then
				If Not pitextFontFace.Contains("\") Then
					Try
						pitextFontFace = Environment.GetEnvironmentVariable("windir") & "\Fonts\" & pitextFontFace

					Catch etc As System.Exception
						MsgBox("Font not found!", MsgBoxStyle.Information, Title:="PI Band")
						Exit Function

					End Try
				End If
			End If
			Try
				ActiveTextStyle.fontFile = pitextFontFace
				Skyline_Globals.ThisDrawing.ActiveTextStyle = ActiveTextStyle

				'	set the PI Band layer as defined in the align/parcel mgr dlg
				Dim piLayer As Autodesk.AutoCAD.Interop.Common.AcadLayer
				piLayer = Skyline_Globals.ThisDrawing.Layers.Add(Trim(pitextlayer))
				SetTextStyleColor(piLayer, pitextcolor)
			Catch etc As COMException
				MsgBox(etc.Message & "! Please check Font of Text Style '" & pitextStyleName & "'",
					MsgBoxStyle.Information +
					MsgBoxStyle.OkOnly, Title:="Ownership")
				Exit Function
			End Try
		End If
		textalignment = GetAcadTextAlignment(pitextHJust, AcAlignment.acAlignmentBottomLeft)
		If IsDBNull(bMatchcode) Then bMatchcode = False
		If IsDBNull(bSpacePI) Then bSpacePI = False
		If IsDBNull(blnPIFormat) Then blnPIFormat = False
		' Every label gets this xdata: group code 1001 for the application name, then three 1000
		' strings holding the database path, the alignment ID and the sheet index.
		Dim sXdataType(3) As Short
		Dim sXdataValue(3) As Object

		sXdataType(0) = 1001
		sXdataValue(0) = "AD_SHT032404PI"
		sXdataType(1) = 1000
		sXdataValue(1) = Skyline_Globals.DwgDB
		sXdataType(2) = 1000
		sXdataValue(2) = Skyline_Globals.alignID
		sXdataType(3) = 1000
		sXdataValue(3) = ind
		Dim Sep As String
		If bSpace Then Sep = ", " Else Sep = " "
		Dim Prec As String
		If Skyline_Globals.OffPrec = 1 Then
			Prec = "####0.0'"
		ElseIf Skyline_Globals.OffPrec = 2 Then
			Prec = "####0.00'"
		ElseIf Skyline_Globals.OffPrec = 3 Then
			Prec = "####0.000'"
		ElseIf Skyline_Globals.OffPrec = 4 Then
			Prec = "####0.0000'"
		ElseIf Skyline_Globals.OffPrec = 5 Then
			Prec = "####0.0000'"
		Else
			Prec = "####0'"
		End If
		Dim stprec As String
		' Station format. For example, iStaPrec 2 formats 1234.567 as "12+34.57".
		If iStaPrec = 1 Then
			stprec = "##0+00.0"
		ElseIf iStaPrec = 2 Then
			stprec = "##0+00.00"
		ElseIf iStaPrec = 3 Then
			stprec = "##0+00.000"
		ElseIf iStaPrec = 4 Then
			stprec = "##0+00.0000"
		ElseIf iStaPrec = 5 Then
			stprec = "##0+00.00000"
		Else
			stprec = "##0+00"
		End If

		' Project units 1 and 4 put three digits after the plus. For example, 12345.6 with
		' precision 0 becomes "12+346".
		If Skyline_Globals.ProjUnits = 1 Or Skyline_Globals.ProjUnits = 4 Then
			If iStaPrec = 1 Then
				stprec = "##0+000.0"
			ElseIf iStaPrec = 2 Then
				stprec = "##0+000.00"
			ElseIf iStaPrec = 3 Then
				stprec = "##0+000.000"
			ElseIf iStaPrec = 4 Then
				stprec = "##0+000.0000"
			ElseIf iStaPrec = 5 Then
				stprec = "##0+000.00000"
			Else
				stprec = "##0+000"
			End If
		End If

		Dim sttextWid As Double = 0
		lyr = lyr.Trim(" "c)
		Dim lyrLayer As Autodesk.AutoCAD.Interop.Common.AcadLayer
		' The caller's layer is created only when its trimmed name is non-empty.
		If lyr <> "" Then lyrLayer = Skyline_Globals.ThisDrawing.Layers.Add(Trim(lyr))
		Dim stUnderline As String
		' "%%u" is the AutoCAD underline code. When underline is off, stUnderline stays Nothing
		' and adds nothing to the text.
		If vUnderline = True Then
			stUnderline = "%%u"
		End If
		' Without viewport scaling, every scaled offset below uses raw paper-space sizes.
		If Skyline_Globals.bViewportScale = False Then SF = 1
		' The anchor starts half the border drawing width plus BdrDrwXD to the right of pt.
		Dim tmPoint As Object = BSD_Acad_Utilities.PolarPoint(pt, 0.0, (Skyline_Globals.ActiveBorder.BdrDrwL * 0.5 + Skyline_Globals.ActiveBorder.BdrDrwXD) * SF)
		Dim nstext As Object, bnStext As Object

		' Shifts the anchor back by half of dist, against the label direction. The first and last
		' sheets (ind 0 or the upper bound of shtStas dimension 2) get a further half GroupBeg or
		' GroupEnd shift. For example, vDir True and dist 10 moves the anchor 5 units left.
		If vDir = True Then
			tmPoint = BSD_Acad_Utilities.PolarPoint(tmPoint, BSD_Cmath.D2R(180), dist * 0.5)
			If ind = 0 Then
				tmPoint = BSD_Acad_Utilities.PolarPoint(tmPoint, 0.0, Skyline_Globals.GroupBeg * 0.5)
			ElseIf ind = UBound(Skyline_Globals.shtStas, 2) Then
				tmPoint = BSD_Acad_Utilities.PolarPoint(tmPoint, BSD_Cmath.D2R(180), Skyline_Globals.GroupEnd * 0.5)
			End If
		Else
			tmPoint = BSD_Acad_Utilities.PolarPoint(tmPoint, 0.0, dist * 0.5)
			If ind = 0 Then
				tmPoint = BSD_Acad_Utilities.PolarPoint(tmPoint, BSD_Cmath.D2R(180), Skyline_Globals.GroupBeg * 0.5)
			ElseIf ind = UBound(Skyline_Globals.shtStas, 2) Then
				tmPoint = BSD_Acad_Utilities.PolarPoint(tmPoint, 0.0, Skyline_Globals.GroupEnd * 0.5)
			End If
		End If

		' Raises the anchor to the PI band height on the border.
		tmPoint = BSD_Acad_Utilities.PolarPoint(tmPoint, BSD_Cmath.D2R(90), Skyline_Globals.ActiveBorder.BdrPIBandY * SF)

		' curr_stext is a fixed reference point just right of the anchor. Accumulated label widths
		' are measured from it, and labels are relocated relative to it.
		Dim curr_stext As Object = BSD_Acad_Utilities.PolarPoint(tmPoint, 0.0, 0.00001)
		Dim apt As Object = BSD_Acad_Utilities.PolarPoint(tmPoint, 0.0, 0.0)
		'

		Dim endsta As Object, stax As Double, beg_sta As Object
		' stax stays at the sheet's beginning station. beg_sta and endsta move forward to each
		' placed label's station.
		beg_sta = shtrow("Beg_sta")
		stax = beg_sta
		endsta = beg_sta
		Dim x, i As Object, v As Integer, nsta As String
		Dim stl As String
		v = 0
		' The loop runs only when the upper bound is above 0, so an array with a single element
		' places nothing.
		i = UBound(Skyline_Globals.AllStas, 1)
		'
		'	set the buffer so that PI stations that more toward the
		'	ends beyond the glbe tolerance still show up when pt of (0,0) is plotted in PS
		'
		If PIGap > 0 Then
			buffer = PIGap * SF
		Else
			buffer = hgt * 1.4 * SF
		End If

		Dim dummy As Integer
		Dim sPt(2) As Double
		Dim ePt(2) As Double

		' sPt and ePt are the sheet's start and end points. beg_ang is the direction between them,
		' and later angles are compared against it.
		dummy = glbu1.calc_ptFromHSta(shtrow("Beg_sta"), 10)
		sPt(0) = Skyline_Globals.ptCalcX
		sPt(1) = Skyline_Globals.ptCalcY
		sPt(2) = Skyline_Globals.ptCalcZ
		dummy = glbu1.calc_ptFromHSta(shtrow("end_sta"), 10)
		ePt(0) = Skyline_Globals.ptCalcX
		ePt(1) = Skyline_Globals.ptCalcY
		ePt(2) = Skyline_Globals.ptCalcZ

		Dim beg_ang As Double = BSD_Acad_Utilities.AngleFromXAxis(sPt, ePt)
		Dim mid_ang As Double
		Dim oPt(2) As Double
		Dim lastpp(2) As Double
		' Counts placed labels. The leftward overlap test is skipped for the first one.
		Dim lNumPtsPlaced As Long = 0
		Dim Xrecord As Object
		Dim pt3 As AcadText

		If i > 0 Then
			For x = 0 To i

				System.Windows.Forms.Application.DoEvents()

				' Accepts stations up to 0.25 outside the sheet's range. Begin and end markers are
				' skipped and not counted.
				If Skyline_Globals.AllStas(x) >= (shtrow("Beg_sta") - 0.25) And Skyline_Globals.AllStas(x) _
					<= (shtrow("END_sta") + 0.25) Then
					If Skyline_Globals.AllDesc(x) = "BEGIN STA." Then
						Continue For
					End If
					If Skyline_Globals.AllDesc(x) = "END STA." Then
						Continue For
					End If
					lNumPtsPlaced = lNumPtsPlaced + 1
					endsta = CDbl(Skyline_Globals.AllStas(x))
					Dim stadist As Double

					' Paper distance of the station from the sheet start. For example, station
					' 1150 on a sheet beginning at 1000 with Scale 50 gives 3.
					If Skyline_Globals.bViewportScale = True Then
						stadist = endsta - stax
					Else
						stadist = ((endsta - stax) / shtrow("Scale"))
					End If
					' Rightward labels are also nudged half a text height further.
					If vDir = True Then
						apt = BSD_Acad_Utilities.PolarPoint(tmPoint, 0.0, stadist + hgt * 0.5 * SF)

					Else
						apt = BSD_Acad_Utilities.PolarPoint(tmPoint, BSD_Cmath.D2R(180), stadist)

					End If
					'
					'	check for text overlap, and move "text location" if needed
					'
					If vDir Then
						If apt(0) < lastpp(0) + hgt * SF Then
							Dim off As Double = (lastpp(0) + hgt * SF) - apt(0)
							apt(0) = apt(0) + hgt * SF * 0.5 + off
						End If
					Else
						If apt(0) > lastpp(0) - hgt * SF And lNumPtsPlaced <> 1 Then
							Dim off As Double = apt(0) - (lastpp(0) - hgt * SF)
							apt(0) = apt(0) - hgt * 0.5 * SF - off
						End If
					End If


					' The label point becomes the segment end. delta is its angle away from the
					' sheet direction and is used as a cosine factor below.
					ePt(0) = apt(0)
					ePt(1) = apt(1)
					ePt(2) = apt(2)

					mid_ang = BSD_Acad_Utilities.AngleFromXAxis(sPt, ePt)
					Dim delta = BSD_Cmath.CalcDelta(beg_ang, mid_ang, False)

					' Descriptions end in a three-character side token. "RT." selects the right
					' suffix, and anything else selects the left one. With spaces off, four
					' characters are cut instead. For example, "N45d30'E RT." leaves stl
					' "N45d30'E".
					If bSpacePI = True Then
						stl = Left(Skyline_Globals.AllDesc(x), Len(Skyline_Globals.AllDesc(x)) - 3)
						nsta = Right(Skyline_Globals.AllDesc(x), 3)
						If nsta = "RT." Then
							If blnShowStations = True Then
								bnStext = Format(Skyline_Globals.AllEQStas(x), stprec) & " " & stl &
										  sPIRSuffix
							Else
								bnStext = stl & sPIRSuffix
							End If
						Else
							If blnShowStations = True Then
								bnStext = Format(Skyline_Globals.AllEQStas(x), stprec) & " " & stl & sPILSuffix
							Else
								bnStext = stl & sPILSuffix

							End If
						End If
					Else
						stl = Left(Skyline_Globals.AllDesc(x), Len(Skyline_Globals.AllDesc(x)) - 4)
						nsta = Right(Skyline_Globals.AllDesc(x), 3)
						If nsta = "RT." Then
							If blnShowStations = True Then
								bnStext = Format(Skyline_Globals.AllEQStas(x), stprec) & " " & stl &
										  sPIRSuffix
							Else
								bnStext = stl & sPIRSuffix
							End If
						Else
							If blnShowStations = True Then
								bnStext = Format(Skyline_Globals.AllEQStas(x), stprec) & " " & stl & sPILSuffix
							Else
								bnStext = stl & sPILSuffix

							End If
						End If
					End If

					' The accumulated projected station spacing is compared with the distance from
					' the reference point plus the buffer. If it is larger, the label moves to the
					' reference point plus that width.
					Dim tDist As Object = Abs(apt(0) - curr_stext(0) + buffer)

					If Skyline_Globals.bViewportScale = True Then
						sttextWid = ((endsta - beg_sta)) * Cos(delta) + sttextWid
					Else
						sttextWid = ((endsta - beg_sta) / shtrow("Scale")) * Cos(delta) + sttextWid
					End If

					Dim extra As Double
					If Skyline_Globals.ProjUnits = 1 Or Skyline_Globals.ProjUnits = 4 Then
						extra = 2.54 / 1000
					Else
						extra = 0.01 * 10
					End If

					' Relocation applies only when the station has advanced more than extra*SF
					' past the previous label's station.
					If endsta > beg_sta + extra * SF Then
						If sttextWid > tDist Then
							If vDir = True Then
								apt = BSD_Acad_Utilities.PolarPoint(curr_stext, 0.0, sttextWid)
							Else
								apt = BSD_Acad_Utilities.PolarPoint(curr_stext, BSD_Cmath.D2R(180), sttextWid)
							End If
						End If
					End If
					' The first "d" or "D" that directly follows a digit becomes "%%d", the
					' AutoCAD degree symbol. For example, 45d30' becomes 45%%d30'.
					If System.Text.RegularExpressions.Regex.IsMatch(CStr(bnStext), "[0-9][dD]") Then
						bnStext = New System.Text.RegularExpressions.Regex("(?<=[0-9])[dD]").Replace(CStr(bnStext), "%%d", 1)
					End If
					' Without the description column, any label lacking "STA" is rebuilt from the
					' station, the symbol and the first six characters of stl.
					If bIncludeDEFCOL = False Then
						If InStr(1, bnStext, "STA", CompareMethod.Text) = 0 Then
							Dim en As String = Left(stl, 6)
							If bSpacePI Then
								If blnShowStations = True Then
									bnStext = Format(Skyline_Globals.AllEQStas(x), stprec) & " " & sPISymbol & " " &
											  en
								Else
									bnStext = sPISymbol & " " & en
								End If
							Else
								If blnShowStations = True Then
									bnStext = Format(Skyline_Globals.AllEQStas(x), stprec) & " " & sPISymbol & en
								Else
									bnStext = sPISymbol & en
								End If
							End If
						End If
					Else
						Dim en As String
						Dim dn As String

						' The side is read from the label built above. An ending other than "LT."
						' picks the right suffix.
						If Right(bnStext, 3) = "LT." Then
							v = 0
							dn = sPILSuffix
						Else
							v = 1
							dn = sPIRSuffix
						End If

						' A blank symbol falls back to the first six characters of stl. The prefix
						' setting off empties the symbol.
						If IsNothing(sPISymbol) Or sPISymbol = " " Then sPISymbol = Left(stl, 6)
						If blnShowPrefix = False Then sPISymbol = ""
						If blnPIFormat = True Then
							If InStr(1, bnStext, "STA", CompareMethod.Text) = 0 Then
								' Takes everything after the "<" and the character following it.
								' For example, "AB< 45%%d" gives "45%%d".
								en = Right(bnStext, Len(bnStext) - InStr(1, bnStext, "<", CompareMethod.Text) - 1)
								If (Len(en) > 0) Then
									en = FormatSurveyAngletoDDmmss(en, blnDropSS)
								Else
									' An empty angle is replaced with "00.0000".
									en = "00.0000"
								End If
								If bSpacePI Then
									If blnShowStations = True Then
										bnStext = Format(Skyline_Globals.AllEQStas(x), stprec) & " " & sPISymbol & " " &
												  en & " " & dn
									Else
										bnStext = sPISymbol & " " & en & " " & dn
									End If

								Else
									If blnShowStations = True Then
										bnStext = Format(Skyline_Globals.AllEQStas(x), stprec) & " " & sPISymbol & en &
												  dn
									Else
										bnStext = sPISymbol & en & dn

									End If
								End If
							End If
						Else
							' Drops seconds when a double quote appears after the first character.
							' The three characters after the first apostrophe are removed
							' everywhere they occur. For example, 45%%d30'15" becomes 45%%d30'.
							If blnDropSS = True Then
								If bnStext.ToString().IndexOf("""") > 0 Then

									Dim seconds = bnStext.ToString().Substring(bnStext.ToString().IndexOf("'") + 1, 3)
									bnStext = bnStext.ToString().Replace(seconds, "")
								End If
							End If
							If InStr(1, bnStext, "STA", CompareMethod.Text) = 0 Then
								en = Right(bnStext, Len(bnStext) - InStr(1, bnStext, "<", CompareMethod.Text) - 1)
								If bSpacePI Then
									If blnShowStations = True Then
										bnStext = Format(Skyline_Globals.AllEQStas(x), stprec) & " " & sPISymbol & " " &
												  en
									Else
										bnStext = sPISymbol & " " & en
									End If

								Else
									If blnShowStations = True Then
										bnStext = Format(Skyline_Globals.AllEQStas(x), stprec) & " " & sPISymbol & en
									Else
										bnStext = sPISymbol & en

									End If

								End If
							End If
						End If
					End If

					If bCaps = 1 Or bCaps = True Then
						bnStext = UCase(bnStext)
					End If
					' Collapses each pair of spaces to one in a single pass, then trims leading
					' spaces.
					bnStext = bnStext.ToString.Replace("  ", " ").TrimStart()
					Dim oText As AcadText
					Dim stenc As String
					' Text is created only for a positive height. Xrecord is set to 1 and pt3
					' holds the text so the leader step can reach it.
					If (hgt > 0.0) Then
						oText = Skyline_Globals.ThisDrawing.PaperSpace.AddText(stUnderline & bnStext, apt, hgt * SF)
						oText.Alignment = textalignment
						oText.TextAlignmentPoint = apt
						oText.Rotation = BSD_Cmath.D2R(pitextRotation)
						If Not BSD_Acad_Utilities.DoesLayerExist(pitextlayer) Then BSD_Acad_Utilities.CreateLayer(
							pitextlayer, 0, "Continuous")
						oText.Layer = Trim(pitextlayer)
						oText.StyleName = pitextStyleName
						Xrecord = 1
						pt3 = oText
						oText.ScaleFactor = pitextFontWidth
						oText.SetXData(sXdataType, sXdataValue)
						oText.Update()
						oText = Nothing
					End If
					' Project units 3 add a second bracketed text at the same point. The station,
					' and any offset beyond ±0.01, are multiplied by 0.3048. For example, 1000
					' gives "[0+304.80]".
					If Skyline_Globals.ProjUnits = 3 Then
						If Skyline_Globals.AllOffs(x) < -0.01 Then
							stenc = "]        [" & Format(Abs(Skyline_Globals.AllOffs(x) * 0.3048), "##0+000.00") & "]"
						ElseIf Skyline_Globals.AllOffs(x) > 0.01 Then
							stenc = "]        [" & Format(Abs(Skyline_Globals.AllOffs(x) * 0.3048), "##0+000.00") & "]"
						Else
							stenc = "]"
						End If
						bnStext = "[" & Format(Skyline_Globals.AllEQStas(x) * 0.3048, "##0+000.00") & stenc
						If hgt > 0 Then
							oText = Skyline_Globals.ThisDrawing.PaperSpace.AddText(stUnderline & bnStext, apt, hgt * SF)
							oText.Alignment = textalignment
							oText.TextAlignmentPoint = apt
							oText.Rotation = BSD_Cmath.D2R(pitextRotation)
							oText.Layer = Trim(pitextlayer)
							oText.StyleName = pitextStyleName
							oText.ScaleFactor = pitextFontWidth
							oText.SetXData(sXdataType, sXdataValue)
							oText.Update()
							pt3 = oText
							oText = Nothing
						End If
					End If
					' Carries the label position, the segment start and the station forward for
					' the next overlap, angle and width checks.
					lastpp = apt

					sPt(0) = ePt(0)
					sPt(1) = ePt(1)
					sPt(2) = ePt(2)

					beg_sta = endsta

				End If
				'
				'	place a leader back to a POT
				'
				If bCBLeader = True And Skyline_Globals.AllStas(x) >= (shtrow("Beg_sta") - 0.25) And Skyline_Globals.AllStas(x) _
					<= (shtrow("END_sta") + 0.25) Then

					' Locates the alignment point for the last placed label's station. The
					' horizontal or the other station routine is chosen by GroupStaType.
					If Skyline_Globals.GroupStaType = 0 Then
						dummy = glbu1.calc_ptFromHSta(endsta, 10)
					Else
						dummy = glbu1.calc_ptFromSSta(endsta, 10)
					End If
					oPt(0) = Skyline_Globals.ptCalcX
					oPt(1) = Skyline_Globals.ptCalcY
					oPt(2) = Skyline_Globals.ptCalcZ
					nstext = oPt
					' A zero band height shows the message for each station in range, and no
					' leader is drawn.
					If Skyline_Globals.ActiveBorder.BdrPIBandY = 0.0 Then
						MsgBox("PI band height is 0, please set up PI band in Border.", MsgBoxStyle.Information, "PI Band")
					Else
						' Mode "0" draws a leader whenever a station is in range. Mode "1" draws
						' one when Xrecord equals "0", and mode "2" when Xrecord equals "1".
						If usePIbandString = "0" Then
							DrawPSLeader(nstext, pt3, SF, CStr(sXdataValue(0)), ind, 1)
						End If

						If usePIbandString = "1" And Xrecord = "0" Then
							DrawPSLeader(nstext, pt3, SF, CStr(sXdataValue(0)), ind, 1)
						End If
						If usePIbandString = "2" And Xrecord = "1" Then
							DrawPSLeader(nstext, pt3, SF, CStr(sXdataValue(0)), ind, 1)
						End If
					End If

					' Clears the label reference so the next station's leader uses only text
					' created for that station.
					pt3 = Nothing
				End If
			Next
		End If

	End Function
End Class
