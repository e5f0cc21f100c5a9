' Draws a bill-of-materials table in paper space of the active drawing for one sheet row. It first
' reads stored settings to set up a text style and layers, then lays out up to three columns whose
' body content (quantity, description or item) is chosen by each column's title, and writes one
' table row for each item number that glbu1.SetItemNums reports for the sheet's sid. Quantities
' and descriptions come from glbu1.SumByItem, units from a parameterised query on the MatDesc
' table through globalDbs, and wrapped lines from WrapString. Corner and text points are stepped
' down the sheet with BSD_Acad_Utilities.PolarPoint, and when the accumulated row height reaches
' the table height the layout restarts at the top in a new block to the right. Every line and text
' drawn carries the same XData, and any exception ends the method with a message box.
Option Strict Off
Option Explicit On

Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports BSD_AutoCAD_Utilities.My
Imports System.Data.OleDb
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.Interop
Imports Autodesk.AutoCAD.Interop.Common

Imports Autodesk.AutoCAD.ApplicationServices.Core
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.ApplicationServices.Application

Partial Public Class glbDraw
    ''' <summary>
    ''' SF multiplies every length taken from settings and from ActiveBorder, so all geometry and
    ''' text heights scale with it. The i argument is stored as the last XData value of every
    ''' entity, and shtrow must contain a "sid" column, which selects the items. Because SF is
    ''' ByRef, the reset to 1 at the start of the Try also changes the caller's variable.
    ''' </summary>
    Public Sub DrawBOMTable(ByRef X As Double, ByRef Y As Double, ByRef dist As Double, ByRef i As Integer, ByRef SF As Double, ByRef DrawBandPresent As Boolean, ByVal shtrow As DataRow)
        ' tp is never assigned, so its three coordinates stay 0, and every table block is placed
        ' by offsets from this paper space origin.
        Dim tp(2) As Double
        'corner points of the current table row
        Dim topLeft, topCol1, topCol2, topRight As Object
        Dim botLeft, botCol1, botCol2, botRight As Object
        'text insertion points of the three columns
        Dim pno5, pno6, pno7 As Object
        ' The code and value arrays are passed together to SetXData, so entry n of one pairs with
        ' entry n of the other. Both have four slots, which are filled before any entity is drawn.
        Dim aryEdgeTypes(3) As Int16
        Dim aryAdts(3) As Object

        Dim rownum As Integer, numRows As Integer
        Dim NumCols As Int16
        Dim dtlayer, txtlayer, title1, title2, title3 As String
        Dim colWidth1, colWidth2, colWidth3 As Double
        Dim textAlign1, textalign2, textalign3 As String
        Dim acalign1, acalign2, acalign3 As AcAlignment
        Dim drawTitles, drawBorder, drawUOM, drawSpaceUOM, autoNumberItems As Boolean
        Dim AcadLine1 As AcadLine
        Dim AcadText1 As AcadText

        Dim matdesc, ItemStr, txtstr, matuom As String
        Dim qty As Double

        Dim TextUOM As String
        Dim BOMLayer As AcadLayer

        Dim QtyUOM As String
        Dim PartListRecordset As ADODB.Recordset
        Dim qryStr As String
        ' recCount is the number of extra lines a wrapped entry needs beyond the first. It starts
        ' at 0 and changes only through WrapString.
        Dim recCount As Integer
        Dim qtyFormat As String

        Dim textAngle As Double
        Dim TxtGap, LineSpacing, RowHT As Double
        Dim tableHT, rowsHT, colOffset As Double
        Dim AcadMatTextLayer As Object
        Dim rowQty As Integer

        Dim txtarray As Object
        Dim FontHT As String

        Dim Ab As BSD_TextStyle = New BSD_TextStyle

        Dim AcadTextStyle2 As AcadTextStyle, StyleName As String
        Dim TextFont As String, TextChars As Integer, ActiveBOMText As String, BOMTextStyleLayer As String
        ' 0.08 remains the text height only in the Else branch below, where no text style is
        ' chosen.
        Dim BOMTextStyleHT As Double = 0.08, BOMTextStyleWidth As Double
        Dim BOMTextStyleAngle, BOMTextStyleOffset As Double
        Dim BOMTextStyleWrap As Boolean
        Dim BOMTextStyleJust As String = Nothing, BOMTextStyleStyle As String
        Dim AcadBOMTextStyle As AcadTextStyle
        Dim actualBOMTextStyle As String, AcadTextAlign As AcAlignment
        Dim texttoAttachFont As String
        Dim prevTextStyle, activeTextStyle As Object

        ' itmlist is filled by glbu1.SetItemNums and read by position rowID - 1, so it has to hold
        ' at least as many entries as the count SetItemNums returns.
        Dim itmlist As List(Of String)
        Dim rowID As Integer, itemnum As Integer

        ' Everything from here to the end runs under one handler. Any exception ends the method
        ' with a message box, and entities already added to paper space stay in the drawing.
        Try
            ' put viewport scale back to 1 unit = 1 unit if it was turned off when the drwg was drawn or changed by the user
            If bViewportScale = False Then SF = 1

            'Look up the default text style for the Material Tabs
            rownum = US.GetSettings("AlignmentDB", "SheetExtract", "MatBOMTextTextStyle", -1, "<DEFAULT>", "<NA>")

            ' These width and font values are the defaults for the BOMTABLETEXT style. When a
            ' stored style is selected, both are replaced by the stored style's Width and Font.
            BOMTextStyleWidth = US.GetSettings("AlignmentDB", "SheetExtract", "BOMTableWidth", 1.0, "<DEFAULT>", "<NA>")
            texttoAttachFont = US.GetSettings("AlignmentDB", "SheetExtract", "BOMTableFont", "Romans", "<DEFAULT>", "<NA>")

            ' Only positive row numbers are looked up. Otherwise Ab keeps the new BSD_TextStyle
            ' from its declaration, read only for its Oblique of 0, and the Else branch below sets
            ' up BOMTABLETEXT.
            If rownum > 0 Then
                Ab = GetTextStyle(rownum)
            End If

            ' The TEXTSTYLE system variable is captured here, before either branch makes another
            ' text style active.
            prevTextStyle = ThisDrawing.GetVariable("textstyle")
            'Ab is either default material bom text style or actual text style used in AutoCAD drawing
            If rownum > 0 Then
                StyleName = Ab.Name
                BOMTextStyleLayer = Ab.Layer
                ' TextFont receives the stored style's Color value, which is later handed to
                ' SetTextStyleColor together with the text layer. In the Else branch it is never
                ' assigned.
                TextFont = Ab.Color
                BOMTextStyleWidth = Ab.Width
                BOMTextStyleAngle = Ab.Angle
                BOMTextStyleHT = Ab.Height
                texttoAttachFont = Ab.Font
                BOMTextStyleJust = Ab.Just
                BOMTextStyleOffset = Ab.Offset
                TextChars = Ab.Chars
                BOMTextStyleWrap = Ab.Wrap
                BOMTextStyleStyle = Ab.Style
                If BOMTextStyleStyle = "" Then BOMTextStyleStyle = "desc"
                ' The style is added under its trimmed name, and every heading and most body texts
                ' later set StyleName to the same trimmed string.
                AcadBOMTextStyle = ThisDrawing.TextStyles.Add(Trim(StyleName))
                actualBOMTextStyle = texttoAttachFont
                Try
                    ' Unlike in the Else branch, the stored font name is used as it is, with no
                    ' .shx extension added and no font folder path. A COMException from either
                    ' assignment shows its message with the style name and returns before any
                    ' table entity is drawn, although the style has already been added.
                    AcadBOMTextStyle.fontFile = actualBOMTextStyle
                    ThisDrawing.ActiveTextStyle = AcadBOMTextStyle
                Catch ex As System.Runtime.InteropServices.COMException
                    MsgBox(ex.Message & "! Please check Font of Text Style '" & StyleName & "'", MsgBoxStyle.Information, Title:="BOM Table")
                    Return
                End Try

            Else
                AcadTextAlign = AcAlignment.acAlignmentLeft

                ' With no stored style, text goes on the MatTable1 TextLayer and uses a style with
                ' this fixed name, whose font comes from the BOMTableFont setting.
                StyleName = "BOMTABLETEXT"
                BOMTextStyleLayer = US.GetSettings("AlignmentDB", "MatTable1", "TextLayer", "MATTEXT", "<DEFAULT>", "<NA>")
                AcadTextStyle2 = ThisDrawing.TextStyles.Add(StyleName)
                ' A setting of Romans becomes Romans.shx and then romans.shx. Arial.TTF keeps its
                ' extension and becomes arial.ttf, which the next test routes to the font folder.
                ' Any name that already contains a dot keeps the extension it has.
                If InStr(1, texttoAttachFont, ".", CompareMethod.Text) = 0 Then texttoAttachFont = texttoAttachFont & ".shx"
                texttoAttachFont = StrConv(texttoAttachFont, VbStrConv.Lowercase)
                If texttoAttachFont.EndsWith(".ttf") Then
                    If Not texttoAttachFont.Contains("\") Then
                        Try
                            ' A bare TrueType file name is resolved against the Fonts folder under
                            ' the directory held in the windir environment variable. A name that
                            ' contains a backslash is taken as a full path and left unchanged.
                            texttoAttachFont = System.Environment.GetEnvironmentVariable("windir") & "\Fonts\" & texttoAttachFont
                        Catch ex As System.Exception
                            MsgBox("Font not found!", MsgBoxStyle.Information, Title:="BOM Table")
                            Return
                        End Try
                    End If
                End If
                ' This assignment has no local handler, so a font the drawing cannot load goes to
                ' the outer Catch and its message.
                AcadTextStyle2.fontFile = texttoAttachFont

                ThisDrawing.ActiveTextStyle = AcadTextStyle2
            End If
            AcadTextAlign = GetAcadTextAlignment(BOMTextStyleJust, AcAlignment.acAlignmentLeft)
            ' The text layer comes from the stored style or from the MatTable1 TextLayer setting
            ' and is added by its trimmed name. Every text entity later sets Layer to that same
            ' trimmed string. SetTextStyleColor then receives this layer and the TextFont value.
            BOMLayer = ThisDrawing.Layers.Add(Trim(BOMTextStyleLayer))
            SetTextStyleColor(BOMLayer, TextFont)

            colOffset = 0
            rowsHT = 0

            ' This first value is replaced by the later scaled assignment, which also supplies a
            ' default when the border defines no height.
            tableHT = ActiveBorder.BdrBOMTableHT
            ' The XData uses the standard group codes: 1001 for the application name, taken from
            ' this literal, then three 1000 string values carrying DwgDB, alignID and the i
            ' argument. The same two arrays are attached to every line and text drawn below.
            aryEdgeTypes(0) = 1001
            aryAdts(0) = "AD_SHT032404MATBAND"

            aryEdgeTypes(1) = 1000
            aryAdts(1) = DwgDB

            aryEdgeTypes(2) = 1000
            aryAdts(2) = alignID

            aryEdgeTypes(3) = 1000
            aryAdts(3) = i

            numRows = 1  'draws only a simple row for each material

            textAngle = SF

            ' Project units 1 and 4 switch the utility defaults to metric. The same test later
            ' chooses the 0.1 default table height rather than 0.3.
            If ProjUnits = 1 Or ProjUnits = 4 Then US.ChangeDefaults(BSD_DataTypes.ProjectUnitType.Metric)
            ' ThisDrawing is re-read from the active MDI document here, after the text style and
            ' layer work above. The entities drawn from this point go into the drawing that is
            ' active at this moment.
            ThisDrawing = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.GetAcadDocument()

            activeTextStyle = ThisDrawing.GetVariable("textstyle")

            FontHT = US.GetSettings("AlignmentDB", "PipeMaterialBand", "TextSize1", US.Default_FontHeight, "<DEFAULT>", "<NA>")

            ' Settings arrive as strings and convert implicitly under Option Strict Off. A value
            ' that is not a number throws into the outer Catch, and the method ends there with
            ' a message.
            LineSpacing = US.GetSettings("AlignmentDB", "MatTable1", "Gap", "0.0", "<DEFAULT>", "<NA>")
            ' RowHT is the unscaled height of one table line. Text points sit half a RowHT below a
            ' row top, and every heading row, data row or wrapped line advances by RowHT times SF.
            RowHT = US.GetSettings("AlignmentDB", "MatTable1", "RowHT", "0.125", "<DEFAULT>", "<NA>")

            ' NumCols gates both lines and text per column. A value of 0 or less draws nothing in
            ' any row, 1 draws only the first column, and any value of 3 or more draws all three.
            NumCols = US.GetSettings("AlignmentDB", "MatTable1", "NumCols", "3", "<DEFAULT>", "<NA>")
            dtlayer = US.GetSettings("AlignmentDB", "MatTable1", "TextLayer", "MATTEXT", "<DEFAULT>", "<NA>")
            ' Border lines go on this layer (setting Layer, default MATTABLE), while all text goes
            ' on the text style layer chosen above.
            txtlayer = US.GetSettings("AlignmentDB", "MatTable1", "Layer", "MATTABLE", "<DEFAULT>", "<NA>")
            ' Titles do double duty. Besides being the heading text, a title of exactly QTY,
            ' DESCRIPTION or ITEM selects what each data row writes in that column. A column whose
            ' title is anything else gets a heading but no row content.
            title1 = US.GetSettings("AlignmentDB", "MatTable1", "Title1", "ITEM", "<DEFAULT>", "<NA>")
            title2 = US.GetSettings("AlignmentDB", "MatTable1", "Title2", "DESCRIPTION", "<DEFAULT>", "<NA>")
            title3 = US.GetSettings("AlignmentDB", "MatTable1", "Title3", "QTY", "<DEFAULT>", "<NA>")
            ' Widths are stored unscaled. Each use multiplies them by SF, and their sum also
            ' advances colOffset when the table continues in a new block.
            colWidth1 = US.GetSettings("AlignmentDB", "MatTable1", "ColWidth1", "0.50", "<DEFAULT>", "<NA>")
            colWidth2 = US.GetSettings("AlignmentDB", "MatTable1", "ColWidth2", "2.0", "<DEFAULT>", "<NA>")
            colWidth3 = US.GetSettings("AlignmentDB", "MatTable1", "ColWidth3", "0.50", "<DEFAULT>", "<NA>")
            ' Titles adds the heading row and Lines draws cell borders. UOM appends a unit looked
            ' up per material, SpaceUOM puts a space before that unit, and AutoNum replaces item
            ' codes with the running row number.
            drawTitles = US.GetSettings("AlignmentDB", "MatTable1", "Titles", False, "<DEFAULT>", "<NA>")
            drawBorder = US.GetSettings("AlignmentDB", "MatTable1", "Lines", False, "<DEFAULT>", "<NA>")
            drawUOM = US.GetSettings("AlignmentDB", "MatTable1", "UOM", False, "<DEFAULT>", "<NA>")
            drawSpaceUOM = US.GetSettings("AlignmentDB", "MatTable1", "SpaceUOM", False, "<DEFAULT>", "<NA>")
            autoNumberItems = US.GetSettings("AlignmentDB", "MatTable1", "AutoNum", False, "<DEFAULT>", "<NA>")
            ' aligndir and, a few lines further down, staprec are assigned to variables declared
            ' outside this method; nothing below reads them.
            aligndir = US.GetSettings("AlignmentDB", "SheetExtract", "Direction", True, "<DEFAULT>", "<NA>")
            TxtGap = US.GetSettings("AlignmentDB", "MaterialStations", "TextGap", US.Default_TextGap, "<DEFAULT>", "<NA>")
            textAlign1 = US.GetSettings("AlignmentDB", "MatTable1", "Just1", "MiddleCenter", "<DEFAULT>", "<NA>")
            textalign2 = US.GetSettings("AlignmentDB", "MatTable1", "Just2", "MiddleLeft", "<DEFAULT>", "<NA>")
            textalign3 = US.GetSettings("AlignmentDB", "MatTable1", "Just3", "MiddleCenter", "<DEFAULT>", "<NA>")
            ' The border layer is added to the drawing by its trimmed name before any line is
            ' placed on it.
            AcadMatTextLayer = ThisDrawing.Layers.Add(Trim(txtlayer))

            staprec = US.GetSettings("AlignmentDB", "SheetExtract", "StaPrec", "0", "<DEFAULT>", "<NA>")

            ' QtyPrec gives the number of decimal places in the quantity. Values 1 through 6 add
            ' that many digits after the point, and any other value, including 0 and negatives,
            ' gives whole numbers. For example, QtyPrec 2 formats 12.5 as 12.50.
            rowQty = US.GetSettings("AlignmentDB", "MatTable1", "QtyPrec", 0, "<DEFAULT>", "<NA>")
            If rowQty = 1 Then
                qtyFormat = "##0.0"
            ElseIf rowQty = 2 Then
                qtyFormat = "##0.00"
            ElseIf rowQty = 3 Then
                qtyFormat = "##0.000"
            ElseIf rowQty = 4 Then
                qtyFormat = "##0.0000"
            ElseIf rowQty = 5 Then
                qtyFormat = "##0.00000"
            ElseIf rowQty = 6 Then
                qtyFormat = "##0.000000"
            Else : qtyFormat = "##0"
            End If

            ' tableHT is the scaled height at which a block ends. For example, a BdrBOMTableHT of
            ' 0 with imperial units and SF 2 gives 0.3 * 2 = 0.6.
            tableHT = ActiveBorder.BdrBOMTableHT * SF
            If ProjUnits = 1 Or ProjUnits = 4 Then
                If tableHT = 0 Then tableHT = 0.1 * SF
            Else
                If tableHT = 0 Then tableHT = 0.3 * SF
            End If

            ' The second argument is the fallback alignment passed to GetAcadTextAlignment. The
            ' placement code below treats only middle center and middle left specially, so any
            ' other alignment is placed inset from the right edge of its column.
            acalign1 = GetAcadTextAlignment(textAlign1, AcAlignment.acAlignmentBottomLeft)
            acalign2 = GetAcadTextAlignment(textalign2, AcAlignment.acAlignmentBottomLeft)
            acalign3 = GetAcadTextAlignment(textalign3, AcAlignment.acAlignmentBottomLeft)

            ' colOffset starts as the unscaled horizontal distance of the first block and grows by
            ' the unscaled table width each time a new block starts.
            colOffset = ActiveBorder.BdrBOMTableXDis

            itmlist = New List(Of String)
            ' itemnum is the number of data rows to draw and is the loop bound below. itmlist
            ' receives the per-row texts that are wrapped for the description column.
            itemnum = glbu1.SetItemNums(shtrow("sid"), itmlist)

            ' The first block's top left corner is the origin moved right by BdrBOMTableXDis and
            ' up by BdrBOMTableYDis, both scaled. For example, XDis 1, YDis 5 and SF 1 put it at
            ' (1, 5).
            topLeft = BSD_Acad_Utilities.PolarPoint(tp, 0.0, ActiveBorder.BdrBOMTableXDis * SF)
            topLeft = BSD_Acad_Utilities.PolarPoint(topLeft, D2R(90), ActiveBorder.BdrBOMTableYDis * SF)
            ' The top corners of the column boundaries follow from the running sum of widths. With
            ' widths 0.5, 2 and 0.5 they sit 0.5, 2.5 and 3 to the right of topLeft.
            topCol1 = BSD_Acad_Utilities.PolarPoint(topLeft, 0.0, colWidth1 * SF)
            topCol2 = BSD_Acad_Utilities.PolarPoint(topLeft, 0.0, (colWidth1 + colWidth2) * SF)
            topRight = BSD_Acad_Utilities.PolarPoint(topLeft, 0.0, (colWidth1 + colWidth2 + colWidth3) * SF)
            ' The bottom corners are one RowHT below and are built from botLeft the same way, so
            ' each row starts as a single-line rectangle.
            botLeft = BSD_Acad_Utilities.PolarPoint(topLeft, D2R(270), RowHT * SF)
            botCol1 = BSD_Acad_Utilities.PolarPoint(botLeft, 0.0, colWidth1 * SF)
            botCol2 = BSD_Acad_Utilities.PolarPoint(botLeft, 0.0, (colWidth1 + colWidth2) * SF)
            botRight = BSD_Acad_Utilities.PolarPoint(botLeft, 0.0, (colWidth1 + colWidth2 + colWidth3) * SF)

            ' Text point for column 1: middle center puts it at the column's horizontal middle,
            ' middle left insets it from the left edge by one text height, and any other alignment
            ' insets it from the right edge by one text height. With colWidth1 0.5, text height
            ' 0.08 and SF 1, it sits 0.25, 0.08 or 0.42 to the right of topLeft.
            If acalign1 = AcAlignment.acAlignmentMiddleCenter Then
                pno5 = BSD_Acad_Utilities.PolarPoint(topLeft, 0.0, colWidth1 * 0.5 * SF)
            ElseIf acalign1 = AcAlignment.acAlignmentMiddleLeft Then
                pno5 = BSD_Acad_Utilities.PolarPoint(topLeft, 0.0, BOMTextStyleHT * SF)
            Else
                pno5 = BSD_Acad_Utilities.PolarPoint(topLeft, 0.0, (colWidth1 - BOMTextStyleHT) * SF)
            End If
            ' The text points then drop half a row, so middle alignments centre the text
            ' vertically in the row. With RowHT 0.125 the drop is 0.0625.
            pno5 = BSD_Acad_Utilities.PolarPoint(pno5, D2R(270), RowHT * 0.5 * SF)

            ' Column 2 uses the same three rules, measured from its left edge at colWidth1.
            If acalign2 = AcAlignment.acAlignmentMiddleCenter Then
                pno6 = BSD_Acad_Utilities.PolarPoint(topLeft, 0.0, (colWidth1 + colWidth2 * 0.5) * SF)
            ElseIf acalign2 = AcAlignment.acAlignmentMiddleLeft Then
                pno6 = BSD_Acad_Utilities.PolarPoint(topLeft, 0.0, (colWidth1 + BOMTextStyleHT) * SF)
            Else
                pno6 = BSD_Acad_Utilities.PolarPoint(topLeft, 0.0, (colWidth1 + colWidth2 - BOMTextStyleHT) * SF)
            End If
            pno6 = BSD_Acad_Utilities.PolarPoint(pno6, D2R(270), RowHT * 0.5 * SF)

            ' Column 3 uses the same rules, measured from colWidth1 + colWidth2.
            If acalign3 = AcAlignment.acAlignmentMiddleCenter Then
                pno7 = BSD_Acad_Utilities.PolarPoint(topLeft, 0.0, (colWidth1 + colWidth2 + colWidth3 * 0.5) * SF)
            ElseIf acalign3 = AcAlignment.acAlignmentMiddleLeft Then
                pno7 = BSD_Acad_Utilities.PolarPoint(topLeft, 0.0, (colWidth1 + colWidth2 + BOMTextStyleHT) * SF)
            Else
                pno7 = BSD_Acad_Utilities.PolarPoint(topLeft, 0.0, (colWidth1 + colWidth2 + colWidth3 - BOMTextStyleHT) * SF)
            End If
            pno7 = BSD_Acad_Utilities.PolarPoint(pno7, D2R(270), RowHT * 0.5 * SF)

            'draw the title row
            If drawTitles Then
                ' Heading borders follow the same pattern as data rows. Column 1 draws its top,
                ' bottom, left and right edges, and columns 2 and 3 each add top, bottom and right
                ' edges, reusing the previous column's right edge as their left.
                If drawBorder Then
                    If NumCols > 0 Then
                        AcadLine1 = ThisDrawing.PaperSpace.AddLine(topLeft, topCol1)
                        AcadLine1.Layer = Trim(txtlayer)
                        ' Each line gets the shared XData and is then updated before the next
                        ' entity is added.
                        AcadLine1.SetXData(aryEdgeTypes, aryAdts)
                        AcadLine1.Update()
                        AcadLine1 = Nothing
                        AcadLine1 = ThisDrawing.PaperSpace.AddLine(botLeft, botCol1)
                        AcadLine1.Layer = Trim(txtlayer)
                        AcadLine1.SetXData(aryEdgeTypes, aryAdts)
                        AcadLine1.Update()
                        AcadLine1 = Nothing
                        AcadLine1 = ThisDrawing.PaperSpace.AddLine(topLeft, botLeft)
                        AcadLine1.Layer = Trim(txtlayer)
                        AcadLine1.SetXData(aryEdgeTypes, aryAdts)
                        AcadLine1.Update()
                        AcadLine1 = Nothing
                        AcadLine1 = ThisDrawing.PaperSpace.AddLine(topCol1, botCol1)
                        AcadLine1.Layer = Trim(txtlayer)
                        AcadLine1.SetXData(aryEdgeTypes, aryAdts)
                        AcadLine1.Update()
                        AcadLine1 = Nothing
                    End If
                    If NumCols > 1 Then
                        AcadLine1 = ThisDrawing.PaperSpace.AddLine(topCol1, topCol2)
                        AcadLine1.Layer = Trim(txtlayer)
                        AcadLine1.SetXData(aryEdgeTypes, aryAdts)
                        AcadLine1.Update()
                        AcadLine1 = Nothing
                        AcadLine1 = ThisDrawing.PaperSpace.AddLine(botCol1, botCol2)
                        AcadLine1.Layer = Trim(txtlayer)
                        AcadLine1.SetXData(aryEdgeTypes, aryAdts)
                        AcadLine1.Update()
                        AcadLine1 = Nothing
                        AcadLine1 = ThisDrawing.PaperSpace.AddLine(topCol2, botCol2)
                        AcadLine1.Layer = Trim(txtlayer)
                        AcadLine1.SetXData(aryEdgeTypes, aryAdts)
                        AcadLine1.Update()
                        AcadLine1 = Nothing
                    End If
                    If NumCols > 2 Then
                        AcadLine1 = ThisDrawing.PaperSpace.AddLine(topCol2, topRight)
                        AcadLine1.Layer = Trim(txtlayer)
                        AcadLine1.SetXData(aryEdgeTypes, aryAdts)
                        AcadLine1.Update()
                        AcadLine1 = Nothing
                        AcadLine1 = ThisDrawing.PaperSpace.AddLine(botCol2, botRight)
                        AcadLine1.Layer = Trim(txtlayer)
                        AcadLine1.SetXData(aryEdgeTypes, aryAdts)
                        AcadLine1.Update()
                        AcadLine1 = Nothing
                        AcadLine1 = ThisDrawing.PaperSpace.AddLine(topRight, botRight)
                        AcadLine1.Layer = Trim(txtlayer)
                        AcadLine1.SetXData(aryEdgeTypes, aryAdts)
                        AcadLine1.Update()
                        AcadLine1 = Nothing
                    End If
                End If
                If NumCols > 0 Then
                    ' Headings are placed like data text, with height BOMTextStyleHT * SF, the
                    ' style width as width factor, and the column's alignment.
                    AcadText1 = ThisDrawing.PaperSpace.AddText(title1, pno5, BOMTextStyleHT * SF)
                    AcadText1.Alignment = acalign1
                    ' For alignments other than left, AutoCAD positions text by
                    ' TextAlignmentPoint, so it is set to the same point after Alignment is
                    ' changed.
                    AcadText1.TextAlignmentPoint = pno5
                    AcadText1.ScaleFactor = BOMTextStyleWidth
                    AcadText1.Rotation = 0.0
                    AcadText1.Layer = Trim(BOMTextStyleLayer)
                    AcadText1.StyleName = Trim(StyleName)
                    ' Oblique is held in degrees and converted here.
                    AcadText1.ObliqueAngle = D2R(Ab.Oblique)
                    AcadText1.SetXData(aryEdgeTypes, aryAdts)
                    AcadText1.Update()
                    AcadText1 = Nothing
                End If
                If NumCols > 1 Then
                    AcadText1 = ThisDrawing.PaperSpace.AddText(title2, pno6, BOMTextStyleHT * SF)
                    AcadText1.Alignment = acalign2
                    AcadText1.TextAlignmentPoint = pno6
                    AcadText1.ScaleFactor = BOMTextStyleWidth
                    AcadText1.Rotation = 0.0
                    AcadText1.Layer = Trim(BOMTextStyleLayer)
                    AcadText1.StyleName = Trim(StyleName)
                    AcadText1.ObliqueAngle = D2R(Ab.Oblique)
                    AcadText1.SetXData(aryEdgeTypes, aryAdts)
                    AcadText1.Update()
                    AcadText1 = Nothing
                End If
                If NumCols > 2 Then
                    AcadText1 = ThisDrawing.PaperSpace.AddText(title3, pno7, BOMTextStyleHT * SF)
                    AcadText1.Alignment = acalign3
                    AcadText1.TextAlignmentPoint = pno7
                    AcadText1.ScaleFactor = BOMTextStyleWidth
                    AcadText1.Rotation = 0.0
                    AcadText1.Layer = Trim(BOMTextStyleLayer)
                    AcadText1.StyleName = Trim(StyleName)
                    AcadText1.ObliqueAngle = D2R(Ab.Oblique)
                    AcadText1.SetXData(aryEdgeTypes, aryAdts)
                    AcadText1.Update()
                    AcadText1 = Nothing
                End If
                ' After the heading, the text points and top corners move down one row, and rowsHT
                ' counts the heading toward tableHT, so the heading uses part of the first block's
                ' height.
                pno5 = BSD_Acad_Utilities.PolarPoint(pno5, D2R(270), RowHT * SF)
                pno6 = BSD_Acad_Utilities.PolarPoint(pno6, D2R(270), RowHT * SF)
                pno7 = BSD_Acad_Utilities.PolarPoint(pno7, D2R(270), RowHT * SF)
                rowsHT = rowsHT + RowHT * SF
                topLeft = BSD_Acad_Utilities.PolarPoint(topLeft, D2R(270), RowHT * SF)
                topCol1 = BSD_Acad_Utilities.PolarPoint(topCol1, D2R(270), RowHT * SF)
                topCol2 = BSD_Acad_Utilities.PolarPoint(topCol2, D2R(270), RowHT * SF)
                topRight = BSD_Acad_Utilities.PolarPoint(topRight, D2R(270), RowHT * SF)
                ' The bottom corners are rebuilt from the moved topLeft, so the next row starts
                ' one RowHT tall.
                botLeft = BSD_Acad_Utilities.PolarPoint(topLeft, D2R(270), RowHT * SF)
                botCol1 = BSD_Acad_Utilities.PolarPoint(botLeft, 0.0, colWidth1 * SF)
                botCol2 = BSD_Acad_Utilities.PolarPoint(botLeft, 0.0, (colWidth1 + colWidth2) * SF)
                botRight = BSD_Acad_Utilities.PolarPoint(botLeft, 0.0, (colWidth1 + colWidth2 + colWidth3) * SF)
            End If

            ' One table row is drawn for each item number from 1 to itemnum. With itemnum 0 or
            ' less, only the heading, if enabled, is drawn.
            For rowID = 1 To itemnum
                ' DoEvents lets the host window process pending messages between rows of a long
                ' table.
                System.Windows.Forms.Application.DoEvents()
                ' Both strings are cleared before SumByItem so that nothing from the previous row
                ' carries into this one through these variables.
                matdesc = ""
                txtstr = ""

                ' After this call, matdesc and txtstr are read as the row's description and item
                ' code, and the returned value is the quantity.
                qty = glbu1.SumByItem(shtrow("sid"), rowID, matdesc, txtstr)
                ' With AutoNum, the item column shows the row number, converted implicitly to text
                ' such as 3. Otherwise it shows the code from txtstr.
                If autoNumberItems Then
                    ItemStr = rowID
                Else : ItemStr = txtstr
                End If

                If matdesc <> "" Then
                    ' Exclamation marks are stripped from descriptions and item codes. A leading
                    ' one is dropped first and any others are then removed, so !PIPE!A becomes
                    ' PIPEA.
                    If Mid(matdesc, 1, 1) = "!" Then matdesc = Mid(matdesc, 2)
                    matdesc = Replace(matdesc, "!", "",,, CompareMethod.Text)
                End If

                If ItemStr <> "" Then
                    If Mid(ItemStr, 1, 1) = "!" Then ItemStr = Mid(ItemStr, 2)
                    ItemStr = Replace(ItemStr, "!", "",,, CompareMethod.Text)
                End If

                ' A new recordset object is created for every row, but it is opened only when
                ' units are shown.
                PartListRecordset = New ADODB.Recordset

                'If user wants UOM displayed with material quantities lookup UOM for this material
                If drawUOM Then
                    ' QtyUOM starts as the bare formatted quantity, which stays the result when no
                    ' unit is found.
                    QtyUOM = Format(qty, qtyFormat)
                    ' The description is passed as a parameter against the MatDesc table on
                    ' globalDbs, so quotes or other characters in it are not read as SQL.
                    qryStr = "select [MatUOM] from [MatDesc] where [MatDesc] = ?"
                    Dim uomCmd As New ADODB.Command
                    uomCmd.ActiveConnection = globalDbs
                    uomCmd.CommandText = qryStr
                    uomCmd.CommandType = ADODB.CommandTypeEnum.adCmdText
                    ' The parameter size is at least 1, so an empty description still gives a
                    ' variable-width parameter with a positive length.
                    uomCmd.Parameters.Append(uomCmd.CreateParameter("MatDesc", ADODB.DataTypeEnum.adVarWChar, ADODB.ParameterDirectionEnum.adParamInput, Math.Max(Len(matdesc), 1), matdesc))
                    ' A keyset cursor is used so that RecordCount reports the number of matches; a
                    ' forward-only cursor reports -1.
                    PartListRecordset.Open(uomCmd, Type.Missing, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockOptimistic)

                    matuom = ""
                    ' Only the current record after opening is read. No match, or a NULL MatUOM,
                    ' leaves matuom empty.
                    If PartListRecordset.RecordCount > 0 Then
                        If Not IsDBNull(PartListRecordset.Fields("MatUOM").Value) Then matuom = PartListRecordset.Fields("MatUOM").Value
                    End If
                    PartListRecordset.Close()

                    ' For example, quantity 12.5 with QtyPrec 2 and unit FT gives 12.50FT, or
                    ' 12.50 FT when SpaceUOM is set.
                    If matuom <> "" Then
                        If drawSpaceUOM Then matuom = " " & matuom
                        QtyUOM = Format(qty, qtyFormat) & matuom
                    End If
                Else
                    QtyUOM = Format(qty, qtyFormat)
                End If
                ' The text to wrap comes from itmlist at position rowID - 1, not from matdesc. An
                ' index beyond the end of the list throws into the outer Catch.
                TextUOM = itmlist(rowID - 1)

                ' The wrap condition does not change inside the loop, so recCount is either
                ' recomputed for every row or stays 0 for the whole table. When it is set, the
                ' description code reads txtarray entries 0 through recCount.
                If BOMTextStyleWrap And TextChars > 1 Then
                    recCount = WrapString(TextUOM, txtarray, TextChars)
                End If

                'if the description wraps over more than one line, the quantity and item are centred on the wrapped lines
                'insert first text
                If NumCols > 0 Then
                    ' Column 1's body content is chosen by its title. QTY and ITEM are centred
                    ' across a wrapped row, while DESCRIPTION writes one line per row height.
                    If title1 = "QTY" Then
                        ' With recCount 2, RowHT 0.125 and SF 1, the quantity goes 0.125 below the
                        ' row's first text line, which is the middle of three lines spaced 0.125
                        ' apart.
                        If recCount >= 1 Then
                            'offset text start point by one half the height of the wrapped description
                            Dim midPt As Object = pno5
                            midPt = BSD_Acad_Utilities.PolarPoint(midPt, D2R(270), RowHT * recCount / 2 * SF)
                            AcadText1 = ThisDrawing.PaperSpace.AddText(QtyUOM, midPt, BOMTextStyleHT * SF)
                            AcadText1.Alignment = acalign1
                            AcadText1.TextAlignmentPoint = midPt
                            ' The column's text point then moves down RowHT * recCount, the same
                            ' total the description column moves, so all three points stay level
                            ' for the next row.
                            pno5 = BSD_Acad_Utilities.PolarPoint(pno5, D2R(270), RowHT * recCount * SF)
                        Else
                            AcadText1 = ThisDrawing.PaperSpace.AddText(QtyUOM, pno5, BOMTextStyleHT * SF)
                            AcadText1.Alignment = acalign1
                            AcadText1.TextAlignmentPoint = pno5
                        End If
                        AcadText1.Rotation = 0.0
                        AcadText1.ScaleFactor = BOMTextStyleWidth
                        AcadText1.Layer = Trim(BOMTextStyleLayer)
                        AcadText1.StyleName = Trim(StyleName)
                        AcadText1.ObliqueAngle = D2R(Ab.Oblique)
                        AcadText1.SetXData(aryEdgeTypes, aryAdts)
                        AcadText1.Update()
                        AcadText1 = Nothing
                    ElseIf title1 = "DESCRIPTION" Then
                        ' Each wrapped line is written at the current point. The point moves down
                        ' only between lines, so after the loop it sits on the last line.
                        If recCount >= 1 Then
                            'Insert 2 or more lines of multiline matdesc
                            'if recCount=1,then remainder of description is written on line 2, recCount=2, rem on 3, etc
                            For i1 As Integer = 0 To recCount
                                matdesc = txtarray(i1)
                                AcadText1 = ThisDrawing.PaperSpace.AddText(matdesc, pno5, BOMTextStyleHT * SF)
                                AcadText1.Alignment = acalign1
                                AcadText1.TextAlignmentPoint = pno5
                                AcadText1.ScaleFactor = BOMTextStyleWidth
                                AcadText1.Rotation = 0.0
                                AcadText1.Layer = Trim(BOMTextStyleLayer)
                                AcadText1.ObliqueAngle = D2R(Ab.Oblique)
                                AcadText1.SetXData(aryEdgeTypes, aryAdts)
                                AcadText1.Update()
                                AcadText1 = Nothing
                                If i1 < recCount Then pno5 = BSD_Acad_Utilities.PolarPoint(pno5, D2R(270), RowHT * SF)
                            Next
                        Else
                            'Insert the text on line 1 of multiline matdesc
                            AcadText1 = ThisDrawing.PaperSpace.AddText(matdesc, pno5, BOMTextStyleHT * SF)
                            AcadText1.Alignment = acalign1
                            AcadText1.TextAlignmentPoint = pno5
                            AcadText1.Rotation = 0.0
                            AcadText1.ScaleFactor = BOMTextStyleWidth
                            AcadText1.Layer = Trim(BOMTextStyleLayer)
                            AcadText1.StyleName = Trim(StyleName)
                            AcadText1.ObliqueAngle = D2R(Ab.Oblique)
                            AcadText1.SetXData(aryEdgeTypes, aryAdts)
                            AcadText1.Update()
                            AcadText1 = Nothing
                        End If
                    ElseIf title1 = "ITEM" Then
                        'write number or code
                        If recCount >= 1 Then
                            Dim midPt As Object = pno5
                            midPt = BSD_Acad_Utilities.PolarPoint(midPt, D2R(270), RowHT * recCount / 2 * SF)
                            AcadText1 = ThisDrawing.PaperSpace.AddText(ItemStr, midPt, BOMTextStyleHT * SF)
                            AcadText1.Alignment = acalign1
                            AcadText1.TextAlignmentPoint = midPt
                            pno5 = BSD_Acad_Utilities.PolarPoint(pno5, D2R(270), RowHT * recCount * SF)
                        Else
                            AcadText1 = ThisDrawing.PaperSpace.AddText(ItemStr, pno5, BOMTextStyleHT * SF)
                            AcadText1.Alignment = acalign1
                            AcadText1.TextAlignmentPoint = pno5
                        End If
                        AcadText1.Rotation = 0.0
                        AcadText1.ScaleFactor = BOMTextStyleWidth
                        AcadText1.Layer = Trim(BOMTextStyleLayer)
                        AcadText1.StyleName = Trim(StyleName)
                        AcadText1.ObliqueAngle = D2R(Ab.Oblique)
                        AcadText1.SetXData(aryEdgeTypes, aryAdts)
                        AcadText1.Update()
                        AcadText1 = Nothing
                    End If
                End If

                'insert second text
                If NumCols > 1 Then
                    ' Column 2 repeats column 1's content selection with title2, pno6 and
                    ' acalign2. QTY, DESCRIPTION and ITEM may appear in any column.
                    If title2 = "QTY" Then
                        If recCount >= 1 Then
                            'offset text start point by one half the height of the wrapped description
                            Dim midPt As Object = pno6
                            midPt = BSD_Acad_Utilities.PolarPoint(midPt, D2R(270), RowHT * recCount / 2 * SF)
                            AcadText1 = ThisDrawing.PaperSpace.AddText(QtyUOM, midPt, BOMTextStyleHT * SF)
                            AcadText1.Alignment = acalign2
                            AcadText1.TextAlignmentPoint = midPt
                            pno6 = BSD_Acad_Utilities.PolarPoint(pno6, D2R(270), RowHT * recCount * SF)
                        Else
                            AcadText1 = ThisDrawing.PaperSpace.AddText(QtyUOM, pno6, BOMTextStyleHT * SF)
                            AcadText1.Alignment = acalign2
                            AcadText1.TextAlignmentPoint = pno6
                        End If
                        AcadText1.Rotation = 0.0
                        AcadText1.ScaleFactor = BOMTextStyleWidth
                        AcadText1.Layer = Trim(BOMTextStyleLayer)
                        AcadText1.StyleName = Trim(StyleName)
                        AcadText1.ObliqueAngle = D2R(Ab.Oblique)
                        AcadText1.SetXData(aryEdgeTypes, aryAdts)
                        AcadText1.Update()
                        AcadText1 = Nothing
                    ElseIf title2 = "DESCRIPTION" Then
                        If recCount >= 1 Then
                            'Insert 2 or more lines of multiline matdesc
                            'if recCount=1,then remainder of description is written on line 2, recCount=2, rem on 3, etc
                            For i1 As Integer = 0 To recCount
                                matdesc = txtarray(i1)
                                AcadText1 = ThisDrawing.PaperSpace.AddText(matdesc, pno6, BOMTextStyleHT * SF)
                                AcadText1.Alignment = acalign2
                                AcadText1.TextAlignmentPoint = pno6
                                AcadText1.ScaleFactor = BOMTextStyleWidth
                                AcadText1.Rotation = 0.0
                                AcadText1.Layer = Trim(BOMTextStyleLayer)
                                AcadText1.StyleName = Trim(StyleName)
                                AcadText1.ObliqueAngle = D2R(Ab.Oblique)
                                AcadText1.SetXData(aryEdgeTypes, aryAdts)
                                AcadText1.Update()
                                AcadText1 = Nothing
                                If i1 < recCount Then pno6 = BSD_Acad_Utilities.PolarPoint(pno6, D2R(270), RowHT * SF)
                            Next
                        Else
                            'Insert the text on line 1 of multiline matdesc
                            AcadText1 = ThisDrawing.PaperSpace.AddText(matdesc, pno6, BOMTextStyleHT * SF)
                            AcadText1.Alignment = acalign2
                            AcadText1.TextAlignmentPoint = pno6
                            AcadText1.Rotation = 0.0
                            AcadText1.ScaleFactor = BOMTextStyleWidth
                            AcadText1.Layer = Trim(BOMTextStyleLayer)
                            AcadText1.StyleName = Trim(StyleName)
                            AcadText1.ObliqueAngle = D2R(Ab.Oblique)
                            AcadText1.SetXData(aryEdgeTypes, aryAdts)
                            AcadText1.Update()
                            AcadText1 = Nothing
                        End If
                    ElseIf title2 = "ITEM" Then
                        'write number or code
                        If recCount >= 1 Then
                            Dim midPt As Object = pno6
                            midPt = BSD_Acad_Utilities.PolarPoint(midPt, D2R(270), RowHT * recCount / 2 * SF)
                            AcadText1 = ThisDrawing.PaperSpace.AddText(ItemStr, midPt, BOMTextStyleHT * SF)
                            AcadText1.Alignment = acalign2
                            AcadText1.TextAlignmentPoint = midPt
                            pno6 = BSD_Acad_Utilities.PolarPoint(pno6, D2R(270), RowHT * recCount * SF)
                        Else
                            AcadText1 = ThisDrawing.PaperSpace.AddText(ItemStr, pno6, BOMTextStyleHT * SF)
                            AcadText1.Alignment = acalign2
                            AcadText1.TextAlignmentPoint = pno6
                        End If
                        AcadText1.Rotation = 0.0
                        AcadText1.ScaleFactor = BOMTextStyleWidth
                        AcadText1.Layer = Trim(BOMTextStyleLayer)
                        AcadText1.StyleName = Trim(StyleName)
                        AcadText1.ObliqueAngle = D2R(Ab.Oblique)
                        AcadText1.SetXData(aryEdgeTypes, aryAdts)
                        AcadText1.Update()
                        AcadText1 = Nothing
                    End If
                End If

                'insert third text
                If NumCols > 2 Then
                    ' Column 3 applies the same rules with title3, pno7 and acalign3.
                    If title3 = "QTY" Then
                        If recCount >= 1 Then
                            'offset text start point by one half the height of the wrapped description
                            Dim midPt As Object = pno7
                            midPt = BSD_Acad_Utilities.PolarPoint(midPt, D2R(270), RowHT * recCount / 2 * SF)
                            AcadText1 = ThisDrawing.PaperSpace.AddText(QtyUOM, midPt, BOMTextStyleHT * SF)
                            AcadText1.Alignment = acalign3
                            AcadText1.TextAlignmentPoint = midPt
                            pno7 = BSD_Acad_Utilities.PolarPoint(pno7, D2R(270), RowHT * recCount * SF)
                        Else
                            AcadText1 = ThisDrawing.PaperSpace.AddText(QtyUOM, pno7, BOMTextStyleHT * SF)
                            AcadText1.Alignment = acalign3
                            AcadText1.TextAlignmentPoint = pno7
                        End If
                        AcadText1.Rotation = 0.0
                        AcadText1.ScaleFactor = BOMTextStyleWidth
                        AcadText1.Layer = Trim(BOMTextStyleLayer)
                        AcadText1.StyleName = Trim(StyleName)
                        AcadText1.ObliqueAngle = D2R(Ab.Oblique)
                        AcadText1.SetXData(aryEdgeTypes, aryAdts)
                        AcadText1.Update()
                        AcadText1 = Nothing
                    ElseIf title3 = "DESCRIPTION" Then
                        If recCount >= 1 Then
                            'Insert 2 or more lines of multiline matdesc
                            'if recCount=1,then remainder of description is written on line 2, recCount=2, rem on 3, etc
                            For i1 As Integer = 0 To recCount
                                matdesc = txtarray(i1)
                                AcadText1 = ThisDrawing.PaperSpace.AddText(matdesc, pno7, BOMTextStyleHT * SF)
                                AcadText1.Alignment = acalign3
                                AcadText1.TextAlignmentPoint = pno7
                                AcadText1.ScaleFactor = BOMTextStyleWidth
                                AcadText1.Rotation = 0.0
                                AcadText1.Layer = Trim(BOMTextStyleLayer)
                                AcadText1.StyleName = Trim(StyleName)
                                AcadText1.ObliqueAngle = D2R(Ab.Oblique)
                                AcadText1.SetXData(aryEdgeTypes, aryAdts)
                                AcadText1.Update()
                                AcadText1 = Nothing
                                If i1 < recCount Then pno7 = BSD_Acad_Utilities.PolarPoint(pno7, D2R(270), RowHT * SF)
                            Next
                        Else
                            'Insert the text on line 1 of multiline matdesc
                            AcadText1 = ThisDrawing.PaperSpace.AddText(matdesc, pno7, BOMTextStyleHT * SF)
                            AcadText1.Alignment = acalign3
                            AcadText1.TextAlignmentPoint = pno7
                            AcadText1.Rotation = 0.0
                            AcadText1.ScaleFactor = BOMTextStyleWidth
                            AcadText1.Layer = Trim(BOMTextStyleLayer)
                            AcadText1.StyleName = Trim(StyleName)
                            AcadText1.ObliqueAngle = D2R(Ab.Oblique)
                            AcadText1.SetXData(aryEdgeTypes, aryAdts)
                            AcadText1.Update()
                            AcadText1 = Nothing
                        End If
                    ElseIf title3 = "ITEM" Then
                        'write number or code
                        If recCount >= 1 Then
                            Dim midPt As Object = pno7
                            midPt = BSD_Acad_Utilities.PolarPoint(midPt, D2R(270), RowHT * recCount / 2 * SF)
                            AcadText1 = ThisDrawing.PaperSpace.AddText(ItemStr, midPt, BOMTextStyleHT * SF)
                            AcadText1.Alignment = acalign3
                            AcadText1.TextAlignmentPoint = midPt
                            pno7 = BSD_Acad_Utilities.PolarPoint(pno7, D2R(270), RowHT * recCount * SF)
                        Else
                            AcadText1 = ThisDrawing.PaperSpace.AddText(ItemStr, pno7, BOMTextStyleHT * SF)
                            AcadText1.Alignment = acalign3
                            AcadText1.TextAlignmentPoint = pno7
                        End If
                        AcadText1.Rotation = 0.0
                        AcadText1.ScaleFactor = BOMTextStyleWidth
                        AcadText1.Layer = Trim(BOMTextStyleLayer)
                        AcadText1.StyleName = Trim(StyleName)
                        AcadText1.ObliqueAngle = D2R(Ab.Oblique)
                        AcadText1.SetXData(aryEdgeTypes, aryAdts)
                        AcadText1.Update()
                        AcadText1 = Nothing
                    End If
                End If

                'Place the material divider lines in the material table
                If drawBorder Then
                    ' For a wrapped row, the bottom corners first move down RowHT * recCount so
                    ' the cells enclose all recCount + 1 lines. With recCount 2 and RowHT 0.125,
                    ' the cell becomes 0.375 tall.
                    If recCount >= 1 Then
                        botLeft = BSD_Acad_Utilities.PolarPoint(botLeft, D2R(270), RowHT * recCount * SF)
                        botCol1 = BSD_Acad_Utilities.PolarPoint(botCol1, D2R(270), RowHT * recCount * SF)
                        botCol2 = BSD_Acad_Utilities.PolarPoint(botCol2, D2R(270), RowHT * recCount * SF)
                        botRight = BSD_Acad_Utilities.PolarPoint(botRight, D2R(270), RowHT * recCount * SF)
                    End If
                    ' Row borders are drawn after the text, using the same per-column pattern as
                    ' the heading row.
                    If NumCols > 0 Then
                        AcadLine1 = ThisDrawing.PaperSpace.AddLine(topLeft, topCol1)
                        AcadLine1.Layer = Trim(txtlayer)
                        AcadLine1.SetXData(aryEdgeTypes, aryAdts)
                        AcadLine1.Update()
                        AcadLine1 = Nothing
                        AcadLine1 = ThisDrawing.PaperSpace.AddLine(botLeft, botCol1)
                        AcadLine1.Layer = Trim(txtlayer)
                        AcadLine1.SetXData(aryEdgeTypes, aryAdts)
                        AcadLine1.Update()
                        AcadLine1 = Nothing
                        AcadLine1 = ThisDrawing.PaperSpace.AddLine(topLeft, botLeft)
                        AcadLine1.Layer = Trim(txtlayer)
                        AcadLine1.SetXData(aryEdgeTypes, aryAdts)
                        AcadLine1.Update()
                        AcadLine1 = Nothing
                        AcadLine1 = ThisDrawing.PaperSpace.AddLine(topCol1, botCol1)
                        AcadLine1.Layer = Trim(txtlayer)
                        AcadLine1.SetXData(aryEdgeTypes, aryAdts)
                        AcadLine1.Update()
                        AcadLine1 = Nothing
                    End If
                    If NumCols > 1 Then
                        AcadLine1 = ThisDrawing.PaperSpace.AddLine(topCol1, topCol2)
                        AcadLine1.Layer = Trim(txtlayer)
                        AcadLine1.SetXData(aryEdgeTypes, aryAdts)
                        AcadLine1.Update()
                        AcadLine1 = Nothing
                        AcadLine1 = ThisDrawing.PaperSpace.AddLine(botCol1, botCol2)
                        AcadLine1.Layer = Trim(txtlayer)
                        AcadLine1.SetXData(aryEdgeTypes, aryAdts)
                        AcadLine1.Update()
                        AcadLine1 = Nothing
                        AcadLine1 = ThisDrawing.PaperSpace.AddLine(topCol2, botCol2)
                        AcadLine1.Layer = Trim(txtlayer)
                        AcadLine1.SetXData(aryEdgeTypes, aryAdts)
                        AcadLine1.Update()
                        AcadLine1 = Nothing
                    End If
                    If NumCols > 2 Then
                        AcadLine1 = ThisDrawing.PaperSpace.AddLine(topCol2, topRight)
                        AcadLine1.Layer = Trim(txtlayer)
                        AcadLine1.SetXData(aryEdgeTypes, aryAdts)
                        AcadLine1.Update()
                        AcadLine1 = Nothing
                        AcadLine1 = ThisDrawing.PaperSpace.AddLine(botCol2, botRight)
                        AcadLine1.Layer = Trim(txtlayer)
                        AcadLine1.SetXData(aryEdgeTypes, aryAdts)
                        AcadLine1.Update()
                        AcadLine1 = Nothing
                        AcadLine1 = ThisDrawing.PaperSpace.AddLine(topRight, botRight)
                        AcadLine1.Layer = Trim(txtlayer)
                        AcadLine1.SetXData(aryEdgeTypes, aryAdts)
                        AcadLine1.Update()
                        AcadLine1 = Nothing
                    End If
                End If 'if drawingborder

                ' The top corners take the same extra drop after the borders are drawn, so the
                ' next row starts from the bottom of this one.
                If recCount >= 1 Then
                    topLeft = BSD_Acad_Utilities.PolarPoint(topLeft, D2R(270), RowHT * recCount * SF)
                    topCol1 = BSD_Acad_Utilities.PolarPoint(topCol1, D2R(270), RowHT * recCount * SF)
                    topCol2 = BSD_Acad_Utilities.PolarPoint(topCol2, D2R(270), RowHT * recCount * SF)
                    topRight = BSD_Acad_Utilities.PolarPoint(topRight, D2R(270), RowHT * recCount * SF)
                End If

                ' rowsHT grows by the full height this row used. With tableHT 0.3, RowHT 0.125, SF
                ' 1 and headings on, the heading leaves rowsHT at 0.125. The first row makes it
                ' 0.25 and the block continues, and the second makes it 0.375 and ends the block,
                ' so the block holds the heading and two rows.
                rowsHT = rowsHT + RowHT * (recCount + 1) * SF
                ' The test runs after the row is drawn, so the row that reaches tableHT stays in
                ' the current block and may extend past it.
                If rowsHT < tableHT Then
                    pno5 = BSD_Acad_Utilities.PolarPoint(pno5, D2R(270), RowHT * SF)
                    pno6 = BSD_Acad_Utilities.PolarPoint(pno6, D2R(270), RowHT * SF)
                    pno7 = BSD_Acad_Utilities.PolarPoint(pno7, D2R(270), RowHT * SF)

                    topLeft = BSD_Acad_Utilities.PolarPoint(topLeft, D2R(270), RowHT * SF)
                    topCol1 = BSD_Acad_Utilities.PolarPoint(topCol1, D2R(270), RowHT * SF)
                    topCol2 = BSD_Acad_Utilities.PolarPoint(topCol2, D2R(270), RowHT * SF)
                    topRight = BSD_Acad_Utilities.PolarPoint(topRight, D2R(270), RowHT * SF)
                    ' The bottom corners are again rebuilt from the moved topLeft, so the next row
                    ' starts one RowHT tall.
                    botLeft = BSD_Acad_Utilities.PolarPoint(topLeft, D2R(270), RowHT * SF)
                    botCol1 = BSD_Acad_Utilities.PolarPoint(botLeft, 0.0, colWidth1 * SF)
                    botCol2 = BSD_Acad_Utilities.PolarPoint(botLeft, 0.0, (colWidth1 + colWidth2) * SF)
                    botRight = BSD_Acad_Utilities.PolarPoint(botLeft, 0.0, (colWidth1 + colWidth2 + colWidth3) * SF)
                Else
                    'table height reached, continue in a new column of the table
                    rowsHT = 0
                    ' A new block starts at the same height as the first, moved right by one table
                    ' width plus colOffset. With XDis 1, widths 0.5, 2 and 0.5, and SF 1, the
                    ' first block starts at x 1, the second at 3 + 1 = 4 and the third at 3 + 4 =
                    ' 7. No heading row is drawn in new blocks.
                    topLeft = BSD_Acad_Utilities.PolarPoint(tp, 0.0, (colWidth1 + colWidth2 + colWidth3 + colOffset) * SF)
                    topLeft = BSD_Acad_Utilities.PolarPoint(topLeft, D2R(90), ActiveBorder.BdrBOMTableYDis * SF)
                    topCol1 = BSD_Acad_Utilities.PolarPoint(topLeft, 0.0, colWidth1 * SF)
                    topCol2 = BSD_Acad_Utilities.PolarPoint(topLeft, 0.0, (colWidth1 + colWidth2) * SF)
                    topRight = BSD_Acad_Utilities.PolarPoint(topLeft, 0.0, (colWidth1 + colWidth2 + colWidth3) * SF)
                    botLeft = BSD_Acad_Utilities.PolarPoint(topLeft, D2R(270), RowHT * SF)
                    botCol1 = BSD_Acad_Utilities.PolarPoint(botLeft, 0.0, colWidth1 * SF)
                    botCol2 = BSD_Acad_Utilities.PolarPoint(botLeft, 0.0, (colWidth1 + colWidth2) * SF)
                    botRight = BSD_Acad_Utilities.PolarPoint(botLeft, 0.0, (colWidth1 + colWidth2 + colWidth3) * SF)

                    ' colOffset is kept unscaled, matching the widths, because it is multiplied by
                    ' SF when the next block is placed.
                    colOffset = colOffset + colWidth1 + colWidth2 + colWidth3

                    ' The text points are recomputed from the new topLeft with the same rules used
                    ' for the first block.
                    If acalign1 = AcAlignment.acAlignmentMiddleCenter Then
                        pno5 = BSD_Acad_Utilities.PolarPoint(topLeft, 0.0, colWidth1 * 0.5 * SF)
                    ElseIf acalign1 = AcAlignment.acAlignmentMiddleLeft Then
                        pno5 = BSD_Acad_Utilities.PolarPoint(topLeft, 0.0, BOMTextStyleHT * SF)
                    Else
                        pno5 = BSD_Acad_Utilities.PolarPoint(topLeft, 0.0, (colWidth1 - BOMTextStyleHT) * SF)
                    End If
                    pno5 = BSD_Acad_Utilities.PolarPoint(pno5, D2R(270), RowHT * 0.5 * SF)

                    If acalign2 = AcAlignment.acAlignmentMiddleCenter Then
                        pno6 = BSD_Acad_Utilities.PolarPoint(topLeft, 0.0, (colWidth1 + colWidth2 * 0.5) * SF)
                    ElseIf acalign2 = AcAlignment.acAlignmentMiddleLeft Then
                        pno6 = BSD_Acad_Utilities.PolarPoint(topLeft, 0.0, (colWidth1 + BOMTextStyleHT) * SF)
                    Else
                        pno6 = BSD_Acad_Utilities.PolarPoint(topLeft, 0.0, (colWidth1 + colWidth2 - BOMTextStyleHT) * SF)
                    End If
                    pno6 = BSD_Acad_Utilities.PolarPoint(pno6, D2R(270), RowHT * 0.5 * SF)

                    If acalign3 = AcAlignment.acAlignmentMiddleCenter Then
                        pno7 = BSD_Acad_Utilities.PolarPoint(topLeft, 0.0, (colWidth1 + colWidth2 + colWidth3 * 0.5) * SF)
                    ElseIf acalign3 = AcAlignment.acAlignmentMiddleLeft Then
                        pno7 = BSD_Acad_Utilities.PolarPoint(topLeft, 0.0, (colWidth1 + colWidth2 + BOMTextStyleHT) * SF)
                    Else
                        pno7 = BSD_Acad_Utilities.PolarPoint(topLeft, 0.0, (colWidth1 + colWidth2 + colWidth3 - BOMTextStyleHT) * SF)
                    End If
                    pno7 = BSD_Acad_Utilities.PolarPoint(pno7, D2R(270), RowHT * 0.5 * SF)
                End If

            Next
        Catch ex As System.Exception
            ' Failures from setting conversion, database access, list indexing or COM calls all
            ' end here, and only the exception's own text is shown.
            MsgBox(ex.Message, MsgBoxStyle.Information, Title:="BOM Table")
        End Try
    End Sub
End Class
