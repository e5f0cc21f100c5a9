' Draws one linear user band on the active drawing's paper space for sheet i: for each material
' run listed in MatStasLst it adds an optional thin polyline, optional end ticks, optional rotated
' station labels and an optional description. Settings are read first, then a text style and layer
' are built from the pipe-delimited record returned by findTextStyle for the band, then
' glbu1.readMatCat is called with the sheet's station range. The loop geometry hangs off one base
' point shifted along the band by half of dist. Every entity gets the same XData, and the
' drawing's active text style is switched during drawing and restored before the normal return.
Option Strict Off
Option Explicit On

Imports Autodesk.AutoCAD.Interop
Imports Autodesk.AutoCAD.Interop.Common

Partial Public Class glbDraw

    Public Function DrawUserBandLinear(ByRef X As Double, ByRef Y As Double, ByRef dist As Double, ByRef i As Integer, ByRef SF As Double, ByRef MatCat As String, ByRef k As Integer, ByRef n As Integer) As Integer 'Ver 14 updates Nov 2017

        Dim assystr As String
        Dim Pbasept(2) As Double
        Dim LeadTgtPoint As Object
        Dim TxtInsPoint1, TxtInsPoint2, CLTgtPt, CLTgtPt2 As Object
        Dim BandAttr As AcadText
        Dim xline As AcadLine
        Dim xOffsPt As Object
        Dim xLine2 As AcadLWPolyline
        Dim TextStyleName As String, TextFontFile As String, measurestyle As Object
        Dim PtOffsetObj As Object
        Dim Plinescale As Double
        Dim UtilityTextHeight As Double, UtilityHorTextGap As Double
        Dim pipe_material As AcadLayer
        Dim pipe_material_str, text_layer_str As String
        Dim TextHt, TextGap As Double
        Dim NewTextStyle As AcadTextStyle
        Dim StaFontWC, xFieldLengp As String
        Dim acadText_alignment As AcAlignment
        Dim textOvrHang As Double
        Dim TextGap2 As String
        Dim SlopeAngle As Double
        Dim DirectionSurvey As Boolean
        Dim MatStaPt, PointEndR, PointEndL As Object
        Dim plinevrts(3) As Double
        Dim ArrayCount, mdl As Integer
        Dim SheetUserBandXDATA(3) As Short
        Dim SheetUserBandXDATAValues(3) As Object
        Dim align_ub_notes As String
        Dim Old_Style, old_bigFont, old_TextHeight, old_width_factor, old_oblique_angle, old_Gen As String
        Dim WriteLogError As Integer

        ' XData uses group code 1001 for the registered application name, followed by 1000 string
        ' entries holding the drawing database, the alignment id and the sheet index, so every
        ' entity drawn here can be traced back to this sheet.
        SheetUserBandXDATA(0) = 1001
        SheetUserBandXDATAValues(0) = "AD_SHT032404USERBAND"

        SheetUserBandXDATA(1) = 1000
        SheetUserBandXDATAValues(1) = DwgDB

        SheetUserBandXDATA(2) = 1000
        SheetUserBandXDATAValues(2) = alignID

        SheetUserBandXDATA(3) = 1000
        SheetUserBandXDATAValues(3) = i
        ArrayCount = 0

        ' If the UserBandMaterialStations section has no Font entry (the default "NONE" comes
        ' back), the text settings below are read from the MaterialStations section instead.
        If US.GetSettings("AlignmentDB", "UserBandMaterialStations", "Font", "NONE", "<DEFAULT>", "<NA>") = "NONE" Then
            align_ub_notes = "MaterialStations"
        Else
            align_ub_notes = "UserBandMaterialStations"
        End If

        ' When no document is active the message is shown and control jumps to EndDraw, so the
        ' function returns 0 without drawing.
        Try
            ThisDrawing = CType(Autodesk.AutoCAD.ApplicationServices.DocumentExtension.GetAcadDocument(Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument), AcadDocument)
        Catch ex As Exception
            MsgBox("No Active .dwg Open. Please Open a .dwg file.", MsgBoxStyle.Information, "Information")
            GoTo EndDraw
        End Try

        DirectionSurvey = CType(US.GetSettings("AlignmentDB", "SheetExtract", "Direction", True, "<DEFAULT>", "<NA>"), Boolean)

        staprec = CType(US.GetSettings("AlignmentDB", "SheetExtract", "StaPrec", "0", "<DEFAULT>", "<NA>"), Long)

        ' The value stored under "Width" is used below as the ScaleFactor of the station labels,
        ' not as a height.
        UtilityTextHeight = CType(US.GetSettings("AlignmentDB", align_ub_notes, "Width", US.Default_FontWidth, "<DEFAULT>", "<NA>"), Double)

        pipe_material_str = CType(US.GetSettings("AlignmentDB", "PipeMaterialBand", "LayerCalls", "TEXT", "<DEFAULT>", "<NA>"), String)

        TextHt = CType(US.GetSettings("AlignmentDB", align_ub_notes, "TextSize", US.Default_FontHeight, "<DEFAULT>", "<NA>"), Double)
        TextGap = CType(US.GetSettings("AlignmentDB", align_ub_notes, "TextGap", US.Default_FontHeight, "<DEFAULT>", "<NA>"), Double)
        TextGap2 = CType(US.GetSettings("AlignmentDB", align_ub_notes, "VertGap", "0.0", "<DEFAULT>", "<NA>"), String)

        ' Adding the layer makes sure it exists before polylines and ticks are put on it; the
        ' returned layer object itself is not needed.
        pipe_material = ThisDrawing.Layers.Add(Trim(pipe_material_str))
        pipe_material = Nothing

        TextStyleName = findTextStyle(CInt(AllUserBands(6, n)))
        measurestyle = ThisDrawing.GetVariable("textstyle")

        Try

            If Len(TextStyleName) > 1 Then

                ' Fields 0 to 9 of the record are read by position, so a record with fewer than
                ' ten fields throws and ends in the outer Catch.
                Dim c_array As Object = Split(TextStyleName, "|")

                Old_Style = Trim(c_array(0)) 'Text style name
                text_layer_str = Trim(c_array(1)) 'Layer name
                Dim textstyle_font_file As String = c_array(2)
                old_bigFont = c_array(3)
                old_TextHeight = c_array(4)
                old_width_factor = c_array(5)
                Dim stdev As String = Trim(c_array(6))
                old_oblique_angle = c_array(7)
                old_Gen = c_array(8)
                Dim old_last_used As String = c_array(9)

                pipe_material = ThisDrawing.Layers.Add(Trim(text_layer_str))

                NewTextStyle = ThisDrawing.TextStyles.Add(Old_Style)

                ' A font name with no extension is taken as a shape font, so "romans" becomes
                ' "romans.shx". The name is then lowercased, and a bare TrueType name such as
                ' "Arial.TTF" becomes "arial.ttf" under the Windows Fonts folder.
                If InStr(1, stdev, ".", CompareMethod.Text) = 0 Then
                    stdev = stdev & ".shx"
                End If

                stdev = StrConv(stdev, VbStrConv.Lowercase)

                If stdev.EndsWith(".ttf") Then
                    If Not stdev.Contains("\") Then
                        stdev = Environment.GetEnvironmentVariable("windir") & "\Fonts\" & stdev
                    End If
                End If

                TextFontFile = stdev

                Try
                    ' If the font file can't be loaded, the style falls back to romans.shx and the
                    ' band name and missing file are written to the error log, so drawing goes on.
                    NewTextStyle.fontFile = TextFontFile
                Catch ex As System.Runtime.InteropServices.COMException
                    If Err.Number <> 0 Then
                        NewTextStyle.fontFile = "romans.shx"
                        WriteLogError = glbu1.Write_Error_Log("UB-" & AllUserBands(1, n) & TextFontFile & " Not Found. Romans.shx used!", 0, 0)
                        Err.Clear()
                    End If
                End Try

                ' The active text style is changed here and restored before a normal return. The station
                ' labels below set no StyleName, so they use it.
                ThisDrawing.ActiveTextStyle = NewTextStyle

            Else
                acadText_alignment = AcAlignment.acAlignmentLeft
            End If

            acadText_alignment = GetAcadTextAlignment(old_oblique_angle, AcAlignment.acAlignmentBottomLeft)

            Plinescale = SF
            UtilityHorTextGap = 0.5

            ' For ProjUnits 1 or 4, the polyline scale and gap are multiplied by 0.0254. For
            ' example, SF 40 gives Plinescale 1.016 instead of 40.
            If ProjUnits = 1 Or ProjUnits = 4 Then
                Plinescale = Plinescale * 0.0254
                UtilityHorTextGap = UtilityHorTextGap * 0.0254
            End If

            ' The polyline width is one hundredth of Plinescale, for example 0.4 for SF 40 in
            ' other units.
            textOvrHang = Plinescale * 0.01

            TextGap = TextGap * Plinescale

            'Get slope angle      
            If DirectionSurvey = False Then
                SlopeAngle = D2R(180)  'South
            Else
                SlopeAngle = 0    'North
            End If

            ' staprec sets the decimals of station labels. With "##0+00.0", Format writes 1234.5
            ' as "12+34.5".
            Select Case staprec
                Case 1
                    StaFontWC = "##0+00.0"
                Case 2
                    StaFontWC = "##0+00.00"
                Case 3
                    StaFontWC = "##0+00.000"
                Case 4
                    StaFontWC = "##0+00.0000"
                Case 5
                    StaFontWC = "##0+00.00000"
                Case Else
                    StaFontWC = "##0+00"
            End Select

            ' For ProjUnits 1 or 4, stations are grouped by thousands, so "##0+000" writes 12345
            ' as "12+345".
            If ProjUnits = 1 Or ProjUnits = 4 Then

                Select Case staprec
                    Case 1
                        StaFontWC = "##0+000.0"
                    Case 2
                        StaFontWC = "##0+000.00"
                    Case 3
                        StaFontWC = "##0+000.000"
                    Case 4
                        StaFontWC = "##0+000.0000"
                    Case 5
                        StaFontWC = "##0+000.00000"
                    Case Else
                        StaFontWC = "##0+000"
                End Select

                Select Case OffPrec
                    Case 1
                        xFieldLengp = "####0.0"
                    Case 2
                        xFieldLengp = "####0.00"
                    Case 3
                        xFieldLengp = "####0.000"
                    Case 4
                        xFieldLengp = "####0.0000"
                    Case 5
                        xFieldLengp = "####0.00000"
                    Case Else
                        xFieldLengp = "####0"
                End Select

            End If

            'Find begin and end points for all available materials     
            ArrayCount = glbu1.readMatCat(MatCat, shtStas(0, i), shtStas(1, i), shtStasEQ(0, i), shtStasEQ(1, i), shtSheetIndx(i), 2)
            ' No materials for this sheet means nothing is drawn, and the jump to EndDraw returns
            ' 0.
            If ArrayCount < 1 Then
                GoTo EndDraw
            End If

            Pbasept(0) = CDbl(X)
            Pbasept(1) = CDbl(Y)
            Pbasept(2) = CDbl(0)

            ' The base point is moved right by half the border drawing length plus BdrDrwXD, then
            ' up to the middle of the band row: AllUserBandsLoc(3, k) plus half the band height
            ' AllUserBandsLoc(4, k), all times SF.
            PtOffsetObj = BSD_Acad_Utilities.PolarPoint(Pbasept, 0, CDbl((ActiveBorder.BdrDrwL * 0.5 + ActiveBorder.BdrDrwXD) * SF))
            LeadTgtPoint = BSD_Acad_Utilities.PolarPoint(PtOffsetObj, D2R(90), CDbl((AllUserBandsLoc(3, k) + (AllUserBandsLoc(4, k)) * 0.5) * SF))

            ' LeadTgtPoint is moved half of dist to the left for north survey direction, or to the
            ' right otherwise, so it sits at the end of the sheet where station shtStas(0, i) is
            ' drawn.
            If DirectionSurvey = True Then
                LeadTgtPoint(0) = LeadTgtPoint(0) - CDbl(dist * 0.5) 'In North Direction
            Else
                LeadTgtPoint(0) = LeadTgtPoint(0) + CDbl(dist * 0.5)
            End If

            ' Each column mdl of MatStasLst is one material run: row 0 is its start station and
            ' row 2 its length. The run's midpoint lies (start - sheet start + length/2) from
            ' LeadTgtPoint, to the right for north direction and to the left otherwise. For
            ' example, sheet start 1000, run start 1050 and length 100 put the midpoint 100 units
            ' away, with ends at 50 and 150. These distances are not multiplied by SF.
            For mdl = 0 To UBound(MatStasLst, 2) 'Calculate MAT Reference point, The Reference points is start of MAT Stations 

                If Not DirectionSurvey = True Then
                    MatStaPt = BSD_Acad_Utilities.PolarPoint(LeadTgtPoint, D2R(180), CDbl(MatStasLst(0, mdl) - shtStas(0, i) + (MatStasLst(2, mdl)) * 0.5))
                    ' Whatever the direction, PointEndR is the left end of the run and PointEndL
                    ' the right end.
                    PointEndR = BSD_Acad_Utilities.PolarPoint(MatStaPt, D2R(180), CDbl((MatStasLst(2, mdl)) * 0.5))
                    PointEndL = BSD_Acad_Utilities.PolarPoint(MatStaPt, 0, CDbl((MatStasLst(2, mdl)) * 0.5))
                Else
                    MatStaPt = BSD_Acad_Utilities.PolarPoint(LeadTgtPoint, 0, CDbl(MatStasLst(0, mdl) - shtStas(0, i) + (MatStasLst(2, mdl)) * 0.5))
                    PointEndR = BSD_Acad_Utilities.PolarPoint(MatStaPt, D2R(180), CDbl((MatStasLst(2, mdl)) * 0.5))
                    PointEndL = BSD_Acad_Utilities.PolarPoint(MatStaPt, 0, CDbl((MatStasLst(2, mdl)) * 0.5))
                End If

                'Finding begin and end points subtend rectangle for specific material category and stations
                plinevrts(0) = CDbl(PointEndR(0))
                plinevrts(1) = CDbl(PointEndR(1))
                plinevrts(2) = CDbl(PointEndL(0))
                plinevrts(3) = CDbl(PointEndL(1))

                ' Column 4 of AllUserBands only decides whether the polyline is drawn; its width
                ' always comes from textOvrHang.
                If CDbl(AllUserBands(4, n)) > 0 Then 'Plinewidth

                    ' The four doubles are the two 2D vertices of one straight segment across the
                    ' run.
                    xLine2 = ThisDrawing.PaperSpace.AddLightWeightPolyline(plinevrts)
                    xLine2.Layer = Trim(pipe_material_str)
                    xLine2.SetWidth(0, textOvrHang, textOvrHang)
                    xLine2.SetXData(SheetUserBandXDATA, SheetUserBandXDATAValues)
                    xLine2.Update()
                    xLine2 = Nothing
                End If

                ' The tick at the left end runs from half the band height below the end point to
                ' half above it, so it spans the full band row.
                CLTgtPt2 = BSD_Acad_Utilities.PolarPoint(PointEndR, D2R(270), CDbl(0.5 * AllUserBandsLoc(4, k)) * SF) 'Changed North 90 to South 270
                CLTgtPt = BSD_Acad_Utilities.PolarPoint(CLTgtPt2, D2R(90), CDbl(AllUserBandsLoc(4, k)) * SF)

                ' Column 7 of AllUserBands turns the end ticks on for both ends.
                If CBool(AllUserBands(7, n)) = True Then

                    xline = ThisDrawing.PaperSpace.AddLine(CLTgtPt, CLTgtPt2)
                    xline.Layer = Trim(pipe_material_str)
                    xline.SetXData(SheetUserBandXDATA, SheetUserBandXDATAValues)
                    xline.Update()
                    xline = Nothing

                End If

                TxtInsPoint1 = BSD_Acad_Utilities.PolarPoint(PointEndL, D2R(270), CDbl(0.5 * AllUserBandsLoc(4, k)) * SF) 'Changed North 90 to South 270
                TxtInsPoint2 = BSD_Acad_Utilities.PolarPoint(TxtInsPoint1, D2R(90), CDbl(AllUserBandsLoc(4, k)) * SF)

                If CBool(AllUserBands(7, n)) = True Then

                    xline = ThisDrawing.PaperSpace.AddLine(TxtInsPoint2, TxtInsPoint1)
                    xline.Layer = Trim(pipe_material_str)
                    xline.SetXData(SheetUserBandXDATA, SheetUserBandXDATAValues)
                    xline.Update()
                    xline = Nothing

                End If

                'Linear Material band  

                If CBool(AllUserBands(10, n)) = True Then

                    xOffsPt = BSD_Acad_Utilities.PolarPoint(CLTgtPt2, D2R(135), CDbl(TextGap * 1.2))

                    ' The survey direction swaps the two equation stations, so in north direction
                    ' the left end shows MatEqStasLst(0, mdl), and otherwise it shows
                    ' MatEqStasLst(1, mdl).
                    If DirectionSurvey = True Then
                        assystr = Format(MatEqStasLst(0, mdl), StaFontWC)
                    Else
                        assystr = Format(MatEqStasLst(1, mdl), StaFontWC)
                    End If

                    ' TextGap2 is a string compared with 0 under loose typing; a non-zero value
                    ' raises the label by that amount times SF.
                    If TextGap2 <> "" AndAlso TextGap2 <> 0 Then
                        xOffsPt(1) = xOffsPt(1) + CDbl(TextGap2) * SF
                    End If

                    BandAttr = ThisDrawing.PaperSpace.AddText(assystr, xOffsPt, CDbl(TextHt * SF))
                    BandAttr.HorizontalAlignment = AcHorizontalAlignment.acHorizontalAlignmentLeft
                    BandAttr.ScaleFactor = CDbl(UtilityTextHeight)
                    BandAttr.Rotation = D2R(90)
                    BandAttr.Layer = Trim(text_layer_str)
                    BandAttr.SetXData(SheetUserBandXDATA, SheetUserBandXDATAValues)
                    BandAttr.Update()
                    BandAttr = Nothing

                    xOffsPt = BSD_Acad_Utilities.PolarPoint(TxtInsPoint1, D2R(135), CDbl(TextGap * 1.2))

                    ' The right-end label takes the other equation station, mirroring the left-end
                    ' choice.
                    If DirectionSurvey = True Then
                        assystr = Format(MatEqStasLst(1, mdl), StaFontWC)
                    Else
                        assystr = Format(MatEqStasLst(0, mdl), StaFontWC)
                    End If

                    If TextGap2 <> "" AndAlso TextGap2 <> 0 Then
                        xOffsPt(1) = xOffsPt(1) + CDbl(TextGap2) * SF
                    End If

                    BandAttr = ThisDrawing.PaperSpace.AddText(assystr, xOffsPt, CDbl(TextHt * SF))
                    BandAttr.HorizontalAlignment = AcHorizontalAlignment.acHorizontalAlignmentLeft
                    BandAttr.ScaleFactor = CDbl(UtilityTextHeight)
                    BandAttr.Rotation = D2R(90)
                    BandAttr.Layer = Trim(text_layer_str)
                    BandAttr.SetXData(SheetUserBandXDATA, SheetUserBandXDATAValues)
                    BandAttr.Update()
                    BandAttr = Nothing

                End If

                'Place LabelText and LabelDesc - Ver 13 April09
                If CBool(AllUserBands(9, n)) = True Then

                    xOffsPt = BSD_Acad_Utilities.PolarPoint(MatStaPt, D2R(90), CDbl(old_Gen) * SF * 0.5)

                    BandAttr = ThisDrawing.PaperSpace.AddText(MatDescLst(0, mdl), xOffsPt, CDbl(old_width_factor) * SF)
                    BandAttr.Alignment = acadText_alignment
                    ' A text object with an alignment other than left is placed by its
                    ' TextAlignmentPoint, so the point is set again after the alignment.
                    BandAttr.TextAlignmentPoint = xOffsPt
                    BandAttr.Layer = Trim(text_layer_str)
                    BandAttr.StyleName = Old_Style
                    BandAttr.ScaleFactor = CDbl(old_bigFont)
                    BandAttr.Rotation = D2R(CDbl(old_TextHeight))
                    BandAttr.SetXData(SheetUserBandXDATA, SheetUserBandXDATAValues)
                    BandAttr.Update()
                    BandAttr = Nothing
                End If

            Next

            ' Restores the text style that was active on entry, which the station labels changed.
            ThisDrawing.SetVariable("textstyle", measurestyle)

            Return ArrayCount

        Catch ex As Exception
            ' Any error while drawing returns 0 and logs the band name with the first drawing
            ' number; entities drawn before the error stay in the drawing.
            DrawUserBandLinear = 0
            WriteLogError = glbu1.Write_Error_Log("Linear Definition: " & AllUserBands(1, n) & " for Drawing: " & shtDwgNo(0), 0, 0)
        End Try
' Every jump lands here without setting a return value, so the Integer result is 0.
EndDraw:
    End Function

End Class
