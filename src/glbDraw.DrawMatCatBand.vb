' Draws one sheet's material band into paper space from the material rows that
' `glbu1.ReadMatBySheet` returns for a category and sheet. It first reads the band settings and
' loads up to four text styles: station, distance, bubble and description. Each loaded style gets
' its text style and layer. Each row's start and end go through `findXDist` to become plan
' positions along the band. From those positions the method draws, by `EventType` and `def`,
' either symbols with station text or coloured segments with separators and station labels, plus
' bubbles, distance and description text. Every entity gets the same XData tag. With `EventType`
' 0, match lines and sheet start and end stations bracket the rows.
Imports Autodesk.AutoCAD.Interop
Imports Autodesk.AutoCAD.Interop.Common
Imports System.Runtime.InteropServices


Partial Public Class glbDraw

    ''' <summary>
    ''' `pt`, `IPt`, `FDPt` and `LDPt` are base points that each row offsets along the band
    ''' direction by its plan position. `sht` must supply `Beg_Sta`, `Beg_Staeq`, `End_Sta`,
    ''' `End_Staeq` and `Scale`. `EventType` 1 draws symbols and any other value draws linear
    ''' segments. `def` = 1 picks the alternate segment layout. `DrawItem` &gt; 0 adds bubble
    ''' labels. `UPDown` picks the nearer label offsets. `SF` and `TextGap` are ByRef and are
    ''' overwritten here, so the caller's variables change.
    ''' </summary>
    Public Function DrawMatCatBand(ByVal pt As Object, ByRef AlignDir As Boolean, ByRef MatCat As String, ByRef layer As String, ByRef rad As Double, ByRef SID As Integer, ByRef SF As Double, ByRef AutoNum As Boolean, ByRef Height As Double, _
                               ByRef EventType As Short, ByRef i As Short, ByVal IPt As Object, ByRef wdth As Double, ByRef def As Short, ByRef TextGap As Double, ByRef DrawItem As Integer, ByRef UPDown As Boolean, ByVal FDPt As Object, _
                               ByVal LDPt As Object, ByRef distance As Double, ByVal sht As DataRow) As Integer

        ' Holds the description text entity for the current row. It is declared outside the Try,
        ' so it lives for the whole call and is cleared after each use.
        Dim objText1 As AcadText

        ' Every Exit Try below ends the drawing, and any exception ends it with its message shown
        ' by the Catch at the end. Entities already added stay in paper space.
        Try

            Dim VertGap As Double
            Dim VertGapOther As Double
            Dim VertGapPoints As Double
            Dim TGVertGapAll As Boolean

            Dim Bubble_Gap As Double
            ' Band layout values come from the `MatTable1` section, and station text values from
            ' `MaterialStations`. Each value is read once, before anything is drawn, and stays
            ' fixed for every row of the loop.
            Bubble_Gap = US.GetSettings("AlignmentDB", "MatTable1", "BubbleGap", 0.0, "<DEFAULT>", "<NA>")

            Dim DimLayer As String
            DimLayer = US.GetSettings("AlignmentDB", "MatTable1", "DimLayer", "DIM", "<DEFAULT>", "<NA>")

            Dim DimStyle As String
            DimStyle = US.GetSettings("AlignmentDB", "MatTable1", "DimStyle", "Length Above Bubble", "<DEFAULT>", "<NA>")

            Dim wipeoutAbove As Boolean
            wipeoutAbove = US.GetSettings("AlignmentDB", "MatTable1", "Above", True, "<DEFAULT>", "<NA>")

            Dim DimMask As Boolean
            DimMask = US.GetSettings("AlignmentDB", "MatTable1", "MaskDimText", False, "<DEFAULT>", "<NA>")

            Dim IncludeDim As Boolean
            IncludeDim = US.GetSettings("AlignmentDB", "MatTable1", "IncludeDim", False, "<DEFAULT>", "<NA>")

            Dim IncludeDimSep As Boolean
            IncludeDimSep = US.GetSettings("AlignmentDB", "MatTable1", "IncludeDimSep", False, "<DEFAULT>", "<NA>")

            Dim DisPrec As Integer
            DisPrec = US.GetSettings("AlignmentDB", "MatTable1", "DisPrec", 0, "<DEFAULT>", "<NA>")

            Dim StaPrec As Integer
            StaPrec = US.GetSettings("AlignmentDB", "MatTable1", "StaPrec", 0, "<DEFAULT>", "<NA>")

            Dim SymScale As Double
            SymScale = US.GetSettings("AlignmentDB", "SymbolInsert", "SymScale", 1, "<DEFAULT>", "<NA>")

            Dim DimTextGap As Double
            DimTextGap = US.GetSettings("AlignmentDB", "MatTable1", "DimTextGap", US.Default_TextGap, "<DEFAULT>", "<NA>")

            ' `TextGap` is ByRef, so the value the caller passed is discarded and the caller's
            ' variable receives the setting.
            TextGap = US.GetSettings("AlignmentDB", "MaterialStations", "TextGap", US.Default_TextGap, "<DEFAULT>", "<NA>")

            Dim UseMP As String
            ' `UseMP` is held as a String, so the Boolean default becomes the text "False". Every
            ' later test compares it with the literal "True".
            UseMP = US.GetSettings("AlignmentDB", "MaterialStations", "UseMP", False, "<DEFAULT>", "<NA>")

            Dim UseMPPrefix As String
            UseMPPrefix = US.GetSettings("AlignmentDB", "MaterialStations", "UseMPPrefix", "MP", "<DEFAULT>", "<NA>")

            Dim UseMPSuffix As String
            UseMPSuffix = US.GetSettings("AlignmentDB", "MaterialStations", "UseMPsuffix", "", "<DEFAULT>", "<NA>")

            Dim Match_LayerCall As String
            Match_LayerCall = US.GetSettings("AlignmentDB", "MaterialStations", "LayerCalls", "Text_Mat_Stations", "<DEFAULT>", "<NA>")

            Dim drawbubble As Boolean
            drawbubble = US.GetSettings("AlignmentDB", "MatTable1", "DrawBubble", False, "<DEFAULT>", "<NA>")

            Dim ShowDist As Boolean
            ShowDist = US.GetSettings("AlignDB", "MatTable1", "ShowDistance", False, "<DEFAULT>", "<NA>")

            Dim ShowSlope As Integer
            ShowSlope = US.GetSettings("AlignmentDB", "MatTable1", "SlopeHorDist", 0, "<DEFAULT>", "<NA>")

            Dim ShowDesc As Boolean
            ShowDesc = US.GetSettings("AlignmentDB", "MatTable1", "ShowDescription", False, "<DEFAULT>", "<NA>")

            Dim ShowSta As Boolean
            ShowSta = US.GetSettings("AlignmentDB", "MatTable1", "Stations", False, "<DEFAULT>", "<NA>")

            Dim SFwidth As Double
            SFwidth = US.GetSettings("AlignmentDB", "MaterialStations", "Width", US.Default_FontWidth, "<DEFAULT>", "<NA>")

            Dim SFhgt As String
            SFhgt = US.GetSettings("AlignmentDB", "MaterialStations", "TextSize", US.Default_FontHeight, "<DEFAULT>", "<NA>")

            ' Three separate vertical gaps serve three label types. `VertGap` moves end-station
            ' text in the `def` = 1 layout. `VertGapOther` moves separator station text in the
            ' default layout. `VertGapPoints` moves station text beside symbols.
            VertGap = US.GetSettings("AlignmentDB", "MaterialStations", "VertGap", "0.0", "<DEFAULT>", "<NA>")

            VertGapOther = US.GetSettings("AlignmentDB", "MaterialStations", "VertGapOther", "0.0", "<DEFAULT>", "<NA>")

            VertGapPoints = US.GetSettings("AlignmentDB", "MaterialStations", "VertGapPoints", "0.0", "<DEFAULT>", "<NA>")

            TGVertGapAll = US.GetSettings("AlignmentDB", "MaterialStations", "TGVertGapAll", "False", "<DEFAULT>", "<NA>")

            Dim Bubble_Lines As String
            ' `Bubble_Lines` is stored as a String and compared with the bubble label's character
            ' count. With "2", a label of three or more characters gets a poly circle fitted to
            ' its bounding box instead of a fixed-radius circle.
            Bubble_Lines = US.GetSettings("AlignmentDB", "MatTable1", "BubbleMaxChar", "2", "<DEFAULT>", "<NA>")

            Dim IncludeBom As Boolean
            IncludeBom = US.GetSettings("AlignmentDB", "MatTable1", "includebom", False, "<DEFAULT>", "<NA>")

            Dim MatchSeperatorHeight As Boolean
            MatchSeperatorHeight = US.GetSettings("AlignmentDB", "MatTable1", "MatchSeperatorHeight", False, "<DEFAULT>", "<NA>")

            Dim HalfMatchline As Boolean
            HalfMatchline = US.GetSettings("AlignmentDB", "MatTable1", "HalfMatchline", False, "<DEFAULT>", "<NA>")

            ' Without viewport scaling, `SF` becomes 1 for every size below. Row distances are
            ' then divided by the sheet's `Scale` value instead (see the loop).
            If bViewportScale = False Then SF = 1.0

            ' The band layer is created on demand with colour 0 and the Continuous linetype. It is
            ' later used for poly-circle bubbles and as the fallback segment layer.
            If Not DoesLayerExist(layer) Then CreateLayer(layer, 0, "Continuous")
            Dim styl1 As New BSD_TextStyle
            Dim typ As Integer
            Dim fontheight As Double = 0.08
            ' A setting of zero or less means no station style was chosen. The message is shown
            ' and Exit Try ends the call before any entity is added.
            typ = US.GetSettings("AlignmentDB", "SheetExtract", "MatStationTextStyle", -1, "<DEFAULT>", "<NA>")
            If typ > 0 Then
                styl1 = GetTextStyle(typ)
            Else
                MsgBox("No Material Station Text Style has been selected.", vbInformation + vbOKOnly, "Event Feature Band")
                Exit Try
            End If

            Dim TextName As String
            Dim TextLayer As String
            Dim TextColor As String
            Dim TextWidth As Double
            Dim TextAngle As Double
            Dim TextFont As String
            Dim TextAlignString As String
            Dim TextOffset As Double
            Dim TextChars As Integer
            Dim TextWrap As Boolean
            Dim TextStyle As String
            Dim objTextStyle As AcadTextStyle
            Dim LCTextFontFile As String
            Dim TextAlign As AcAlignment
            If IsNothing(styl1) = False Then
                TextName = styl1.Name
                TextLayer = styl1.Layer
                TextColor = styl1.Color
                TextWidth = styl1.Width
                TextAngle = styl1.Angle
                ' The 0.08 default height is replaced by the style's own height. All station text
                ' heights below are this value times `SF`.
                fontheight = styl1.Height
                TextFont = styl1.Font
                TextAlignString = styl1.Just
                TextOffset = styl1.Offset
                TextChars = styl1.Chars
                TextWrap = styl1.Wrap
                TextStyle = styl1.Style
                If TextStyle = "" Then TextStyle = "desc"
                objTextStyle = ThisDrawing.TextStyles.Add(Trim(TextName))
                ' The font name is normalised before assignment. For example, "romans" becomes
                ' "romans.shx". "Arial.TTF" becomes "arial.ttf", then, having no backslash, gets
                ' the path from the `windir` environment variable plus "\Fonts\" in front of it. A
                ' name that already contains a path is left alone.
                If InStr(1, TextFont, ".", vbTextCompare) = 0 Then TextFont = TextFont & ".shx"
                TextFont = StrConv(TextFont, vbLowerCase)
                If TextFont.EndsWith(".ttf") Then
                    If TextFont.Contains("\") = False Then
                        TextFont = System.Environment.GetEnvironmentVariable("windir") & "\Fonts\" & TextFont
                    End If
                End If

                ' A justification string that `GetAcadTextAlignment` cannot map falls back to left
                ' alignment.
                TextAlign = GetAcadTextAlignment(TextAlignString, AcAlignment.acAlignmentLeft)
                LCTextFontFile = TextFont
                ' If AutoCAD rejects the font file, the COMException is reported here and Exit
                ' Function returns at once. This skips the outer Catch, and nothing has been drawn
                ' yet.
                Try
                    objTextStyle.fontFile = LCTextFontFile
                    ThisDrawing.ActiveTextStyle = objTextStyle
                Catch ex As COMException
                    MsgBox(ex.Message & "! Please check Font of Text Style '" & TextName & "'", vbInformation + vbOKOnly, "Event Feature")
                    Exit Function
                End Try
            Else
                TextAlign = AcAlignment.acAlignmentLeft
            End If

            Dim oLayer1 As AcadLayer
            ' The station text layer is created from the style's layer name and coloured from the
            ' style.
            oLayer1 = ThisDrawing.Layers.Add(Trim(TextLayer))
            SetTextStyleColor(oLayer1, TextColor)

            Dim styl2 As New BSD_TextStyle
            Dim fontheight2 As Double = 0.08
            Dim TextName2 As String
            Dim TextLayer2 As String
            Dim TextColor2 As String
            Dim TextWidth2 As Double
            Dim TextAngle2 As Double
            Dim TextFont2 As String
            Dim TextAlignString2 As String
            Dim TextOffset2 As Double
            Dim TextChars2 As Integer
            Dim TextWrap2 As Boolean
            Dim TextStyle2 As String
            Dim objTextStyle2 As AcadTextStyle
            Dim LCTextFontFile2 As String
            Dim TextAlign2 As AcAlignment
            Dim oLayer2 As AcadLayer
            ' The distance style is loaded only when distance text is on. Otherwise `TextName2`,
            ' `TextLayer2` and `fontheight2` keep their defaults, and `fontheight2` still feeds
            ' the label offsets in the Bubble Above Length and Length Above Bubble branches and
            ' the description position.
            If ShowDist = True Then
                typ = US.GetSettings("AlignmentDB", "SheetExtract", "MatDimensionTextStyle", -1, "<DEFAULT>", "<NA>")
                If typ > 0 Then
                    styl2 = GetTextStyle(typ)
                Else
                    MsgBox("No Material Dimension Text Style has been selected.", vbInformation + vbOKOnly, "Event Feature Band")
                    Exit Try
                End If
                If IsNothing(styl2) = False Then
                    TextName2 = styl2.Name
                    TextLayer2 = styl2.Layer
                    TextColor2 = styl2.Color
                    TextWidth2 = styl2.Width
                    TextAngle2 = styl2.Angle
                    fontheight2 = styl2.Height
                    TextFont2 = styl2.Font
                    TextAlignString2 = styl2.Just
                    TextOffset2 = styl2.Offset
                    TextChars2 = styl2.Chars
                    TextWrap2 = styl2.Wrap
                    TextStyle2 = styl2.Style
                    If TextStyle2 = "" Then TextStyle2 = "desc"
                    ' Unlike the station style, this font name is assigned as stored, with no .shx
                    ' suffix or font folder added.
                    objTextStyle2 = ThisDrawing.TextStyles.Add(Trim(TextName2))
                    LCTextFontFile2 = TextFont2
                    objTextStyle2.fontFile = LCTextFontFile2
                    TextAlign2 = GetAcadTextAlignment(TextAlignString2, AcAlignment.acAlignmentLeft)
                Else
                    TextAlign2 = AcAlignment.acAlignmentLeft
                End If

                oLayer2 = ThisDrawing.Layers.Add(Trim(TextLayer2))
                SetTextStyleColor(oLayer2, TextColor2)
            End If

            Dim styl4 As New BSD_TextStyle
            Dim fontheight4 As Double = 0.08
            Dim TextName4 As String
            Dim TextLayer4 As String
            Dim TextColor4 As String
            Dim TextWidth4 As Double
            Dim TextAngle4 As Double
            Dim TextFont4 As String
            Dim TextAlignString4 As String
            Dim TextOffset4 As Double
            Dim TextChars4 As Integer
            Dim TextWrap4 As Boolean
            Dim TextStyle4 As String
            Dim objTextStyle4 As AcadTextStyle
            Dim LCTextFontFile4 As String
            Dim TextAlign4 As AcAlignment
            Dim oLayer4 As AcadLayer
            ' The bubble label style is loaded for any nonzero `DrawItem`. The bubbles themselves
            ' are drawn only when `DrawItem` is positive.
            If DrawItem <> 0 Then
                typ = US.GetSettings("AlignmentDB", "SheetExtract", "MatBubbleTextTextStyle", -1, "<DEFAULT>", "<NA>")
                If typ > 0 Then
                    styl4 = GetTextStyle(typ)
                Else
                    MsgBox("No Material Bubble Text Style has been selected.", vbInformation + vbOKOnly, "Event Feature Band")
                    Exit Try
                End If
                If IsNothing(styl4) = False Then
                    TextName4 = styl4.Name
                    TextLayer4 = styl4.Layer
                    TextColor4 = styl4.Color
                    TextWidth4 = styl4.Width
                    TextAngle4 = styl4.Angle
                    fontheight4 = styl4.Height
                    TextFont4 = styl4.Font
                    TextAlignString4 = styl4.Just
                    TextOffset4 = styl4.Offset
                    TextChars4 = styl4.Chars
                    TextWrap4 = styl4.Wrap
                    TextStyle4 = styl4.Style
                    If TextStyle4 = "" Then TextStyle4 = "desc"
                    objTextStyle4 = ThisDrawing.TextStyles.Add(Trim(TextName4))
                    LCTextFontFile4 = TextFont4
                    objTextStyle4.fontFile = LCTextFontFile4
                    TextAlign4 = GetAcadTextAlignment(TextAlignString4, AcAlignment.acAlignmentLeft)
                Else
                    TextAlign4 = AcAlignment.acAlignmentLeft
                End If

                oLayer4 = ThisDrawing.Layers.Add(Trim(TextLayer4))
                SetTextStyleColor(oLayer4, TextColor4)
            End If

            Dim styl3 As New BSD_TextStyle
            Dim fontheight3 As Double = 0.08
            Dim TextName3 As String
            Dim TextLayer3 As String
            Dim TextColor3 As String
            Dim TextWidth3 As Double
            Dim TextAngle3 As Double
            Dim TextFont3 As String
            Dim TextAlignString3 As String
            Dim TextOffset3 As Double
            Dim TextChars3 As Integer
            Dim TextWrap3 As Boolean
            Dim TextStyle3 As String
            Dim objTextStyle3 As AcadTextStyle
            Dim LCTextFontFile3 As String
            Dim TextAlign3 As AcAlignment
            Dim oLayer3 As AcadLayer
            ' Description text is optional. `fontheight3` also sizes the text passed to
            ' `DrawPSDimLine`, so with descriptions off, dimension lines use the 0.08 default.
            If ShowDesc = True Then
                typ = US.GetSettings("AlignmentDB", "SheetExtract", "MatDescTextStyle", -1, "<DEFAULT>", "<NA>")
                If typ > 0 Then
                    styl3 = GetTextStyle(typ)
                Else
                    MsgBox("No Material Descripton Text Style has been selected.", vbInformation + vbOKOnly, "Event Feature Band")
                    Exit Try
                End If
                If IsNothing(styl3) = False Then
                    TextName3 = styl3.Name
                    TextLayer3 = styl3.Layer
                    TextColor3 = styl3.Color
                    TextWidth3 = styl3.Width
                    TextAngle3 = styl3.Angle
                    fontheight3 = styl3.Height
                    TextFont3 = styl3.Font
                    TextAlignString3 = styl3.Just
                    TextOffset3 = styl3.Offset
                    TextChars3 = styl3.Chars
                    TextWrap3 = styl3.Wrap
                    TextStyle3 = styl3.Style
                    If TextStyle3 = "" Then TextStyle3 = "desc"
                    objTextStyle3 = ThisDrawing.TextStyles.Add(Trim(TextName3))
                    TextAlign3 = GetAcadTextAlignment(TextAlignString3, AcAlignment.acAlignmentLeft)
                    LCTextFontFile3 = TextFont3
                    objTextStyle3.fontFile = LCTextFontFile3

                    ' In this block the layer is created only when a style was returned, whereas
                    ' the distance and bubble blocks create it in every case.
                    oLayer3 = ThisDrawing.Layers.Add(Trim(TextLayer3))
                    SetTextStyleColor(oLayer3, TextColor3)
                Else
                    TextAlign3 = AcAlignment.acAlignmentLeft
                End If
            End If

            'BlockDefinition(array type =short, integer, double, string, object)
            Dim BlockDefinition(3) As Short
            ' These are XData group codes: 1001 names the registered application and 1000 marks
            ' strings. Every entity drawn below gets the same tag, the drawing database, the
            ' alignment id and the band index `i`. That lets all band entities of one sheet be
            ' selected together.
            Dim BlockDefinitionValues(3) As Object
            BlockDefinition(0) = 1001
            BlockDefinitionValues(0) = "AD_SHT032404MATBAND"
            BlockDefinition(1) = 1000
            BlockDefinitionValues(1) = DwgDB
            BlockDefinition(2) = 1000
            BlockDefinitionValues(2) = alignID
            BlockDefinition(3) = 1000
            BlockDefinitionValues(3) = i

            Dim SF2 As Double = SF
            Dim bWipelayer As Double = 0.5
            Dim w As String
            ' Project units 1 and 4 are treated as metric. Distance text gets the suffix "m" and
            ' the metric station formats below are used; every other unit value gets a foot mark.
            If ProjUnits = 1 Or ProjUnits = 4 Then
                w = "m"
                US.ChangeDefaults(BSD_DataTypes.ProjectUnitType.Metric)
            Else
                w = "'"
            End If
            Dim FDAngle As Double
            Dim LDAngle As Double

            If AlignDir = False Then
                LDAngle = D2R(180)
            Else
                LDAngle = 0
            End If

            ' Makes sure the dimension layer exists before match lines, separators and dimension
            ' lines are placed on it.
            Dim Layerss As Object = ThisDrawing.Layers.Add(Trim(DimLayer))

            Dim rtnval As Integer
            Dim retData As Object
            Dim cnt1 As Integer
            Dim oText As AcadText
            Dim objBubble As AcadCircle
            Dim nArray As Integer
            Dim objects As AcadLine
            Dim aPts(3) As Double
            Dim obj As AcadLWPolyline
            Dim obj2 As AcadLWPolyline
            Dim obj3 As AcadLWPolyline
            Dim BasePt As Object
            Dim DimPts As Object
            Dim InsPt As Object
            Dim FirstPt As Object
            Dim LastPt As Object
            Dim NewPt As Object
            Dim TPt3 As Object
            Dim tVal As Object
            Dim Txt As String
            Dim TPt As Object
            Dim TPt2 As Object
            Dim CLPt As Object
            Dim CLPt1 As Object
            Dim PtUp As Object
            Dim PtDown As Object
            Dim BfNt As Object
            Dim BlNt As Object
            Dim BfNt2 As Object
            Dim BlNt2 As Object
            Dim SepPt As Object
            Dim PtA As Object
            Dim PtB As Object
            Dim DimPt As Double
            Dim DimPt1 As Double
            Dim PlanDist As Double
            Dim Linetype As String
            Dim Strings() As String
            Dim PolyColor As Integer
            Dim DimStr As String
            Dim PolyWeight As Double
            Dim linestyle As String
            Dim BarBuffer As Double
            Dim LineRange As String
            Dim PolyWidth As Double
            Dim ColorVal As String = "Continuous"
            Dim UseSym As Boolean
            Dim EndPoint As Double

            Dim sta1 As String
            Dim sta2 As String
            Dim sta3 As String
            ' These are station formats, with "+" printed literally. For example, 1234.5 with
            ' `StaPrec` 0 ("##0+00") prints "12+35", and with `StaPrec` 1 it prints "12+34.5".
            ' Precisions above 5 fall back to no decimals.
            If StaPrec = 1 Then
                sta1 = "##0+00.0"
            ElseIf StaPrec = 2 Then
                sta1 = "##0+00.00"
            ElseIf StaPrec = 3 Then
                sta1 = "##0+00.000"
            ElseIf StaPrec = 4 Then
                sta1 = "##0+00.0000"
            ElseIf StaPrec = 5 Then
                sta1 = "##0+00.00000"
            Else
                sta1 = "##0+00"
            End If

            ' Distance formats are set by `DisPrec`. For example, 152.346 with `DisPrec` 2 prints
            ' "152.35". Values above 8 fall back to whole numbers.
            If DisPrec = 1 Then
                sta2 = "##0.0"
            ElseIf DisPrec = 2 Then
                sta2 = "##0.00"
            ElseIf DisPrec = 3 Then
                sta2 = "##0.000"
            ElseIf DisPrec = 4 Then
                sta2 = "##0.0000"
            ElseIf DisPrec = 5 Then
                sta2 = "##0.00000"
            ElseIf DisPrec = 6 Then
                sta2 = "##0.000000"
            ElseIf DisPrec = 7 Then
                sta2 = "##0.000000"
            ElseIf DisPrec = 8 Then
                sta2 = "##0.0000000"
            Else
                sta2 = "##0"
            End If

            ' Metric stations group three digits after the "+". For example, 1234.5 with `StaPrec`
            ' 0 prints "1+235", and with `StaPrec` 1 it prints "1+234.5". This overrides the
            ' imperial `sta1` set just above.
            If ProjUnits = 1 Or ProjUnits = 4 Then
                If StaPrec = 1 Then
                    sta1 = "##0+000.0"
                ElseIf StaPrec = 2 Then
                    sta1 = "##0+000.00"
                ElseIf StaPrec = 3 Then
                    sta1 = "##0+000.000"
                ElseIf StaPrec = 4 Then
                    sta1 = "##0+000.0000"
                ElseIf StaPrec = 5 Then
                    sta1 = "##0+000.00000"
                Else
                    sta1 = "##0+000"
                End If


                If OffPrec = 1 Then
                    sta3 = "####0.0"
                ElseIf OffPrec = 2 Then
                    sta3 = "####0.00"
                ElseIf OffPrec = 3 Then
                    sta3 = "####0.000"
                ElseIf OffPrec = 4 Then
                    sta3 = "####0.0000"
                ElseIf OffPrec = 5 Then
                    sta3 = "####0.00000"
                Else
                    sta3 = "####0"
                End If
            End If
            Dim spre As Short
            ' Milepost mode replaces the station pattern with "0." followed by one zero per
            ' `StaPrec` digit. For example, `StaPrec` 2 gives "0.00", which is then handed to
            ' `FormatStrMP` instead of being used by Format directly.
            If UseMP = "True" Then
                sta1 = "0."
                For spre = 1 To StaPrec
                    sta1 = sta1 & "0"
                Next
            End If

            ' `FDAngle` is the band's running direction: 0 when the alignment runs forward and the
            ' 180 direction when it is reversed. Every along-band offset below uses it, so
            ' reversing `AlignDir` mirrors the whole band about its base points.
            If AlignDir = False Then
                FDAngle = D2R(180)
            Else
                FDAngle = 0
            End If

            ' Afterwards `retData` is indexed as (column, row). The loop runs rows 0 through
            ' `rtnval`, so `rtnval` is the last row index: 0 means one row, and any negative value
            ' skips all drawing.
            rtnval = glbu1.ReadMatBySheet(MatCat, SID, retData, ShowSlope)

            If rtnval >= 0 Then
                ' Event bands open with a match line and the sheet's start station before the rows
                ' are drawn.
                If EventType = 0 Then

                    ' `DimPt` has not been assigned yet and is 0, so `FirstPt` and `LastPt` land
                    ' exactly on `FDPt` and `LDPt`.
                    FirstPt = BSD_Acad_Utilities.PolarPoint(FDPt, FDAngle, DimPt)

                    LastPt = BSD_Acad_Utilities.PolarPoint(LDPt, FDAngle, DimPt)

                    ' The opening match line runs from `LastPt` to `FirstPt`. With
                    ' `HalfMatchline`, its `LastPt` end is pulled down by half the band height, so
                    ' the line covers less of the band.
                    CLPt = DirectCast(ThisDrawing.Utility, AcadUtility).PolarPoint(LastPt, FDAngle, 0)

                    If HalfMatchline = True Then
                        CLPt = DirectCast(ThisDrawing.Utility, AcadUtility).PolarPoint(CLPt, D2R(270), ActiveBorder.BdrMatH * 0.5 * SF)
                    End If

                    CLPt1 = DirectCast(ThisDrawing.Utility, AcadUtility).PolarPoint(FirstPt, FDAngle, 0)

                    objects = ThisDrawing.PaperSpace.AddLine(CLPt, CLPt1)

                    objects.Layer = Trim(DimLayer)
                    objects.SetXData(BlockDefinition, BlockDefinitionValues)
                    objects.Update()
                    objects = Nothing
                    cnt1 = 0

                    ' The start station text sits just off the match line, shifted by 0.3 text
                    ' heights against the band direction. It is rotated to read along the line.
                    If ShowSta = True Then

                        If AlignDir = False Then
                            TPt = BSD_Acad_Utilities.PolarPoint(CLPt1, D2R(180), fontheight * SF * 0.3)
                        Else
                            TPt = BSD_Acad_Utilities.PolarPoint(CLPt1, D2R(0), -fontheight * SF * 0.3)
                        End If
                        ' If the first row starts exactly at the sheet's `Beg_Sta`, the row's own
                        ' station in column 3 is printed. Otherwise the sheet's `Beg_Sta` is
                        ' printed.
                        If retData(0, cnt1) = CDbl(sht("Beg_Sta")) Then

                            Txt = Format(CDbl(retData(3, cnt1)), sta1)

                        Else
                            Txt = Format(CDbl(sht("Beg_Sta")), sta1)

                        End If
                        If UseMP = "True" Then
                            If retData(0, cnt1) = CDbl(sht("Beg_Sta")) Then

                                Txt = UseMPPrefix & FormatStrMP((retData(3, cnt1)), sta1, False, "", False) & UseMPSuffix

                            Else
                                Txt = UseMPPrefix & FormatStrMP(CDbl(sht("Beg_Sta")), sta1, False, "", False) & UseMPSuffix
                            End If
                        End If


                        ' `TextOffset` moves text back against the band direction and up by the
                        ' same amount. For example, an offset of 0.05 with `SF` 2 moves it 0.1 on
                        ' each axis. When `AlignDir` is False, the X shift is added instead.
                        If TextOffset <> 0 Then
                            If AlignDir = True Then
                                TPt(0) = TPt(0) - (TextOffset * SF)
                            Else
                                TPt(0) = TPt(0) + (TextOffset * SF)
                            End If
                            TPt(1) = TPt(1) + (SF * TextOffset)
                        End If

                        ' A "!!" in the row's description column (column 9) suppresses this
                        ' station text. The same marker is honoured for the end station text and
                        ' some separator labels.
                        If InStr(1, retData(9, cnt1), "!!", CompareMethod.Text) > 0 Then
                            oText = Nothing
                        Else
                            oText = ThisDrawing.PaperSpace.AddText(Txt, TPt, fontheight * SF)
                            oText.HorizontalAlignment = AcHorizontalAlignment.acHorizontalAlignmentLeft
                        End If

                        If IsNothing(oText) = False Then
                            oText.ScaleFactor = TextWidth
                            oText.Rotation = D2R(90)
                            oText.Layer = Trim(TextLayer)
                            oText.StyleName = Trim(TextName)
                            oText.ObliqueAngle = D2R(styl1.Oblique)
                            oText.SetXData(BlockDefinition, BlockDefinitionValues)
                            oText.Update()
                            oText = Nothing
                        End If

                    End If
                End If
                ' Each row is a material run. Columns 0 and 1 give its extent, 3 and 4 its start
                ' and end stations, 5 its auto number, 6 its label, 8 its symbol or line-style id,
                ' 9 its description, and 10 the distance printed with `EventType` 0.
                For cnt1 = 0 To rtnval
                    ' `findXDist` turns the row's two column values into positions along the
                    ' sheet. Their absolute difference is the run's length.
                    DimPt = findXDist(retData(0, cnt1), SID)
                    DimPt1 = findXDist(retData(1, cnt1), SID)
                    ' With viewport scaling, lengths are used as is. Otherwise they are divided by
                    ' the sheet scale. For example, positions 100 and 160 at `Scale` 40 give
                    ' `PlanDist` 1.5, and every base point moves 2.5 along the band.
                    If bViewportScale = True Then
                        PlanDist = Math.Abs(DimPt1 - DimPt)
                        BasePt = BSD_Acad_Utilities.PolarPoint(pt, FDAngle, DimPt)
                        InsPt = BSD_Acad_Utilities.PolarPoint(IPt, FDAngle, DimPt)
                        FirstPt = BSD_Acad_Utilities.PolarPoint(FDPt, FDAngle, DimPt)
                        LastPt = BSD_Acad_Utilities.PolarPoint(LDPt, FDAngle, DimPt)
                    Else
                        PlanDist = Math.Abs(DimPt1 - DimPt) / CDbl(sht("Scale"))
                        BasePt = BSD_Acad_Utilities.PolarPoint(pt, FDAngle, DimPt / CDbl(sht("Scale")))
                        InsPt = BSD_Acad_Utilities.PolarPoint(IPt, FDAngle, DimPt / CDbl(sht("Scale")))
                        FirstPt = BSD_Acad_Utilities.PolarPoint(FDPt, FDAngle, DimPt / CDbl(sht("Scale")))
                        LastPt = BSD_Acad_Utilities.PolarPoint(LDPt, FDAngle, DimPt / CDbl(sht("Scale")))

                    End If


                    ' `DimPts` starts at the run's midpoint. For example, with `PlanDist` 2 and
                    ' `AlignDir` False, it lies 1 unit left of `InsPt`, matching a segment drawn
                    ' in the 180 direction.
                    If AlignDir = True Then
                        DimPts = BSD_Acad_Utilities.PolarPoint(InsPt, 0, 0 + PlanDist * 0.5)
                    Else
                        DimPts = BSD_Acad_Utilities.PolarPoint(InsPt, 0, 0 - PlanDist * 0.5)
                    End If


                    ' The dimension point then moves a quarter of the band height (`BdrMatH`)
                    ' times `SF`: up when `wipeoutAbove` is set, down otherwise.
                    If Not wipeoutAbove = True Then
                        DimPts = BSD_Acad_Utilities.PolarPoint(DimPts, D2R(270), ActiveBorder.BdrMatH * 0.25 * SF)
                    Else
                        DimPts = BSD_Acad_Utilities.PolarPoint(DimPts, D2R(90), ActiveBorder.BdrMatH * 0.25 * SF)
                    End If

                    ' Each `DimStyle` places the bubble point `NewPt` above or below `InsPt`,
                    ' centred over the run, and sets `tVal` for the distance text. A `DimStyle`
                    ' matching none of the four names leaves both points unset.
                    If DimStyle = "Bubble Above" Then

                        If UPDown = True Then
                            NewPt = BSD_Acad_Utilities.PolarPoint(InsPt, D2R(90), ActiveBorder.BdrMatH * 0.1 * SF)
                        Else
                            NewPt = BSD_Acad_Utilities.PolarPoint(InsPt, D2R(90), ActiveBorder.BdrMatH * 0.35 * SF)
                        End If

                        If AlignDir = True Then
                            NewPt(0) = NewPt(0) + (PlanDist * 0.5)
                        Else
                            NewPt(0) = NewPt(0) - (PlanDist * 0.5)
                        End If
                        tVal = BSD_Acad_Utilities.PolarPoint(DimPts, 0, 0)
                        ' A nonzero `DimTextGap` raises both the distance text anchor and the
                        ' dimension point by the same scaled amount.
                        If DimTextGap <> 0 Then
                            tVal(1) = tVal(1) + (DimTextGap * SF)
                            DimPts(1) = DimPts(1) + (DimTextGap * SF)
                        End If

                    ElseIf DimStyle = "Bubble Below" Then

                        If UPDown = True Then
                            NewPt = BSD_Acad_Utilities.PolarPoint(InsPt, D2R(270), ActiveBorder.BdrMatH * 0.1 * SF)
                        Else
                            NewPt = BSD_Acad_Utilities.PolarPoint(InsPt, D2R(270), ActiveBorder.BdrMatH * 0.35 * SF)
                        End If

                        If AlignDir = True Then
                            NewPt(0) = NewPt(0) + (PlanDist * 0.5)
                        Else
                            NewPt(0) = NewPt(0) - (PlanDist * 0.5)
                        End If
                        tVal = BSD_Acad_Utilities.PolarPoint(DimPts, 0, 0)
                        If DimTextGap <> 0 Then
                            tVal(1) = tVal(1) + (DimTextGap * SF)
                            DimPts(1) = DimPts(1) + (DimTextGap * SF)
                        End If

                    ElseIf DimStyle = "Bubble Above Length" Then

                        ' Unlike the first two styles, this one spaces by the `Height` argument
                        ' rather than the band height. For example, with `Height` 0.1 and `SF` 1,
                        ' the bubble sits 0.45 above `InsPt` when `UPDown` is True and 0.7
                        ' otherwise, and `tVal` sits 0.2 below `DimPts`.
                        If UPDown = True Then
                            NewPt = BSD_Acad_Utilities.PolarPoint(InsPt, D2R(90), Height * 4.5 * SF)
                        Else
                            NewPt = BSD_Acad_Utilities.PolarPoint(InsPt, D2R(90), Height * 7 * SF)
                        End If
                        If AlignDir = True Then
                            NewPt(0) = NewPt(0) + (PlanDist * 0.5)
                        Else
                            NewPt(0) = NewPt(0) - (PlanDist * 0.5)
                        End If
                        tVal = BSD_Acad_Utilities.PolarPoint(DimPts, D2R(270), Height * 2 * SF)
                        If DimTextGap <> 0 Then
                            ' In the two length styles, the distance text also rises by one
                            ' distance-text height, so it clears the dimension point by a full
                            ' line.
                            tVal(1) = tVal(1) + (DimTextGap * SF) + (fontheight2 * SF)
                            DimPts(1) = DimPts(1) + (DimTextGap * SF)
                        End If

                    ElseIf DimStyle = "Length Above Bubble" Then
                        ' Here the bubble goes below `InsPt`. For example, with `Height` 0.1 and
                        ' `SF` 1, it is 0.1 down when `UPDown` is True and 0.35 down otherwise,
                        ' leaving the length text above it.
                        If UPDown = True Then
                            NewPt = BSD_Acad_Utilities.PolarPoint(InsPt, D2R(270), Height * 1 * SF)
                        Else
                            NewPt = BSD_Acad_Utilities.PolarPoint(InsPt, D2R(270), Height * 3.5 * SF)
                        End If
                        If AlignDir = True Then
                            NewPt(0) = NewPt(0) + (PlanDist * 0.5)
                        Else
                            NewPt(0) = NewPt(0) - (PlanDist * 0.5)
                        End If
                        tVal = BSD_Acad_Utilities.PolarPoint(DimPts, 0, 0)
                        If DimTextGap <> 0 Then
                            tVal(1) = tVal(1) + (DimTextGap * SF) + (fontheight2 * SF)
                            DimPts(1) = DimPts(1) + (DimTextGap * SF)
                        End If

                    End If
                    ' `Bubble_Gap` lifts every bubble label by a fixed scaled amount before its
                    ' text is created.
                    If DrawItem > 0 Then
                        If Bubble_Gap <> 0 Then NewPt(1) = NewPt(1) + (Bubble_Gap * SF)

                        ' With auto numbering, the row's number in column 5 is the bubble text.
                        ' Otherwise the label in column 6 is used.
                        If AutoNum = True Then
                            oText = ThisDrawing.PaperSpace.AddText(retData(5, cnt1), NewPt, fontheight4 * SF)
                        Else
                            ' A label of two or more characters that contains "!" is treated as
                            ' marked. If its first two characters are "!!", no bubble text is
                            ' made. Otherwise, when the compare with "!" is positive, the text is
                            ' drawn with every "!" removed. Unmarked labels are drawn unchanged.
                            If retData(6, cnt1).ToString.Length >= 2 And retData(6, cnt1).ToString.Contains("!") = True Then
                                If String.Compare(retData(6, cnt1).ToString.Substring(0, 2), "!!") = 0 Then
                                    oText = Nothing
                                ElseIf String.Compare(retData(6, cnt1).ToString.Substring(0, 2), "!") > 0 Then
                                    oText = ThisDrawing.PaperSpace.AddText(retData(6, cnt1).ToString.Replace("!", ""), NewPt, fontheight4 * SF)
                                End If
                            Else
                                oText = ThisDrawing.PaperSpace.AddText(retData(6, cnt1), NewPt, fontheight4 * SF)
                            End If

                        End If

                        If IsNothing(oText) = False Then
                            ' With middle alignment, AutoCAD places the text by its alignment
                            ' point, so `NewPt` is set again as that point to keep the label
                            ' centred over the run.
                            oText.HorizontalAlignment = AcHorizontalAlignment.acHorizontalAlignmentMiddle

                            oText.TextAlignmentPoint = NewPt
                            oText.ScaleFactor = TextWidth4
                            oText.Rotation = 0
                            oText.Layer = Trim(TextLayer4)
                            oText.StyleName = Trim(TextName4)
                            oText.ObliqueAngle = D2R(styl4.Oblique)
                            oText.SetXData(BlockDefinition, BlockDefinitionValues)
                            oText.Update()
                        End If


                        ' Only labels without any "!" get an outline. Text longer than
                        ' `Bubble_Lines` gets a poly circle around its bounding box on the band
                        ' layer. Shorter text gets a circle of radius `rad` on the bubble text
                        ' layer.
                        If drawbubble = True And retData(6, cnt1).ToString.Contains("!") = False Then
                            If Len(oText.TextString) > Bubble_Lines Then
                                oText.GetBoundingBox(PtA, PtB)
                                DrawPlineCircle(PtA, PtB, layer, BlockDefinition, BlockDefinitionValues, False, 1)

                            Else
                                ' A radius of zero or less draws no circle, leaving the bubble
                                ' text unframed.
                                If rad > 0 Then
                                    objBubble = ThisDrawing.PaperSpace.AddCircle(NewPt, rad)
                                    objBubble.Layer = Trim(TextLayer4)
                                    objBubble.SetXData(BlockDefinition, BlockDefinitionValues)
                                    objBubble.Update()
                                    objBubble = Nothing
                                End If
                            End If
                            oText = Nothing
                        End If

                    End If


                    ' The symbol path: the row's own symbol id in column 8 wins, and the
                    ' category's default symbol from `FindCatSymbol` is used when the row has
                    ' none.
                    If EventType = 1 Then
                        If retData(8, cnt1) > 0 Then
                            nArray = retData(8, cnt1)
                        Else
                            nArray = glbu1.FindCatSymbol(MatCat)
                        End If
                        ' A description containing "!!!" suppresses the symbol. A symbol id of
                        ' zero or less also draws nothing.
                        If nArray > 0 And InStr(1, retData(9, cnt1), "!!!", CompareMethod.Text) = 0 Then

                            Dim VB6Stuff As String = findSymbol(nArray)

                            If Len(VB6Stuff) > 1 Then

                                ' The symbol record is pipe separated. Field 0 is the drawing file
                                ' name (".dwg" is appended), field 1 is passed on as the block
                                ' name, and field 3 is the text. A record with fewer than four
                                ' fields raises an exception, which the outer Catch reports,
                                ' ending the drawing.
                                Dim ArrayData As Object = Split(VB6Stuff, "|")

                                Dim CpySymNm As String = ArrayData(0)
                                Dim toDrawinNm As String = ArrayData(1)
                                Dim oldstring As String = ArrayData(3)


                                ' Nonblank text other than "BUBBLE" is inserted as given. "BUBBLE"
                                ' in any case is replaced by the row's number or label. Blank or
                                ' single-space text inserts the symbol without text.
                                If oldstring <> "" And oldstring <> " " And UCase(oldstring) <> "BUBBLE" Then

                                    InsertPSSymbolwText(CpySymNm & ".dwg", InsPt, SF * SymScale, toDrawinNm, BlockDefinition, BlockDefinitionValues, oldstring)
                                ElseIf UCase(oldstring) = "BUBBLE" Then
                                    If AutoNum = True Then
                                        oldstring = retData(5, cnt1)
                                    Else
                                        oldstring = retData(6, cnt1)
                                        ' For the "BUBBLE" text, a label starting with "!!" loses
                                        ' only its "!!" pairs. Other marked labels that compare
                                        ' above "!!" lose every "!".
                                        If retData(6, cnt1).ToString.Length >= 2 And retData(6, cnt1).ToString.Contains("!") = True Then
                                            If String.Compare(retData(6, cnt1).ToString.Substring(0, 2), "!!") > 0 Then
                                                oldstring = retData(6, cnt1).ToString.Replace("!", "")
                                            ElseIf String.Compare(retData(6, cnt1).ToString.Substring(0, 2), "!!") = 0 Then
                                                oldstring = retData(6, cnt1).ToString.Replace("!!", "")
                                            End If
                                        End If
                                    End If

                                    InsertPSSymbolwText(CpySymNm & ".dwg", InsPt, SF * SymScale, toDrawinNm, BlockDefinition, BlockDefinitionValues, oldstring)

                                Else
                                    InsertPSSymbol(CpySymNm & ".dwg", InsPt, SF * SymScale, toDrawinNm, BlockDefinition, BlockDefinitionValues, "")
                                End If

                            End If
                        End If

                        ' A positive number in column 5 makes the row a station point. Otherwise
                        ' the row's description is written instead of a station.
                        If CDbl(retData(5, cnt1)) > 0 Then
                            If ShowSta = True Then

                                TPt = BSD_Acad_Utilities.PolarPoint(InsPt, D2R(0), 0)
                                Txt = Format(retData(3, cnt1), sta1)

                                If UseMP = "True" Then
                                    Txt = UseMPPrefix & FormatStrMP((retData(3, cnt1)), sta1, False, "", False) & UseMPSuffix
                                End If

                                ' `VertGapPoints` nudges point station text vertically before it
                                ' is positioned.
                                If VertGapPoints <> 0 Then TPt(1) = TPt(1) + (SF * VertGapPoints)

                                If InStr(1, UCase(retData(9, cnt1)), "!!", CompareMethod.Text) < 1 Then
                                    ' The anchor drops by the text's length in text heights. For
                                    ' example, "12+35" at height 0.1 with `SF` 1 moves it 0.5
                                    ' down. With middle-right alignment and a rotation of 90, the
                                    ' text then ends at that point.
                                    TPt = BSD_Acad_Utilities.PolarPoint(TPt, D2R(90), -(Txt.Length * fontheight * SF))
                                    If TextOffset <> 0 Then
                                        If AlignDir = True Then
                                            TPt(0) = TPt(0) - (TextOffset * SF)
                                        Else
                                            TPt(0) = TPt(0) + (TextOffset * SF)
                                        End If
                                        TPt(1) = TPt(1) + (SF * TextOffset)
                                    End If

                                    oText = ThisDrawing.PaperSpace.AddText(Txt, TPt, fontheight * SF)
                                    oText.Alignment = AcAlignment.acAlignmentMiddleRight
                                    oText.TextAlignmentPoint = TPt
                                    oText.Layer = Trim(TextLayer)
                                    oText.StyleName = Trim(TextName)
                                    oText.ScaleFactor = TextWidth
                                    oText.SetXData(BlockDefinition, BlockDefinitionValues)
                                    oText.Rotation = D2R(90)
                                    oText.ObliqueAngle = D2R(styl1.Oblique)
                                    oText.Update()
                                    oText = Nothing
                                End If

                            End If
                        Else
                            ' A description of "NONE" in any case is not drawn. Otherwise it
                            ' starts from the last computed `TPt`, dropped by its own length.
                            Txt = retData(9, cnt1)
                            If UCase(Txt) <> "NONE" Then
                                TPt = BSD_Acad_Utilities.PolarPoint(TPt, D2R(90), -(Txt.Length * fontheight * SF))
                                If TextOffset <> 0 Then
                                    If AlignDir = True Then
                                        TPt(0) = TPt(0) - (TextOffset * SF)
                                    Else
                                        TPt(0) = TPt(0) + (TextOffset * SF)
                                    End If
                                    TPt(1) = TPt(1) + (SF * TextOffset)
                                End If
                                oText = ThisDrawing.PaperSpace.AddText(Txt, TPt, fontheight * SF)
                                oText.Alignment = AcAlignment.acAlignmentLeft
                                oText.Layer = Trim(TextLayer)
                                oText.StyleName = Trim(TextName)
                                oText.ScaleFactor = TextWidth
                                oText.ObliqueAngle = D2R(styl1.Oblique)
                                oText.SetXData(BlockDefinition, BlockDefinitionValues)
                                oText.Update()
                                oText.Rotation = D2R(90)
                                oText.Update()
                                oText = Nothing
                            End If
                        End If
                    Else

                        ' The default segment layout (`def` other than 1) draws the run as a
                        ' polyline, with optional casing or hatch, and can add separators and
                        ' station labels.
                        If Not def = 1 Then


                            ' A nonzero style id in column 8 selects a linear style record. Rows
                            ' whose id is 0 go to the Else branch and draw with the values already
                            ' held.
                            If retData(8, cnt1) <> "0" Or retData(8, cnt1) <> 0 Then

                                Linetype = findLinearStyle(retData(8, cnt1))

                                If Len(Linetype) > 1 Then
                                    ' Fields of the pipe-separated style record, by use: 1 is the
                                    ' layer, 2 the colour, 3 the width, 4 the casing or hatch
                                    ' spacing factor, 5 the pattern keyword, 7 the linetype, 8 a
                                    ' value passed to the hatch, and 9 "True" to hatch with
                                    ' symbols.
                                    Strings = Split(Linetype, "|")
                                    PolyColor = Strings(2)
                                    DimStr = Strings(5)
                                    PolyWeight = Strings(6)
                                    linestyle = Trim(Strings(1))
                                    BarBuffer = Strings(4)
                                    LineRange = Trim(Strings(5))
                                    PolyWidth = Strings(3)
                                    ColorVal = Trim(Strings(7))
                                    PolyColor = Strings(2)
                                    If Strings(9) = "True" Then
                                        UseSym = True
                                    End If
                                    BuildLayer(linestyle, ColorVal, PolyColor)
                                Else
                                    ' Without a style record, the width passed in `wdth` is used,
                                    ' while layer, colour and linetype keep whatever earlier rows
                                    ' set.
                                    PolyWidth = wdth
                                End If

                                If DoesLayerExist(Trim(linestyle)) = False Then
                                    BuildLayer(Trim(linestyle), ColorVal, PolyColor)
                                End If

                                ' The segment starts at the run's insertion point and extends
                                ' `PlanDist` along the band. `aPts` holds the two 2-D vertices the
                                ' lightweight polyline needs.
                                CLPt = DirectCast(ThisDrawing.Utility, AcadUtility).PolarPoint(InsPt, FDAngle, 0)
                                CLPt1 = DirectCast(ThisDrawing.Utility, AcadUtility).PolarPoint(CLPt, FDAngle, PlanDist)
                                aPts(0) = CLPt(0)
                                aPts(1) = CLPt(1)
                                aPts(2) = CLPt1(0)
                                aPts(3) = CLPt1(1)
                                ' Casing lines sit 0.75 of the scaled width above and below the
                                ' centreline. For example, a width of 0.1 with `SF` 1 puts them
                                ' 0.075 away.
                                PtUp = BSD_Acad_Utilities.PolarPoint(CLPt, D2R(90), PolyWidth * SF * 0.75)
                                PtDown = BSD_Acad_Utilities.PolarPoint(CLPt, D2R(270), PolyWidth * SF * 0.75)

                                obj = ThisDrawing.PaperSpace.AddLightWeightPolyline(aPts)
                                obj.color = PolyColor

                                obj.Layer = linestyle
                                obj.Linetype = ColorVal
                                obj.Thickness = PolyWidth * SF
                                obj.SetXData(BlockDefinition, BlockDefinitionValues)

                                ' The "<CASING>" pattern copies the centreline up and down,
                                ' widening each copy to `PolyWidth` × `BarBuffer` × `SF`.
                                If UCase(LineRange) = "<CASING>" Then
                                    obj2 = obj.Copy
                                    obj2.Move(CLPt, PtUp)
                                    obj2.Layer = linestyle

                                    obj2.color = PolyColor
                                    obj2.Linetype = ColorVal
                                    obj2.Thickness = PolyWidth * BarBuffer * SF
                                    obj2.SetWidth(0, PolyWidth * BarBuffer * SF, PolyWidth * BarBuffer * SF)
                                    obj2.Update()
                                    obj3 = obj.Copy
                                    obj3.Move(CLPt, PtDown)
                                    obj3.Layer = linestyle
                                    obj3.color = PolyColor
                                    obj3.Linetype = ColorVal
                                    obj3.Thickness = PolyWidth * BarBuffer * SF
                                    obj3.SetWidth(0, PolyWidth * BarBuffer * SF, PolyWidth * BarBuffer * SF)
                                    obj3.Update()

                                End If

                                ' Any pattern other than casing, SOLID, empty or "<NONE>" is
                                ' treated as a hatch name. The hatch is drawn along the polyline's
                                ' bounding box, spaced by the scaled `BarBuffer`.
                                If Not UCase(LineRange) = "<CASING>" And Not UCase(LineRange) = "SOLID" And Not LineRange = "" And Not LineRange = "<NONE>" Then

                                    DrawPSHatchObjectByBB(obj, LineRange, BarBuffer * SF, "AD_SHT032404MATBAND", i, True, CDbl(Strings(8)), PolyWidth * SF, UseSym)

                                End If
                                obj = Nothing
                            Else
                                ' Style-less rows draw on the current `linestyle` layer, or on the
                                ' band layer if none has been set yet. Colour, linetype and widths
                                ' carry over from the last styled row or keep their initial
                                ' values.
                                CLPt = DirectCast(ThisDrawing.Utility, AcadUtility).PolarPoint(InsPt, FDAngle, 0)
                                CLPt1 = DirectCast(ThisDrawing.Utility, AcadUtility).PolarPoint(CLPt, FDAngle, PlanDist)
                                aPts(0) = CLPt(0)
                                aPts(1) = CLPt(1)
                                aPts(2) = CLPt1(0)
                                aPts(3) = CLPt1(1)
                                obj = ThisDrawing.PaperSpace.AddLightWeightPolyline(aPts)
                                If Not linestyle = "" Then
                                    obj.Layer = Trim(linestyle)
                                Else
                                    obj.Layer = Trim(layer)
                                End If
                                obj.color = PolyColor
                                obj.Linetype = ColorVal
                                obj.Thickness = PolyWidth * SF
                                ' A zero width is replaced by 0.01 × `SF` before the polyline
                                ' width is set, so style-less runs still get a width.
                                If PolyWidth = 0 Then PolyWidth = SF * 0.01
                                obj.SetWidth(0, PolyWidth * BarBuffer * SF, PolyWidth * BarBuffer * SF)
                                obj.SetXData(BlockDefinition, BlockDefinitionValues)
                                obj.Update()
                                If IsNothing(Strings) = False AndAlso Strings(9) = "True" Then
                                    UseSym = True
                                Else
                                    UseSym = False
                                End If

                                If Not UCase(LineRange) = "<CASING>" And Not UCase(LineRange) = "SOLID" And Not LineRange = "" And Not LineRange = "<NONE>" And Not LineRange = "[EditValue is null]" Then
                                    DrawPSHatchObjectByBB(obj, LineRange, BarBuffer * SF, "AD_SHT032404MATBAND", i, True, CDbl(Strings(8)), PolyWidth * SF, UseSym)

                                End If
                                obj = Nothing
                            End If
                            ' A dimension line across the run is drawn at the dimension point,
                            ' with text sized by the description style height.
                            If IncludeDim = True Then
                                DrawPSDimLine(DimPts(0), DimPts(1), PlanDist, SF, Trim(DimLayer), BlockDefinition, BlockDefinitionValues, fontheight3)
                            End If
                            ' For the first row, when it starts at or after the sheet's equated
                            ' start, the separator anchor moves to half a band height above
                            ' `FirstPt` instead of the segment start.
                            If cnt1 = 0 And retData(3, cnt1) >= CDbl(sht("Beg_Staeq")) Then
                                CLPt = DirectCast(ThisDrawing.Utility, AcadUtility).PolarPoint(FirstPt, D2R(90), ActiveBorder.BdrMatH * 0.5 * SF)
                            End If

                            ' The separator spans the band: from half a band height above the
                            ' anchor down one full height. For example, with `BdrMatH` 0.5 and
                            ' `SF` 1, it runs from +0.25 to −0.25.
                            BfNt = BSD_Acad_Utilities.PolarPoint(CLPt, D2R(90), ActiveBorder.BdrMatH * 0.5 * SF)
                            BlNt = BSD_Acad_Utilities.PolarPoint(BfNt, D2R(270), ActiveBorder.BdrMatH * SF)
                            ' Start separators are drawn for the first row and wherever a row
                            ' starts after the previous row ends, marking a gap. With
                            ' `MatchSeperatorHeight` they cover the full height. Otherwise they
                            ' cover only the upper or lower half, as `wipeoutAbove` selects.
                            If retData(3, cnt1) >= CDbl(sht("Beg_staeq")) Then
                                If IncludeDimSep = True Then
                                    If cnt1 = 0 Then
                                        If MatchSeperatorHeight = True Then
                                            objects = ThisDrawing.PaperSpace.AddLine(BfNt, BlNt)
                                        Else
                                            If wipeoutAbove = True Then
                                                SepPt = BSD_Acad_Utilities.PolarPoint(BfNt, D2R(270), ActiveBorder.BdrMatH * 0.5 * SF)
                                                objects = ThisDrawing.PaperSpace.AddLine(BfNt, SepPt)
                                            Else
                                                SepPt = BSD_Acad_Utilities.PolarPoint(BlNt, D2R(90), ActiveBorder.BdrMatH * 0.5 * SF)
                                                objects = ThisDrawing.PaperSpace.AddLine(BlNt, SepPt)
                                            End If
                                        End If
                                        objects.Layer = Trim(DimLayer)
                                        objects.SetXData(BlockDefinition, BlockDefinitionValues)
                                        objects.Update()
                                        objects = Nothing
                                    ElseIf cnt1 > 0 And retData(3, cnt1) > retData(4, cnt1 - 1) Then
                                        If MatchSeperatorHeight = True Then
                                            objects = ThisDrawing.PaperSpace.AddLine(BfNt, BlNt)
                                        Else
                                            If wipeoutAbove = True Then
                                                SepPt = BSD_Acad_Utilities.PolarPoint(BfNt, D2R(270), ActiveBorder.BdrMatH * 0.5 * SF)
                                                objects = ThisDrawing.PaperSpace.AddLine(BfNt, SepPt)
                                            Else
                                                SepPt = BSD_Acad_Utilities.PolarPoint(BlNt, D2R(90), ActiveBorder.BdrMatH * 0.5 * SF)
                                                objects = ThisDrawing.PaperSpace.AddLine(BlNt, SepPt)
                                            End If
                                        End If
                                        objects.Layer = Trim(DimLayer)
                                        objects.SetXData(BlockDefinition, BlockDefinitionValues)
                                        objects.Update()
                                        objects = Nothing
                                    End If
                                End If

                                ' The start station label sits below the separator's bottom: 1.25
                                ' text heights down when `UPDown` is True, 0.75 otherwise. It is
                                ' then adjusted by `VertGapOther` and `TextOffset`.
                                If ShowSta = True Then
                                    TPt = BSD_Acad_Utilities.PolarPoint(InsPt, D2R(0), 0)
                                    If UPDown = True Then
                                        TPt2 = BSD_Acad_Utilities.PolarPoint(BlNt, D2R(270), fontheight * 1.25 * SF)
                                    Else
                                        TPt2 = BSD_Acad_Utilities.PolarPoint(BlNt, D2R(-90), fontheight * 0.75 * SF)
                                    End If
                                    If VertGapOther <> 0 Then TPt2(1) = TPt2(1) + (SF * VertGapOther)
                                    If TextOffset <> 0 Then
                                        If AlignDir = True Then
                                            TPt2(0) = TPt2(0) - (TextOffset * SF)
                                        Else
                                            TPt2(0) = TPt2(0) + (TextOffset * SF)
                                        End If
                                        TPt2(1) = TPt2(1) + (SF * TextOffset)
                                    End If

                                    ' The start label needs the row to begin strictly after the
                                    ' sheet's equated start, so a run starting exactly at the
                                    ' sheet edge gets no duplicate label.
                                    If retData(3, cnt1) > CDbl(sht("Beg_staeq")) Then

                                        Txt = Format(retData(3, cnt1), sta1)

                                        If cnt1 = 0 Then
                                            If UseMP = "True" Then
                                                Txt = UseMPPrefix & FormatStrMP((retData(3, cnt1)), sta1, False, "", False) & UseMPSuffix
                                            End If
                                        ElseIf cnt1 > 0 And retData(3, cnt1) > retData(4, cnt1 - 1) Then
                                            If UseMP = "True" Then
                                                Txt = UseMPPrefix & FormatStrMP((retData(3, cnt1)), sta1, False, "", False) & UseMPSuffix
                                            End If
                                        End If

                                        oText = ThisDrawing.PaperSpace.AddText(Txt, TPt2, fontheight * SF)
                                        oText.HorizontalAlignment = AcHorizontalAlignment.acHorizontalAlignmentLeft
                                        oText.ScaleFactor = TextWidth
                                        oText.Rotation = D2R(90)
                                        oText.Layer = Trim(TextLayer)
                                        oText.StyleName = Trim(TextName)
                                        oText.ObliqueAngle = D2R(styl1.Oblique)
                                        oText.SetXData(BlockDefinition, BlockDefinitionValues)
                                        oText.Update()
                                        oText = Nothing
                                    End If
                                End If
                            End If

                            ' The end separator uses the same band-height span at the segment's
                            ' far end. It is drawn only when the run ends within the sheet's
                            ' equated end.
                            BfNt2 = BSD_Acad_Utilities.PolarPoint(CLPt1, D2R(90), ActiveBorder.BdrMatH * 0.5 * SF)
                            BlNt2 = BSD_Acad_Utilities.PolarPoint(BfNt2, D2R(270), ActiveBorder.BdrMatH * SF)
                            If retData(4, cnt1) <= CDbl(sht("End_staeq")) Then
                                If IncludeDimSep = True Then
                                    If MatchSeperatorHeight = True Then
                                        objects = ThisDrawing.PaperSpace.AddLine(BfNt2, BlNt2)
                                    Else
                                        If wipeoutAbove = True Then
                                            SepPt = BSD_Acad_Utilities.PolarPoint(BfNt2, D2R(270), ActiveBorder.BdrMatH * 0.5 * SF)
                                            objects = ThisDrawing.PaperSpace.AddLine(BfNt2, SepPt)
                                        Else
                                            SepPt = BSD_Acad_Utilities.PolarPoint(BlNt2, D2R(90), ActiveBorder.BdrMatH * 0.5 * SF)
                                            objects = ThisDrawing.PaperSpace.AddLine(BlNt2, SepPt)
                                        End If
                                    End If
                                    objects.Layer = Trim(DimLayer)
                                    objects.SetXData(BlockDefinition, BlockDefinitionValues)
                                    objects.Update()
                                    objects = Nothing
                                End If
                            End If

                            If ShowSta = True Then
                                If UPDown = True Then
                                    TPt2 = BSD_Acad_Utilities.PolarPoint(BlNt2, D2R(270), fontheight * 1.25 * SF)
                                Else
                                    TPt2 = BSD_Acad_Utilities.PolarPoint(BlNt2, D2R(-90), fontheight * 0.75 * SF)
                                End If
                                If VertGapOther <> 0 Then TPt2(1) = TPt2(1) + (SF * VertGapOther)
                                If TextOffset <> 0 Then
                                    If AlignDir = True Then
                                        TPt2(0) = TPt2(0) - (TextOffset * SF)
                                    Else
                                        TPt2(0) = TPt2(0) + (TextOffset * SF)
                                    End If
                                    TPt2(1) = TPt2(1) + (SF * TextOffset)
                                End If

                                ' The end label is always drawn on the last row. On other rows it
                                ' is drawn only when this run's end exceeds the next run's start.
                                If retData(4, cnt1) <= CDbl(sht("End_staeq")) Then
                                    Txt = Format(retData(4, cnt1), sta1)
                                    If Not cnt1 + 1 > rtnval Then
                                        If retData(4, cnt1) > retData(3, cnt1 + 1) Then
                                            If UseMP = "True" Then
                                                Txt = UseMPPrefix & FormatStrMP((retData(4, cnt1)), sta1, False, "", False) & UseMPSuffix
                                            End If
                                            oText = ThisDrawing.PaperSpace.AddText(Txt, TPt2, fontheight * SF)
                                            oText.HorizontalAlignment = AcHorizontalAlignment.acHorizontalAlignmentLeft
                                            oText.ScaleFactor = TextWidth
                                            oText.Rotation = D2R(90)
                                            oText.Layer = Trim(TextLayer)
                                            oText.StyleName = Trim(TextName)
                                            oText.ObliqueAngle = D2R(styl1.Oblique)
                                            oText.SetXData(BlockDefinition, BlockDefinitionValues)
                                            oText.Update()
                                            oText = Nothing
                                        End If
                                    Else
                                        If UseMP = "True" Then
                                            Txt = UseMPPrefix & FormatStrMP((retData(4, cnt1)), sta1, False, "", False) & UseMPSuffix
                                        End If
                                        oText = ThisDrawing.PaperSpace.AddText(Txt, TPt2, fontheight * SF)
                                        oText.HorizontalAlignment = AcHorizontalAlignment.acHorizontalAlignmentLeft
                                        oText.ScaleFactor = TextWidth
                                        oText.Rotation = D2R(90)
                                        oText.Layer = Trim(TextLayer)
                                        oText.StyleName = Trim(TextName)
                                        oText.ObliqueAngle = D2R(styl1.Oblique)
                                        oText.SetXData(BlockDefinition, BlockDefinitionValues)
                                        oText.Update()
                                        oText = Nothing
                                    End If
                                End If
                            End If

                            CLPt = BSD_Acad_Utilities.PolarPoint(LastPt, FDAngle, PlanDist * 0.5)
                            CLPt1 = BSD_Acad_Utilities.PolarPoint(CLPt, D2R(270), ActiveBorder.BdrMatH * SF)

                        Else
                            ' In the alternate layout, a zero style id draws with the previous
                            ' row's layer, colour and widths.
                            If retData(8, cnt1) <> "0" Or retData(8, cnt1) <> 0 Then
                                Linetype = findLinearStyle(retData(8, cnt1))

                                If Len(Linetype) > 1 Then
                                    Strings = Split(Linetype, "|")
                                    linestyle = Trim(Strings(1))
                                    BarBuffer = Strings(4)
                                    LineRange = Trim(Strings(5))
                                    PolyWidth = Strings(3)
                                    ColorVal = Trim(Strings(7))
                                    PolyColor = Strings(2)
                                    PolyWeight = Strings(6)
                                End If
                            End If

                            If DoesLayerExist(Trim(linestyle)) = False Then
                                BuildLayer(Trim(linestyle), ColorVal, PolyColor)
                            End If

                            CLPt = BSD_Acad_Utilities.PolarPoint(InsPt, FDAngle, 0)
                            CLPt1 = BSD_Acad_Utilities.PolarPoint(CLPt, FDAngle, PlanDist)
                            aPts(0) = CLPt(0)
                            aPts(1) = CLPt(1)
                            aPts(2) = CLPt1(0)
                            aPts(3) = CLPt1(1)
                            PtUp = BSD_Acad_Utilities.PolarPoint(CLPt, D2R(90), PolyWidth * SF * 0.75)
                            PtDown = BSD_Acad_Utilities.PolarPoint(CLPt, D2R(270), PolyWidth * SF * 0.75)

                            obj = ThisDrawing.PaperSpace.AddLightWeightPolyline(aPts)
                            obj.SetXData(BlockDefinition, BlockDefinitionValues)
                            obj.color = PolyColor
                            obj.Layer = linestyle
                            obj.Linetype = ColorVal
                            obj.Thickness = PolyWidth * SF
                            ' Here the centre polyline is widened to the scaled style width, not
                            ' scaled by `BarBuffer` as in the default layout.
                            obj.SetWidth(0, PolyWidth * SF, PolyWidth * SF)
                            If UCase(LineRange) = "<CASING>" Then
                                obj2 = obj.Copy
                                obj2.Move(CLPt, PtUp)
                                obj2.Layer = linestyle
                                obj2.color = PolyColor
                                obj2.Linetype = ColorVal
                                obj2.Thickness = PolyWidth * BarBuffer * SF
                                obj2.SetWidth(0, PolyWidth * BarBuffer * SF, PolyWidth * BarBuffer * SF)
                                obj2.Update()
                                obj3 = obj.Copy
                                obj3.Move(CLPt, PtDown)
                                obj3.Layer = linestyle
                                obj3.color = PolyColor
                                obj3.Linetype = ColorVal
                                obj3.Thickness = PolyWidth * BarBuffer * SF
                                obj3.SetWidth(0, PolyWidth * BarBuffer * SF, PolyWidth * BarBuffer * SF)
                                obj3.Update()
                            Else
                                obj.Update()
                            End If
                            ' Symbol hatching depends on field 9 of the last style record read;
                            ' without any record, it stays off.
                            If IsNothing(Strings) = False Then
                                If Strings(9) = "True" Then
                                    UseSym = True
                                Else
                                    UseSym = False
                                End If
                            Else
                                UseSym = False
                            End If
                            If Not UCase(LineRange) = "SOLID" And Not LineRange = "" And Not LineRange = "<CASING>" And Not LineRange = "<NONE>" And Not LineRange = "[EditValue is null]" Then
                                DrawPSHatchObjectByBB(obj, LineRange, BarBuffer * SF, "AD_SHT032404MATBAND", i, True, CDbl(Strings(8)), PolyWidth * SF, UseSym)

                            End If


                            obj = Nothing

                            If IncludeDim = True Then
                                DrawPSDimLine(DimPts(0), DimPts(1), PlanDist, SF, DimLayer, BlockDefinition, BlockDefinitionValues, fontheight3)
                            End If
                            ' With `MatchSeperatorHeight`, the separator runs between the first
                            ' and last guide points offset by the run length. Otherwise it runs
                            ' between `BasePt` and `InsPt`, offset the same way, and only for runs
                            ' ending before the sheet end.
                            If MatchSeperatorHeight = True Then
                                CLPt = BSD_Acad_Utilities.PolarPoint(FirstPt, FDAngle, PlanDist)
                                CLPt1 = BSD_Acad_Utilities.PolarPoint(LastPt, FDAngle, PlanDist)
                            Else
                                If retData(4, cnt1) < CDbl(sht("End_Staeq")) Then
                                    CLPt = BSD_Acad_Utilities.PolarPoint(BasePt, FDAngle, PlanDist)
                                    CLPt1 = BSD_Acad_Utilities.PolarPoint(InsPt, FDAngle, PlanDist)
                                End If
                            End If
                            ' A separator and its end station are drawn only for runs ending
                            ' before the sheet's equated end, so the sheet edge gets no separator
                            ' of its own.
                            If IncludeDimSep = True And retData(4, cnt1) < CDbl(sht("End_Staeq")) Then
                                objects = ThisDrawing.PaperSpace.AddLine(CLPt, CLPt1)
                                objects.Layer = Trim(DimLayer)
                                objects.SetXData(BlockDefinition, BlockDefinitionValues)
                                objects.Update()
                                objects = Nothing

                                If ShowSta = True Then
                                    ' For reversed alignments, the label goes 0.2 text heights to
                                    ' one side of the separator's first point, the side depending
                                    ' on `wipeoutAbove`. For forward alignments, the last row's
                                    ' label is taken from `CLPt1`.
                                    If AlignDir = False Then
                                        If wipeoutAbove = True Then
                                            TPt = BSD_Acad_Utilities.PolarPoint(CLPt, D2R(0), fontheight * SF * 0.2)
                                        Else
                                            TPt = BSD_Acad_Utilities.PolarPoint(CLPt, D2R(180), fontheight * SF * 0.2)
                                        End If
                                        If VertGap <> 0 Then TPt(1) = TPt(1) + (SF * VertGap)
                                        If TextOffset <> 0 Then
                                            If AlignDir = True Then
                                                TPt(0) = TPt(0) - (TextOffset * SF)
                                            Else
                                                TPt(0) = TPt(0) + (TextOffset * SF)
                                            End If
                                            TPt(1) = TPt(1) + (SF * TextOffset)
                                        End If
                                        Txt = Format(retData(4, cnt1), sta1)
                                        If UseMP = "True" Then
                                            Txt = UseMPPrefix & FormatStrMP((retData(4, cnt1)), sta1, False, "", False) & UseMPSuffix
                                        End If
                                        oText = ThisDrawing.PaperSpace.AddText(Txt, TPt, fontheight * SF)
                                        oText.HorizontalAlignment = AcHorizontalAlignment.acHorizontalAlignmentLeft
                                    Else
                                        If cnt1 = rtnval Then
                                            TPt = BSD_Acad_Utilities.PolarPoint(CLPt1, D2R(180), fontheight * SF * 0.2)
                                        Else
                                            TPt = BSD_Acad_Utilities.PolarPoint(CLPt, D2R(180), fontheight * SF * 0.2)
                                        End If
                                        If VertGap <> 0 Then TPt(1) = TPt(1) + (SF * VertGap)
                                        If TextOffset <> 0 Then
                                            If AlignDir = True Then
                                                TPt(0) = TPt(0) - (TextOffset * SF)
                                            Else
                                                TPt(0) = TPt(0) + (TextOffset * SF)
                                            End If
                                            TPt(1) = TPt(1) + (SF * TextOffset)
                                        End If
                                        Txt = Format(retData(4, cnt1), sta1)
                                        If UseMP = "True" Then
                                            Txt = UseMPPrefix & FormatStrMP((retData(4, cnt1)), sta1, False, "", False) & UseMPSuffix
                                        End If

                                        ' ---Done with Active String if there is one
                                        If InStr(1, retData(9, cnt1), "!!", CompareMethod.Text) > 0 Then
                                            oText = Nothing
                                        Else
                                            oText = ThisDrawing.PaperSpace.AddText(Txt, TPt, fontheight * SF)
                                            oText.HorizontalAlignment = AcHorizontalAlignment.acHorizontalAlignmentLeft
                                        End If
                                    End If
                                    If IsNothing(oText) = False Then
                                        oText.ScaleFactor = TextWidth
                                        oText.Rotation = D2R(90)
                                        oText.Layer = Trim(TextLayer)
                                        oText.StyleName = Trim(TextName)
                                        oText.ObliqueAngle = D2R(styl1.Oblique)
                                        oText.SetXData(BlockDefinition, BlockDefinitionValues)
                                        oText.Update()
                                        oText = Nothing
                                    End If
                                End If
                            End If
                        End If
                    End If

                    ' Distance text is drawn only for event bands with distance display on and one
                    ' of the four known styles. It is centred on `tVal`, with the unit suffix
                    ' appended.
                    If EventType = 0 Then
                        If ShowDist = True And (DimStyle = "Bubble Above Length" Or DimStyle = "Length Above Bubble" Or DimStyle = "Bubble Above" Or DimStyle = "Bubble Below") Then
                            EndPoint = retData(10, cnt1)
                            ' Column 10 is printed with the distance format plus the unit. For
                            ' example, 152.346 with `DisPrec` 2 in feet prints "152.35'".
                            oText = ThisDrawing.PaperSpace.AddText(Format(EndPoint, sta2) & w, tVal, fontheight2 * SF)
                            oText.HorizontalAlignment = AcHorizontalAlignment.acHorizontalAlignmentMiddle
                            oText.TextAlignmentPoint = tVal
                            oText.ScaleFactor = TextWidth2
                            oText.Rotation = 0
                            oText.Layer = Trim(TextLayer2)
                            oText.StyleName = Trim(TextName2)
                            oText.ObliqueAngle = D2R(styl2.Oblique)
                            oText.SetXData(BlockDefinition, BlockDefinitionValues)
                            oText.Update()
                            ' With masking on, each distance text gets a wipeout named with the
                            ' row index, so the names stay distinct along the band.
                            If DimMask = True Then
                                CreateWipeout(oText, cnt1, "MaterialDimension", "MaterialDimension" & cnt1, 0, Nothing)
                            End If
                            oText = Nothing
                        End If
                    End If

                    ' Descriptions containing any "!" are not written. Others are centred two
                    ' distance-text heights below the bubble point.
                    If ShowDesc = True Then
                        If InStr(1, UCase(retData(9, cnt1)), "!", CompareMethod.Text) < 1 Then
                            TPt3 = BSD_Acad_Utilities.PolarPoint(NewPt, D2R(90), -fontheight2 * 2 * SF)
                            objText1 = ThisDrawing.PaperSpace.AddText(retData(9, cnt1), TPt3, fontheight3 * SF)
                        End If
                        If IsNothing(objText1) = False Then
                            objText1.HorizontalAlignment = AcHorizontalAlignment.acHorizontalAlignmentMiddle
                            objText1.TextAlignmentPoint = TPt3
                            objText1.ScaleFactor = TextWidth3
                            objText1.Rotation = 0
                            objText1.Layer = Trim(TextLayer3)
                            objText1.StyleName = Trim(TextName3)
                            objText1.ObliqueAngle = D2R(styl3.Oblique)
                            objText1.SetXData(BlockDefinition, BlockDefinitionValues)
                            objText1.Update()
                            If DimMask = True Then
                                CreateWipeout(objText1, cnt1, "MaterialDesc", "MaterialDesc" & cnt1, 0, Nothing)
                            End If
                            objText1 = Nothing
                        End If
                    End If
                Next

                ' The closing match line stands at `distance` along the band from `IPt` and spans
                ' one band height, centred on the band.
                If EventType = 0 Then
                    CLPt = BSD_Acad_Utilities.PolarPoint(IPt, FDAngle, distance)
                    CLPt = BSD_Acad_Utilities.PolarPoint(CLPt, D2R(90), ActiveBorder.BdrMatH * SF * 0.5)
                    CLPt1 = BSD_Acad_Utilities.PolarPoint(CLPt, D2R(270), ActiveBorder.BdrMatH * SF)
                    ' `HalfMatchline` shifts the line to the lower half. For example, with
                    ' `BdrMatH` 0.6 and `SF` 1, the line runs from 0 to −0.3 instead of +0.3 to
                    ' −0.3.
                    If HalfMatchline = True Then
                        CLPt = BSD_Acad_Utilities.PolarPoint(CLPt, D2R(270), ActiveBorder.BdrMatH * SF * 0.5)
                        CLPt1 = BSD_Acad_Utilities.PolarPoint(CLPt, D2R(270), ActiveBorder.BdrMatH * SF * 0.5)
                    End If
                    objects = ThisDrawing.PaperSpace.AddLine(CLPt, CLPt1)
                    objects.Layer = Trim(DimLayer)
                    objects.SetXData(BlockDefinition, BlockDefinitionValues)
                    objects.Update()
                    objects = Nothing
                    ' `cnt1` is set back to the last row so the end station logic can read that
                    ' row's end station and description.
                    cnt1 = rtnval
                    If ShowSta = True Then
                        If AlignDir = False Then
                            TPt = BSD_Acad_Utilities.PolarPoint(CLPt1, D2R(180), fontheight * SF * 0.3)
                        Else
                            TPt = BSD_Acad_Utilities.PolarPoint(CLPt1, D2R(0), -fontheight * SF * 0.3)
                        End If
                        ' If the last row ends exactly at the sheet's `End_Staeq`, its own end
                        ' station is printed. Otherwise the sheet's equated end is used, or
                        ' `End_Sta` in milepost form.
                        If retData(4, cnt1) = CDbl(sht("End_Staeq")) Then
                            Txt = Format(CDbl(retData(4, cnt1)), sta1)
                        Else
                            Txt = Format(CDbl(sht("End_Staeq")), sta1)
                        End If
                        If UseMP = "True" Then
                            If retData(4, cnt1) = CDbl(sht("End_Staeq")) Then
                                Txt = UseMPPrefix & FormatStrMP((retData(4, cnt1)), sta1, False, "", False) & UseMPSuffix
                            Else
                                Txt = UseMPPrefix & FormatStrMP(CDbl(sht("End_Sta")), sta1, False, "", False) & UseMPSuffix
                            End If
                        End If
                        If TextOffset <> 0 Then
                            If AlignDir = True Then
                                TPt(0) = TPt(0) - (TextOffset * SF)
                            Else
                                TPt(0) = TPt(0) + (TextOffset * SF)
                            End If
                            TPt(1) = TPt(1) + (SF * TextOffset)
                        End If
                        If InStr(1, retData(9, cnt1), "!!", CompareMethod.Text) > 0 Then
                            oText = Nothing
                        Else
                            oText = ThisDrawing.PaperSpace.AddText(Txt, TPt, fontheight * SF)
                            oText.HorizontalAlignment = AcHorizontalAlignment.acHorizontalAlignmentLeft
                        End If
                        If IsNothing(oText) = False Then
                            oText.ScaleFactor = TextWidth
                            oText.Rotation = D2R(90)
                            oText.Layer = Trim(TextLayer)
                            oText.StyleName = Trim(TextName)
                            oText.ObliqueAngle = D2R(styl1.Oblique)
                            oText.SetXData(BlockDefinition, BlockDefinitionValues)
                            oText.Update()
                            oText = Nothing
                        End If
                    End If
                End If
            End If


        Catch ex As Exception
            ' Any other exception ends the drawing with its message. Entities added before the
            ' failure stay in paper space.
            MsgBox(ex.Message, vbInformation + vbOKOnly, "Event Feature Band")
        End Try

    End Function

End Class
