' Draws one sheet's station band into paper space of the active drawing. The band has two vertical
' edge lines, optional rotated station labels at both ends, twelve evenly spaced horizontal grid
' lines with counts 1 through 12, and a vertical tick with a station label at every whole multiple
' of deltho between the start and end stations, plus half-interval lines between ticks. Settings
' come from column 0 of GVLst and from US.GetSettings, and stations come from column i of shtStas.
' Every created entity gets the same extended data, and the band's bottom-left corner is written
' to shtProfStPt. The GVTEXT style is current while drawing, and the previous style is restored at
' the end.
Option Strict Off
Option Explicit On
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Interop
Imports Autodesk.AutoCAD.Interop.Common
Imports System.Math

Partial Public Class glbDraw

    ''' <summary>
    ''' X and Y locate the sheet. dist is the band width and is used unscaled, while BandY, bandht
    ''' and text heights are multiplied by sf. i selects the station column in shtStas. YAxis of
    ''' "Left", "Right" or "Both" places the grid counts; any other value draws the grid lines with
    ''' no counts.
    ''' </summary>
    Sub DrawGVGridClock(ByVal X As Double, ByVal Y As Double, ByVal dist As Double, ByVal i As Long,
                      ByVal sf As Double, ByVal GVLst As Object, ByVal BandY As Double, ByVal bandht As Double, ByVal YAxis As String)

        Dim pt(2) As Double
        Dim pt1, pt2, PtTemp2, pt4, pt6, pt3, pt5, pt7, pt12, PtTemp, PtTemp3, pt34, pt8, pt9 As Object
        Dim LineObj, LineObj2, LineLayerObj, TxtLayerObj, CMLLayerObj As Object
        Dim atext As AcadText
        Dim cbText As Object
        Dim TxtStr, LineLayer, TxtLayer, CMLLayer, CMLFormat2, CMLFormat As String
        Dim TextStyle As Autodesk.AutoCAD.Interop.Common.AcadTextStyle
        Dim OldTextStyle As Object
        Dim FontName As String
        Dim Sta1, Sta2, Hext, StaLen, intDistToInterval, CurSta As Double
        Dim StartLabel, i1, Interval, i3, GVTEXTSTYLEInc As Long
        Dim ProfileHScale As Double
        Dim staPrefix As String
        Dim Direction As Boolean
        Dim GVTEXTSTYLEScale, GVTEXTSTYLESta1, GVTEXTSTYLELines, ProfileUnitPerInch, GVTEXTSTYLEAddY, deltho As Double
        Dim GVTEXTSTYLECurve As Boolean
        Dim StartSp As Double
        Dim VStart, GVTEXTSTYLELayers, YTxtStr As String
        Dim StaRotation, Txtnt As Double
        Dim pt10, pt11 As Object
        Dim i2, LTxtoff As Double
        Dim objXDataType(3) As Short
        Dim objXDataVariant(3) As Object
        Dim GVTEXTSTYLEElev2 As Boolean

        Try
            ' With no active document the conversion throws, so the message is shown and the sub
            ' returns before anything is created.
            ThisDrawing = Autodesk.AutoCAD.ApplicationServices.DocumentExtension.GetAcadDocument(Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument)
        Catch ex As System.Exception
            MsgBox("No Active .dwg Open. Please Open a .dwg file.", MsgBoxStyle.Information, "Information")
            Exit Sub
        End Try

        ' The extended data is the registered application name followed by three ASCII strings:
        ' DwgDB, alignID and the index i. The same pair of arrays is attached to every line and
        ' text below, so all entities of this band carry identical tags.
        objXDataType(0) = DxfCode.ExtendedDataRegAppName  ' Reg APP name
        objXDataVariant(0) = "AD_SHT032404USERBAND"
        objXDataType(1) = DxfCode.ExtendedDataAsciiString  ' User string
        objXDataVariant(1) = DwgDB
        objXDataType(2) = DxfCode.ExtendedDataAsciiString  ' User string
        objXDataVariant(2) = alignID
        objXDataType(3) = DxfCode.ExtendedDataAsciiString  ' User string
        objXDataVariant(3) = i

        ' Direction True draws ticks left to right from the left edge. False draws them leftward
        ' from the right edge and swaps the two end labels.
        Direction = US.GetSettings("AlignmentDB", "SheetExtract", "Direction", True, "<DEFAULT>", "<NA>")

        ' Saved here and written back at the end, because assigning ActiveTextStyle below changes
        ' the drawing's current style.
        OldTextStyle = ThisDrawing.GetVariable("textstyle")

        ' All band settings are read from column 0 of GVLst by fixed row numbers.
        FontName = GVLst(17, 0)
        LineLayer = GVLst(23, 0)
        TxtLayer = GVLst(24, 0)
        CMLLayer = GVLst(18, 0)

        ProfileHScale = 1.0#
        staPrefix = US.GetSettings("AlignmentDB", "SheetExtract", "MLPrefix", "SHT. ", "<DEFAULT>", "<NA>")

        GVTEXTSTYLEInc = GVLst(16, 0)
        GVTEXTSTYLEScale = GVLst(13, 0)
        GVTEXTSTYLESta1 = GVLst(19, 0)
        ' A null row 20 falls back to 0, which gives horizontal, centred tick labels further down.
        If IsDBNull(GVLst(20, 0)) Then GVTEXTSTYLELines = 0 Else GVTEXTSTYLELines = GVLst(20, 0)
        GVTEXTSTYLEAddY = 1.0#
        deltho = GVLst(22, 0)
        GVTEXTSTYLECurve = True
        VStart = 1
        GVTEXTSTYLELayers = GroupScale

        GVTEXTSTYLEElev2 = US.GetSettings("AlignmentDB", "SheetExtract", "CBMLProfile", True, "<DEFAULT>", "<NA>")
        If IsDBNull(GVTEXTSTYLELines) Then GVTEXTSTYLELines = 0
        If IsDBNull(GVTEXTSTYLEElev2) Then GVTEXTSTYLEElev2 = True

        ' Rotations above 45 degrees push the tick label offset direction to 225 degrees, down and
        ' left of the tick top. Otherwise the offset points straight up at 90 degrees.
        If GVTEXTSTYLELines > 45 Then
            Txtnt = 135
        Else
            Txtnt = 0
        End If

        If VStart > 0 Then StartSp = GVTEXTSTYLELayers / VStart
        If StartSp <= 0 Then StartSp = 1

        If VStart >= 60 Then
            LTxtoff = shtProfPts(1, 0) - (Int(glbShtMinEl * 0.01) * 100.0#)
        Else
            LTxtoff = shtProfPts(1, 0) - (Int(glbShtMinEl * 0.1) * 10.0#)
        End If

        TextStyle = ThisDrawing.TextStyles.Add("GVTEXT")
        ' A font name with no dot is treated as a shape font, so ".shx" is appended. The name is
        ' then lower-cased so the ".ttf" test below is case-insensitive.
        If InStr(1, FontName, ".", CompareMethod.Text) = 0 Then FontName = FontName & ".shx"
        FontName = StrConv(FontName, vbLowerCase)

        ' A bare TrueType file name is turned into a full path under the Windows Fonts folder
        ' found through the windir variable. Names that already contain a backslash are kept as
        ' given.
        If FontName.EndsWith(".ttf") Then
            If Not FontName.Contains("\") Then
                Try
                    FontName = Environment.GetEnvironmentVariable("windir") & "\Fonts\" & FontName
                Catch ex As System.Exception
                    MsgBox("Font not found!", MsgBoxStyle.Information, "User Defined Band Graphview")
                    Exit Sub
                End Try
            End If
        End If

        TextStyle.fontFile = FontName
        ThisDrawing.ActiveTextStyle = TextStyle

        ProfileUnitPerInch = ProfileHScale
        If OffPrec = 1 Then
            CMLFormat2 = "####0.0'"
        ElseIf OffPrec = 2 Then
            CMLFormat2 = "####0.00'"
        ElseIf OffPrec = 3 Then
            CMLFormat2 = "####0.000'"
        ElseIf OffPrec = 4 Then
            CMLFormat2 = "####0.0000'"
        ElseIf OffPrec = 5 Then
            CMLFormat2 = "####0.00000'"
        Else
            CMLFormat2 = "####0'"
        End If

        ' The end-label format keeps staprec decimals. For example, 1234.5 with staprec 1 formats
        ' as "12+34.5".
        If staprec = 1 Then
            CMLFormat = "##0+00.0"
        ElseIf staprec = 2 Then
            CMLFormat = "##0+00.00"
        ElseIf staprec = 3 Then
            CMLFormat = "##0+00.000"
        ElseIf staprec = 4 Then
            CMLFormat = "##0+00.0000"
        ElseIf staprec = 5 Then
            CMLFormat = "##0+00.00000"
        Else
            CMLFormat = "##0+00"
        End If

        ' For ProjUnits 1 or 4, stations are grouped by thousands instead of hundreds. For
        ' example, 12345 formats as "12+345" with staprec 0.
        If ProjUnits = 1 Or ProjUnits = 4 Then
            If staprec = 1 Then
                CMLFormat = "##0+000.0"
            ElseIf staprec = 2 Then
                CMLFormat = "##0+000.00"
            ElseIf staprec = 3 Then
                CMLFormat = "##0+000.000"
            ElseIf staprec = 4 Then
                CMLFormat = "##0+000.0000"
            ElseIf staprec = 5 Then
                CMLFormat = "##0+000.00000"
            Else
                CMLFormat = "##0+000"
            End If
            If VStart >= 1000 Then
                LTxtoff = shtProfPts(1, 0) - (Int(glbShtMinEl * 0.01) * 100.0#)
            Else
                LTxtoff = shtProfPts(1, 0) - (Int(glbShtMinEl * 0.1) * 10.0#)
            End If
        End If ' Metric

        pt(0) = X : pt(1) = Y : pt(2) = 0
        ' The base point is moved right by half of BdrDrwL plus BdrDrwXD, scaled by sf. It is then
        ' moved left by half of dist, so the band of width dist is centred on that position.
        pt1 = BSD_Acad_Utilities.PolarPoint(pt, 0, (ActiveBorder.BdrDrwL * 0.5 + ActiveBorder.BdrDrwXD) * sf)
        pt1 = BSD_Acad_Utilities.PolarPoint(pt1, D2R(180), dist * 0.5)
        ' pt2 and PtTemp2 are the bottom-left and top-left band corners. pt3 is mid-height and
        ' shifted left by half a text height so the rotated label sits outside the left edge.
        pt2 = BSD_Acad_Utilities.PolarPoint(pt1, D2R(90), BandY * sf)
        pt3 = BSD_Acad_Utilities.PolarPoint(pt1, D2R(90), (BandY + bandht * 0.5) * sf)
        pt3 = BSD_Acad_Utilities.PolarPoint(pt3, D2R(180), GVTEXTSTYLEScale * sf * 0.5)
        PtTemp2 = BSD_Acad_Utilities.PolarPoint(pt1, D2R(90), (BandY + bandht) * sf)
        ' pt4 and pt6 are the bottom-right and top-right corners. pt5 is 1.75 minus 0.5, that is
        ' 1.25 text heights right of the right edge, at mid-height.
        pt4 = BSD_Acad_Utilities.PolarPoint(pt2, 0.0#, dist)
        pt5 = BSD_Acad_Utilities.PolarPoint(pt3, 0.0#, dist + GVTEXTSTYLEScale * 1.75 * sf)
        pt6 = BSD_Acad_Utilities.PolarPoint(PtTemp2, 0.0#, dist)

        LineLayerObj = ThisDrawing.Layers.Add(Trim(LineLayer))
        TxtLayerObj = ThisDrawing.Layers.Add(Trim(TxtLayer))
        CMLLayerObj = ThisDrawing.Layers.Add(Trim(CMLLayer))

        ' The left and right edges span the full band height on the line layer.
        LineObj = ThisDrawing.PaperSpace.AddLine(pt2, PtTemp2)
        LineObj.layer = Trim(LineLayer)
        LineObj.SetXData(objXDataType, objXDataVariant)
        LineObj2 = ThisDrawing.PaperSpace.AddLine(pt4, pt6)
        LineObj2.layer = Trim(LineLayer)
        LineObj2.SetXData(objXDataType, objXDataVariant)

        ' The left label shows the start station shtStas(0, i) when Direction is True and the end
        ' station shtStas(1, i) when it is False. The right label below gets the other one.
        If Direction = False Then
            StaRotation = D2R(180)
            TxtStr = staPrefix & Format(shtStas(1, i), CMLFormat)
        Else
            StaRotation = 0
            TxtStr = staPrefix & Format(shtStas(0, i), CMLFormat)
        End If

        LineLayerObj = Nothing
        ' The CBMLProfile setting only controls the two rotated end labels. The grid and ticks are
        ' drawn either way.
        If GVTEXTSTYLEElev2 Then
            atext = ThisDrawing.PaperSpace.AddText(TxtStr, pt3, (GVTEXTSTYLEScale * sf))
            atext.HorizontalAlignment = AcHorizontalAlignment.acHorizontalAlignmentCenter
            atext.TextAlignmentPoint = pt3
            atext.Rotation = D2R(90)
            atext.layer = Trim(CMLLayer)
            atext.SetXData(objXDataType, objXDataVariant)
        End If

        If Direction = False Then
            TxtStr = staPrefix & Format(shtStas(0, i), CMLFormat)
        Else
            TxtStr = staPrefix & Format(shtStas(1, i), CMLFormat)
        End If

        If GVTEXTSTYLEElev2 Then
            cbText = ThisDrawing.PaperSpace.AddText(TxtStr, pt5, (GVTEXTSTYLEScale * sf))
            cbText.HorizontalAlignment = AcHorizontalAlignment.acHorizontalAlignmentCenter
            cbText.TextAlignmentPoint = pt5
            cbText.Rotation = D2R(90)
            cbText.layer = Trim(CMLLayer)
            cbText.SetXData(objXDataType, objXDataVariant)
        End If

        ' Tick labels drop the decimals and use whole-station formatting, again by thousands for
        ' ProjUnits 1 or 4.
        CMLFormat = "##0+00"

        If ProjUnits = 1 Or ProjUnits = 4 Then CMLFormat = "##0+000"

        Sta1 = shtStas(0, i)
        Sta2 = shtStas(1, i)
        StaLen = Sta2 - Sta1

        ' Number of whole multiples of deltho past Sta1 up to Sta2. For example, Sta1 1230, Sta2
        ' 2180 and deltho 100 give 9. Because the first tick is offset, the loop also checks CurSta against Sta2
        ' rather than trusting this count.
        Interval = CLng(Fix(Sta2 / deltho) - Fix(Sta1 / deltho))

        ' Hext is the scaled band height. The horizontal grid splits it into twelfths.
        Hext = bandht * sf

        StartLabel = 12

        ' A zero-length polar move yields copies of the bottom corners, so pt8 and pt9 can be
        ' stepped upward without moving pt2 and pt4.
        pt8 = BSD_Acad_Utilities.PolarPoint(pt2, D2R(90), 0.0#)
        pt9 = BSD_Acad_Utilities.PolarPoint(pt4, D2R(90), 0.0#)
        ' The band's bottom-left corner is stored in the shared shtProfStPt.
        shtProfStPt(0) = pt8(0)
        shtProfStPt(1) = pt8(1)
        shtProfStPt(2) = 0

        i2 = 0
        pt10 = BSD_Acad_Utilities.PolarPoint(pt8, D2R(180), sf * GVTEXTSTYLEScale * 1.25)
        pt11 = BSD_Acad_Utilities.PolarPoint(pt9, 0.0#, sf * GVTEXTSTYLEScale * 1.25)
        YTxtStr = Format(i2, "###0")

        If StartLabel > 0 Then
            ' Each pass steps both ends up by one twelfth of Hext and draws a full-width line.
            ' After 12 passes the last line lies on the top edge.
            For i1 = 1 To StartLabel
                pt8 = BSD_Acad_Utilities.PolarPoint(pt8, D2R(90), Hext / 12)
                pt9 = BSD_Acad_Utilities.PolarPoint(pt9, D2R(90), Hext / 12)
                LineObj = Nothing
                LineObj = ThisDrawing.PaperSpace.AddLine(pt8, pt9)
                LineObj.layer = Trim(LineLayer)
                LineObj.SetXData(objXDataType, objXDataVariant)

                ' The count starts at 0 and rises by 1 before labelling, so the lines are numbered
                ' 1 to 12 from the bottom up.
                i2 += GVTEXTSTYLEAddY

                pt10 = BSD_Acad_Utilities.PolarPoint(pt8, D2R(180), sf * GVTEXTSTYLEScale * 1.5)
                pt11 = BSD_Acad_Utilities.PolarPoint(pt9, 0.0#, sf * GVTEXTSTYLEScale * 1.5)

                YTxtStr = Format(i2, "###0")
                If YAxis = "Left" Or YAxis = "Both" Then
                    atext = ThisDrawing.PaperSpace.AddText(YTxtStr, pt10, (GVTEXTSTYLEScale * sf))
                    atext.HorizontalAlignment = AcHorizontalAlignment.acHorizontalAlignmentRight
                    atext.TextAlignmentPoint = pt10
                    atext.layer = Trim(CMLLayer)
                    atext.SetXData(objXDataType, objXDataVariant)
                    atext = Nothing
                End If
                If YAxis = "Right" Or YAxis = "Both" Then
                    ' Left-aligned text is placed by its insertion point pt11, so no alignment
                    ' point is set here. The left labels are right-aligned against pt10, 1.5 text
                    ' heights outside the left edge.
                    atext = ThisDrawing.PaperSpace.AddText(YTxtStr, pt11, (GVTEXTSTYLEScale * sf))
                    atext.HorizontalAlignment = AcHorizontalAlignment.acHorizontalAlignmentLeft
                    atext.layer = Trim(CMLLayer)
                    atext.SetXData(objXDataType, objXDataVariant)
                    atext = Nothing
                End If
            Next
        End If

        ' Ticks are placed in drawing units equal to station distance, starting from the edge
        ' chosen by Direction and stepping along StaRotation.
        If Interval > 0 Then

            For i3 = 1 To Interval

                If i3 = 1 Then
                    ' This is the distance from Sta1 to the next multiple of deltho. For Sta1 1230
                    ' and deltho 100, the fraction .3 gives 70, so the first tick is at 1300. An
                    ' exact multiple gives a full deltho, not 0.
                    intDistToInterval = (1 - ((Sta1 / deltho) - Fix(Sta1 / deltho))) * deltho

                    If Direction = True Then
                        pt7 = BSD_Acad_Utilities.PolarPoint(pt2, StaRotation, intDistToInterval)
                        pt12 = BSD_Acad_Utilities.PolarPoint(PtTemp2, StaRotation, intDistToInterval)
                    Else
                        pt7 = BSD_Acad_Utilities.PolarPoint(pt4, StaRotation, intDistToInterval)
                        pt12 = BSD_Acad_Utilities.PolarPoint(pt6, StaRotation, intDistToInterval)
                    End If

                    ' The label anchor is half a label height from the tick's top end, along Txtnt
                    ' plus 90 degrees.
                    pt34 = BSD_Acad_Utilities.PolarPoint(pt12, D2R(Txtnt + 90), sf * GVTEXTSTYLESta1 * 0.5)
                    atext = Nothing
                    CurSta = Sta1 + intDistToInterval

                    TxtStr = Format(CurSta, CMLFormat)

                    atext = ThisDrawing.PaperSpace.AddText(TxtStr, pt34, (GVTEXTSTYLESta1 * sf))

                    ' Steep labels above 65 degrees are right-aligned and near-zero rotations are
                    ' centred; both snap to pt34. Other angles are left-aligned at the insertion
                    ' point.
                    If GVTEXTSTYLELines > 65 Then
                        atext.HorizontalAlignment = AcHorizontalAlignment.acHorizontalAlignmentRight
                        atext.TextAlignmentPoint = pt34
                    ElseIf GVTEXTSTYLELines < 0.01 Then
                        atext.HorizontalAlignment = AcHorizontalAlignment.acHorizontalAlignmentCenter
                        atext.TextAlignmentPoint = pt34
                    Else
                        atext.HorizontalAlignment = AcHorizontalAlignment.acHorizontalAlignmentLeft
                    End If

                    atext.layer = Trim(CMLLayer)
                    atext.Rotation = D2R(GVTEXTSTYLELines)

                    atext.SetXData(objXDataType, objXDataVariant)

                    LineObj = Nothing
                    LineObj = ThisDrawing.PaperSpace.AddLine(pt7, pt12)
                    LineObj.layer = Trim(LineLayer)
                    LineObj.SetXData(objXDataType, objXDataVariant)

                    ' When the first tick lies more than half an interval past Sta1, a
                    ' half-interval line on the text layer is also drawn before it. For the 70
                    ' example, this line is at 1250.
                    If GVTEXTSTYLECurve Then
                        If intDistToInterval > deltho * 0.5 Then
                            PtTemp = BSD_Acad_Utilities.PolarPoint(pt7, StaRotation + D2R(180), deltho * 0.5)
                            PtTemp3 = BSD_Acad_Utilities.PolarPoint(pt12, StaRotation + D2R(180), deltho * 0.5)
                            LineObj = Nothing
                            LineObj = ThisDrawing.PaperSpace.AddLine(PtTemp, PtTemp3)
                            LineObj.layer = Trim(TxtLayer)
                            LineObj.SetXData(objXDataType, objXDataVariant)
                        End If
                    End If
                End If

                ' Every pass, including the first, advances one deltho. So pass k handles the tick
                ' at first tick plus k times deltho, for example 1400 on pass 1.
                pt7 = BSD_Acad_Utilities.PolarPoint(pt7, StaRotation, deltho)
                pt12 = BSD_Acad_Utilities.PolarPoint(pt12, StaRotation, deltho)
                pt34 = BSD_Acad_Utilities.PolarPoint(pt12, D2R(Txtnt + 90), sf * GVTEXTSTYLESta1 * 0.5)

                CurSta += deltho

                TxtStr = Format(CurSta, CMLFormat)

                atext = Nothing

                ' A tick that reaches or passes Sta2 is not labelled or drawn, so the band ends
                ' without a tick on its end station.
                If CurSta < Sta2 Then
                    atext = ThisDrawing.PaperSpace.AddText(TxtStr, pt34, (GVTEXTSTYLESta1 * sf))
                    If GVTEXTSTYLELines > 65 Then
                        atext.HorizontalAlignment = AcHorizontalAlignment.acHorizontalAlignmentRight
                        atext.TextAlignmentPoint = pt34
                    ElseIf GVTEXTSTYLELines < 0.01 Then
                        atext.HorizontalAlignment = AcHorizontalAlignment.acHorizontalAlignmentCenter
                        atext.TextAlignmentPoint = pt34
                    Else
                        atext.HorizontalAlignment = AcHorizontalAlignment.acHorizontalAlignmentLeft
                    End If

                    atext.layer = Trim(CMLLayer)
                    atext.Rotation = D2R(GVTEXTSTYLELines)
                    atext.SetXData(objXDataType, objXDataVariant)
                    LineObj = Nothing
                    LineObj = ThisDrawing.PaperSpace.AddLine(pt7, pt12)
                    LineObj.layer = Trim(LineLayer)
                    LineObj.SetXData(objXDataType, objXDataVariant)
                End If

                If GVTEXTSTYLECurve Then 'Curve
                    ' Once past Sta2 the loop stops. Otherwise a half-interval line is drawn
                    ' midway back toward the previous tick. With Sta2 2180, pass 9 reaches 2200
                    ' and exits, leaving 2100 as the last tick and 2050 as the last half line.
                    If CurSta > Sta2 Then Exit For
                    PtTemp = BSD_Acad_Utilities.PolarPoint(pt7, StaRotation + D2R(180), deltho * 0.5)
                    PtTemp3 = BSD_Acad_Utilities.PolarPoint(pt12, StaRotation + D2R(180), deltho * 0.5)

                    LineObj = Nothing
                    LineObj = ThisDrawing.PaperSpace.AddLine(PtTemp, PtTemp3)
                    LineObj.layer = Trim(TxtLayer)
                    LineObj.SetXData(objXDataType, objXDataVariant)
                End If
            Next

            ' This adds one more half-interval line beyond the final position when it still falls
            ' before Sta2.
            If GVTEXTSTYLECurve Then 'Curve
                If CurSta + (deltho * 0.5) < Sta2 Then
                    PtTemp = BSD_Acad_Utilities.PolarPoint(pt7, StaRotation, deltho * 0.5)
                    PtTemp3 = BSD_Acad_Utilities.PolarPoint(pt12, StaRotation, deltho * 0.5)

                    LineObj = Nothing
                    LineObj = ThisDrawing.PaperSpace.AddLine(PtTemp, PtTemp3)
                    LineObj.layer = Trim(TxtLayer)
                    LineObj.SetXData(objXDataType, objXDataVariant)
                End If
            End If
        End If

        ' The original style name saved at the start is restored. GVTEXT stays defined in the
        ' drawing.
        ThisDrawing.SetVariable("textstyle", OldTextStyle)
        LineLayerObj = Nothing
        TxtLayerObj = Nothing
        LineObj = Nothing
        LineObj2 = Nothing
        atext = Nothing
        cbText = Nothing
    End Sub

End Class
