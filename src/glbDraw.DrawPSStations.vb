' Draws one sheet's band of station labels in paper space from the shared station arrays.
' DrawPSStations first reads many SheetExtract settings through BSD_Settings, prepares the station
' and PI text styles and layers in ThisDrawing, and derives an anchor point from pt, the border
' sizes and the sheet's position in shtStas. It then walks AllStas with the parallel arrays
' indexed by i. For each row it builds a label string from station, description or code, offset
' and prefixes, and places it by station distance or by count. Labels are drawn as text, wrapped
' text or a block, plus an optional symbol.
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Interop.Common

Partial Public Class glbDraw

#Region "Fieldbook Functions"
    ''' <summary>
    ''' iRet stays 0 on every return path, the early exits included. ind is this sheet's column in
    ''' shtStas; it is compared with UBound(shtStas, 2) to find the first and last sheet and is
    ''' written into the xdata. dist, or dist2 when AlignProfile is on, is the label span used to
    ''' place the anchor. sht must carry beg_sta and End_sta fields. SF is ByRef, so setting it to
    ''' 1.0 below also changes the caller's variable.
    ''' </summary>
    Public Function DrawPSStations(ByRef pt As Object, ByRef SF As Double, ByRef ind As Integer, ByRef dist As Double, ByRef dist2 As Double, ByVal ActiveBorder As BSD_Borders_cls, ByVal sht As DataRow,
                        AllDesc() As String, AllCodes() As Bsd_Codes, Frmstatus As Object) As Integer

        '  Displays Profile Stations's on the sht

        Dim LT As String
        Dim RT As String
        Dim StaWDs As String
        Dim WrappedDesc As Object
        Dim numChars As Integer
        Dim JstTxt As AttachmentPoint
        Dim JustPi As AttachmentPoint
        Dim SF1 As Double
        Dim PITextStyle As BSD_TextStyle
        Dim appName As String
        Dim PIAngle As Double
        Dim PIHeight As Double
        Dim PIWidth As Double
        Dim PIChars As Double
        Dim PIWrap As Boolean
        Dim StaOut As String
        Dim iRet As Integer
        Dim oDraw As BSD_DRAW = New BSD_DRAW
        Dim stime As Date = Now
        Dim loopStart As Date
        Dim etime As Date
        ' startofDay starts as the date parsed from the string "1/1/2000" and serves as a marker:
        ' the first in-range station replaces it with Now, so that test inside the loop takes
        ' effect only once.
        Dim startofDay As Date = "1/1/2000"
        Dim realdiff As TimeSpan
        Dim tTsec As TimeSpan
        Dim txtExt As Extents3d
        Dim ObjIDs As ObjectIdCollection = New ObjectIdCollection
        Dim layr As String = ""
        Dim txtHeight As Double = 0.08
        Dim txtLayr As String = "Stationing"
        ' Converting these sht fields to Double throws if either is DBNull. That happens before
        ' the Try below, so the exception reaches the caller. Stations from BegSta − 0.25 to
        ' EndSta + 0.25 are labelled.
        Dim BegSta As Double = sht("beg_sta")
        Dim EndSta As Double = sht("End_sta")
        Dim bs As BSD_Settings = New BSD_Settings
        Dim oCmath As BSD_Cmath = New BSD_Cmath
        Dim adjPTV(2) As Double
        Dim BegXY(2) As Double
        Dim PrevXY(2) As Double
        Dim CurrentTextXY(2) As Double
        Dim i As Integer
        Dim highDim As Integer
        Dim lepinnerWD As Integer
        Dim lDelta As Integer
        Dim prevSta As String
        Dim LnSta As String
        Dim prevStaNo As Double
        Dim newGaptoCntrLine As Double
        Dim UnderLn As String
        Dim DscBrk As String
        Dim TmpStr As String
        Dim bCBline As Boolean
        Dim LnDropSuffix As String
        Dim Offbrk As String
        Dim LnRDropSuffix As String
        Dim suffix As String
        Dim LnUnderline As Object
        Dim bInclDefault As Boolean
        Dim Direction As Object
        Dim SW As Boolean
        Dim LnTxtLayer As String
        Dim cd As String
        Dim LnTxtSym As String
        Dim intOff As Object
        Dim DonechkCode As Integer
        Dim bMatchCodes As Boolean
        Dim actextAngle As Double
        Dim ts As AcadTextStyle
        Dim cstyle As Object
        Dim StaTextStyle As String
        Dim Underlns As String
        Dim HrzGap As Double
        Dim prevDlb As Double
        Dim VertGap As Double
        Dim calcResult As Integer
        Dim pPTV(2) As Double
        Dim lVector(2) As Double
        Dim ptV2(2) As Double
        Dim pVector(2) As Double
        Dim pActDelta As Double
        Dim pAngle As Double
        Dim ActDelta As Double
        Dim bSymbol As Boolean
        Dim SymPrec As Double
        Dim SymStr As String
        Dim SymID As Integer
        Dim varray As String
        Dim pvarray() As String
        Dim TxtStyleName As String
        Dim SymPTV(2) As Double
        Dim midlineoff As Double
        Dim FldWd As Double
        Dim StaNum As Integer
        Dim bSameSta As Boolean
        Dim FmtSta As Short
        Dim ProjStaStr As String
        Dim FmtSta2 As String
        Dim Newrot As String
        Dim AngTxt As String
        Dim OffTxt As String
        Dim TxtStr As String
        Dim DscStr As String
        Dim CodeFound As Integer
        Dim bWrappedTxt As Boolean
        Dim maxchars As Integer
        Dim linecnt As Integer
        Dim NxtXY(2) As Double
        Dim bAlignDirect As Boolean
        Dim bShowBrk As Boolean
        Dim pistaformat As String
        Dim staPrec As String
        Dim par1 As Integer
        Dim par2 As Integer
        Dim pDscBrk As String
        Dim cbUseBlock As Boolean
        Dim tbUseBlock As String
        Dim lSymScale As Double
        Dim bCutLn As Boolean
        Dim HideBegEnd As Boolean
        Dim SW2 As Boolean
        Dim SW3 As Boolean
        Dim OffSp As Double
        Dim PtHt As String
        Dim accolor As String
        Dim totxtfont As String
        Dim iSp As Short
        Dim oBlock As AcadObject
        Dim LnBrkSta As String
        Dim ndx As Integer
        Dim DescPreSpaces As Short
        Dim OutStr As String = ""
        Dim totxtwidth As Double
        Dim pishowinsym As Boolean
        Dim MakeLineEnds As Boolean
        Dim newVectorEnd As Object
        Dim newptBuff As Object
        Dim bIncludeSpaces As Boolean
        Dim pistaSS As Boolean
        Dim bNotUseWhiteSpace As Boolean
        Dim StaTxtStyle As BSD_TextStyle = New BSD_TextStyle
        Dim STxtStyleID As Integer
        Dim PItxtstyleID As Integer
        Dim sName As String
        Dim TxtJust As String
        Dim OldLayr As Object
        Dim PIColor As String
        Dim PIFont As String
        Dim PIJust As String
        Dim PIOffSp As Double
        Dim PIRndSp As Double
        Dim PIStyle As String
        Dim ts4 As AcadTextStyle
        Dim PIFontFile As String
        Dim lineoffset As Double
        Dim vertDist As Double
        Dim ptV2Buff As Object
        Dim VbuffX As Double
        Dim CurrntTxtX As Double
        Dim dlDist As Boolean
        Dim Offthreshold As String
        Dim OverwriteOffThr As String
        Dim currNo As Integer
        Dim lenSta As Integer
        Dim newStaLength As Double
        Dim sAngle As String
        Dim sCbrk As String
        Dim sLong As String
        Dim resbuf As ResultBuffer
        Dim oText As DBObject
        Dim sSQL As String
        Dim LStr As Long
        Dim rsGS As ADODB.Recordset
        Dim TextStyle As BSD_TextStyle
        Dim TextStyleB As BSD_TextStyle
        Dim nL As AcadLayer
        Dim nL5 As AcadLayer


        StaNum = 0
        bSameSta = False
        iRet = 0
        FmtSta = 0
        SymID = 0

        ' The shared ADO connection globalDbs is reopened on DwgDB when it is closed; the Code and
        ' Layer lookups inside the loop test it and reopen it again before each query.
        If globalDbs.State = ADODB.ObjectStateEnum.adStateClosed Then
            Call globalDbs.Open(DwgDB)
        End If
        cstyle = ThisDrawing.GetVariable("textstyle")

        'Get the Alignment Properties
        StaTextStyle = bs.GetSettings("AlignmentDB", "SheetExtract", "Font", bs.Default_Font, "<DEFAULT>", "<NA>")
        ' A font name without a dot gets .shx appended and is lowercased, and a .ttf name with no
        ' backslash is rooted at the windir Fonts folder. Example: "Arial.TTF" becomes "arial.ttf"
        ' and then windir & "\Fonts\arial.ttf", while "Romans" becomes "romans.shx". The same
        ' three steps are repeated for the station and PI style fonts below.
        If InStr(1, StaTextStyle, ".", CompareMethod.Text) = 0 Then StaTextStyle = (StaTextStyle & ".shx")
        StaTextStyle = StrConv(StaTextStyle, VbStrConv.Lowercase)
        If StaTextStyle.EndsWith(".ttf") Then
            If Not StaTextStyle.Contains("\") Then StaTextStyle = System.Environment.GetEnvironmentVariable("windir") & "\Fonts\" & StaTextStyle
        End If

        ' OffPrec is shared state: it picks the offset format DscBrk and decides, in the loop,
        ' whether offsets within ±0.01 or within about ±0.5 are left out of the label.
        OffPrec = bs.GetSettings("AlignmentDB", "SheetExtract", "OffPrec", "0", "<DEFAULT>", "<NA>")

        ' txtHeight replaces the 0.08 declared above. Multiplied by SF, it sets the text height,
        ' the clearance used to keep labels apart, and the value passed to getnewline for wrapped
        ' line spacing.
        txtHeight = bs.GetSettings("AlignmentDB", "SheetExtract", "TextSize", "0.06", "<DEFAULT>", "<NA>")
        txtLayr = bs.GetSettings("AlignmentDB", "SheetExtract", "LayerCalls", "TEXT", "<DEFAULT>", "<NA>")
        SW3 = bs.GetSettings("AlignmentDB", "SheetExtract", "StationAbsolute", CBool(False), "<DEFAULT>", "<NA>")
        If SW3 = True Then SW3 = False
        OffSp = bs.GetSettings("AlignmentDB", "SheetExtract", "StationCollapse", "0.0", "<DEFAULT>", "<NA>")
        If OffSp > 0 Then SW2 = True
        totxtwidth = bs.GetSettings("AlignmentDB", "SheetExtract", "Width", CDbl(0.8), "<DEFAULT>", "<NA>")
        ' FmtSta chooses both the offset text layout in the loop and the label layout in the
        ' Select Case, which handles the values 0 to 10.
        FmtSta = bs.GetSettings("AlignmentDB", "SheetExtract", "StationFormat", CInt(0), "<DEFAULT>", "<NA>")
        totxtfont = bs.GetSettings("AlignmentDB", "SheetExtract", "STAFont", "Romans", "<DEFAULT>", "<NA>")
        ' The Comma setting decides the separator cd that starts every offset text: ", " when on,
        ' a single space otherwise.
        SW = bs.GetSettings("AlignmentDB", "SheetExtract", "Comma", CBool(True), "<DEFAULT>", "<NA>")
        UpperD = bs.GetSettings("AlignmentDB", "SheetExtract", "Upper", CBool(True), "<DEFAULT>", "<NA>")
        ' With Direction True, labels are laid out toward +X from the anchor. With False they go
        ' toward −X (180°), and the anchor shifts and overlap checks change to match.
        Direction = bs.GetSettings("AlignmentDB", "SheetExtract", "Direction", CBool(True), "<DEFAULT>", "<NA>")
        bInclDefault = bs.GetSettings("AlignmentDB", "SheetExtract", "IncludeDef", CBool(False), "<DEFAULT>", "<NA>")
        bMatchCodes = bs.GetSettings("AlignmentDB", "SheetExtract", "MatchCode", CBool(False), "<DEFAULT>", "<NA>")

        ' TextAngle defaults to 90°. Angles under 80° widen the label step by 10% and make wrapped
        ' lines step along the text angle instead of along X.
        actextAngle = bs.GetSettings("AlignmentDB", "SheetExtract", "TextAngle", CDbl(90.0), "<DEFAULT>", "<NA>")
        HrzGap = bs.GetSettings("AlignmentDB", "SheetExtract", "HorGap", "0.09", "<DEFAULT>", "<NA>")
        Offbrk = bs.GetSettings("AlignmentDB", "SheetExtract", "OffSuffix", "LT.", "<DEFAULT>", "<NA>")
        ' The settings store can return the literal text "NULL". Here it becomes an empty suffix,
        ' as for the other suffixes and prefixes below, so it never appears in a label.
        If Offbrk = "NULL" Or IsDBNull(Offbrk) Then Offbrk = ""
        suffix = bs.GetSettings("AlignmentDB", "SheetExtract", "RSuffix", "RT.", "<DEFAULT>", "<NA>")
        If suffix = "NULL" Or IsDBNull(suffix) Then suffix = ""
        VertGap = bs.GetSettings("AlignmentDB", "SheetExtract", "VerGap", "0.25", "<DEFAULT>", "<NA>")
        bSymbol = bs.GetSettings("AlignmentDB", "SheetExtract", "Symbols", CBool(False), "<DEFAULT>", "<NA>")
        ' SymbolHT feeds SymPrec. When symbols are on, it lifts the whole band by SymPrec × SF and
        ' sets how far each symbol sits below its label.
        SymPrec = bs.GetSettings("AlignmentDB", "SheetExtract", "SymbolHT", "0.50", "<DEFAULT>", "<NA>")
        ProjStaStr = bs.GetSettings("AlignmentDB", "SheetExtract", "StationPrefix", "", "<DEFAULT>", "<NA>")
        If ProjStaStr = "NULL" Or IsDBNull(ProjStaStr) Then ProjStaStr = ""
        DscStr = bs.GetSettings("AlignmentDB", "SheetExtract", "DescPrefix", "", "<DEFAULT>", "<NA>")
        If DscStr = "NULL" Or IsDBNull(DscStr) Then DscStr = ""
        ' WrapDesc and MaxChars control wrapping of the station labels; a stored station text
        ' style below replaces both with its own Wrap and Chars.
        bWrappedTxt = bs.GetSettings("AlignmentDB", "SheetExtract", "WrapDesc", CBool(False), "<DEFAULT>", "<NA>")
        maxchars = bs.GetSettings("AlignmentDB", "SheetExtract", "MaxChars", CInt(30), "<DEFAULT>", "<NA>")
        ' With UseMP (bAlignDirect), the station text is the equation station divided by 1000 or
        ' 5280. The flag is also passed to SetStaformat when TmpStr is built.
        bAlignDirect = bs.GetSettings("AlignmentDB", "SheetExtract", "UseMP", CBool(False), "<DEFAULT>", "<NA>")
        ' IncludeOffset gates the offset text; when it is off, the assembled label strings carry
        ' no offset.
        bShowBrk = bs.GetSettings("AlignmentDB", "SheetExtract", "IncludeOffset", CBool(False), "<DEFAULT>", "<NA>")
        staPrec = bs.GetSettings("AlignmentDB", "SheetExtract", "StaPrec", "0", "<DEFAULT>", "<NA>")
        cbUseBlock = bs.GetSettings("AlignmentDB", "SheetExtract", "cbUseBlock", CBool(False), "<DEFAULT>", "<NA>")
        HideBegEnd = bs.GetSettings("AlignmentDB", "SheetExtract", "HideBegEnd", CBool(False), "<DEFAULT>", "<NA>")
        ' tbUseBlock names the block that InsertPSStaBlock inserts. "<NONE>" or an empty name
        ' forces text mode below, even when cbUseBlock is set.
        tbUseBlock = bs.GetSettings("AlignmentDB", "SheetExtract", "tbUseBlock", "<NONE>", "<DEFAULT>", "<NA>")
        lSymScale = bs.GetSettings("AlignmentDB", "SymbolInsert", "SymScale", CInt(1), "<DEFAULT>", "<NA>")
        DescPreSpaces = bs.GetSettings("AlignmentDB", "SheetExtract", "DescPrefixSpaces", "0", "<DEFAULT>", "<NA>")

        ' AlignProfile (MakeLineEnds) makes dist2 the label span instead of dist. It also skips
        ' snapping labels to each survey point's paper-space position.
        MakeLineEnds = bs.GetSettings("AlignmentDB", "SheetExtract", "AlignProfile", CBool(False), "<DEFAULT>", "<NA>")

        ' NotUseWhiteSpace switches label spacing from station distance to a fixed step per label.
        bNotUseWhiteSpace = bs.GetSettings("AlignmentDB", "SheetExtract", "NotUseWhiteSpace", CBool(False), "<DEFAULT>", "<NA>")
        bIncludeSpaces = bs.GetSettings("AlignmentDB", "SheetExtract", "IncludeSpaces", CBool(False), "<DEFAULT>", "<NA>")
        bCutLn = bs.GetSettings("AlignmentDB", "SheetExtract", "CBLeader", CBool(False), "<DEFAULT>", "<NA>")


        LnBrkSta = bs.GetSettings("AlignmentDB", "SheetExtract", "StationLeaderStations", "2", "<DEFAULT>", "<NA>")
        STxtStyleID = bs.GetSettings("AlignmentDB", "SheetExtract", "StationTextStyle", -1, "<DEFAULT>", "<NA>")
        ' The PI settings below drive rows whose AllTypes value is 0: their layer, symbol text,
        ' underline, left and right suffixes, station precision, and how their angle text is
        ' reformatted.
        LnTxtLayer = bs.GetSettings("AlignmentDB", "SheetExtract", "PILayer", "TEXT_PI", "<DEFAULT>", "<NA>")
        LnTxtSym = bs.GetSettings("AlignmentDB", "SheetExtract", "PISymbol", "<", "<DEFAULT>", "<NA>")
        LnUnderline = bs.GetSettings("AlignmentDB", "SheetExtract", "PIUnderline", CBool(False), "<DEFAULT>", "<NA>")
        LnDropSuffix = bs.GetSettings("AlignmentDB", "SheetExtract", "PILSuffix", "LT.", "<DEFAULT>", "<NA>")
        If LnDropSuffix = "NULL" Or IsDBNull(LnDropSuffix) Then LnDropSuffix = ""
        LnRDropSuffix = bs.GetSettings("AlignmentDB", "SheetExtract", "PIRSuffix", "RT.", "<DEFAULT>", "<NA>")
        If LnRDropSuffix = "NULL" Or IsDBNull(LnRDropSuffix) Then LnRDropSuffix = ""
        pistaformat = bs.GetSettings("AlignmentDB", "SheetExtract", "PIStaPrec", "0", "<DEFAULT>", "<NA>")
        pishowinsym = bs.GetSettings("AlignmentDB", "SheetExtract", "PIShowStations", CBool(True), "<DEFAULT>", "<NA>")
        bCBline = bs.GetSettings("AlignmentDB", "SheetExtract", "PIFormat", CBool(False), "<DEFAULT>", "<NA>")
        pistaSS = bs.GetSettings("AlignmentDB", "SheetExtract", "PIFormatdropSS", CBool(False), "<DEFAULT>", "<NA>")


        ' A single-line If in VB runs every colon-separated statement only when the test is true.
        ' So without viewport scaling, SF1 keeps the incoming SF and SF becomes 1.0, and station
        ' distances are then divided by SF1 instead. Because SF is ByRef, the caller's value
        ' becomes 1.0 as well.
        If Not bViewportScale Then SF1 = SF : SF = 1.0
        ' OutStr holds DescPrefixSpaces spaces, placed between station and description. With 0 the
        ' loop does not run and the two touch, as in "12+50.00EP".
        For iSp = 1 To DescPreSpaces
            OutStr = OutStr & " "
        Next iSp

        If tbUseBlock = "<NONE>" Or tbUseBlock = "" Then cbUseBlock = False

        PItxtstyleID = bs.GetSettings("AlignmentDB", "SheetExtract", "PiTextStyle", -1, "<DEFAULT>", "<NA>")
        If Err.Number <> 0 Then STxtStyleID = 0
        ' CInt on the precision strings throws for non-numeric text. This runs before the Try, so
        ' such a setting ends the method with the exception.
        par1 = CInt(pistaformat)
        par2 = CInt(staPrec)

        If IsDBNull(bMatchCodes) Then bMatchCodes = False
        If IsDBNull(bSymbol) Then bSymbol = False


        ' args and vals pair xdata group codes with values: 1001 holds the registered application
        ' name, and the three 1000 entries hold DwgDB, alignID and ind. DrawStationText and
        ' InsertPSSymbol receive these arrays, and the loop builds the same four values again as a
        ' ResultBuffer for DrawText.
        Dim args(3) As Short
        Dim vals(3) As Object

        args(0) = 1001
        vals(0) = "AD_SHT032404STATION"

        args(1) = 1000
        vals(1) = DwgDB

        args(2) = 1000
        vals(2) = alignID

        args(3) = 1000
        vals(3) = ind


        If SW = True Then cd = ", " Else cd = " "

        ' The glbu1 helpers return format strings used with Format: DscBrk for offsets, from
        ' OffPrec; pDscBrk for stations of type 0 rows, from PIStaPrec; and TmpStr for other
        ' stations, from StaPrec and bAlignDirect.
        DscBrk = glbu1.SetOffFormat(OffPrec)
        pDscBrk = glbu1.setPIStaFormat(par1)
        TmpStr = glbu1.SetStaformat(bAlignDirect, par2)


        'Get Text Style Info for Alignment Labels
        '--------------------------------------------------------------
        If STxtStyleID > 0 Then
            ' A StationTextStyle ID above 0 loads a stored style. Its name, layer, colour, angle,
            ' height, width, font, justification, gap, wrap and character limit override the
            ' SheetExtract values read above. If GetTextStyle returns Nothing, none of this runs,
            ' and JstTxt and TxtStyleName stay unset.
            StaTxtStyle = GetTextStyle(STxtStyleID)
            cstyle = ThisDrawing.GetVariable("textstyle")
            If Not IsNothing(StaTxtStyle) Then
                TxtStyleName = StaTxtStyle.Name
                txtLayr = StaTxtStyle.Layer
                accolor = StaTxtStyle.Color
                actextAngle = StaTxtStyle.Angle
                txtHeight = StaTxtStyle.Height
                totxtwidth = StaTxtStyle.Width
                totxtfont = StaTxtStyle.Font
                TxtJust = StaTxtStyle.Just
                HrzGap = StaTxtStyle.Offset
                prevDlb = StaTxtStyle.Offset
                maxchars = StaTxtStyle.Chars
                bWrappedTxt = StaTxtStyle.Wrap
                sName = StaTxtStyle.Style
                If sName = "" Then sName = "desc"
                ' The drawing text style named after the stored style receives the normalised font
                ' and becomes the active style. The [DELETE ME] and second-label DrawStationText
                ' calls refer to it by name through ActiveTextStyle.
                ts = ThisDrawing.TextStyles.Add(TxtStyleName)
                If InStr(1, totxtfont, ".", CompareMethod.Text) = 0 Then totxtfont = (totxtfont & ".shx")
                totxtfont = StrConv(totxtfont, VbStrConv.Lowercase)
                If totxtfont.EndsWith(".ttf") Then
                    If Not totxtfont.Contains("\") Then totxtfont = System.Environment.GetEnvironmentVariable("windir") & "\Fonts\" & totxtfont
                End If
                ' A font the drawing rejects raises a COMException. The user is told which style
                ' to check, and the method returns 0 before any label is drawn.
                Try
                    StaTextStyle = totxtfont
                    ts.FontFile = StaTextStyle
                    ThisDrawing.ActiveTextStyle = ts
                Catch ex As System.Runtime.InteropServices.COMException
                    MsgBox(ex.Message & "! Please check Font of Stationing Text Style '" & TxtStyleName & "'", MsgBoxStyle.Information, "Stationing")
                    Return iRet
                End Try
                ' The station layer is added under its trimmed name and coloured through
                ' SetTextStyleColor with the stored style's colour.
                nL = ThisDrawing.Layers.Add(Trim(txtLayr))
                Call SetTextStyleColor(nL, accolor)
                'Get Acad Text Alignment for the Alignment Text from ENUM
                JstTxt = BSD_Acad_Utilities.GetAcadTextAlignment(TxtJust, AttachmentPoint.BottomLeft)

            End If

        Else
            ' Without a stored style, labels use BottomLeft justification and a style named
            ' STATEXT built from the STAFont setting.
            JstTxt = AttachmentPoint.BottomLeft
            TxtStyleName = "STATEXT"

            ts = ThisDrawing.TextStyles.Add(TxtStyleName)
            If InStr(1, totxtfont, ".", CompareMethod.Text) = 0 Then totxtfont = (totxtfont & ".shx")
            totxtfont = StrConv(totxtfont, VbStrConv.Lowercase)
            If totxtfont.EndsWith(".ttf") Then
                If Not totxtfont.Contains("\") Then
                    Try
                        totxtfont = System.Environment.GetEnvironmentVariable("windir") & "\Fonts\" & totxtfont
                    Catch ex As Exception
                        MsgBox("Font not found!", MsgBoxStyle.Information, "Stationing Band")
                        Return iRet
                    End Try
                End If
            End If
            Try
                StaTextStyle = totxtfont
                ts.FontFile = StaTextStyle
                ThisDrawing.ActiveTextStyle = ts
            Catch ex As System.Runtime.InteropServices.COMException
                MsgBox(ex.Message & "! Please check Font of Stationing Text Style '" & TxtStyleName & "'", MsgBoxStyle.Information, "Stationing")
                Return iRet
            End Try
        End If

        ' The PI style is loaded only for an ID above 0. Otherwise PITextStyle stays Nothing and
        ' the block below is skipped, so appName, PIHeight, PIAngle, PIWidth and JustPi keep their
        ' declared defaults when type 0 labels are drawn.
        If PItxtstyleID > 0 Then
            PITextStyle = GetTextStyle(PItxtstyleID)
        End If

        OldLayr = ThisDrawing.GetVariable("textstyle")

        If Not IsNothing(PITextStyle) Then
            appName = PITextStyle.Name
            LnTxtLayer = PITextStyle.Layer
            PIColor = PITextStyle.Color
            PIAngle = PITextStyle.Angle
            PIHeight = PITextStyle.Height
            PIWidth = PITextStyle.Width
            PIFont = PITextStyle.Font
            PIJust = PITextStyle.Just
            PIOffSp = PITextStyle.Offset
            PIRndSp = PITextStyle.Offset
            PIChars = PITextStyle.Chars
            PIWrap = PITextStyle.Wrap
            PIStyle = PITextStyle.Style
            If PIStyle = "" Then PIStyle = "desc"
            'Create the new style in the drawing
            ts4 = ThisDrawing.TextStyles.Add(appName)
            If InStr(1, PIFont, ".", CompareMethod.Text) = 0 Then PIFont = (PIFont & ".shx")
            PIFont = StrConv(PIFont, VbStrConv.Lowercase)
            If PIFont.EndsWith(".ttf") Then
                If Not PIFont.Contains("\") Then PIFont = System.Environment.GetEnvironmentVariable("windir") & "\Fonts\" & PIFont
            End If
            ' The PI font goes onto its own style ts4, which is not made active; PI labels name it
            ' through appName.
            Try
                PIFontFile = PIFont
                ts4.FontFile = PIFontFile
            Catch ex As System.Runtime.InteropServices.COMException
                MsgBox(ex.Message & "! Please check Font of PI Text Style '" & appName & "'", MsgBoxStyle.Information, "Stationing")
                Return iRet
            End Try

            nL5 = ThisDrawing.Layers.Add(Trim(LnTxtLayer))

            Call SetTextStyleColor(nL5, PIColor)

            JustPi = BSD_Acad_Utilities.GetAcadTextAlignment(PIJust, AttachmentPoint.BottomLeft)
        End If


        ' The anchor starts at the band's middle: pt moved along +X by (BdrDrwL × 0.5 + BdrDrwXD)
        ' × SF. Example: BdrDrwL 10, BdrDrwXD 1 and SF 1 put it 6 units right of pt.
        BegXY = BSD_Acad_Utilities.PolarPoint(pt, 0, (ActiveBorder.BdrDrwL * 0.5 + ActiveBorder.BdrDrwXD) * SF)
        ' For the +X layout the anchor moves back half the label span, so the first label sits at
        ' the span's left end. Continuing the example, dist 8 moves it from 6 to 2.
        If Direction = True Then
            midlineoff = txtHeight * -0.5 * SF
            If MakeLineEnds Then
                BegXY = BSD_Acad_Utilities.PolarPoint(BegXY, BSD_Cmath.D2R(180), (dist2 * 0.5))
            Else
                BegXY = BSD_Acad_Utilities.PolarPoint(BegXY, BSD_Cmath.D2R(180), (dist * 0.5))
            End If
            ' Only the first sheet (ind 0) and the last sheet (ind equal to the upper bound of
            ' shtStas' second dimension) get the GroupBeg or GroupEnd half-shift. With a single
            ' sheet, the upper bound is 0 and only the ind 0 case applies.
            If ind = 0 Then
                BegXY = BSD_Acad_Utilities.PolarPoint(BegXY, 0, GroupBeg * 0.5)
            ElseIf ind = UBound(shtStas, 2) Then
                BegXY = BSD_Acad_Utilities.PolarPoint(BegXY, BSD_Cmath.D2R(180), GroupEnd * 0.5)
            End If
        Else
            ' For the −X layout the anchor moves forward half the span, to the span's right end.
            ' The first and last sheets also shift by one text height × SF beyond the GroupBeg or
            ' GroupEnd half.
            midlineoff = txtHeight * -0.5 * SF

            If MakeLineEnds Then
                BegXY = BSD_Acad_Utilities.PolarPoint(BegXY, 0, (dist2 * 0.5))
            Else
                BegXY = BSD_Acad_Utilities.PolarPoint(BegXY, 0, (dist * 0.5))
            End If

            If ind = 0 Then
                BegXY = BSD_Acad_Utilities.PolarPoint(BegXY, BSD_Cmath.D2R(180), GroupBeg * 0.5 + txtHeight * SF)
            ElseIf ind = UBound(shtStas, 2) Then
                BegXY = BSD_Acad_Utilities.PolarPoint(BegXY, 0, GroupEnd * 0.5 + txtHeight * SF)
            End If
        End If

        ' The band is raised by BdrStaYD × SF, plus SymPrec × SF when symbols are drawn. Example:
        ' BdrStaYD 1, SymPrec 0.5 and SF 1 lift it by 1.5.
        If bSymbol Then BegXY = BSD_Acad_Utilities.PolarPoint(BegXY, BSD_Cmath.D2R(90), (ActiveBorder.BdrStaYD + SymPrec) * SF) Else BegXY = BSD_Acad_Utilities.PolarPoint(BegXY, BSD_Cmath.D2R(90), ActiveBorder.BdrStaYD * SF)

        ' PrevXY is the anchor nudged 0.00001 to the right. A first row whose equation station
        ' equals AlignBegSta is placed there instead of at a computed spot.
        PrevXY = BSD_Acad_Utilities.PolarPoint(BegXY, 0, 0.00001)
        prevSta = CStr(BegSta)
        prevStaNo = CDbl(prevSta)
        LnSta = prevSta

        ' prevDlb is the step between labels: HorGap × SF when HorGap is positive, otherwise 1.4
        ' text heights × SF, made 10% wider for angles under 80°. Example: txtHeight 0.06, SF 1
        ' and angle 45 give 0.084 × 1.1 = 0.0924. A stored style's Offset has already replaced
        ' HorGap above.
        If HrzGap > 0 Then
            prevDlb = HrzGap * SF
        Else
            prevDlb = txtHeight * 1.4 * SF
            If actextAngle < 80.0 Then prevDlb = prevDlb * 1.1
        End If
        newGaptoCntrLine = 0
        ' The alignment points at BegSta and EndSta come from the H-station routine when
        ' GroupStaType is 0 and from the S-station routine otherwise. Each point is read from
        ' ptCalcX, ptCalcY and ptCalcZ right after its call.
        If GroupStaType = 0 Then
            calcResult = glbu1.calc_ptFromHSta(BegSta, 10)
        Else
            calcResult = glbu1.calc_ptFromSSta(BegSta, 10)
        End If

        pPTV(0) = ptCalcX
        pPTV(1) = ptCalcY
        pPTV(2) = ptCalcZ

        If GroupStaType = 0 Then
            calcResult = glbu1.calc_ptFromHSta(EndSta, 10)
        Else
            calcResult = glbu1.calc_ptFromSSta(EndSta, 10)
        End If

        ptV2(0) = ptCalcX
        ptV2(1) = ptCalcY
        ptV2(2) = ptCalcZ

        ' pActDelta is the angle of the line from the sheet's start point to its end point. Each
        ' label's ActDelta is measured against it.
        pActDelta = BSD_Acad_Utilities.AngleFromXAxis(pPTV, ptV2)

        ' FldWd is the border's drawing length times SF: the room the crowding test below compares
        ' the labels against.
        FldWd = ActiveBorder.BdrDrwL * SF

        ' PIStation (dlDist) decides, under count spacing, whether type 0 rows after the first get
        ' their own slot.
        dlDist = bs.GetSettings("AlignDB", "SheetExtract", "PIStation", CBool(True), "<DEFAULT>", "<NA>")

        Offthreshold = bs.GetSettings("AlignmentDB", "SheetExtract", "MaxOff", "10", "<DEFAULT>", "<NA>")
        OverwriteOffThr = bs.GetSettings("AlignmentDB", "SheetExtract", "MaxOffR", "10", "<DEFAULT>", "<NA>")


        ' Any exception in the label loop shows its message and disposes oDraw. Labels already
        ' drawn stay in the drawing, and the method still returns 0.
        Try

            ' An empty AllStas gives −1 and skips the loop; a Nothing array makes UBound throw,
            ' which the Catch reports.
            highDim = UBound(AllStas)

            If highDim >= 0 Then
                ' StaNum counts every entry in AllStas, not only those inside this sheet's station
                ' range.
                StaNum = UBound(AllStas) + 1
                Dim dTxtlen As Double
                If MakeLineEnds Then
                    dTxtlen = dist2
                Else
                    dTxtlen = dist
                End If

                ' Crowding test: when StaNum steps of prevDlb exceed FldWd − (FldWd − span) ×
                ' 0.51, the step shrinks to FldWd / StaNum. Example: FldWd 10 and span 8 give a
                ' limit of 8.98; 100 stations at 0.09 need 9, so prevDlb becomes 0.1. vertDist is
                ' taken before the 10% widening, so apart from rounding it comes out 0, and it is
                ' clamped at 0.
                If StaNum * prevDlb > FldWd - (FldWd - dTxtlen) * 0.51 Then
                    prevDlb = FldWd / StaNum
                    vertDist = prevDlb * StaNum - FldWd
                    If actextAngle < 80.0 Then prevDlb = prevDlb * 1.1
                    bSameSta = True

                    If vertDist < 0 Then vertDist = 0
                    ' The anchor then moves half the span right and (BdrDrwL − vertDist) × 0.5 ×
                    ' SF left. With span 8, BdrDrwL 10, SF 1 and vertDist 0 that is a net 1 unit
                    ' left, which in the +X layout on a middle sheet puts the shrunk labels at the
                    ' band's left edge.
                    If ActiveBorder.BdrDrwL * 0.5 > vertDist Then
                        BegXY(0) = BegXY(0) + dTxtlen * 0.5
                        BegXY = BSD_Acad_Utilities.PolarPoint(BegXY, BSD_Cmath.D2R(180), (ActiveBorder.BdrDrwL - vertDist) * 0.5 * SF)
                    Else
                        BegXY(0) = BegXY(0) + dTxtlen * 0.5
                        BegXY = BSD_Acad_Utilities.PolarPoint(BegXY, BSD_Cmath.D2R(180), ActiveBorder.BdrDrwL * 0.5 * SF)
                    End If
                End If
                ' newptBuff is the anchor as returned by PolarPoint at distance 0. It is not
                ' reassigned in the loop, so every label position is measured from it while BegXY
                ' moves from label to label.
                newptBuff = BSD_Acad_Utilities.PolarPoint(BegXY, 0, 0)
                loopStart = Now
                currNo = 0
                For i = 0 To highDim
                    ndx = 0
                    intOff = 0
                    ' The first station beyond EndSta + 0.25 ends the method: oDraw is disposed
                    ' and 0 returned. Stations are taken as ascending, so any in-range entry after
                    ' it is not labelled.
                    If AllStas(i) > EndSta + 0.25 Then
                        oDraw.Dispose()
                        etime = Now
                        realdiff = loopStart.Subtract(stime)
                        tTsec = etime.Subtract(startofDay)
                        iRet = 0
                        Return iRet

                    End If

                    ' A tolerance of 0.25 at both ends lets stations just outside the sheet's
                    ' range still be labelled.
                    If AllStas(i) >= BegSta - 0.25 And AllStas(i) <= EndSta + 0.25 Then
                        If startofDay = "1/1/2000" Then startofDay = Now


                        If (AllStas(i) >= BegSta - 0.25 Or AllStas(i) <= EndSta + 0.25) And HideBegEnd Then
                            If Direction = False Then
                                newVectorEnd = BSD_Acad_Utilities.PolarPoint(newptBuff, BSD_Cmath.D2R(180), 0.0)
                            Else
                                newVectorEnd = BSD_Acad_Utilities.PolarPoint(newptBuff, BSD_Cmath.D2R(0), 0.0)
                            End If
                        End If


                        ' Negative offsets take the OffSuffix text (Offbrk) and positive ones the
                        ' RSuffix text, each after cd. FmtSta below 3, or 6, 7 or 10, puts the
                        ' number before the suffix; 5 and 9 put the trimmed suffix first with no
                        ' space; 3, 4, 8 and values above 10 put the trimmed suffix, a space, then
                        ' the number. Example: cd ", ", offset −12.3, a one-decimal DscBrk and
                        ' FmtSta 0 give ", 12.3LT.".
                        If bShowBrk Then
                            ' With OffPrec above 0, offsets within ±0.01 get no text.
                            If OffPrec > 0 Then
                                If AllOffs(i) < -0.01 Then
                                    If FmtSta < 3 Or FmtSta = 7 Then
                                        OffTxt = cd & Format(Math.Abs(AllOffs(i)), DscBrk) & Offbrk
                                    ElseIf FmtSta = 5 Or FmtSta = 9 Then
                                        OffTxt = cd & Trim(Offbrk) & Format(Math.Abs(AllOffs(i)), DscBrk)
                                    ElseIf FmtSta = 6 Or FmtSta = 10 Then
                                        OffTxt = cd & Format(Math.Abs(AllOffs(i)), DscBrk) & Offbrk
                                    Else
                                        OffTxt = cd & Trim(Offbrk) & " " & Format(Math.Abs(AllOffs(i)), DscBrk)
                                    End If
                                ElseIf AllOffs(i) > 0.01 Then
                                    If FmtSta < 3 Or FmtSta = 7 Then
                                        OffTxt = cd & Format(Math.Abs(AllOffs(i)), DscBrk) & suffix
                                    ElseIf FmtSta = 5 Or FmtSta = 9 Then
                                        OffTxt = cd & Trim(suffix) & Format(Math.Abs(AllOffs(i)), DscBrk)
                                    ElseIf FmtSta = 6 Or FmtSta = 10 Then
                                        OffTxt = cd & Format(Math.Abs(AllOffs(i)), DscBrk) & suffix
                                    Else
                                        OffTxt = cd & Trim(suffix) & " " & Format(Math.Abs(AllOffs(i)), DscBrk)
                                    End If
                                Else
                                    OffTxt = ""
                                End If

                            Else
                                ' With OffPrec 0 the limits widen to about ±0.5. An offset of 0.3,
                                ' which would format as 0 with no decimals, therefore gets no text
                                ' either.
                                If AllOffs(i) < -0.499999 Then
                                    If FmtSta < 3 Or FmtSta = 7 Then
                                        OffTxt = cd & Format(Math.Abs(AllOffs(i)), DscBrk) & Offbrk
                                    ElseIf FmtSta = 5 Or FmtSta = 9 Then
                                        OffTxt = cd & Trim(Offbrk) & Format(Math.Abs(AllOffs(i)), DscBrk)
                                    ElseIf FmtSta = 6 Or FmtSta = 10 Then
                                        OffTxt = cd & Format(Math.Abs(AllOffs(i)), DscBrk) & Offbrk
                                    Else
                                        OffTxt = cd & Trim(Offbrk) & " " & Format(Math.Abs(AllOffs(i)), DscBrk)
                                    End If
                                ElseIf AllOffs(i) > 0.4999999 Then
                                    If FmtSta < 3 Or FmtSta = 7 Then
                                        OffTxt = cd & Format(Math.Abs(AllOffs(i)), DscBrk) & suffix
                                    ElseIf FmtSta = 5 Or FmtSta = 9 Then
                                        OffTxt = cd & Trim(suffix) & Format(Math.Abs(AllOffs(i)), DscBrk)
                                    ElseIf FmtSta = 6 Or FmtSta = 10 Then
                                        OffTxt = cd & Format(Math.Abs(AllOffs(i)), DscBrk) & suffix
                                    Else
                                        OffTxt = cd & Trim(suffix) & " " & Format(Math.Abs(AllOffs(i)), DscBrk)
                                    End If
                                Else
                                    OffTxt = ""
                                End If
                            End If
                        Else
                            OffTxt = ""
                        End If


                        ' LnSta is the station as text. It is converted back with CDbl for the
                        ' point lookup and the station distance, and is kept as prevSta after
                        ' drawing.
                        LnSta = CStr(AllStas(i))

                        ' PtHt is the elevation text handed to the block insert; a value of
                        ' exactly "0" is blanked.
                        PtHt = AllZs(i)
                        If PtHt = "0" Then PtHt = ""

                        ' The alignment point at this station replaces ptV2. pAngle and ActDelta
                        ' compare the direction from the previous labelled point pPTV with the
                        ' sheet chord's direction.
                        If GroupStaType = 0 Then
                            calcResult = glbu1.calc_ptFromHSta(CDbl(LnSta), 10)
                        Else
                            calcResult = glbu1.calc_ptFromSSta(CDbl(LnSta), 10)
                        End If
                        ptV2(0) = ptCalcX
                        ptV2(1) = ptCalcY
                        ptV2(2) = ptCalcZ
                        ptV2Buff = ptV2

                        pAngle = BSD_Acad_Utilities.AngleFromXAxis(pPTV, ptV2)
                        ActDelta = BSD_Cmath.CalcDelta(pActDelta, pAngle, False)

                        ' With UseMP, the equation station is divided by 1000 when ProjUnits is 1
                        ' or 4 and by 5280 otherwise, so 2640 becomes 0.5 before TmpStr is
                        ' applied. Without UseMP, type 0 rows use the PI precision, or show no
                        ' station when PIShowStations is off, and other rows use TmpStr.
                        If bAlignDirect Then
                            If ProjUnits = 1 Or ProjUnits = 4 Then
                                FmtSta2 = Format(AllEQStas(i) / 1000, TmpStr)
                            Else
                                FmtSta2 = Format(AllEQStas(i) / 5280, TmpStr)
                            End If
                        Else
                            If AllTypes(i) = 0 Then
                                If pishowinsym Then
                                    FmtSta2 = Format(AllEQStas(i), pDscBrk)
                                Else
                                    FmtSta2 = ""
                                End If
                            Else
                                FmtSta2 = Format(AllEQStas(i), TmpStr)
                            End If
                        End If
                        calcResult = glbu1.readCodes(AllCodes)
                        ' MatchCode mode: the first code equal to the row's code, ignoring case,
                        ' supplies the symbol and then replaces the description as the label text.
                        ' When no code matches, the trimmed description is used.
                        If bMatchCodes Then
                            UnderLn = ""
                            CodeFound = 0
                            ' DoEvents in each pass lets pending window messages run during long
                            ' code lists. A findSymbol result longer than one character must hold
                            ' a "|", since its second part is read. The first part names the
                            ' symbol drawing; the second part is passed with it to InsertPSSymbol.
                            For lepinnerWD = 0 To (AllCodes.Count - 1) Step 1
                                System.Windows.Forms.Application.DoEvents()
                                DonechkCode = StrComp(UCase(AllCDs(i)), UCase(AllCodes(lepinnerWD).Code), CompareMethod.Text)
                                If DonechkCode = 0 Then
                                    CodeFound = 1
                                    If bSymbol Then
                                        SymStr = AllCodes(lepinnerWD).Code
                                        SymID = AllCodes(lepinnerWD).SymID
                                        varray = findSymbol(SymID)
                                        If Len(varray) > 1 Then
                                            pvarray = Split(varray, "|")
                                            LT = pvarray(0)
                                            RT = pvarray(1)
                                        End If
                                    End If
                                    If CodeFound = 1 Then Exit For
                                End If
                            Next lepinnerWD
                            lDelta = 0

                            ' The second pass repeats the match only to take the code text, and it
                            ' skips codes that are empty; the Exit For keeps just the first match.
                            For lepinnerWD = 0 To (AllCodes.Count - 1) Step 1
                                System.Windows.Forms.Application.DoEvents()
                                DonechkCode = StrComp(UCase(AllCDs(i)), UCase(AllCodes(lepinnerWD).Code), CompareMethod.Text)
                                If DonechkCode = 0 And AllCodes(lepinnerWD).Code <> "" Then
                                    UnderLn = UnderLn & " " & AllCodes(lepinnerWD).Code
                                    lDelta = 1
                                    If lDelta = 1 Then Exit For
                                End If
                            Next lepinnerWD

                            If lDelta = 1 Then
                                TxtStr = Trim(UnderLn)
                            Else
                                TxtStr = Trim(AllDesc(i))
                            End If
                        Else
                            ' Without MatchCode, the same first-match search picks the symbol, and
                            ' it runs only when AllCodes is set.
                            UnderLn = ""
                            CodeFound = 0
                            If Not AllCodes Is Nothing Then
                                For lepinnerWD = 0 To (AllCodes.Count - 1) Step 1
                                    System.Windows.Forms.Application.DoEvents()
                                    DonechkCode = StrComp(UCase(AllCDs(i)), UCase(AllCodes(lepinnerWD).Code), CompareMethod.Text)
                                    If DonechkCode = 0 Then
                                        CodeFound = 1
                                        If bSymbol Then
                                            SymStr = AllCodes(lepinnerWD).Code
                                            SymID = AllCodes(lepinnerWD).SymID
                                            varray = findSymbol(SymID)
                                            If Len(varray) > 1 Then
                                                pvarray = Split(varray, "|")
                                                LT = pvarray(0)
                                                RT = pvarray(1)
                                            End If
                                        End If
                                        If CodeFound = 1 Then Exit For
                                    End If
                                Next lepinnerWD
                            End If

                            If CodeFound = 1 Then
                                lDelta = 0
                                If Not AllCodes Is Nothing Then
                                    For lepinnerWD = 0 To (AllCodes.Count - 1) Step 1
                                        System.Windows.Forms.Application.DoEvents()
                                        DonechkCode = InStr(1, AllCDs(i), AllCodes(lepinnerWD).Code, CompareMethod.Text)
                                        If DonechkCode > 0 Then
                                            If Len(AllCDs(i)) = Len(AllCodes(lepinnerWD).Code) Then
                                                UnderLn = UnderLn & " " & AllCodes(lepinnerWD).Code
                                            Else
                                                If DonechkCode > 1 Then
                                                    UnderLn = UnderLn & " " & Left(AllCDs(i), DonechkCode - 1) & AllCodes(lepinnerWD).Code & Right(AllCDs(i), Len(AllCDs(i)) - Len(AllCodes(lepinnerWD).Code) - DonechkCode + 1)
                                                Else
                                                    UnderLn = UnderLn & " " & AllCodes(lepinnerWD).Code & Right(AllCDs(i), Len(AllCDs(i)) - Len(AllCodes(lepinnerWD).Code))
                                                End If
                                            End If
                                            lDelta = 1
                                            If lDelta = 1 Then Exit For
                                        End If
                                    Next lepinnerWD

                                    If lDelta = 1 Then TxtStr = UnderLn Else TxtStr = AllDesc(i)
                                End If
                            End If

                            TxtStr = Trim(AllDesc(i))
                        End If

                        ' A first row at the alignment's begin station goes to PrevXY; every other
                        ' row gets a position measured from newptBuff.
                        If i = 0 And AllEQStas(i) = AlignBegSta Then
                            BegXY = PrevXY
                        Else

                            ' With NotUseWhiteSpace the labels are spaced by count, not by
                            ' station: each goes prevDlb × (i − currNo) from the anchor. When
                            ' dlDist is off, each type 0 row after the first raises currNo, so it
                            ' takes the same slot as the row before it. Example: prevDlb 0.1 and i
                            ' = 5 with one such row give 0.4. The reverse direction steps toward
                            ' −X, as in the station branch.
                            If bNotUseWhiteSpace Then
                                If AllTypes(i) = 0 And Not dlDist And i > 0 Then currNo = currNo + 1
                                lenSta = i - currNo
                                newStaLength = prevDlb * lenSta
                                If Direction = True Then
                                    If i = 0 And AllEQStas(i) = AlignBegSta Then
                                        newVectorEnd = BSD_Acad_Utilities.PolarPoint(newptBuff, 0.0, 0.0)
                                    Else
                                        newVectorEnd = BSD_Acad_Utilities.PolarPoint(newptBuff, 0.0, newStaLength)
                                    End If
                                Else
                                    If i = 0 And AllEQStas(i) = AlignBegSta Then
                                        newVectorEnd = BSD_Acad_Utilities.PolarPoint(newptBuff, BSD_Cmath.D2R(180), 0.0)
                                    Else
                                        newVectorEnd = BSD_Acad_Utilities.PolarPoint(newptBuff, BSD_Cmath.D2R(180), newStaLength)
                                    End If

                                End If

                            Else
                                ' Station spacing: the label goes (station − BegSta) from the
                                ' anchor, divided by SF1 when SF was forced to 1. Example: station
                                ' 1250, BegSta 1000 and SF1 100 give 2.5 units.
                                If bViewportScale Then
                                    newStaLength = (CDbl(LnSta) - BegSta)
                                Else
                                    newStaLength = (CDbl(LnSta) - BegSta) / SF1
                                End If
                                If Direction = True Then
                                    If i = 0 And AllEQStas(i) = AlignBegSta Then
                                        newVectorEnd = BSD_Acad_Utilities.PolarPoint(newptBuff, 0.0, 0.0)
                                    Else
                                        newVectorEnd = BSD_Acad_Utilities.PolarPoint(newptBuff, 0.0, newStaLength)
                                    End If
                                Else
                                    If i = 0 And AllEQStas(i) = AlignBegSta Then
                                        newVectorEnd = BSD_Acad_Utilities.PolarPoint(newptBuff, BSD_Cmath.D2R(180), 0.0)
                                    Else
                                        newVectorEnd = BSD_Acad_Utilities.PolarPoint(newptBuff, BSD_Cmath.D2R(180), newStaLength)
                                    End If
                                End If

                                lVector(0) = newptBuff(0)
                                lVector(1) = newptBuff(1)
                                lVector(2) = newptBuff(2)

                                ' Overlap push in the +X layout: a label closer than one text
                                ' height × SF to the previous label's x moves right by the
                                ' shortfall plus half a step. Example: previous x 5, txtHeight
                                ' 0.06, SF 1, prevDlb 0.09 and a new x of 5.02 give 5.02 + 0.04 +
                                ' 0.045 = 5.105. CurrentTextXY is (0, 0, 0) until text is drawn.
                                If Direction Then
                                    If newVectorEnd(0) < CurrentTextXY(0) + txtHeight * SF Then
                                        Dim gapToText As Double = (CurrentTextXY(0) + txtHeight * SF) - newVectorEnd(0)
                                        newVectorEnd(0) = newVectorEnd(0) + gapToText + prevDlb * 0.5
                                    End If
                                Else
                                    ' In the −X layout the push goes left and skips the first row.
                                    ' Example: previous x 5 and a new x of 4.98 give 4.98 − 0.04 −
                                    ' 0.045 = 4.895. The angle from the anchor to the moved point
                                    ' is then measured again.
                                    If newVectorEnd(0) > CurrentTextXY(0) - txtHeight * SF And i <> 0 Then
                                        Dim gapToText As Double = newVectorEnd(0) - (CurrentTextXY(0) - txtHeight * SF)
                                        newVectorEnd(0) = newVectorEnd(0) - gapToText - prevDlb * 0.5

                                    End If
                                    pVector(0) = newVectorEnd(0)
                                    pVector(1) = newVectorEnd(1)
                                    pVector(2) = newVectorEnd(2)
                                    pAngle = BSD_Acad_Utilities.AngleFromXAxis(lVector, pVector)
                                    ActDelta = BSD_Cmath.CalcDelta(pActDelta, pAngle, False)

                                End If

                                ' Unless AlignProfile is on, ptV2 becomes the row's survey point
                                ' (AllXs, AllYs, AllZs). It is translated from World to display
                                ' coordinates and then to paper-space coordinates. MSpace is
                                ' switched on first, so the translation goes through the active
                                ' viewport.
                                If Not MakeLineEnds Then
                                    ptV2(0) = CDbl(AllXs(i))
                                    ptV2(1) = CDbl(AllYs(i))
                                    ptV2(2) = CDbl(AllZs(i))
                                    Dim UnitVector As Object = ptV2
                                    Dim vbuff As Object
                                    Dim ut As Autodesk.AutoCAD.Interop.AcadUtility = ThisDrawing.Utility
                                    ThisDrawing.MSpace = True
                                    Dim xp1 As AcadPViewport = ThisDrawing.ActivePViewport
                                    vbuff = ut.TranslateCoordinates(UnitVector, AcCoordinateSystem.acWorld, AcCoordinateSystem.acDisplayDCS, 0)
                                    vbuff = ut.TranslateCoordinates(vbuff, AcCoordinateSystem.acDisplayDCS, AcCoordinateSystem.acPaperSpaceDCS, 0)

                                    VbuffX = vbuff(0)
                                    CurrntTxtX = 0
                                    ' For any row after the first, or a first row past BegSta +
                                    ' 0.25, the station-based x is replaced by one of three
                                    ' values: the point's paper x (VbuffX), half a step left of
                                    ' it, or the spot just after the previous label. Example:
                                    ' previous label at x 3.0 in BegXY and CurrentTextXY,
                                    ' txtHeight 0.06, SF 1, prevDlb 0.09, VbuffX 4.0 and computed
                                    ' x 4.2. The previous label ends at 3.105, CurrntTxtX = 0.105
                                    ' / 0.09 ≈ 1.17 exceeds prevDlb, so the label goes to 3.955.
                                    If i > 0 Or AllStas(i) >= BegSta + 0.25 Then

                                        If newVectorEnd(0) - (CurrentTextXY(0) + txtHeight * SF + prevDlb * 0.5) > prevDlb Then CurrntTxtX = Math.Abs((BegXY(0) - (CurrentTextXY(0) + txtHeight * SF + prevDlb * 0.5)) / prevDlb)

                                        If newVectorEnd(0) > VbuffX And CurrentTextXY(0) + txtHeight * SF + prevDlb * 0.5 < VbuffX Then
                                            If CurrntTxtX > prevDlb Then newVectorEnd(0) = VbuffX - (prevDlb * 0.5) Else newVectorEnd(0) = VbuffX
                                        Else
                                            If CurrentTextXY(0) = 0.0 Then newVectorEnd(0) = VbuffX Else newVectorEnd(0) = (CurrentTextXY(0) + txtHeight * SF + (prevDlb * 0.5))
                                        End If
                                    End If
                                End If

                            End If
                            ' BegXY now takes the computed position. The drawing code below may
                            ' move it further when a label wraps, and the next row's overlap test
                            ' reads CurrentTextXY, not BegXY.
                            BegXY = newVectorEnd

                        End If

                        ' Type 0 rows are rewritten unless their text contains BEGIN or END. The
                        ' new text is either the PI symbol alone or, with IncludeDef, a rebuilt
                        ' angle string.
                        If AllTypes(i) = 0 Then

                            If Not TxtStr.Contains("BEGIN") Then
                                If Not TxtStr.Contains("END") Then
                                    If Not IsNothing(TxtStr) Then

                                        ThisDrawing.Layers.Add(Trim(LnTxtLayer))

                                        ' Only the first "d", matched ignoring case, becomes %%d,
                                        ' AutoCAD's degree-sign code. For example, 12d30' becomes
                                        ' 12%%d30'.
                                        If InStr(1, TxtStr, "d", CompareMethod.Text) > 0 Then
                                            Newrot = TxtStr
                                            TxtStr = Mid(Newrot, 1, InStr(1, TxtStr, "d", CompareMethod.Text) - 1) & "%%d" & Mid(Newrot, InStr(1, TxtStr, "d", CompareMethod.Text) + 1)
                                        End If

                                        If IsNothing(LnTxtSym) Or LnTxtSym = " " Then
                                            LnTxtSym = Left(StaOut, 6)
                                        End If

                                        ' Without IncludeDef the label text is only the PI symbol
                                        ' (default "<"), and FmtSta2 is worked out again by the
                                        ' same rules as above.
                                        If Not bInclDefault Then
                                            If bAlignDirect Then
                                                If ProjUnits = 1 Or ProjUnits = 4 Then
                                                    FmtSta2 = Format(AllEQStas(i) / 1000, TmpStr)
                                                Else
                                                    FmtSta2 = Format(AllEQStas(i) / 5280, TmpStr)
                                                End If
                                            Else
                                                If AllTypes(i) = 0 Then
                                                    If pishowinsym Then
                                                        FmtSta2 = Format(AllEQStas(i), pDscBrk)
                                                    Else
                                                        FmtSta2 = ""
                                                    End If
                                                Else
                                                    FmtSta2 = Format(AllEQStas(i), TmpStr)
                                                End If
                                            End If
                                            TxtStr = LnTxtSym
                                        Else
                                            ' With IncludeDef the text is split at the first "<".
                                            ' The part before it is kept, and the character right
                                            ' after it is dropped. The angle runs up to the last
                                            ' double quote. The side suffix comes from LT or RT
                                            ' found in the text, else its last three characters.
                                            ' Anything more than four characters past the quote is
                                            ' kept as sLong.
                                            If TxtStr.Contains("LT") And Not IsNothing(LnDropSuffix) Then
                                                sAngle = LnDropSuffix
                                            ElseIf TxtStr.Contains("RT") And Not IsNothing(LnRDropSuffix) Then
                                                sAngle = LnRDropSuffix
                                            Else
                                                sAngle = Right(TxtStr, 3)
                                            End If
                                            ' The text must contain "<", since Left with a length
                                            ' of −1 throws. Example: PI1< 12%%d30'15" RT 40 gives
                                            ' sCbrk PI1, AngTxt 12%%d30'15", sAngle the PIRSuffix
                                            ' text (default RT.) and sLong 40. Joined without
                                            ' spaces that is PI1<12%%d30'15"RT.40 when the symbol
                                            ' is "<".
                                            sCbrk = Left(TxtStr, InStr(1, TxtStr, "<", CompareMethod.Text) - 1)
                                            AngTxt = Right(TxtStr, Len(TxtStr) - InStr(1, TxtStr, "<", CompareMethod.Text) - 1)

                                            AngTxt = AngTxt.Substring(0, AngTxt.LastIndexOf("""") + 1)
                                            If TxtStr.Length - 1 > TxtStr.LastIndexOf("""") + 4 Then
                                                sLong = Right(TxtStr, TxtStr.Length - TxtStr.LastIndexOf("""") - 5)
                                            Else
                                                sLong = ""
                                            End If


                                            ' PIFormat reformats the angle through
                                            ' FormatSurveyAngletoDDmmss with the PIFormatdropSS
                                            ' flag; an empty angle becomes "00.0000".
                                            If bCBline Then
                                                If Len(AngTxt) > 0 Then
                                                    AngTxt = FormatSurveyAngletoDDmmss(AngTxt, pistaSS)
                                                Else
                                                    AngTxt = "00.0000"
                                                End If
                                            End If
                                            ' When the angle has a double quote after its first
                                            ' character, PIFormatdropSS takes the three characters
                                            ' after the first apostrophe and removes them wherever
                                            ' they occur. For example, 12%%d30'15" loses 15" and
                                            ' becomes 12%%d30'.
                                            If pistaSS Then
                                                If AngTxt.ToString.IndexOf("""") > 0 Then
                                                    Dim sSub As String = AngTxt.ToString.Substring(AngTxt.ToString.IndexOf("'") + 1, 3)
                                                    AngTxt = AngTxt.ToString.Replace(sSub, "")
                                                End If
                                            End If
                                            ' IncludeSpaces puts one space between the five parts,
                                            ' giving PI1 < 12%%d30'15" RT. 40 for the example
                                            ' above.
                                            If bIncludeSpaces Then
                                                TxtStr = (sCbrk & " " & LnTxtSym & " " & AngTxt & " " & sAngle & " " & sLong)
                                            Else
                                                TxtStr = (sCbrk & LnTxtSym & AngTxt & sAngle & sLong)
                                            End If


                                        End If


                                    End If
                                End If
                            End If
                        End If

                        ' Every "/sta " marker, trailing space included, is removed; a "/sta" at
                        ' the very end of the text has no following space and stays.
                        If TxtStr.Contains("/sta") Then TxtStr = TxtStr.Replace("/sta ", "")

                        ' Upper may come back as 1 or as True, so both are tested. The description
                        ' is uppercased here, and the whole label is uppercased again after
                        ' assembly.
                        If UpperD = 1 Or UpperD = True Then TxtStr = UCase(TxtStr)
                        Underlns = ""
                        ' %%u is AutoCAD's underline toggle; it is put in front of type 0 labels
                        ' when PIUnderline is on.
                        If LnUnderline = True And AllTypes(i) = 0 Then
                            Underlns = "%%u"
                        End If
                        ' Label layout by FmtSta: 0 to 6 include the station and 7 to 10 leave it
                        ' out. 1 puts the description first. 5 and 9 drop the offset when it is
                        ' near zero and add DescPrefix otherwise. 6 and 10 append three spaces and
                        ' the point number when there is one. Any other value keeps the StaWDs of
                        ' the previous row.
                        Select Case FmtSta
                            Case 0

                                ' Example for FmtSta 0 with no prefix: FmtSta2 "12+50.00", OutStr
                                ' of two spaces, TxtStr "EP" and OffTxt ", 12.3LT." give "12+50.00
                                ' EP, 12.3LT.".
                                If Trim(ProjStaStr) = "" Then
                                    StaWDs = FmtSta2 & OutStr & Trim(TxtStr) & OffTxt
                                Else
                                    StaWDs = Trim(ProjStaStr) & " " & FmtSta2 & OutStr & Trim(TxtStr) & OffTxt
                                End If
                            Case 1
                                If Trim(ProjStaStr) = "" Then
                                    StaWDs = OutStr & Trim(TxtStr) & " " & FmtSta2 & OffTxt
                                Else
                                    StaWDs = Trim(ProjStaStr) & OutStr & Trim(TxtStr) & " " & FmtSta2 & OffTxt
                                End If
                            Case 2
                                If Trim(ProjStaStr) = "" Then
                                    StaWDs = FmtSta2 & OutStr & Trim(TxtStr) & OffTxt
                                Else
                                    StaWDs = FmtSta2 & " " & ProjStaStr & OutStr & Trim(TxtStr) & OffTxt
                                End If
                            Case 3
                                If Trim(ProjStaStr) = "" Then
                                    StaWDs = FmtSta2 & OutStr & Trim(TxtStr) & OffTxt
                                Else
                                    StaWDs = ProjStaStr & " " & FmtSta2 & OutStr & Trim(TxtStr) & Trim(OffTxt)
                                End If
                            Case 4
                                If Trim(ProjStaStr) = "" Then
                                    StaWDs = FmtSta2 & OutStr & Trim(TxtStr) & OffTxt
                                Else
                                    StaWDs = FmtSta2 & " " & Trim(ProjStaStr) & OutStr & Trim(TxtStr) & Trim(OffTxt)
                                End If
                            Case 5
                                ' Offsets inside ±0.01 get the short form. Otherwise the station,
                                ' prefix, offset text and DescPrefix all come before the
                                ' description.
                                If AllOffs(i) < 0.01 And AllOffs(i) > -0.01 Then
                                    StaWDs = FmtSta2 & OutStr & Trim(TxtStr)
                                Else
                                    StaWDs = FmtSta2 & " " & ProjStaStr & OffTxt & DscStr & OutStr & Trim(TxtStr)
                                End If
                            Case 6
                                ' An AllPnts(i) of length 0 means no point number is appended.
                                If Len(AllPnts(i)) < 1 Then
                                    If Trim(ProjStaStr) = "" Then
                                        StaWDs = FmtSta2 & OutStr & Trim(TxtStr) & OffTxt
                                    Else
                                        StaWDs = Trim(ProjStaStr) & " " & FmtSta2 & OutStr & Trim(TxtStr) & OffTxt
                                    End If
                                Else
                                    If Trim(ProjStaStr) = "" Then
                                        StaWDs = FmtSta2 & OutStr & Trim(TxtStr) & OffTxt & "   " & AllPnts(i)
                                    Else
                                        StaWDs = Trim(ProjStaStr) & " " & FmtSta2 & OutStr & Trim(TxtStr) & OffTxt & "   " & AllPnts(i)
                                    End If
                                End If
                            Case 7
                                If Trim(ProjStaStr) = "" Then
                                    StaWDs = OutStr & Trim(TxtStr) & OffTxt
                                Else
                                    StaWDs = Trim(ProjStaStr) & OutStr & Trim(TxtStr) & OffTxt
                                End If
                            Case 8
                                If Trim(ProjStaStr) = "" Then
                                    StaWDs = OutStr & Trim(TxtStr) & OffTxt
                                Else
                                    StaWDs = Trim(ProjStaStr) & OutStr & Trim(TxtStr) & Trim(OffTxt)
                                End If
                            Case 9
                                If AllOffs(i) < 0.01 And AllOffs(i) > -0.01 Then
                                    StaWDs = OutStr & Trim(TxtStr)
                                Else
                                    StaWDs = ProjStaStr & OffTxt & " " & DscStr & OutStr & Trim(TxtStr)
                                End If
                            Case 10
                                If Len(AllPnts(i)) < 1 Then
                                    If Trim(ProjStaStr) = "" Then
                                        StaWDs = OutStr & Trim(TxtStr) & OffTxt
                                    Else
                                        StaWDs = Trim(ProjStaStr) & OutStr & Trim(TxtStr) & OffTxt
                                    End If
                                Else
                                    If Trim(ProjStaStr) = "" Then
                                        StaWDs = OutStr & Trim(TxtStr) & OffTxt & "   " & AllPnts(i)
                                    Else
                                        StaWDs = Trim(ProjStaStr) & OutStr & Trim(TxtStr) & OffTxt & "   " & AllPnts(i)
                                    End If
                                End If
                        End Select

                        'Make text Upper
                        If UpperD = 1 Or UpperD = True Then StaWDs = UCase(StaWDs)

                        'Check for wrapped text
                        '-------------------------------------------------
                        numChars = 0
                        ' Station-style wrapping: numChars is reset to 0 first, so an earlier
                        ' row's wrap does not carry over. WrapString fills WrappedDesc and returns
                        ' numChars, which the drawing loops use as the last line index (0 To
                        ' numChars). A nonzero count also sets lineoffset from getnewline.
                        If bWrappedTxt And maxchars > 1 Then

                            numChars = WrapString(StaWDs, WrappedDesc, maxchars)
                            If numChars Then
                                lineoffset = getnewline(StaWDs, txtHeight * SF)
                            End If
                        End If


                        ' The xdata is rebuilt for each label and handed to DrawText with each
                        ' text. AddRegAppTableRec makes sure the application name is registered,
                        ' which AutoCAD requires before xdata using it can be stored.
                        resbuf = New ResultBuffer
                        resbuf.Add(New TypedValue(1001, "AD_SHT032404STATION"))
                        resbuf.Add(New TypedValue(1000, DwgDB))
                        resbuf.Add(New TypedValue(1000, alignID))
                        resbuf.Add(New TypedValue(1000, ind))

                        ' ensure the needed RegApp is present
                        BSD_Acad_Utilities.AddRegAppTableRec("AD_SHT032404STATION")

                        'Draw the Stationing
                        '---------------------------------------------
                        adjPTV = BegXY

                        rsGS = New ADODB.Recordset
                        TextStyle = New BSD_TextStyle
                        TextStyleB = New BSD_TextStyle
                        ' Text mode: type 0 rows take the PI layer and set intOff and ndx to 1.
                        ' intOff later picks the layer of the ProjUnits 3 label.
                        If Not cbUseBlock Then
                            If AllTypes(i) = 0 Then
                                layr = LnTxtLayer
                                intOff = 1
                                ndx = 1
                            Else
                                layr = txtLayr
                                intOff = 0
                            End If

                            ' A description containing "[DELETE ME]", ignoring case, draws an
                            ' empty text at the label position and leaves CurrentTextXY unchanged.
                            If InStr(1, AllDesc(i), "[DELETE ME]", CompareMethod.Text) > 0 Then
                                txtExt = oDraw.DrawStationText(ThisDrawing.ActiveLayout.Name, BegXY, ThisDrawing.ActiveTextStyle.Name, "", txtHeight * SF, BSD_Cmath.D2R(actextAngle), totxtwidth, layr, args, vals, ObjIDs, JstTxt, StaTxtStyle.Oblique, "")
                            Else

                                ' Rows of type 4 look up a text style by their code in the Code
                                ' table, and types 2 and 21 by layer name in the Layer table.
                                ' Every other non-zero type uses the station style.
                                If AllTypes(i) <> 0 Then
                                    If AllTypes(i) = 4 Then
                                        oText = Nothing
                                        sSQL = "Select TSYMID from [Code] where [Code] = ?"
                                        If globalDbs.State = ADODB.ObjectStateEnum.adStateClosed Then
                                            Call globalDbs.Open(DwgDB)
                                        End If
                                        Dim cmdGS As New ADODB.Command
                                        cmdGS.ActiveConnection = globalDbs
                                        cmdGS.CommandText = sSQL
                                        ' The code is bound as a parameter with a size of at least
                                        ' 1, so an empty code still gives a valid length; & ""
                                        ' turns Nothing into an empty string.
                                        cmdGS.Parameters.Append(cmdGS.CreateParameter("Code", ADODB.DataTypeEnum.adVarWChar, ADODB.ParameterDirectionEnum.adParamInput, Math.Max(1, Len(AllCDs(i))), AllCDs(i) & ""))
                                        rsGS.Open(cmdGS, , ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockOptimistic)
                                        ' A keyset cursor reports RecordCount. Only exactly one
                                        ' match with a non-null TSYMID above 0 switches to that
                                        ' stored style; any other result falls back to the station
                                        ' style.
                                        If rsGS.RecordCount = 1 Then
                                            If Not IsDBNull(rsGS.Fields("TSYMID").Value) Then
                                                LStr = CLng(rsGS.Fields("TSYMID").Value)
                                                If LStr > 0 Then
                                                    TextStyle = GetTextStyle(LStr)
                                                    If Not IsNothing(TextStyle) Then
                                                        ' A stored style with Wrap on and Chars above 1
                                                        ' rewraps the label with its own limit, replacing
                                                        ' the station-style wrap result.
                                                        If TextStyle.Wrap And CInt(TextStyle.Chars) > 1 Then
                                                            numChars = WrapString(StaWDs, WrappedDesc, CInt(TextStyle.Chars))
                                                            If numChars Then
                                                                lineoffset = getnewline(StaWDs, txtHeight * SF)
                                                                ' The first wrapped line goes at BegXY. Each later
                                                                ' line steps lineoffset along the text angle when
                                                                ' that angle is under 80°, otherwise along +X or −X
                                                                ' by Direction. Example: angle 90, Direction True,
                                                                ' lineoffset 0.1 and start x 2.0 put lines at 2.0,
                                                                ' 2.1 and 2.2. An empty line ends the run and
                                                                ' returns BegXY to the last line drawn.
                                                                For linecnt = 0 To numChars
                                                                    If WrappedDesc(linecnt) = "" Then
                                                                        BegXY = CurrentTextXY
                                                                        Exit For
                                                                    End If
                                                                    layr = txtLayr
                                                                    intOff = 0
                                                                    If linecnt > 0 Then
                                                                        If actextAngle < 80.0 Then
                                                                            NxtXY = BSD_Acad_Utilities.PolarPoint(BegXY, BSD_Cmath.D2R(actextAngle), lineoffset)
                                                                        Else
                                                                            If Direction Then
                                                                                NxtXY = BSD_Acad_Utilities.PolarPoint(BegXY, BSD_Cmath.D2R(0), lineoffset)
                                                                            Else
                                                                                NxtXY = BSD_Acad_Utilities.PolarPoint(BegXY, BSD_Cmath.D2R(180), lineoffset)
                                                                            End If
                                                                        End If
                                                                        BegXY = NxtXY
                                                                    Else
                                                                        NxtXY = BegXY
                                                                    End If

                                                                    ' These DrawText calls always get a 90° rotation;
                                                                    ' actextAngle only decides how the wrapped lines
                                                                    ' step.
                                                                    oText = BSD_Acad_Utilities.DrawText(New Point3d(New Double() {NxtXY(0), NxtXY(1), 0}), Underlns & WrappedDesc(linecnt), False, TextStyle, SF, resbuf, BSD_Cmath.D2R(90), JstTxt)
                                                                    CurrentTextXY = BegXY

                                                                Next linecnt
                                                            Else
                                                                oText = BSD_Acad_Utilities.DrawText(New Point3d(New Double() {BegXY(0), BegXY(1), 0}), Underlns & StaWDs, False, TextStyle, SF, resbuf, BSD_Cmath.D2R(90), JstTxt)
                                                                CurrentTextXY = BegXY
                                                            End If
                                                        Else
                                                            oText = BSD_Acad_Utilities.DrawText(New Point3d(New Double() {BegXY(0), BegXY(1), 0}), Underlns & StaWDs, False, TextStyle, SF, resbuf, BSD_Cmath.D2R(90), JstTxt)
                                                            CurrentTextXY = BegXY
                                                        End If
                                                    End If
                                                    oText = Nothing
                                                Else
                                                    ' A TSYMID of 0 or less uses the station style with
                                                    ' the station wrap result computed earlier.
                                                    If numChars Then
                                                        lineoffset = getnewline(StaWDs, txtHeight * SF)
                                                        For linecnt = 0 To numChars
                                                            If WrappedDesc(linecnt) = "" Then
                                                                BegXY = CurrentTextXY
                                                                Exit For
                                                            End If
                                                            layr = txtLayr
                                                            intOff = 0
                                                            If linecnt > 0 Then
                                                                If actextAngle < 80.0 Then
                                                                    NxtXY = BSD_Acad_Utilities.PolarPoint(BegXY, BSD_Cmath.D2R(actextAngle), lineoffset)
                                                                Else
                                                                    If Direction Then
                                                                        NxtXY = BSD_Acad_Utilities.PolarPoint(BegXY, BSD_Cmath.D2R(0), lineoffset)
                                                                    Else
                                                                        NxtXY = BSD_Acad_Utilities.PolarPoint(BegXY, BSD_Cmath.D2R(180), lineoffset)
                                                                    End If
                                                                End If
                                                                BegXY = NxtXY
                                                            Else
                                                                NxtXY = BegXY
                                                            End If

                                                            oText = BSD_Acad_Utilities.DrawText(New Point3d(New Double() {NxtXY(0), NxtXY(1), 0}), Underlns & WrappedDesc(linecnt), False, StaTxtStyle, SF, resbuf, BSD_Cmath.D2R(90), JstTxt)
                                                            BegXY = NxtXY
                                                            CurrentTextXY = BegXY

                                                        Next linecnt
                                                    Else
                                                        oText = BSD_Acad_Utilities.DrawText(New Point3d(New Double() {BegXY(0), BegXY(1), 0}), Underlns & StaWDs, False, StaTxtStyle, SF, resbuf, BSD_Cmath.D2R(90), JstTxt)
                                                        CurrentTextXY = BegXY
                                                    End If
                                                    oText = Nothing
                                                End If
                                            Else
                                                ' A null TSYMID falls back to the station style in
                                                ' the same way.
                                                If numChars Then
                                                    lineoffset = getnewline(StaWDs, txtHeight * SF)
                                                    For linecnt = 0 To numChars
                                                        If WrappedDesc(linecnt) = "" Then
                                                            BegXY = CurrentTextXY
                                                            Exit For
                                                        End If
                                                        layr = txtLayr
                                                        intOff = 0
                                                        If linecnt > 0 Then
                                                            If actextAngle < 80.0 Then
                                                                NxtXY = BSD_Acad_Utilities.PolarPoint(BegXY, BSD_Cmath.D2R(actextAngle), lineoffset)
                                                            Else
                                                                If Direction Then
                                                                    NxtXY = BSD_Acad_Utilities.PolarPoint(BegXY, BSD_Cmath.D2R(0), lineoffset)
                                                                Else
                                                                    NxtXY = BSD_Acad_Utilities.PolarPoint(BegXY, BSD_Cmath.D2R(180), lineoffset)
                                                                End If
                                                            End If
                                                            BegXY = NxtXY
                                                        Else
                                                            NxtXY = BegXY
                                                        End If

                                                        oText = BSD_Acad_Utilities.DrawText(New Point3d(New Double() {NxtXY(0), NxtXY(1), 0}), Underlns & WrappedDesc(linecnt), False, StaTxtStyle, SF, resbuf, BSD_Cmath.D2R(90), JstTxt)
                                                        BegXY = NxtXY
                                                        CurrentTextXY = BegXY
                                                    Next linecnt
                                                Else
                                                    oText = BSD_Acad_Utilities.DrawText(New Point3d(New Double() {BegXY(0), BegXY(1), 0}), Underlns & StaWDs, False, StaTxtStyle, SF, resbuf, BSD_Cmath.D2R(90), JstTxt)
                                                    CurrentTextXY = BegXY
                                                End If
                                                oText = Nothing
                                            End If
                                        End If
                                        rsGS.Close()
                                    ElseIf AllTypes(i) = 2 Or AllTypes(i) = 21 Then
                                        oText = Nothing
                                        ' Types 2 and 21 repeat the type 4 logic with TextStyleB
                                        ' and the Layer table, moving BegXY and CurrentTextXY the
                                        ' same way as each line is drawn.
                                        sSQL = "Select TSYMID from [Layer] where [LayerName] = ?"
                                        If globalDbs.State = ADODB.ObjectStateEnum.adStateClosed Then
                                            Call globalDbs.Open(DwgDB)
                                        End If
                                        Dim cmdGS As New ADODB.Command
                                        cmdGS.ActiveConnection = globalDbs
                                        cmdGS.CommandText = sSQL
                                        cmdGS.Parameters.Append(cmdGS.CreateParameter("LayerName", ADODB.DataTypeEnum.adVarWChar, ADODB.ParameterDirectionEnum.adParamInput, Math.Max(1, Len(AllCDs(i))), AllCDs(i) & ""))
                                        rsGS.Open(cmdGS, , ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockOptimistic)
                                        If rsGS.RecordCount = 1 Then
                                            If Not IsDBNull(rsGS.Fields("TSYMID").Value) Then
                                                LStr = CLng(rsGS.Fields("TSYMID").Value)

                                                If LStr > 0 Then
                                                    TextStyleB = GetTextStyle(LStr)
                                                    If Not IsNothing(TextStyleB) Then
                                                        If TextStyleB.Wrap And CInt(TextStyleB.Chars) > 1 Then
                                                            numChars = WrapString(StaWDs, WrappedDesc, CInt(TextStyleB.Chars))
                                                            If numChars Then
                                                                lineoffset = getnewline(StaWDs, txtHeight * SF)
                                                                For linecnt = 0 To numChars
                                                                    If WrappedDesc(linecnt) = "" Then
                                                                        BegXY = CurrentTextXY
                                                                        Exit For
                                                                    End If
                                                                    layr = txtLayr
                                                                    intOff = 0
                                                                    If linecnt > 0 Then
                                                                        If actextAngle < 80.0 Then
                                                                            NxtXY = BSD_Acad_Utilities.PolarPoint(BegXY, BSD_Cmath.D2R(actextAngle), lineoffset)
                                                                        Else
                                                                            If Direction Then
                                                                                NxtXY = BSD_Acad_Utilities.PolarPoint(BegXY, BSD_Cmath.D2R(0), lineoffset)
                                                                            Else
                                                                                NxtXY = BSD_Acad_Utilities.PolarPoint(BegXY, BSD_Cmath.D2R(180), lineoffset)
                                                                            End If
                                                                        End If
                                                                        BegXY = NxtXY
                                                                    Else
                                                                        NxtXY = BegXY
                                                                    End If

                                                                    oText = BSD_Acad_Utilities.DrawText(New Point3d(New Double() {NxtXY(0), NxtXY(1), 0}), Underlns & WrappedDesc(linecnt), False, TextStyleB, SF, resbuf, BSD_Cmath.D2R(90), JstTxt)
                                                                    BegXY = NxtXY
                                                                    CurrentTextXY = BegXY

                                                                Next linecnt
                                                            Else
                                                                oText = BSD_Acad_Utilities.DrawText(New Point3d(New Double() {BegXY(0), BegXY(1), 0}), Underlns & StaWDs, False, TextStyleB, SF, resbuf, BSD_Cmath.D2R(90), JstTxt)
                                                                CurrentTextXY = BegXY

                                                            End If
                                                        Else
                                                            oText = BSD_Acad_Utilities.DrawText(New Point3d(New Double() {BegXY(0), BegXY(1), 0}), Underlns & StaWDs, False, TextStyleB, SF, resbuf, BSD_Cmath.D2R(90), JstTxt)
                                                            CurrentTextXY = BegXY

                                                        End If
                                                    End If
                                                    oText = Nothing
                                                Else
                                                    If numChars Then
                                                        lineoffset = getnewline(StaWDs, txtHeight * SF)
                                                        For linecnt = 0 To numChars
                                                            If WrappedDesc(linecnt) = "" Then
                                                                BegXY = CurrentTextXY
                                                                Exit For
                                                            End If
                                                            layr = txtLayr
                                                            intOff = 0
                                                            If linecnt > 0 Then
                                                                If actextAngle < 80.0 Then
                                                                    NxtXY = BSD_Acad_Utilities.PolarPoint(BegXY, BSD_Cmath.D2R(actextAngle), lineoffset)
                                                                Else
                                                                    If Direction Then
                                                                        NxtXY = BSD_Acad_Utilities.PolarPoint(BegXY, BSD_Cmath.D2R(0), lineoffset)
                                                                    Else
                                                                        NxtXY = BSD_Acad_Utilities.PolarPoint(BegXY, BSD_Cmath.D2R(180), lineoffset)
                                                                    End If
                                                                End If

                                                                BegXY = NxtXY
                                                            Else
                                                                NxtXY = BegXY
                                                            End If

                                                            oText = BSD_Acad_Utilities.DrawText(New Point3d(New Double() {NxtXY(0), NxtXY(1), 0}), Underlns & WrappedDesc(linecnt), False, StaTxtStyle, SF, resbuf, BSD_Cmath.D2R(90), JstTxt)
                                                            BegXY = NxtXY
                                                            CurrentTextXY = BegXY

                                                        Next linecnt
                                                    Else
                                                        oText = BSD_Acad_Utilities.DrawText(New Point3d(New Double() {BegXY(0), BegXY(1), 0}), Underlns & StaWDs, False, StaTxtStyle, SF, resbuf, BSD_Cmath.D2R(90), JstTxt)
                                                    End If
                                                    oText = Nothing
                                                End If
                                            Else
                                                If numChars Then
                                                    lineoffset = getnewline(StaWDs, txtHeight * SF)
                                                    For linecnt = 0 To numChars
                                                        If WrappedDesc(linecnt) = "" Then
                                                            BegXY = CurrentTextXY
                                                            Exit For
                                                        End If
                                                        layr = txtLayr
                                                        intOff = 0
                                                        If linecnt > 0 Then
                                                            If actextAngle < 80.0 Then
                                                                NxtXY = BSD_Acad_Utilities.PolarPoint(BegXY, BSD_Cmath.D2R(actextAngle), lineoffset)
                                                            Else
                                                                If Direction Then
                                                                    NxtXY = BSD_Acad_Utilities.PolarPoint(BegXY, BSD_Cmath.D2R(0), lineoffset)
                                                                Else
                                                                    NxtXY = BSD_Acad_Utilities.PolarPoint(BegXY, BSD_Cmath.D2R(180), lineoffset)
                                                                End If
                                                            End If

                                                            BegXY = NxtXY
                                                        Else
                                                            NxtXY = BegXY
                                                        End If

                                                        oText = BSD_Acad_Utilities.DrawText(New Point3d(New Double() {NxtXY(0), NxtXY(1), 0}), Underlns & WrappedDesc(linecnt), False, StaTxtStyle, SF, resbuf, BSD_Cmath.D2R(90), JstTxt)
                                                        BegXY = NxtXY
                                                        CurrentTextXY = BegXY
                                                    Next linecnt
                                                Else
                                                    oText = BSD_Acad_Utilities.DrawText(New Point3d(New Double() {BegXY(0), BegXY(1), 0}), Underlns & StaWDs, False, StaTxtStyle, SF, resbuf, BSD_Cmath.D2R(90), JstTxt)
                                                    CurrentTextXY = BegXY
                                                End If
                                                oText = Nothing
                                            End If
                                            rsGS.Close()
                                        Else
                                            ' Without a single matching layer row, the label is
                                            ' drawn in the station style.
                                            If numChars Then
                                                lineoffset = getnewline(StaWDs, txtHeight * SF)
                                                For linecnt = 0 To numChars
                                                    If WrappedDesc(linecnt) = "" Then
                                                        BegXY = CurrentTextXY
                                                        Exit For
                                                    End If
                                                    If AllTypes(i) = 0 Then
                                                        layr = LnTxtLayer
                                                        intOff = 1
                                                        ndx = 1
                                                    Else
                                                        layr = txtLayr
                                                        intOff = 0
                                                    End If
                                                    If linecnt > 0 Then
                                                        If actextAngle < 80.0 Then
                                                            NxtXY = BSD_Acad_Utilities.PolarPoint(BegXY, BSD_Cmath.D2R(actextAngle), lineoffset)
                                                        Else
                                                            If Direction Then
                                                                NxtXY = BSD_Acad_Utilities.PolarPoint(BegXY, BSD_Cmath.D2R(0), lineoffset)
                                                            Else
                                                                NxtXY = BSD_Acad_Utilities.PolarPoint(BegXY, BSD_Cmath.D2R(180), lineoffset)
                                                            End If
                                                        End If

                                                        BegXY = NxtXY
                                                    Else
                                                        NxtXY = BegXY
                                                    End If

                                                    oText = BSD_Acad_Utilities.DrawText(New Point3d(New Double() {NxtXY(0), NxtXY(1), 0}), Underlns & WrappedDesc(linecnt), False, StaTxtStyle, SF, resbuf, BSD_Cmath.D2R(90), JstTxt)
                                                    CurrentTextXY = BegXY
                                                Next linecnt
                                            Else
                                                oText = BSD_Acad_Utilities.DrawText(New Point3d(New Double() {BegXY(0), BegXY(1), 0}), Underlns & StaWDs, False, StaTxtStyle, SF, resbuf, BSD_Cmath.D2R(90), JstTxt)
                                                CurrentTextXY = BegXY
                                            End If
                                            oText = Nothing
                                            rsGS.Close()
                                        End If
                                    Else
                                        ' Other non-zero types draw with the station style, either
                                        ' wrapped or in one piece.
                                        If numChars Then
                                            lineoffset = getnewline(StaWDs, txtHeight * SF)
                                            For linecnt = 0 To numChars
                                                If WrappedDesc(linecnt) = "" Then
                                                    BegXY = CurrentTextXY
                                                    Exit For
                                                End If
                                                If AllTypes(i) = 0 Then
                                                    layr = LnTxtLayer
                                                    intOff = 1
                                                    ndx = 1
                                                Else
                                                    layr = txtLayr
                                                    intOff = 0

                                                End If
                                                If linecnt > 0 Then
                                                    If actextAngle < 80.0 Then
                                                        NxtXY = BSD_Acad_Utilities.PolarPoint(BegXY, BSD_Cmath.D2R(actextAngle), lineoffset)
                                                    Else
                                                        If Direction Then
                                                            NxtXY = BSD_Acad_Utilities.PolarPoint(BegXY, BSD_Cmath.D2R(0), lineoffset)
                                                        Else
                                                            NxtXY = BSD_Acad_Utilities.PolarPoint(BegXY, BSD_Cmath.D2R(180), lineoffset)
                                                        End If


                                                    End If

                                                    BegXY = NxtXY
                                                Else
                                                    NxtXY = BegXY
                                                End If

                                                oText = BSD_Acad_Utilities.DrawText(New Point3d(New Double() {NxtXY(0), NxtXY(1), 0}), Underlns & WrappedDesc(linecnt), False, StaTxtStyle, SF, resbuf, BSD_Cmath.D2R(90), JstTxt)
                                                BegXY = NxtXY
                                                CurrentTextXY = BegXY

                                            Next linecnt
                                        Else
                                            oText = BSD_Acad_Utilities.DrawText(New Point3d(New Double() {BegXY(0), BegXY(1), 0}), Underlns & StaWDs, False, StaTxtStyle, SF, resbuf, BSD_Cmath.D2R(90), JstTxt)
                                            CurrentTextXY = BegXY
                                        End If
                                        oText = Nothing
                                    End If
                                Else
                                    ' Type 0 rows go through DrawStationText with the PI style
                                    ' name, height × SF, angle, width and justification. Each call
                                    ' carries the args and vals xdata and adds the new object IDs
                                    ' to ObjIDs. The oblique angle still comes from the station
                                    ' style.
                                    If PIWrap And PIChars > 1 Then
                                        numChars = WrapString(StaWDs, WrappedDesc, PIChars)
                                        ' With PI wrapping on, a count below 1 draws one text.
                                        ' Otherwise each wrapped line steps by lineoffset, derived
                                        ' from the PI height, along PIAngle when it is under 80°
                                        ' or along X by Direction.
                                        If numChars < 1 Then
                                            txtExt = oDraw.DrawStationText(ThisDrawing.ActiveLayout.Name, BegXY, appName, Underlns & StaWDs, PIHeight * SF, BSD_Cmath.D2R(PIAngle), PIWidth, layr, args, vals, ObjIDs, JustPi, StaTxtStyle.Oblique, "")
                                            CurrentTextXY = BegXY
                                        Else
                                            lineoffset = getnewline(StaWDs, PIHeight * SF)
                                            For linecnt = 0 To numChars
                                                If WrappedDesc(linecnt) = "" Then
                                                    BegXY = CurrentTextXY
                                                    Exit For
                                                End If
                                                If AllTypes(i) = 0 Then
                                                    layr = LnTxtLayer
                                                    intOff = 1
                                                    ndx = 1
                                                Else
                                                    layr = txtLayr
                                                    intOff = 0
                                                End If
                                                If linecnt > 0 Then
                                                    If PIAngle < 80.0 Then
                                                        NxtXY = BSD_Acad_Utilities.PolarPoint(BegXY, BSD_Cmath.D2R(PIAngle), lineoffset)
                                                    Else
                                                        If Direction Then
                                                            NxtXY = BSD_Acad_Utilities.PolarPoint(BegXY, BSD_Cmath.D2R(0), lineoffset)
                                                        Else
                                                            NxtXY = BSD_Acad_Utilities.PolarPoint(BegXY, BSD_Cmath.D2R(180), lineoffset)
                                                        End If
                                                    End If
                                                    BegXY = NxtXY
                                                Else
                                                    NxtXY = BegXY
                                                End If

                                                txtExt = oDraw.DrawStationText(ThisDrawing.ActiveLayout.Name, NxtXY, appName, Underlns & WrappedDesc(linecnt), PIHeight * SF, BSD_Cmath.D2R(PIAngle), PIWidth, LnTxtLayer, args, vals, ObjIDs, JustPi, StaTxtStyle.Oblique, "")
                                                BegXY = NxtXY
                                                CurrentTextXY = BegXY
                                            Next linecnt
                                        End If
                                    Else
                                        txtExt = oDraw.DrawStationText(ThisDrawing.ActiveLayout.Name, BegXY, appName, Underlns & StaWDs, PIHeight * SF, BSD_Cmath.D2R(PIAngle), PIWidth, LnTxtLayer, args, vals, ObjIDs, JustPi, StaTxtStyle.Oblique, "")
                                        CurrentTextXY = BegXY
                                    End If
                                End If
                                ' CurrentTextXY ends on the last PI line drawn, which is the
                                ' position the next row's overlap push measures against.
                                CurrentTextXY = BegXY
                            End If
                        Else
                            ' Block mode inserts tbUseBlock at adjPTV and passes the description,
                            ' point number, formatted station, point id and elevation text for the
                            ' block to show; no text is drawn for the row.
                            oBlock = InsertPSStaBlock(tbUseBlock, adjPTV, SF, alignID, txtLayr, ind, TxtStr, (AllPnts(i)), FmtSta2, (AllPids(i)), PtHt)
                        End If


                        ' A symbol is inserted only when all four hold: symbols are on, this row's
                        ' code matched, findSymbol gave a second part, and SymID is above 0.
                        If bSymbol And CodeFound = 1 Then

                            If Len(RT) > 0 Then

                                If SymID > 0 Then
                                    If Direction = True Then
                                        SymPTV(0) = adjPTV(0) + midlineoff
                                    Else

                                        If numChars < 1 Then
                                            SymPTV(0) = adjPTV(0) + midlineoff
                                        ElseIf numChars = 1 Then
                                            SymPTV(0) = adjPTV(0) + midlineoff * 4
                                        ElseIf numChars = 2 Then
                                            SymPTV(0) = adjPTV(0) + midlineoff * 6.5
                                        ElseIf numChars = 3 Then
                                            SymPTV(0) = adjPTV(0) + midlineoff * 9
                                        ElseIf numChars = 4 Then
                                            SymPTV(0) = adjPTV(0) + midlineoff * 11
                                        ElseIf numChars = 5 Then
                                            SymPTV(0) = adjPTV(0) + midlineoff * 13.5
                                        End If
                                    End If
                                    ' The symbol sits 0.75 text heights × SF left of the label's
                                    ' first-line position and half a symbol height × SF below it.
                                    ' Example: a label at (5, 2) with txtHeight 0.06, SymPrec 0.5
                                    ' and SF 1 gives (4.955, 1.75). The symbol is scaled by SF ×
                                    ' SymScale.
                                    SymPTV(0) = adjPTV(0) - txtHeight * 0.75 * SF
                                    SymPTV(1) = adjPTV(1) - SymPrec * SF / 2
                                    SymPTV(2) = 0

                                    InsertPSSymbol(LT & ".dwg", SymPTV, SF * lSymScale, RT, args, vals, "")

                                End If
                            End If
                        End If
                        ' RT is cleared so that a later row with no code match cannot insert this
                        ' row's symbol; LT is left as is, but the insert needs RT.
                        RT = ""

                        ' ProjUnits 3 adds a second bracketed label: the station and offset ×
                        ' 0.3048 in "##0+000.00" form. For example, station 1000 becomes
                        ' [0+304.80], and an offset of −10 adds eight spaces and [0+003.05]. An
                        ' offset within ±0.01 just closes the bracket.
                        If ProjUnits = 3 Then
                            If AllOffs(i) < -0.01 Then
                                OffTxt = "]        [" & Format(Math.Abs(AllOffs(i) * 0.3048), "##0+000.00") & "]"
                            ElseIf AllOffs(i) > 0.01 Then
                                OffTxt = "]        [" & Format(Math.Abs(AllOffs(i) * 0.3048), "##0+000.00") & "]"
                            Else
                                OffTxt = "]"
                            End If

                            FmtSta2 = "[" & Format(AllEQStas(i) * 0.3048, "##0+000.00") & OffTxt

                            ' intOff, set above, picks the PI layer for type 0 rows. The second
                            ' label uses the active text style, and BegXY then steps one prevDlb
                            ' along +X.
                            If intOff = 1 Then
                                layr = LnTxtLayer
                            Else
                                layr = txtLayr
                            End If

                            If UpperD = 1 Or UpperD = True Then FmtSta2 = UCase(FmtSta2)
                            txtExt = oDraw.DrawStationText(ThisDrawing.ActiveLayout.Name, BegXY, ThisDrawing.ActiveTextStyle.Name, Underlns & FmtSta2, txtHeight * SF, BSD_Cmath.D2R(actextAngle), totxtwidth, layr, args, vals, ObjIDs, JstTxt, StaTxtStyle.Oblique, "")
                            CurrentTextXY = BegXY
                            BegXY = BSD_Acad_Utilities.PolarPoint(BegXY, 0, prevDlb)

                        End If

                        ' pPTV becomes this row's point for the next row's angle: the survey point
                        ' when the snap step ran, otherwise the computed alignment point.
                        pPTV(0) = ptV2(0)
                        pPTV(1) = ptV2(1)
                        pPTV(2) = ptV2(2)
                        prevSta = LnSta
                    End If
                Next i
            End If

            ' DoEvents lets pending window messages run before oDraw is disposed on the normal
            ' exit.
            System.Windows.Forms.Application.DoEvents()
            oDraw.Dispose()

        Catch ex As Exception
            ' The message box is application-modal with no title, and the exception is not
            ' rethrown.
            MsgBox(ex.Message, MsgBoxStyle.ApplicationModal, Nothing)
            oDraw.Dispose()
        End Try

        Return iRet

    End Function
#End Region


End Class
