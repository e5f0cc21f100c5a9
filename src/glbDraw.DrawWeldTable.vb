' Draws one sheet's weld table into the active drawing's paper space, using AutoCAD lines and
' single-line text. DrawWeldTable first sets up the text style and text layer, then reads the
' layout settings: column widths, titles, row height, column count and table height. From the
' border's table offset it builds the corner points and cell-center points for one row. An
' optional title row is drawn first, then each weld row read for the sheet's station range, moving
' the points down one row at a time. When the height used reaches the table height, the following
' rows start a new block of columns to the right, and every entity gets the same XData tag.
Imports Autodesk.AutoCAD.Interop
Imports Autodesk.AutoCAD.Interop.Common

Partial Public Class glbDraw

    ''' <summary>
    ''' SF scales every length taken from settings and from the border. i goes into each entity's
    ''' XData. shtrow must supply Beg_sta, End_sta, Beg_staEQ and End_staEQ, which bound the weld
    ''' rows read for this sheet. All coordinates are built from a zero origin array plus the
    ''' border's table offsets.
    ''' </summary>
    Sub DrawWeldTable(ByRef X As Double, ByRef Y As Double, ByRef dist As Double, ByRef i As Integer, ByRef SF As Double, ByRef DrawBandPresent As Boolean, shtrow As DataRow)
        '**********************************************************************************
        '
        '   This will draw the weld table for the strip chart
        '
        '**********************************************************************************
        Dim p(2) As Double
        ' p0 to p6 are the top-edge corners of the current row: p0 is the left edge and p1 to p6
        ' sit at the running sums of the column widths. w0 to w6 are the matching bottom corners
        ' one row lower. X1 to X6 are the cell centers where text is aligned.
        Dim p0, p6, p1, p2, p3, p4, p5 As Object
        Dim w1, w2, w3, w4, w5, w0, w6 As Object
        Dim X1, X2, X3, X4, X5, X6 As Object
        ' Number of columns drawn, read from settings with a default of 3. Column k gets lines, a
        ' title and data only when numcols is above k-1, and the checks stop at six columns.
        Dim numcols As Short
        Dim WeldLayer, Title1, Title2, Title3, Title4, Title5, Title6 As String
        Dim ColWeld1, ColWeld2, ColWeld3, ColWeld4, ColWeld5, ColWeld6 As Double
        Dim JustL1, JustL2, JustL3 As String
        Dim TextAlignM2, TextAlignM3, TextAlignM4 As AcAlignment
        ' When True, a title row is drawn at the top of the first block, and its height counts
        ' toward the table height.
        Dim Titles As Boolean
        ' When True, each row gets cell lines on WeldLayer. Text is always drawn whether or not
        ' lines are on.
        Dim lines As Boolean
        Dim aLine As AcadLine
        Dim numRows As Integer
        Dim prec As String
        Dim jj As Integer
        Dim ActiveTextstyle As AcadTextStyle
        Dim aText As AcadText
        Dim WeldField As String
        Dim Qtyprec As Integer
        Dim NumWeldRows As Integer
        Dim aTIsd As Object
        ' XData type codes and values attached to every line and text drawn here. Code 1001
        ' carries the registered application name and must come first. The three 1000 string
        ' entries that follow hold DwgDB, alignID and the sheet index i.
        Dim TBL(3) As Short
        Dim TBLD(3) As Object
        ' From here on, a runtime error skips only the statement that raised it. An AutoCAD call
        ' that throws can leave that entity missing or partly set up, and the rest of the table is
        ' still drawn.
        On Error Resume Next
        ' Table height in drawing units, already multiplied by SF. Once YTotal reaches it, the
        ' next row starts a new block of columns.
        Dim TBHT As Double
        ' Height used so far in the current block, in scaled units. It is reset to 0 whenever a
        ' new block starts.
        Dim YTotal As Double
        ' X offset of the current block from the origin, kept unscaled. It is multiplied by SF
        ' only when a new block's corner is placed.
        Dim XTotal As Double
        Dim RowHT As Double
        Dim WeldLayerObj As Object
        Dim RowsTB7 As Integer
        Dim workpath As String
        Dim NumWTEq1 As Integer
        Dim nStyle As Integer
        ' This stays Nothing when nStyle is at or below zero, so the Else branch below then sets
        ' up the WELDTABLETEXT style.
        Dim TextstyleDefaults As TORRAVIO_TextStyle
        Dim textstyleName As String
        Dim textstylelayer As String
        Dim textstylecolor As String
        Dim textstylewidth As Double
        Dim textstyleangle As Double
        Dim mTextStyle As Object
        ' Starting text height. It is kept when no saved style supplies one, and every text is
        ' created at textstyleheight * SF, so SF 2 gives 0.16.
        Dim textstyleheight As Double = 0.08
        Dim dataus As TORRAVIO_Settings = US
        Dim textstylefontfile As String
        Dim textstyleoffset As Double
        Dim textstyleWrap As Boolean
        Dim textstyleChars As Integer
        Dim ATextstyle As AcadTextStyle
        Dim fontFile As String
        Dim TextAlignM5 As AcAlignment
        Dim textstylestyle As String
        Dim textstylejust As String
        Dim ActiveLayer As AcadLayer
        Dim array1 As List(Of String)

        'look for WeldTableTextStyle style
        nStyle = dataus.GetSettings("AlignmentDB", "WeldTable", "WeldTableTextStyle", -1, "<DEFAULT>", "<NA>")

        ' With viewport scaling off, everything is drawn at settings size. Because SF is ByRef,
        ' the caller's variable also becomes 1.
        If bViewportScale = False Then SF = 1

        If nStyle > 0 Then
            TextstyleDefaults = GetTextStyle(nStyle)
        End If

        'Find the color, layer, etc. information for the TextStyle
        mTextStyle = ThisDrawing.GetVariable("textstyle")
        ' Copies the saved style's properties, adds a text style of that name with the saved font
        ' file, and makes it the drawing's active style. The data text below never sets StyleName,
        ' so AddText gives it the active style set here or in the Else branch.
        If Not IsNothing(TextstyleDefaults) Then

            textstyleName = TextstyleDefaults.Name
            textstylelayer = TextstyleDefaults.Layer
            textstylecolor = TextstyleDefaults.Color
            textstylewidth = TextstyleDefaults.Width
            textstyleangle = TextstyleDefaults.Angle
            ' Height is stored in the style record in a form that needs CDbl. It is later
            ' multiplied by SF for every text.
            textstyleheight = CDbl(TextstyleDefaults.Height)
            textstylefontfile = TextstyleDefaults.Font
            textstylejust = TextstyleDefaults.Just
            textstyleoffset = TextstyleDefaults.Offset
            textstyleChars = TextstyleDefaults.Chars
            textstyleWrap = TextstyleDefaults.Wrap
            textstylestyle = TextstyleDefaults.Style
            ' An empty Style value falls back to "desc".
            If textstylestyle = "" Then textstylestyle = "desc"
            ATextstyle = ThisDrawing.TextStyles.Add(textstyleName)
            fontFile = textstylefontfile
            ATextstyle.fontFile = fontFile
            ThisDrawing.ActiveTextStyle = ATextstyle
        Else
            ' Whichever branch runs, this value is replaced by the GetAcadTextAlignment call after
            ' the If.
            TextAlignM5 = AcAlignment.acAlignmentLeft
            textstyleName = "WELDTABLETEXT"
            ActiveTextstyle = ThisDrawing.TextStyles.Add(textstyleName)
            'If the font file does not conatin a '.' then assume file is a SHX file
            'Add .shx to the end of the font file name so that it will be able to be found
            If InStr(1, textstylefontfile, ".", CompareMethod.Text) = 0 Then
                textstylefontfile = textstylefontfile & ".shx"
            End If
            'make the font file lower case.  This solves problem with AutoCad having problems with some
            'file names that are upper case.
            textstylefontfile = StrConv(textstylefontfile, VbStrConv.Lowercase)
            ActiveTextstyle.fontFile = textstylefontfile
            ThisDrawing.ActiveTextStyle = ActiveTextstyle
        End If

        ' Turns the style's justification text into an AutoCAD alignment, passing left as the
        ' fallback argument.
        TextAlignM5 = GetAcadTextAlignment(textstylejust, AcAlignment.acAlignmentLeft)

        'Check to see if layer exists and set layer properties
        ActiveLayer = ThisDrawing.Layers.Add(Trim(textstylelayer))
        ' Colors the text layer from the style. All title and data text goes on this layer, while
        ' cell lines go on WeldLayer.
        SetTextStyleColor(ActiveLayer, textstylecolor)

        XTotal = 0
        YTotal = 0

        ' This unscaled value is overwritten further down by the scaled height and its fallback,
        ' before any row uses TBHT.
        TBHT = ActiveBorder.BdrWeldTableHT

        TBL(0) = 1001
        TBLD(0) = "AD_SHT032404WELDTABLE"
        TBL(1) = 1000
        TBLD(1) = DwgDB
        TBL(2) = 1000
        TBLD(2) = alignID
        TBL(3) = 1000
        ' The sheet index is the last XData value, so tables drawn for different sheets carry
        ' different tags even though their application name is the same.
        TBLD(3) = i
        '''''Keep track of how many rows per column we have
        numRows = 1

        Dim ymin As Double = SF 'default to one inch

        ' Project unit codes 1 and 4 are handled together. The same pair selects the 0.1
        ' table-height fallback below instead of 0.3.
        If ProjUnits = 1 Or ProjUnits = 4 Then
            US.ChangeDefaults(TORRAVIO_DataTypes.ProjectUnitType.Metric)
        End If

        ' Rebinds ThisDrawing to the COM document of the editor's active document. All lines and
        ' text below are added to that document's paper space.
        ThisDrawing = CType(Autodesk.AutoCAD.ApplicationServices.DocumentExtension.GetAcadDocument(Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument), AcadDocument)

        aTIsd = ThisDrawing.GetVariable("textstyle")

        '*************************************************************************
        'Get Settings
        '*************************************************************************
        workpath = US.GetSettings("AlignmentDB", "WeldBand", "SCTable", "SC_WELD", "<DEFAULT>", "<NA>")
        ' Row height comes from the MatTable1 section, so this table shares its row height with
        ' that table (default 0.125). Every vertical step below is RowHT * SF, and text centers
        ' sit half a row below each row's top edge.
        RowHT = US.GetSettings("AlignmentDB", "MatTable1", "RowHT", "0.125", "<DEFAULT>", "<NA>") 'define the height of each row
        ' Read as text and converted to Short on assignment. The default of 3 draws the WELD,
        ' JOINT and HEAT columns only.
        numcols = US.GetSettings("AlignmentDB", "WeldTable", "WeldTableNumCols", "3", "<DEFAULT>", "<NA>")
        WeldLayer = US.GetSettings("AlignmentDB", "WeldTable", "WeldTableLayer", "WELDTABLE", "<DEFAULT>", "<NA>")
        ' Titles also work as field names: a column is filled from the Weldfields entry whose name
        ' equals its title. Renaming a title therefore changes which data field fills that column.
        ' Title5 and Title6 default to empty.
        Title1 = US.GetSettings("AlignmentDB", "WeldTable", "Title1", "WELD", "<DEFAULT>", "<NA>") 'define the titles in columns
        Title2 = US.GetSettings("AlignmentDB", "WeldTable", "Title2", "JOINT", "<DEFAULT>", "<NA>")
        Title3 = US.GetSettings("AlignmentDB", "WeldTable", "Title3", "HEAT", "<DEFAULT>", "<NA>")
        Title4 = US.GetSettings("AlignmentDB", "WeldTable", "Title4", "XRAY", "<DEFAULT>", "<NA>")
        Title5 = US.GetSettings("AlignmentDB", "WeldTable", "Title5", "", "<DEFAULT>", "<NA>")
        Title6 = US.GetSettings("AlignmentDB", "WeldTable", "Title6", "", "<DEFAULT>", "<NA>")
        ' Unscaled column widths, defaulting to 0.5, 2.0, 0.5, 0.5, 0.5 and 0.5. Running sums of
        ' these give each column's right edge, and half a width gives the cell center.
        ColWeld1 = US.GetSettings("AlignmentDB", "WeldTable", "ColWidth1", "0.50", "<DEFAULT>", "<NA>") 'define the width of each column
        ColWeld2 = US.GetSettings("AlignmentDB", "WeldTable", "ColWidth2", "2.0", "<DEFAULT>", "<NA>")
        ColWeld3 = US.GetSettings("AlignmentDB", "WeldTable", "ColWidth3", "0.50", "<DEFAULT>", "<NA>")
        ColWeld4 = US.GetSettings("AlignmentDB", "WeldTable", "ColWidth4", "0.50", "<DEFAULT>", "<NA>")
        ColWeld5 = US.GetSettings("AlignmentDB", "WeldTable", "ColWidth5", "0.50", "<DEFAULT>", "<NA>")
        ColWeld6 = US.GetSettings("AlignmentDB", "WeldTable", "ColWidth6", "0.50", "<DEFAULT>", "<NA>")
        ' Titles and Lines both default to False, so by default only the data text is drawn, with
        ' no header row and no cell lines.
        Titles = US.GetSettings("AlignmentDB", "WeldTable", "Titles", False, "<DEFAULT>", "<NA>")
        lines = US.GetSettings("AlignmentDB", "WeldTable", "Lines", False, "<DEFAULT>", "<NA>")

        'Direction, true if users do not want any direction-*********************
        aligndir = US.GetSettings("AlignmentDB", "SheetExtract", "Direction", True, "<DEFAULT>", "<NA>")
        '*************************************************************************

        'Set our active layer to the weld table layer
        WeldLayerObj = ThisDrawing.Layers.Add(Trim(WeldLayer))

        staprec = US.GetSettings("AlignmentDB", "SheetExtract", "StaPrec", "0", "<DEFAULT>", "<NA>")
        Qtyprec = US.GetSettings("AlignmentDB", "MatTable1", "QtyPrec", 0, "<DEFAULT>", "<NA>")
        ' Chooses a number format with Qtyprec decimal places for values 1 to 6. Any other value,
        ' including 0, negative numbers or 7 and above, gives the whole-number pattern "##0". For
        ' example, 3 gives "##0.000", which shows 2.5 as 2.500.
        If Qtyprec = 1 Then
            prec = "##0.0"
        ElseIf Qtyprec = 2 Then
            prec = "##0.00"
        ElseIf Qtyprec = 3 Then
            prec = "##0.000"
        ElseIf Qtyprec = 4 Then
            prec = "##0.0000"
        ElseIf Qtyprec = 5 Then
            prec = "##0.00000"
        ElseIf Qtyprec = 6 Then
            prec = "##0.000000"
        Else
            prec = "##0"
        End If

        'Set the height of the weld table
        TBHT = ActiveBorder.BdrWeldTableHT * SF
        ' A border table height of zero falls back to a fixed height scaled by SF. With SF 2 that
        ' is 0.2 for unit codes 1 and 4, and 0.6 for all others.
        If ProjUnits = 1 Or ProjUnits = 4 Then
            If TBHT = 0 Then TBHT = 0.1 * SF
        Else
            If TBHT = 0 Then TBHT = 0.3 * SF

        End If

        TextAlignM2 = GetAcadTextAlignment(JustL1, AcAlignment.acAlignmentBottomLeft)
        TextAlignM3 = GetAcadTextAlignment(JustL2, AcAlignment.acAlignmentBottomLeft)
        TextAlignM4 = GetAcadTextAlignment(JustL3, AcAlignment.acAlignmentBottomLeft)

        '***************************************************************************************
        'Set the corner points of the first row of the weld table
        '***************************************************************************************
        XTotal = ActiveBorder.BdrWeldTableXDis
        array1 = New List(Of String)
        ' p holds three zero coordinates, so the first block's top-left corner ends up XDis*SF to
        ' the right of the origin and YDis*SF above it.
        p0 = TORRAVIO_Acad_Utilities.PolarPoint(p, 0, ActiveBorder.BdrWeldTableXDis * SF)
        p0 = TORRAVIO_Acad_Utilities.PolarPoint(p0, TORRAVIO_Cmath.D2R(90), ActiveBorder.BdrWeldTableYDis * SF)

        ' Top-edge column boundaries. With the default widths and SF 1, p1 to p6 lie 0.5, 2.5,
        ' 3.0, 3.5, 4.0 and 4.5 to the right of p0.
        p1 = TORRAVIO_Acad_Utilities.PolarPoint(p0, 0, ColWeld1 * SF)
        p2 = TORRAVIO_Acad_Utilities.PolarPoint(p0, 0, (ColWeld1 + ColWeld2) * SF)
        p3 = TORRAVIO_Acad_Utilities.PolarPoint(p0, 0, (ColWeld1 + ColWeld2 + ColWeld3) * SF)
        p4 = TORRAVIO_Acad_Utilities.PolarPoint(p0, 0, (ColWeld1 + ColWeld2 + ColWeld3 + ColWeld4) * SF)
        p5 = TORRAVIO_Acad_Utilities.PolarPoint(p0, 0, (ColWeld1 + ColWeld2 + ColWeld3 + ColWeld4 + ColWeld5) * SF)
        p6 = TORRAVIO_Acad_Utilities.PolarPoint(p0, 0, (ColWeld1 + ColWeld2 + ColWeld3 + ColWeld4 + ColWeld5 + ColWeld6) * SF)

        ' w0 is one scaled row height below p0. w1 to w5 share the x positions of p1 to p5, so
        ' each pair p(k)–w(k) is the right side of column k.
        w0 = TORRAVIO_Acad_Utilities.PolarPoint(p0, TORRAVIO_Cmath.D2R(270), RowHT * SF)
        w1 = TORRAVIO_Acad_Utilities.PolarPoint(w0, 0, ColWeld1 * SF)
        w2 = TORRAVIO_Acad_Utilities.PolarPoint(w0, 0, (ColWeld1 + ColWeld2) * SF)
        w3 = TORRAVIO_Acad_Utilities.PolarPoint(w0, 0, (ColWeld1 + ColWeld2 + ColWeld3) * SF)
        w4 = TORRAVIO_Acad_Utilities.PolarPoint(w0, 0, (ColWeld1 + ColWeld2 + ColWeld3 + ColWeld4) * SF)
        w5 = TORRAVIO_Acad_Utilities.PolarPoint(w0, 0, (ColWeld1 + ColWeld2 + ColWeld3 + ColWeld4 + ColWeld5) * SF)
        ' w6 tracks the right edge of the last used column, so for numcols 3 it sits at w3. Lines
        ' to w6 are drawn only when numcols is above 5.
        If numcols = 3 Then
            w6 = TORRAVIO_Acad_Utilities.PolarPoint(w0, 0, (ColWeld1 + ColWeld2 + ColWeld3) * SF)
        ElseIf numcols = 4 Then
            w6 = TORRAVIO_Acad_Utilities.PolarPoint(w0, 0, (ColWeld1 + ColWeld2 + ColWeld3 + ColWeld4) * SF)
        ElseIf numcols = 5 Then
            w6 = TORRAVIO_Acad_Utilities.PolarPoint(w0, 0, (ColWeld1 + ColWeld2 + ColWeld3 + ColWeld4 + ColWeld5) * SF)
        ElseIf numcols = 6 Then
            w6 = TORRAVIO_Acad_Utilities.PolarPoint(w0, 0, (ColWeld1 + ColWeld2 + ColWeld3 + ColWeld4 + ColWeld5 + ColWeld6) * SF)
        End If

        'Text points in the middle of each cell
        X1 = TORRAVIO_Acad_Utilities.PolarPoint(p0, 0, ColWeld1 * 0.5 * SF)
        ' Each X point is a cell center: half the column width right of the column's left edge,
        ' then half a row down. With default widths, RowHT 0.125 and SF 1, X2 is 1.5 right of p0
        ' and 0.0625 below it.
        X1 = TORRAVIO_Acad_Utilities.PolarPoint(X1, TORRAVIO_Cmath.D2R(270), RowHT * 0.5 * SF)
        X2 = TORRAVIO_Acad_Utilities.PolarPoint(p0, 0, (ColWeld1 + ColWeld2 * 0.5) * SF)
        X2 = TORRAVIO_Acad_Utilities.PolarPoint(X2, TORRAVIO_Cmath.D2R(270), RowHT * 0.5 * SF)
        X3 = TORRAVIO_Acad_Utilities.PolarPoint(p0, 0, (ColWeld1 + ColWeld2 + ColWeld3 * 0.5) * SF)
        X3 = TORRAVIO_Acad_Utilities.PolarPoint(X3, TORRAVIO_Cmath.D2R(270), RowHT * 0.5 * SF)
        X4 = TORRAVIO_Acad_Utilities.PolarPoint(p0, 0, (ColWeld1 + ColWeld2 + ColWeld3 + ColWeld4 * 0.5) * SF)
        X4 = TORRAVIO_Acad_Utilities.PolarPoint(X4, TORRAVIO_Cmath.D2R(270), RowHT * 0.5 * SF)
        X5 = TORRAVIO_Acad_Utilities.PolarPoint(p0, 0, (ColWeld1 + ColWeld2 + ColWeld3 + ColWeld4 + ColWeld5 * 0.5) * SF)
        X5 = TORRAVIO_Acad_Utilities.PolarPoint(X5, TORRAVIO_Cmath.D2R(270), RowHT * 0.5 * SF)
        X6 = TORRAVIO_Acad_Utilities.PolarPoint(p0, 0, (ColWeld1 + ColWeld2 + ColWeld3 + ColWeld4 + ColWeld5 + ColWeld6 * 0.5) * SF)
        X6 = TORRAVIO_Acad_Utilities.PolarPoint(X6, TORRAVIO_Cmath.D2R(270), RowHT * 0.5 * SF)

        If Titles = True Then
            ' For column k this draws the top edge, bottom edge and right side, plus the left side
            ' for the first column only. Neighbouring columns therefore share a single vertical
            ' line.
            If lines = True Then
                If numcols > 0 Then
                    aLine = ThisDrawing.PaperSpace.AddLine(p0, p1)
                    aLine.Layer = Trim(WeldLayer)
                    aLine.SetXData(TBL, TBLD)
                    aLine.Update()
                    aLine = Nothing

                    aLine = ThisDrawing.PaperSpace.AddLine(w0, w1)
                    aLine.Layer = Trim(WeldLayer)
                    aLine.SetXData(TBL, TBLD)
                    aLine.Update()
                    aLine = Nothing

                    aLine = ThisDrawing.PaperSpace.AddLine(p0, w0)
                    aLine.Layer = Trim(WeldLayer)
                    aLine.SetXData(TBL, TBLD)
                    aLine.Update()
                    aLine = Nothing

                    aLine = ThisDrawing.PaperSpace.AddLine(p1, w1)
                    aLine.Layer = Trim(WeldLayer)
                    aLine.SetXData(TBL, TBLD)
                    aLine.Update()
                    aLine = Nothing
                End If
                If numcols > 1 Then
                    aLine = ThisDrawing.PaperSpace.AddLine(p1, p2)
                    aLine.Layer = Trim(WeldLayer)
                    aLine.SetXData(TBL, TBLD)
                    aLine.Update()
                    aLine = Nothing

                    aLine = ThisDrawing.PaperSpace.AddLine(w1, w2)
                    aLine.Layer = Trim(WeldLayer)
                    aLine.SetXData(TBL, TBLD)
                    aLine.Update()
                    aLine = Nothing

                    aLine = ThisDrawing.PaperSpace.AddLine(p2, w2)
                    aLine.Layer = Trim(WeldLayer)
                    aLine.SetXData(TBL, TBLD)
                    aLine.Update()
                    aLine = Nothing
                End If
                If numcols > 2 Then
                    aLine = ThisDrawing.PaperSpace.AddLine(p2, p3)
                    aLine.Layer = Trim(WeldLayer)
                    aLine.SetXData(TBL, TBLD)
                    aLine.Update()
                    aLine = Nothing

                    aLine = ThisDrawing.PaperSpace.AddLine(w2, w3)
                    aLine.Layer = Trim(WeldLayer)
                    aLine.SetXData(TBL, TBLD)
                    aLine.Update()
                    aLine = Nothing

                    aLine = ThisDrawing.PaperSpace.AddLine(p3, w3)
                    aLine.Layer = Trim(WeldLayer)
                    aLine.SetXData(TBL, TBLD)
                    aLine.Update()
                    aLine = Nothing
                End If
                If numcols > 3 Then
                    aLine = ThisDrawing.PaperSpace.AddLine(p3, p4)
                    aLine.Layer = Trim(WeldLayer)
                    aLine.SetXData(TBL, TBLD)
                    aLine.Update()
                    aLine = Nothing

                    aLine = ThisDrawing.PaperSpace.AddLine(w3, w4)
                    aLine.Layer = Trim(WeldLayer)
                    aLine.SetXData(TBL, TBLD)
                    aLine.Update()
                    aLine = Nothing

                    aLine = ThisDrawing.PaperSpace.AddLine(p4, w4)
                    aLine.Layer = Trim(WeldLayer)
                    aLine.SetXData(TBL, TBLD)
                    aLine.Update()
                    aLine = Nothing
                End If
                If numcols > 4 Then
                    aLine = ThisDrawing.PaperSpace.AddLine(p4, p5)
                    aLine.Layer = Trim(WeldLayer)
                    aLine.SetXData(TBL, TBLD)
                    aLine.Update()
                    aLine = Nothing

                    aLine = ThisDrawing.PaperSpace.AddLine(w4, w5)
                    aLine.Layer = Trim(WeldLayer)
                    aLine.SetXData(TBL, TBLD)
                    aLine.Update()
                    aLine = Nothing

                    aLine = ThisDrawing.PaperSpace.AddLine(p5, w5)
                    aLine.Layer = Trim(WeldLayer)
                    aLine.SetXData(TBL, TBLD)
                    aLine.Update()
                    aLine = Nothing
                End If
                If numcols > 5 Then
                    aLine = ThisDrawing.PaperSpace.AddLine(p5, p6)
                    aLine.Layer = Trim(WeldLayer)
                    aLine.SetXData(TBL, TBLD)
                    aLine.Update()
                    aLine = Nothing

                    aLine = ThisDrawing.PaperSpace.AddLine(w5, w6)
                    aLine.Layer = Trim(WeldLayer)
                    aLine.SetXData(TBL, TBLD)
                    aLine.Update()
                    aLine = Nothing

                    aLine = ThisDrawing.PaperSpace.AddLine(p6, w6)
                    aLine.Layer = Trim(WeldLayer)
                    aLine.SetXData(TBL, TBLD)
                    aLine.Update()
                    aLine = Nothing
                End If
            End If

            '*******************************************************************************
            'Put Title Information in each column
            '*******************************************************************************
            If numcols > 0 Then
                ' Titles use middle-center alignment. In AutoCAD that alignment places text by
                ' TextAlignmentPoint rather than the insertion point, so X1 is passed to both.
                ' ScaleFactor applies the style's width factor.
                aText = ThisDrawing.PaperSpace.AddText(Title1, X1, textstyleheight * SF)
                aText.Alignment = AcAlignment.acAlignmentMiddleCenter
                aText.TextAlignmentPoint = X1
                aText.ScaleFactor = textstylewidth
                aText.Rotation = 0
                aText.Layer = Trim(textstylelayer)
                ' Title text sets StyleName explicitly, unlike the data text, which takes the
                ' drawing's active style.
                aText.StyleName = textstyleName
                aText.ObliqueAngle = TORRAVIO_Cmath.D2R(TextstyleDefaults.Oblique)
                aText.SetXData(TBL, TBLD)
                aText.Update()
                aText = Nothing
            End If
            If numcols > 1 Then
                aText = ThisDrawing.PaperSpace.AddText(Title2, X2, textstyleheight * SF)
                aText.Alignment = AcAlignment.acAlignmentMiddleCenter
                aText.TextAlignmentPoint = X2
                aText.ScaleFactor = textstylewidth
                aText.Rotation = 0
                aText.Layer = Trim(textstylelayer)
                aText.StyleName = textstyleName
                aText.ObliqueAngle = TORRAVIO_Cmath.D2R(TextstyleDefaults.Oblique)
                aText.SetXData(TBL, TBLD)
                aText.Update()
                aText = Nothing
            End If
            If numcols > 2 Then
                aText = ThisDrawing.PaperSpace.AddText(Title3, X3, textstyleheight * SF)
                aText.Alignment = AcAlignment.acAlignmentMiddleCenter
                aText.TextAlignmentPoint = X3
                aText.ScaleFactor = textstylewidth
                aText.Rotation = 0
                aText.Layer = Trim(textstylelayer)
                aText.StyleName = textstyleName
                aText.ObliqueAngle = TORRAVIO_Cmath.D2R(TextstyleDefaults.Oblique)
                aText.SetXData(TBL, TBLD)
                aText.Update()
                aText = Nothing
            End If
            If numcols > 3 Then
                aText = ThisDrawing.PaperSpace.AddText(Title4, X4, textstyleheight * SF)
                aText.Alignment = AcAlignment.acAlignmentMiddleCenter
                aText.TextAlignmentPoint = X4
                aText.ScaleFactor = textstylewidth
                aText.Rotation = 0
                aText.Layer = Trim(textstylelayer)
                aText.StyleName = textstyleName
                aText.ObliqueAngle = TORRAVIO_Cmath.D2R(TextstyleDefaults.Oblique)
                aText.SetXData(TBL, TBLD)
                aText.Update()
                aText = Nothing
            End If
            If numcols > 4 Then
                aText = ThisDrawing.PaperSpace.AddText(Title5, X5, textstyleheight * SF)
                aText.Alignment = AcAlignment.acAlignmentMiddleCenter
                aText.TextAlignmentPoint = X5
                aText.ScaleFactor = textstylewidth
                aText.Rotation = 0
                aText.Layer = Trim(textstylelayer)
                aText.StyleName = textstyleName
                aText.ObliqueAngle = TORRAVIO_Cmath.D2R(TextstyleDefaults.Oblique)
                aText.SetXData(TBL, TBLD)
                aText.Update()
                aText = Nothing
            End If
            If numcols > 5 Then
                aText = ThisDrawing.PaperSpace.AddText(Title6, X6, textstyleheight * SF)
                aText.Alignment = AcAlignment.acAlignmentMiddleCenter
                aText.TextAlignmentPoint = X6
                aText.ScaleFactor = textstylewidth
                aText.Rotation = 0
                aText.Layer = Trim(textstylelayer)
                aText.StyleName = textstyleName
                aText.ObliqueAngle = TORRAVIO_Cmath.D2R(TextstyleDefaults.Oblique)
                aText.SetXData(TBL, TBLD)
                aText.Update()
                aText = Nothing
            End If

            'Move everything down one row below the titles
            X1 = TORRAVIO_Acad_Utilities.PolarPoint(X1, TORRAVIO_Cmath.D2R(270), RowHT * SF)
            X2 = TORRAVIO_Acad_Utilities.PolarPoint(X2, TORRAVIO_Cmath.D2R(270), RowHT * SF)
            X3 = TORRAVIO_Acad_Utilities.PolarPoint(X3, TORRAVIO_Cmath.D2R(270), RowHT * SF)
            X4 = TORRAVIO_Acad_Utilities.PolarPoint(X4, TORRAVIO_Cmath.D2R(270), RowHT * SF)
            X5 = TORRAVIO_Acad_Utilities.PolarPoint(X5, TORRAVIO_Cmath.D2R(270), RowHT * SF)
            X6 = TORRAVIO_Acad_Utilities.PolarPoint(X6, TORRAVIO_Cmath.D2R(270), RowHT * SF)
            YTotal += RowHT * SF

            p0 = TORRAVIO_Acad_Utilities.PolarPoint(p0, TORRAVIO_Cmath.D2R(270), RowHT * SF)
            p1 = TORRAVIO_Acad_Utilities.PolarPoint(p1, TORRAVIO_Cmath.D2R(270), RowHT * SF)
            p2 = TORRAVIO_Acad_Utilities.PolarPoint(p2, TORRAVIO_Cmath.D2R(270), RowHT * SF)
            p3 = TORRAVIO_Acad_Utilities.PolarPoint(p3, TORRAVIO_Cmath.D2R(270), RowHT * SF)
            p4 = TORRAVIO_Acad_Utilities.PolarPoint(p4, TORRAVIO_Cmath.D2R(270), RowHT * SF)
            p5 = TORRAVIO_Acad_Utilities.PolarPoint(p5, TORRAVIO_Cmath.D2R(270), RowHT * SF)
            p6 = TORRAVIO_Acad_Utilities.PolarPoint(p6, TORRAVIO_Cmath.D2R(270), RowHT * SF)

            ' The bottom corners are rebuilt from the shifted p0 rather than shifted themselves.
            ' w6 again follows numcols.
            w0 = TORRAVIO_Acad_Utilities.PolarPoint(p0, TORRAVIO_Cmath.D2R(270), RowHT * SF)
            w1 = TORRAVIO_Acad_Utilities.PolarPoint(w0, 0, ColWeld1 * SF)
            w2 = TORRAVIO_Acad_Utilities.PolarPoint(w0, 0, (ColWeld1 + ColWeld2) * SF)
            w3 = TORRAVIO_Acad_Utilities.PolarPoint(w0, 0, (ColWeld1 + ColWeld2 + ColWeld3) * SF)
            w4 = TORRAVIO_Acad_Utilities.PolarPoint(w0, 0, (ColWeld1 + ColWeld2 + ColWeld3 + ColWeld4) * SF)
            w5 = TORRAVIO_Acad_Utilities.PolarPoint(w0, 0, (ColWeld1 + ColWeld2 + ColWeld3 + ColWeld4 + ColWeld5) * SF)
            If numcols = 3 Then
                w6 = TORRAVIO_Acad_Utilities.PolarPoint(w0, 0, (ColWeld1 + ColWeld2 + ColWeld3) * SF)
            ElseIf numcols = 4 Then
                w6 = TORRAVIO_Acad_Utilities.PolarPoint(w0, 0, (ColWeld1 + ColWeld2 + ColWeld3 + ColWeld4) * SF)
            ElseIf numcols = 5 Then
                w6 = TORRAVIO_Acad_Utilities.PolarPoint(w0, 0, (ColWeld1 + ColWeld2 + ColWeld3 + ColWeld4 + ColWeld5) * SF)
            ElseIf numcols = 6 Then
                w6 = TORRAVIO_Acad_Utilities.PolarPoint(w0, 0, (ColWeld1 + ColWeld2 + ColWeld3 + ColWeld4 + ColWeld5 + ColWeld6) * SF)
            End If
        End If

        '**********************************************************************************************************************
        'Read the weld table data for this sheet
        '**********************************************************************************************************************
        NumWeldRows = glbu1.readWeldTableData(workpath, shtrow("Beg_sta"), shtrow("End_sta"), shtrow("Beg_staEQ"), shtrow("End_staEQ"))
        NumWTEq1 = UBound(WeldEqStasLst)

        ' NumWeldRows is the row count returned by readWeldTableData for the sheet's station
        ' range. jj walks weld rows from 1, so a count of 0 or less draws nothing after the title
        ' row.
        For jj = 1 To NumWeldRows
            ' Handles pending window messages between rows, which keeps the host application
            ' responsive while a long table is drawn.
            Application.DoEvents()

            '********************************************************
            'This will print the Welding Information as we know it
            'from the above sub
            '*********************************************************
            WeldField = ""
            If numcols > 0 Then
                ' This loop runs once, with row equal to 0.
                For row As Integer = 0 To 0
                    ' Example: if Weldfields is WELD, JOINT, HEAT and the titles are the defaults,
                    ' fld 1 matches Title2, so WeldTblData(1, jj) is written at X2. A field whose
                    ' name matches two titles fills both cells.
                    For fld As Integer = 0 To Weldfields.Count - 1

                        ' WeldTblData is indexed by field first and weld row second, with rows
                        ' running from 1 to NumWeldRows. Each column is matched only when numcols
                        ' reaches it; columns 4 to 6 also need a title that is not empty. A title
                        ' that matches no field leaves its cell blank.
                        If Title1 = Weldfields(fld) Then
                            WeldField = WeldTblData(fld, jj)
                            ' Data text keeps the active style set at the top of the method, with
                            ' the same height, width factor and middle-center placement as the
                            ' titles.
                            aText = ThisDrawing.PaperSpace.AddText(WeldField, X1, textstyleheight * SF)
                            aText.Alignment = AcAlignment.acAlignmentMiddleCenter
                            aText.TextAlignmentPoint = X1
                            aText.ScaleFactor = textstylewidth
                            aText.Rotation = 0
                            aText.Layer = Trim(textstylelayer)
                            aText.ObliqueAngle = TORRAVIO_Cmath.D2R(TextstyleDefaults.Oblique)
                            aText.SetXData(TBL, TBLD)
                            aText.Update()
                            aText = Nothing
                        End If
                        If numcols > 1 And Title2 = Weldfields(fld) Then
                            WeldField = WeldTblData(fld, jj)
                            aText = ThisDrawing.PaperSpace.AddText(WeldField, X2, textstyleheight * SF)
                            aText.Alignment = AcAlignment.acAlignmentMiddleCenter
                            aText.TextAlignmentPoint = X2
                            aText.ScaleFactor = textstylewidth
                            aText.Rotation = 0
                            aText.Layer = Trim(textstylelayer)
                            aText.ObliqueAngle = TORRAVIO_Cmath.D2R(TextstyleDefaults.Oblique)
                            aText.SetXData(TBL, TBLD)
                            aText.Update()
                            aText = Nothing
                        End If
                        If numcols > 2 And Title3 = Weldfields(fld) Then
                            WeldField = WeldTblData(fld, jj)
                            aText = ThisDrawing.PaperSpace.AddText(WeldField, X3, textstyleheight * SF)
                            aText.Alignment = AcAlignment.acAlignmentMiddleCenter
                            aText.TextAlignmentPoint = X3
                            aText.ScaleFactor = textstylewidth
                            aText.Rotation = 0
                            aText.Layer = Trim(textstylelayer)
                            aText.ObliqueAngle = TORRAVIO_Cmath.D2R(TextstyleDefaults.Oblique)
                            aText.SetXData(TBL, TBLD)
                            aText.Update()
                            aText = Nothing
                        End If
                        If numcols > 3 And Title4 <> "" Then
                            If Title4 = Weldfields(fld) Then
                                WeldField = WeldTblData(fld, jj)
                                aText = ThisDrawing.PaperSpace.AddText(WeldField, X4, textstyleheight * SF)
                                aText.Alignment = AcAlignment.acAlignmentMiddleCenter
                                aText.TextAlignmentPoint = X4
                                aText.ScaleFactor = textstylewidth
                                aText.Rotation = 0
                                aText.Layer = Trim(textstylelayer)
                                aText.ObliqueAngle = TORRAVIO_Cmath.D2R(TextstyleDefaults.Oblique)
                                aText.SetXData(TBL, TBLD)
                                aText.Update()
                                aText = Nothing
                            End If
                        End If
                        ' The empty-title guard matters here because Title5 and Title6 default to
                        ' empty. Without it, a field whose name is empty would be written into
                        ' these columns.
                        If numcols > 4 And Title5 <> "" Then
                            If Title5 = Weldfields(fld) Then
                                WeldField = WeldTblData(fld, jj)
                                aText = ThisDrawing.PaperSpace.AddText(WeldField, X5, textstyleheight * SF)
                                aText.Alignment = AcAlignment.acAlignmentMiddleCenter
                                aText.TextAlignmentPoint = X5
                                aText.ScaleFactor = textstylewidth
                                aText.Rotation = 0
                                aText.Layer = Trim(textstylelayer)
                                aText.ObliqueAngle = TORRAVIO_Cmath.D2R(TextstyleDefaults.Oblique)
                                aText.SetXData(TBL, TBLD)
                                aText.Update()
                                aText = Nothing
                            End If
                        End If
                        If numcols > 5 And Title6 <> "" Then
                            If Title6 = Weldfields(fld) Then
                                WeldField = WeldTblData(fld, jj)
                                aText = ThisDrawing.PaperSpace.AddText(WeldField, X6, textstyleheight * SF)
                                aText.Alignment = AcAlignment.acAlignmentMiddleCenter
                                aText.TextAlignmentPoint = X6
                                aText.ScaleFactor = textstylewidth
                                aText.Rotation = 0
                                aText.Layer = Trim(textstylelayer)
                                aText.ObliqueAngle = TORRAVIO_Cmath.D2R(TextstyleDefaults.Oblique)
                                aText.SetXData(TBL, TBLD)
                                aText.Update()
                                aText = Nothing
                            End If
                        End If
                    Next fld
                Next row
            End If

            '*******************************************************************************
            'Draw the cell lines for this row
            '*******************************************************************************
            If lines = True Then
                ' RowsTB7 adds extra row heights below this row. The bottom corners w0, w1, w2 and
                ' w6 move before the lines are drawn, and the top corners move after them. At 0 or
                ' less, every row is exactly one RowHT tall.
                If RowsTB7 >= 1 Then
                    w0 = TORRAVIO_Acad_Utilities.PolarPoint(w0, TORRAVIO_Cmath.D2R(270), RowHT * RowsTB7 * SF)
                    w1 = TORRAVIO_Acad_Utilities.PolarPoint(w1, TORRAVIO_Cmath.D2R(270), RowHT * RowsTB7 * SF)
                    w2 = TORRAVIO_Acad_Utilities.PolarPoint(w2, TORRAVIO_Cmath.D2R(270), RowHT * RowsTB7 * SF)
                    w6 = TORRAVIO_Acad_Utilities.PolarPoint(w6, TORRAVIO_Cmath.D2R(270), RowHT * RowsTB7 * SF)
                End If
                ' Same line pattern as the title row. Each row's top edge lies on the previous
                ' row's bottom edge, so those lines overlap.
                If numcols > 0 Then
                    aLine = ThisDrawing.PaperSpace.AddLine(p0, p1)
                    aLine.Layer = Trim(WeldLayer)
                    aLine.SetXData(TBL, TBLD)
                    aLine.Update()
                    aLine = Nothing

                    aLine = ThisDrawing.PaperSpace.AddLine(w0, w1)
                    aLine.Layer = Trim(WeldLayer)
                    aLine.SetXData(TBL, TBLD)
                    aLine.Update()
                    aLine = Nothing

                    aLine = ThisDrawing.PaperSpace.AddLine(p0, w0)
                    aLine.Layer = Trim(WeldLayer)
                    aLine.SetXData(TBL, TBLD)
                    aLine.Update()
                    aLine = Nothing

                    aLine = ThisDrawing.PaperSpace.AddLine(p1, w1)
                    aLine.Layer = Trim(WeldLayer)
                    aLine.SetXData(TBL, TBLD)
                    aLine.Update()
                    aLine = Nothing
                End If
                If numcols > 1 Then
                    aLine = ThisDrawing.PaperSpace.AddLine(p1, p2)
                    aLine.Layer = Trim(WeldLayer)
                    aLine.SetXData(TBL, TBLD)
                    aLine.Update()
                    aLine = Nothing

                    aLine = ThisDrawing.PaperSpace.AddLine(w1, w2)
                    aLine.Layer = Trim(WeldLayer)
                    aLine.SetXData(TBL, TBLD)
                    aLine.Update()
                    aLine = Nothing

                    aLine = ThisDrawing.PaperSpace.AddLine(p2, w2)
                    aLine.Layer = Trim(WeldLayer)
                    aLine.SetXData(TBL, TBLD)
                    aLine.Update()
                    aLine = Nothing
                End If
                If numcols > 2 Then
                    aLine = ThisDrawing.PaperSpace.AddLine(p2, p3)
                    aLine.Layer = Trim(WeldLayer)
                    aLine.SetXData(TBL, TBLD)
                    aLine.Update()
                    aLine = Nothing

                    aLine = ThisDrawing.PaperSpace.AddLine(w2, w3)
                    aLine.Layer = Trim(WeldLayer)
                    aLine.SetXData(TBL, TBLD)
                    aLine.Update()
                    aLine = Nothing

                    aLine = ThisDrawing.PaperSpace.AddLine(p3, w3)
                    aLine.Layer = Trim(WeldLayer)
                    aLine.SetXData(TBL, TBLD)
                    aLine.Update()
                    aLine = Nothing
                End If
                If numcols > 3 Then
                    aLine = ThisDrawing.PaperSpace.AddLine(p3, p4)
                    aLine.Layer = Trim(WeldLayer)
                    aLine.SetXData(TBL, TBLD)
                    aLine.Update()
                    aLine = Nothing

                    aLine = ThisDrawing.PaperSpace.AddLine(w3, w4)
                    aLine.Layer = Trim(WeldLayer)
                    aLine.SetXData(TBL, TBLD)
                    aLine.Update()
                    aLine = Nothing

                    aLine = ThisDrawing.PaperSpace.AddLine(p4, w4)
                    aLine.Layer = Trim(WeldLayer)
                    aLine.SetXData(TBL, TBLD)
                    aLine.Update()
                    aLine = Nothing
                End If
                If numcols > 4 Then
                    aLine = ThisDrawing.PaperSpace.AddLine(p4, p5)
                    aLine.Layer = Trim(WeldLayer)
                    aLine.SetXData(TBL, TBLD)
                    aLine.Update()
                    aLine = Nothing

                    aLine = ThisDrawing.PaperSpace.AddLine(w4, w5)
                    aLine.Layer = Trim(WeldLayer)
                    aLine.SetXData(TBL, TBLD)
                    aLine.Update()
                    aLine = Nothing

                    aLine = ThisDrawing.PaperSpace.AddLine(p5, w5)
                    aLine.Layer = Trim(WeldLayer)
                    aLine.SetXData(TBL, TBLD)
                    aLine.Update()
                    aLine = Nothing
                End If
                If numcols > 5 Then
                    aLine = ThisDrawing.PaperSpace.AddLine(p5, p6)
                    aLine.Layer = Trim(WeldLayer)
                    aLine.SetXData(TBL, TBLD)
                    aLine.Update()
                    aLine = Nothing

                    aLine = ThisDrawing.PaperSpace.AddLine(w5, w6)
                    aLine.Layer = Trim(WeldLayer)
                    aLine.SetXData(TBL, TBLD)
                    aLine.Update()
                    aLine = Nothing

                    aLine = ThisDrawing.PaperSpace.AddLine(p6, w6)
                    aLine.Layer = Trim(WeldLayer)
                    aLine.SetXData(TBL, TBLD)
                    aLine.Update()
                    aLine = Nothing
                End If
            End If

            ' Moves the top corners down by the same extra height after the lines are drawn, so
            ' the next row begins below the taller row.
            If RowsTB7 >= 1 Then
                p0 = TORRAVIO_Acad_Utilities.PolarPoint(p0, TORRAVIO_Cmath.D2R(270), RowHT * RowsTB7 * SF)
                p1 = TORRAVIO_Acad_Utilities.PolarPoint(p1, TORRAVIO_Cmath.D2R(270), RowHT * RowsTB7 * SF)
                p2 = TORRAVIO_Acad_Utilities.PolarPoint(p2, TORRAVIO_Cmath.D2R(270), RowHT * RowsTB7 * SF)
                p3 = TORRAVIO_Acad_Utilities.PolarPoint(p3, TORRAVIO_Cmath.D2R(270), RowHT * RowsTB7 * SF)
                p4 = TORRAVIO_Acad_Utilities.PolarPoint(p4, TORRAVIO_Cmath.D2R(270), RowHT * RowsTB7 * SF)
                p5 = TORRAVIO_Acad_Utilities.PolarPoint(p5, TORRAVIO_Cmath.D2R(270), RowHT * RowsTB7 * SF)
                p6 = TORRAVIO_Acad_Utilities.PolarPoint(p6, TORRAVIO_Cmath.D2R(270), RowHT * RowsTB7 * SF)
            End If

            ' Each data row adds one scaled row height to the block's used height.
            YTotal += RowHT * SF
            ' Example with RowHT 0.125, SF 1, TBHT 0.3 and titles on: the title row makes YTotal
            ' 0.125, row 1 makes it 0.25 and the next row follows, then row 2 makes it 0.375 and a
            ' new block starts. Without titles, a block holds three rows.
            If YTotal < TBHT Then
                'Move down to the next row
                X1 = TORRAVIO_Acad_Utilities.PolarPoint(X1, TORRAVIO_Cmath.D2R(270), RowHT * SF)
                X2 = TORRAVIO_Acad_Utilities.PolarPoint(X2, TORRAVIO_Cmath.D2R(270), RowHT * SF)
                X3 = TORRAVIO_Acad_Utilities.PolarPoint(X3, TORRAVIO_Cmath.D2R(270), RowHT * SF)
                X4 = TORRAVIO_Acad_Utilities.PolarPoint(X4, TORRAVIO_Cmath.D2R(270), RowHT * SF)
                X5 = TORRAVIO_Acad_Utilities.PolarPoint(X5, TORRAVIO_Cmath.D2R(270), RowHT * SF)
                X6 = TORRAVIO_Acad_Utilities.PolarPoint(X6, TORRAVIO_Cmath.D2R(270), RowHT * SF)

                p0 = TORRAVIO_Acad_Utilities.PolarPoint(p0, TORRAVIO_Cmath.D2R(270), RowHT * SF)
                p1 = TORRAVIO_Acad_Utilities.PolarPoint(p1, TORRAVIO_Cmath.D2R(270), RowHT * SF)
                p2 = TORRAVIO_Acad_Utilities.PolarPoint(p2, TORRAVIO_Cmath.D2R(270), RowHT * SF)
                p3 = TORRAVIO_Acad_Utilities.PolarPoint(p3, TORRAVIO_Cmath.D2R(270), RowHT * SF)
                p4 = TORRAVIO_Acad_Utilities.PolarPoint(p4, TORRAVIO_Cmath.D2R(270), RowHT * SF)
                p5 = TORRAVIO_Acad_Utilities.PolarPoint(p5, TORRAVIO_Cmath.D2R(270), RowHT * SF)
                p6 = TORRAVIO_Acad_Utilities.PolarPoint(p6, TORRAVIO_Cmath.D2R(270), RowHT * SF)

                ' Here w6 always uses all six widths, whatever numcols is. It is only drawn to
                ' when numcols is above 5, where this is the correct edge.
                w0 = TORRAVIO_Acad_Utilities.PolarPoint(p0, TORRAVIO_Cmath.D2R(270), RowHT * SF)
                w1 = TORRAVIO_Acad_Utilities.PolarPoint(w0, 0, ColWeld1 * SF)
                w2 = TORRAVIO_Acad_Utilities.PolarPoint(w0, 0, (ColWeld1 + ColWeld2) * SF)
                w3 = TORRAVIO_Acad_Utilities.PolarPoint(w0, 0, (ColWeld1 + ColWeld2 + ColWeld3) * SF)
                w4 = TORRAVIO_Acad_Utilities.PolarPoint(w0, 0, (ColWeld1 + ColWeld2 + ColWeld3 + ColWeld4) * SF)
                w5 = TORRAVIO_Acad_Utilities.PolarPoint(w0, 0, (ColWeld1 + ColWeld2 + ColWeld3 + ColWeld4 + ColWeld5) * SF)
                w6 = TORRAVIO_Acad_Utilities.PolarPoint(w0, 0, (ColWeld1 + ColWeld2 + ColWeld3 + ColWeld4 + ColWeld5 + ColWeld6) * SF)
            Else
                'The table is full, start a new set of columns beside it
                YTotal = 0
                ' A full block starts a new one to the right, offset by the widths of the used
                ' columns, and at least the first three. With XDis 1, widths 0.5, 2.0 and 0.5, and SF
                ' 1, the blocks start at x = 1, 4 and 7.
                Dim BlockW As Double = ColWeld1 + ColWeld2 + ColWeld3
                ' Only the used columns beyond the third widen the step. With the default widths,
                ' numcols 4 gives BlockW 3.5 and numcols 6 gives 4.5.
                If numcols > 3 Then BlockW += ColWeld4
                If numcols > 4 Then BlockW += ColWeld5
                If numcols > 5 Then BlockW += ColWeld6
                p0 = TORRAVIO_Acad_Utilities.PolarPoint(p, 0, (BlockW + XTotal) * SF)
                ' The new block starts again at the same top offset, and no title row is drawn in
                ' it. Because YTotal restarts at 0, a later block holds one more data row than the
                ' first when Titles is on: 3 rows instead of 2 in the earlier example.
                p0 = TORRAVIO_Acad_Utilities.PolarPoint(p0, TORRAVIO_Cmath.D2R(90), ActiveBorder.BdrWeldTableYDis * SF)

                p1 = TORRAVIO_Acad_Utilities.PolarPoint(p0, 0, ColWeld1 * SF)
                p2 = TORRAVIO_Acad_Utilities.PolarPoint(p0, 0, (ColWeld1 + ColWeld2) * SF)
                p3 = TORRAVIO_Acad_Utilities.PolarPoint(p0, 0, (ColWeld1 + ColWeld2 + ColWeld3) * SF)
                p4 = TORRAVIO_Acad_Utilities.PolarPoint(p0, 0, (ColWeld1 + ColWeld2 + ColWeld3 + ColWeld4) * SF)
                p5 = TORRAVIO_Acad_Utilities.PolarPoint(p0, 0, (ColWeld1 + ColWeld2 + ColWeld3 + ColWeld4 + ColWeld5) * SF)
                p6 = TORRAVIO_Acad_Utilities.PolarPoint(p0, 0, (ColWeld1 + ColWeld2 + ColWeld3 + ColWeld4 + ColWeld5 + ColWeld6) * SF)

                ' The bottom corners of the new block's first row use all six widths for w6, as in
                ' the per-row move.
                w0 = TORRAVIO_Acad_Utilities.PolarPoint(p0, TORRAVIO_Cmath.D2R(270), RowHT * SF)
                w1 = TORRAVIO_Acad_Utilities.PolarPoint(w0, 0, ColWeld1 * SF)
                w2 = TORRAVIO_Acad_Utilities.PolarPoint(w0, 0, (ColWeld1 + ColWeld2) * SF)
                w3 = TORRAVIO_Acad_Utilities.PolarPoint(w0, 0, (ColWeld1 + ColWeld2 + ColWeld3) * SF)
                w4 = TORRAVIO_Acad_Utilities.PolarPoint(w0, 0, (ColWeld1 + ColWeld2 + ColWeld3 + ColWeld4) * SF)
                w5 = TORRAVIO_Acad_Utilities.PolarPoint(w0, 0, (ColWeld1 + ColWeld2 + ColWeld3 + ColWeld4 + ColWeld5) * SF)
                w6 = TORRAVIO_Acad_Utilities.PolarPoint(w0, 0, (ColWeld1 + ColWeld2 + ColWeld3 + ColWeld4 + ColWeld5 + ColWeld6) * SF)

                ' XTotal stays unscaled and is multiplied by SF only where a corner is placed.
                ' With XDis 1, BlockW 3 and SF 2, the second block starts at (3 + 1) * 2 = 8.
                XTotal = XTotal + BlockW

                ' The cell centers are rebuilt from the new p0 with the same half-width and
                ' half-row offsets as the first block, so text lines up with the new block's
                ' cells.
                X1 = TORRAVIO_Acad_Utilities.PolarPoint(p0, 0, ColWeld1 * 0.5 * SF)
                X1 = TORRAVIO_Acad_Utilities.PolarPoint(X1, TORRAVIO_Cmath.D2R(270), RowHT * 0.5 * SF)
                X2 = TORRAVIO_Acad_Utilities.PolarPoint(p0, 0, (ColWeld1 + ColWeld2 * 0.5) * SF)
                X2 = TORRAVIO_Acad_Utilities.PolarPoint(X2, TORRAVIO_Cmath.D2R(270), RowHT * 0.5 * SF)
                X3 = TORRAVIO_Acad_Utilities.PolarPoint(p0, 0, (ColWeld1 + ColWeld2 + ColWeld3 * 0.5) * SF)
                X3 = TORRAVIO_Acad_Utilities.PolarPoint(X3, TORRAVIO_Cmath.D2R(270), RowHT * 0.5 * SF)
                X4 = TORRAVIO_Acad_Utilities.PolarPoint(p0, 0, (ColWeld1 + ColWeld2 + ColWeld3 + ColWeld4 * 0.5) * SF)
                X4 = TORRAVIO_Acad_Utilities.PolarPoint(X4, TORRAVIO_Cmath.D2R(270), RowHT * 0.5 * SF)
                X5 = TORRAVIO_Acad_Utilities.PolarPoint(p0, 0, (ColWeld1 + ColWeld2 + ColWeld3 + ColWeld4 + ColWeld5 * 0.5) * SF)
                X5 = TORRAVIO_Acad_Utilities.PolarPoint(X5, TORRAVIO_Cmath.D2R(270), RowHT * 0.5 * SF)
                X6 = TORRAVIO_Acad_Utilities.PolarPoint(p0, 0, (ColWeld1 + ColWeld2 + ColWeld3 + ColWeld4 + ColWeld5 + ColWeld6 * 0.5) * SF)
                X6 = TORRAVIO_Acad_Utilities.PolarPoint(X6, TORRAVIO_Cmath.D2R(270), RowHT * 0.5 * SF)
            End If
        Next
    End Sub


End Class
