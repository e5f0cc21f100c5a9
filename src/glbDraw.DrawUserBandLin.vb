' Draws one linear user band into the paper space of the active AutoCAD drawing for a single sheet
' row. Settings and the band's pipe-delimited linear and text styles are read first. Then
' readMatCat is called for the sheet's station range, and when it reports at least one entry, each
' column of MatStasLst is drawn as one segment. Each segment gets a polyline (wide, hatched or
' cased), optional separator ticks on a no-plot layer, vertical station labels, and an optional
' description with a dimension line and wipeout. Every AddLine, AddLightWeightPolyline and AddText
' result gets the same XData block. The function returns readMatCat's count, or 0 on any early
' exit or caught error.
Imports Autodesk.AutoCAD.Interop.Common
Imports System.Runtime.InteropServices

Partial Public Class glbDraw
    ''' <summary>
    ''' X and Y give the sheet origin and dist the band length along the sheet. k selects the row of
    ''' AllUserBandsLoc and n the column of AllUserBands. i is only written into the XData. SF is
    ''' ByRef and may be reset to 1 below, which the caller will see.
    ''' </summary>
    Public Function DrawUserBandLin(ByRef X As Double, ByRef Y As Double, ByRef dist As Double, ByRef i As Integer, ByRef SF As Double, ByRef MatCat As String,
                                   ByRef k As Integer, ByRef n As Integer, ByVal shtrow As DataRow) As Integer
        ' sid identifies the sheet to findXDist, which turns each station into a distance along
        ' the band.
        Dim sid As Integer = shtrow.Item("sid")
        Dim tempLin As BSD_Cmath = New BSD_Cmath()
        Dim ArrPt(2) As Double
        Dim Vec As Object
        Dim StaLoc As Object
        Dim MidPt As Object
        Dim tmpBoolDir As Boolean
        Dim j2 As Integer
        Dim txt As AcadText
        Dim ln As AcadLine
        Dim pt1(3) As Double
        Dim LWPLine As AcadLWPolyline
        Dim LWPLine2 As AcadLWPolyline
        Dim TextStr As String
        Dim TextBasePt As Object
        Dim OK As Object
        Dim Dim_sta_prec As String
        Dim Dim_off_prec As String
        Dim GapTxtSize As Double
        Dim BSize As Double
        Dim MargHt As Double
        Dim Rot As Double
        Dim AutoCadLayer As AcadLayer
        Dim strLayerNameSeparator As String
        Dim TextBH As Double
        Dim LoopCntr As Integer
        Dim GapTxtGap As Double
        Dim Ldr As Object
        Dim Ldr1 As Object
        Dim Ldr2 As Object
        Dim Ldr3 As Object
        Dim SepPt1 As Object
        Dim SepPt2 As Object
        Dim SepTop1 As Object
        Dim SepTop2 As Object
        Dim LineWidth As Double
        Dim TextStyle As String
        Dim TxtArr As Object
        Dim TxtStyleName, TxtLayer, TxtColor, TxtField3, TxtRotation, TxtHeight, TxtFont, TxtAlign, TxtGap, TxtWrap, DimLyr As String
        Dim CurrentFont As Object
        Dim ThisText As AcadTextStyle
        Dim FontFile As String
        Dim XDataType(3) As Short
        Dim XDataValue(3) As Object
        Dim tmpAlign As AcAlignment
        Dim ErrResult As Integer
        ' Group code 1001 holds the registered application name and 1000 holds string values. The
        ' entities drawn here can therefore be found later by that name plus the drawing database,
        ' alignment ID and i.
        XDataType(0) = 1001
        XDataValue(0) = "AD_SHT032404USERBAND"
        XDataType(1) = 1000
        XDataValue(1) = Skyline_Globals.DwgDB
        XDataType(2) = 1000
        XDataValue(2) = Skyline_Globals.alignID
        XDataType(3) = 1000
        XDataValue(3) = i
        j2 = 0
        Dim NoRotText As Boolean
        Dim WrapCntr As Integer
        Dim DescStr, LinearStyle, tmpCell2, tmpCell3, tmpCell4, tmpCell5, tmpCell6, tmpCell7, tmpCell8, tmpCell9, tmpCell10 As String
        Dim NoPlotLyr, tmpStr1, tmpStr2, StaPrecision As String
        Dim B As Object
        Dim WrapInt As Integer
        Dim InpStrArr As Object
        Dim flip As Boolean

        ' The separator ticks go on this layer, which is created with colour 0 and the Continuous
        ' linetype when it is missing.
        NoPlotLyr = US.GetSettings("AlignmentDB", "UserBands", "Separator", "UserBandSeparator", "<DEFAULT>", "<NA>")
        If BSD_Acad_Utilities.DoesLayerExist(NoPlotLyr) = False Then BSD_Acad_Utilities.CreateLayer(NoPlotLyr, 0, "Continuous")
        'See if the line direction is supposed to be reversed 
        tmpBoolDir = US.GetSettings("AlignmentDB", "SheetExtract", "Direction", True, "<DEFAULT>", "<NA>")
        ' NoRotText switches station labels from station format to a plain decimal with the
        ' UseMPPrefix and UseMPsuffix strings around it.
        NoRotText = US.GetSettings("AlignmentDB", "UserBands", "UseMP", False, "<DEFAULT>", "<NA>")
        tmpStr1 = US.GetSettings("AlignmentDB", "UserBands", "UseMPPrefix", "", "<DEFAULT>", "<NA>")
        tmpStr2 = US.GetSettings("AlignmentDB", "UserBands", "UseMPsuffix", "", "<DEFAULT>", "<NA>")
        If US.GetSettings("AlignmentDB", "UserBands", "Usestationprec", False, "<DEFAULT>", "<NA>") = True Then
            staprec = US.GetSettings("AlignmentDB", "UserBands", "Staprec", "0", "<DEFAULT>", "<NA>")
        Else
            staprec = US.GetSettings("AlignmentDB", "SheetExtract", "StaPrec", "1", "<DEFAULT>", "<NA>")
        End If
        ' StaPrecision is used as a settings section name, not as a precision.
        ' UserBandMaterialStations is kept only if its Font is set, otherwise MaterialStations is
        ' used. If that section's Width reads 0, PipeMaterialBand is used instead.
        StaPrecision = "UserBandMaterialStations"
        If US.GetSettings("AlignmentDB", StaPrecision, "Font", "NONE", "<DEFAULT>", "<NA>") = "NONE" Then
            StaPrecision = "MaterialStations"
        Else
            StaPrecision = "UserBandMaterialStations"
        End If


        ' GapTxtSize is later applied as every text's ScaleFactor (width factor), not as a size.
        GapTxtSize = US.GetSettings("AlignmentDB", StaPrecision, "Width", "0.8", "<DEFAULT>", "<NA>") 'This is the line band width
        If GapTxtSize = 0 Then
            StaPrecision = "PipeMaterialBand"
            GapTxtSize = US.GetSettings("AlignmentDB", StaPrecision, "Width", "0.8", "<DEFAULT>", "<NA>") 'This is the line band width
        End If

        strLayerNameSeparator = US.GetSettings("AlignmentDB", StaPrecision, "LayerCalls1", "TEXT", "<DEFAULT>", "<NA>")
        ' The defaults are switched to metric before TextSize and TextGap are read, so their
        ' fallback Default_FontHeight is the metric one.
        If ProjUnits = 1 Or ProjUnits = 4 Then US.ChangeDefaults(BSD_DataTypes.ProjectUnitType.Metric)
        TextBH = US.GetSettings("AlignmentDB", StaPrecision, "TextSize", US.Default_FontHeight, "<DEFAULT>", "<NA>") 'This is the line band text height
        GapTxtGap = US.GetSettings("AlignmentDB", StaPrecision, "TextGap", US.Default_FontHeight, "<DEFAULT>", "<NA>") 'This is the line band gap
        ' Without viewport scaling, every size below is drawn at 1:1 and the sheet's Scale column
        ' divides the distances instead.
        If bViewportScale = False Then SF = 1

        Try
            ' Without an open document there is nothing to draw on, so the function returns 0
            ' after the message.
            ThisDrawing = Autodesk.AutoCAD.ApplicationServices.DocumentExtension.GetAcadDocument(Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument)

        Catch ex As Exception
            MsgBox("No Active .dwg Open. Please Open a .dwg file.", 64, "Information")
            Exit Function
        End Try

        'Here we create the user band separator layer.
        AutoCadLayer = ThisDrawing.Layers.Add(Trim(strLayerNameSeparator))
        AutoCadLayer = Nothing

        ' The linear style needs at least ten pipe-separated fields. Field 1 is the layer, 2 the
        ' colour, 3 the width, 4 the hatch scale, 5 the fill or pattern, 7 the linetype, 8 a
        ' number passed to the hatch and 9 the flip flag. When the band has no style, the tmpCell
        ' variables stay Nothing, and VB compares Nothing as equal to "".
        LinearStyle = findLinearStyle(CInt(AllUserBands(4, n)))
        If Len(LinearStyle) > 1 Then
            InpStrArr = Split(LinearStyle, "|")
            tmpCell2 = Trim(InpStrArr(0))
            tmpCell3 = Trim(InpStrArr(1))
            tmpCell4 = InpStrArr(2)
            tmpCell5 = InpStrArr(3)
            tmpCell6 = InpStrArr(4)
            tmpCell7 = InpStrArr(5)
            tmpCell8 = InpStrArr(6)
            tmpCell9 = InpStrArr(7)
            tmpCell10 = InpStrArr(8)
            If InpStrArr(9) = "True" Then
                flip = True
            Else
                flip = False
            End If
            If tmpCell3 <> "" Then
                BuildLayer(tmpCell3, tmpCell9, CInt(tmpCell4))
            End If
        End If

        'Set AcadText style if it is needed and add the required linetype
        TextStyle = findTextStyle(CInt(AllUserBands(6, n)))
        ' The current text style is saved here because ActiveTextStyle is changed below. It is put
        ' back only at the end of a completed run.
        CurrentFont = ThisDrawing.GetVariable("textstyle")
        Try
            ' The text style needs eleven fields (name, layer, colour, unused, rotation, height,
            ' font, alignment, gap, wrap, dimension layer). A shorter list throws and ends in the
            ' Catch, which returns 0. An empty style returns 0 without drawing anything.
            If Len(TextStyle) > 1 Then
                TxtArr = Split(TextStyle, "|")
                TxtStyleName = Trim(TxtArr(0))
                TxtLayer = Trim(TxtArr(1))
                TxtColor = TxtArr(2)
                TxtField3 = TxtArr(3)
                TxtRotation = TxtArr(4)
                TxtHeight = TxtArr(5)
                TxtFont = Trim(TxtArr(6))
                TxtAlign = TxtArr(7)
                TxtGap = TxtArr(8)
                TxtWrap = TxtArr(9)
                DimLyr = TxtArr(10)
                BuildLayer(TxtLayer, "Continuous", CInt(TxtColor))
                ThisText = ThisDrawing.TextStyles.Add(TxtStyleName)
                ' A bare font name is treated as an AutoCAD shape font, so "romans" becomes
                ' "romans.shx". The name is then lower-cased so the ".ttf" test below does not
                ' depend on case.
                If InStr(1, TxtFont, ".", CompareMethod.Text) = 0 Then
                    TxtFont = TxtFont & ".shx"
                End If
                TxtFont = StrConv(TxtFont, VbStrConv.Lowercase)
                ' A TrueType font given without a path is looked up in the Windows Fonts folder
                ' under %windir%.
                If TxtFont.EndsWith(".ttf") Then
                    If Not TxtFont.Contains("\") Then
                        Try
                            TxtFont = Environment.GetEnvironmentVariable("windir") & "\Fonts\" & TxtFont
                        Catch ex As Exception
                            MsgBox("Font not found!", 64, "User Defined Band")
                            Exit Function
                        End Try
                    End If
                End If
                FontFile = TxtFont
                ' If the font file cannot be set, romans.shx is used and the band name and font
                ' are written to the error log, so drawing continues.
                Try
                    ThisText.fontFile = TxtFont
                Catch ex As COMException
                    If Err.Number <> 0 Then
                        ThisText.fontFile = "romans.shx"
                        ErrResult = glbu1.Write_Error_Log("UB-" & AllUserBands(1, n) & FontFile & " Not Found. Romans.shx used!", 0, 0)
                        Err.Clear()
                    End If
                End Try
                ThisDrawing.ActiveTextStyle = ThisText
            Else
                Exit Function
            End If

            ' tmpAlign is used only for description text. Station labels are always left-aligned.
            tmpAlign = GetAcadTextAlignment(TxtAlign, AcAlignment.acAlignmentLeft)
            ' For ProjUnits 1, SF is converted with 0.0254 (inches to metres). For example, a
            ' width field of "0.02" with SF 50 gives BSize 1.27 and LineWidth 0.0254. An empty
            ' width field falls back to 1% of BSize.
            BSize = SF
            MargHt = 0.5
            If ProjUnits = 1 Then
                BSize = BSize * 0.0254
                MargHt = MargHt * 0.0254
            End If
            If tmpCell5 <> "" Then
                LineWidth = CDbl(tmpCell5) * BSize
            Else
                LineWidth = BSize * 0.01
            End If
            GapTxtGap = GapTxtGap * BSize
            ' With the sheet direction reversed, every segment offset is measured at 180°,
            ' leftward from StaLoc.
            If Not tmpBoolDir Then
                Rot = tempLin.D2R(180)
            Else
                Rot = 0
            End If

            ' In VB Format the "+" is a literal, so "##0+00.0" turns 12345.6 into "123+45.6". The
            ' metric patterns below group three digits after the plus, giving "12+345" for 12345.
            If staprec = 1 Then
                Dim_sta_prec = "##0+00.0"
            ElseIf staprec = 2 Then
                Dim_sta_prec = "##0+00.00"
            ElseIf staprec = 3 Then
                Dim_sta_prec = "##0+00.000"
            ElseIf staprec = 4 Then
                Dim_sta_prec = "##0+00.0000"
            ElseIf staprec = 5 Then
                Dim_sta_prec = "##0+00.00000"
            Else
                Dim_sta_prec = "##0+00"
            End If

            If ProjUnits = 1 Or ProjUnits = 4 Then
                If staprec = 1 Then
                    Dim_sta_prec = "##0+000.0"
                ElseIf staprec = 2 Then
                    Dim_sta_prec = "##0+000.00"
                ElseIf staprec = 3 Then
                    Dim_sta_prec = "##0+000.000"
                ElseIf staprec = 4 Then
                    Dim_sta_prec = "##0+000.0000"
                ElseIf staprec = 5 Then
                    Dim_sta_prec = "##0+000.00000"
                Else
                    Dim_sta_prec = "##0+000"
                End If
                If OffPrec = 1 Then
                    Dim_off_prec = "####0.0"
                ElseIf OffPrec = 2 Then
                    Dim_off_prec = "####0.00"
                ElseIf OffPrec = 3 Then
                    Dim_off_prec = "####0.000"
                ElseIf OffPrec = 4 Then
                    Dim_off_prec = "####0.0000"
                ElseIf OffPrec = 5 Then
                    Dim_off_prec = "####0.00000"
                Else
                    Dim_off_prec = "####0"
                End If
            End If

            ' In NoRotText mode these plain patterns replace the station patterns chosen above for
            ' all unit systems.
            If NoRotText Then
                If staprec = 1 Then
                    Dim_sta_prec = "0.0"
                ElseIf staprec = 2 Then
                    Dim_sta_prec = "0.00"
                ElseIf staprec = 3 Then
                    Dim_sta_prec = "0.000"
                ElseIf staprec = 4 Then
                    Dim_sta_prec = "0.0000"
                ElseIf staprec = 5 Then
                    Dim_sta_prec = "0.00000"
                Else
                    Dim_sta_prec = "0"
                End If
                If ProjUnits = 1 Or ProjUnits = 4 Then
                    If staprec = 1 Then
                        Dim_sta_prec = "0.0"
                    ElseIf staprec = 2 Then
                        Dim_sta_prec = "0.00"
                    ElseIf staprec = 3 Then
                        Dim_sta_prec = "0.000"
                    ElseIf staprec = 4 Then
                        Dim_sta_prec = "0.0000"
                    ElseIf staprec = 5 Then
                        Dim_sta_prec = "0.00000"
                    Else
                        Dim_sta_prec = "0"
                    End If
                End If
            End If

            ' The count returned here is also the function's result. The loop below walks
            ' MatStasLst, MatEqStasLst and MatDescLst column by column.
            j2 = glbu1.readMatCat(MatCat, shtrow.Item("Beg_sta"), shtrow.Item("end_sta"), shtrow.Item("beg_staeq"), shtrow.Item("end_staeq"), shtrow.Item("sid"), 2)

            ' With no material entries nothing is drawn and 0 is returned.
            If j2 < 1 Then Exit Function
            'Set point for loop begin

            ArrPt(0) = X
            ArrPt(1) = Y
            ArrPt(2) = 0
            '*****************************************
            'Actual loop
            '*****************************************
            Vec = BSD_Acad_Utilities.PolarPoint(ArrPt, 0, (ActiveBorder.BdrDrwL * 0.5 + ActiveBorder.BdrDrwXD) * SF)
            ' StaLoc is raised by band offset column 3 plus half of column 4 of AllUserBandsLoc,
            ' which puts it on the band's centreline. Vec sits half the border drawing length plus
            ' BdrDrwXD to the right of X.
            StaLoc = BSD_Acad_Utilities.PolarPoint(Vec, tempLin.D2R(90), (CDbl(AllUserBandsLoc(3, k)) + CDbl(AllUserBandsLoc(4, k)) * 0.5) * SF)
            ' StaLoc is moved to one end of a span of length dist centred on Vec. For example,
            ' with BdrDrwL 30, BdrDrwXD 2, SF 1 and dist 20, Vec is X+17. StaLoc becomes X+7 for
            ' the forward direction, or X+27 when reversed, where Rot 180 then measures leftward.
            If tmpBoolDir Then
                If bViewportScale = True Then
                    StaLoc(0) = StaLoc(0) - dist * 0.5
                Else
                    StaLoc(0) = StaLoc(0) - dist * 0.5 / CDbl(shtrow.Item("Scale"))
                End If
            Else
                If bViewportScale = True Then
                    StaLoc(0) = StaLoc(0) + dist * 0.5
                Else
                    StaLoc(0) = StaLoc(0) + dist * 0.5 / CDbl(shtrow.Item("Scale"))
                End If
            End If

            ' Each column of MatStasLst is a begin/end station pair. DoEvents keeps AutoCAD
            ' responsive while many segments are added.
            For LoopCntr = 0 To UBound(MatStasLst, 2)
                Application.DoEvents()
                Dim sX1 As Double 'x distance to 1st station
                Dim sX2 As Double 'X distance to 2nd station
                Dim MatDist As Double
                ' sX1 and sX2 are sheet distances from findXDist. MatDist is taken as an absolute
                ' value so that reversed pairs still give a positive length.
                sX1 = findXDist(MatStasLst(0, LoopCntr), sid)
                sX2 = findXDist(MatStasLst(1, LoopCntr), sid)
                'find length
                If bViewportScale = True Then
                    MatDist = Math.Abs(sX2 - sX1)
                Else
                    MatDist = Math.Abs((sX2 - sX1) / CDbl(shtrow.Item("Scale")))
                End If
                ' Worked example without viewport scaling: sX1 100, sX2 150 and Scale 50 give
                ' MatDist 1 and MidPt 2.5 along Rot from StaLoc. Ldr then lands at 3.0 (the sX2
                ' end) and Ldr2 at 2.0 (the sX1 end).
                If bViewportScale = True Then
                    MidPt = BSD_Acad_Utilities.PolarPoint(StaLoc, Rot, sX1 + MatDist * 0.5)
                Else

                    MidPt = BSD_Acad_Utilities.PolarPoint(StaLoc, Rot, sX1 / CDbl(shtrow.Item("Scale")) + MatDist * 0.5)
                End If
                Ldr = BSD_Acad_Utilities.PolarPoint(MidPt, Rot, MatDist * 0.5)
                Ldr2 = BSD_Acad_Utilities.PolarPoint(MidPt, Rot + tempLin.D2R(180), MatDist * 0.5)
                ' An LWPolyline takes a flat 2D vertex list, so x and y of Ldr come first,
                ' followed by x and y of Ldr2.
                pt1(0) = Ldr(0)
                pt1(1) = Ldr(1)
                pt1(2) = Ldr2(0)
                pt1(3) = Ldr2(1)
                ' Segments are drawn only when the band has a linear style ID above 0. The
                ' separators and texts below do not depend on this.
                If AllUserBands(4, n) > 0 Then
                    ' <CASING> draws two thin lines instead of one wide one. The polyline is moved
                    ' up half a line width, and its copy is moved from there down a full width, so
                    ' the pair sits LineWidth apart centred on the band axis.
                    If UCase(tmpCell7) = "<CASING>" Then
                        Ldr1 = BSD_Acad_Utilities.PolarPoint(Ldr, tempLin.D2R(90), LineWidth * 0.5)
                        Ldr3 = BSD_Acad_Utilities.PolarPoint(Ldr, tempLin.D2R(270), LineWidth * 0.5)

                        LWPLine = ThisDrawing.PaperSpace.AddLightWeightPolyline(pt1)
                        LWPLine.Layer = Trim(tmpCell3)
                        LWPLine.SetXData(XDataType, XDataValue)
                        LWPLine.Move(Ldr, Ldr1)
                        LWPLine.Update()
                        LWPLine2 = LWPLine.Copy
                        LWPLine2.Move(Ldr1, Ldr3)
                        LWPLine2.Update()
                        LWPLine = Nothing
                    Else
                        LWPLine = ThisDrawing.PaperSpace.AddLightWeightPolyline(pt1)
                        LWPLine.Layer = Trim(tmpCell3)

                        ' Vertex 0 begins the only segment, so one SetWidth call gives the whole
                        ' line its width.
                        LWPLine.SetWidth(0, LineWidth, LineWidth)
                        LWPLine.SetXData(XDataType, XDataValue)
                        LWPLine.Update()
                        'Shade the gap if required
                        If UCase(tmpCell7) <> "SOLID" And UCase(tmpCell7) <> "" And UCase(tmpCell7) <> "<NONE>" And tmpCell7 <> "<CASING>" Then
                            ' Any other fill name is handed on as a hatch pattern, together with
                            ' hatch scale field 4 times SF, numeric field 8, the line width and
                            ' the flip flag. SOLID, empty and <NONE> leave only the wide line.
                            DrawPSHatchObjectByBB(LWPLine, tmpCell7, CDbl(tmpCell6) * SF, "AD_SHT032404USERBAND", i, True, CDbl(InpStrArr(8)), LineWidth, flip)

                        End If
                        LWPLine = Nothing
                    End If
                End If
                ' Each separator runs the full band height (column 4) centred on the segment end.
                ' SepPt1 is at the Ldr end and SepPt2 at the Ldr2 end. Lines are added only when
                ' column 7 of AllUserBands is True.
                SepPt1 = BSD_Acad_Utilities.PolarPoint(Ldr, tempLin.D2R(270), 0.5 * CDbl(AllUserBandsLoc(4, k)) * SF)
                SepTop1 = BSD_Acad_Utilities.PolarPoint(SepPt1, tempLin.D2R(90), CDbl(AllUserBandsLoc(4, k)) * SF)
                If AllUserBands(7, n) = True Then
                    ln = ThisDrawing.PaperSpace.AddLine(SepTop1, SepPt1)
                    ln.Layer = NoPlotLyr
                    ln.SetXData(XDataType, XDataValue)
                    ln.Update()
                    ln = Nothing
                End If

                SepPt2 = BSD_Acad_Utilities.PolarPoint(Ldr2, tempLin.D2R(270), 0.5 * CDbl(AllUserBandsLoc(4, k)) * SF)
                SepTop2 = BSD_Acad_Utilities.PolarPoint(SepPt2, tempLin.D2R(90), CDbl(AllUserBandsLoc(4, k)) * SF)
                If AllUserBands(7, n) = True Then
                    ln = ThisDrawing.PaperSpace.AddLine(SepTop2, SepPt2)
                    ln.Layer = NoPlotLyr
                    ln.SetXData(XDataType, XDataValue)
                    ln.Update()
                    ln = Nothing
                End If

                'Write the Text in the user Band
                If AllUserBands(10, n) = True Then
                    ' The end-station label at SepPt1 is skipped when it matches the next
                    ' segment's start station to three decimals, because that segment labels the
                    ' same station at its SepPt2. AndAlso binds tighter than OrElse, so LoopCntr +
                    ' 1 is only read for segments before the last.
                    If UBound(MatStasLst, 2) = 0 Or LoopCntr = UBound(MatStasLst, 2) OrElse LoopCntr < UBound(MatStasLst, 2) AndAlso Not CInt(MatStasLst(1, LoopCntr) * 1000) / 1000 = CInt(MatStasLst(0, LoopCntr + 1) * 1000) / 1000 Then
                        ' The label starts 0.3 text heights up and to the left (135°) of the
                        ' separator foot, and is turned 90° to read upward along the tick.
                        TextBasePt = BSD_Acad_Utilities.PolarPoint(SepPt1, tempLin.D2R(135), CDbl(TxtHeight) * SF * 0.3)
                        ' The plain value is scaled by 1000 for ProjUnits 1 or 4 and by 5280
                        ' otherwise. For example, 2640 with one decimal prints as "0.5" between
                        ' the prefix and suffix.
                        If NoRotText Then
                            If ProjUnits = 1 Or ProjUnits = 4 Then
                                TextStr = tmpStr1 & Format(MatEqStasLst(1, LoopCntr) / 1000, Dim_sta_prec) & tmpStr2
                            Else
                                TextStr = tmpStr1 & Format(MatEqStasLst(1, LoopCntr) / 5280, Dim_sta_prec) & tmpStr2
                            End If
                        Else
                            TextStr = Format(MatEqStasLst(1, LoopCntr), Dim_sta_prec)
                        End If
                        ' A non-zero text gap moves the label back against the drawing direction
                        ' and up by the same amount, both times SF.
                        If CDbl(TxtGap) <> 0 Then
                            If tmpBoolDir = True Then
                                TextBasePt(0) = TextBasePt(0) - CDbl(TxtGap) * SF
                            Else
                                TextBasePt(0) = TextBasePt(0) + CDbl(TxtGap) * SF
                            End If
                            TextBasePt(1) = TextBasePt(1) + CDbl(TxtGap) * SF
                        End If
                        txt = ThisDrawing.PaperSpace.AddText(TextStr, TextBasePt, CDbl(TxtHeight) * SF)
                        txt.HorizontalAlignment = AcHorizontalAlignment.acHorizontalAlignmentLeft
                        txt.ScaleFactor = GapTxtSize
                        txt.Rotation = tempLin.D2R(90)
                        txt.Layer = Trim(TxtLayer)
                        txt.StyleName = TxtStyleName
                        txt.SetXData(XDataType, XDataValue)
                        txt.Update()
                        txt = Nothing

                    End If

                    ' The start station of every segment is always labelled, at the Ldr2 end.
                    TextBasePt = BSD_Acad_Utilities.PolarPoint(SepPt2, tempLin.D2R(135), CDbl(TxtHeight) * SF * 0.3)
                    If NoRotText Then
                        If ProjUnits = 1 Or ProjUnits = 4 Then
                            TextStr = tmpStr1 & Format(MatEqStasLst(0, LoopCntr) / 1000, Dim_sta_prec) & tmpStr2
                        Else
                            TextStr = tmpStr1 & Format(MatEqStasLst(0, LoopCntr) / 5280, Dim_sta_prec) & tmpStr2
                        End If
                    Else
                        TextStr = Format(MatEqStasLst(0, LoopCntr), Dim_sta_prec)
                    End If
                    If CDbl(TxtGap) <> 0 Then
                        If tmpBoolDir = True Then
                            TextBasePt(0) = TextBasePt(0) - CDbl(TxtGap) * SF
                        Else
                            TextBasePt(0) = TextBasePt(0) + CDbl(TxtGap) * SF
                        End If
                        TextBasePt(1) = TextBasePt(1) + CDbl(TxtGap) * SF
                    End If
                    txt = ThisDrawing.PaperSpace.AddText(TextStr, TextBasePt, CDbl(TxtHeight) * SF)
                    txt.HorizontalAlignment = AcHorizontalAlignment.acHorizontalAlignmentLeft
                    txt.ScaleFactor = GapTxtSize
                    txt.Rotation = tempLin.D2R(90)
                    txt.Layer = Trim(TxtLayer)
                    txt.StyleName = TxtStyleName
                    txt.SetXData(XDataType, XDataValue)
                    txt.Update()
                    txt = Nothing
                End If

                ' Column 9 turns on the description text and column 8 the dimension line that goes
                ' with it.
                If AllUserBands(9, n) = True Then
                    'Begin doing the new text

                    If AllUserBands(8, n) = True Then 'Then draw band line
                        If AllUserBands(4, n) > 0 Then
                            TextBasePt = BSD_Acad_Utilities.PolarPoint(MidPt, tempLin.D2R(90), CDbl(TxtGap) * SF * 0.5)
                            OK = BSD_Acad_Utilities.PolarPoint(MidPt, tempLin.D2R(90), CDbl(TxtGap) * SF * 1.25)
                        Else
                            TextBasePt = BSD_Acad_Utilities.PolarPoint(MidPt, tempLin.D2R(90), -CDbl(TxtGap) * SF)
                        End If

                    Else
                        TextBasePt = BSD_Acad_Utilities.PolarPoint(MidPt, tempLin.D2R(90), -CDbl(TxtGap) * SF)
                    End If
                    If CDbl(TxtGap) <> 0 Then
                        If tmpBoolDir = True Then
                            TextBasePt(0) = TextBasePt(0) - CDbl(TxtGap) * SF
                        Else
                            TextBasePt(0) = TextBasePt(0) + CDbl(TxtGap) * SF
                        End If
                        TextBasePt(1) = TextBasePt(1) + CDbl(TxtGap) * SF
                    End If

                    ' WrapInt keeps its last value when wrapping is off, and it is 0 unless
                    ' WrapString has run. WrapString splits DescStr into B and returns the upper
                    ' index of the lines.
                    DescStr = MatDescLst(0, LoopCntr)
                    If CInt(TxtWrap) > 0 Then
                        WrapInt = WrapString(DescStr, B, CInt(TxtWrap))
                    End If
                    If WrapInt < 1 Then
                        If AllUserBands(8, n) = True Then 'Then draw band line
                            If AllUserBands(4, n) > 0 Then
                                DrawPSDimLine(OK(0), OK(1), MatDist, SF, "UserBandDimensionLine", XDataType, XDataValue, CDbl(TxtHeight))
                            Else
                                DrawPSDimLine(MidPt(0), MidPt(1), MatDist, SF, "UserBandDimensionLine", XDataType, XDataValue, CDbl(TxtHeight))
                            End If
                        End If
                        txt = ThisDrawing.PaperSpace.AddText(DescStr, TextBasePt, CDbl(TxtHeight) * SF)
                        ' Both Alignment and TextAlignmentPoint are set, so that non-left
                        ' alignments place the text at TextBasePt.
                        txt.Alignment = tmpAlign
                        txt.TextAlignmentPoint = TextBasePt
                        txt.Layer = Trim(TxtLayer)
                        txt.StyleName = TxtStyleName
                        txt.ScaleFactor = GapTxtSize

                        txt.Rotation = tempLin.D2R(CDbl(TxtRotation))
                        txt.SetXData(XDataType, XDataValue)
                        txt.Update()
                        If AllUserBands(8, n) = True Then 'Then draw band line
                            BSD_Acad_Utilities.CreateWipeout(txt, LoopCntr, "UserBandText", "UserBandTextMask" & LoopCntr, 0, Nothing)
                        End If

                        txt = Nothing
                    Else
                        If AllUserBands(8, n) = True Then 'Then draw band line
                            If AllUserBands(4, n) > 0 Then
                                ' The first line is raised 1.3 text heights per extra line, so the
                                ' last line lands back on the original base. For example, with
                                ' WrapInt 2 and height 0.1, lines sit at +0.26, +0.13 and 0. The
                                ' dimension line goes 2·WrapInt heights above the raised start.
                                TextBasePt = BSD_Acad_Utilities.PolarPoint(TextBasePt, tempLin.D2R(90), CDbl(TxtHeight) * SF * 1.3 * WrapInt)
                                OK = BSD_Acad_Utilities.PolarPoint(TextBasePt, tempLin.D2R(90), CDbl(TxtHeight) * SF * 2 * WrapInt)
                                DrawPSDimLine(OK(0), OK(1), MatDist, SF, "UserBandDimensionLine", XDataType, XDataValue, CDbl(TxtHeight))
                            Else
                                DrawPSDimLine(MidPt(0), MidPt(1), MatDist, SF, "UserBandDimensionLine", XDataType, XDataValue, CDbl(TxtHeight))
                                TextBasePt = BSD_Acad_Utilities.PolarPoint(TextBasePt, tempLin.D2R(90), -CDbl(TxtHeight) * SF * 0.2 * WrapInt)
                            End If
                        Else
                            TextBasePt = BSD_Acad_Utilities.PolarPoint(TextBasePt, tempLin.D2R(90), -CDbl(TxtHeight) * SF * 0.2 * WrapInt)
                        End If
                        ' The gap shift is already in TextBasePt from above. Line placement
                        ' comes from the WrapInt offsets.
                        For WrapCntr = 0 To WrapInt
                            ' The loop runs from 0 to WrapInt, giving WrapInt + 1 lines, each 1.3
                            ' text heights below the previous one (270°).
                            txt = ThisDrawing.PaperSpace.AddText(B(WrapCntr), TextBasePt, CDbl(TxtHeight) * SF)
                            txt.Alignment = tmpAlign
                            txt.TextAlignmentPoint = TextBasePt
                            txt.Layer = Trim(TxtLayer)
                            txt.StyleName = TxtStyleName
                            txt.ScaleFactor = GapTxtSize

                            txt.Rotation = tempLin.D2R(CDbl(TxtRotation))
                            txt.SetXData(XDataType, XDataValue)
                            txt.Update()
                            If AllUserBands(8, n) = True Then 'Then draw band line
                                BSD_Acad_Utilities.CreateWipeout(txt, LoopCntr, "UserBandText", "UserBandTextMask" & LoopCntr, 0, Nothing)
                            End If
                            txt = Nothing
                            TextBasePt = BSD_Acad_Utilities.PolarPoint(TextBasePt, tempLin.D2R(270), CDbl(TxtHeight) * SF * 1.3)
                        Next WrapCntr
                    End If
                End If
            Next

            ' This is the only place the saved text style is restored. The earlier exits and the
            ' Catch leave ActiveTextStyle set to the band's style.
            ThisDrawing.SetVariable("textstyle", CurrentFont)
            Return j2
        Catch ex As Exception
            ' Any failure inside the Try returns 0 and logs the band name with the first sheet
            ' drawing number. Entities already added stay in the drawing.
            DrawUserBandLin = 0
            ErrResult = glbu1.Write_Error_Log("Linear Definition: " & AllUserBands(1, n) & " for Drawing: " & shtDwgNo(0), 0, 0)
        End Try
    End Function

End Class
