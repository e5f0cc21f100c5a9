' Draws the material band for one sheet as stacked, centred text rows in paper space of the active
' AutoCAD drawing. Settings read through US.GetSettings supply the font, text height, layer, row
' count and row captions. A MATERIAL text style is built from the font and made current. Rows are
' placed downward from the top of the band, and each carries the same xdata holding DwgDB, alignID
' and the sheet index; drawing stops once NoLines rows exist. On an exception the user is told and
' the saved text style is put back.
Option Strict Off
Option Explicit On

Imports Autodesk.AutoCAD.Interop
Imports Autodesk.AutoCAD.Interop.Common
Imports Autodesk.AutoCAD.ApplicationServices

Partial Public Class glbDraw


    ''' <summary>
    ''' X and Y give the paper-space anchor that every offset is measured from, and i selects the
    ''' column of shtStas that holds the sheet's start and end stations. SF scales every offset and
    ''' text height; because SF is ByRef, a caller passing its own variable sees it reset to 1 when
    ''' viewport scaling is off.
    ''' </summary>
    Sub DrawPSMaterial(ByRef X As Double, ByRef Y As Double, ByRef dist As Double, ByRef i As Integer, ByRef SF As Double)
        '--------------------------------------------------------
        'MODIFIED:
        '   2/11/04     Revised Material band abbreviations
        '--------------------------------------------------------
        Dim PtMat(2) As Double
        Dim Addway As Object
        Dim InsPt As Object
        Dim TextPos As Object
        Dim MatBand As Object
        Dim MHCount As Integer
        Dim MatBlock As AcadText
        Dim MatBlockTextStyle As AcadTextStyle
        Dim OldStyle As Object
        Dim DefTextFont As Object
        Dim DefFontWide As Object
        Dim DefFontHt As Object
        Dim TxtLayer As String
        Dim MatDepth As Double
        Dim Line1, Line2, Line3, Line4, Line5, Line5Pref, Line6, Line7, Line8 As Object
        Dim Line9, MHSS As String
        ' One xdata record is shared by every row: an application name entry followed by three
        ' string-coded entries, so all rows of one sheet carry the same tag.
        Dim xDataType(0 To 3) As Short
        Dim xDataValue(0 To 3) As Object
        Dim NoLines As Object
        Dim Matdesc As Object
        Try
            ' Group code 1001 names the registered application and must come first; the 1000 codes
            ' that follow hold string values.
            xDataType(0) = 1001
            xDataValue(0) = "AD_SHT032404MATBAND"

            xDataType(1) = 1000
            xDataValue(1) = DwgDB
            xDataType(2) = 1000
            xDataValue(2) = alignID
            xDataType(3) = 1000
            xDataValue(3) = i

            ' The span is the end station minus the start station; stations 1000 and 1312.6 give
            ' 312.6.
            MatDepth = shtStas(1, i) - shtStas(0, i)
            MHCount = 0

            ' Without viewport scaling the band is drawn at unit scale.
            If bViewportScale = False Then
                SF = 1
            End If

            ' The manhole count covers the same station range as the span and is printed on rows 7
            ' to 9.
            MHCount = glbu1.CountMHs(shtStas(0, i), shtStas(1, i))

            Try
                ' With no open drawing there is nothing to draw into, so the user is told and
                ' nothing is created.
                ThisDrawing = Core.Application.DocumentManager.MdiActiveDocument.GetAcadDocument()
            Catch ex As Exception
                MsgBox("No Active .dwg Open. Please Open a .dwg file.", MsgBoxStyle.Information, "Information")
                Exit Sub
            End Try

            ' The current style is kept so the error handler can restore it.
            OldStyle = ThisDrawing.GetVariable("textstyle")

            MatBlockTextStyle = ThisDrawing.TextStyles.Add("MATERIAL")

            'reads in default font info
            DefTextFont = US.GetSettings("AlignmentDB", "MaterialBand", "Font", US.Default_Font, "<DEFAULT>", "<NA>")

            'adds the .shx extension when the font name has none
            If InStr(1, DefTextFont, ".", CompareMethod.Text) = 0 Then DefTextFont = DefTextFont & ".shx"
            'convert string to lowercase
            DefTextFont = StrConv(DefTextFont, vbLowerCase)
            'check if string ends with ".ttf"
            If DefTextFont.EndsWith(".ttf") = True Then
                'if string does not contain "\" then prefix the windows fonts folder
                If DefTextFont.Contains("\") = False Then
                    ' Lowercasing first lets an upper-case extension match, so "Arial.TTF" becomes
                    ' "arial.ttf" and then "%windir%\Fonts\arial.ttf". A name that already
                    ' contains a backslash is treated as a full path and left as is.
                    DefTextFont = Environment.GetEnvironmentVariable("windir") & "\Fonts\" & DefTextFont
                End If
            End If
            ' Every row below uses this font file through StyleName "MATERIAL".
            MatBlockTextStyle.fontFile = DefTextFont
            ThisDrawing.ActiveTextStyle = MatBlockTextStyle

            DefFontWide = US.GetSettings("AlignmentDB", "MaterialBand", "Width", US.Default_FontWidth, "<DEFAULT>", "<NA>")
            ' The height stays a setting value until CDbl converts it for each row, where it is
            ' multiplied by SF.
            DefFontHt = US.GetSettings("AlignmentDB", "MaterialBand", "TextSize", US.Default_FontHeight, "<DEFAULT>", "<NA>")
            TxtLayer = US.GetSettings("AlignmentDB", "MaterialBand", "LayerCalls", "Text", "<DEFAULT>", "<NA>")
            ' NoLines sets how many rows are drawn and also divides the band height into equal
            ' slices. It is compared numerically through late binding, and a value of 0 ends the
            ' method before any text is added.
            NoLines = US.GetSettings("AlignmentDB", "MaterialBand", "NoLines", "0", "<DEFAULT>", "<NA>")
            If NoLines = 0 Then Exit Sub

            ' Row captions: Line2, Line3 and Line6 are printed unchanged, Line5 is also used as a
            ' multiplier, and Line7 to Line9 follow the manhole count.
            Line1 = US.GetSettings("AlignmentDB", "MaterialBand", "Line1", "", "<DEFAULT>", "<NA>")
            Line2 = US.GetSettings("AlignmentDB", "MaterialBand", "Line2", "", "<DEFAULT>", "<NA>")
            Line3 = US.GetSettings("AlignmentDB", "MaterialBand", "Line3", "", "<DEFAULT>", "<NA>")
            Line4 = US.GetSettings("AlignmentDB", "MaterialBand", "Line4", "", "<DEFAULT>", "<NA>")
            Line5 = US.GetSettings("AlignmentDB", "MaterialBand", "Line5", "", "<DEFAULT>", "<NA>")
            Line5Pref = US.GetSettings("AlignmentDB", "MaterialBand", "Line5Pref", "", "<DEFAULT>", "<NA>")
            Line6 = US.GetSettings("AlignmentDB", "MaterialBand", "Line6", "", "<DEFAULT>", "<NA>")
            Line7 = US.GetSettings("AlignmentDB", "MaterialBand", "Line7", "", "<DEFAULT>", "<NA>")
            Line8 = US.GetSettings("AlignmentDB", "MaterialBand", "Line8", "", "<DEFAULT>", "<NA>")
            Line9 = US.GetSettings("AlignmentDB", "MaterialBand", "Line9", "", "<DEFAULT>", "<NA>")
            MHSS = US.GetSettings("AlignmentDB", "MaterialBand", "ManholeSS", "", "<DEFAULT>", "<NA>")

            ' Z is zero because paper-space text lies in the sheet plane.
            PtMat(0) = X
            PtMat(1) = Y
            PtMat(2) = 0

            'Move to point at left of top of material band
            Addway = BSD_Acad_Utilities.PolarPoint(PtMat, 0, (ActiveBorder.BdrDrwL * 0.5 + ActiveBorder.BdrDrwXD) * SF)
            ' Addway moves the anchor right by half the border drawing width plus its X offset.
            ' For row k, the point then rises from Addway by the band height plus its Y offset,
            ' less (k − 0.5)/NoLines of the band height. With BdrMatH 1, BdrMatYD 0.2, NoLines 4
            ' and SF 1, rows 1 to 4 land at 1.075, 0.825, 0.575 and 0.325, the middle of each
            ' quarter.
            InsPt = BSD_Acad_Utilities.PolarPoint(Addway, BSD_Cmath.D2R((90)), (ActiveBorder.BdrMatH + ActiveBorder.BdrMatYD - ((1 / NoLines) * 0.5 * ActiveBorder.BdrMatH)) * SF)

            ' This is the material description for the alignment's material key, printed after the
            ' span on row 1.
            Matdesc = glbu1.readMatdesc(AlignMatKey)

            ' Layers.Add makes sure the layer exists before any row is assigned to it; the same
            ' trimmed name is used for every row.
            MatBand = ThisDrawing.Layers.Add(Trim(TxtLayer))
            ' The "#####0" pattern rounds to whole units, so a span of 312.6 prints its digits as
            ' 313.
            TextPos = Format(MatDepth, "#####0" & Chr(39))
            MatBlock = ThisDrawing.PaperSpace.AddText("(" & TextPos & ") " & Matdesc, InsPt, CDbl(DefFontHt) * SF)

            MatBlock.HorizontalAlignment = AcHorizontalAlignment.acHorizontalAlignmentMiddle
            ' With middle alignment AutoCAD places text by TextAlignmentPoint, so setting it to
            ' InsPt keeps the row centred on Addway's vertical line.
            MatBlock.TextAlignmentPoint = InsPt
            MatBlock.Rotation = 0
            MatBlock.Layer = Trim(TxtLayer)
            MatBlock.StyleName = "MATERIAL"
            ' Every row gets identical xdata, so rows differ only in position and content.
            MatBlock.SetXData(xDataType, xDataValue)
            MatBlock.Update()
            ' Releasing the reference frees the variable for the next row.
            MatBlock = Nothing

            ' Each check ends drawing once NoLines rows exist; a NoLines above 9 still yields at
            ' most nine rows.
            If NoLines = 1 Then GoTo MatLeadOut

            'Move to point below to draw second line
            InsPt = BSD_Acad_Utilities.PolarPoint(Addway, BSD_Cmath.D2R((90)), (ActiveBorder.BdrMatH + ActiveBorder.BdrMatYD - ((1.5 / NoLines) * ActiveBorder.BdrMatH)) * SF)

            Matdesc = glbu1.readMatdesc(AlignMatKey)

            MatBlock = ThisDrawing.PaperSpace.AddText(Line2, InsPt, CDbl(DefFontHt) * SF)
            MatBlock.HorizontalAlignment = AcHorizontalAlignment.acHorizontalAlignmentMiddle
            MatBlock.TextAlignmentPoint = InsPt
            MatBlock.Rotation = 0
            MatBlock.Layer = Trim(TxtLayer)
            MatBlock.StyleName = "MATERIAL"
            MatBlock.SetXData(xDataType, xDataValue)
            MatBlock.Update()
            MatBlock = Nothing

            If NoLines = 2 Then GoTo MatLeadOut


            'Move to point below to draw third line
            InsPt = BSD_Acad_Utilities.PolarPoint(Addway, BSD_Cmath.D2R((90)), (ActiveBorder.BdrMatH + ActiveBorder.BdrMatYD - ((2.5 / NoLines) * ActiveBorder.BdrMatH)) * SF)

            Matdesc = glbu1.readMatdesc(AlignMatKey)

            MatBlock = ThisDrawing.PaperSpace.AddText(Line3, InsPt, CDbl(DefFontHt) * SF)
            MatBlock.HorizontalAlignment = AcHorizontalAlignment.acHorizontalAlignmentMiddle
            MatBlock.TextAlignmentPoint = InsPt
            MatBlock.Rotation = 0
            MatBlock.Layer = Trim(TxtLayer)
            MatBlock.StyleName = "MATERIAL"
            MatBlock.SetXData(xDataType, xDataValue)
            MatBlock.Update()
            MatBlock = Nothing

            If NoLines = 3 Then GoTo MatLeadOut


            'Move to point below to draw a fourth line
            InsPt = BSD_Acad_Utilities.PolarPoint(Addway, BSD_Cmath.D2R((90)), (ActiveBorder.BdrMatH + ActiveBorder.BdrMatYD - ((3.5 / NoLines) * ActiveBorder.BdrMatH)) * SF)

            Matdesc = glbu1.readMatdesc(AlignMatKey)

            ' Row 4 holds a single space, so its slot stays empty but still carries the sheet's
            ' xdata.
            MatBlock = ThisDrawing.PaperSpace.AddText(" ", InsPt, CDbl(DefFontHt) * SF)
            MatBlock.HorizontalAlignment = AcHorizontalAlignment.acHorizontalAlignmentMiddle
            MatBlock.TextAlignmentPoint = InsPt
            MatBlock.Rotation = 0
            MatBlock.Layer = Trim(TxtLayer)
            MatBlock.StyleName = "MATERIAL"
            MatBlock.SetXData(xDataType, xDataValue)
            MatBlock.Update()
            MatBlock = Nothing

            If NoLines = 4 Then GoTo MatLeadOut


            'Move to point below to draw a fifth line
            InsPt = BSD_Acad_Utilities.PolarPoint(Addway, BSD_Cmath.D2R((90)), (ActiveBorder.BdrMatH + ActiveBorder.BdrMatYD - ((4.5 / NoLines) * ActiveBorder.BdrMatH)) * SF)

            ' Row 5 multiplies the span by Line5, which late binding converts from its setting
            ' text. A span of 300 with Line5 "1.5" gives 450, and Line5 itself is echoed in
            ' parentheses before Line5Pref.
            TextPos = Format((MatDepth * Line5), "#####0" & Chr(39))

            Matdesc = glbu1.readMatdesc(AlignMatKey)

            MatBlock = ThisDrawing.PaperSpace.AddText("(" & TextPos & ") - (" & Line5 & ") " & Line5Pref, InsPt, CDbl(DefFontHt) * SF)
            MatBlock.HorizontalAlignment = AcHorizontalAlignment.acHorizontalAlignmentMiddle
            MatBlock.TextAlignmentPoint = InsPt
            MatBlock.Rotation = 0
            MatBlock.Layer = Trim(TxtLayer)
            MatBlock.StyleName = "MATERIAL"
            MatBlock.SetXData(xDataType, xDataValue)
            MatBlock.Update()
            MatBlock = Nothing

            If NoLines = 5 Then GoTo MatLeadOut


            'Move to point below to draw a sixth line
            InsPt = BSD_Acad_Utilities.PolarPoint(Addway, BSD_Cmath.D2R((90)), (ActiveBorder.BdrMatH + ActiveBorder.BdrMatYD - ((5.5 / NoLines) * ActiveBorder.BdrMatH)) * SF)

            Matdesc = glbu1.readMatdesc(AlignMatKey)

            MatBlock = ThisDrawing.PaperSpace.AddText(Line6, InsPt, CDbl(DefFontHt) * SF)
            MatBlock.HorizontalAlignment = AcHorizontalAlignment.acHorizontalAlignmentMiddle
            MatBlock.TextAlignmentPoint = InsPt
            MatBlock.Rotation = 0
            MatBlock.Layer = Trim(TxtLayer)
            MatBlock.StyleName = "MATERIAL"
            MatBlock.SetXData(xDataType, xDataValue)
            MatBlock.Update()
            MatBlock = Nothing

            If NoLines = 6 Then GoTo MatLeadOut


            'Move to point below to draw the manhole count (on 7th line)
            InsPt = BSD_Acad_Utilities.PolarPoint(Addway, BSD_Cmath.D2R((90)), (ActiveBorder.BdrMatH + ActiveBorder.BdrMatYD - ((6.5 / NoLines) * ActiveBorder.BdrMatH)) * SF)

            Matdesc = glbu1.readMatdesc(AlignMatKey)

            ' Row 7 shows the manhole count in parentheses before Line7; rows 8 and 9 repeat the
            ' same count before Line8 and Line9.
            TextPos = Format(MHCount, "#####0")

            MatBlock = ThisDrawing.PaperSpace.AddText("(" & TextPos & ") " & Line7, InsPt, CDbl(DefFontHt) * SF)
            MatBlock.HorizontalAlignment = AcHorizontalAlignment.acHorizontalAlignmentMiddle
            MatBlock.TextAlignmentPoint = InsPt
            MatBlock.Rotation = 0
            MatBlock.Layer = Trim(TxtLayer)
            MatBlock.StyleName = "MATERIAL"
            MatBlock.SetXData(xDataType, xDataValue)
            MatBlock.Update()
            MatBlock = Nothing

            If NoLines = 7 Then GoTo MatLeadOut

            'Move to point below to draw an eighth line
            InsPt = BSD_Acad_Utilities.PolarPoint(Addway, BSD_Cmath.D2R((90)), (ActiveBorder.BdrMatH + ActiveBorder.BdrMatYD - ((7.5 / NoLines) * ActiveBorder.BdrMatH)) * SF)

            Matdesc = glbu1.readMatdesc(AlignMatKey)

            TextPos = Format(MHCount, "#####0")


            MatBlock = ThisDrawing.PaperSpace.AddText("(" & TextPos & ") " & Line8, InsPt, CDbl(DefFontHt) * SF)
            MatBlock.HorizontalAlignment = AcHorizontalAlignment.acHorizontalAlignmentMiddle
            MatBlock.TextAlignmentPoint = InsPt
            MatBlock.Rotation = 0
            MatBlock.Layer = Trim(TxtLayer)
            MatBlock.StyleName = "MATERIAL"
            MatBlock.SetXData(xDataType, xDataValue)
            MatBlock.Update()
            MatBlock = Nothing

            If NoLines = 8 Then GoTo MatLeadOut


            'Move to point below to draw a ninth line
            InsPt = BSD_Acad_Utilities.PolarPoint(Addway, BSD_Cmath.D2R((90)), (ActiveBorder.BdrMatH + ActiveBorder.BdrMatYD - ((8.5 / NoLines) * ActiveBorder.BdrMatH)) * SF)

            Matdesc = glbu1.readMatdesc(AlignMatKey)

            TextPos = Format(MHCount, "#####0")


            MatBlock = ThisDrawing.PaperSpace.AddText("(" & TextPos & ") " & Line9, InsPt, CDbl(DefFontHt) * SF)

            MatBlock.HorizontalAlignment = AcHorizontalAlignment.acHorizontalAlignmentMiddle
            MatBlock.TextAlignmentPoint = InsPt
            MatBlock.Rotation = 0
            MatBlock.Layer = Trim(TxtLayer)
            MatBlock.StyleName = "MATERIAL"
            MatBlock.SetXData(xDataType, xDataValue)
            MatBlock.Update()
            MatBlock = Nothing


' This is the shared exit for every row count from 1 to 9.
MatLeadOut:

            Exit Sub
        Catch ex As Exception
            MsgBox("The material band could not be drawn: " & ex.Message, MsgBoxStyle.Exclamation, "Material Band")
            ' The style saved at the start is made current again, so a failed run leaves the
            ' earlier style active.
            ThisDrawing.SetVariable("textstyle", OldStyle)
            MatBlockTextStyle = Nothing
        End Try
    End Sub

End Class
