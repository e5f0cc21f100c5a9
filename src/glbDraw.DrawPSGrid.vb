' Draws a sheet's profile grid band into the paper space of the active AutoCAD document, after
' reading the band settings from the drawing database through one ADO connection. It builds the
' geometry from shared state: the ActiveBorder dimensions, bViewportScale, glbShtMinEl and
' glbShtMaxEl, OffPrec, staprecision and ProjUnits. The work runs in a fixed order: border and
' end-station labels, match-line labels, horizontal elevation grid, vertical station grid, then
' equation markers. Each later stage reuses the corner points and the dirAngle computed by earlier
' ones. It assigns ThisDrawing and writes the band's bottom-left corner into shtProfStPt, which
' the extra minor-line pass reads. With Option Strict Off, the many Object-typed points and
' settings are late bound and converted implicitly.
Option Strict Off
Option Explicit On

Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.Interop.Common

Partial Public Class glbDraw

    ''' <summary>
    ''' Draws one sheet's profile grid band into paper space: the border, the elevation grid and
    ''' labels, the station grid and labels, the match-line stations and the optional equation
    ''' markers. X and Y locate the sheet border, dist is the band width in paper units, and i is
    ''' the sheet index written into every entity's XData. numerrs is raised when the vertical
    ''' spacing leaves one major interval or fewer. Any exception is caught and written to the
    ''' error log, and entities added before it stay in the drawing.
    ''' </summary>
    Public Function DrawPSGrid(ByRef X As Double, ByRef Y As Double, ByRef dist As Double, ByRef i As Integer, ByRef SF As Double, ByVal sht As DataRow, ByRef numerrs As Long)
        ' Most point variables are Object and are indexed later, as in increment(1) and eqPt1(0);
        ' with Option Strict Off those accesses are resolved at run time.
        Dim p7 As Object
        Dim p6 As Object
        Dim scaledShift As Object
        Dim itemp_Sta As Double
        Dim iJay As Object
        Dim iline As Object
        Dim iMinor As Object
        Dim trueScale As Double
        Dim pnt1(0 To 2) As Double
        Dim p1 As Object
        Dim p3 As Object
        Dim pnt13 As Object
        Dim pnt2 As Object
        Dim numLeftText2 As Object
        Dim pntMLText1 As Object
        Dim pnt1a As Object
        Dim pntMLText2 As Object
        Dim p5 As Object
        Dim p4 As Object
        Dim increment As Object
        Dim pntb1 As Object
        Dim pntStaText As Object
        Dim pntb2 As Object
        Dim pnt2c As Object
        Dim line1 As AcadLine
        Dim line2 As Object
        Dim Text1 As AcadText
        Dim Text2 As AcadText
        Dim Text3 As Object
        Dim MajorGrid As String
        Dim charStation As String
        Dim MinorGrid As String
        Dim hexLabel As String
        Dim staFormatEl As String
        Dim txtStyleObj As AcadTextStyle
        Dim txtStyleObj2 As AcadTextStyle
        Dim oldstyle As Object
        Dim valShift As Object
        Dim profHei As Object
        Dim BegStaEQ As Object
        Dim EndStaEQ As Object
        Dim stationDiff As Object
        Dim vprof As Object
        Dim dataNum As Object
        Dim ltReq As Integer
        Dim profVerScale As Double
        Dim sMLPrefix As String
        Dim sheetExtractDir As Boolean
        Dim verScl As Double
        Dim vsc As Double
        Dim hsc As Double
        Dim horiStep As Boolean
        Dim ProfViewScale As Object
        Dim scale As Object
        Dim sLength_text As String
        Dim dirAngle As Double
        Dim minorStep As Double
        Dim extraLines As Integer
        Dim TotalVLines As Double
        Dim pntElevL As Object
        Dim pntElevR As Object
        Dim lengthx As Double
        Dim TempLongVal As Double
        Dim xDataType(0 To 3) As Short
        Dim xDataValue(0 To 3) As Object
        ' Every entity drawn here gets the same XData. Group code 1001 holds the registered
        ' application name, and the three 1000 string entries hold DwgDB, alignID and the sheet
        ' index i. Together they tie each entity to the drawing database, the alignment and the
        ' sheet.
        xDataType(0) = 1001
        xDataValue(0) = "AD_SHT032404PROFBAND"
        xDataType(1) = 1000
        xDataValue(1) = DwgDB
        xDataType(2) = 1000
        xDataValue(2) = alignID
        xDataType(3) = 1000
        xDataValue(3) = i
        Dim ProfStaEq As Boolean
        Dim ProfStaEqIn As Boolean
        Dim EQGrid As Boolean
        Dim ShowStaLoc As Boolean
        Dim ShowStaOFF As Boolean
        Dim YAxisSuffix As String
        Dim YAxisPrefix As String
        Dim profExtractElevRight As Boolean
        Dim profExtractElevLeft As Boolean
        Dim profExtractElevBoth As Boolean
        Dim TextStyleID As Long
        Dim TextStyleID2 As Long
        ' One connection serves every GetSettingsBatch read below. It is opened on DwgDB and
        ' closed once those reads are done, before any drawing starts.
        Dim ADOConnect2 As New ADODB.Connection

        Try
            ADOConnect2.Open(DwgDB)

            Dim TextStyle As TORRAVIO_TextStyle
            Dim oldstyleLin As TORRAVIO_TextStyle

            profExtractElevLeft = US.GetSettingsBatch(ADOConnect2, "AlignmentDB", "ProfExtract", "ElevationLeft", False, "<DEFAULT>", "<NA>")
            profExtractElevRight = US.GetSettingsBatch(ADOConnect2, "AlignmentDB", "ProfExtract", "ElevationRight", False, "<DEFAULT>", "<NA>")
            profExtractElevBoth = US.GetSettingsBatch(ADOConnect2, "AlignmentDB", "ProfExtract", "ElevationBoth", True, "<DEFAULT>", "<NA>")

            ' ElevationBoth defaults to True and overrides the two single-side settings. With it
            ' set, both the left and the right elevation columns are labelled.
            If profExtractElevBoth Then
                profExtractElevLeft = True
                profExtractElevRight = True
            End If
            ' ThisDrawing is reassigned here to the COM document of whichever drawing is active,
            ' and every entity below is added to its paper space.
            ThisDrawing = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.GetAcadDocument()

            ' Direction sets the stationing sense of the band. True runs stations left to right
            ' from the left edge (dirAngle 0), and False runs them right to left from the right
            ' edge (dirAngle 180 degrees). It also decides which end station each border and
            ' match-line label shows.
            sheetExtractDir = US.GetSettingsBatch(ADOConnect2, "AlignmentDB", "SheetExtract", "Direction", True, "<DEFAULT>", "<NA>")

            ' The current TEXTSTYLE system variable is saved here and put back at the end of the
            ' Try block.
            oldstyle = ThisDrawing.GetVariable("textstyle")

            MajorGrid = US.GetSettingsBatch(ADOConnect2, "AlignmentDB", "ProfExtract", "MajorGrid", "PROFILE-GRID1", "<DEFAULT>", "<NA>")
            MinorGrid = US.GetSettingsBatch(ADOConnect2, "AlignmentDB", "ProfExtract", "MinorGrid", "PROFILE-GRID2", "<DEFAULT>", "<NA>")
            profVerScale = US.GetSettingsBatch(ADOConnect2, "AlignmentDB", "ProfExtract", "VerScale", "200.0", "<DEFAULT>", "<NA>")

            sMLPrefix = US.GetSettingsBatch(ADOConnect2, "AlignmentDB", "SheetExtract", "MLPrefix", "SHT. ", "<DEFAULT>", "<NA>")

            ' ltReq is the number of minor lines between two major elevation lines, so each major
            ' interval is split into ltReq + 1 equal parts; the default 9 gives tenths.
            ltReq = US.GetSettingsBatch(ADOConnect2, "AlignmentDB", "ProfExtract", "MinorGridLN", "9", "<DEFAULT>", "<NA>")

            ' vsc is the elevation difference between major horizontal lines and hsc the station
            ' difference between major vertical lines, both before any scaling to paper.
            vsc = US.GetSettingsBatch(ADOConnect2, "AlignmentDB", "ProfExtract", "VSpace", "100.0", "<DEFAULT>", "<NA>")
            hsc = US.GetSettingsBatch(ADOConnect2, "AlignmentDB", "ProfExtract", "HSpace", "100", "<DEFAULT>", "<NA>")
            ' This flag gates the minor vertical lines drawn halfway between station lines.
            horiStep = US.GetSettingsBatch(ADOConnect2, "AlignmentDB", "ProfExtract", "ShowHorGrid", True, "<DEFAULT>", "<NA>")

            ProfViewScale = US.GetSettingsBatch(ADOConnect2, "AlignmentDB", "ProfExtract", "VerScale", "200.0", "<DEFAULT>", "<NA>")
            scale = US.GetSettingsBatch(ADOConnect2, "AlignmentDB", "SheetExtract", "Scale", "400.0", "<DEFAULT>", "<NA>")

            ' These flags steer later stages. CBMLProfile draws the two match-line station labels
            ' and widens the elevation-label offsets. CBMLProfileEQ lets the match-line labels
            ' take equation-adjusted stations. EQGrid enables equation-adjusted border labels and
            ' the equation markers. StaLocation moves station labels above the band, and StaOFF
            ' suppresses the border, match-line and grid station labels.
            ProfStaEq = US.GetSettingsBatch(ADOConnect2, "AlignmentDB", "SheetExtract", "CBMLProfile", False, "<DEFAULT>", "<NA>")
            ProfStaEqIn = US.GetSettingsBatch(ADOConnect2, "AlignmentDB", "ProfExtract", "CBMLProfileEQ", False, "<DEFAULT>", "<NA>")
            EQGrid = US.GetSettingsBatch(ADOConnect2, "AlignmentDB", "ProfExtract", "EQGrid", False, "<DEFAULT>", "<NA>")
            ShowStaLoc = US.GetSettingsBatch(ADOConnect2, "AlignmentDB", "ProfExtract", "StaLocation", False, "<DEFAULT>", "<NA>")
            ShowStaOFF = US.GetSettingsBatch(ADOConnect2, "AlignmentDB", "ProfExtract", "StaOFF", False, "<DEFAULT>", "<NA>")

            ' The prefix and suffix are placed before and after each whole-number elevation label.
            YAxisSuffix = US.GetSettingsBatch(ADOConnect2, "AlignmentDB", "ProfExtract", "YAxisSuffix", "", "<DEFAULT>", "<NA>")
            YAxisPrefix = US.GetSettingsBatch(ADOConnect2, "AlignmentDB", "ProfExtract", "YAxisPrefix", "", "<DEFAULT>", "<NA>")

            ' Two text styles are looked up by stored ID. TextStyle formats the end, grid and
            ' elevation labels, and oldstyleLin formats the rotated match-line labels. Both
            ' records supply the name, layer, height and justification used below.
            TextStyleID = US.GetSettings("AlignmentDB", "ProfExtract", "StationTextStyle", -1, "<DEFAULT>", "<NA>")
            TextStyle = glbu1.GetTextStyle(TextStyleID)
            TextStyleID2 = US.GetSettings("AlignmentDB", "ProfExtract", "MLStationTextStyle", -1, "<DEFAULT>", "<NA>")
            oldstyleLin = glbu1.GetTextStyle(TextStyleID2)

            ' Only the batch reads above use this connection; the style and equation lookups go
            ' through US.GetSettings without it.
            ADOConnect2.Close()

            ' SF is passed ByRef, so when bViewportScale is off this also resets the caller's
            ' scale factor to 1. The border offsets and text heights below are multiplied by SF.
            If bViewportScale = False Then SF = 1
            If IsDBNull(horiStep) Then horiStep = True

            If IsDBNull(TextStyle.Angle) Then TextStyle.Angle = 0

            If IsDBNull(ProfStaEq) Then
                ProfStaEq = True
            End If

            If IsDBNull(ProfStaEqIn) Then
                ProfStaEqIn = False
            End If

            ' TotalVLines is added to 90 degrees when positioning grid station text. Styles
            ' steeper than 45 degrees push the label point along 225 degrees, down and to the
            ' left, instead of straight up.
            If CDbl(TextStyle.Angle) > 45 Then
                TotalVLines = 135
            Else
                TotalVLines = 0
            End If

            ' trueScale converts elevation differences into paper distance for the horizontal
            ' grid. With Scale 400 and VerScale 200 it is 2 in viewport mode. Without viewport
            ' scaling it is also divided by the sheet's own Scale, so a sheet Scale of 40 gives
            ' 400 / 200 / 40 = 0.05. A VerScale of zero or less leaves trueScale at 0, which then
            ' falls back to 1 or to 1 / sheet Scale.
            If bViewportScale Then
                If CDbl(ProfViewScale) > 0 Then
                    trueScale = CDbl(scale) / CDbl(ProfViewScale)
                End If
                If trueScale <= 0 Then trueScale = 1
            Else
                If CDbl(ProfViewScale) > 0 Then
                    trueScale = CDbl(scale) / CDbl(ProfViewScale) / CDbl(sht("Scale"))
                End If
                If trueScale <= 0 Then
                    trueScale = 1 / CDbl(sht("Scale"))
                End If
            End If

            ' TempLongVal is the sheet's elevation range rounded to tens, or to hundreds once
            ' VerScale reaches 1000. A range from 101.7 to 152.3 is 50.6, which rounds to 50.
            ' Math.Round sends exact halves to the nearest even number.
            If CDbl(ProfViewScale) >= 1000 Then
                TempLongVal = System.Math.Round((glbShtMaxEl - glbShtMinEl) * 0.01) * 100
            Else
                TempLongVal = System.Math.Round((glbShtMaxEl - glbShtMinEl) * 0.1) * 10
            End If

            ' Both style names are added to the drawing's TextStyles collection so the StyleName
            ' assignments below refer to styles present in the drawing.
            txtStyleObj = ThisDrawing.TextStyles.Add(oldstyleLin.Name)
            txtStyleObj2 = ThisDrawing.TextStyles.Add(TextStyle.Name)

            verScl = profVerScale
            ' OffPrec chooses between one and five decimals for hexLabel, followed by an
            ' apostrophe; any other value gives whole numbers.
            If OffPrec = 1 Then
                hexLabel = "####0.0'"
            ElseIf OffPrec = 2 Then
                hexLabel = "####0.00'"
            ElseIf OffPrec = 3 Then
                hexLabel = "####0.000'"
            ElseIf OffPrec = 4 Then
                hexLabel = "####0.0000'"
            ElseIf OffPrec = 5 Then
                hexLabel = "####0.00000'"
            Else
                hexLabel = "####0'"
            End If

            ' The station format puts a literal plus sign before the last two whole digits, with
            ' staprecision decimals after them. For example, 1234.56 with precision 1 reads
            ' 12+34.6, and a precision outside 1 to 5 gives whole stations such as 12+35.
            If staprecision = 1 Then
                staFormatEl = "##0+00.0"
            ElseIf staprecision = 2 Then
                staFormatEl = "##0+00.00"
            ElseIf staprecision = 3 Then
                staFormatEl = "##0+00.000"
            ElseIf staprecision = 4 Then
                staFormatEl = "##0+00.0000"
            ElseIf staprecision = 5 Then
                staFormatEl = "##0+00.00000"
            Else
                staFormatEl = "##0+00"
            End If
            ' For ProjUnits 1 or 4 the plus sign sits before the last three digits, so 12345.6
            ' with precision 1 reads 12+345.6. The elevation rounding is worked out again the same
            ' way.
            If ProjUnits = 1 Or ProjUnits = 4 Then
                If staprecision = 1 Then
                    staFormatEl = "##0+000.0"
                ElseIf staprecision = 2 Then
                    staFormatEl = "##0+000.00"
                ElseIf staprecision = 3 Then
                    staFormatEl = "##0+000.000"
                ElseIf staprecision = 4 Then
                    staFormatEl = "##0+000.0000"
                ElseIf staprecision = 5 Then
                    staFormatEl = "##0+000.00000"
                Else
                    staFormatEl = "##0+000"
                End If
                If CDbl(ProfViewScale) >= 1000 Then
                    TempLongVal = System.Math.Round((glbShtMaxEl - glbShtMinEl) * 0.01) * 100
                Else
                    TempLongVal = System.Math.Round((glbShtMaxEl - glbShtMinEl) * 0.1) * 10
                End If
            End If
            Dim nxtEq As EquationList
            Dim eqList As List(Of EquationList)
            Dim isEqAvailable As Boolean
            Dim FinalSta As Double
            nxtEq = Nothing
            eqList = Nothing

            nxtEq = New EquationList
            eqList = New List(Of EquationList)

            ' GetEquationList fills eqList using the sheet's End_Sta, and isEqAvailable records
            ' whether any equation came back. GetCurrentBump on this list later gives the amount
            ' added to a raw station to get the labelled station.
            nxtEq.GetEquationList(eqList, sht("End_Sta"))

            isEqAvailable = eqList.Count > 0
            FinalSta = 0

            pnt1(0) = X
            pnt1(1) = Y
            pnt1(2) = 0
            ' p1 is the left end of a band of width dist, centred (BdrDrwL / 2 + BdrDrwXD) * SF to
            ' the right of X.
            p1 = BSD_Acad_Utilities.PolarPoint(pnt1, 0, (ActiveBorder.BdrDrwL * 0.5 + ActiveBorder.BdrDrwXD) * SF)
            p1 = BSD_Acad_Utilities.PolarPoint(p1, D2R(180), dist * 0.5)
            ' pntMLText1 is the bottom-left corner, BdrProfYD above the border origin, and
            ' numLeftText2, pnt1a and pnt2 below are the top-left, bottom-right and top-right
            ' corners. These four corners anchor the border, the grids and the station lines.
            pntMLText1 = BSD_Acad_Utilities.PolarPoint(p1, D2R(90), ActiveBorder.BdrProfYD * SF)
            pntMLText2 = BSD_Acad_Utilities.PolarPoint(p1, D2R(90), (ActiveBorder.BdrProfYD + ActiveBorder.BdrProfH * 0.5) * SF)

            ' The left match-line label point sits at mid-height, half a station text height left
            ' of the left edge.
            pntMLText2 = BSD_Acad_Utilities.PolarPoint(pntMLText2, D2R(180), CDbl(TextStyle.Height) * SF * 0.5)

            numLeftText2 = BSD_Acad_Utilities.PolarPoint(p1, D2R(90), (ActiveBorder.BdrProfYD + ActiveBorder.BdrProfH) * SF)

            pnt1a = BSD_Acad_Utilities.PolarPoint(pntMLText1, 0, dist)

            ' pnt13 mirrors it on the right. Moving dist plus one text height from a point already
            ' half a height left of the edge lands half a height right of the right edge.
            pnt13 = BSD_Acad_Utilities.PolarPoint(pntMLText2, 0, dist + CDbl(TextStyle.Height) * SF)

            pnt2 = BSD_Acad_Utilities.PolarPoint(numLeftText2, 0, dist)

            ' The bottom edge is created before the layers are checked, but its Layer is set only
            ' after both grid layers exist, since a layer name not in the drawing cannot be
            ' assigned. Bottom and top edges go on the minor-grid layer, left and right edges on
            ' the major-grid layer.
            line1 = ThisDrawing.PaperSpace.AddLine(pntMLText1, pnt1a)

            ' Only spaces are trimmed, and the same trimmed names serve both the existence check
            ' and the Layer assignments.
            MinorGrid = MinorGrid.Trim(" "c)
            MajorGrid = MajorGrid.Trim(" "c)

            If Not (DoesLayerExist(Trim(MinorGrid))) Then
                CreateLayer(MinorGrid, 0, "Continuous")
            End If

            If Not (DoesLayerExist(Trim(MajorGrid))) Then
                CreateLayer(MajorGrid, 0, "Continuous")
            End If

            line1.Layer = MinorGrid
            line1.SetXData(xDataType, xDataValue)
            line1 = ThisDrawing.PaperSpace.AddLine(numLeftText2, pnt2)
            line1.Layer = MinorGrid
            line1.SetXData(xDataType, xDataValue)
            line1 = ThisDrawing.PaperSpace.AddLine(pntMLText1, numLeftText2)
            line1.Layer = MajorGrid
            line1.SetXData(xDataType, xDataValue)
            line2 = ThisDrawing.PaperSpace.AddLine(pnt1a, pnt2)
            line2.layer = MajorGrid
            line2.SetXData(xDataType, xDataValue)

            Dim pnt11a As Object
            Dim pnt11 As Object
            ' With StaLocation on, the end-station labels sit 1.5 text heights above the top
            ' corners. Otherwise the two moves cancel: down by BdrProfH plus half a text height,
            ' then back up half a height, lands on the bottom corners themselves, before any style
            ' offset.
            If ShowStaLoc Then
                pnt11 = BSD_Acad_Utilities.PolarPoint(numLeftText2, D2R(90), SF * CDbl(TextStyle.Height) * 1.5)
                pnt11a = BSD_Acad_Utilities.PolarPoint(pnt2, D2R(90), SF * CDbl(TextStyle.Height) * 1.5)
            Else
                pnt11 = BSD_Acad_Utilities.PolarPoint(numLeftText2, D2R(270), (ActiveBorder.BdrProfH + CDbl(TextStyle.Height) * 0.5) * SF)
                pnt11 = BSD_Acad_Utilities.PolarPoint(pnt11, D2R(90), SF * CDbl(TextStyle.Height) * 0.5)
                pnt11a = BSD_Acad_Utilities.PolarPoint(pnt2, D2R(270), (ActiveBorder.BdrProfH + CDbl(TextStyle.Height) * 0.5) * SF)
                pnt11a = BSD_Acad_Utilities.PolarPoint(pnt11a, D2R(90), SF * CDbl(TextStyle.Height) * 0.5)
            End If

            BegStaEQ = sht("Beg_StaEq")
            EndStaEQ = sht("End_StaEq")

            Text1 = Nothing
            Text2 = Nothing

            Dim stat_temp As String
            Dim stat_temp2 As String

            ' With Direction False, the left end of the band shows End_StaEq and the right end
            ' shows Beg_StaEq, matching stations that run right to left.
            If sheetExtractDir = False Then
                stat_temp = Format(EndStaEQ, staFormatEl)
                stat_temp2 = Format(BegStaEQ, staFormatEl)
            Else
                stat_temp = Format(BegStaEQ, staFormatEl)
                stat_temp2 = Format(EndStaEQ, staFormatEl)
            End If

            If Not (DoesLayerExist(TextStyle.Layer)) Then
                CreateLayer(TextStyle.Layer, 0, "Continuous")
            End If

            ' When equations exist and EQGrid is on, both end labels are rebuilt from raw Beg_Sta
            ' and End_Sta plus their equation bump, with Beg_Sta on the left whatever the
            ' Direction setting.
            If isEqAvailable = True And EQGrid = True Then
                FinalSta = sht("Beg_Sta") + nxtEq.GetCurrentBump(sht("Beg_Sta"), eqList)
                stat_temp = Format(FinalSta, staFormatEl)

                FinalSta = sht("End_Sta") + nxtEq.GetCurrentBump(sht("End_Sta"), eqList)
                stat_temp2 = Format(FinalSta, staFormatEl)
            End If

            ' StaOFF skips the end labels; the label points are still computed but go unused.
            If ShowStaOFF = False Then

                ' A nonzero style offset lifts both label points straight up by Offset times SF,
                ' whatever the text angle.
                If CDbl(TextStyle.Offset) <> 0 Then
                    pnt11 = BSD_Acad_Utilities.PolarPoint(pnt11, D2R(90), CDbl(TextStyle.Offset) * SF)
                    pnt11a = BSD_Acad_Utilities.PolarPoint(pnt11a, D2R(90), CDbl(TextStyle.Offset) * SF)
                End If

                ' Any literal NULL text in the formatted station is removed, so such a label comes
                ' out without that word.
                stat_temp = Replace(stat_temp, "NULL", "", 1, -1)
                stat_temp2 = Replace(stat_temp2, "NULL", "", 1, -1)

                Text1 = ThisDrawing.PaperSpace.AddText(stat_temp, pnt11, CDbl(TextStyle.Height) * SF)
                Text2 = ThisDrawing.PaperSpace.AddText(stat_temp2, pnt11a, CDbl(TextStyle.Height) * SF)

                ' Text at 65 degrees or more hangs from its bottom-right corner, and flat text is
                ' centred over its point. Between those, the style justification is used at the
                ' same point.
                If CDbl(TextStyle.Angle) >= 65 Then
                    ' With a non-left alignment, AutoCAD places text by TextAlignmentPoint, so the
                    ' point is set right after Alignment to keep the label on the computed spot.
                    Text1.Alignment = AcAlignment.acAlignmentBottomRight
                    Text1.TextAlignmentPoint = pnt11

                    Text2.Alignment = AcAlignment.acAlignmentBottomRight
                    Text2.TextAlignmentPoint = pnt11a

                ElseIf CDbl(TextStyle.Angle) < 0.01 Then

                    Text1.Alignment = AcAlignment.acAlignmentBottomCenter
                    Text1.TextAlignmentPoint = pnt11

                    Text2.Alignment = AcAlignment.acAlignmentBottomCenter
                    Text2.TextAlignmentPoint = pnt11a

                Else

                    Text1.Alignment = GetAcadTextAlignment(TextStyle.Just, AcAlignment.acAlignmentLeft)
                    Text1.TextAlignmentPoint = pnt11

                    Text2.Alignment = GetAcadTextAlignment(TextStyle.Just, AcAlignment.acAlignmentLeft)
                    Text2.TextAlignmentPoint = pnt11a

                End If

                Text1.Layer = TextStyle.Layer
                Text1.StyleName = TextStyle.Name
                ' Rotation is in radians, so the style angle in degrees goes through D2R; the same
                ' angle drove the alignment choice above.
                Text1.Rotation = D2R(TextStyle.Angle)
                Text1.SetXData(xDataType, xDataValue)

                Text2.Layer = TextStyle.Layer
                Text2.StyleName = TextStyle.Name
                Text2.Rotation = D2R(TextStyle.Angle)
                Text2.SetXData(xDataType, xDataValue)

            End If

            Dim BegStaEQpp As Double
            Dim EndStaEQpp As Double
            ' The match-line labels start from the sheet's Beg_StaEq and End_StaEq. Only when
            ' CBMLProfileEQ, an equation list and EQGrid are all present do they switch to raw
            ' stations plus bump.
            BegStaEQpp = sht("Beg_StaEq")
            EndStaEQpp = sht("End_StaEq")

            If ProfStaEqIn = True Then
                If isEqAvailable = True And EQGrid = True Then
                    BegStaEQpp = sht("Beg_Sta") + nxtEq.GetCurrentBump(sht("Beg_Sta"), eqList)
                    EndStaEQpp = sht("End_Sta") + nxtEq.GetCurrentBump(sht("End_Sta"), eqList)
                End If
            End If

            ' dirAngle is set here and stays in force for the station grid and the equation
            ' markers below. The left match-line label gets the station at the band's left end:
            ' End when Direction is False, Beg otherwise.
            If sheetExtractDir = False Then
                dirAngle = D2R(180)
                charStation = sMLPrefix & Format(EndStaEQpp, staFormatEl)
            Else
                dirAngle = 0
                charStation = sMLPrefix & Format(BegStaEQpp, staFormatEl)
            End If

            If ProfStaEq = True Then
                If ShowStaOFF = False Then
                    charStation = Replace(charStation, "NULL", "", 1, -1)
                    ' The left label is placed at the mid-height point left of the band and turned
                    ' 90 degrees to read upward along the edge. Its height comes from the
                    ' match-line style.
                    Text1 = ThisDrawing.PaperSpace.AddText(charStation, pntMLText2, CDbl(oldstyleLin.Height) * SF)
                    Text1.Alignment = GetAcadTextAlignment(oldstyleLin.Just, AcAlignment.acAlignmentLeft)
                    Text1.TextAlignmentPoint = pntMLText2
                    Text1.Rotation = D2R(90)
                    Text1.Layer = oldstyleLin.Layer
                    Text1.StyleName = oldstyleLin.Name
                    Text1.SetXData(xDataType, xDataValue)
                End If
            End If

            ' The right label takes the opposite end station, and dirAngle is recomputed with the
            ' same value.
            If sheetExtractDir = False Then
                dirAngle = D2R(180)
                charStation = sMLPrefix & Format(BegStaEQpp, staFormatEl)
            Else
                dirAngle = 0
                charStation = sMLPrefix & Format(EndStaEQpp, staFormatEl)
            End If

            If ProfStaEq = True And ShowStaOFF = False Then
                charStation = Replace(charStation, "NULL", "", 1, -1)
                Text3 = ThisDrawing.PaperSpace.AddText(charStation, pnt13, CDbl(oldstyleLin.Height) * SF)
                Text3.Alignment = GetAcadTextAlignment(oldstyleLin.Just, AcAlignment.acAlignmentLeft)
                Text3.TextAlignmentPoint = pnt13
                Text3.rotation = D2R(90)
                Text3.layer = oldstyleLin.Layer
                Text3.StyleName = oldstyleLin.Name
                Text3.SetXData(xDataType, xDataValue)
            End If

            Dim sngstaft As Double
            Dim sngstaft2 As Double

            ' From here on, stations are formatted without decimals whatever staprecision is. Grid
            ' labels and the BK and AH equation labels therefore read 12+35 for 1234.56, or 1+235
            ' under ProjUnits 1 or 4.
            staFormatEl = "##0+00"
            If ProjUnits = 1 Or ProjUnits = 4 Then staFormatEl = "##0+000"

            glbu1.calc_shtProf(sht("Beg_Sta"), sht("End_Sta"), True, False)
            sngstaft = sht("Beg_Sta")
            sngstaft2 = sht("End_Sta")

            ' dataNum counts the whole hsc intervals in the sheet: Beg_Sta 1030 to End_Sta 1980
            ' with hsc 100 gives Fix(9.5) = 9. Without viewport scaling both terms are divided by
            ' the sheet Scale, which cancels apart from floating-point rounding.
            If bViewportScale = True Then
                stationDiff = sht("End_Sta") - sht("Beg_Sta")
                dataNum = Fix(stationDiff / hsc)
            Else
                stationDiff = (sht("End_Sta") - sht("Beg_Sta")) / CDbl(sht("Scale"))
                dataNum = Fix(stationDiff / (hsc / CDbl(sht("Scale"))))
            End If

            profHei = ActiveBorder.BdrProfH * SF

            ' vprof is the number of whole major intervals that fit in the band height. With
            ' profHei 4, vsc 10 and trueScale 0.1, each interval is 1 paper unit, so vprof is 4.
            vprof = Fix(profHei / (vsc * trueScale))

            ' One major interval or fewer is logged and counted in numerrs, but drawing continues.
            ' A vprof of 0 then skips the horizontal grid entirely.
            If vprof <= 1 Then
                numerrs = numerrs + 1
                Call glbu1.Write_Error_Log("Profile Grid Vertical Space is Too High! Profile May Go Outside of Your Profile Band!", 0, 0)
            End If

            ' pntb1 and pntb2 start at the bottom corners and are then walked upward by
            ' reassignment in the grid loop, while the corner variables stay where they are.
            pntb1 = BSD_Acad_Utilities.PolarPoint(pntMLText1, D2R(90), 0)
            pntb2 = BSD_Acad_Utilities.PolarPoint(pnt1a, D2R(90), 0)

            ' shtProfStPt keeps the band's bottom-left corner; the extra minor-line pass below
            ' measures the band top from its Y value.
            shtProfStPt(0) = pntb1(0)
            shtProfStPt(1) = pntb1(1)
            shtProfStPt(2) = 0

            Dim bandRange As Integer
            ' bandRange is the elevation span the band can show, rounded to tens, less the sheet's
            ' rounded data range. For example, profHei 4 over trueScale 0.1 spans 40, and a data
            ' range of 20 leaves 20 spare.
            bandRange = System.Math.Round(Fix(profHei / trueScale) * 0.1) * 10 - TempLongVal

            ' The bottom elevation is chosen to centre the data: with a minimum of 101.7 and 20
            ' spare, 102 - 10 = 92, which rounds to 90.
            lengthx = System.Math.Round((System.Math.Round(glbShtMinEl) - bandRange * 0.5) * 0.1) * 10

            ' If rounding lands above the minimum elevation, the bottom drops to the minimum
            ' floored to tens. A minimum of 106 with nothing spare would round to 110, so it
            ' becomes 100.
            If lengthx > glbShtMinEl Then lengthx = System.Math.Floor(glbShtMinEl * 0.1) * 10

            If ProfStaEq = True Then
                ' Left elevation labels stand 1.65 station text heights left of the band, plus 1.3
                ' match-line text heights when the match-line labels are drawn, to clear that
                ' rotated label column.
                pntElevL = ThisDrawing.Utility.PolarPoint(pntb1, D2R(180), SF * CDbl(TextStyle.Height) * 1.65 + CDbl(oldstyleLin.Height) * 1.3 * SF)
            Else
                pntElevL = ThisDrawing.Utility.PolarPoint(pntb1, D2R(180), SF * CDbl(TextStyle.Height) * 1.65)
            End If

            ' Elevations are labelled as whole numbers; lengthx is a multiple of ten at this
            ' point.
            sLength_text = Format(lengthx, "###0")

            If profExtractElevLeft = True Then
                Text1 = Nothing
                Text1 = ThisDrawing.PaperSpace.AddText(YAxisPrefix & sLength_text & YAxisSuffix, pntElevL, CDbl(TextStyle.Height) * SF)
                Text1.Alignment = GetAcadTextAlignment(TextStyle.Just, AcAlignment.acAlignmentLeft)
                Text1.TextAlignmentPoint = pntElevL
                Text1.Layer = TextStyle.Layer
                Text1.StyleName = TextStyle.Name
                Text1.SetXData(xDataType, xDataValue)
                Text1.Update()
            End If

            If ProfStaEq = True Then
                ' Right labels use the same spacing mirrored to the right, with 1.4 match-line
                ' heights instead of 1.3.
                pntElevR = ThisDrawing.Utility.PolarPoint(pntb2, D2R(0), SF * CDbl(TextStyle.Height) * 1.65 + CDbl(oldstyleLin.Height) * 1.4 * SF)
            Else
                pntElevR = ThisDrawing.Utility.PolarPoint(pntb2, D2R(0), SF * CDbl(TextStyle.Height) * 1.65)
            End If

            If profExtractElevRight = True Then
                Text1 = Nothing
                Text1 = ThisDrawing.PaperSpace.AddText(YAxisPrefix & sLength_text & YAxisSuffix, pntElevR, CDbl(TextStyle.Height) * SF)
                Text1.Alignment = GetAcadTextAlignment(TextStyle.Just, AcAlignment.acAlignmentLeft)
                Text1.TextAlignmentPoint = pntElevR
                Text1.Layer = TextStyle.Layer
                Text1.StyleName = TextStyle.Name
                Text1.SetXData(xDataType, xDataValue)
                Text1.Update()
            End If

            ' Each pass draws the major line at the current bottom, ltReq minor lines above it,
            ' then the major line one interval up, and labels that upper line. Together with the
            ' label before the loop, the band gets vprof + 1 labelled levels, lowest first.
            If vprof > 0 Then
                For iline = 1 To vprof
                    ' DoEvents lets the host process pending window messages during the long grid
                    ' loops.
                    System.Windows.Forms.Application.DoEvents()
                    line1 = Nothing
                    line1 = ThisDrawing.PaperSpace.AddLine(pntb1, pntb2)
                    line1.Layer = MajorGrid
                    line1.SetXData(xDataType, xDataValue)
                    ' Minor lines are spaced vsc * trueScale / (ltReq + 1). With vsc 10, trueScale
                    ' 0.1 and ltReq 9, that gives ten parts of 0.1 paper units, the first minor
                    ' line one part above the major line.
                    increment = BSD_Acad_Utilities.PolarPoint(pntb1, D2R(90), vsc * trueScale * (1 / (ltReq + 1)))
                    pnt2c = BSD_Acad_Utilities.PolarPoint(pntb2, D2R(90), vsc * trueScale * (1 / (ltReq + 1)))

                    For iMinor = 1 To ltReq
                        System.Windows.Forms.Application.DoEvents()
                        line1 = Nothing
                        line1 = ThisDrawing.PaperSpace.AddLine(increment, pnt2c)
                        line1.Layer = MinorGrid
                        line1.SetXData(xDataType, xDataValue)
                        increment = BSD_Acad_Utilities.PolarPoint(increment, D2R(90), vsc * trueScale * (1 / (ltReq + 1)))
                        pnt2c = BSD_Acad_Utilities.PolarPoint(pnt2c, D2R(90), vsc * trueScale * (1 / (ltReq + 1)))
                    Next

                    pntb1 = BSD_Acad_Utilities.PolarPoint(pntb1, D2R(90), vsc * trueScale)
                    pntb2 = BSD_Acad_Utilities.PolarPoint(pntb2, D2R(90), vsc * trueScale)
                    line1 = Nothing
                    line1 = ThisDrawing.PaperSpace.AddLine(pntb1, pntb2)
                    line1.Layer = MajorGrid
                    line1.SetXData(xDataType, xDataValue)
                    ' The label value rises by vsc per interval while the paper position rises by
                    ' vsc * trueScale, so labels stay in elevation units: 90, 100, 110 for vsc 10.
                    lengthx += vsc
                    If ProfStaEq = True Then
                        pntElevL = ThisDrawing.Utility.PolarPoint(pntb1, D2R(180), SF * CDbl(TextStyle.Height) * 1.65 + CDbl(oldstyleLin.Height) * 1.3 * SF)
                    Else
                        pntElevL = ThisDrawing.Utility.PolarPoint(pntb1, D2R(180), SF * CDbl(TextStyle.Height) * 1.65)
                    End If
                    sLength_text = Format(lengthx, "###0")

                    If profExtractElevLeft = True Then
                        Text1 = ThisDrawing.PaperSpace.AddText(YAxisPrefix & sLength_text & YAxisSuffix, pntElevL, CDbl(TextStyle.Height) * SF)
                        Text1.Alignment = GetAcadTextAlignment(TextStyle.Just, AcAlignment.acAlignmentLeft)
                        Text1.TextAlignmentPoint = pntElevL
                        Text1.Layer = TextStyle.Layer
                        Text1.StyleName = TextStyle.Name
                        Text1.SetXData(xDataType, xDataValue)
                        Text1.Update()
                    End If

                    If ProfStaEq = True Then
                        pntElevR = ThisDrawing.Utility.PolarPoint(pntb2, D2R(0), SF * CDbl(TextStyle.Height) * 1.65 + CDbl(oldstyleLin.Height) * 1.4 * SF)
                    Else
                        pntElevR = ThisDrawing.Utility.PolarPoint(pntb2, D2R(0), SF * CDbl(TextStyle.Height) * 1.65)
                    End If

                    If profExtractElevRight = True Then
                        Text1 = ThisDrawing.PaperSpace.AddText(YAxisPrefix & sLength_text & YAxisSuffix, pntElevR, CDbl(TextStyle.Height) * SF)
                        Text1.Alignment = GetAcadTextAlignment(TextStyle.Just, AcAlignment.acAlignmentLeft)
                        Text1.TextAlignmentPoint = pntElevR
                        Text1.Layer = TextStyle.Layer
                        Text1.StyleName = TextStyle.Name
                        Text1.SetXData(xDataType, xDataValue)
                        Text1.Update()
                    End If
                    Text1 = Nothing
                Next

                If bViewportScale Then
                    ' The leftover height above the last major line is filled with minor lines at
                    ' the same spacing. For example, profHei 4.5 with four intervals of 1 leaves
                    ' 0.5, which at 0.1 per minor step gives 5 extra lines, subject to
                    ' floating-point truncation by Fix.
                    If vprof * vsc * trueScale < profHei Then
                        minorStep = vsc / (ltReq + 1)
                        extraLines = Fix((profHei - vprof * vsc * trueScale) / (minorStep * trueScale))
                        If extraLines > 0 Then
                            increment = BSD_Acad_Utilities.PolarPoint(pntb1, D2R(90), vsc * trueScale * (1 / (ltReq + 1)))
                            pnt2c = BSD_Acad_Utilities.PolarPoint(pntb2, D2R(90), vsc * trueScale * (1 / (ltReq + 1)))
                            For iMinor = 1 To extraLines
                                System.Windows.Forms.Application.DoEvents()
                                ' The fill stops at the first minor line whose Y would lie above
                                ' the band top, taken as shtProfStPt's Y plus profHei; that line
                                ' is not drawn.
                                If increment(1) > shtProfStPt(1) + profHei Then Exit For
                                line1 = Nothing
                                line1 = ThisDrawing.PaperSpace.AddLine(increment, pnt2c)
                                line1.Layer = MinorGrid
                                line1.SetXData(xDataType, xDataValue)
                                increment = BSD_Acad_Utilities.PolarPoint(increment, D2R(90), vsc * trueScale * (1 / (ltReq + 1)))
                                pnt2c = BSD_Acad_Utilities.PolarPoint(pnt2c, D2R(90), vsc * trueScale * (1 / (ltReq + 1)))
                            Next
                        End If
                    End If
                Else
                    If vprof * vsc * trueScale < profHei Then
                        minorStep = vsc / (ltReq + 1)
                        extraLines = Fix((profHei - vprof * vsc * trueScale) / (minorStep * trueScale))
                        If extraLines > 0 Then
                            increment = BSD_Acad_Utilities.PolarPoint(pntb1, D2R(90), vsc * trueScale * (1 / (ltReq + 1)))
                            pnt2c = BSD_Acad_Utilities.PolarPoint(pntb2, D2R(90), vsc * trueScale * (1 / (ltReq + 1)))
                            For iMinor = 1 To extraLines
                                System.Windows.Forms.Application.DoEvents()
                                If increment(1) > shtProfStPt(1) + profHei Then Exit For
                                line1 = Nothing
                                line1 = ThisDrawing.PaperSpace.AddLine(increment, pnt2c)
                                line1.Layer = MinorGrid
                                line1.SetXData(xDataType, xDataValue)
                                increment = BSD_Acad_Utilities.PolarPoint(increment, D2R(90), vsc * trueScale * (1 / (ltReq + 1)))
                                pnt2c = BSD_Acad_Utilities.PolarPoint(pnt2c, D2R(90), vsc * trueScale * (1 / (ltReq + 1)))
                            Next
                        End If
                    End If
                End If
            End If

            ' The vertical grid starts from the band edge where stationing begins and steps along
            ' dirAngle. The first pass also places the first station line and its half-step line,
            ' and every pass then advances one interval.
            If dataNum > 0 Then
                For iJay = 1 To dataNum
                    System.Windows.Forms.Application.DoEvents()
                    If iJay = 1 Then
                        ' valShift is the raw distance from Beg_Sta to the next multiple of hsc:
                        ' Beg_Sta 1030 with hsc 100 gives (1 - 0.3) * 100 = 70, so the first line
                        ' is at 1100. When Beg_Sta is already a multiple, the fraction is 0 and
                        ' the shift is a full hsc.
                        valShift = (1.0 - ((sht("Beg_Sta") / hsc) - Fix(sht("Beg_Sta") / hsc))) * hsc
                        If bViewportScale Then
                            ' p6 is the bottom and p7 the top of a station line. They start from
                            ' the left corners when Direction is True and from the right corners
                            ' otherwise.
                            If sheetExtractDir Then
                                p6 = BSD_Acad_Utilities.PolarPoint(pntMLText1, dirAngle, valShift)
                                p7 = BSD_Acad_Utilities.PolarPoint(numLeftText2, dirAngle, valShift)
                            Else
                                p6 = BSD_Acad_Utilities.PolarPoint(pnt1a, dirAngle, valShift)
                                p7 = BSD_Acad_Utilities.PolarPoint(pnt2, dirAngle, valShift)
                            End If
                        Else
                            ' Without viewport scaling, the same shift is divided by the sheet
                            ' Scale to give a paper distance, and later steps use hsc / Scale as
                            ' well.
                            scaledShift = ((1.0 - ((sht("Beg_Sta") / hsc) - Fix(sht("Beg_Sta") / hsc))) * hsc) / CDbl(sht("Scale"))
                            If sheetExtractDir Then
                                p6 = BSD_Acad_Utilities.PolarPoint(pntMLText1, dirAngle, scaledShift)
                                p7 = BSD_Acad_Utilities.PolarPoint(numLeftText2, dirAngle, scaledShift)
                            Else
                                p6 = BSD_Acad_Utilities.PolarPoint(pnt1a, dirAngle, scaledShift)
                                p7 = BSD_Acad_Utilities.PolarPoint(pnt2, dirAngle, scaledShift)
                            End If
                        End If

                        ' Station label points are built from the top point p7 in the same way as
                        ' the end labels, with the final move along 90 degrees plus TotalVLines.
                        If ShowStaLoc = True Then
                            pntStaText = BSD_Acad_Utilities.PolarPoint(p7, D2R(TotalVLines + 90), SF * CDbl(TextStyle.Height) * 1.5)
                        Else
                            p5 = BSD_Acad_Utilities.PolarPoint(p7, D2R(270), (ActiveBorder.BdrProfH + CDbl(TextStyle.Height) * 0.5) * SF)
                            pntStaText = BSD_Acad_Utilities.PolarPoint(p5, D2R(TotalVLines + 90), SF * CDbl(TextStyle.Height) * 0.5)
                        End If
                        Text1 = Nothing

                        ' itemp_Sta tracks the raw station of the current line, so it advances in
                        ' station units even when the paper step is scaled.
                        itemp_Sta = sht("Beg_Sta") + valShift

                        charStation = Format(itemp_Sta, staFormatEl)

                        ' Grid labels add the equation bump whenever equations exist, without
                        ' needing EQGrid.
                        If isEqAvailable = True Then
                            FinalSta = itemp_Sta + nxtEq.GetCurrentBump(itemp_Sta, eqList)
                            charStation = Format(FinalSta, staFormatEl)
                        End If

                        If ShowStaOFF = False Then
                            If CDbl(TextStyle.Offset) <> 0 Then
                                pntStaText = ThisDrawing.Utility.PolarPoint(pntStaText, D2R(90), CDbl(TextStyle.Offset) * SF)
                            End If
                            charStation = Replace(charStation, "NULL", "", 1, -1)
                            Text1 = ThisDrawing.PaperSpace.AddText(charStation, pntStaText, CDbl(TextStyle.Height) * SF)
                            If CDbl(TextStyle.Angle) >= 65 Then
                                Text1.Alignment = AcAlignment.acAlignmentBottomRight
                                Text1.TextAlignmentPoint = pntStaText
                            ElseIf CDbl(TextStyle.Angle) < 0.01 Then
                                Text1.Alignment = AcAlignment.acAlignmentBottomCenter
                                Text1.TextAlignmentPoint = pntStaText
                            Else
                                Text1.Alignment = GetAcadTextAlignment(TextStyle.Just, AcAlignment.acAlignmentLeft)
                                Text1.TextAlignmentPoint = pntStaText
                            End If
                            Text1.Layer = TextStyle.Layer
                            Text1.StyleName = TextStyle.Name
                            Text1.Rotation = D2R(TextStyle.Angle)
                            Text1.SetXData(xDataType, xDataValue)
                        End If

                        line1 = Nothing
                        line1 = ThisDrawing.PaperSpace.AddLine(p6, p7)
                        line1.Layer = MajorGrid
                        line1.SetXData(xDataType, xDataValue)

                        If horiStep = True Then
                            If bViewportScale Then
                                ' A half-step minor line goes behind the first station line only
                                ' when it falls inside the sheet. A shift of 70 puts it at 1050,
                                ' 20 past Beg_Sta. A shift of 30 would put it before the start, so
                                ' it is skipped.
                                If valShift > (hsc * 0.5) Then
                                    p3 = BSD_Acad_Utilities.PolarPoint(p6, dirAngle + D2R(180), hsc * 0.5)
                                    p4 = BSD_Acad_Utilities.PolarPoint(p7, dirAngle + D2R(180), hsc * 0.5)
                                    line1 = Nothing
                                    line1 = ThisDrawing.PaperSpace.AddLine(p3, p4)
                                    line1.Layer = MinorGrid
                                    line1.SetXData(xDataType, xDataValue)
                                End If
                            Else
                                If scaledShift > (hsc / CDbl(sht("Scale")) * 0.5) Then
                                    p3 = BSD_Acad_Utilities.PolarPoint(p6, dirAngle + D2R(180), (hsc / sht("Scale")) * 0.5)
                                    p4 = BSD_Acad_Utilities.PolarPoint(p7, dirAngle + D2R(180), (hsc / sht("Scale")) * 0.5)
                                    line1 = Nothing
                                    line1 = ThisDrawing.PaperSpace.AddLine(p3, p4)
                                    line1.Layer = MinorGrid
                                    line1.SetXData(xDataType, xDataValue)
                                End If
                            End If
                        End If
                    End If

                    ' Every pass, the first included, advances one interval before labelling. Pass
                    ' n draws the line after the one from pass n - 1, and the first pass draws
                    ' two.
                    If bViewportScale Then
                        p6 = BSD_Acad_Utilities.PolarPoint(p6, dirAngle, hsc)
                        p7 = BSD_Acad_Utilities.PolarPoint(p7, dirAngle, hsc)
                    Else
                        p6 = BSD_Acad_Utilities.PolarPoint(p6, dirAngle, hsc / CDbl(sht("Scale")))
                        p7 = BSD_Acad_Utilities.PolarPoint(p7, dirAngle, hsc / CDbl(sht("Scale")))
                    End If

                    If ShowStaLoc = True Then
                        pntStaText = ThisDrawing.Utility.PolarPoint(p7, D2R(TotalVLines + 90), SF * CDbl(TextStyle.Height) * 1.5)
                    Else
                        p5 = ThisDrawing.Utility.PolarPoint(p7, D2R(270), (ActiveBorder.BdrProfH + CDbl(TextStyle.Height) * 0.5) * SF)
                        pntStaText = BSD_Acad_Utilities.PolarPoint(p5, D2R(TotalVLines + 90), SF * CDbl(TextStyle.Height) * 0.5)
                    End If

                    itemp_Sta += hsc

                    charStation = Format(itemp_Sta, staFormatEl)

                    If isEqAvailable = True Then
                        FinalSta = itemp_Sta + nxtEq.GetCurrentBump(itemp_Sta, eqList)
                        charStation = Format(FinalSta, staFormatEl)
                    End If

                    Text1 = Nothing

                    ' Only stations strictly before End_Sta get a line and label. With Beg_Sta
                    ' 1030, End_Sta 1980 and 9 passes, lines land at 1100 through 1900, and the
                    ' ninth pass reaches 2000, which is left out.
                    If itemp_Sta < sht("End_Sta") Then
                        If ShowStaOFF = False Then
                            If CDbl(TextStyle.Offset) <> 0 Then
                                pntStaText = ThisDrawing.Utility.PolarPoint(pntStaText, D2R(90), CDbl(TextStyle.Offset) * SF)
                            End If
                            charStation = Replace(charStation, "NULL", "", 1, -1)
                            Text1 = ThisDrawing.PaperSpace.AddText(charStation, pntStaText, CDbl(TextStyle.Height) * SF)
                            If CDbl(TextStyle.Angle) >= 65 Then
                                Text1.Alignment = AcAlignment.acAlignmentBottomRight
                                Text1.TextAlignmentPoint = pntStaText
                            ElseIf CDbl(TextStyle.Angle) < 0.01 Then
                                Text1.Alignment = AcAlignment.acAlignmentBottomCenter
                                Text1.TextAlignmentPoint = pntStaText
                            Else
                                Text1.Alignment = GetAcadTextAlignment(TextStyle.Just, AcAlignment.acAlignmentLeft)
                                Text1.TextAlignmentPoint = pntStaText
                            End If
                            Text1.Layer = TextStyle.Layer
                            Text1.StyleName = TextStyle.Name
                            Text1.Rotation = D2R(TextStyle.Angle)
                            Text1.SetXData(xDataType, xDataValue)
                        End If

                        line1 = Nothing
                        line1 = ThisDrawing.PaperSpace.AddLine(p6, p7)
                        line1.Layer = MajorGrid
                        line1.SetXData(xDataType, xDataValue)
                    End If
                    If horiStep = True Then
                        ' The half-step line behind the new line is skipped, and the loop ends,
                        ' once the raw station passes End_Sta.
                        If itemp_Sta > sht("End_Sta") Then Exit For
                        ' The half-step line lies half an interval back toward the start, between
                        ' this station line and the previous one.
                        If bViewportScale Then
                            p3 = BSD_Acad_Utilities.PolarPoint(p6, dirAngle + D2R(180), hsc * 0.5)
                            p4 = BSD_Acad_Utilities.PolarPoint(p7, dirAngle + D2R(180), hsc * 0.5)
                        Else
                            p3 = BSD_Acad_Utilities.PolarPoint(p6, dirAngle + D2R(180), hsc / CDbl(sht("Scale")) * 0.5)
                            p4 = BSD_Acad_Utilities.PolarPoint(p7, dirAngle + D2R(180), hsc / CDbl(sht("Scale")) * 0.5)
                        End If
                        line1 = Nothing
                        line1 = ThisDrawing.PaperSpace.AddLine(p3, p4)
                        line1.Layer = MinorGrid
                        line1.SetXData(xDataType, xDataValue)
                    End If

                Next

                If horiStep = True Then
                    ' After the loop, one more half-step line can fit past the last station line.
                    ' With Beg_Sta 1080, End_Sta 1955 and hsc 100, the 8 passes end at 1900, and
                    ' 1950 is still before 1955, so a minor line goes there.
                    If itemp_Sta + (hsc * 0.5) < sht("End_Sta") Then 'extra horizontal line
                        If bViewportScale Then
                            p3 = BSD_Acad_Utilities.PolarPoint(p6, dirAngle, hsc * 0.5)
                            p4 = BSD_Acad_Utilities.PolarPoint(p7, dirAngle, hsc * 0.5)
                        Else
                            p3 = BSD_Acad_Utilities.PolarPoint(p6, dirAngle, hsc / CDbl(sht("Scale")) * 0.5)
                            p4 = BSD_Acad_Utilities.PolarPoint(p7, dirAngle, hsc / CDbl(sht("Scale")) * 0.5)
                        End If

                        line1 = Nothing
                        line1 = ThisDrawing.PaperSpace.AddLine(p3, p4)
                        line1.Layer = MinorGrid
                        line1.SetXData(xDataType, xDataValue)
                    End If
                End If
            End If

            ' Equation markers need both an equation list and EQGrid. Each marker is a wide
            ' polyline across the band, with an EQ number near the bottom and BK and AH stations
            ' near the top.
            If isEqAvailable = True And EQGrid = True Then

                Dim ltTS As TORRAVIO_TextStyle
                Dim ltLS As TORRAVIO_LinearStyle
                Dim eqPt1 As Object
                Dim EQTextDown As Double
                Dim EqText2 As Double
                Dim eqPt2 As Object
                Dim spaceEq As Double
                Dim eqFlg As Boolean

                'Get acad settings for text style
                ltTS = GetTextStyle(US.GetSettings("AlignmentDB", "ProfExtract", "EquationTextStyle", -1, "<DEFAULT>", "<NA>"))
                ' A style whose name does not resolve makes Exit Try leave the method at once, so
                ' the grid stays and no markers are drawn.
                If ltTS.Name = "" Then
                    Call glbu1.Write_Error_Log("Equation Text Style not found [Profile > Grid Stations]", 0, 0)
                    Exit Try
                End If
                Dim eqLayer As AcadLayer
                ' The layer object is fetched through Layers.Add on the trimmed name and passed
                ' with the style's Color to SetTextStyleColor.
                eqLayer = ThisDrawing.Layers.Add(Trim(ltTS.Layer))
                Call SetTextStyleColor(eqLayer, ltTS.Color)
                'Get acad settings for linear style
                ltLS = GetLinearStyle(US.GetSettings("AlignmentDB", "ProfExtract", "EquationLinearStyle", -1, "<DEFAULT>", "<NA>"))
                If ltLS.Name = "" Then
                    Call glbu1.Write_Error_Log("Equation Linear Style not found [Profile > Grid Stations]", 0, 0)
                    Exit Try
                End If
                If (Not DoesLayerExist(ltLS.Layer)) Then CreateLayer(ltLS.Layer, 0, "Continuous")

                eqLayer = ThisDrawing.Layers.Add(Trim(ltLS.Layer))

                Call SetTextStyleColor(eqLayer, ltLS.Color)

                EQTextDown = 0
                EqText2 = 0

                ' The marker line starts at the bottom corner where stationing begins. Text turned
                ' 90 degrees extends toward minus X from its point, so the label on the plus-X
                ' side is pushed one text height further. Both labels then keep the same gap of
                ' half the line width plus the style offset.
                If sheetExtractDir Then
                    eqPt1 = BSD_Acad_Utilities.PolarPoint(pntMLText1, 0, 0)
                    EQTextDown = (ltLS.Width / 2 + CDbl(ltTS.Offset)) * SF
                    EqText2 = (ltLS.Width / 2 + CDbl(ltTS.Offset) + CDbl(ltTS.Height)) * SF
                Else
                    eqPt1 = BSD_Acad_Utilities.PolarPoint(pnt1a, 0, 0)
                    EQTextDown = (ltLS.Width / 2 + CDbl(ltTS.Offset) + CDbl(ltTS.Height)) * SF
                    EqText2 = (ltLS.Width / 2 + CDbl(ltTS.Offset)) * SF
                End If

                ' eqPt2 is the top end of the marker, one band height above eqPt1; the two points
                ' are moved together.
                eqPt2 = BSD_Acad_Utilities.PolarPoint(eqPt1, D2R(90), ActiveBorder.BdrProfH * SF)

                spaceEq = 0
                eqFlg = False

                ' The loop takes the list as sorted by StaBehind: the first entry beyond End_Sta
                ' ends it, and entries before Beg_Sta are skipped. A 1e-7 tolerance keeps an
                ' equation sitting exactly at Beg_Sta.
                For eqIdx As Integer = 0 To eqList.Count - 1

                    If eqList.Item(eqIdx).StaBehind > sht("End_Sta") Then Exit For
                    If eqList.Item(eqIdx).StaBehind < sht("Beg_Sta") - 0.0000001 Then Continue For

                    ' Positions are cumulative. The first drawn equation is placed at its distance
                    ' from Beg_Sta, and later ones at their distance from the previous list entry.
                    ' On a sheet from 1030, StaBehind 1250 and 1600 sit 220 and then 350 further
                    ' along.
                    If eqFlg = False Then
                        spaceEq = eqList.Item(eqIdx).StaBehind - sht("Beg_Sta")
                        eqFlg = True
                    Else
                        spaceEq = eqList.Item(eqIdx).StaBehind - eqList.Item(eqIdx - 1).StaBehind
                    End If

                    eqPt1 = BSD_Acad_Utilities.PolarPoint(eqPt1, dirAngle, spaceEq)
                    eqPt2 = BSD_Acad_Utilities.PolarPoint(eqPt2, dirAngle, spaceEq)

                    ' AddPolyline takes flat X, Y, Z triples, so six values make a two-vertex line
                    ' from bottom to top.
                    Dim eqssPts(5) As Double

                    eqssPts(0) = eqPt1(0)
                    eqssPts(1) = eqPt1(1)
                    eqssPts(2) = 0
                    eqssPts(3) = eqPt2(0)
                    eqssPts(4) = eqPt2(1)
                    eqssPts(5) = 0

                    Dim eqLine As AcadPolyline

                    eqLine = ThisDrawing.PaperSpace.AddPolyline(eqssPts)

                    eqLine.Layer = ltLS.Layer
                    eqLine.Linetype = ltLS.LineType
                    ' The style width is scaled by SF, and its half also feeds the label gaps
                    ' computed above.
                    eqLine.ConstantWidth = ltLS.Width * SF
                    eqLine.SetXData(xDataType, xDataValue)

                    Dim eqTextPt As Object
                    ' The EQ label goes on the behind side, an eighth of the band height up from
                    ' the bottom.
                    eqTextPt = ThisDrawing.Utility.PolarPoint(eqPt1, dirAngle + D2R(180), EQTextDown)
                    eqTextPt = ThisDrawing.Utility.PolarPoint(eqTextPt, D2R(90), ActiveBorder.BdrProfH * SF / 8)
                    ' The & operator binds looser than +, so eqIdx + 1 is added first and the
                    ' first list entry reads EQ 1. Numbering follows list position, so skipped
                    ' earlier entries still count.
                    Text1 = ThisDrawing.PaperSpace.AddText("EQ " & eqIdx + 1, eqTextPt, CDbl(ltTS.Height) * SF)
                    Text1.Alignment = GetAcadTextAlignment(ltTS.Just, AcAlignment.acAlignmentLeft)
                    Text1.TextAlignmentPoint = eqTextPt
                    Text1.Rotation = D2R(90)
                    Text1.Layer = ltTS.Layer
                    Text1.StyleName = ltTS.Name
                    Text1.ObliqueAngle = D2R(ltTS.Oblique)
                    Text1.SetXData(xDataType, xDataValue)

                    Dim bkTextPt As Object
                    bkTextPt = ThisDrawing.Utility.PolarPoint(eqPt1, dirAngle + D2R(180), EQTextDown)
                    ' BK and AH sit at 80 percent of the band height, behind and ahead of the
                    ' line, each showing its station in the whole-station format.
                    bkTextPt = ThisDrawing.Utility.PolarPoint(bkTextPt, D2R(90), ActiveBorder.BdrProfH * SF * 0.8)
                    Text1 = ThisDrawing.PaperSpace.AddText("BK " & Format(eqList.Item(eqIdx).StaBehind, staFormatEl), bkTextPt, CDbl(ltTS.Height) * SF)
                    Text1.Alignment = GetAcadTextAlignment(ltTS.Just, AcAlignment.acAlignmentLeft)
                    Text1.TextAlignmentPoint = bkTextPt
                    Text1.Rotation = D2R(90)
                    Text1.Layer = ltTS.Layer
                    Text1.StyleName = ltTS.Name
                    Text1.ObliqueAngle = D2R(ltTS.Oblique)
                    Text1.SetXData(xDataType, xDataValue)

                    Dim ahTextPt As Object
                    ahTextPt = ThisDrawing.Utility.PolarPoint(eqPt1, dirAngle, EqText2)
                    ahTextPt = ThisDrawing.Utility.PolarPoint(ahTextPt, D2R(90), ActiveBorder.BdrProfH * SF * 0.8)
                    Text1 = ThisDrawing.PaperSpace.AddText("AH " & Format(eqList.Item(eqIdx).StaAhead, staFormatEl), ahTextPt, CDbl(ltTS.Height) * SF)
                    Text1.Alignment = GetAcadTextAlignment(ltTS.Just, AcAlignment.acAlignmentLeft)
                    Text1.TextAlignmentPoint = ahTextPt
                    Text1.Rotation = D2R(90)
                    Text1.Layer = ltTS.Layer
                    Text1.StyleName = ltTS.Name
                    Text1.ObliqueAngle = D2R(ltTS.Oblique)
                    Text1.SetXData(xDataType, xDataValue)

                Next

            End If
            ' The saved TEXTSTYLE value is put back once drawing has finished normally.
            ThisDrawing.SetVariable("textstyle", oldstyle)

            ' Only the references are released here; the entities already added remain in the
            ' drawing.
            line1 = Nothing
            line2 = Nothing
            Text1 = Nothing
            Text3 = Nothing
            nxtEq = Nothing
            eqList = Nothing

        Catch ex As System.Exception
            Call glbu1.Write_Error_Log("Error drawing Profile Grid band. Error data: " & ex.Message, 0, 0)
        End Try

    End Function

End Class
