' Draws one sheet's weld schematic band into paper space: two vertical match lines close the band
' at both ends, then up to four rows of text are placed along it by station. Settings, layers and
' format masks are prepared first. Each row then repeats the same steps: load and activate its
' text style, build its start point from the drawing-area centre, the group offsets and a fraction
' of the band height, read one column through glbu1.readWeldData, and place each label from its
' station offset. Placement pushes apart labels that crowd each other and applies a
' projected-distance correction. Rows share the running values Sta, Wtxt, m1, LastPt, sec1, sec2
' and TxtWd, which each row resets before its loop, and they read the shared lists WeldStasLst,
' WeldEqStasLst, WeldData and WeldHyperlinkData after each readWeldData call. Option Compare Text
' makes the string comparisons and InStr in this file case-insensitive.
Option Compare Text

Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.Colors
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Interop.Common

Partial Public Class glbDraw
    ''' <summary>
    ''' X and Y give the base point the drawing area is measured from, and dist is the band length
    ''' in paper units. i is the sheet's column in shtStas: 0 marks the group's first sheet and
    ''' UBound(shtStas, 2) its last. shtrow supplies Beg_sta, End_sta, Beg_staEQ, End_staEQ and
    ''' Scale. i and SF are ByRef, so the caller sees both the SF reset and the loop counter values
    ''' left in i. The function never assigns its result, so it returns Nothing.
    ''' </summary>
    Public Function DrawPSWeldBand(ByRef X As Double, ByRef Y As Double, ByRef dist As Double, ByRef i As Integer, ByRef SF As Double, ByRef shtrow As DataRow) As Object
        '=============== PURPOSE ================
        'This function draws the PS weld band
        '========================================
        Dim Pt(2) As Double
        ' k, l, n and o become the start points of the station row and of rows 1, 2 and 3, and m
        ' is the lower end of the first match line. They are Object so that PolarPoint's array
        ' results can be indexed late-bound, as in k(0).
        Dim k, l, m, n, o As Object
        ' n1 to n4 are the working label points of the station row and rows 1 to 3, and LastPt is
        ' the previous label's drawn point, which the spacing check measures from.
        Dim n1, n2, n3, n4, LastPt As Object
        Dim acadNewTextStyle As AcadTextStyle
        Dim acadLayer As AcadLayer
        Dim fileLoc As String
        Dim gLen As Double
        Dim NoLines As Object
        ' These are DXF xdata group codes: 1001 carries the registered application name and each
        ' 1000 carries a string. Both arrays must keep four matching entries for SetXData.
        Dim xdataType(3) As Short
        Dim xdataValue(3) As Object
        Dim bUpper As Boolean
        Dim MinLen As Double
        Dim MaxChars As Integer
        Dim SCTable As String
        Dim sStaPrec, sDOCPrec As String
        Dim StaPrec, DOCPrec As Integer
        Dim StaStr, DOCStr As String
        Dim USt As Boolean = False
        Dim QBand1Col, QBand2Col, QBand3Col, QBand4Col, QBand5Col, QBand6Col, QBand7Col, QBand8Col, QBand9Col As String
        Dim HypCol1, HypCol2, HypCol3 As String
        Dim HLinkQ1, HLinkQ2, HLinkQ3 As Boolean
        Dim LeftDir As Boolean
        Dim DirAng As Double
        Dim TxtSize As String
        Dim MatchLay As String
        Dim Prefix1, Prefix2, Prefix3, Prefix4, Prefix5, Prefix6, Prefix7, Prefix8, Prefix9 As String
        Dim Suffix1, Suffix2, Suffix3, Suffix4, Suffix5, Suffix6, Suffix7, Suffix8, Suffix9 As String
        Dim Layers1, Layers2, Layers3, Layers4, Layers5, Layers6, Layers7, Layers8, Layers9 As String
        Dim VSGap As Double
        Dim WeldTxtSty1, WeldTxtSty2, WeldTxtSty3, WeldTxtSty4, WeldTxtSty5, WeldTxtSty6, WeldTxtSty7, WeldTxtSty8, WeldTxtSty9 As Integer
        Dim StaTxtSty, HeatTxtSty As Integer
        Dim BandPrec1, BandPrec2, BandPrec3, BandPrec4, BandPrec5 As Double
        Dim AppendDOC As Boolean = False
        Dim AppendHeatNo As Boolean = False
        Dim TopOfPipe As Integer
        Dim StaStyle, Weld1Style, Weld2Style, Weld3Style As BSD_TextStyle
        Dim wName, wLayer, wColor, wFont, bFont, wjust, wStyle As String
        Dim wW, bW, wA, wH, wOffset As Double
        Dim wChars As Integer
        Dim wWrp As Boolean
        Dim TrueJust As AttachmentPoint
        Dim DrawText As BSD_DRAW
        Dim pc As ObjectIdCollection
        Dim TxtExt As Extents3d
        ' sec1 and sec2 are 3D points. They first hold the alignment points of the sheet's begin
        ' and end stations, then inside each loop the previous and the current label point.
        Dim sec1(), sec2(), sec3() As Double
        Dim StrtPt1(2), EndPt1(2), EndPt2(2), EndPoint(2) As Double
        ' Flat x,y coordinate lists for the two-vertex match-line polylines.
        Dim BotLn(), TopLn() As Double
        Dim pgpLn, pgpLn2 As AcadLWPolyline
        Dim PlineWd As Double
        Dim MaxOff, MaxOffR As String
        Dim Sta, EndSta As Double
        Dim MinW As Double
        Dim Wtxt, StaEq, StaEq2 As String
        Dim TxtWd As Double
        ' m1 is a row's running projected distance and c1 the current label offset plus one text
        ' width. delm is the minimum station step, ax and dx are the chord and step directions,
        ' delt is what CalcDelta returns for them, and MaxDist is the scaled drawing length.
        Dim m1, c1, delm, ax, dx, delt, MaxDist As Double
        Dim retParam As Integer
        Dim LastIdx, Count As Long
        Dim WdBuff As Double
        Dim MinSpac As Long
        Dim MLSta2, HalfSpc, Adj As Double
        Dim StaTxt, gText, JointTxt, DescTxt, HypTxt As String
        Dim shtWeldDataS() As String
        Dim k2 As Long
        Dim bpCnt As Long
        Dim LineNo As Long
        Dim answer As Integer
        Dim rstProg As ADODB.Recordset
        Dim qry As String

        gLen = CDbl(shtrow("end_sta")) - CDbl(shtrow("beg_sta"))
        ' Every match line and label carries this xdata: the application name, DwgDB, alignID and
        ' the sheet index i as passed in. The loops below reuse i as their counter, so the later
        ' rows read the sheet index back from xdataValue(3).
        xdataType(0) = 1001
        xdataValue(0) = "AD_SHT032404WELDSCHEMATICBAND"
        xdataType(1) = 1000
        xdataValue(1) = DwgDB
        xdataType(2) = 1000
        xdataValue(2) = alignID
        xdataType(3) = 1000
        xdataValue(3) = i

        ' ThisDrawing becomes the COM document of the active AutoCAD document. The ADO connection
        ' globalDbs is opened on DwgDB if closed, because the Surface query below runs on it.
        ThisDrawing = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.GetAcadDocument()
        If globalDbs.State = ADODB.ObjectStateEnum.adStateClosed Then globalDbs.Open(DwgDB)

        bUpper = US.GetSettings("AlignmentDB", "WeldBand", "Upper", True, "<DEFAULT>", "<NA>")
        MinLen = US.GetSettings("AlignmentDB", "WeldBand", "MinLength", 0.25, "<DEFAULT>", "<NA>")
        MaxChars = US.GetSettings("AlignmentDB", "WeldBand", "MaxChars", 30, "<DEFAULT>", "<NA>")
        ' SCTable is the table every readWeldData call reads. NoLines splits the band height into
        ' row units, and every row's height offset divides by it, so it must be a nonzero number.
        ' The two precision strings choose the format masks built below.
        SCTable = US.GetSettings("AlignmentDB", "WeldBand", "SCTable", "SC_WELD", "<DEFAULT>", "<NA>")
        NoLines = US.GetSettings("AlignmentDB", "WeldBand", "NoLines", "5", "<DEFAULT>", "<NA>")
        sStaPrec = US.GetSettings("AlignmentDB", "WeldBand", "StaPrec", "0", "<DEFAULT>", "<NA>")
        sDOCPrec = US.GetSettings("AlignmentDB", "WeldBand", "DOCPrec", "0", "<DEFAULT>", "<NA>")
        USt = US.GetSettings("AlignmentDB", "WeldBand", "UseSlopeStation", False, "<DEFAULT>", "<NA>")

        ' QBand1Col, QBand2Col and QBand3Col are the columns read for rows 1, 2 and 3, each paired
        ' with its HLinkQn flag and HypColn hyperlink column. When AppendHeatNo is on, QBand3Col
        ' is instead joined into row 2's labels.
        QBand1Col = US.GetSettings("AlignmentDB", "WeldBand", "Field1", "A", "<DEFAULT>", "<NA>")
        QBand2Col = US.GetSettings("AlignmentDB", "WeldBand", "Field2", "B", "<DEFAULT>", "<NA>")
        QBand3Col = US.GetSettings("AlignmentDB", "WeldBand", "Field3", "C", "<DEFAULT>", "<NA>")
        QBand4Col = US.GetSettings("AlignmentDB", "WeldBand", "Field4", "D", "<DEFAULT>", "<NA>")
        QBand5Col = US.GetSettings("AlignmentDB", "WeldBand", "Field5", "E", "<DEFAULT>", "<NA>")
        QBand6Col = US.GetSettings("AlignmentDB", "WeldBand", "Field6", "F", "<DEFAULT>", "<NA>")
        QBand7Col = US.GetSettings("AlignmentDB", "WeldBand", "Field7", "G", "<DEFAULT>", "<NA>")
        QBand8Col = US.GetSettings("AlignmentDB", "WeldBand", "Field8", "H", "<DEFAULT>", "<NA>")
        QBand9Col = US.GetSettings("AlignmentDB", "WeldBand", "Field9", "I", "<DEFAULT>", "<NA>")
        HypCol1 = US.GetSettings("AlignmentDB", "WeldBand", "FieldHyperlink1", "", "<DEFAULT>", "<NA>")
        HypCol2 = US.GetSettings("AlignmentDB", "WeldBand", "FieldHyperlink2", "", "<DEFAULT>", "<NA>")
        HypCol3 = US.GetSettings("AlignmentDB", "WeldBand", "FieldHyperlink3", "", "<DEFAULT>", "<NA>")
        HLinkQ1 = US.GetSettings("AlignmentDB", "WeldBand", "Hyperlink1", False, "<DEFAULT>", "<NA>")
        HLinkQ2 = US.GetSettings("AlignmentDB", "WeldBand", "Hyperlink2", False, "<DEFAULT>", "<NA>")
        HLinkQ3 = US.GetSettings("AlignmentDB", "WeldBand", "Hyperlink3", False, "<DEFAULT>", "<NA>")
        ' LeftDir true lays the band out from its left end with stations increasing to the right
        ' (angle 0). False starts from the right end and increases to the left (180 degrees).
        LeftDir = US.GetSettings("AlignmentDB", "SheetExtract", "Direction", True, "<DEFAULT>", "<NA>")
        TxtSize = US.GetSettings("AlignmentDB", "PropertyStations", "TextSize", US.Default_FontHeight, "<DEFAULT>", "<NA>")
        ' MatchLay holds both match lines and is created below if it is missing.
        MatchLay = US.GetSettings("AlignmentDB", "WeldBand", "MatchlineLayer", "TEXT", "<DEFAULT>", "<NA>")
        Prefix1 = US.GetSettings("AlignmentDB", "WeldBand", "Prefix1", "", "<DEFAULT>", "<NA>")
        Prefix2 = US.GetSettings("AlignmentDB", "WeldBand", "Prefix2", "", "<DEFAULT>", "<NA>")
        Prefix3 = US.GetSettings("AlignmentDB", "WeldBand", "Prefix3", "", "<DEFAULT>", "<NA>")
        Prefix4 = US.GetSettings("AlignmentDB", "WeldBand", "Prefix4", "", "<DEFAULT>", "<NA>")
        Prefix5 = US.GetSettings("AlignmentDB", "WeldBand", "Prefix5", "", "<DEFAULT>", "<NA>")
        Prefix6 = US.GetSettings("AlignmentDB", "WeldBand", "Prefix6", "", "<DEFAULT>", "<NA>")
        Prefix7 = US.GetSettings("AlignmentDB", "WeldBand", "Prefix7", "", "<DEFAULT>", "<NA>")
        Prefix8 = US.GetSettings("AlignmentDB", "WeldBand", "Prefix8", "", "<DEFAULT>", "<NA>")
        Prefix9 = US.GetSettings("AlignmentDB", "WeldBand", "Prefix9", "", "<DEFAULT>", "<NA>")
        Suffix1 = US.GetSettings("AlignmentDB", "WeldBand", "Suffix1", "", "<DEFAULT>", "<NA>")
        Suffix2 = US.GetSettings("AlignmentDB", "WeldBand", "Suffix2", "", "<DEFAULT>", "<NA>")
        Suffix3 = US.GetSettings("AlignmentDB", "WeldBand", "Suffix3", "", "<DEFAULT>", "<NA>")
        Suffix4 = US.GetSettings("AlignmentDB", "WeldBand", "Suffix4", "", "<DEFAULT>", "<NA>")
        Suffix5 = US.GetSettings("AlignmentDB", "WeldBand", "Suffix5", "", "<DEFAULT>", "<NA>")
        Suffix6 = US.GetSettings("AlignmentDB", "WeldBand", "Suffix6", "", "<DEFAULT>", "<NA>")
        Suffix7 = US.GetSettings("AlignmentDB", "WeldBand", "Suffix7", "", "<DEFAULT>", "<NA>")
        Suffix8 = US.GetSettings("AlignmentDB", "WeldBand", "Suffix8", "", "<DEFAULT>", "<NA>")
        Suffix9 = US.GetSettings("AlignmentDB", "WeldBand", "Suffix9", "", "<DEFAULT>", "<NA>")
        Layers1 = US.GetSettings("AlignmentDB", "WeldBand", "Layers1", "TEXT", "<DEFAULT>", "<NA>")
        Layers2 = US.GetSettings("AlignmentDB", "WeldBand", "Layers2", "TEXT", "<DEFAULT>", "<NA>")
        Layers3 = US.GetSettings("AlignmentDB", "WeldBand", "Layers3", "TEXT", "<DEFAULT>", "<NA>")
        Layers4 = US.GetSettings("AlignmentDB", "WeldBand", "Layers4", "TEXT", "<DEFAULT>", "<NA>")
        Layers5 = US.GetSettings("AlignmentDB", "WeldBand", "Layers5", "TEXT", "<DEFAULT>", "<NA>")
        Layers6 = US.GetSettings("AlignmentDB", "WeldBand", "Layers6", "TEXT", "<DEFAULT>", "<NA>")
        Layers7 = US.GetSettings("AlignmentDB", "WeldBand", "Layers7", "TEXT", "<DEFAULT>", "<NA>")
        Layers8 = US.GetSettings("AlignmentDB", "WeldBand", "Layers8", "TEXT", "<DEFAULT>", "<NA>")
        Layers9 = US.GetSettings("AlignmentDB", "WeldBand", "Layers9", "TEXT", "<DEFAULT>", "<NA>")
        VSGap = US.GetSettings("AlignmentDB", "PropertyStations", "VerticalGap", "0.0", "<DEFAULT>", "<NA>")
        ' A weld style number is loaded only when it is above 0. With the default -1 a row keeps
        ' the previous row's working values and active text style.
        WeldTxtSty1 = US.GetSettings("AlignmentDB", "WeldBand", "WeldTextStyle1", -1, "<DEFAULT>", "<NA>")
        WeldTxtSty2 = US.GetSettings("AlignmentDB", "WeldBand", "WeldTextStyle2", -1, "<DEFAULT>", "<NA>")
        WeldTxtSty3 = US.GetSettings("AlignmentDB", "WeldBand", "WeldTextStyle3", -1, "<DEFAULT>", "<NA>")
        WeldTxtSty4 = US.GetSettings("AlignmentDB", "WeldBand", "WeldTextStyle4", -1, "<DEFAULT>", "<NA>")
        WeldTxtSty5 = US.GetSettings("AlignmentDB", "WeldBand", "WeldTextStyle5", -1, "<DEFAULT>", "<NA>")
        WeldTxtSty6 = US.GetSettings("AlignmentDB", "WeldBand", "WeldTextStyle6", -1, "<DEFAULT>", "<NA>")
        WeldTxtSty7 = US.GetSettings("AlignmentDB", "WeldBand", "WeldTextStyle7", -1, "<DEFAULT>", "<NA>")
        WeldTxtSty8 = US.GetSettings("AlignmentDB", "WeldBand", "WeldTextStyle8", -1, "<DEFAULT>", "<NA>")
        WeldTxtSty9 = US.GetSettings("AlignmentDB", "WeldBand", "WeldTextStyle9", -1, "<DEFAULT>", "<NA>")
        ' BandPrec1 to BandPrec3 set how far below the band top rows 1 to 3 sit, in units of
        ' BdrWeldH / NoLines; the station row uses a fixed 4.7. With the defaults and NoLines = 5,
        ' the station row and rows 1 to 3 sit 0.06, 0.3, 0.5 and 0.7 of BdrWeldH above the band
        ' base.
        BandPrec1 = US.GetSettings("AlignmentDB", "WeldBand", "BandPrec1", 3.5, "<DEFAULT>", "<NA>")
        BandPrec2 = US.GetSettings("AlignmentDB", "WeldBand", "BandPrec2", 2.5, "<DEFAULT>", "<NA>")
        BandPrec3 = US.GetSettings("AlignmentDB", "WeldBand", "BandPrec3", 1.5, "<DEFAULT>", "<NA>")
        BandPrec4 = US.GetSettings("AlignmentDB", "WeldBand", "BandPrec4", 0.5, "<DEFAULT>", "<NA>")
        BandPrec5 = US.GetSettings("AlignmentDB", "WeldBand", "BandPrec5", 0.5, "<DEFAULT>", "<NA>")
        StaTxtSty = US.GetSettings("AlignmentDB", "WeldBand", "StationTextStyle", -1, "<DEFAULT>", "<NA>")
        HeatTxtSty = US.GetSettings("AlignmentDB", "WeldBand", "JointHeatTextStyle", -1, "<DEFAULT>", "<NA>")
        AppendDOC = US.GetSettings("AlignmentDB", "WeldBand", "AppendDOC", False, "<DEFAULT>", "<NA>")
        AppendHeatNo = US.GetSettings("AlignmentDB", "WeldBand", "AppendHeat", False, "<DEFAULT>", "<NA>")
        ' TopOfPipe is a Surface SID. Only a value above 0 starts the DOC lookup when AppendDOC is
        ' on.
        TopOfPipe = US.GetSettings("AlignmentDB", "ProfExtract", "TopOfPipeProgen", -1, "<DEFAULT>", "<NA>")

        ' Without viewport scaling every size stays unscaled, and station differences are divided
        ' by the sheet's Scale column instead. Because SF is ByRef, the caller's SF also becomes
        ' 1.
        If Not bViewportScale Then SF = 1

        ' Each of the nine configured layers is created on colour 0 with Continuous linetype if
        ' absent. The labels themselves go on the layer named by each text style.
        If Not BSD_Acad_Utilities.DoesLayerExist(Layers1) Then BSD_Acad_Utilities.CreateLayer(Layers1, 0, "Continuous")
        If Not BSD_Acad_Utilities.DoesLayerExist(Layers2) Then BSD_Acad_Utilities.CreateLayer(Layers2, 0, "Continuous")
        If Not BSD_Acad_Utilities.DoesLayerExist(Layers3) Then BSD_Acad_Utilities.CreateLayer(Layers3, 0, "Continuous")
        If Not BSD_Acad_Utilities.DoesLayerExist(Layers4) Then BSD_Acad_Utilities.CreateLayer(Layers4, 0, "Continuous")
        If Not BSD_Acad_Utilities.DoesLayerExist(Layers5) Then BSD_Acad_Utilities.CreateLayer(Layers5, 0, "Continuous")
        If Not BSD_Acad_Utilities.DoesLayerExist(Layers6) Then BSD_Acad_Utilities.CreateLayer(Layers6, 0, "Continuous")
        If Not BSD_Acad_Utilities.DoesLayerExist(Layers7) Then BSD_Acad_Utilities.CreateLayer(Layers7, 0, "Continuous")
        If Not BSD_Acad_Utilities.DoesLayerExist(Layers8) Then BSD_Acad_Utilities.CreateLayer(Layers8, 0, "Continuous")
        If Not BSD_Acad_Utilities.DoesLayerExist(Layers9) Then BSD_Acad_Utilities.CreateLayer(Layers9, 0, "Continuous")

        ' CInt throws on non-numeric text. The '+' in the mask is a literal, so 12345.6 at
        ' precision 1 prints as 123+45.6. A precision outside 1 to 5 gives whole stations, so
        ' 12345.6 prints as 123+46.
        StaPrec = CInt(sStaPrec)
        Select Case StaPrec
            Case 1
                StaStr = "##0+00.0"
            Case 2
                StaStr = "##0+00.00"
            Case 3
                StaStr = "##0+00.000"
            Case 4
                StaStr = "##0+00.0000"
            Case 5
                StaStr = "##0+00.00000"
            Case Else
                StaStr = "##0+00"
        End Select
        ' For ProjUnits 1 or 4 the mask keeps three digits after the plus, so 12345.6 at precision
        ' 1 prints as 12+345.6.
        If ProjUnits = 1 Or ProjUnits = 4 Then
            Select Case StaPrec
                Case 1
                    StaStr = "##0+000.0"
                Case 2
                    StaStr = "##0+000.00"
                Case 3
                    StaStr = "##0+000.000"
                Case 4
                    StaStr = "##0+000.0000"
                Case 5
                    StaStr = "##0+000.00000"
                Case Else
                    StaStr = "##0+000"
            End Select
        End If

        ' DOCStr formats the DOC values that row 1 appends. Precision 2 turns 4.567 into 4.57, and
        ' any value outside 1 to 5 rounds to a whole number.
        DOCPrec = CInt(sDOCPrec)
        Select Case DOCPrec
            Case 1
                DOCStr = "##0.0"
            Case 2
                DOCStr = "##0.00"
            Case 3
                DOCStr = "##0.000"
            Case 4
                DOCStr = "##0.0000"
            Case 5
                DOCStr = "##0.00000"
            Case Else
                DOCStr = "##0"
        End Select

        ' Pt is the base point that every row's start point is derived from.
        Pt(0) = X
        Pt(1) = Y
        Pt(2) = 0

        If Not LeftDir Then
            DirAng = BSD_Cmath.D2R(180)
        Else
            DirAng = 0
        End If

        ' DrawText draws all labels and is disposed on each normal exit, including the two early
        ' returns.
        DrawText = New BSD_DRAW
        pc = New ObjectIdCollection
        ReDim sec1(2)
        ReDim sec2(2)
        ReDim sec3(2)

        MaxOff = US.GetSettings("AlignmentDB", "SheetExtract", "MaxOff", "10", "<DEFAULT>", "<NA>")
        MaxOffR = US.GetSettings("AlignmentDB", "SheetExtract", "MaxOffR", "10", "<DEFAULT>", "<NA>")

        ' Sta, the sheet's begin station, is the origin every label offset is measured from.
        ' EndSta is used only to find the chord direction ax.
        Sta = CDbl(shtrow("Beg_sta"))
        EndSta = CDbl(shtrow("End_sta"))
        MinW = 1

        '=== Set the station text style
        ' With none chosen (-1) this is GetTextStyle's default style, which the weld styles below fall back on.
        StaStyle = GetTextStyle(StaTxtSty)
        ' When a station style exists, its fields become the working style values (the w
        ' variables). Later rows replace these only when they load their own style.
        If Not IsNothing(StaStyle) Then
            wName = StaStyle.Name
            wLayer = StaStyle.Layer
            wColor = StaStyle.Color
            wW = StaStyle.Width
            wA = StaStyle.Angle
            wH = StaStyle.Height
            wFont = StaStyle.Font
            wjust = StaStyle.Just
            wOffset = StaStyle.Offset
            wChars = StaStyle.Chars
            wWrp = StaStyle.Wrap
            wStyle = StaStyle.Style
            '========================================================================================
            '=== New style for this title level =====================================================
            If wStyle = "" Then wStyle = "desc"
            ' A text style named wName is added and its font is normalised first. A name without a
            ' dot gets .shx, the whole name is lowercased, and a bare .ttf name is placed in the
            ' Windows Fonts folder, so Arial.ttf becomes %windir%\Fonts\arial.ttf.
            acadNewTextStyle = ThisDrawing.TextStyles.Add(wName)
            If InStr(1, wFont, ".") = 0 Then wFont = wFont & ".shx"
            wFont = StrConv(wFont, VbStrConv.Lowercase)
            If wFont.EndsWith(".ttf") Then
                If Not wFont.Contains("\") Then
                    wFont = Environment.GetEnvironmentVariable("windir") & "\Fonts\" & wFont
                End If
            End If
            fileLoc = wFont
            acadNewTextStyle.fontFile = fileLoc

            '========================================================================================
            '=== Make new text style current ========================================================
            Skyline_Globals.ThisDrawing.ActiveTextStyle = acadNewTextStyle
        Else
            TrueJust = AttachmentPoint.BottomLeft
        End If

        ' The justification always comes from wjust through GetAcadTextAlignment, with BottomLeft
        ' as the fallback argument. This replaces the value set in the Else branch.
        TrueJust = BSD_Acad_Utilities.GetAcadTextAlignment(wjust, AttachmentPoint.BottomLeft)

        ' The DOC lookup runs only with AppendDOC on and TopOfPipe above 0. The query matches both
        ' the alignment and that SID, and the loop keeps the last SID returned. That SID goes with
        ' the sheet row to readCurrentDOCData, and row 1 later matches its weld stations against
        ' ProfCurrentShtSta and prints ProfCurrentShtDOC at the same index.
        If AppendDOC Then
            If TopOfPipe > 0 Then
                rstProg = New ADODB.Recordset
                qry = "Select SID from Surface where [AID] = " & CStr(alignID) & " and SID = " & CStr(TopOfPipe)
                If globalDbs.State = ADODB.ObjectStateEnum.adStateClosed Then globalDbs.Open(DwgDB)
                ' A keyset cursor is used because ADO reports RecordCount as -1 for forward-only
                ' cursors, which would make the count test below skip the data.
                rstProg.Open(qry, globalDbs, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockOptimistic, -1)
                If rstProg.RecordCount > 0 Then
                    rstProg.MoveFirst()
                    Do While Not rstProg.EOF
                        answer = CInt(rstProg.Fields(0).Value)
                        rstProg.MoveNext()
                    Loop
                    glbu1.readCurrentDOCData(answer, shtrow)
                Else
                    MsgBox("There is no defined Surface to calculate DOC!", vbInformation, "Weld")
                End If
                rstProg.Close()
            End If
            LineNo = 0
        End If

        ' The style's layer is obtained through Layers.Add and given the style's colour before any
        ' station text is drawn.
        acadLayer = Skyline_Globals.ThisDrawing.Layers.Add(Trim(wLayer))
        SetTextStyleColor(acadLayer, wColor)
        '======================================================================================================
        '===========================  GROUP BEGINS AND GROUP ENDS TICK MARKS  =================================
        '======================================================================================================
        k = BSD_Acad_Utilities.PolarPoint(Pt, 0, (ActiveBorder.BdrDrwL * 0.5 + ActiveBorder.BdrDrwXD) * SF)
        If LeftDir Then
            k = BSD_Acad_Utilities.PolarPoint(k, BSD_Cmath.D2R(180), dist * 0.5)
            If i = 0 Then
                '=== Group beginning text
                k = BSD_Acad_Utilities.PolarPoint(k, 0.0, GroupBeg * 0.5)
            ElseIf i = UBound(shtStas, 2) Then
                '=== Group End text
                k = BSD_Acad_Utilities.PolarPoint(k, BSD_Cmath.D2R(180), GroupEnd * 0.5)
            End If
        Else
            k = BSD_Acad_Utilities.PolarPoint(k, 0.0, dist * 0.5)
            If i = 0 Then
                '=== Group beginning text
                k = BSD_Acad_Utilities.PolarPoint(k, BSD_Cmath.D2R(180), GroupBeg * 0.5)
            ElseIf i = UBound(shtStas, 2) Then
                '=== Group End text
                k = BSD_Acad_Utilities.PolarPoint(k, 0.0, GroupEnd * 0.5)
            End If
        End If
        '=== Match line at the beginning and the end of the band =======================
        m = BSD_Acad_Utilities.PolarPoint(k, BSD_Cmath.D2R(90), ActiveBorder.BdrWeldYD * SF)
        ' m is the band base (BdrWeldYD above k) and StrtPt1 its top (BdrWeldYD + BdrWeldH above
        ' k). EndPt1 and EndPt2 repeat that pair dist further along the band, so the two polylines
        ' are vertical lines closing the band at both ends.
        StrtPt1 = BSD_Acad_Utilities.PolarPoint(k, BSD_Cmath.D2R(90), (ActiveBorder.BdrWeldYD + ActiveBorder.BdrWeldH) * SF)
        If LeftDir Then
            EndPt1 = BSD_Acad_Utilities.PolarPoint(m, 0.0, dist)
            EndPt2 = BSD_Acad_Utilities.PolarPoint(StrtPt1, 0, dist)
        Else
            EndPt1 = BSD_Acad_Utilities.PolarPoint(m, BSD_Cmath.D2R(180), dist)
            EndPt2 = BSD_Acad_Utilities.PolarPoint(StrtPt1, BSD_Cmath.D2R(180), dist)
        End If

        PlineWd = 0
        If wW > 0 Then PlineWd = 0.3 * SF / 2
        If Not BSD_Acad_Utilities.DoesLayerExist(MatchLay) Then BSD_Acad_Utilities.CreateLayer(MatchLay, 0, "Continuous")
        ' AddLightWeightPolyline takes a flat list of x,y pairs, so two vertices need four
        ' coordinates and no z.
        ReDim BotLn(3)
        ReDim TopLn(3)
        BotLn(0) = m(0)
        BotLn(1) = m(1)
        BotLn(2) = StrtPt1(0)
        BotLn(3) = StrtPt1(1)
        pgpLn = Skyline_Globals.ThisDrawing.PaperSpace.AddLightWeightPolyline(BotLn)
        pgpLn.Layer = MatchLay
        ' The xdata ties each match line to this drawing database, alignment and sheet.
        pgpLn.SetXData(xdataType, xdataValue)
        pgpLn.Update()
        TopLn(0) = EndPt1(0)
        TopLn(1) = EndPt1(1)
        TopLn(2) = EndPt2(0)
        TopLn(3) = EndPt2(1)
        pgpLn2 = Skyline_Globals.ThisDrawing.PaperSpace.AddLightWeightPolyline(TopLn)
        pgpLn2.Layer = MatchLay
        pgpLn2.SetXData(xdataType, xdataValue)
        pgpLn2.Update()

        '======================================================================================================
        '===========================  STATION TEXT ============================================================
        '======================================================================================================
        k = BSD_Acad_Utilities.PolarPoint(k, BSD_Cmath.D2R(90), (ActiveBorder.BdrWeldH + ActiveBorder.BdrWeldYD - 4.7 / CDbl(NoLines) * ActiveBorder.BdrWeldH) * SF)
        ' k is first raised to the station row height, 4.7 / NoLines of BdrWeldH below the band
        ' top. EndPoint is k nudged 0.00001 along x, and the distance correction measures c1 from
        ' it and re-places labels at m1 from it.
        EndPoint = BSD_Acad_Utilities.PolarPoint(k, 0.0, 0.00001)

        ' Wtxt holds the previous station as text and starts at the sheet begin. The subtractions
        ' and comparisons with StaEq rely on VB converting these strings to Double at run time.
        Wtxt = CStr(Sta)
        Sta = CDbl(Wtxt)
        StaEq = Wtxt
        ' TxtWd is the room one label needs: the style Offset when positive, otherwise 1.4 times
        ' the text height, plus 10% for angles under 80 degrees. A height of 0.1 at angle 0 with
        ' SF 1 gives 0.154.
        If wOffset > 0 Then
            TxtWd = wOffset * SF
        Else
            TxtWd = (wH * 1.4) * SF
            If wA < 80 Then TxtWd = TxtWd * 1.1
        End If
        ' m1 restarts at zero for each row and accumulates that row's projected distance from the
        ' sheet begin.
        m1 = 0

        '==================================================================================================================================
        '=============== GET STATION AND DOC'S ALONG MATCHLINE CURVE END POINTS ===========================================================
        If GroupStaType = 0 Then
            retParam = glbu1.calc_ptFromHSta(Sta, CDbl(StaPrec))
        Else
            retParam = glbu1.calc_ptFromSSta(Sta, CDbl(StaPrec))
        End If
        sec1(0) = ptCalcX
        sec1(1) = ptCalcY
        sec1(2) = ptCalcZ

        If GroupStaType = 0 Then
            retParam = glbu1.calc_ptFromHSta(EndSta, 10)
        Else
            retParam = glbu1.calc_ptFromSSta(EndSta, 10)
        End If
        sec2(0) = ptCalcX
        sec2(1) = ptCalcY
        sec2(2) = ptCalcZ
        ' ax is the direction of the chord from the sheet's begin point to its end point, and each
        ' label's step direction is compared with it. MaxDist is the scaled drawing-area length.
        ax = BSD_Acad_Utilities.AngleFromXAxis(sec1, sec2)
        MaxDist = ActiveBorder.BdrDrwL * SF

        ' readWeldData gets the table, the column, the hyperlink flag and column, and the sheet's
        ' begin and end stations and equation stations. A result of 0 is reported as missing data.
        ' Otherwise the loop reads WeldStasLst for positions and WeldEqStasLst for printed
        ' stations at the same index.
        retParam = glbu1.readWeldData(SCTable, QBand1Col, HLinkQ1, HypCol1, CDbl(shtrow("Beg_sta")), CDbl(shtrow("End_sta")), CDbl(shtrow("Beg_staEQ")), CDbl(shtrow("End_staEQ")))

        If retParam = 0 Then
            MsgBox("There is no data in " & QBand1Col & " in table " & SCTable & ". Please select another column with data!", vbInformation, "Weld Band")
        Else
            ' UBound of an empty list is -1, so the loop then draws nothing.
            LastIdx = UBound(WeldEqStasLst)
            Count = UBound(WeldEqStasLst) + 1
            ' The row counts as crowded when Count labels at TxtWd exceed the drawing length less
            ' 51% of the margin outside the band. Then TxtWd shrinks to MaxDist / Count and the
            ' start moves to the drawing area's edge. With MaxDist 30, dist 24, TxtWd 0.154 and
            ' Count 200: 30.8 > 26.94, so TxtWd becomes 0.15, or 0.165 after the angle rule.
            If Count * TxtWd > MaxDist - (MaxDist - dist) * 0.51 Then
                TxtWd = MaxDist / Count
                ' TxtWd was just set to MaxDist / Count, so WdBuff comes out as zero up to
                ' rounding, and the clamp keeps it from going negative.
                WdBuff = TxtWd * Count - MaxDist
                If wA < 80 Then TxtWd = TxtWd * 1.1
                If WdBuff < 0 Then WdBuff = 0
                ' Adding dist / 2 and then moving left by (BdrDrwL - WdBuff) / 2 * SF puts a
                ' LeftDir row at the drawing area's left edge. From the start Pt.x + 5 with dist
                ' 24 and BdrDrwL 30, x becomes Pt.x + 17 - 15 = Pt.x + 2, which is BdrDrwXD.
                If ActiveBorder.BdrDrwL * 0.5 > WdBuff Then
                    k(0) = k(0) + dist * 0.5
                    k = BSD_Acad_Utilities.PolarPoint(k, BSD_Cmath.D2R(180), (ActiveBorder.BdrDrwL - WdBuff) * 0.5 * SF)
                Else
                    k(0) = k(0) + dist * 0.5
                    k = BSD_Acad_Utilities.PolarPoint(k, BSD_Cmath.D2R(180), ActiveBorder.BdrDrwL * 0.5 * SF)
                End If
            End If

            ' MinSpac counts the labels placed so that the right-to-left spacing check can skip
            ' the first one. n1 and LastPt begin at the row start.
            MinSpac = 0
            n1 = BSD_Acad_Utilities.PolarPoint(k, 0.0, 0.0)
            LastPt = BSD_Acad_Utilities.PolarPoint(k, 0.0, 0.0)

            ' The ByRef parameter i serves as the loop index here and in every later row. That is
            ' why the rows below read the sheet index from xdataValue(3) rather than from i.
            For i = 0 To LastIdx
                MinSpac = MinSpac + 1
                StaEq = CStr(WeldStasLst(i))
                '=== Increment the tick mark position ==========================================================================
                If bViewportScale Then
                    ' Station offset from the sheet begin: with Sta 1000, a weld at 1250 and Scale
                    ' 50 it is 5 paper units. With viewport scaling the 250 is used as is.
                    MLSta2 = StaEq - Sta
                Else
                    MLSta2 = (StaEq - Sta) / CDbl(shtrow("Scale"))
                End If
                ' A LeftDir label sits one scaled text height past its offset to the right; a
                ' right-to-left label sits at its offset to the left.
                If LeftDir Then
                    n1 = BSD_Acad_Utilities.PolarPoint(k, 0.0, MLSta2 + (wH * SF))
                Else
                    n1 = BSD_Acad_Utilities.PolarPoint(k, BSD_Cmath.D2R(180), MLSta2)
                End If
                ' A label closer than one text height to the previous one is pushed 1.5 text
                ' heights past it. With wH 0.1, SF 1, LastPt.x 5 and n1.x 5.05, Adj is 0.05 and
                ' n1.x becomes 5.15. The right-to-left check skips the first label because LastPt
                ' is still the row start.
                If LeftDir Then
                    If n1(0) < LastPt(0) + (wH * SF) Then
                        Adj = (LastPt(0) + (wH * SF)) - n1(0)
                        n1(0) = n1(0) + wH * SF * 0.5 + Adj
                    End If
                Else
                    If n1(0) > LastPt(0) - (wH * SF) And MinSpac <> 1 Then
                        Adj = n1(0) - (LastPt(0) - (wH * SF))
                        n1(0) = n1(0) - (wH * SF * 0.5) - Adj
                    End If
                End If
                '=== Read the sheet area to see if the new tick mark is in the sheet
                sec2(0) = n1(0)
                ' sec2 takes the label point, so dx is the direction from the previous point in
                ' sec1. For the first label, sec1 is still the alignment point of the sheet begin.
                sec2(1) = n1(1)
                sec2(2) = n1(2)
                dx = BSD_Acad_Utilities.AngleFromXAxis(sec1, sec2)
                delt = BSD_Cmath.CalcDelta(ax, dx, False)
                ' c1 is the label's horizontal distance from EndPoint plus one text width, the
                ' threshold the projected run must pass.
                c1 = Math.Abs(n1(0) - EndPoint(0)) + TxtWd
                If bViewportScale Then
                    ' m1 adds each station step, scaled and multiplied by cos(delt), so it tracks
                    ' the run from the row start projected through the angle CalcDelta returns.
                    m1 = (StaEq - Wtxt) * Math.Cos(delt) + m1
                Else
                    m1 = (StaEq - Wtxt) / CDbl(shtrow("Scale")) * Math.Cos(delt) + m1
                End If

                ' delm is the smallest station step that allows the correction: 0.00254 for
                ' ProjUnits 1 or 4 and 0.01 otherwise, both times SF.
                If ProjUnits = 1 Or ProjUnits = 4 Then
                    delm = 0.00254
                Else
                    delm = 0.01
                End If

                '===============================================================================================================
                '=== Draw the new tick mark
                If StaEq > Wtxt + delm * SF Then
                    ' A label jumps to m1 from EndPoint only if its station exceeds the previous
                    ' one by more than delm * SF and m1 passes c1. For a label 3 from EndPoint
                    ' with TxtWd 0.154, c1 is 3.154: an m1 of 3.5 moves it to 3.5, while 3.1
                    ' leaves it in place.
                    If m1 > c1 Then
                        If LeftDir Then
                            n1 = BSD_Acad_Utilities.PolarPoint(EndPoint, 0, m1)
                        Else
                            n1 = BSD_Acad_Utilities.PolarPoint(EndPoint, BSD_Cmath.D2R(180), m1)
                        End If
                    End If
                End If
                ' The printed text is the equation station from WeldEqStasLst in the station mask,
                ' while the position comes from WeldStasLst.
                StaTxt = Format(WeldEqStasLst(i), StaStr)
                ' Each label goes into the active layout with the current text style, scaled
                ' height, style angle in radians and width, on the style layer with the shared
                ' xdata. The station row passes no hyperlink.
                TxtExt = DrawText.DrawStationText(Skyline_Globals.ThisDrawing.ActiveLayout.Name, n1, Skyline_Globals.ThisDrawing.ActiveTextStyle.Name, _
                                                  StaTxt, wH * SF, BSD_Cmath.D2R(wA), wW, wLayer, xdataType, xdataValue, pc, TrueJust, StaStyle.Oblique, "")
                ' LastPt keeps the drawn point, including any correction, while sec1 takes sec2,
                ' the point as it stood before the m1 correction.
                LastPt = n1
                '=== Store the last point to this last point array =====================================================
                sec1(0) = sec2(0)
                sec1(1) = sec2(1)
                sec1(2) = sec2(2)

                Wtxt = StaEq
            Next i

            '=== Set the new text style
            If WeldTxtSty1 > 0 Then Weld1Style = GetTextStyle(WeldTxtSty1)
            ' Row 1's style, when loaded, replaces the working values and becomes the active text
            ' style. Its font file is used as stored, without the .shx and Fonts-folder handling
            ' the station style got.
            If Not IsNothing(Weld1Style) Then
                wName = Weld1Style.Name
                wLayer = Weld1Style.Layer
                wColor = Weld1Style.Color
                wW = Weld1Style.Width
                wA = Weld1Style.Angle
                wH = Weld1Style.Height
                wFont = Weld1Style.Font
                wjust = Weld1Style.Just
                wOffset = Weld1Style.Offset
                wChars = Weld1Style.Chars
                wWrp = Weld1Style.Wrap
                wStyle = Weld1Style.Style
                '========================================================================================
                '=== New style for this title level =====================================================
                If wStyle = "" Then wStyle = "desc"
                acadNewTextStyle = ThisDrawing.TextStyles.Add(wName)
                fileLoc = wFont
                acadNewTextStyle.fontFile = fileLoc

                '========================================================================================
                '=== Make new text style current ========================================================
                Skyline_Globals.ThisDrawing.ActiveTextStyle = acadNewTextStyle
            Else
                TrueJust = AttachmentPoint.BottomLeft
            End If

            ' As before, the justification comes from wjust, and the row's layer is obtained and
            ' coloured before any text is drawn.
            TrueJust = BSD_Acad_Utilities.GetAcadTextAlignment(wjust, AttachmentPoint.BottomLeft)
            acadLayer = Skyline_Globals.ThisDrawing.Layers.Add(Trim(wLayer))
            SetTextStyleColor(acadLayer, wColor)

            ' Row 1's start is built like the station row's, but the group test uses
            ' xdataValue(3), since i now holds the station loop's counter.
            l = BSD_Acad_Utilities.PolarPoint(Pt, 0, (ActiveBorder.BdrDrwL * 0.5 + ActiveBorder.BdrDrwXD) * SF)
            If LeftDir Then
                l = BSD_Acad_Utilities.PolarPoint(l, BSD_Cmath.D2R(180), dist * 0.5)
                If CInt(xdataValue(3)) = 0 Then
                    '=== Group beginning text
                    l = BSD_Acad_Utilities.PolarPoint(l, 0.0, GroupBeg * 0.5)
                ElseIf CInt(xdataValue(3)) = UBound(shtStas, 2) Then
                    '=== Group End text
                    l = BSD_Acad_Utilities.PolarPoint(l, BSD_Cmath.D2R(180), GroupEnd * 0.5)
                End If
            Else
                l = BSD_Acad_Utilities.PolarPoint(l, 0.0, dist * 0.5)
                If CInt(xdataValue(3)) = 0 Then
                    '=== Group beginning text
                    l = BSD_Acad_Utilities.PolarPoint(l, BSD_Cmath.D2R(180), GroupBeg * 0.5)
                ElseIf CInt(xdataValue(3)) = UBound(shtStas, 2) Then
                    '=== Group End text
                    l = BSD_Acad_Utilities.PolarPoint(l, 0.0, GroupEnd * 0.5)
                End If
            End If

            ' Row 1 sits BandPrec1 / NoLines of BdrWeldH below the band top, which is 0.3 of
            ' BdrWeldH above the base with the defaults.
            l = BSD_Acad_Utilities.PolarPoint(l, BSD_Cmath.D2R(90), (ActiveBorder.BdrWeldH + ActiveBorder.BdrWeldYD - BandPrec1 / CDbl(NoLines) * ActiveBorder.BdrWeldH) * SF)
            EndPoint = BSD_Acad_Utilities.PolarPoint(l, 0.0, 0.00001)
            ' Each row restarts Wtxt, m1 and TxtWd from the sheet begin and its own style, and
            ' recomputes sec1, sec2 and ax the same way, so no placement state carries over
            ' between rows.
            Wtxt = CStr(Sta)
            Sta = CDbl(Wtxt)
            StaEq = Wtxt
            If wOffset > 0 Then
                TxtWd = wOffset * SF
            Else
                TxtWd = (wH * 1.4) * SF
                If wA < 80 Then TxtWd = TxtWd * 1.1
            End If
            m1 = 0

            '==================================================================================================================================
            '====================== GET STATION AND DOC'S ALONG MATCHLINE CURVE END POINTS ====================================================
            If GroupStaType = 0 Then
                retParam = glbu1.calc_ptFromHSta(Sta, CDbl(StaPrec))
            Else
                retParam = glbu1.calc_ptFromSSta(Sta, CDbl(StaPrec))
            End If
            sec1(0) = ptCalcX
            sec1(1) = ptCalcY
            sec1(2) = ptCalcZ

            If GroupStaType = 0 Then
                retParam = glbu1.calc_ptFromHSta(EndSta, 10)
            Else
                retParam = glbu1.calc_ptFromSSta(EndSta, 10)
            End If
            sec2(0) = ptCalcX
            sec2(1) = ptCalcY
            sec2(2) = ptCalcZ
            ax = BSD_Acad_Utilities.AngleFromXAxis(sec1, sec2)
            MaxDist = ActiveBorder.BdrDrwL * SF

            ' Column 1 is read again so the shared lists hold row 1's data, with WeldData aligned
            ' by index to WeldStasLst.
            retParam = glbu1.readWeldData(SCTable, QBand1Col, HLinkQ1, HypCol1, CDbl(shtrow("Beg_sta")), CDbl(shtrow("End_sta")), CDbl(shtrow("Beg_staEQ")), CDbl(shtrow("End_staEQ")))

            If retParam = 0 Then
                MsgBox("There is no data in " & QBand1Col & " in table " & SCTable & ". Please select another column with data!", vbInformation, "Weld Band")
            Else
                ' The loop runs over WeldStasLst while the crowding count uses WeldEqStasLst.
                LastIdx = UBound(WeldStasLst)
                Count = UBound(WeldEqStasLst) + 1
                If Count * TxtWd > MaxDist - (MaxDist - dist) * 0.51 Then
                    TxtWd = MaxDist / Count
                    WdBuff = TxtWd * Count - MaxDist
                    If wA < 80 Then TxtWd = TxtWd * 1.1
                    If WdBuff < 0 Then WdBuff = 0
                    If ActiveBorder.BdrDrwL * 0.5 > WdBuff Then
                        l(0) = l(0) + dist * 0.5
                        l = BSD_Acad_Utilities.PolarPoint(l, BSD_Cmath.D2R(180), (ActiveBorder.BdrDrwL - WdBuff) * 0.5 * SF)
                    Else
                        l(0) = l(0) + dist * 0.5
                        l = BSD_Acad_Utilities.PolarPoint(l, BSD_Cmath.D2R(180), ActiveBorder.BdrDrwL * 0.5 * SF)
                    End If
                End If

                MinSpac = 0
                LastPt = BSD_Acad_Utilities.PolarPoint(l, 0.0, 0.0)
                n2 = BSD_Acad_Utilities.PolarPoint(l, 0.0, 0.0)

                ' Placement repeats the station row's steps: offset by station, a spacing push
                ' from LastPt, and the projected-distance correction from EndPoint.
                For i = 0 To LastIdx
                    '=== Calculate Right distance tick mark increment
                    MinSpac = MinSpac + 1
                    StaEq = CStr(WeldStasLst(i))
                    If bViewportScale Then
                        MLSta2 = StaEq - Sta
                    Else
                        MLSta2 = (StaEq - Sta) / CDbl(shtrow("Scale"))
                    End If
                    If LeftDir Then
                        n2 = BSD_Acad_Utilities.PolarPoint(l, 0.0, MLSta2 + (wH * SF))
                    Else
                        n2 = BSD_Acad_Utilities.PolarPoint(l, BSD_Cmath.D2R(180), MLSta2)
                    End If
                    If LeftDir Then
                        If n2(0) < LastPt(0) + (wH * SF) Then
                            Adj = (LastPt(0) + (wH * SF)) - n2(0)
                            n2(0) = n2(0) + wH * SF * 0.5 + Adj
                        End If
                    Else
                        If n2(0) > LastPt(0) - (wH * SF) And MinSpac <> 1 Then
                            Adj = n2(0) - (LastPt(0) - (wH * SF))
                            n2(0) = n2(0) - (wH * SF * 0.5) - Adj
                        End If
                    End If
                    '=== Read the sheet area to see if the new tick mark is in the sheet
                    sec2(0) = n2(0)
                    sec2(1) = n2(1)
                    sec2(2) = n2(2)
                    dx = BSD_Acad_Utilities.AngleFromXAxis(sec1, sec2)
                    delt = BSD_Cmath.CalcDelta(ax, dx, False)
                    c1 = Math.Abs(n2(0) - EndPoint(0)) + TxtWd
                    If bViewportScale Then
                        m1 = (StaEq - Wtxt) * Math.Cos(delt) + m1
                    Else
                        m1 = (StaEq - Wtxt) / CDbl(shtrow("Scale")) * Math.Cos(delt) + m1
                    End If

                    If ProjUnits = 1 Or ProjUnits = 4 Then
                        delm = 0.00254
                    Else
                        delm = 0.01
                    End If

                    '===============================================================================================================
                    '=== Draw the new tick mark
                    If StaEq > Wtxt + delm * SF Then
                        If m1 > c1 Then
                            If LeftDir Then
                                n2 = BSD_Acad_Utilities.PolarPoint(EndPoint, 0, m1)
                            Else
                                n2 = BSD_Acad_Utilities.PolarPoint(EndPoint, BSD_Cmath.D2R(180), m1)
                            End If
                        End If
                    End If
                    ' Each row 1 label is Prefix1, the column value and Suffix1.
                    gText = Prefix1 & WeldData(i).ToString & Suffix1
                    ' The DOC is appended only on an exact Double match between the weld station
                    ' and a DOC station, and the first match ends the search. With DOCStr ##0.00
                    ' and a DOC of 4.567, the label 12 becomes 12 (4.57').
                    If AppendDOC Then
                        For bpCnt = 0 To ProfCurrentShtSta.Count() - 1
                            If WeldStasLst(i) = ProfCurrentShtSta(bpCnt) Then
                                gText = gText & " (" & Format(ProfCurrentShtDOC(bpCnt), DOCStr) & "')"
                                Exit For
                            End If
                        Next
                    End If
                    HypTxt = WeldHyperlinkData(i)
                    ' Row 1 passes the entry's hyperlink text. Its oblique angle comes from
                    ' Weld1Style, or from StaStyle when no row 1 style was loaded.
                    TxtExt = DrawText.DrawStationText(Skyline_Globals.ThisDrawing.ActiveLayout.Name, n2, Skyline_Globals.ThisDrawing.ActiveTextStyle.Name, _
                                                      gText, wH * SF, BSD_Cmath.D2R(wA), wW, wLayer, xdataType, xdataValue, pc, TrueJust, If(Weld1Style, StaStyle).Oblique, HypTxt)
                    LastPt = n2
                    '=== Store the last point to this last point array =====================================================
                    sec1(0) = sec2(0)
                    sec1(1) = sec2(1)
                    sec1(2) = sec2(2)

                    Wtxt = StaEq
                Next i

                '=== Set the new text style
                If AppendHeatNo Then
                    ' Row 2 takes the heat style when AppendHeatNo is on and the row 2 weld style
                    ' otherwise. Its width and font go into bW and bFont, and bW stays 0 unless a
                    ' row 2 or row 3 style loads, since rows 2 and 3 pass bW as the width.
                    If HeatTxtSty > 0 Then Weld2Style = GetTextStyle(HeatTxtSty)
                Else
                    If WeldTxtSty2 > 0 Then Weld2Style = GetTextStyle(WeldTxtSty2)
                End If
                If Not IsNothing(Weld2Style) Then
                    wName = Weld2Style.Name
                    wLayer = Weld2Style.Layer
                    wColor = Weld2Style.Color
                    bW = Weld2Style.Width
                    wA = Weld2Style.Angle
                    wH = Weld2Style.Height
                    bFont = Weld2Style.Font
                    wjust = Weld2Style.Just
                    wOffset = Weld2Style.Offset
                    wChars = Weld2Style.Chars
                    wWrp = Weld2Style.Wrap
                    wStyle = Weld2Style.Style
                    '========================================================================================
                    '=== New style for this title level =====================================================
                    If wStyle = "" Then wStyle = "desc"
                    acadNewTextStyle = ThisDrawing.TextStyles.Add(wName)
                    fileLoc = bFont
                    acadNewTextStyle.fontFile = fileLoc

                    '=== Make new text style current ========================================================
                    Skyline_Globals.ThisDrawing.ActiveTextStyle = acadNewTextStyle
                Else
                    TrueJust = AttachmentPoint.BottomLeft
                End If

                TrueJust = BSD_Acad_Utilities.GetAcadTextAlignment(wjust, AttachmentPoint.BottomLeft)
                acadLayer = Skyline_Globals.ThisDrawing.Layers.Add(Trim(wLayer))
                SetTextStyleColor(acadLayer, wColor)

                ' Row 2's start follows the same centre, half-band and group-offset steps, using
                ' the sheet index from xdataValue(3).
                n = BSD_Acad_Utilities.PolarPoint(Pt, 0, (ActiveBorder.BdrDrwL * 0.5 + ActiveBorder.BdrDrwXD) * SF)
                If LeftDir Then
                    n = BSD_Acad_Utilities.PolarPoint(n, BSD_Cmath.D2R(180), dist * 0.5)
                    If CInt(xdataValue(3)) = 0 Then
                        '=== Group beginning text
                        n = BSD_Acad_Utilities.PolarPoint(n, 0.0, GroupBeg * 0.5)
                    ElseIf CInt(xdataValue(3)) = UBound(shtStas, 2) Then
                        '=== Group End text
                        n = BSD_Acad_Utilities.PolarPoint(n, BSD_Cmath.D2R(180), GroupEnd * 0.5)
                    End If
                Else
                    n = BSD_Acad_Utilities.PolarPoint(n, 0.0, dist * 0.5)
                    If CInt(xdataValue(3)) = 0 Then
                        '=== Group beginning text
                        n = BSD_Acad_Utilities.PolarPoint(n, BSD_Cmath.D2R(180), GroupBeg * 0.5)
                    ElseIf CInt(xdataValue(3)) = UBound(shtStas, 2) Then
                        '=== Group End text
                        n = BSD_Acad_Utilities.PolarPoint(n, 0.0, GroupEnd * 0.5)
                    End If
                End If

                If AppendDOC Then
                    ' Row 2 sits BandPrec2 / NoLines of BdrWeldH below the band top, which is
                    ' halfway up the band with the defaults.
                    n = BSD_Acad_Utilities.PolarPoint(n, BSD_Cmath.D2R(90), (ActiveBorder.BdrWeldH + ActiveBorder.BdrWeldYD - BandPrec2 / CDbl(NoLines) * ActiveBorder.BdrWeldH) * SF)
                Else
                    n = BSD_Acad_Utilities.PolarPoint(n, BSD_Cmath.D2R(90), (ActiveBorder.BdrWeldH + ActiveBorder.BdrWeldYD - BandPrec2 / CDbl(NoLines) * ActiveBorder.BdrWeldH) * SF)
                End If
                EndPoint = BSD_Acad_Utilities.PolarPoint(n, 0.0, 0.00001)
                Wtxt = CStr(Sta)
                Sta = CDbl(Wtxt)
                StaEq = Wtxt
                If wOffset > 0 Then
                    TxtWd = wOffset * SF
                Else
                    TxtWd = (wH * 1.4) * SF
                    If wA < 80 Then TxtWd = TxtWd * 1.1
                End If
                m1 = 0

                '==================================================================================================================================
                '=============== GET STATION AND DOC'S ALONG MATCHLINE CURVE END POINTS ===========================================================
                If GroupStaType = 0 Then
                    retParam = glbu1.calc_ptFromHSta(Sta, CDbl(StaPrec))
                Else
                    retParam = glbu1.calc_ptFromSSta(Sta, CDbl(StaPrec))
                End If
                sec1(0) = ptCalcX
                sec1(1) = ptCalcY
                sec1(2) = ptCalcZ

                If GroupStaType = 0 Then
                    retParam = glbu1.calc_ptFromHSta(EndSta, 10)
                Else
                    retParam = glbu1.calc_ptFromSSta(EndSta, 10)
                End If
                sec2(0) = ptCalcX
                sec2(1) = ptCalcY
                sec2(2) = ptCalcZ
                ax = BSD_Acad_Utilities.AngleFromXAxis(sec1, sec2)
                MaxDist = ActiveBorder.BdrDrwL * SF

                ' A failed read of column 2 shows a message and skips rows 2 and 3, ending at the
                ' Dispose below.
                retParam = glbu1.readWeldData(SCTable, QBand2Col, HLinkQ2, HypCol2, CDbl(shtrow("Beg_sta")), CDbl(shtrow("End_sta")), CDbl(shtrow("Beg_staEQ")), CDbl(shtrow("End_staEQ")))
                If retParam = 0 Then
                    MsgBox("There is not enough data in " & QBand2Col & " in table " & SCTable & ". Please check selections!", vbInformation, "Weld Band")
                Else
                    LastIdx = UBound(WeldStasLst)
                    ' With AppendHeatNo, column 2's values are copied into shtWeldDataS before
                    ' column 3 is read into WeldData. Each label pairs the two at the same index
                    ' over column 2's LastIdx. A failed column 3 read ends the function after
                    ' disposing DrawText.
                    If AppendHeatNo Then
                        ReDim shtWeldDataS(LastIdx)
                        For k2 = 0 To LastIdx
                            shtWeldDataS(k2) = WeldData(k2)
                        Next
                        retParam = glbu1.readWeldData(SCTable, QBand3Col, HLinkQ3, HypCol3, CDbl(shtrow("Beg_sta")), CDbl(shtrow("End_sta")), CDbl(shtrow("Beg_staEQ")), CDbl(shtrow("End_staEQ")))
                        If retParam = 0 Then
                            MsgBox("There is not enough data in " & QBand3Col & " in table " & SCTable & ". Please check selections!", vbInformation, "Weld Band")
                            DrawText.Dispose()
                            Exit Function
                        End If
                    End If

                    Count = UBound(WeldEqStasLst) + 1
                    If Count * TxtWd > MaxDist - (MaxDist - dist) * 0.51 Then
                        TxtWd = MaxDist / Count
                        WdBuff = TxtWd * Count - MaxDist
                        If wA < 80 Then TxtWd = TxtWd * 1.1
                        If WdBuff < 0 Then WdBuff = 0
                        If ActiveBorder.BdrDrwL * 0.5 > WdBuff Then
                            n(0) = n(0) + dist * 0.5
                            n = BSD_Acad_Utilities.PolarPoint(n, BSD_Cmath.D2R(180), (ActiveBorder.BdrDrwL - WdBuff) * 0.5 * SF)
                        Else
                            n(0) = n(0) + dist * 0.5
                            n = BSD_Acad_Utilities.PolarPoint(n, BSD_Cmath.D2R(180), ActiveBorder.BdrDrwL * 0.5 * SF)
                        End If
                    End If

                    MinSpac = 0
                    n3 = BSD_Acad_Utilities.PolarPoint(n, 0.0, 0.0)
                    LastPt = BSD_Acad_Utilities.PolarPoint(n, 0.0, 0.0)

                    ' Row 2 places labels between welds rather than on them, measured from n.
                    For i = 0 To LastIdx
                        '=== Calculate Right distance tick mark increment
                        MinSpac = MinSpac + 1
                        JointTxt = Nothing
                        StaEq = CStr(WeldStasLst(i))

                        ' HalfSpc is the scaled gap to the next weld, and the label sits halfway
                        ' across it. Welds at 1250 and 1290 with Scale 50 give HalfSpc 0.8, so the
                        ' label sits 0.4 past the weld. The last weld has no neighbour, so HalfSpc
                        ' is 0, the label moves one text height further instead, and StaEq2 keeps
                        ' the previous iteration's value.
                        If i = LastIdx Then
                            HalfSpc = 0
                        Else
                            StaEq2 = CStr(WeldStasLst(i + 1))
                            If bViewportScale Then
                                HalfSpc = StaEq2 - StaEq
                            Else
                                HalfSpc = (StaEq2 - StaEq) / CDbl(shtrow("Scale"))
                            End If
                        End If
                        If bViewportScale Then
                            MLSta2 = StaEq - Sta
                        Else
                            MLSta2 = (StaEq - Sta) / CDbl(shtrow("Scale"))
                        End If

                        If LeftDir Then
                            n3 = BSD_Acad_Utilities.PolarPoint(n, 0.0, MLSta2 + HalfSpc * 0.5 + wH * SF)
                            If i = LastIdx Then
                                n3 = BSD_Acad_Utilities.PolarPoint(n3, 0.0, wH * SF)
                            End If
                        Else
                            n3 = BSD_Acad_Utilities.PolarPoint(n, BSD_Cmath.D2R(180), MLSta2 + HalfSpc * 0.5)
                            If i = LastIdx Then
                                n3 = BSD_Acad_Utilities.PolarPoint(n3, BSD_Cmath.D2R(180), wH * SF)
                            End If
                        End If
                        If LeftDir Then
                            If n3(0) < LastPt(0) + (wH * SF) Then
                                Adj = (LastPt(0) + (wH * SF)) - n3(0)
                                n3(0) = n3(0) + wH * SF * 0.5 + Adj
                            End If
                        Else
                            If n3(0) > LastPt(0) - (wH * SF) And MinSpac <> 1 Then
                                Adj = n3(0) - (LastPt(0) - (wH * SF))
                                n3(0) = n3(0) - (wH * SF * 0.5) - Adj
                            End If
                        End If
                        '=== Read the sheet area to see if the new tick mark is in the sheet
                        sec2(0) = n3(0)
                        sec2(1) = n3(1)
                        sec2(2) = n3(2)
                        dx = BSD_Acad_Utilities.AngleFromXAxis(sec1, sec2)
                        delt = BSD_Cmath.CalcDelta(ax, dx, False)
                        c1 = Math.Abs(n3(0) - EndPoint(0)) + TxtWd
                        If bViewportScale Then
                            ' m1 advances by half the span from the previous weld to the next,
                            ' scaled and projected, to match the midpoint placement. Wtxt 1200 and
                            ' StaEq2 1290 with Scale 50 add 0.9 times cos(delt).
                            m1 = (StaEq2 - Wtxt) / 2 * Math.Cos(delt) + m1
                        Else
                            m1 = (StaEq2 - Wtxt) / 2 / CDbl(shtrow("Scale")) * Math.Cos(delt) + m1
                        End If

                        ' Rows 2 and 3 use 0.0005 instead of 0.00254 as the minimum step for
                        ' ProjUnits 1 or 4.
                        If ProjUnits = 1 Or ProjUnits = 4 Then
                            delm = 0.0005
                        Else
                            delm = 0.01
                        End If

                        '===============================================================================================================
                        '=== Draw the new tick mark
                        If StaEq > Wtxt + delm * SF Then
                            If m1 > c1 Then
                                If LeftDir Then
                                    n3 = BSD_Acad_Utilities.PolarPoint(EndPoint, 0, m1)
                                Else
                                    n3 = BSD_Acad_Utilities.PolarPoint(EndPoint, BSD_Cmath.D2R(180), m1)
                                End If
                            End If
                        End If

                        ' With AppendHeatNo, the label is the column 2 value, a space and the
                        ' column 3 value, drawn only when both are non-empty; otherwise only
                        ' column 2 is needed. A skipped entry still updates LastPt, sec1 and Wtxt,
                        ' so spacing continues from its point.
                        If AppendHeatNo Then
                            If Not IsNothing(shtWeldDataS(i)) And Not IsNothing(WeldData(i)) Then
                                If shtWeldDataS(i) <> "" And WeldData(i) <> "" Then
                                    JointTxt = shtWeldDataS(i).ToString & " " & WeldData(i).ToString
                                End If
                            End If
                        ElseIf Not IsNothing(WeldData(i)) And WeldData(i) <> "" Then
                            JointTxt = WeldData(i).ToString
                        End If

                        If Not IsNothing(JointTxt) Then
                            JointTxt = Prefix2 & JointTxt & Suffix2
                            HypTxt = WeldHyperlinkData(i)
                            ' Row 2 draws with width bW. Its oblique falls back from Weld2Style to
                            ' Weld1Style to StaStyle, taking the first one that was loaded.
                            TxtExt = DrawText.DrawStationText(Skyline_Globals.ThisDrawing.ActiveLayout.Name, n3, Skyline_Globals.ThisDrawing.ActiveTextStyle.Name, _
                                                              JointTxt, wH * SF, BSD_Cmath.D2R(wA), bW, wLayer, xdataType, xdataValue, pc, TrueJust, If(Weld2Style, If(Weld1Style, StaStyle)).Oblique, HypTxt)
                        End If
                        LastPt = n3
                        '=== Store the last point to this last point array =====================================================
                        sec1(0) = sec2(0)
                        sec1(1) = sec2(1)
                        sec1(2) = sec2(2)

                        Wtxt = StaEq
                    Next i

                    ' Row 3 prints column 3 on its own and is drawn only with AppendHeatNo off,
                    ' since otherwise that column already appears in row 2.
                    If Not AppendHeatNo Then
                        ' Row 3's style follows the same rules as row 2's: it is loaded only for a
                        ' number above 0, with its width in bW and its font in bFont.
                        If WeldTxtSty3 > 0 Then Weld3Style = GetTextStyle(WeldTxtSty3)
                        If Not IsNothing(Weld3Style) Then
                            wName = Weld3Style.Name
                            wLayer = Weld3Style.Layer
                            wColor = Weld3Style.Color
                            bW = Weld3Style.Width
                            wA = Weld3Style.Angle
                            wH = Weld3Style.Height
                            bFont = Weld3Style.Font
                            wjust = Weld3Style.Just
                            wOffset = Weld3Style.Offset
                            wChars = Weld3Style.Chars
                            wWrp = Weld3Style.Wrap
                            wStyle = Weld3Style.Style
                            '========================================================================================
                            '=== New style for this title level =====================================================
                            If wStyle = "" Then wStyle = "desc"
                            acadNewTextStyle = ThisDrawing.TextStyles.Add(wName)
                            fileLoc = bFont
                            acadNewTextStyle.fontFile = fileLoc

                            '=== Make new text style current ========================================================
                            Skyline_Globals.ThisDrawing.ActiveTextStyle = acadNewTextStyle
                        Else
                            TrueJust = AttachmentPoint.BottomLeft
                        End If

                        TrueJust = BSD_Acad_Utilities.GetAcadTextAlignment(wjust, AttachmentPoint.BottomLeft)
                        acadLayer = Skyline_Globals.ThisDrawing.Layers.Add(Trim(wLayer))
                        SetTextStyleColor(acadLayer, wColor)

                        '======================================================================================================
                        '===========================  DISTANCE TICK MARKS AND TEXT ============================================
                        '======================================================================================================
                        o = BSD_Acad_Utilities.PolarPoint(Pt, 0, (ActiveBorder.BdrDrwL * 0.5 + ActiveBorder.BdrDrwXD) * SF)
                        If LeftDir Then
                            o = BSD_Acad_Utilities.PolarPoint(o, BSD_Cmath.D2R(180), dist * 0.5)
                            If CInt(xdataValue(3)) = 0 Then
                                '=== Group beginning text
                                o = BSD_Acad_Utilities.PolarPoint(o, 0.0, GroupBeg * 0.5)
                            ElseIf CInt(xdataValue(3)) = UBound(shtStas, 2) Then
                                '=== Group End text
                                o = BSD_Acad_Utilities.PolarPoint(o, BSD_Cmath.D2R(180), GroupEnd * 0.5)
                            End If
                        Else
                            o = BSD_Acad_Utilities.PolarPoint(o, 0.0, dist * 0.5)
                            If CInt(xdataValue(3)) = 0 Then
                                '=== Group beginning text
                                o = BSD_Acad_Utilities.PolarPoint(o, BSD_Cmath.D2R(180), GroupBeg * 0.5)
                            ElseIf CInt(xdataValue(3)) = UBound(shtStas, 2) Then
                                '=== Group End text
                                o = BSD_Acad_Utilities.PolarPoint(o, 0.0, GroupEnd * 0.5)
                            End If
                        End If

                        ' Row 3 sits BandPrec3 / NoLines of BdrWeldH below the band top, which is
                        ' 0.7 of BdrWeldH above the base with the defaults.
                        o = BSD_Acad_Utilities.PolarPoint(o, BSD_Cmath.D2R(90), (ActiveBorder.BdrWeldH + ActiveBorder.BdrWeldYD - BandPrec3 / NoLines * ActiveBorder.BdrWeldH) * SF)
                        EndPoint = BSD_Acad_Utilities.PolarPoint(o, 0.0, 0.00001)
                        Wtxt = CStr(Sta)
                        Sta = CDbl(Wtxt)
                        StaEq = Wtxt
                        If wOffset > 0 Then
                            TxtWd = wOffset * SF
                        Else
                            TxtWd = (wH * 1.4) * SF
                            If wA < 80 Then TxtWd = TxtWd * 1.1
                        End If
                        m1 = 0

                        '==================================================================================================================================
                        '=============== GET STATION AND DOC'S ALONG MATCHLINE CURVE END POINTS ===========================================================
                        If GroupStaType = 0 Then
                            retParam = glbu1.calc_ptFromHSta(Sta, CDbl(StaPrec))
                        Else
                            retParam = glbu1.calc_ptFromSSta(Sta, CDbl(StaPrec))
                        End If
                        sec1(0) = ptCalcX
                        sec1(1) = ptCalcY
                        sec1(2) = ptCalcZ

                        If GroupStaType = 0 Then
                            retParam = glbu1.calc_ptFromHSta(EndSta, 10)
                        Else
                            retParam = glbu1.calc_ptFromSSta(EndSta, 10)
                        End If
                        sec2(0) = ptCalcX
                        sec2(1) = ptCalcY
                        sec2(2) = ptCalcZ
                        ax = BSD_Acad_Utilities.AngleFromXAxis(sec1, sec2)
                        MaxDist = ActiveBorder.BdrDrwL * SF

                        ' Column 3 is read for the descriptions. If the read fails, the function
                        ' shows a message, disposes DrawText and returns with rows 0 to 2 already
                        ' drawn.
                        retParam = glbu1.readWeldData(SCTable, QBand3Col, HLinkQ3, HypCol3, CDbl(shtrow("Beg_sta")), CDbl(shtrow("End_sta")), CDbl(shtrow("Beg_staEQ")), CDbl(shtrow("End_staEQ")))
                        If retParam = 0 Then
                            MsgBox("There is not enough data in " & QBand3Col & " in table " & SCTable & ". Please check the selections!", vbInformation, "Weld Band")
                            DrawText.Dispose()
                            Exit Function
                        End If

                        LastIdx = UBound(WeldEqStasLst)
                        Count = UBound(WeldEqStasLst) + 1
                        If Count * TxtWd > MaxDist - (MaxDist - dist) * 0.51 Then
                            TxtWd = MaxDist / Count
                            WdBuff = TxtWd * Count - MaxDist
                            If wA < 80 Then TxtWd = TxtWd * 1.1
                            If WdBuff < 0 Then WdBuff = 0
                            If ActiveBorder.BdrDrwL * 0.5 > WdBuff Then
                                o(0) = o(0) + dist * 0.5
                                o = BSD_Acad_Utilities.PolarPoint(o, BSD_Cmath.D2R(180), (ActiveBorder.BdrDrwL - WdBuff) * 0.5 * SF)
                            Else
                                o(0) = o(0) + dist * 0.5
                                o = BSD_Acad_Utilities.PolarPoint(o, BSD_Cmath.D2R(180), ActiveBorder.BdrDrwL * 0.5 * SF)
                            End If
                        End If

                        MinSpac = 0
                        n4 = BSD_Acad_Utilities.PolarPoint(o, 0.0, 0.0)
                        LastPt = BSD_Acad_Utilities.PolarPoint(o, 0.0, 0.0)

                        ' Row 3 uses row 2's midpoint placement: halfway to the next weld, one
                        ' extra text height for the last, then the spacing push and the projected
                        ' correction.
                        For i = 0 To LastIdx
                            '=== Calculate Right distance tick mark increment
                            MinSpac = MinSpac + 1
                            DescTxt = Nothing
                            StaEq = CStr(WeldStasLst(i))

                            If i = LastIdx Then
                                HalfSpc = 0
                            Else
                                StaEq2 = CStr(WeldStasLst(i + 1))
                                If bViewportScale Then
                                    HalfSpc = StaEq2 - StaEq
                                Else
                                    HalfSpc = (StaEq2 - StaEq) / CDbl(shtrow("Scale"))
                                End If
                            End If
                            If bViewportScale Then
                                MLSta2 = StaEq - Sta
                            Else
                                MLSta2 = (StaEq - Sta) / CDbl(shtrow("Scale"))
                            End If

                            If LeftDir Then
                                n4 = BSD_Acad_Utilities.PolarPoint(o, 0.0, MLSta2 + HalfSpc * 0.5 + wH * SF)
                                If i = LastIdx Then
                                    n4 = BSD_Acad_Utilities.PolarPoint(n4, 0.0, wH * SF)
                                End If
                            Else
                                n4 = BSD_Acad_Utilities.PolarPoint(o, BSD_Cmath.D2R(180), MLSta2 + HalfSpc * 0.5)
                                If i = LastIdx Then
                                    n4 = BSD_Acad_Utilities.PolarPoint(n4, BSD_Cmath.D2R(180), wH * SF)
                                End If
                            End If
                            If LeftDir Then
                                If n4(0) < LastPt(0) + (wH * SF) Then
                                    Adj = (LastPt(0) + (wH * SF)) - n4(0)
                                    n4(0) = n4(0) + wH * SF * 0.5 + Adj
                                End If
                            Else
                                If n4(0) > LastPt(0) - (wH * SF) And MinSpac <> 1 Then
                                    Adj = n4(0) - (LastPt(0) - (wH * SF))
                                    n4(0) = n4(0) - (wH * SF * 0.5) - Adj
                                End If
                            End If
                            '=== Read the sheet area to see if the new tick mark is in the sheet
                            sec2(0) = n4(0)
                            sec2(1) = n4(1)
                            sec2(2) = n4(2)
                            dx = BSD_Acad_Utilities.AngleFromXAxis(sec1, sec2)
                            delt = BSD_Cmath.CalcDelta(ax, dx, False)
                            c1 = Math.Abs(n4(0) - EndPoint(0)) + TxtWd
                            If bViewportScale Then
                                m1 = (StaEq2 - Wtxt) / 2 * Math.Cos(delt) + m1
                            Else
                                m1 = (StaEq2 - Wtxt) / 2 / CDbl(shtrow("Scale")) * Math.Cos(delt) + m1
                            End If

                            If ProjUnits = 1 Or ProjUnits = 4 Then
                                delm = 0.0005
                            Else
                                delm = 0.01
                            End If

                            '===============================================================================================================
                            '=== Draw the new tick mark
                            If StaEq > Wtxt + delm * SF Then
                                If m1 > c1 Then
                                    If LeftDir Then
                                        n4 = BSD_Acad_Utilities.PolarPoint(EndPoint, 0, m1)
                                    Else
                                        n4 = BSD_Acad_Utilities.PolarPoint(EndPoint, BSD_Cmath.D2R(180), m1)
                                    End If
                                End If
                            End If

                            ' A description is drawn only for a non-empty entry, wrapped in
                            ' Prefix3 and Suffix3. Its oblique falls back from Weld3Style through
                            ' Weld2Style and Weld1Style to StaStyle.
                            If Not IsNothing(WeldData(i)) And WeldData(i) <> "" Then DescTxt = WeldData(i).ToString
                            HypTxt = WeldHyperlinkData(i)
                            If Not IsNothing(DescTxt) Then
                                DescTxt = Prefix3 & DescTxt & Suffix3
                                TxtExt = DrawText.DrawStationText(Skyline_Globals.ThisDrawing.ActiveLayout.Name, n4, Skyline_Globals.ThisDrawing.ActiveTextStyle.Name, _
                                                                  DescTxt, wH * SF, BSD_Cmath.D2R(wA), bW, wLayer, xdataType, xdataValue, pc, TrueJust, If(Weld3Style, If(Weld2Style, If(Weld1Style, StaStyle))).Oblique, HypTxt)
                            End If

                            ' The point is recorded even when no text was drawn, so the next
                            ' label's spacing is measured from it.
                            LastPt = n4
                            '=== Store the last point to this last point array =====================================================
                            sec1(0) = sec2(0)
                            sec1(1) = sec2(1)
                            sec1(2) = sec2(2)

                            Wtxt = StaEq
                        Next i
                    End If

                End If
            End If
        End If
        ' Every path that reaches the end, including the skipped rows after a failed read,
        ' disposes DrawText here.
        DrawText.Dispose()
    End Function
End Class
