#Region "Imports directives"
Imports System.Runtime.InteropServices
Imports Autodesk.AutoCAD.Interop.Common
#End Region

Partial Public Class glbDraw

    ''' <summary>
    ''' Draws the environmental band for one sheet in paper space as up to six rows of station
    ''' ranges, one row per configured line. Each range gets a tick at each end and a centred
    ''' description label. X and Y set the base point. SF is ByRef, so resetting it below changes
    ''' the caller's value too. shtrow must supply beg_sta, end_sta, beg_staeq, end_staeq and, when
    ''' bViewportScale is False, Scale. Every exit returns Nothing.
    ''' </summary>
    Public Function DrawPSEnvironmental(ByRef X As Double, ByRef Y As Double, ByRef dist As Double, _
                                        ByRef i As Integer, ByRef SF As Double, ByVal shtrow As DataRow)

        ' pnt1 is the base point built from X and Y. The other points are Objects because
        ' PolarPoint results are assigned to them. pnt2 marks beg_sta on the baseline, and pnt3 is
        ' the row-centre cursor that moves along a row. pnt4 follows pnt3 at baseline height for
        ' station text, pnt5 is where station text is inserted, and pnt6 and pnt7 are the two ends
        ' of each tick.
        Dim pnt1(2) As Double
        Dim pnt2 As Object
        Dim pnt3 As Object
        Dim pnt4 As Object
        Dim pnt5 As Object
        Dim pnt6 As Object
        Dim pnt7 As Object
        Dim objLayer As AcadLayer
        Dim labeltext As AcadText
        Dim textstyle As AcadTextStyle
        Dim objTextStyle As AcadTextStyle
        Dim LabelLine As AcadLine
        Dim shtLength As Double
        ' envbandSets holds the NoLines setting as GetSettings returns it. It is compared with 0
        ' to 5 to decide how many rows run, and it divides BdrEnvH to give each row's height.
        Dim envbandSets As Object
        ' LineLn is an angle in radians that is added to every move along a row. It is 0 or 180
        ' degrees, depending on Direction.
        Dim LineLn As Double
        ' XLoc and YLoc receive the two corners from GetBoundingBox when a label is circled.
        Dim XLoc As Object
        Dim YLoc As Object

        ' line1 to line6 hold the Line1 to Line6 settings, one per row. Each is passed to
        ' readEnvLoc to load the ranges for its row.
        Dim line1 As String
        Dim line2 As String
        Dim line3 As String
        Dim line4 As String
        Dim line5 As String
        Dim line6 As String

        ' envlayer starts as a new, empty style object and is replaced by GetTextStyle when a
        ' station style is configured. envlayer1 to envlayer6 start as Nothing. The IsNothing
        ' tests on them decide whether a row's oblique angle is set.
        Dim envlayer As New TORRAVIO_TextStyle
        Dim envlayer1 As TORRAVIO_TextStyle = Nothing
        Dim envlayer2 As TORRAVIO_TextStyle = Nothing
        Dim envlayer3 As TORRAVIO_TextStyle = Nothing
        Dim envlayer4 As TORRAVIO_TextStyle = Nothing
        Dim envlayer5 As TORRAVIO_TextStyle = Nothing
        Dim envlayer6 As TORRAVIO_TextStyle = Nothing
        Dim envland As AcadLayer
        Dim envland1 As AcadLayer

        ' EnvTextStyle1 to EnvTextStyle6 hold one style index per row, and EnvStationTextStyle
        ' holds the index for station text. A value of 0 or less means no configured style.
        Dim EnvTextStyle1 As Integer
        Dim EnvTextStyle2 As Integer
        Dim EnvTextStyle3 As Integer
        Dim EnvTextStyle4 As Integer
        Dim EnvTextStyle5 As Integer
        Dim EnvTextStyle6 As Integer
        Dim EnvStationTextStyle As Integer

        ' Each group of EnvTextStyleN fields is a copy of the style read for row N. They are
        ' filled inside that row's loop, so they keep their values from one range to the next.
        Dim EnvTextStyle1Name As String
        Dim EnvTextStyle1Layer As String
        Dim EnvTextStyle1Color As String
        Dim EnvTextStyle1Height As Double
        Dim EnvTextStyle1Width As Double
        Dim EnvTextStyle1Angle As Double
        Dim EnvTextStyle1Font As String
        Dim EnvTextStyle1Just As String
        Dim EnvTextStyle1Offset As Double
        Dim EnvTextStyle1Chars As Integer
        Dim EnvTextStyle1Wrap As Boolean
        Dim EnvTextStyle1Style As String
        Dim EnvTextStyle2Name As String
        Dim EnvTextStyle2Layer As String
        Dim EnvTextStyle2Color As String
        Dim EnvTextStyle2Height As Double
        Dim EnvTextStyle2Width As Double
        Dim EnvTextStyle2Angle As Double
        Dim EnvTextStyle2Font As String
        Dim EnvTextStyle2Just As String
        Dim EnvTextStyle2Offset As Double
        Dim EnvTextStyle2Chars As Integer
        Dim EnvTextStyle2Wrap As Boolean
        Dim EnvTextStyle2Style As String
        Dim EnvTextStyle3Name As String
        Dim EnvTextStyle3Layer As String
        Dim EnvTextStyle3Color As String
        Dim EnvTextStyle3Height As Double
        Dim EnvTextStyle3Width As Double
        Dim EnvTextStyle3Angle As Double
        Dim EnvTextStyle3Font As String
        Dim EnvTextStyle3Just As String
        Dim EnvTextStyle3Offset As Double
        Dim EnvTextStyle3Chars As Integer
        Dim EnvTextStyle3Wrap As Boolean
        Dim EnvTextStyle3Style As String
        Dim EnvTextStyle4Name As String
        Dim EnvTextStyle4Layer As String
        Dim EnvTextStyle4Color As String
        Dim EnvTextStyle4Height As Double
        Dim EnvTextStyle4Width As Double
        Dim EnvTextStyle4Angle As Double
        Dim EnvTextStyle4Font As String
        Dim EnvTextStyle4Just As String
        Dim EnvTextStyle4Offset As Double
        Dim EnvTextStyle4Chars As Integer
        Dim EnvTextStyle4Wrap As Boolean
        Dim EnvTextStyle4Style As String
        Dim EnvTextStyle5Name As String
        Dim EnvTextStyle5Layer As String
        Dim EnvTextStyle5Color As String
        Dim EnvTextStyle5Height As Double
        Dim EnvTextStyle5Width As Double
        Dim EnvTextStyle5Angle As Double
        Dim EnvTextStyle5Font As String
        Dim EnvTextStyle5Just As String
        Dim EnvTextStyle5Offset As Double
        Dim EnvTextStyle5Chars As Integer
        Dim EnvTextStyle5Wrap As Boolean
        Dim EnvTextStyle5Style As String
        Dim EnvTextStyle6Name As String
        Dim EnvTextStyle6Layer As String
        Dim EnvTextStyle6Color As String
        Dim EnvTextStyle6Height As Double
        Dim EnvTextStyle6Width As Double
        Dim EnvTextStyle6Angle As Double
        Dim EnvTextStyle6Font As String
        Dim EnvTextStyle6Just As String
        Dim EnvTextStyle6Offset As Double
        Dim EnvTextStyle6Chars As Integer
        Dim EnvTextStyle6Wrap As Boolean
        Dim EnvTextStyle6Style As String

        ' envstasignore holds the MinLength setting. When envstasignore times SF is larger than a
        ' range's width value, it sets the steps across that range instead.
        Dim envstasignore As Double
        Dim bDirection As Boolean
        ' fx receives readEnvLoc's result for the current row. Only its sign is tested.
        Dim fx As Integer
        ' pntr is the range index shared by all six row loops and by the station text drawn before
        ' row 1's loop.
        Dim pntr As Integer
        ' arrIdx is a distance, not an index. It holds each step along a row in drawing units.
        Dim arrIdx As Double
        ' linedist holds a station: the end of the range last drawn, or the first range's start
        ' before a row begins. It is the reference for the 0.5 gap test.
        Dim linedist As Double

        ' These hold the station text settings. They take the EnvStationTextStyle values when that
        ' index is positive.
        Dim textstylename As String
        Dim textAlignment As AcAlignment
        Dim textFont As String
        Dim textFontPath As String
        ' textHeight is a String, and CDbl turns it back into a number at each use.
        Dim textHeight As String
        Dim textLayer As String
        Dim textColor As String
        Dim textAngle As Double
        Dim textJust As String
        Dim textOffset As Double
        Dim textChars As Integer
        Dim textWrap As Boolean
        Dim textStyleType As String
        Dim texttext As String

        ' EnvWidth is the width factor that station text gets through ScaleFactor.
        Dim EnvWidth As Double
        ' texty holds the formatted station text for one tick.
        Dim texty As String
        Dim LType As Short
        Dim LabelFormat As String
        Dim precision As Integer
        ' stationPrec is the Format pattern chosen from the StationPrec setting.
        Dim stationPrec As String

        ' oblique stays 0 unless a station style is configured.
        Dim oblique As Double
        ' The prefix, suffix, circle-layer, circle and underline settings below are kept one per
        ' row, numbered like the rows they serve.
        Dim EnvCircle1Prefix As String
        Dim EnvCircle2Prefix As String
        Dim EnvCircle3Prefix As String
        Dim EnvCircle4Prefix As String
        Dim EnvCircle5Prefix As String
        Dim EnvCircle6Prefix As String
        Dim EnvCircle1Suffix As String
        Dim EnvCircle2Suffix As String
        Dim EnvCircle3Suffix As String
        Dim EnvCircle4Suffix As String
        Dim EnvCircle5Suffix As String
        Dim EnvCircle6Suffix As String
        Dim EnvLayerCircle1 As String
        Dim EnvLayerCircle2 As String
        Dim EnvLayerCircle3 As String
        Dim EnvLayerCircle4 As String
        Dim EnvLayerCircle5 As String
        Dim EnvLayerCircle6 As String
        Dim EnvCircle1 As Boolean
        Dim EnvCircle2 As Boolean
        Dim EnvCircle3 As Boolean
        Dim EnvCircle4 As Boolean
        Dim EnvCircle5 As Boolean
        Dim EnvCircle6 As Boolean
        Dim EnvUnderline1 As Boolean
        Dim EnvUnderline2 As Boolean
        Dim EnvUnderline3 As Boolean
        Dim EnvUnderline4 As Boolean
        Dim EnvUnderline5 As Boolean
        Dim EnvUnderline6 As Boolean
        Dim DisplaySta As Boolean
        Dim UseMP As Boolean
        ' Each underline string stays "" and adds nothing to the label unless that row's Underline
        ' setting is True.
        Dim underline1 As String = ""
        Dim underline2 As String = ""
        Dim underline3 As String = ""
        Dim underline4 As String = ""
        Dim underline5 As String = ""
        Dim underline6 As String = ""
        ' lerdx and lerdy are parallel xdata arrays indexed 0 to 3. The group code at each index
        ' of lerdx describes the value at the same index of lerdy.
        Dim lerdx() As Short = New Short(3) {}
        Dim lerdy() As Object = New Object(3) {}

        shtLength = CDbl(shtrow("end_sta")) - CDbl(shtrow("beg_sta"))

        ' Every entity drawn here gets this same xdata. Group code 1001 names the application, and
        ' each following 1000 entry holds one string: DwgDB, alignID and i.
        lerdx(0) = 1001
        ' SetXData needs this application name to be registered in the drawing, and every entity
        ' drawn here carries it.
        lerdy(0) = "AD_SHT032404ENVBAND"
        lerdx(1) = 1000
        lerdy(1) = DwgDB
        lerdx(2) = 1000
        lerdy(2) = alignID
        lerdx(3) = 1000
        ' i is not changed in this function, so the value stored is the one the caller passed.
        lerdy(3) = i

        ' NoLines is the number of rows to draw, up to six.
        envbandSets = US.GetSettings("AlignmentDB", "EnvBand", "NoLines", "0", "<DEFAULT>", "<NA>")
        ' Zero rows means nothing to draw. Returning here also keeps the later 1 / envbandSets
        ' row-height terms from dividing by zero.
        If envbandSets = 0 Then
            Return Nothing
        End If

        ' MinLength defaults to 0, which disables the minimum step between ticks.
        envstasignore = US.GetSettings("AlignmentDB", "EnvBand", "MinLength", 0.0#, "<DEFAULT>", "<NA>")
        ' After each readEnvLoc call, the code reads EnvStasLst, EnvEqStasLst and EnvDescLst. Each
        ' row's ranges therefore come from the call made with that row's own line setting.
        line1 = US.GetSettings("AlignmentDB", "EnvBand", "Line1", "", "<DEFAULT>", "<NA>")
        line2 = US.GetSettings("AlignmentDB", "EnvBand", "Line2", "", "<DEFAULT>", "<NA>")
        line3 = US.GetSettings("AlignmentDB", "EnvBand", "Line3", "", "<DEFAULT>", "<NA>")
        line4 = US.GetSettings("AlignmentDB", "EnvBand", "Line4", "", "<DEFAULT>", "<NA>")
        line5 = US.GetSettings("AlignmentDB", "EnvBand", "Line5", "", "<DEFAULT>", "<NA>")
        line6 = US.GetSettings("AlignmentDB", "EnvBand", "Line6", "", "<DEFAULT>", "<NA>")
        ' The ENVFont1 font feeds both the ENVIORMENTALTEXT style and row 1's ENVTEXT fallback.
        ' When EnvTextStyle1 is positive, row 1's loop replaces it with the configured style's
        ' font.
        EnvTextStyle1Font = US.GetSettings("AlignmentDB", "EnvBand", "ENVFont1", "Romans", "<DEFAULT>", "<NA>")
        ' Direction defaults to True, which runs stations left to right.
        bDirection = US.GetSettings("AlignmentDB", "SheetExtract", "Direction", True, "<DEFAULT>", "<NA>")
        ' This layer holds every tick and all station text. A configured station style replaces it
        ' with that style's layer.
        textLayer = US.GetSettings("AlignmentDB", "EnvStations", "LayerCalls", "ENVLayer", "<DEFAULT>", "<NA>")
        ' A configured station style replaces this width with its own.
        EnvWidth = US.GetSettings("AlignmentDB", "SheetExtract", "ENVWidth", 0.8, "<DEFAULT>", "<NA>")
        ' Prefix N and suffix N wrap each description in row N. For example, prefix "A-" and
        ' suffix "-1" turn "WET" into "A-WET-1".
        EnvCircle1Prefix = US.GetSettings("AlignmentDB", "EnvBand", "Prefix1", "", "<DEFAULT>", "<NA>")
        EnvCircle2Prefix = US.GetSettings("AlignmentDB", "EnvBand", "Prefix2", "", "<DEFAULT>", "<NA>")
        EnvCircle3Prefix = US.GetSettings("AlignmentDB", "EnvBand", "Prefix3", "", "<DEFAULT>", "<NA>")
        EnvCircle4Prefix = US.GetSettings("AlignmentDB", "EnvBand", "Prefix4", "", "<DEFAULT>", "<NA>")
        EnvCircle5Prefix = US.GetSettings("AlignmentDB", "EnvBand", "Prefix5", "", "<DEFAULT>", "<NA>")
        EnvCircle6Prefix = US.GetSettings("AlignmentDB", "EnvBand", "Prefix6", "", "<DEFAULT>", "<NA>")
        EnvCircle1Suffix = US.GetSettings("AlignmentDB", "EnvBand", "Suffix1", "", "<DEFAULT>", "<NA>")
        EnvCircle2Suffix = US.GetSettings("AlignmentDB", "EnvBand", "Suffix2", "", "<DEFAULT>", "<NA>")
        EnvCircle3Suffix = US.GetSettings("AlignmentDB", "EnvBand", "Suffix3", "", "<DEFAULT>", "<NA>")
        EnvCircle4Suffix = US.GetSettings("AlignmentDB", "EnvBand", "Suffix4", "", "<DEFAULT>", "<NA>")
        EnvCircle5Suffix = US.GetSettings("AlignmentDB", "EnvBand", "Suffix5", "", "<DEFAULT>", "<NA>")
        EnvCircle6Suffix = US.GetSettings("AlignmentDB", "EnvBand", "Suffix6", "", "<DEFAULT>", "<NA>")

        ' Each row's label circles go on that row's own layer, and all six default to the same
        ' name.
        EnvLayerCircle1 = US.GetSettings("AlignmentDB", "EnvBand", "LayerCircle1", "EnvironmentalBandCircle", "<DEFAULT>", "<NA>")
        EnvLayerCircle2 = US.GetSettings("AlignmentDB", "EnvBand", "LayerCircle2", "EnvironmentalBandCircle", "<DEFAULT>", "<NA>")
        EnvLayerCircle3 = US.GetSettings("AlignmentDB", "EnvBand", "LayerCircle3", "EnvironmentalBandCircle", "<DEFAULT>", "<NA>")
        EnvLayerCircle4 = US.GetSettings("AlignmentDB", "EnvBand", "LayerCircle4", "EnvironmentalBandCircle", "<DEFAULT>", "<NA>")
        EnvLayerCircle5 = US.GetSettings("AlignmentDB", "EnvBand", "LayerCircle5", "EnvironmentalBandCircle", "<DEFAULT>", "<NA>")
        EnvLayerCircle6 = US.GetSettings("AlignmentDB", "EnvBand", "LayerCircle6", "EnvironmentalBandCircle", "<DEFAULT>", "<NA>")

        ' When CircleN is True, an enclosing polyline circle is drawn round each label in row N.
        EnvCircle1 = US.GetSettings("AlignmentDB", "EnvBand", "Circle1", False, "<DEFAULT>", "<NA>")
        EnvCircle2 = US.GetSettings("AlignmentDB", "EnvBand", "Circle2", False, "<DEFAULT>", "<NA>")
        EnvCircle3 = US.GetSettings("AlignmentDB", "EnvBand", "Circle3", False, "<DEFAULT>", "<NA>")
        EnvCircle4 = US.GetSettings("AlignmentDB", "EnvBand", "Circle4", False, "<DEFAULT>", "<NA>")
        EnvCircle5 = US.GetSettings("AlignmentDB", "EnvBand", "Circle5", False, "<DEFAULT>", "<NA>")
        EnvCircle6 = US.GetSettings("AlignmentDB", "EnvBand", "Circle6", False, "<DEFAULT>", "<NA>")

        EnvUnderline1 = US.GetSettings("AlignmentDB", "EnvBand", "Underline1", False, "<DEFAULT>", "<NA>")
        EnvUnderline2 = US.GetSettings("AlignmentDB", "EnvBand", "Underline2", False, "<DEFAULT>", "<NA>")
        EnvUnderline3 = US.GetSettings("AlignmentDB", "EnvBand", "Underline3", False, "<DEFAULT>", "<NA>")
        EnvUnderline4 = US.GetSettings("AlignmentDB", "EnvBand", "Underline4", False, "<DEFAULT>", "<NA>")
        EnvUnderline5 = US.GetSettings("AlignmentDB", "EnvBand", "Underline5", False, "<DEFAULT>", "<NA>")
        EnvUnderline6 = US.GetSettings("AlignmentDB", "EnvBand", "Underline6", False, "<DEFAULT>", "<NA>")

        ' Station text is drawn only in row 1's loop, and rows 2 to 6 never read this flag.
        DisplaySta = US.GetSettings("AlignmentDB", "EnvBand", "DisplaySta", False, "<DEFAULT>", "<NA>")
        UseMP = US.GetSettings("AlignmentDB", "SheetExtract", "UseMP", False, "<DEFAULT>", "<NA>")

        ' Without viewport scaling, sizes are not multiplied by a scale factor. Because SF is
        ' ByRef, the caller's value also becomes 1.
        If bViewportScale = False Then

            SF = 1

        End If

        ' A positive index selects a configured style for that row's labels. Only row 1 has a
        ' fallback style when its index is 0 or less.
        EnvTextStyle1 = US.GetSettings("AlignmentDB", "EnvBand", "EnvTextStyle1", -1, "<DEFAULT>", "<NA>")
        EnvTextStyle2 = US.GetSettings("AlignmentDB", "EnvBand", "EnvTextStyle2", -1, "<DEFAULT>", "<NA>")
        EnvTextStyle3 = US.GetSettings("AlignmentDB", "EnvBand", "EnvTextStyle3", -1, "<DEFAULT>", "<NA>")
        EnvTextStyle4 = US.GetSettings("AlignmentDB", "EnvBand", "EnvTextStyle4", -1, "<DEFAULT>", "<NA>")
        EnvTextStyle5 = US.GetSettings("AlignmentDB", "EnvBand", "EnvTextStyle5", -1, "<DEFAULT>", "<NA>")
        EnvTextStyle6 = US.GetSettings("AlignmentDB", "EnvBand", "EnvTextStyle6", -1, "<DEFAULT>", "<NA>")

        EnvStationTextStyle = US.GetSettings("AlignmentDB", "EnvStations", "EnvStationTextStyle", -1, "<DEFAULT>", "<NA>")

        ' A positive EnvStationTextStyle selects a configured style for station text, including
        ' its layer, colour, width and oblique angle. Otherwise station text uses the
        ' ENVIORMENTALTEXT style with the ENVFont1 font.
        If EnvStationTextStyle > 0 Then

            ' GetTextStyle returns the stored style for this index, and every field below is
            ' copied from it.
            envlayer = GetTextStyle(EnvStationTextStyle)
            textstylename = envlayer.Name
            textLayer = envlayer.Layer
            textColor = envlayer.Color
            ' Width, Angle, Height and Offset go through CDbl, so a stored value that is not
            ' numeric raises here. Height is then stored back into the String textHeight.
            EnvWidth = CDbl(envlayer.Width)
            textAngle = CDbl(envlayer.Angle)
            textHeight = CDbl(envlayer.Height)
            textFont = envlayer.Font
            textJust = envlayer.Just
            textOffset = CDbl(envlayer.Offset)
            textChars = envlayer.Chars
            textWrap = envlayer.Wrap
            textStyleType = envlayer.Style
            oblique = envlayer.Oblique

            ' An empty style type falls back to "desc".
            If textStyleType = "" Then
                textStyleType = "desc"
            End If

            'Create text style in DB if not present
            objTextStyle = ThisDrawing.TextStyles.Add(textstylename)

            ' A font name with no extension is treated as a compiled shape font. For example,
            ' "romans" becomes "romans.shx".
            If InStr(1, textFont, ".", CompareMethod.Text) = 0 Then
                textFont = textFont & ".shx"
            End If
            ' Lowercasing after the .shx rule means a name like "ARIAL.TTF" still matches the
            ' case-sensitive EndsWith(".ttf") test below.
            textFont = StrConv(textFont, vbLowerCase)

            ' A TrueType font given without a folder is looked up in the Windows Fonts folder. For
            ' example, "Arial.TTF" becomes windir\Fonts\arial.ttf after lowercasing.
            If textFont.EndsWith(".ttf") Then
                If Not textFont.Contains("\") Then
                    textFont = Environment.GetEnvironmentVariable("windir") & "\Fonts\" & textFont
                End If
            End If
            ' textFontPath is the name as AutoCAD will receive it, after the extension and folder
            ' rules.
            textFontPath = textFont

            ' AutoCAD raises a COMException when the font file cannot be used. The user is told
            ' which style failed and the band is not drawn.
            Try
                objTextStyle.fontFile = textFontPath
                ThisDrawing.ActiveTextStyle = objTextStyle
            Catch ex As COMException

                MsgBox(ex.Message & "! Please check Font of Text Style '" & textstylename & "'", vbInformation, "Environmental")
                ' The style added above stays in the drawing, but no row, tick or text is drawn.
                Exit Function

            End Try

            ' Station text and all ticks go on this layer, and the layer takes its colour from the
            ' style.
            envland = ThisDrawing.Layers.Add(Trim(textLayer))
            Call SetTextStyleColor(envland, textColor)

        Else

            textAlignment = AcAlignment.acAlignmentLeft
            ' In this branch no station style is read, so textLayer keeps the LayerCalls setting
            ' and EnvWidth keeps the ENVWidth setting.
            textstylename = "ENVIORMENTALTEXT"
            'Create text style in DB if not present
            textstyle = ThisDrawing.TextStyles.Add(textstylename)

            ' Same extension and folder rules as for the configured style: a bare name gets
            ' ".shx", and a bare ".ttf" gets the Windows Fonts folder.
            If InStr(1, EnvTextStyle1Font, ".", CompareMethod.Text) = 0 Then
                EnvTextStyle1Font = EnvTextStyle1Font & ".shx"
            End If
            ' Lowercasing before the .ttf test lets an upper-case extension match.
            EnvTextStyle1Font = StrConv(EnvTextStyle1Font, vbLowerCase)

            If EnvTextStyle1Font.EndsWith(".ttf") Then
                If Not EnvTextStyle1Font.Contains("\") Then
                    Try
                        EnvTextStyle1Font = Environment.GetEnvironmentVariable("windir") & "\Fonts\" & EnvTextStyle1Font
                    Catch ex As Exception
                        MsgBox("Font not found!", vbInformation, "PI Band")
                        Exit Function
                    End Try
                End If
            End If

            ' A font that cannot be loaded stops the whole band before anything is drawn.
            Try
                textstyle.fontFile = EnvTextStyle1Font
                ThisDrawing.ActiveTextStyle = textstyle
            Catch ex As COMException

                MsgBox(ex.Message & "! Please check Font of Text Style '" & textstylename & "'", vbInformation, "Ownership")
                ' As with the configured style, the ENVIORMENTALTEXT style stays in the drawing
                ' after this exit.
                Exit Function

            End Try

        End If

        textAlignment = GetAcadTextAlignment(textJust, AcAlignment.acAlignmentLeft)
        LabelFormat = glbu1.SetOffFormat(LType)

        ' Defaults to "0", which gives whole-station text.
        precision = US.GetSettings("AlignmentDB", "EnvBand", "StationPrec", "0", "<DEFAULT>", "<NA>")
        ' Picks the number of decimal places in station text; any value other than 1 to 5 gives
        ' whole stations. With precision 2, 1234.56 prints as "12+34.56". With precision 0, 1234
        ' prints as "12+34" and 56 as "0+56".
        If precision = 1 Then
            stationPrec = "##0+00.0"
        ElseIf precision = 2 Then
            stationPrec = "##0+00.00"
        ElseIf precision = 3 Then
            stationPrec = "##0+00.000"
        ElseIf precision = 4 Then
            stationPrec = "##0+00.0000"
        ElseIf precision = 5 Then
            stationPrec = "##0+00.00000"
        Else
            stationPrec = "##0+00"
        End If

        If EnvUnderline1 = True Then
            ' "%%u" is the AutoCAD single-line text code that toggles underline. Prepending it
            ' underlines the rest of the label.
            underline1 = "%%u"
        End If
        ' Rows 2 to 6 follow the same rule, each with its own Underline setting.
        If EnvUnderline2 = True Then
            underline2 = "%%u"
        End If
        If EnvUnderline3 = True Then
            underline3 = "%%u"
        End If
        If EnvUnderline4 = True Then
            underline4 = "%%u"
        End If
        If EnvUnderline5 = True Then
            underline5 = "%%u"
        End If
        If EnvUnderline6 = True Then
            underline6 = "%%u"
        End If

        ' pnt1 copies X and Y, so the ByRef arguments are only read.
        pnt1(0) = X
        pnt1(1) = Y
        pnt1(2) = 0
        ' With Direction False, LineLn adds 180 degrees to every move along the band, so stations
        ' run right to left. The step back to beg_sta then goes right instead of left.
        If bDirection = False Then
            LineLn = TORRAVIO_Cmath.D2R(180)
        Else
            LineLn = 0
        End If

        ' pntr is set to 0 so the station text drawn before row 1's loop reads the first range.
        pntr = 0

        ' Each row reads its own Line setting through readEnvLoc before EnvStasLst is walked. When
        ' fx is not positive the row is skipped and nothing is drawn in it.
        fx = glbu1.readEnvLoc(line1, CDbl(shtrow.Item("beg_sta")), CDbl(shtrow.Item("end_sta")), CDbl(shtrow.Item("beg_staeq")), CDbl(shtrow.Item("end_staeq")))

        ' Moves from X to the middle of the drawing area, then back by half the sheet length, so
        ' pnt2 marks beg_sta. With BdrDrwL = 30, BdrDrwXD = 2 and SF = 1 the first step is 17. A
        ' sheet from 1000 to 1400 at Scale 40 then steps back 400 / 40 * 0.5 = 5, leaving pnt2 at
        ' X + 12.
        pnt2 = TORRAVIO_Acad_Utilities.PolarPoint(pnt1, 0, ((ActiveBorder.BdrDrwL * 0.5 + ActiveBorder.BdrDrwXD) * SF))
        ' With viewport scaling, station differences are used as drawing distances directly.
        ' Otherwise they are divided by the sheet's Scale. The same choice recurs at every step
        ' along a row.
        If bViewportScale = True Then
            ' For example, with viewport scaling, a sheet from 1000 to 1400 steps back 200 drawing
            ' units.
            pnt2 = TORRAVIO_Acad_Utilities.PolarPoint(pnt2, TORRAVIO_Cmath.D2R(180) + LineLn, ((CDbl(shtrow.Item("end_sta")) - CDbl(shtrow.Item("beg_sta"))) * 0.5))
        Else
            pnt2 = TORRAVIO_Acad_Utilities.PolarPoint(pnt2, TORRAVIO_Cmath.D2R(180) + LineLn, ((CDbl(shtrow.Item("end_sta")) - CDbl(shtrow.Item("beg_sta"))) / CDbl(shtrow.Item("Scale")) * 0.5))
        End If

        ' pnt4 starts at pnt2's location and advances along the band in step with pnt3. It stays
        ' at baseline height, so the station text can be placed from the bottom of the band.
        pnt4 = TORRAVIO_Acad_Utilities.PolarPoint(pnt2, 0, 0)

        ' Row 1's centre line sits half a row below the top of the band, where a row is BdrEnvH /
        ' envbandSets high. With 3 rows, BdrEnvH = 1.5, BdrEnvYD = 0.5 and SF = 1, this is 2.0 -
        ' 0.25 = 1.75 above pnt2. The rows below use 1.5, 2.5 and so on in place of 0.5, so
        ' together they tile from BdrEnvYD up to BdrEnvYD + BdrEnvH.
        pnt3 = TORRAVIO_Acad_Utilities.PolarPoint(pnt2, TORRAVIO_Cmath.D2R(90), (((ActiveBorder.BdrEnvH + ActiveBorder.BdrEnvYD) - (1 / envbandSets * 0.5 * ActiveBorder.BdrEnvH)) * SF))

        ' readEnvLoc's result is tested only for sign. A row-1 result of 0 or less skips that
        ' row's ticks, labels and station text, and the later rows still run.
        If fx > 0 Then

            ' When the first range starts after the sheet's beginning, both points move forward to
            ' that start first. Otherwise the first tick would land at beg_sta.
            If EnvStasLst(0, 0) > CDbl(shtrow.Item("beg_sta")) Then
                If bViewportScale = True Then
                    ' With viewport scaling the station gap is used unchanged. A first range at
                    ' 1030 on a sheet starting at 1000 moves both points 30.
                    pnt3 = TORRAVIO_Acad_Utilities.PolarPoint(pnt3, 0 + LineLn, EnvStasLst(0, 0) - CDbl(shtrow.Item("beg_sta")))
                    pnt4 = TORRAVIO_Acad_Utilities.PolarPoint(pnt4, 0 + LineLn, EnvStasLst(0, 0) - CDbl(shtrow.Item("beg_sta")))
                Else
                    ' At Scale 40, the same 30-station gap moves both points 0.75.
                    pnt3 = TORRAVIO_Acad_Utilities.PolarPoint(pnt3, 0 + LineLn, (EnvStasLst(0, 0) - CDbl(shtrow.Item("beg_sta"))) / CDbl(shtrow.Item("Scale")))
                    pnt4 = TORRAVIO_Acad_Utilities.PolarPoint(pnt4, 0 + LineLn, (EnvStasLst(0, 0) - CDbl(shtrow.Item("beg_sta"))) / CDbl(shtrow.Item("Scale")))
                End If
            End If

            ' Adding the layer first makes sure it exists before any tick or station text below is
            ' put on it.
            objLayer = ThisDrawing.Layers.Add(Trim(textLayer))

            ' A tick runs half a row height up and half down from the row centre, so it spans
            ' exactly one row. With 3 rows and BdrEnvH = 1.5, each half is 0.25 and the tick is
            ' 0.5 long.
            pnt6 = TORRAVIO_Acad_Utilities.PolarPoint(pnt3, TORRAVIO_Cmath.D2R(90), 1 / envbandSets * 0.5 * ActiveBorder.BdrEnvH * SF)
            pnt7 = TORRAVIO_Acad_Utilities.PolarPoint(pnt3, TORRAVIO_Cmath.D2R(270), 1 / envbandSets * 0.5 * ActiveBorder.BdrEnvH * SF)

            pnt5 = TORRAVIO_Acad_Utilities.PolarPoint(pnt4, TORRAVIO_Cmath.D2R(90), ActiveBorder.BdrEnvYD * SF)

            ' Moves up to the top of the baseline offset, then 0.25 text heights at 135 degrees.
            ' That shifts left and up by about 0.177 text heights each. With a height of 0.1 the
            ' shift is about 0.018 each way, so the vertical text sits just left of its tick.
            pnt5 = TORRAVIO_Acad_Utilities.PolarPoint(pnt5, TORRAVIO_Cmath.D2R(135), (CDbl(textHeight) * 0.25 * SF))

            If DisplaySta = True Then
                ' Positions come from EnvStasLst, but the printed station comes from EnvEqStasLst.
                ' The text can therefore differ from the distance measured along the sheet.
                texty = Format(EnvEqStasLst(0, pntr), stationPrec)

                ' With left alignment, AutoCAD places the text by its insertion point, so pnt5 is
                ' where the text starts.
                labeltext = ThisDrawing.PaperSpace.AddText(texty, pnt5, CDbl(textHeight) * SF)
                labeltext.HorizontalAlignment = AcHorizontalAlignment.acHorizontalAlignmentLeft
                ' Station text is turned 90 degrees to read along the tick. Only row 1 ever draws
                ' station text.
                labeltext.Rotation = TORRAVIO_Cmath.D2R(90)
                labeltext.Layer = Trim(textLayer)
                ' The style named here is the one created above, either the configured station
                ' style or ENVIORMENTALTEXT.
                labeltext.StyleName = textstylename
                ' ScaleFactor is the width factor, so 0.8 draws the characters at 80% of their
                ' normal width.
                labeltext.ScaleFactor = EnvWidth
                ' SetXData attaches the four pairs built at the top, which tie the text to DwgDB,
                ' alignID and the sheet index i.
                labeltext.SetXData(lerdx, lerdy)
                ' The oblique setting is held in degrees, while the text entity takes radians.
                labeltext.ObliqueAngle = TORRAVIO_Cmath.D2R(oblique)
                ' Update redraws the entity so the property changes show at once.
                labeltext.Update()
                ' Releasing the reference lets labeltext be reused for the next text entity.
                labeltext = Nothing
            End If

            ' This is the opening tick of the first range in row 1. It sits at the sheet start, or
            ' at the first range's start if that is later.
            LabelLine = ThisDrawing.PaperSpace.AddLine(pnt6, pnt7)
            ' In every row, ticks go on textLayer, not on the row's label layer.
            LabelLine.Layer = Trim(textLayer)
            LabelLine.SetXData(lerdx, lerdy)
            LabelLine.Update()

            ' LabelLine is released here and reused for every later tick.
            LabelLine = Nothing

            ' pntr is 0 here, so the first range's start equals linedist. The first loop pass then
            ' finds no gap and reuses the tick drawn above.
            linedist = EnvStasLst(0, pntr)

            ' EnvStasLst is read as rows by ranges. In the first dimension, 0 is a range's start
            ' station, 1 its end station and 2 the value that sets its drawn width.
            ' UBound(EnvStasLst, 2) is the last range, so a list with one range loops once.
            For pntr = 0 To UBound(EnvStasLst, 2)

                ' Keeps the window responsive while long rows are drawn.
                System.Windows.Forms.Application.DoEvents()

                ' The row's text style is looked up again for every range, so each label uses the
                ' current configuration for row 1.
                If EnvTextStyle1 > 0 Then

                    envlayer1 = GetTextStyle(EnvTextStyle1)

                    ' When the lookup returns Nothing, the EnvTextStyle1 values from the previous
                    ' range stay in force. On the first range, only EnvTextStyle1Font has a value.
                    If Not IsNothing(envlayer1) Then
                        EnvTextStyle1Name = envlayer1.Name
                        EnvTextStyle1Layer = envlayer1.Layer
                        EnvTextStyle1Color = envlayer1.Color
                        EnvTextStyle1Width = CDbl(envlayer1.Width)
                        EnvTextStyle1Angle = CDbl(envlayer1.Angle)
                        EnvTextStyle1Height = CDbl(envlayer1.Height)
                        EnvTextStyle1Font = envlayer1.Font
                        EnvTextStyle1Just = envlayer1.Just
                        EnvTextStyle1Offset = CDbl(envlayer1.Offset)
                        EnvTextStyle1Chars = envlayer1.Chars
                        EnvTextStyle1Wrap = envlayer1.Wrap
                        EnvTextStyle1Style = envlayer1.Style

                        If EnvTextStyle1Style = "" Then
                            EnvTextStyle1Style = "desc"
                        End If

                        'Create text style in DB if not present
                        objTextStyle = ThisDrawing.TextStyles.Add(EnvTextStyle1Name)
                        ' The stored font name is used as is, without the .shx and Fonts-folder
                        ' rules and outside any Try. A font that AutoCAD rejects therefore raises
                        ' a COMException out of the function.
                        objTextStyle.fontFile = EnvTextStyle1Font

                    End If

                Else

                    textAlignment = AcAlignment.acAlignmentLeft
                    ' ENVTEXT is a separate style from the station text's ENVIORMENTALTEXT, and
                    ' both use the ENVFont1 font.
                    texttext = "ENVTEXT"
                    'Create text style in DB if not present
                    textstyle = ThisDrawing.TextStyles.Add(texttext)

                    ' On later passes the font name already contains a dot and, for a TrueType
                    ' font, a backslash. The extension and the folder are therefore not added
                    ' twice.
                    If InStr(1, EnvTextStyle1Font, ".", CompareMethod.Text) = 0 Then
                        EnvTextStyle1Font = EnvTextStyle1Font & ".shx"
                    End If
                    EnvTextStyle1Font = StrConv(EnvTextStyle1Font, vbLowerCase)

                    If EnvTextStyle1Font.EndsWith(".ttf") Then
                        If Not EnvTextStyle1Font.Contains("\") Then
                            Try
                                EnvTextStyle1Font = Environment.GetEnvironmentVariable("windir") & "\Fonts\" & EnvTextStyle1Font
                            Catch ex As Exception
                                MsgBox("Font not found!", vbInformation, "Environmental Band")
                                Exit Function
                            End Try
                        End If
                    End If
                    ' This assignment sits outside any Try, so a rejected font raises a
                    ' COMException out of the function.
                    textstyle.fontFile = EnvTextStyle1Font

                    ' New text entities take the active style, so labels created after this start
                    ' in ENVTEXT.
                    ThisDrawing.ActiveTextStyle = textstyle

                End If

                textAlignment = GetAcadTextAlignment(EnvTextStyle1Just, AcAlignment.acAlignmentLeft)

                ' Row labels go on the style's layer, which takes the style's colour.
                envland1 = ThisDrawing.Layers.Add(Trim(EnvTextStyle1Layer))
                Call SetTextStyleColor(envland1, EnvTextStyle1Color)

                ' A new opening tick is drawn only when a range starts more than 0.5 station units
                ' away from where the previous one ended. Example: a previous end of 1250 and a
                ' next start of 1250.3 share one tick, and the 0.3 is not advanced. A next start
                ' of 1300 at Scale 40 advances 50 / 40 = 1.25 and draws a new tick.
                If Math.Abs(EnvStasLst(0, pntr) - linedist) > 0.5 Then

                    ' The step follows the same viewport-scale rule as before: the station
                    ' difference as it is, or divided by Scale.
                    If bViewportScale = True Then

                        arrIdx = EnvStasLst(0, pntr) - linedist

                    Else

                        arrIdx = (EnvStasLst(0, pntr) - linedist) / CDbl(shtrow("Scale"))

                    End If

                    ' pnt3 and pnt4 move by the same amount, so the tick at pnt3 and the station
                    ' text placed from pnt4 stay at the same station.
                    pnt3 = TORRAVIO_Acad_Utilities.PolarPoint(pnt3, 0 + LineLn, arrIdx)
                    pnt4 = TORRAVIO_Acad_Utilities.PolarPoint(pnt4, 0 + LineLn, arrIdx)

                    ' The new opening tick spans exactly one row, like the first tick.
                    pnt6 = TORRAVIO_Acad_Utilities.PolarPoint(pnt3, TORRAVIO_Cmath.D2R(90), 1 / envbandSets * 0.5 * ActiveBorder.BdrEnvH * SF)
                    pnt7 = TORRAVIO_Acad_Utilities.PolarPoint(pnt3, TORRAVIO_Cmath.D2R(270), 1 / envbandSets * 0.5 * ActiveBorder.BdrEnvH * SF)

                    ' Opening station text is drawn only with a new opening tick. Where two ranges
                    ' meet within 0.5, only the previous range's end station shows there.
                    If DisplaySta = True Then

                        pnt5 = TORRAVIO_Acad_Utilities.PolarPoint(pnt4, TORRAVIO_Cmath.D2R(90), ActiveBorder.BdrEnvYD * SF)
                        pnt5 = TORRAVIO_Acad_Utilities.PolarPoint(pnt5, TORRAVIO_Cmath.D2R(135), (CDbl(textHeight) * 0.25 * SF))

                        ' Index 0 of EnvEqStasLst is the range's start station as it is printed.
                        texty = Format(EnvEqStasLst(0, pntr), stationPrec)

                        ' The height is the station text height times SF, the same as for the text
                        ' drawn before the loop.
                        labeltext = ThisDrawing.PaperSpace.AddText(texty, pnt5, CDbl(textHeight) * SF)
                        labeltext.HorizontalAlignment = AcHorizontalAlignment.acHorizontalAlignmentLeft
                        labeltext.Rotation = TORRAVIO_Cmath.D2R(90)
                        labeltext.Layer = Trim(textLayer)
                        labeltext.StyleName = textstylename
                        labeltext.ScaleFactor = EnvWidth
                        labeltext.SetXData(lerdx, lerdy)
                        labeltext.ObliqueAngle = TORRAVIO_Cmath.D2R(oblique)
                        labeltext.Update()
                        labeltext = Nothing

                    End If

                    ' This opening tick marks where the range begins after the gap.
                    LabelLine = ThisDrawing.PaperSpace.AddLine(pnt6, pnt7)
                    LabelLine.Layer = Trim(textLayer)
                    LabelLine.SetXData(lerdx, lerdy)
                    LabelLine.Update()

                    LabelLine = Nothing
                End If

                ' Each range is crossed in two halves: half to its label, then half to its closing
                ' tick. When envstasignore * SF exceeds the range's EnvStasLst(2, pntr) value, the
                ' half step comes from envstasignore instead of the range itself.
                If envstasignore * SF * 0.5 > EnvStasLst(2, pntr) * 0.5 Then
                    ' This branch is scaled by SF but not divided by Scale. With MinLength 20 and
                    ' SF 1, the half step is 10 drawing units at any sheet scale.
                    arrIdx = (envstasignore) * 0.5 * SF
                Else
                    If bViewportScale = True Then
                        arrIdx = EnvStasLst(2, pntr) * 0.5
                    Else
                        ' For example, a range value of 80 at Scale 40 gives a half step of 1.
                        arrIdx = EnvStasLst(2, pntr) * 0.5 / CDbl(shtrow("Scale"))
                    End If
                End If
                ' After this step, pnt3 is at the middle of the range, where the label goes.
                pnt3 = TORRAVIO_Acad_Utilities.PolarPoint(pnt3, 0 + LineLn, arrIdx)
                pnt4 = TORRAVIO_Acad_Utilities.PolarPoint(pnt4, 0 + LineLn, arrIdx)

                ' Assembled as underline code, prefix, description, then suffix. The underline
                ' code must come first so the whole label is underlined.
                labeltext = ThisDrawing.PaperSpace.AddText(underline1 & EnvCircle1Prefix & EnvDescLst(0, pntr) & EnvCircle1Suffix, pnt3, EnvTextStyle1Height * SF)
                labeltext.HorizontalAlignment = AcHorizontalAlignment.acHorizontalAlignmentMiddle
                ' For middle alignment the text is placed by its alignment point, not its
                ' insertion point. Without this the label would not be centred on pnt3.
                labeltext.TextAlignmentPoint = pnt3
                ' Range labels stay horizontal whichever way the stations run.
                labeltext.Rotation = 0
                ' When no style layer has been read, the label stays on the drawing's current
                ' layer, where AddText puts new entities.
                If IsNothing(EnvTextStyle1Layer) = False Then
                    labeltext.Layer = Trim(EnvTextStyle1Layer)
                End If
                ' StyleName is set after creation, so the label switches from the active style to
                ' the row's style.
                labeltext.StyleName = EnvTextStyle1Name
                ' The width factor comes from the row's style.
                labeltext.ScaleFactor = EnvTextStyle1Width
                ' The oblique angle is set only when a row-1 style object exists. Otherwise
                ' ObliqueAngle is left as created.
                If Not IsNothing(envlayer1) Then labeltext.ObliqueAngle = TORRAVIO_Cmath.D2R(envlayer1.Oblique)
                ' The label gets the same xdata as the ticks, which ties it to this sheet.
                labeltext.SetXData(lerdx, lerdy)
                labeltext.Update()

                If EnvCircle1 = True Then

                    ' The bounding box is read after style, width and oblique angle are set, so
                    ' the enclosing circle fits the final text.
                    labeltext.GetBoundingBox(XLoc, YLoc)
                    ' XLoc and YLoc hold the lower-left and upper-right corners of the text box.
                    ' These are passed with the row's circle layer and the same xdata.
                    DrawPlineCircle(XLoc, YLoc, EnvLayerCircle1, lerdx, lerdy, False, 1)

                End If

                labeltext = Nothing

                ' The second step moves on to the end of the range, where the closing tick is
                ' drawn. The same envstasignore comparison decides which value sets the step.
                If envstasignore * SF > EnvStasLst(2, pntr) Then
                    ' When MinLength wins, the second step is the full envstasignore × SF, twice
                    ' the first. With MinLength 20 and SF 1 the steps are 10 and then 20, so the
                    ' closing tick sits 30 past the opening one.
                    arrIdx = (envstasignore) * SF
                Else
                    If bViewportScale = True Then
                        arrIdx = EnvStasLst(2, pntr) * 0.5
                    Else
                        ' With a range value of 80 at Scale 40, both steps are 1, so the closing
                        ' tick sits 2 past the opening one.
                        arrIdx = EnvStasLst(2, pntr) * 0.5 / CDbl(shtrow("Scale"))
                    End If
                End If

                ' pnt4 keeps pace with pnt3, so the closing station text lines up with the closing
                ' tick.
                pnt3 = TORRAVIO_Acad_Utilities.PolarPoint(pnt3, 0 + LineLn, arrIdx)
                pnt4 = TORRAVIO_Acad_Utilities.PolarPoint(pnt4, 0 + LineLn, arrIdx)

                pnt6 = TORRAVIO_Acad_Utilities.PolarPoint(pnt3, TORRAVIO_Cmath.D2R(90), 1 / envbandSets * 0.5 * ActiveBorder.BdrEnvH * SF)
                pnt7 = TORRAVIO_Acad_Utilities.PolarPoint(pnt3, TORRAVIO_Cmath.D2R(270), 1 / envbandSets * 0.5 * ActiveBorder.BdrEnvH * SF)

                ' Closing station text is drawn for every range, unlike opening text, which needs
                ' a new tick.
                If DisplaySta = True Then

                    pnt5 = TORRAVIO_Acad_Utilities.PolarPoint(pnt4, TORRAVIO_Cmath.D2R(90), ActiveBorder.BdrEnvYD * SF)
                    pnt5 = TORRAVIO_Acad_Utilities.PolarPoint(pnt5, TORRAVIO_Cmath.D2R(135), (CDbl(textHeight) * 0.25 * SF))

                    ' Index 1 of EnvEqStasLst is the range's end station as it is printed.
                    texty = Format(EnvEqStasLst(1, pntr), stationPrec)

                    labeltext = ThisDrawing.PaperSpace.AddText(texty, pnt5, CDbl(textHeight) * SF)
                    labeltext.HorizontalAlignment = AcHorizontalAlignment.acHorizontalAlignmentLeft
                    labeltext.Rotation = TORRAVIO_Cmath.D2R(90)
                    labeltext.Layer = Trim(textLayer)
                    labeltext.StyleName = textstylename
                    labeltext.SetXData(lerdx, lerdy)
                    labeltext.ScaleFactor = EnvWidth
                    labeltext.ObliqueAngle = TORRAVIO_Cmath.D2R(oblique)
                    labeltext.Update()

                    labeltext = Nothing

                End If

                ' The closing tick is drawn for every range, even when the next range starts
                ' within 0.5 and reuses it.
                LabelLine = ThisDrawing.PaperSpace.AddLine(pnt6, pnt7)
                LabelLine.Layer = Trim(textLayer)
                LabelLine.SetXData(lerdx, lerdy)
                LabelLine.Update()
                LabelLine = Nothing

                ' Remembering this range's end lets the next range's start be compared against it
                ' for the gap rule above.
                linedist = EnvStasLst(1, pntr)
            Next

        End If

        ' Each further row is drawn only when NoLines is higher than the row before it. With
        ' NoLines = 1, only row 1 is drawn.
        If envbandSets = 1 Then
        Else
            '' Second track
            fx = glbu1.readEnvLoc(line2, CDbl(shtrow.Item("beg_sta")), CDbl(shtrow.Item("end_sta")), CDbl(shtrow.Item("beg_staeq")), CDbl(shtrow.Item("end_staeq")))

            ' Row 2 draws only when readEnvLoc for line2 returns a positive result. Row 3 is tried
            ' either way, because its test sits outside this check.
            If fx > 0 Then

                ' Row 2's centre is 1.5 row heights below the top of the band. With 3 rows,
                ' BdrEnvH = 1.5, BdrEnvYD = 0.5 and SF = 1, that is 2.0 - 0.75 = 1.25 above pnt2.
                ' Every row starts again from pnt2, so an empty or skipped row above does not
                ' shift it.
                pnt3 = TORRAVIO_Acad_Utilities.PolarPoint(pnt2, TORRAVIO_Cmath.D2R(90), (((ActiveBorder.BdrEnvH + ActiveBorder.BdrEnvYD) - (1.5 / envbandSets * ActiveBorder.BdrEnvH)) * SF))

                ' Rows 2 to 6 begin the gap check from the first range's start, not from a
                ' previous range's end.
                linedist = EnvStasLst(0, 0)

                ' The loop walks the ranges that readEnvLoc loaded for line2, which replaced row
                ' 1's data.
                For pntr = 0 To UBound(EnvStasLst, 2)

                    System.Windows.Forms.Application.DoEvents()

                    ' Only pnt3 moves here. Rows 2 to 6 draw no station text, so pnt4 stays where
                    ' row 1 left it.
                    If pntr = 0 Then
                        If EnvStasLst(0, 0) > CDbl(shtrow.Item("beg_sta")) Then
                            ' The If expression divides by 1 with viewport scaling and by Scale
                            ' otherwise. This is the same rule that row 1 spells out with If
                            ' blocks.
                            pnt3 = TORRAVIO_Acad_Utilities.PolarPoint(pnt3, 0 + LineLn, (EnvStasLst(0, 0) - CDbl(shtrow.Item("beg_sta"))) / If(bViewportScale = True, 1, CDbl(shtrow.Item("Scale"))))
                        End If
                    End If

                    ' linedist starts at the first range's start, so the gap is 0 on the first
                    ' pass. Or pntr = 0 forces the opening tick anyway, because rows 2 to 6 draw
                    ' no tick before the loop.
                    If Math.Abs(EnvStasLst(0, pntr) - linedist) > 0.5 Or pntr = 0 Then

                        If bViewportScale = True Then

                            ' On the first range this is 0, because linedist was set to
                            ' EnvStasLst(0, 0). The forced tick therefore lands where the move
                            ' above left pnt3.
                            arrIdx = EnvStasLst(0, pntr) - linedist

                        Else

                            arrIdx = (EnvStasLst(0, pntr) - linedist) / CDbl(shtrow("Scale"))

                        End If

                        pnt3 = TORRAVIO_Acad_Utilities.PolarPoint(pnt3, 0 + LineLn, arrIdx)

                        pnt6 = TORRAVIO_Acad_Utilities.PolarPoint(pnt3, TORRAVIO_Cmath.D2R(90), 1 / envbandSets * 0.5 * ActiveBorder.BdrEnvH * SF)
                        pnt7 = TORRAVIO_Acad_Utilities.PolarPoint(pnt3, TORRAVIO_Cmath.D2R(270), 1 / envbandSets * 0.5 * ActiveBorder.BdrEnvH * SF)

                        ' Row 2's ticks also go on textLayer.
                        LabelLine = ThisDrawing.PaperSpace.AddLine(pnt6, pnt7)
                        LabelLine.Layer = Trim(textLayer)
                        LabelLine.SetXData(lerdx, lerdy)
                        LabelLine.Update()
                        LabelLine = Nothing

                    End If

                    ' Unlike row 1, row 2 has no fallback style when EnvTextStyle2 is 0 or less.
                    ' The EnvTextStyle2 values then stay empty, and the label is created in the
                    ' active style.
                    If EnvTextStyle2 > 0 Then

                        ' The style is looked up again for each range, as in row 1, but here the
                        ' lookup comes after the opening tick.
                        envlayer2 = GetTextStyle(EnvTextStyle2)

                        If Not IsNothing(envlayer2) Then

                            EnvTextStyle2Name = envlayer2.Name
                            EnvTextStyle2Layer = envlayer2.Layer
                            EnvTextStyle2Color = envlayer2.Color
                            EnvTextStyle2Width = CDbl(envlayer2.Width)
                            EnvTextStyle2Angle = CDbl(envlayer2.Angle)
                            EnvTextStyle2Height = CDbl(envlayer2.Height)
                            EnvTextStyle2Font = envlayer2.Font
                            EnvTextStyle2Just = envlayer2.Just
                            EnvTextStyle2Offset = CDbl(envlayer2.Offset)
                            EnvTextStyle2Chars = envlayer2.Chars
                            EnvTextStyle2Wrap = envlayer2.Wrap
                            EnvTextStyle2Style = envlayer2.Style

                            If EnvTextStyle2Style = "" Then
                                EnvTextStyle2Style = "desc"
                            End If

                            'Create text style in DB if not present
                            objTextStyle = ThisDrawing.TextStyles.Add(EnvTextStyle2Name)
                            ' The font name is used as stored, without the extension and folder
                            ' rules applied to row 1's fallback, and outside any Try.
                            objTextStyle.fontFile = EnvTextStyle2Font
                        Else
                            textAlignment = AcAlignment.acAlignmentLeft
                        End If

                        textAlignment = GetAcadTextAlignment(EnvTextStyle2Just, AcAlignment.acAlignmentLeft)

                        ' envland2 is declared inside the loop, so each range gets a fresh
                        ' reference to the same layer.
                        Dim envland2 As AcadLayer = ThisDrawing.Layers.Add(Trim(EnvTextStyle2Layer))
                        Call SetTextStyleColor(envland2, EnvTextStyle2Color)

                    End If

                    ' The half step to the label follows the same MinLength and Scale rules as row
                    ' 1.
                    If envstasignore * SF * 0.5 > EnvStasLst(2, pntr) * 0.5 Then
                        arrIdx = (envstasignore) * 0.5 * SF
                    Else
                        If bViewportScale = True Then
                            arrIdx = EnvStasLst(2, pntr) * 0.5
                        Else
                            arrIdx = EnvStasLst(2, pntr) * 0.5 / CDbl(shtrow("Scale"))
                        End If
                    End If
                    pnt3 = TORRAVIO_Acad_Utilities.PolarPoint(pnt3, 0 + LineLn, arrIdx)

                    ' Row 2's label wraps the range's description in its own underline code,
                    ' prefix and suffix.
                    labeltext = ThisDrawing.PaperSpace.AddText(underline2 & EnvCircle2Prefix & EnvDescLst(0, pntr) & EnvCircle2Suffix, pnt3, EnvTextStyle2Height * SF)
                    labeltext.HorizontalAlignment = AcHorizontalAlignment.acHorizontalAlignmentMiddle
                    labeltext.TextAlignmentPoint = pnt3
                    labeltext.Rotation = 0
                    If Not IsNothing(EnvTextStyle2Layer) Then
                        labeltext.Layer = Trim(EnvTextStyle2Layer)
                    End If
                    labeltext.StyleName = EnvTextStyle2Name
                    labeltext.ScaleFactor = EnvTextStyle2Width
                    ' As in row 1, the oblique angle is set only when a row-2 style object has
                    ' been read.
                    If Not IsNothing(envlayer2) Then labeltext.ObliqueAngle = TORRAVIO_Cmath.D2R(envlayer2.Oblique)

                    labeltext.SetXData(lerdx, lerdy)
                    labeltext.Update()

                    If EnvCircle2 = True Then

                        labeltext.GetBoundingBox(XLoc, YLoc)
                        ' The circle goes on the LayerCircle2 layer.
                        DrawPlineCircle(XLoc, YLoc, EnvLayerCircle2, lerdx, lerdy, False, 1)

                    End If

                    labeltext = Nothing

                    ' The second step again uses the full envstasignore × SF when MinLength wins.
                    If envstasignore * SF > EnvStasLst(2, pntr) Then
                        arrIdx = (envstasignore) * SF
                    Else
                        If bViewportScale = True Then
                            arrIdx = EnvStasLst(2, pntr) * 0.5
                        Else
                            arrIdx = EnvStasLst(2, pntr) * 0.5 / CDbl(shtrow("Scale"))
                        End If
                    End If
                    pnt3 = TORRAVIO_Acad_Utilities.PolarPoint(pnt3, 0 + LineLn, arrIdx)

                    pnt6 = TORRAVIO_Acad_Utilities.PolarPoint(pnt3, TORRAVIO_Cmath.D2R(90), 1 / envbandSets * 0.5 * ActiveBorder.BdrEnvH * SF)
                    pnt7 = TORRAVIO_Acad_Utilities.PolarPoint(pnt3, TORRAVIO_Cmath.D2R(270), 1 / envbandSets * 0.5 * ActiveBorder.BdrEnvH * SF)

                    ' This is row 2's closing tick, drawn at the range end.
                    LabelLine = ThisDrawing.PaperSpace.AddLine(pnt6, pnt7)
                    LabelLine.Layer = Trim(textLayer)
                    LabelLine.SetXData(lerdx, lerdy)
                    LabelLine.Update()
                    LabelLine = Nothing
                    ' The end station becomes the reference for the next range's gap test.
                    linedist = EnvStasLst(1, pntr)
                Next

            End If

            ' With NoLines = 2 the band stops after row 2.
            If envbandSets = 2 Then
            Else
                '' 3rd track
                fx = glbu1.readEnvLoc(line3, CDbl(shtrow.Item("beg_sta")), CDbl(shtrow.Item("end_sta")), CDbl(shtrow.Item("beg_staeq")), CDbl(shtrow.Item("end_staeq")))

                ' Row 3 draws only when readEnvLoc for line3 is positive. It is tried even when
                ' row 2 found nothing.
                If fx > 0 Then

                    ' Row 3's centre is 2.5 row heights below the top of the band. With 3 rows,
                    ' BdrEnvH = 1.5 and BdrEnvYD = 0.5, that is 2.0 - 1.25 = 0.75, the middle of
                    ' the lowest row.
                    pnt3 = TORRAVIO_Acad_Utilities.PolarPoint(pnt2, TORRAVIO_Cmath.D2R(90), (((ActiveBorder.BdrEnvH + ActiveBorder.BdrEnvYD) - (2.5 / envbandSets * ActiveBorder.BdrEnvH)) * SF))

                    ' linedist restarts at the first range's start in each row, so the last end
                    ' from an earlier row has no effect.
                    linedist = EnvStasLst(0, 0)

                    ' Row 3 reads the ranges that the call for line3 loaded.
                    For pntr = 0 To UBound(EnvStasLst, 2)

                        System.Windows.Forms.Application.DoEvents()

                        If pntr = 0 Then
                            ' This row tests >= where the others test >. When the first range
                            ' starts exactly at beg_sta the step is 0, so both tests give the same
                            ' position.
                            If EnvStasLst(0, 0) >= CDbl(shtrow.Item("beg_sta")) Then
                                pnt3 = TORRAVIO_Acad_Utilities.PolarPoint(pnt3, 0 + LineLn, (EnvStasLst(0, 0) - CDbl(shtrow.Item("beg_sta"))) / If(bViewportScale = True, 1, CDbl(shtrow.Item("Scale"))))
                            End If
                        End If

                        ' From row 3 on, the style lookup comes before the opening tick. Ticks use
                        ' textLayer, so this order does not change where they go.
                        If EnvTextStyle3 > 0 Then

                            envlayer3 = GetTextStyle(EnvTextStyle3)

                            If Not IsNothing(envlayer3) Then
                                EnvTextStyle3Name = envlayer3.Name
                                EnvTextStyle3Layer = envlayer3.Layer
                                EnvTextStyle3Color = envlayer3.Color
                                EnvTextStyle3Width = CDbl(envlayer3.Width)
                                EnvTextStyle3Angle = CDbl(envlayer3.Angle)
                                EnvTextStyle3Height = CDbl(envlayer3.Height)
                                EnvTextStyle3Font = envlayer3.Font
                                EnvTextStyle3Just = envlayer3.Just
                                EnvTextStyle3Offset = CDbl(envlayer3.Offset)
                                EnvTextStyle3Chars = envlayer3.Chars
                                EnvTextStyle3Wrap = envlayer3.Wrap
                                EnvTextStyle3Style = envlayer3.Style
                                If EnvTextStyle3Style = "" Then
                                    EnvTextStyle3Style = "desc"
                                End If
                                'Create text style in DB if not present
                                objTextStyle = ThisDrawing.TextStyles.Add(EnvTextStyle3Name)
                                ' As in row 2, the font is used as stored and outside any Try.
                                objTextStyle.fontFile = EnvTextStyle3Font
                            Else
                                textAlignment = AcAlignment.acAlignmentLeft
                            End If

                            textAlignment = GetAcadTextAlignment(EnvTextStyle3Just, AcAlignment.acAlignmentLeft)

                            ' The row's label layer is added and coloured from the style before
                            ' any label is put on it.
                            Dim envland3 As AcadLayer = ThisDrawing.Layers.Add(Trim(EnvTextStyle3Layer))
                            Call SetTextStyleColor(envland3, EnvTextStyle3Color)

                        End If

                        ' Or pntr = 0 forces row 3's first tick, as in row 2.
                        If Math.Abs(EnvStasLst(0, pntr) - linedist) > 0.5 Or pntr = 0 Then

                            If bViewportScale = True Then

                                ' For example, a next start 0.4 past the previous end draws no new
                                ' tick. A start 0.6 past gives a step of 0.6 with viewport
                                ' scaling.
                                arrIdx = EnvStasLst(0, pntr) - linedist

                            Else

                                arrIdx = (EnvStasLst(0, pntr) - linedist) / CDbl(shtrow("Scale"))

                            End If

                            ' Only pnt3 moves, as in row 2.
                            pnt3 = TORRAVIO_Acad_Utilities.PolarPoint(pnt3, 0 + LineLn, arrIdx)

                            pnt6 = TORRAVIO_Acad_Utilities.PolarPoint(pnt3, TORRAVIO_Cmath.D2R(90), 1 / envbandSets * 0.5 * ActiveBorder.BdrEnvH * SF)
                            pnt7 = TORRAVIO_Acad_Utilities.PolarPoint(pnt3, TORRAVIO_Cmath.D2R(270), 1 / envbandSets * 0.5 * ActiveBorder.BdrEnvH * SF)

                            LabelLine = ThisDrawing.PaperSpace.AddLine(pnt6, pnt7)
                            LabelLine.Layer = Trim(textLayer)
                            LabelLine.SetXData(lerdx, lerdy)
                            LabelLine.Update()
                            LabelLine = Nothing

                        End If

                        ' The half step to row 3's label follows the same MinLength rule.
                        If envstasignore * SF * 0.5 > EnvStasLst(2, pntr) * 0.5 Then
                            arrIdx = (envstasignore) * 0.5 * SF
                        Else
                            If bViewportScale = True Then
                                arrIdx = EnvStasLst(2, pntr) * 0.5
                            Else
                                arrIdx = EnvStasLst(2, pntr) * 0.5 / CDbl(shtrow("Scale"))
                            End If
                        End If
                        pnt3 = TORRAVIO_Acad_Utilities.PolarPoint(pnt3, 0 + LineLn, arrIdx)

                        ' Row 3's label is built from underline3, Prefix3, the description and
                        ' Suffix3.
                        labeltext = ThisDrawing.PaperSpace.AddText(underline3 & EnvCircle3Prefix & EnvDescLst(0, pntr) & EnvCircle3Suffix, pnt3, EnvTextStyle3Height * SF)
                        labeltext.HorizontalAlignment = AcHorizontalAlignment.acHorizontalAlignmentMiddle
                        labeltext.TextAlignmentPoint = pnt3
                        labeltext.Rotation = 0
                        If IsNothing(EnvTextStyle3Layer) = False Then
                            labeltext.Layer = Trim(EnvTextStyle3Layer)
                        End If
                        labeltext.StyleName = EnvTextStyle3Name
                        labeltext.ScaleFactor = EnvTextStyle3Width
                        If Not IsNothing(envlayer3) Then labeltext.ObliqueAngle = TORRAVIO_Cmath.D2R(envlayer3.Oblique)

                        labeltext.SetXData(lerdx, lerdy)
                        labeltext.Update()
                        If EnvCircle3 = True Then

                            labeltext.GetBoundingBox(XLoc, YLoc)
                            ' The circle goes on the LayerCircle3 layer.
                            DrawPlineCircle(XLoc, YLoc, EnvLayerCircle3, lerdx, lerdy, False, 1)

                        End If
                        labeltext = Nothing

                        If envstasignore * SF > EnvStasLst(2, pntr) Then
                            arrIdx = (envstasignore) * SF
                        Else
                            If bViewportScale = True Then
                                arrIdx = EnvStasLst(2, pntr) * 0.5
                            Else
                                arrIdx = EnvStasLst(2, pntr) * 0.5 / CDbl(shtrow("Scale"))
                            End If
                        End If
                        pnt3 = TORRAVIO_Acad_Utilities.PolarPoint(pnt3, 0 + LineLn, arrIdx)

                        pnt6 = TORRAVIO_Acad_Utilities.PolarPoint(pnt3, TORRAVIO_Cmath.D2R(90), 1 / envbandSets * 0.5 * ActiveBorder.BdrEnvH * SF)
                        pnt7 = TORRAVIO_Acad_Utilities.PolarPoint(pnt3, TORRAVIO_Cmath.D2R(270), 1 / envbandSets * 0.5 * ActiveBorder.BdrEnvH * SF)

                        LabelLine = ThisDrawing.PaperSpace.AddLine(pnt6, pnt7)
                        LabelLine.Layer = Trim(textLayer)
                        LabelLine.SetXData(lerdx, lerdy)
                        LabelLine.Update()
                        LabelLine = Nothing

                        ' The end station becomes the gap reference for row 3's next range.
                        linedist = EnvStasLst(1, pntr)
                    Next

                End If

                ' With NoLines = 3 the band stops after row 3.
                If envbandSets = 3 Then
                Else
                    '' 4th track
                    fx = glbu1.readEnvLoc(line4, CDbl(shtrow.Item("beg_sta")), CDbl(shtrow.Item("end_sta")), CDbl(shtrow.Item("beg_staeq")), CDbl(shtrow.Item("end_staeq")))

                    ' Row 4 draws only when readEnvLoc for line4 is positive. Row 5 is tried
                    ' either way.
                    If fx > 0 Then

                        ' Row 4's centre is 3.5 row heights below the top of the band, measured
                        ' from pnt2.
                        pnt3 = TORRAVIO_Acad_Utilities.PolarPoint(pnt2, TORRAVIO_Cmath.D2R(90), (((ActiveBorder.BdrEnvH + ActiveBorder.BdrEnvYD) - (3.5 / envbandSets * ActiveBorder.BdrEnvH)) * SF))

                        ' With NoLines 6, BdrEnvH 3, BdrEnvYD 0.5 and SF 1, row 4's centre is 3.5
                        ' - 1.75 = 1.75 above pnt2.
                        linedist = EnvStasLst(0, 0)

                        For pntr = 0 To UBound(EnvStasLst, 2)

                            System.Windows.Forms.Application.DoEvents()

                            If pntr = 0 Then
                                ' As in the rows above, the first range's start moves row 4
                                ' forward from beg_sta.
                                If EnvStasLst(0, 0) > CDbl(shtrow.Item("beg_sta")) Then
                                    pnt3 = TORRAVIO_Acad_Utilities.PolarPoint(pnt3, 0 + LineLn, (EnvStasLst(0, 0) - CDbl(shtrow.Item("beg_sta"))) / If(bViewportScale = True, 1, CDbl(shtrow.Item("Scale"))))
                                End If
                            End If

                            If EnvTextStyle4 > 0 Then

                                envlayer4 = GetTextStyle(EnvTextStyle4)

                                If Not IsNothing(envlayer4) Then
                                    EnvTextStyle4Name = envlayer4.Name
                                    EnvTextStyle4Layer = envlayer4.Layer
                                    EnvTextStyle4Color = envlayer4.Color
                                    EnvTextStyle4Width = CDbl(envlayer4.Width)
                                    EnvTextStyle4Angle = CDbl(envlayer4.Angle)
                                    EnvTextStyle4Height = CDbl(envlayer4.Height)
                                    EnvTextStyle4Font = envlayer4.Font
                                    EnvTextStyle4Just = envlayer4.Just
                                    EnvTextStyle4Offset = CDbl(envlayer4.Offset)
                                    EnvTextStyle4Chars = envlayer4.Chars
                                    EnvTextStyle4Wrap = envlayer4.Wrap
                                    EnvTextStyle4Style = envlayer4.Style
                                    If EnvTextStyle4Style = "" Then
                                        EnvTextStyle4Style = "desc"
                                    End If
                                    'Create text style in DB if not present
                                    objTextStyle = ThisDrawing.TextStyles.Add(EnvTextStyle4Name)
                                    objTextStyle.fontFile = EnvTextStyle4Font
                                Else
                                    textAlignment = AcAlignment.acAlignmentLeft
                                End If

                                textAlignment = GetAcadTextAlignment(EnvTextStyle4Just, AcAlignment.acAlignmentLeft)

                                Dim envland4 As AcadLayer = ThisDrawing.Layers.Add(Trim(EnvTextStyle4Layer))
                                Call SetTextStyleColor(envland4, EnvTextStyle4Color)

                            End If

                            If Math.Abs(EnvStasLst(0, pntr) - linedist) > 0.5 Or pntr = 0 Then

                                If bViewportScale = True Then

                                    arrIdx = EnvStasLst(0, pntr) - linedist

                                Else

                                    arrIdx = (EnvStasLst(0, pntr) - linedist) / CDbl(shtrow("Scale"))

                                End If

                                pnt3 = TORRAVIO_Acad_Utilities.PolarPoint(pnt3, 0 + LineLn, arrIdx)

                                ' With the same figures, each half tick is 0.25, so row 4's ticks
                                ' run from 1.5 to 2.0 above pnt2.
                                pnt6 = TORRAVIO_Acad_Utilities.PolarPoint(pnt3, TORRAVIO_Cmath.D2R(90), 1 / envbandSets * 0.5 * ActiveBorder.BdrEnvH * SF)
                                pnt7 = TORRAVIO_Acad_Utilities.PolarPoint(pnt3, TORRAVIO_Cmath.D2R(270), 1 / envbandSets * 0.5 * ActiveBorder.BdrEnvH * SF)

                                LabelLine = ThisDrawing.PaperSpace.AddLine(pnt6, pnt7)
                                LabelLine.Layer = Trim(textLayer)
                                LabelLine.SetXData(lerdx, lerdy)
                                LabelLine.Update()
                                LabelLine = Nothing
                            End If

                            If envstasignore * SF * 0.5 > EnvStasLst(2, pntr) * 0.5 Then
                                ' Written as envstasignore × SF × 0.5, this is the same value as
                                ' the other rows' half step.
                                arrIdx = (envstasignore) * SF * 0.5
                            Else
                                If bViewportScale = True Then
                                    arrIdx = EnvStasLst(2, pntr) * 0.5
                                Else
                                    arrIdx = EnvStasLst(2, pntr) * 0.5 / CDbl(shtrow("Scale"))
                                End If
                            End If
                            pnt3 = TORRAVIO_Acad_Utilities.PolarPoint(pnt3, 0 + LineLn, arrIdx)

                            ' Row 4's label uses underline4, Prefix4 and Suffix4.
                            labeltext = ThisDrawing.PaperSpace.AddText(underline4 & EnvCircle4Prefix & EnvDescLst(0, pntr) & EnvCircle4Suffix, pnt3, EnvTextStyle4Height * SF)
                            labeltext.HorizontalAlignment = AcHorizontalAlignment.acHorizontalAlignmentMiddle
                            labeltext.TextAlignmentPoint = pnt3
                            labeltext.Rotation = 0
                            If IsNothing(EnvTextStyle4Layer) = False Then
                                labeltext.Layer = Trim(EnvTextStyle4Layer)
                            End If
                            labeltext.StyleName = EnvTextStyle4Name
                            labeltext.ScaleFactor = EnvTextStyle4Width
                            If Not IsNothing(envlayer4) Then labeltext.ObliqueAngle = TORRAVIO_Cmath.D2R(envlayer4.Oblique)

                            labeltext.SetXData(lerdx, lerdy)
                            labeltext.Update()
                            If EnvCircle4 = True Then

                                labeltext.GetBoundingBox(XLoc, YLoc)
                                ' The circle goes on the LayerCircle4 layer.
                                DrawPlineCircle(XLoc, YLoc, EnvLayerCircle4, lerdx, lerdy, False, 1)

                            End If
                            labeltext = Nothing

                            If envstasignore * SF > EnvStasLst(2, pntr) Then
                                arrIdx = (envstasignore) * SF
                            Else
                                If bViewportScale = True Then
                                    arrIdx = EnvStasLst(2, pntr) * 0.5
                                Else
                                    arrIdx = EnvStasLst(2, pntr) * 0.5 / CDbl(shtrow("Scale"))
                                End If
                            End If
                            pnt3 = TORRAVIO_Acad_Utilities.PolarPoint(pnt3, 0 + LineLn, arrIdx)

                            pnt6 = TORRAVIO_Acad_Utilities.PolarPoint(pnt3, TORRAVIO_Cmath.D2R(90), 1 / envbandSets * 0.5 * ActiveBorder.BdrEnvH * SF)
                            pnt7 = TORRAVIO_Acad_Utilities.PolarPoint(pnt3, TORRAVIO_Cmath.D2R(270), 1 / envbandSets * 0.5 * ActiveBorder.BdrEnvH * SF)

                            LabelLine = ThisDrawing.PaperSpace.AddLine(pnt6, pnt7)
                            LabelLine.Layer = Trim(textLayer)
                            LabelLine.SetXData(lerdx, lerdy)
                            LabelLine.Update()
                            LabelLine = Nothing
                            ' The end station is kept for row 4's gap test.
                            linedist = EnvStasLst(1, pntr)

                        Next

                    End If

                    ' With NoLines = 4 the band stops after row 4.
                    If envbandSets = 4 Then
                    Else
                        '' 5th track
                        fx = glbu1.readEnvLoc(line5, CDbl(shtrow.Item("beg_sta")), CDbl(shtrow.Item("end_sta")), CDbl(shtrow.Item("beg_staeq")), CDbl(shtrow.Item("end_staeq")))

                        ' Row 5 draws only when readEnvLoc for line5 is positive. Row 6 is tried
                        ' either way.
                        If fx > 0 Then

                            ' Row 5's centre is 4.5 row heights below the top of the band,
                            ' measured from pnt2.
                            pnt3 = TORRAVIO_Acad_Utilities.PolarPoint(pnt2, TORRAVIO_Cmath.D2R(90), (((ActiveBorder.BdrEnvH + ActiveBorder.BdrEnvYD) - (4.5 / envbandSets * ActiveBorder.BdrEnvH)) * SF))

                            ' With NoLines 6, BdrEnvH 3, BdrEnvYD 0.5 and SF 1, row 5's centre is
                            ' 3.5 - 2.25 = 1.25 above pnt2.
                            linedist = EnvStasLst(0, 0)

                            For pntr = 0 To UBound(EnvStasLst, 2)

                                System.Windows.Forms.Application.DoEvents()

                                If pntr = 0 Then
                                    If EnvStasLst(0, 0) > CDbl(shtrow.Item("beg_sta")) Then
                                        pnt3 = TORRAVIO_Acad_Utilities.PolarPoint(pnt3, 0 + LineLn, (EnvStasLst(0, 0) - CDbl(shtrow.Item("beg_sta"))) / If(bViewportScale = True, 1, CDbl(shtrow.Item("Scale"))))
                                    End If
                                End If

                                If EnvTextStyle5 > 0 Then

                                    envlayer5 = GetTextStyle(EnvTextStyle5)

                                    If Not IsNothing(envlayer5) Then
                                        EnvTextStyle5Name = envlayer5.Name
                                        EnvTextStyle5Layer = envlayer5.Layer
                                        EnvTextStyle5Color = envlayer5.Color
                                        EnvTextStyle5Width = CDbl(envlayer5.Width)
                                        EnvTextStyle5Angle = CDbl(envlayer5.Angle)
                                        EnvTextStyle5Height = CDbl(envlayer5.Height)
                                        EnvTextStyle5Font = envlayer5.Font
                                        EnvTextStyle5Just = envlayer5.Just
                                        EnvTextStyle5Offset = CDbl(envlayer5.Offset)
                                        EnvTextStyle5Chars = envlayer5.Chars
                                        EnvTextStyle5Wrap = envlayer5.Wrap
                                        EnvTextStyle5Style = envlayer5.Style
                                        If EnvTextStyle5Style = "" Then
                                            EnvTextStyle5Style = "desc"
                                        End If
                                        'Create text style in DB if not present
                                        objTextStyle = ThisDrawing.TextStyles.Add(EnvTextStyle5Name)
                                        objTextStyle.fontFile = EnvTextStyle5Font
                                    Else
                                        textAlignment = AcAlignment.acAlignmentLeft
                                    End If

                                    textAlignment = GetAcadTextAlignment(EnvTextStyle5Just, AcAlignment.acAlignmentLeft)

                                    Dim envland5 As AcadLayer = ThisDrawing.Layers.Add(Trim(EnvTextStyle5Layer))
                                    Call SetTextStyleColor(envland5, EnvTextStyle5Color)

                                End If

                                If Math.Abs(EnvStasLst(0, pntr) - linedist) > 0.5 Or pntr = 0 Then

                                    ' The If expression folds the viewport-scale choice into one
                                    ' line. For example, a 50-station gap at Scale 40 moves 1.25.
                                    arrIdx = (EnvStasLst(0, pntr) - linedist) / If(bViewportScale = True, 1, CDbl(shtrow("Scale")))

                                    pnt3 = TORRAVIO_Acad_Utilities.PolarPoint(pnt3, 0 + LineLn, arrIdx)

                                    ' With the figures above, row 5's ticks run from 1.0 to 1.5
                                    ' above pnt2.
                                    pnt6 = TORRAVIO_Acad_Utilities.PolarPoint(pnt3, TORRAVIO_Cmath.D2R(90), 1 / envbandSets * 0.5 * ActiveBorder.BdrEnvH * SF)
                                    pnt7 = TORRAVIO_Acad_Utilities.PolarPoint(pnt3, TORRAVIO_Cmath.D2R(270), 1 / envbandSets * 0.5 * ActiveBorder.BdrEnvH * SF)

                                    LabelLine = ThisDrawing.PaperSpace.AddLine(pnt6, pnt7)
                                    LabelLine.Layer = Trim(textLayer)
                                    LabelLine.SetXData(lerdx, lerdy)
                                    LabelLine.Update()
                                    LabelLine = Nothing

                                End If

                                If envstasignore * SF * 0.5 > EnvStasLst(2, pntr) * 0.5 Then
                                    arrIdx = (envstasignore) * 0.5 * SF
                                Else
                                    If bViewportScale = True Then
                                        arrIdx = EnvStasLst(2, pntr) * 0.5
                                    Else
                                        arrIdx = EnvStasLst(2, pntr) * 0.5 / CDbl(shtrow("Scale"))
                                    End If
                                End If
                                pnt3 = TORRAVIO_Acad_Utilities.PolarPoint(pnt3, 0 + LineLn, arrIdx)

                                ' Row 5's label uses underline5, Prefix5 and Suffix5.
                                labeltext = ThisDrawing.PaperSpace.AddText(underline5 & EnvCircle5Prefix & EnvDescLst(0, pntr) & EnvCircle5Suffix, pnt3, EnvTextStyle5Height * SF)
                                labeltext.HorizontalAlignment = AcHorizontalAlignment.acHorizontalAlignmentMiddle
                                labeltext.TextAlignmentPoint = pnt3
                                labeltext.Rotation = 0
                                If IsNothing(EnvTextStyle5Layer) = False Then
                                    labeltext.Layer = Trim(EnvTextStyle5Layer)
                                End If
                                labeltext.StyleName = EnvTextStyle5Name
                                labeltext.ScaleFactor = EnvTextStyle5Width
                                If Not IsNothing(envlayer5) Then labeltext.ObliqueAngle = TORRAVIO_Cmath.D2R(envlayer5.Oblique)

                                labeltext.SetXData(lerdx, lerdy)
                                labeltext.Update()
                                If EnvCircle5 = True Then

                                    labeltext.GetBoundingBox(XLoc, YLoc)
                                    ' The circle goes on the LayerCircle5 layer.
                                    DrawPlineCircle(XLoc, YLoc, EnvLayerCircle5, lerdx, lerdy, False, 1)

                                End If
                                labeltext = Nothing

                                If envstasignore * SF > EnvStasLst(2, pntr) Then
                                    arrIdx = (envstasignore) * SF
                                Else
                                    If bViewportScale = True Then
                                        arrIdx = EnvStasLst(2, pntr) * 0.5
                                    Else
                                        arrIdx = EnvStasLst(2, pntr) * 0.5 / CDbl(shtrow("Scale"))
                                    End If
                                End If
                                pnt3 = TORRAVIO_Acad_Utilities.PolarPoint(pnt3, 0 + LineLn, arrIdx)

                                pnt6 = TORRAVIO_Acad_Utilities.PolarPoint(pnt3, TORRAVIO_Cmath.D2R(90), 1 / envbandSets * 0.5 * ActiveBorder.BdrEnvH * SF)
                                pnt7 = TORRAVIO_Acad_Utilities.PolarPoint(pnt3, TORRAVIO_Cmath.D2R(270), 1 / envbandSets * 0.5 * ActiveBorder.BdrEnvH * SF)

                                LabelLine = ThisDrawing.PaperSpace.AddLine(pnt6, pnt7)
                                LabelLine.Layer = Trim(textLayer)
                                LabelLine.SetXData(lerdx, lerdy)
                                LabelLine.Update()
                                LabelLine = Nothing
                                ' The end station is kept for row 5's gap test.
                                linedist = EnvStasLst(1, pntr)

                            Next

                        End If

                        ' With NoLines = 5 the band stops after row 5. Rows beyond six are never
                        ' drawn.
                        If envbandSets = 5 Then
                        Else
                            '' 6th track
                            fx = glbu1.readEnvLoc(line6, CDbl(shtrow.Item("beg_sta")), CDbl(shtrow.Item("end_sta")), CDbl(shtrow.Item("beg_staeq")), CDbl(shtrow.Item("end_staeq")))

                            ' Row 6 draws only when readEnvLoc for line6 is positive.
                            If fx > 0 Then

                                ' Row 6's centre is 5.5 row heights below the top of the band.
                                ' With NoLines = 6 this is the middle of the lowest row.
                                pnt3 = TORRAVIO_Acad_Utilities.PolarPoint(pnt2, TORRAVIO_Cmath.D2R(90), (((ActiveBorder.BdrEnvH + ActiveBorder.BdrEnvYD) - (5.5 / envbandSets * ActiveBorder.BdrEnvH)) * SF))

                                ' With NoLines 6, BdrEnvH 3, BdrEnvYD 0.5 and SF 1, row 6's centre
                                ' is 3.5 - 2.75 = 0.75 above pnt2.
                                linedist = EnvStasLst(0, 0)

                                For pntr = 0 To UBound(EnvStasLst, 2)

                                    System.Windows.Forms.Application.DoEvents()

                                    If pntr = 0 Then
                                        If EnvStasLst(0, 0) > CDbl(shtrow.Item("beg_sta")) Then
                                            pnt3 = TORRAVIO_Acad_Utilities.PolarPoint(pnt3, 0 + LineLn, (EnvStasLst(0, 0) - CDbl(shtrow.Item("beg_sta"))) / If(bViewportScale = True, 1, CDbl(shtrow.Item("Scale"))))
                                        End If
                                    End If

                                    If EnvTextStyle6 > 0 Then

                                        envlayer6 = GetTextStyle(EnvTextStyle6)

                                        If Not IsNothing(envlayer6) Then
                                            EnvTextStyle6Name = envlayer6.Name
                                            EnvTextStyle6Layer = envlayer6.Layer
                                            EnvTextStyle6Color = envlayer6.Color
                                            EnvTextStyle6Width = CDbl(envlayer6.Width)
                                            EnvTextStyle6Angle = CDbl(envlayer6.Angle)
                                            EnvTextStyle6Height = CDbl(envlayer6.Height)
                                            EnvTextStyle6Font = envlayer6.Font
                                            EnvTextStyle6Just = envlayer6.Just
                                            EnvTextStyle6Offset = CDbl(envlayer6.Offset)
                                            EnvTextStyle6Chars = envlayer6.Chars
                                            EnvTextStyle6Wrap = envlayer6.Wrap
                                            EnvTextStyle6Style = envlayer6.Style
                                            If EnvTextStyle6Style = "" Then
                                                EnvTextStyle6Style = "desc"
                                            End If
                                            'Create text style in DB if not present
                                            objTextStyle = ThisDrawing.TextStyles.Add(EnvTextStyle6Name)
                                            objTextStyle.fontFile = EnvTextStyle6Font
                                        Else
                                            textAlignment = AcAlignment.acAlignmentLeft
                                        End If

                                        textAlignment = GetAcadTextAlignment(EnvTextStyle6Just, AcAlignment.acAlignmentLeft)

                                        Dim envland6 As AcadLayer = ThisDrawing.Layers.Add(Trim(EnvTextStyle6Layer))
                                        Call SetTextStyleColor(envland6, EnvTextStyle6Color)

                                    End If

                                    If Math.Abs(EnvStasLst(0, pntr) - linedist) > 0.5 Or pntr = 0 Then

                                        If bViewportScale = True Then

                                            arrIdx = EnvStasLst(0, pntr) - linedist

                                        Else

                                            arrIdx = (EnvStasLst(0, pntr) - linedist) / CDbl(shtrow("Scale"))

                                        End If

                                        pnt3 = TORRAVIO_Acad_Utilities.PolarPoint(pnt3, 0 + LineLn, arrIdx)

                                        ' With those figures, row 6's ticks run from 0.5 to 1.0,
                                        ' so the lowest tick ends at BdrEnvYD.
                                        pnt6 = TORRAVIO_Acad_Utilities.PolarPoint(pnt3, TORRAVIO_Cmath.D2R(90), 1 / envbandSets * 0.5 * ActiveBorder.BdrEnvH * SF)
                                        pnt7 = TORRAVIO_Acad_Utilities.PolarPoint(pnt3, TORRAVIO_Cmath.D2R(270), 1 / envbandSets * 0.5 * ActiveBorder.BdrEnvH * SF)

                                        LabelLine = ThisDrawing.PaperSpace.AddLine(pnt6, pnt7)
                                        LabelLine.Layer = Trim(textLayer)
                                        LabelLine.SetXData(lerdx, lerdy)
                                        LabelLine.Update()
                                        LabelLine = Nothing
                                    End If

                                    If envstasignore * SF * 0.5 > EnvStasLst(2, pntr) * 0.5 Then
                                        arrIdx = (envstasignore) * 0.5 * SF
                                    Else
                                        If bViewportScale = True Then
                                            arrIdx = EnvStasLst(2, pntr) * 0.5
                                        Else
                                            arrIdx = EnvStasLst(2, pntr) * 0.5 / CDbl(shtrow("Scale"))
                                        End If
                                    End If
                                    pnt3 = TORRAVIO_Acad_Utilities.PolarPoint(pnt3, 0 + LineLn, arrIdx)

                                    ' Row 6's label uses underline6, Prefix6 and Suffix6.
                                    labeltext = ThisDrawing.PaperSpace.AddText(underline6 & EnvCircle6Prefix & EnvDescLst(0, pntr) & EnvCircle6Suffix, pnt3, EnvTextStyle6Height * SF)
                                    labeltext.HorizontalAlignment = AcHorizontalAlignment.acHorizontalAlignmentMiddle
                                    labeltext.TextAlignmentPoint = pnt3
                                    labeltext.Rotation = 0
                                    If Not IsNothing(EnvTextStyle6Layer) Then
                                        labeltext.Layer = Trim(EnvTextStyle6Layer)
                                    End If
                                    labeltext.StyleName = EnvTextStyle6Name
                                    labeltext.ScaleFactor = EnvTextStyle6Width
                                    If Not IsNothing(envlayer6) Then labeltext.ObliqueAngle = TORRAVIO_Cmath.D2R(envlayer6.Oblique)

                                    labeltext.SetXData(lerdx, lerdy)
                                    labeltext.Update()
                                    If EnvCircle6 = True Then

                                        labeltext.GetBoundingBox(XLoc, YLoc)
                                        ' The circle goes on the LayerCircle6 layer.
                                        DrawPlineCircle(XLoc, YLoc, EnvLayerCircle6, lerdx, lerdy, False, 1)

                                    End If
                                    labeltext = Nothing

                                    If envstasignore * SF > EnvStasLst(2, pntr) Then
                                        arrIdx = (envstasignore) * SF
                                    Else
                                        If bViewportScale = True Then
                                            arrIdx = EnvStasLst(2, pntr) * 0.5
                                        Else
                                            arrIdx = EnvStasLst(2, pntr) * 0.5 / CDbl(shtrow("Scale"))
                                        End If
                                    End If
                                    pnt3 = TORRAVIO_Acad_Utilities.PolarPoint(pnt3, 0 + LineLn, arrIdx)

                                    pnt6 = TORRAVIO_Acad_Utilities.PolarPoint(pnt3, TORRAVIO_Cmath.D2R(90), 1 / envbandSets * 0.5 * ActiveBorder.BdrEnvH * SF)
                                    pnt7 = TORRAVIO_Acad_Utilities.PolarPoint(pnt3, TORRAVIO_Cmath.D2R(270), 1 / envbandSets * 0.5 * ActiveBorder.BdrEnvH * SF)

                                    LabelLine = ThisDrawing.PaperSpace.AddLine(pnt6, pnt7)
                                    LabelLine.Layer = Trim(textLayer)
                                    LabelLine.SetXData(lerdx, lerdy)
                                    LabelLine.Update()
                                    LabelLine = Nothing

                                    ' The end station is kept for row 6's gap test.
                                    linedist = EnvStasLst(1, pntr)

                                Next

                            End If

                        End If

                    End If

                End If

            End If

        End If

        ' Clearing textstyle releases the reference before the function returns.
        textstyle = Nothing
        ' Both the early exits and a completed band return Nothing.
        Return Nothing

    End Function

End Class
