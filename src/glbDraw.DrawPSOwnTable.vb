' Draws a property ownership table into paper space as AutoCAD text and line entities: one
' optional header row, then one row per property record for a sheet's station range.
' DrawPSOwnTable reads table settings through US.GetSettings and prepares a text style, layers and
' a temporary current text style. It then lays out column edges from configured widths scaled by
' SF and walks down the sheet one row height per row. Cell contents are chosen per column by
' matching the column title against a fixed set of keys, and every line and text entity carries
' the same XData tag. The textstyle system variable is saved first and restored both on the normal
' exit and on the zero-column exit.
Option Strict Off
Option Explicit On

Imports Skyline.DataTypes

Partial Public Class glbDraw

#Region "Drawing Routine"

#Region "Draw Property Sheet Ownership Table"

    ''' <summary>
    ''' X and Y give the base point from which the table origin is offset using ActiveBorder
    ''' distances. i is written into every entity's XData. SF multiplies every distance and text
    ''' height, and because it is ByRef the caller's variable is set to 1 when bViewportScale is
    ''' False. shtrow must hold numeric Beg_sta and End_sta columns. No return value is assigned
    ''' anywhere, so callers receive Nothing; the drawing itself is the result.
    ''' </summary>
    Public Function DrawPSOwnTable(ByRef X As Double, ByRef Y As Double, ByRef dist As Double, ByRef i As Integer,
            ByRef SF As Double, ByVal shtrow As DataRow) As Object

        ' Reused for every text entity and set back to Nothing after each cell, so a column whose
        ' title matches no key is caught by the IsNothing test instead of restyling the previous
        ' cell.
        Dim tbl As Autodesk.AutoCAD.Interop.Common.AcadText

        Dim jp As String
        Dim fn As String
        Dim style As Autodesk.AutoCAD.Interop.Common.AcAlignment
        Dim ang As Double
        Dim texts As String
        Dim sta As String
        ' Three-element coordinate (X, Y, 0) used as the origin for the polar offsets that place
        ' the table.
        Dim locs(2) As Double
        Dim j As Object
        Dim layr As String
        Dim str_sta As String
        Dim str_name As String
        Dim str_off As String
        Dim j1 As String
        Dim objEnd_sta As String
        Dim off_format As String
        Dim sectext As String
        ' Created up front so the style fields can be read even when no stored style id is
        ' configured; only a positive id replaces it with the result of GetTextStyle.
        Dim txstyle As TORRAVIO_TextStyle = New TORRAVIO_TextStyle
        Dim fon As String
        Dim rt As Double
        Dim ht As Double
        Dim wd As Double
        Dim osl As Boolean
        Dim layr1 As Autodesk.AutoCAD.Interop.Common.AcadLayer
        Dim text_style As String
        Dim strtextlay As String
        Dim ligntsta As Double
        Dim ang2 As Double
        Dim scale As Double
        Dim layr2 As Autodesk.AutoCAD.Interop.Common.AcadLayer
        Dim linet As String
        Dim objected_style As String
        Dim reg_style As Autodesk.AutoCAD.Interop.Common.AcadTextStyle
        Dim tcol As String
        Dim loc As Integer
        Dim linset As Double
        Dim cols As Short
        Dim colnum As Integer
        ' Passed together with staprecision to SetStaformat to build the station format string;
        ' its value comes from the SheetExtract UseMP setting.
        Dim museurtable As Boolean = False
        ' sldb and table are the database and table keys used by most settings calls below; a few
        ' calls spell out "AlignmentDB" with other tables such as SheetExtract, PropertyBand,
        ' MaterialStations and PipeMaterialBand.
        Dim sldb As String = "AlignmentDB"
        Dim table As String = "PropTable1"
        ' Key for the text style id; the call passes -1 as its default, so an unset key fails the
        ' positive-id test and GetTextStyle is skipped.
        Dim defstyle As String = "OwnershipTableTextStyle"
        Dim ststyle As Integer
        ' def and def2 are passed as the last two arguments of every US.GetSettings call that uses
        ' sldb and table; the calls that name their tables inline pass the same two literals.
        Dim def As String = "<DEFAULT>"
        Dim def2 As String = "<NA>"

        'get settings
        ststyle = US.GetSettings(sldb, table, defstyle, -1, def, def2)

        'text style with default style id as standard
        If ststyle > 0 Then txstyle = GetTextStyle(ststyle)
        ' Copies the text attributes used later: fn becomes the StyleName of every table text,
        ' layr the text layer, wd the width factor and ht the base text height, which also serves
        ' as the left and right cell padding.
        If Not IsNothing(txstyle) Then
            fn = txstyle.Name           'Name
            layr = txstyle.Layer        'Layer
            tcol = txstyle.Color        'Color
            wd = txstyle.Width          'Width
            ang = txstyle.Angle         'Angle
            ht = txstyle.Height         'Height
            fon = txstyle.Font          'Font
            jp = txstyle.Just           'Justification
            scale = txstyle.Offset      'Offset
            loc = txstyle.Chars         'Max Characters
            osl = txstyle.Wrap          'Wrapping On/Off
            text_style = txstyle.Style  'Style

            If text_style = "" Then text_style = "desc"
            ' A style named after the text style name is added to the drawing so its font file can
            ' be set; the StyleName of every table text later refers to this same name.
            reg_style = ThisDrawing.TextStyles.Add(fn)

            ' Font names are normalized before use. A name without a dot gets .shx, the result is
            ' lowercased, and a bare .ttf name is prefixed with the Windows font folder taken from
            ' the windir variable. For example "RomanS" becomes "romans.shx" and "Arial.TTF"
            ' becomes windir & "\Fonts\arial.ttf", while a .ttf name that already contains a
            ' backslash keeps its path.
            If InStr(1, fon, ".", CompareMethod.Text) = 0 Then fon = fon & ".shx"
            fon = StrConv(fon, VbStrConv.Lowercase)
            If fon.EndsWith(".ttf") Then
                If Not fon.Contains("\") Then
                    fon = Environment.GetEnvironmentVariable("windir") & "\Fonts\" & fon
                End If
            End If
            style = GetAcadTextAlignment(jp, Autodesk.AutoCAD.Interop.Common.AcAlignment.acAlignmentLeft)
            objected_style = fon
            ' A font file that AutoCAD rejects raises a COMException. The user is told which style
            ' to check, and the function leaves before any entity is drawn, before the connection
            ' is opened and before the current text style is changed, so nothing needs restoring
            ' on this path.
            Try
                reg_style.fontFile = objected_style
            Catch ex As System.Runtime.InteropServices.COMException
                MsgBox(ex.Message & "! Please check Font of Text Style '" & fn & "'", MsgBoxStyle.Information, "Ownership Table")
                Exit Function
            End Try

        Else
            ' Reached only when GetTextStyle returns Nothing, because txstyle otherwise still
            ' holds the instance created at its declaration.
            style = 0
        End If

        'text layer
        layr1 = ThisDrawing.Layers.Add(Trim(layr))

        'COLOR
        SetTextStyleColor(layr1, tcol)
        colnum = 1

        ' US.ChangeDefaults is called with the Metric unit type for ProjUnits 1 or 4; it runs
        ' before the later calls that pass US.Default_Font and US.Default_FontHeight as defaults.
        If ProjUnits = 1 Or ProjUnits = 4 Then
            strtextlay = "#####0.0m"
            US.ChangeDefaults(TORRAVIO_DataTypes.ProjectUnitType.Metric)
        Else
            strtextlay = "#####0'"
        End If

        ligntsta = CDbl(shtrow("End_sta")) - CDbl(shtrow("beg_sta"))

        'keep the current text style to restore it at the end
        Dim oldstyl As Object
        ' The current textstyle system variable is saved here because the PROPERTY style is made
        ' active below; it is put back on the zero-column exit and at the end of the function.
        oldstyl = ThisDrawing.GetVariable("textstyle")
        ' PROPERTY becomes the drawing's active text style while the table is drawn, although each
        ' table text still sets its StyleName to fn explicitly.
        Dim cur_style As Autodesk.AutoCAD.Interop.Common.AcadTextStyle = ThisDrawing.TextStyles.Add("PROPERTY")

        'make the property text style current
        Dim sqlpdb As New ADODB.Connection
        ' Opened on DwgDB and closed both on the zero-column exit and after the settings reads; no
        ' query is issued on it in between.
        sqlpdb.Open(DwgDB)

        ' Font for the PROPERTY style, normalized by the same rules as the text style font: a name
        ' without a dot gets .shx, the result is lowercased, and a bare .ttf name gets the windir
        ' Fonts folder. Unlike the first font assignment, the fontFile set below is not wrapped in
        ' a Try.
        Dim pre_style As String = US.GetSettings("AlignmentDB", "PropTable1", "Font", US.Default_Font, "<DEFAULT>", "<NA>")
        If InStr(1, pre_style, ".", CompareMethod.Text) = 0 Then pre_style = pre_style & ".shx"
        pre_style = StrConv(pre_style, VbStrConv.Lowercase)
        If pre_style.EndsWith(".ttf") Then
            If Not pre_style.Contains("\") Then
                pre_style = Environment.GetEnvironmentVariable("windir") & "\Fonts\" & pre_style
            End If
        End If
        cur_style.fontFile = pre_style
        ' Setting ActiveTextStyle changes the textstyle system variable whose old value was saved
        ' above.
        ThisDrawing.ActiveTextStyle = cur_style

        linset = US.GetSettings(sldb, table, "Gap", "0.0", def, def2)
        ' rt is the unscaled row height. Every header or property row is rt * SF tall and its text
        ' sits at the row's vertical middle; with the default 0.125 and SF 1, rows are 0.125 apart
        ' and text anchors are 0.0625 below each row's top.
        rt = US.GetSettings(sldb, table, "RowHT", "0.125", def, def2)
        ' cols is the number of columns drawn. Its default argument is "0", so without a stored
        ' NumCols value the function logs a message and exits before drawing anything.
        cols = US.GetSettings(sldb, table, "NumCols", "0", def, def2)

        ' Zero-column exit: closes the connection and restores textstyle. The styles and layers
        ' added above stay in the drawing.
        If cols = 0 Then
            ' This path only writes to the error log and shows no dialog, unlike the font failure
            ' above.
            glbu1.Write_Error_Log("Ownership Table not drawn - number of rows to draw is set to 0.", 0, 0)
            sqlpdb.Close()
            ThisDrawing.SetVariable("textstyle", oldstyl)
            Exit Function
        End If

        'layers for Ownership table
        linet = US.GetSettings(sldb, table, "Layer", "PROPTABLE", def, def2)

        '............get titles of the ownership table in terms for Col1-Col6.................

        Dim Col1 As String = US.GetSettings(sldb, table, "Title1", "ParcelNo", def, def2)
        Dim Col2 As String = US.GetSettings(sldb, table, "Title2", "OwnerName", def, def2)
        Dim Col3 As String = US.GetSettings(sldb, table, "Title3", "County", def, def2)
        Dim Col4 As String = US.GetSettings(sldb, table, "Title4", "City,State", def, def2)
        Dim Col5 As String = US.GetSettings(sldb, table, "Title5", "Roddage", def, def2)
        Dim Col6 As String = US.GetSettings(sldb, table, "Title6", "LinearFeet", def, def2)

        ' Column widths (named ht1 to ht6) are in sheet units before SF. Running sums give the
        ' column edges: with the defaults 0.5, 2.0, 0.5, 0.75, 0.75 and 1.0 and SF 1, the
        ' separators fall 0.5, 2.5, 3.0, 3.75 and 4.5 to the right of the table origin, and six
        ' columns end at 5.5.
        Dim ht1 As Double = US.GetSettings(sldb, table, "ColWidth1", "0.50", def, def2)
        Dim ht2 As Double = US.GetSettings(sldb, table, "ColWidth2", "2.0", def, def2)
        Dim ht3 As Double = US.GetSettings(sldb, table, "ColWidth3", "0.50", def, def2)
        Dim ht4 As Double = US.GetSettings(sldb, table, "ColWidth4", "0.75", def, def2)
        Dim ht5 As Double = US.GetSettings(sldb, table, "ColWidth5", "0.75", def, def2)
        Dim ht6 As Double = US.GetSettings(sldb, table, "ColWidth6", "1.0", def, def2)

        ' tressing controls the header row, titles plus its box. linessing controls every set of
        ' table lines, for the header and for each property row. When tressing is False no header
        ' is drawn and the first property row starts at the table origin rather than one row
        ' lower.
        Dim tressing As Boolean = US.GetSettings(sldb, table, "Titles", True, def, def2)
        Dim linessing As Boolean = US.GetSettings(sldb, table, "Lines", True, def, def2)

        Dim chnflg As Boolean = US.GetSettings(sldb, table, "AutoNum", True, def, def2)
        Dim dirshtstr As Boolean = US.GetSettings("AlignmentDB", "SheetExtract", "Direction", True, "<DEFAULT>", "<NA>")
        Dim sthgt As String = US.GetSettings("AlignmentDB", "MaterialStations", "TextSize", US.Default_FontHeight, "<DEFAULT>", "<NA>")
        Dim layr_defcall As String = US.GetSettings("AlignmentDB", "PipeMaterialBand", "LayerCalls", "TEXT", "<DEFAULT>", "<NA>")
        ' stalog is passed straight to readPropLocBySht along with the sheet's station range.
        Dim stalog As Boolean = US.GetSettings(sldb, table, "Stations", False, def, def2)

        ' Per-column justification names, defaulting to MiddleCenter; they are mapped to
        ' AcAlignment values further down and decide where in each cell the text anchor is placed.
        Dim fld1_jst As String = US.GetSettings(sldb, table, "Just1", "MiddleCenter", def, def2)
        Dim fld2_jst As String = US.GetSettings(sldb, table, "Just2", "MiddleCenter", def, def2)
        Dim fld3_jst As String = US.GetSettings(sldb, table, "Just3", "MiddleCenter", def, def2)
        Dim fld4_jst As String = US.GetSettings(sldb, table, "Just4", "MiddleCenter", def, def2)
        Dim fld5_jst As String = US.GetSettings(sldb, table, "Just5", "MiddleCenter", def, def2)
        Dim fld6_jst As String = US.GetSettings(sldb, table, "Just6", "MiddleCenter", def, def2)

        Dim rodprec As Double = CDbl(US.GetSettings("AlignmentDB", "PropertyBand", "RoddagePrec", "2", "<DEFAULT>", "<NA>"))
        ' staprecision is assigned here rather than declared locally, and it feeds SetStaformat
        ' together with museurtable.
        staprecision = CLng(US.GetSettings("AlignmentDB", "SheetExtract", "StaPrec", "0", "<DEFAULT>", "<NA>"))
        Dim dispsta As Boolean = US.GetSettings("AlignmentDB", "PropertyBand", "DisplaySta", True, "<DEFAULT>", "<NA>")

        museurtable = US.GetSettings("AlignmentDB", "SheetExtract", "UseMP", False, "<DEFAULT>", "<NA>")

        ' All settings have been read by this point, so the connection is closed before any
        ' drawing starts.
        sqlpdb.Close()
        '............................Xdata for own table items..................
        Dim fields1(3) As Short
        ' XData shared by every table entity: group code 1001 carries the application name and the
        ' three 1000 codes carry strings, so each line and text is tagged with DwgDB, alignID and
        ' i. The arrays are filled once and passed unchanged to every SetXData call.
        Dim fieldvalues1(3) As Object

        ' An XData list starts with group code 1001, which names the application that the
        ' following values belong to.
        fields1(0) = 1001
        fieldvalues1(0) = "AD_SHT032404OWNERBAND"

        fields1(1) = 1000
        fieldvalues1(1) = DwgDB

        fields1(2) = 1000
        fieldvalues1(2) = alignID

        fields1(3) = 1000
        ' The i argument becomes the last XData value.
        fieldvalues1(3) = i
        '..............................end..................

        'keeps header tables from being too long for the table standard
        If UCase(Col1) = "PARCELNO" Then Col1 = "PARCEL"
        ' These renames, together with the Col1 line above, turn the long default titles into the
        ' keys that the per-row dispatch tests for (PARCEL, OWNER, DISTANCE), and the header shows
        ' the shortened text. A title such as the default LinearFeet matches neither a rename nor
        ' a key, so that column gets a header but empty cells.
        If UCase(Col2) = "PARCELNO" Then Col2 = "PARCEL"
        If UCase(Col3) = "PARCELNO" Then Col3 = "PARCEL"
        If UCase(Col4) = "PARCELNO" Then Col4 = "PARCEL"
        If UCase(Col5) = "PARCELNO" Then Col5 = "PARCEL"
        If UCase(Col6) = "PARCELNO" Then Col6 = "PARCEL"
        If UCase(Col1) = "OWNERNAME" Then Col1 = "OWNER"
        If UCase(Col2) = "OWNERNAME" Then Col2 = "OWNER"
        If UCase(Col3) = "OWNERNAME" Then Col3 = "OWNER"
        If UCase(Col4) = "OWNERNAME" Then Col4 = "OWNER"
        If UCase(Col5) = "OWNERNAME" Then Col5 = "OWNER"
        If UCase(Col6) = "OWNERNAME" Then Col6 = "OWNER"
        If UCase(Col1) = "LINEARDISTANCE" Then Col1 = "DISTANCE"
        If UCase(Col2) = "LINEARDISTANCE" Then Col2 = "DISTANCE"
        If UCase(Col3) = "LINEARDISTANCE" Then Col3 = "DISTANCE"
        If UCase(Col4) = "LINEARDISTANCE" Then Col4 = "DISTANCE"
        If UCase(Col5) = "LINEARDISTANCE" Then Col5 = "DISTANCE"
        If UCase(Col6) = "LINEARDISTANCE" Then Col6 = "DISTANCE"

        ' Ptb is the table's top-left corner. RowPt1, RowPt2, UPRowPT1, UPRowPt2 and UpRowPt3 are
        ' the top ends of the separators after columns 1 to 5, and DRowPt1 to DRowPt5 are their
        ' bottom ends. RowphtPT1 is the bottom-left corner, RowPt3 and RowphtPT4 are the top-right
        ' and bottom-right corners, and R1Pt1, R1Pt4, R1PT5, R1PT6, UpRowPt6 and UpRowPt7 are the
        ' text anchors for columns 1 to 6.
        Dim Pta As Object, Ptb As Object
        Dim RowPt1 As Object, RowPt2 As Object, RowPt3 As Object, UPRowPT1 As Object, UPRowPt2 As Object, UpRowPt3 As Object
        Dim RowphtPT1 As Object, RowphtPT4 As Object
        Dim DRowPt1 As Object, DRowpt2 As Object, DRowPt3 As Object, DRowPt4 As Object, DRowPt5 As Object
        Dim R1Pt1 As Object, R1Pt4 As Object, R1PT5 As Object, R1PT6 As Object, UpRowPt6 As Object, UpRowPt7 As Object
        Dim HtGap As Double
        Dim TbLine As Autodesk.AutoCAD.Interop.Common.AcadLine
        Dim itr As Integer
        Dim fmtsta As String
        Dim parccon As Boolean
        Dim layrcall As Object
        Dim textlaycol As Autodesk.AutoCAD.Interop.Common.AcadLayer
        Dim Just1 As Autodesk.AutoCAD.Interop.Common.AcAlignment, Just2 As Autodesk.AutoCAD.Interop.Common.AcAlignment
        Dim Just3 As Autodesk.AutoCAD.Interop.Common.AcAlignment, Just4 As Autodesk.AutoCAD.Interop.Common.AcAlignment
        Dim Just5 As Autodesk.AutoCAD.Interop.Common.AcAlignment, Just6 As Autodesk.AutoCAD.Interop.Common.AcAlignment
        Dim strParcel As String, strOwner As String, strCounty As String, strState As String, strCity As String
        Dim strSection As String, strTownship As String, strRange As String
        Dim strVolume As String, strPage As String, strSurvey As String, strAbstract As String, strArea As String

        'add the layers
        layrcall = ThisDrawing.Layers.Add(Trim(layr_defcall))
        'table line layer
        layr2 = ThisDrawing.Layers.Add(Trim(linet))
        'text layer
        textlaycol = ThisDrawing.Layers.Add(Trim(layr))

        'column justifications
        Just1 = GetAcadTextAlignment(fld1_jst, Autodesk.AutoCAD.Interop.Common.AcAlignment.acAlignmentBottomLeft)
        ' Each column passes acAlignmentBottomLeft as the second argument. The anchor code below
        ' tests only for MiddleCenter and MiddleLeft, so every other result, BottomLeft included,
        ' takes the branch that insets the anchor from the cell's right edge.
        Just2 = GetAcadTextAlignment(fld2_jst, Autodesk.AutoCAD.Interop.Common.AcAlignment.acAlignmentBottomLeft)
        Just3 = GetAcadTextAlignment(fld3_jst, Autodesk.AutoCAD.Interop.Common.AcAlignment.acAlignmentBottomLeft)
        Just4 = GetAcadTextAlignment(fld4_jst, Autodesk.AutoCAD.Interop.Common.AcAlignment.acAlignmentBottomLeft)
        Just5 = GetAcadTextAlignment(fld5_jst, Autodesk.AutoCAD.Interop.Common.AcAlignment.acAlignmentBottomLeft)
        Just6 = GetAcadTextAlignment(fld6_jst, Autodesk.AutoCAD.Interop.Common.AcAlignment.acAlignmentBottomLeft)

        ' off_format is built from OffPrec, and fmtsta from museurtable and staprecision; fmtsta
        ' is the format string applied to the station fields read from j.
        off_format = glbu1.SetOffFormat(OffPrec)
        fmtsta = glbu1.SetStaformat(museurtable, staprecision)

        parccon = True
        ' SF is ByRef, so when bViewportScale is False the caller's variable is also left at 1 and
        ' all later distances and text heights use unscaled sheet units.
        If Not bViewportScale Then SF = 1
        HtGap = ht * 0.95 * SF

        If dirshtstr = False Then
            ang2 = D2R(180)
        Else
            ang2 = 0
        End If

        If IsDBNull(dispsta) Then
            dispsta = False
        End If

        'GET HORIZONTAL ALIGNMENT AND OFFSETS
        glbu1.readPropLocBySht(CDbl(shtrow("Beg_sta")), CDbl(shtrow("end_sta")), j, stalog)
        ' readPropLocBySht is given the sheet's Beg_sta and End_sta along with j, which is then
        ' read as j(field, row), with fields 0 to 18 and rows 0 to UBound(j, 2). When j(0, 0) is
        ' Nothing no table is drawn, but textstyle is still restored at the end.
        If Not IsNothing(j(0, 0)) Then

            'pts in cs
            locs(0) = X
            locs(1) = Y
            locs(2) = 0

            'Title Points
            Pta = BSD_Acad_Utilities.PolarPoint(locs, 0, (ActiveBorder.BdrDrwL * 0.5 + ActiveBorder.BdrDrwXD) * SF)
            ' The table origin Ptb is X, Y moved BdrOWNTableXDis to the right and then
            ' BdrOWNTableYDis up, both scaled by SF. Angles go through D2R, so 0 is right, 90 is
            ' up and 270 is down, and the table grows downward from this corner.
            Ptb = BSD_Acad_Utilities.PolarPoint(locs, 0, (ActiveBorder.BdrOWNTableXDis) * SF)
            Ptb = BSD_Acad_Utilities.PolarPoint(Ptb, D2R(90), ActiveBorder.BdrOWNTableYDis * SF)
            ' Separator tops sit at the running width sums measured from Ptb; with the default
            ' widths and SF 1 they are 0.5, 2.5, 3.0, 3.75 and 4.5 to the right.
            RowPt1 = BSD_Acad_Utilities.PolarPoint(Ptb, 0, ht1 * SF)
            RowPt2 = BSD_Acad_Utilities.PolarPoint(Ptb, 0, (ht1 + ht2) * SF)
            UPRowPT1 = BSD_Acad_Utilities.PolarPoint(Ptb, 0, (ht1 + ht2 + ht3) * SF)
            UPRowPt2 = BSD_Acad_Utilities.PolarPoint(Ptb, 0, (ht1 + ht2 + ht3 + ht4) * SF)
            UpRowPt3 = BSD_Acad_Utilities.PolarPoint(Ptb, 0, (ht1 + ht2 + ht3 + ht4 + ht5) * SF)

            'bottom points of the row
            RowphtPT1 = BSD_Acad_Utilities.PolarPoint(Ptb, D2R(270), rt * SF)
            ' Bottom ends of the same separators, measured from RowphtPT1, which is one row height
            ' rt * SF below Ptb.
            DRowPt1 = BSD_Acad_Utilities.PolarPoint(RowphtPT1, 0, ht1 * SF)
            DRowpt2 = BSD_Acad_Utilities.PolarPoint(RowphtPT1, 0, (ht1 + ht2) * SF)
            DRowPt3 = BSD_Acad_Utilities.PolarPoint(RowphtPT1, 0, (ht1 + ht2 + ht3) * SF)
            DRowPt4 = BSD_Acad_Utilities.PolarPoint(RowphtPT1, 0, (ht1 + ht2 + ht3 + ht4) * SF)
            DRowPt5 = BSD_Acad_Utilities.PolarPoint(RowphtPT1, 0, (ht1 + ht2 + ht3 + ht4 + ht5) * SF)

            'adjust for alignment
            If Just1 = Autodesk.AutoCAD.Interop.Common.AcAlignment.acAlignmentMiddleCenter Then
                'middle just
                R1Pt1 = BSD_Acad_Utilities.PolarPoint(Ptb, 0, ht1 * 0.5 * SF)
            ElseIf Just1 = Autodesk.AutoCAD.Interop.Common.AcAlignment.acAlignmentMiddleLeft Then
                'left just
                R1Pt1 = BSD_Acad_Utilities.PolarPoint(Ptb, 0, ht * SF)
            Else
                'right just
                R1Pt1 = BSD_Acad_Utilities.PolarPoint(Ptb, 0, (ht1 - ht) * SF)
            End If
            ' Each anchor starts on the top edge and is dropped half a row, 0.0625 with rt 0.125
            ' and SF 1. Horizontally, column 1 uses ht1 * 0.5 for MiddleCenter, ht for MiddleLeft
            ' and ht1 - ht otherwise; with ht1 0.5 and ht 0.08 the three anchors sit at 0.25, 0.08
            ' and 0.42.
            R1Pt1 = BSD_Acad_Utilities.PolarPoint(R1Pt1, D2R(270), rt * 0.5 * SF)

            'COLUMN 2
            If Just2 = Autodesk.AutoCAD.Interop.Common.AcAlignment.acAlignmentMiddleCenter Then
                'middle just
                R1Pt4 = BSD_Acad_Utilities.PolarPoint(Ptb, 0, (ht1 + ht2 * 0.5) * SF)
            ElseIf Just2 = Autodesk.AutoCAD.Interop.Common.AcAlignment.acAlignmentMiddleLeft Then
                'left just
                R1Pt4 = BSD_Acad_Utilities.PolarPoint(Ptb, 0, (ht1 + ht) * SF)
            Else
                'right just
                R1Pt4 = BSD_Acad_Utilities.PolarPoint(Ptb, 0, (ht1 + ht2 - ht) * SF)
            End If
            ' Column 2 adds the width of column 1 first: with widths 0.5 and 2.0 and ht 0.08,
            ' MiddleCenter lands at 1.5, MiddleLeft at 0.58 and every other alignment at 2.42.
            R1Pt4 = BSD_Acad_Utilities.PolarPoint(R1Pt4, D2R(270), rt * 0.5 * SF)

            'COLUMN 3
            If Just3 = Autodesk.AutoCAD.Interop.Common.AcAlignment.acAlignmentMiddleCenter Then
                'middle just
                R1PT5 = BSD_Acad_Utilities.PolarPoint(Ptb, 0, (ht1 + ht2 + ht3 * 0.5) * SF)
            ElseIf Just3 = Autodesk.AutoCAD.Interop.Common.AcAlignment.acAlignmentMiddleLeft Then
                'left just
                R1PT5 = BSD_Acad_Utilities.PolarPoint(Ptb, 0, (ht1 + ht2 + ht) * SF)
            Else
                'right just
                R1PT5 = BSD_Acad_Utilities.PolarPoint(Ptb, 0, (ht1 + ht2 + ht3 - ht) * SF)
            End If
            ' Columns 3 to 6 repeat the same three cases, with one more width added to the running
            ' sum for each column.
            R1PT5 = BSD_Acad_Utilities.PolarPoint(R1PT5, D2R(270), rt * 0.5 * SF)

            'COLUMN 4
            If Just4 = Autodesk.AutoCAD.Interop.Common.AcAlignment.acAlignmentMiddleCenter Then
                'middle just
                R1PT6 = BSD_Acad_Utilities.PolarPoint(Ptb, 0, (ht1 + ht2 + ht3 + ht4 * 0.5) * SF)
            ElseIf Just4 = Autodesk.AutoCAD.Interop.Common.AcAlignment.acAlignmentMiddleLeft Then
                'left just
                R1PT6 = BSD_Acad_Utilities.PolarPoint(Ptb, 0, (ht1 + ht2 + ht3 + ht) * SF)
            Else
                'right just
                R1PT6 = BSD_Acad_Utilities.PolarPoint(Ptb, 0, (ht1 + ht2 + ht3 + ht4 - ht) * SF)
            End If
            R1PT6 = BSD_Acad_Utilities.PolarPoint(R1PT6, D2R(270), rt * 0.5 * SF)

            'COLUMN 5
            If Just5 = Autodesk.AutoCAD.Interop.Common.AcAlignment.acAlignmentMiddleCenter Then
                'middle just
                UpRowPt6 = BSD_Acad_Utilities.PolarPoint(Ptb, 0, (ht1 + ht2 + ht3 + ht4 + ht5 * 0.5) * SF)
            ElseIf Just5 = Autodesk.AutoCAD.Interop.Common.AcAlignment.acAlignmentMiddleLeft Then
                'left just
                UpRowPt6 = BSD_Acad_Utilities.PolarPoint(Ptb, 0, (ht1 + ht2 + ht3 + ht4 + ht) * SF)
            Else
                'right just
                UpRowPt6 = BSD_Acad_Utilities.PolarPoint(Ptb, 0, (ht1 + ht2 + ht3 + ht4 + ht5 - ht) * SF)
            End If
            ' Column 5's anchor is UpRowPt6 and column 6's is UpRowPt7; both get the same half-row
            ' drop.
            UpRowPt6 = BSD_Acad_Utilities.PolarPoint(UpRowPt6, D2R(270), rt * 0.5 * SF)

            'COLUMN 6
            If Just6 = Autodesk.AutoCAD.Interop.Common.AcAlignment.acAlignmentMiddleCenter Then
                'middle just
                UpRowPt7 = BSD_Acad_Utilities.PolarPoint(Ptb, 0, (ht1 + ht2 + ht3 + ht4 + ht5 + ht6 * 0.5) * SF)
            ElseIf Just6 = Autodesk.AutoCAD.Interop.Common.AcAlignment.acAlignmentMiddleLeft Then
                'left just
                UpRowPt7 = BSD_Acad_Utilities.PolarPoint(Ptb, 0, (ht1 + ht2 + ht3 + ht4 + ht5 + ht) * SF)
            Else
                'right just
                UpRowPt7 = BSD_Acad_Utilities.PolarPoint(Ptb, 0, (ht1 + ht2 + ht3 + ht4 + ht5 + ht6 - ht) * SF)
            End If
            ' All six anchors are computed whatever cols is; text for columns beyond cols is
            ' skipped later by the cols tests.
            UpRowPt7 = BSD_Acad_Utilities.PolarPoint(UpRowPt7, D2R(270), rt * 0.5 * SF)
            'end alignment

            'right end points of the row for two columns
            RowPt3 = BSD_Acad_Utilities.PolarPoint(Ptb, 0, (ht1 + ht2) * SF)
            ' The right-edge corners default to the two-column width ht1 + ht2. Cases 3 to 6 of
            ' each Select below recompute them from the full width of the drawn columns before
            ' drawing the box.
            RowphtPT4 = BSD_Acad_Utilities.PolarPoint(RowphtPT1, 0, (ht1 + ht2) * SF)

            'draw titles only if traced
            If tressing = True Then

                'draw lines only if traced
                If linessing = True Then
                    ' Header box: top, bottom, left and right edges plus one separator per inner
                    ' column boundary. Only cols values 2 to 6 draw lines; any other value draws
                    ' no lines, while the column 1 and 2 titles still appear.
                    Select Case cols
                        Case 2
                            'column 1 and 2
                            TbLine = ThisDrawing.PaperSpace.AddLine(Ptb, RowPt3)    'Top Hz line
                            ' Each line is moved to the table line layer and tagged with the
                            ' shared XData before the reference is dropped.
                            TbLine.Layer = Trim(linet)
                            TbLine.SetXData(fields1, fieldvalues1)
                            TbLine = Nothing
                            ' The bottom edge runs between the bottom-left and bottom-right
                            ' corners, one row height below the top edge.
                            TbLine = ThisDrawing.PaperSpace.AddLine(RowphtPT1, RowphtPT4)    'Bot Hz line
                            TbLine.Layer = Trim(linet)
                            TbLine.SetXData(fields1, fieldvalues1)
                            TbLine = Nothing
                            TbLine = ThisDrawing.PaperSpace.AddLine(Ptb, RowphtPT1)    'Left Vt line
                            TbLine.Layer = Trim(linet)
                            TbLine.SetXData(fields1, fieldvalues1)
                            TbLine = Nothing
                            ' The right edge joins the top-right and bottom-right corners, so its
                            ' x offset is the sum of the drawn column widths.
                            TbLine = ThisDrawing.PaperSpace.AddLine(RowPt3, RowphtPT4)    'Right Vt line
                            TbLine.Layer = Trim(linet)
                            TbLine.SetXData(fields1, fieldvalues1)
                            TbLine = Nothing
                            ' Each inner separator runs from a top point to its matching bottom
                            ' point: two columns need one separator, and six columns need five,
                            ' after columns 1 to 5.
                            TbLine = ThisDrawing.PaperSpace.AddLine(RowPt1, DRowPt1)    'Vt line after column 1
                            TbLine.Layer = Trim(linet)
                            TbLine.SetXData(fields1, fieldvalues1)
                            TbLine = Nothing
                        Case 3
                            'column 1,2 and 3
                            RowPt3 = BSD_Acad_Utilities.PolarPoint(Ptb, 0, (ht1 + ht2 + ht3) * SF)
                            RowphtPT4 = BSD_Acad_Utilities.PolarPoint(RowphtPT1, 0, (ht1 + ht2 + ht3) * SF)
                            TbLine = ThisDrawing.PaperSpace.AddLine(Ptb, RowPt3)    'Top Hz line
                            TbLine.Layer = Trim(linet)
                            TbLine.SetXData(fields1, fieldvalues1)
                            TbLine = Nothing
                            TbLine = ThisDrawing.PaperSpace.AddLine(RowphtPT1, RowphtPT4)    'Bot Hz line
                            TbLine.Layer = Trim(linet)
                            TbLine.SetXData(fields1, fieldvalues1)
                            TbLine = Nothing
                            TbLine = ThisDrawing.PaperSpace.AddLine(Ptb, RowphtPT1)    'Left Vt line
                            TbLine.Layer = Trim(linet)
                            TbLine.SetXData(fields1, fieldvalues1)
                            TbLine = Nothing
                            TbLine = ThisDrawing.PaperSpace.AddLine(RowPt3, RowphtPT4)    'Right Vt line
                            TbLine.Layer = Trim(linet)
                            TbLine.SetXData(fields1, fieldvalues1)
                            TbLine = Nothing
                            TbLine = ThisDrawing.PaperSpace.AddLine(RowPt1, DRowPt1)    'Vt line after column 1
                            TbLine.Layer = Trim(linet)
                            TbLine.SetXData(fields1, fieldvalues1)
                            TbLine = Nothing
                            TbLine = ThisDrawing.PaperSpace.AddLine(RowPt2, DRowpt2)    'Vt line after column 2
                            TbLine.Layer = Trim(linet)
                            TbLine.SetXData(fields1, fieldvalues1)
                            TbLine = Nothing
                        Case 4
                            'column 4
                            RowPt3 = BSD_Acad_Utilities.PolarPoint(Ptb, 0, (ht1 + ht2 + ht3 + ht4) * SF)
                            RowphtPT4 = BSD_Acad_Utilities.PolarPoint(RowphtPT1, 0, (ht1 + ht2 + ht3 + ht4) * SF)
                            TbLine = ThisDrawing.PaperSpace.AddLine(Ptb, RowPt3)    'Top Hz line
                            TbLine.Layer = Trim(linet)
                            TbLine.SetXData(fields1, fieldvalues1)
                            TbLine = Nothing
                            TbLine = ThisDrawing.PaperSpace.AddLine(RowphtPT1, RowphtPT4)    'Bot Hz line
                            TbLine.Layer = Trim(linet)
                            TbLine.SetXData(fields1, fieldvalues1)
                            TbLine = Nothing
                            TbLine = ThisDrawing.PaperSpace.AddLine(Ptb, RowphtPT1)    'Left Vt line
                            TbLine.Layer = Trim(linet)
                            TbLine.SetXData(fields1, fieldvalues1)
                            TbLine = Nothing
                            TbLine = ThisDrawing.PaperSpace.AddLine(RowPt3, RowphtPT4)    'Right Vt line
                            TbLine.Layer = Trim(linet)
                            TbLine.SetXData(fields1, fieldvalues1)
                            TbLine = Nothing
                            TbLine = ThisDrawing.PaperSpace.AddLine(RowPt1, DRowPt1)    'Vt line after column 1
                            TbLine.Layer = Trim(linet)
                            TbLine.SetXData(fields1, fieldvalues1)
                            TbLine = Nothing
                            TbLine = ThisDrawing.PaperSpace.AddLine(RowPt2, DRowpt2)    'Vt line after column 2
                            TbLine.Layer = Trim(linet)
                            TbLine.SetXData(fields1, fieldvalues1)
                            TbLine = Nothing
                            TbLine = ThisDrawing.PaperSpace.AddLine(UPRowPT1, DRowPt3)    'Vt line after column 3
                            TbLine.Layer = Trim(linet)
                            TbLine.SetXData(fields1, fieldvalues1)
                            TbLine = Nothing
                        Case 5
                            'column 5
                            RowPt3 = BSD_Acad_Utilities.PolarPoint(Ptb, 0, (ht1 + ht2 + ht3 + ht4 + ht5) * SF)
                            RowphtPT4 = BSD_Acad_Utilities.PolarPoint(RowphtPT1, 0, (ht1 + ht2 + ht3 + ht4 + ht5) * SF)
                            TbLine = ThisDrawing.PaperSpace.AddLine(Ptb, RowPt3)    'Top Hz line
                            TbLine.Layer = Trim(linet)
                            TbLine.SetXData(fields1, fieldvalues1)
                            TbLine = Nothing
                            TbLine = ThisDrawing.PaperSpace.AddLine(RowphtPT1, RowphtPT4)    'Bot Hz line
                            TbLine.Layer = Trim(linet)
                            TbLine.SetXData(fields1, fieldvalues1)
                            TbLine = Nothing
                            TbLine = ThisDrawing.PaperSpace.AddLine(Ptb, RowphtPT1)    'Left Vt line
                            TbLine.Layer = Trim(linet)
                            TbLine.SetXData(fields1, fieldvalues1)
                            TbLine = Nothing
                            TbLine = ThisDrawing.PaperSpace.AddLine(RowPt3, RowphtPT4)    'Right Vt line
                            TbLine.Layer = Trim(linet)
                            TbLine.SetXData(fields1, fieldvalues1)
                            TbLine = Nothing
                            TbLine = ThisDrawing.PaperSpace.AddLine(RowPt1, DRowPt1)    'Vt line after column 1
                            TbLine.Layer = Trim(linet)
                            TbLine.SetXData(fields1, fieldvalues1)
                            TbLine = Nothing
                            TbLine = ThisDrawing.PaperSpace.AddLine(RowPt2, DRowpt2)    'Vt line after column 2
                            TbLine.Layer = Trim(linet)
                            TbLine.SetXData(fields1, fieldvalues1)
                            TbLine = Nothing
                            TbLine = ThisDrawing.PaperSpace.AddLine(UPRowPT1, DRowPt3)    'Vt line after column 3
                            TbLine.Layer = Trim(linet)
                            TbLine.SetXData(fields1, fieldvalues1)
                            TbLine = Nothing
                            TbLine = ThisDrawing.PaperSpace.AddLine(UPRowPt2, DRowPt4)    'Vt line after column 4
                            TbLine.Layer = Trim(linet)
                            TbLine.SetXData(fields1, fieldvalues1)
                            TbLine = Nothing
                        Case 6
                            'column 6
                            RowPt3 = BSD_Acad_Utilities.PolarPoint(Ptb, 0, (ht1 + ht2 + ht3 + ht4 + ht5 + ht6) * SF)
                            RowphtPT4 = BSD_Acad_Utilities.PolarPoint(RowphtPT1, 0, (ht1 + ht2 + ht3 + ht4 + ht5 + ht6) * SF)
                            TbLine = ThisDrawing.PaperSpace.AddLine(Ptb, RowPt3)    'Top Hz line
                            TbLine.Layer = Trim(linet)
                            TbLine.SetXData(fields1, fieldvalues1)
                            TbLine = Nothing
                            TbLine = ThisDrawing.PaperSpace.AddLine(RowphtPT1, RowphtPT4)    'Bot Hz line
                            TbLine.Layer = Trim(linet)
                            TbLine.SetXData(fields1, fieldvalues1)
                            TbLine = Nothing
                            TbLine = ThisDrawing.PaperSpace.AddLine(Ptb, RowphtPT1)    'Left Vt line
                            TbLine.Layer = Trim(linet)
                            TbLine.SetXData(fields1, fieldvalues1)
                            TbLine = Nothing
                            TbLine = ThisDrawing.PaperSpace.AddLine(RowPt3, RowphtPT4)    'Right Vt line
                            TbLine.Layer = Trim(linet)
                            TbLine.SetXData(fields1, fieldvalues1)
                            TbLine = Nothing
                            TbLine = ThisDrawing.PaperSpace.AddLine(RowPt1, DRowPt1)    'Vt line after column 1
                            TbLine.Layer = Trim(linet)
                            TbLine.SetXData(fields1, fieldvalues1)
                            TbLine = Nothing
                            TbLine = ThisDrawing.PaperSpace.AddLine(RowPt2, DRowpt2)    'Vt line after column 2
                            TbLine.Layer = Trim(linet)
                            TbLine.SetXData(fields1, fieldvalues1)
                            TbLine = Nothing
                            TbLine = ThisDrawing.PaperSpace.AddLine(UPRowPT1, DRowPt3)    'Vt line after column 3
                            TbLine.Layer = Trim(linet)
                            TbLine.SetXData(fields1, fieldvalues1)
                            TbLine = Nothing
                            TbLine = ThisDrawing.PaperSpace.AddLine(UPRowPt2, DRowPt4)    'Vt line after column 4
                            TbLine.Layer = Trim(linet)
                            TbLine.SetXData(fields1, fieldvalues1)
                            TbLine = Nothing
                            ' Only the six-column case draws a fifth separator, from UpRowPt3 down
                            ' to DRowPt5.
                            TbLine = ThisDrawing.PaperSpace.AddLine(UpRowPt3, DRowPt5)    'Vt line after column 5
                            TbLine.Layer = Trim(linet)
                            TbLine.SetXData(fields1, fieldvalues1)
                            TbLine = Nothing
                    End Select
                End If

                'draw for column 1
                tbl = ThisDrawing.PaperSpace.AddText(UCase(Col1), R1Pt1, ht * SF)
                ' Alignment is set before TextAlignmentPoint. For non-left alignments AutoCAD
                ' positions text from the alignment point, so the anchor computed for the cell is
                ' what places the text.
                tbl.Alignment = Just1
                tbl.TextAlignmentPoint = R1Pt1
                ' wd is the width factor from the text style, and Rotation is fixed at 0 for every
                ' table text.
                tbl.ScaleFactor = wd
                tbl.Rotation = 0
                tbl.Layer = Trim(layr)
                tbl.StyleName = fn
                ' txstyle.Oblique is treated as degrees and converted by D2R before it is applied.
                tbl.ObliqueAngle = D2R(txstyle.Oblique)
                tbl.SetXData(fields1, fieldvalues1)
                tbl = Nothing

                'for column 2
                tbl = ThisDrawing.PaperSpace.AddText(UCase(Col2), R1Pt4, ht * SF)
                tbl.Alignment = Just2
                tbl.ScaleFactor = wd
                tbl.TextAlignmentPoint = R1Pt4
                tbl.Rotation = 0
                tbl.Layer = Trim(layr)
                tbl.StyleName = fn
                tbl.ObliqueAngle = D2R(txstyle.Oblique)
                tbl.SetXData(fields1, fieldvalues1)
                tbl = Nothing

                'for column 3
                If cols > 2 Then
                    ' The column 3 title is drawn only when cols > 2; titles 4, 5 and 6 need cols
                    ' above 3, 4 and 5, while columns 1 and 2 are drawn unconditionally.
                    tbl = ThisDrawing.PaperSpace.AddText(UCase(Col3), R1PT5, ht * SF)
                    tbl.Alignment = Just3
                    tbl.TextAlignmentPoint = R1PT5
                    tbl.ScaleFactor = wd
                    tbl.Rotation = 0
                    tbl.Layer = Trim(layr)
                    tbl.StyleName = fn
                    tbl.ObliqueAngle = D2R(txstyle.Oblique)
                    tbl.SetXData(fields1, fieldvalues1)
                    tbl = Nothing
                End If

                'column 4
                If cols > 3 Then
                    tbl = ThisDrawing.PaperSpace.AddText(UCase(Col4), R1PT6, ht * SF)
                    tbl.Alignment = Just4
                    tbl.TextAlignmentPoint = R1PT6
                    tbl.ScaleFactor = wd
                    tbl.Rotation = 0
                    tbl.Layer = Trim(layr)
                    tbl.StyleName = fn
                    tbl.ObliqueAngle = D2R(txstyle.Oblique)
                    tbl.SetXData(fields1, fieldvalues1)
                    tbl = Nothing
                End If

                'column 5
                If cols > 4 Then
                    tbl = ThisDrawing.PaperSpace.AddText(UCase(Col5), UpRowPt6, ht * SF)
                    tbl.Alignment = Just5
                    tbl.TextAlignmentPoint = UpRowPt6
                    tbl.ScaleFactor = wd
                    tbl.Rotation = 0
                    tbl.Layer = Trim(layr)
                    tbl.StyleName = fn
                    tbl.ObliqueAngle = D2R(txstyle.Oblique)
                    tbl.SetXData(fields1, fieldvalues1)
                    tbl = Nothing
                End If
                'column6
                If cols > 5 Then
                    tbl = ThisDrawing.PaperSpace.AddText(UCase(Col6), UpRowPt7, ht * SF)
                    tbl.Alignment = Just6
                    tbl.TextAlignmentPoint = UpRowPt7
                    tbl.ScaleFactor = wd
                    tbl.Rotation = 0
                    tbl.Layer = Trim(layr)
                    tbl.StyleName = fn
                    tbl.ObliqueAngle = D2R(txstyle.Oblique)
                    tbl.SetXData(fields1, fieldvalues1)
                    tbl = Nothing
                End If

                'ADD GAP BETWEEN ROWS
                R1Pt1 = BSD_Acad_Utilities.PolarPoint(R1Pt1, D2R(270), rt * SF)
                ' After the header, every point moves down one row height so the first property
                ' row starts directly under it; the header's bottom edge and the first row's top
                ' edge then coincide.
                R1Pt4 = BSD_Acad_Utilities.PolarPoint(R1Pt4, D2R(270), rt * SF)
                R1PT5 = BSD_Acad_Utilities.PolarPoint(R1PT5, D2R(270), rt * SF)
                R1PT6 = BSD_Acad_Utilities.PolarPoint(R1PT6, D2R(270), rt * SF)
                UpRowPt6 = BSD_Acad_Utilities.PolarPoint(UpRowPt6, D2R(270), rt * SF)
                UpRowPt7 = BSD_Acad_Utilities.PolarPoint(UpRowPt7, D2R(270), rt * SF)
                ' Ptb itself moves, so the next row's top edge and corners are measured from the
                ' new top-left corner.
                Ptb = BSD_Acad_Utilities.PolarPoint(Ptb, D2R(270), rt * SF)
                RowPt1 = BSD_Acad_Utilities.PolarPoint(RowPt1, D2R(270), rt * SF)
                RowPt2 = BSD_Acad_Utilities.PolarPoint(RowPt2, D2R(270), rt * SF)
                UPRowPT1 = BSD_Acad_Utilities.PolarPoint(UPRowPT1, D2R(270), rt * SF)
                UPRowPt2 = BSD_Acad_Utilities.PolarPoint(UPRowPt2, D2R(270), rt * SF)
                UpRowPt3 = BSD_Acad_Utilities.PolarPoint(UpRowPt3, D2R(270), rt * SF)
                RowPt3 = BSD_Acad_Utilities.PolarPoint(RowPt3, D2R(270), rt * SF)
                ' RowphtPT1 is rebuilt from the already-moved Ptb instead of being shifted itself.
                ' This gives the same spot, but it depends on Ptb being moved first.
                RowphtPT1 = BSD_Acad_Utilities.PolarPoint(Ptb, D2R(270), rt * SF)
                DRowPt1 = BSD_Acad_Utilities.PolarPoint(DRowPt1, D2R(270), rt * SF)
                DRowpt2 = BSD_Acad_Utilities.PolarPoint(DRowpt2, D2R(270), rt * SF)
                DRowPt3 = BSD_Acad_Utilities.PolarPoint(DRowPt3, D2R(270), rt * SF)
                DRowPt4 = BSD_Acad_Utilities.PolarPoint(DRowPt4, D2R(270), rt * SF)
                DRowPt5 = BSD_Acad_Utilities.PolarPoint(DRowPt5, D2R(270), rt * SF)
                RowphtPT4 = BSD_Acad_Utilities.PolarPoint(RowphtPT4, D2R(270), rt * SF)

            End If
            'end of drawing if tressing is true

            '....................looping per property...........................

            For itr = 0 To UBound(j, 2)
                ' DoEvents lets Windows process pending messages between rows, so the host stays
                ' responsive while long tables are drawn.
                System.Windows.Forms.Application.DoEvents()
                texts = ""
                sta = ""
                'parcel
                str_sta = Format(j(0, itr), fmtsta)
                str_name = Format(j(1, itr), fmtsta)
                ' Distance text comes from field 2 and roddage text from field 5, both with the
                ' format "###0.0#", which gives at least one and at most two decimals: 7 prints as
                ' 7.0 and 12.25 as 12.25.
                str_off = Format(j(2, itr), "###0.0#")
                j1 = Format(j(3, itr), fmtsta)
                objEnd_sta = Format(j(4, itr), fmtsta)
                sectext = Format(j(5, itr), "###0.0#")
                'owner
                If j(6, itr) <> "0" Then strParcel = j(6, itr) Else strParcel = ""
                ' Fields 6 to 18 treat the string "0" as empty, so any value equal to "0" becomes
                ' "" and anything else is kept. Field 6 is parcel, 7 owner, 8 county, 9 state, 10
                ' city, 11 to 13 section, township and range, 14 and 15 volume and page, 16 and 17
                ' survey and abstract, and 18 area.
                If j(7, itr) <> "0" Then strOwner = j(7, itr) Else strOwner = ""
                If j(8, itr) <> "0" Then strCounty = j(8, itr) Else strCounty = ""
                If j(9, itr) <> "0" Then strState = j(9, itr) Else strState = ""
                If j(10, itr) <> "0" Then strCity = j(10, itr) Else strCity = ""
                If j(11, itr) <> "0" Then strSection = j(11, itr) Else strSection = ""
                If j(12, itr) <> "0" Then strTownship = j(12, itr) Else strTownship = ""
                If j(13, itr) <> "0" Then strRange = j(13, itr) Else strRange = ""
                If j(14, itr) <> "0" Then strVolume = j(14, itr) Else strVolume = ""
                If j(15, itr) <> "0" Then strPage = j(15, itr) Else strPage = ""
                If j(16, itr) <> "0" Then strSurvey = j(16, itr) Else strSurvey = ""
                If j(17, itr) <> "0" Then strAbstract = j(17, itr) Else strAbstract = ""
                If j(18, itr) <> "0" Then strArea = j(18, itr) Else strArea = ""

                '.................1st column ......................
                If UCase(Col1) = "PARCEL" Then
                    ' Cell text is picked by comparing the uppercased title with fixed keys:
                    ' PARCEL, OWNER, AREA, CITY,STATE, COUNTY, SECTION,TOWNSHIP,RANGE,
                    ' VOLUME,PAGE, SURVEY,ABSTRACT, RODDAGE and DISTANCE. The first match wins; no
                    ' match leaves tbl as Nothing and the cell empty.
                    tbl = ThisDrawing.PaperSpace.AddText(strParcel, R1Pt1, ht * SF)
                ElseIf UCase(Col1) = "OWNER" Then
                    tbl = ThisDrawing.PaperSpace.AddText(strOwner, R1Pt1, ht * SF)
                ElseIf UCase(Col1) = "AREA" Then
                    tbl = ThisDrawing.PaperSpace.AddText(strArea, R1Pt1, ht * SF)
                ElseIf UCase(Col1) = "CITY,STATE" Then
                    ' Combined keys join their parts with commas even when a part is empty, so a
                    ' property whose city and state are both "0" prints a lone ",".
                    tbl = ThisDrawing.PaperSpace.AddText(strCity & "," & strState, R1Pt1, ht * SF)
                ElseIf UCase(Col1) = "COUNTY" Then
                    tbl = ThisDrawing.PaperSpace.AddText(strCounty, R1Pt1, ht * SF)
                ElseIf UCase(Col1) = "SECTION,TOWNSHIP,RANGE" Then
                    tbl = ThisDrawing.PaperSpace.AddText(strSection & "," & strTownship & "," & strRange, R1Pt1, ht * SF)
                ElseIf UCase(Col1) = "VOLUME,PAGE" Then
                    tbl = ThisDrawing.PaperSpace.AddText(strVolume & "," & strPage, R1Pt1, ht * SF)
                ElseIf UCase(Col1) = "SURVEY,ABSTRACT" Then
                    tbl = ThisDrawing.PaperSpace.AddText(strSurvey & "," & strAbstract, R1Pt1, ht * SF)
                ElseIf UCase(Col1) = "RODDAGE" Then
                    ' RODDAGE shows sectext, from field 5, and DISTANCE shows str_off, from field
                    ' 2; both are already formatted strings at this point.
                    tbl = ThisDrawing.PaperSpace.AddText(sectext, R1Pt1, ht * SF)
                ElseIf UCase(Col1) = "DISTANCE" Then
                    tbl = ThisDrawing.PaperSpace.AddText(str_off, R1Pt1, ht * SF)
                End If

                ' Styling matches the header text: the same justification, anchor point, width
                ' factor, zero rotation, layer, style and XData.
                If Not IsNothing(tbl) Then
                tbl.Alignment = Just1
                tbl.TextAlignmentPoint = R1Pt1
                tbl.ScaleFactor = wd
                tbl.Rotation = 0
                tbl.Layer = Trim(layr)
                tbl.StyleName = fn
                tbl.ObliqueAngle = D2R(txstyle.Oblique)
                tbl.SetXData(fields1, fieldvalues1)
                End If
                ' Resetting tbl is what makes the next column's IsNothing test meaningful; without
                ' it, a title that matches no key would move this cell to the next column's anchor
                ' and restyle it.
                tbl = Nothing

                '.................2nd column ......................
                If UCase(Col2) = "PARCEL" Then
                    tbl = ThisDrawing.PaperSpace.AddText(strParcel, R1Pt4, ht * SF)
                ElseIf UCase(Col2) = "OWNER" Then
                    tbl = ThisDrawing.PaperSpace.AddText(strOwner, R1Pt4, ht * SF)
                ElseIf UCase(Col2) = "AREA" Then
                    tbl = ThisDrawing.PaperSpace.AddText(strArea, R1Pt4, ht * SF)
                ElseIf UCase(Col2) = "CITY,STATE" Then
                    tbl = ThisDrawing.PaperSpace.AddText(strCity & "," & strState, R1Pt4, ht * SF)
                ElseIf UCase(Col2) = "COUNTY" Then
                    tbl = ThisDrawing.PaperSpace.AddText(strCounty, R1Pt4, ht * SF)
                ElseIf UCase(Col2) = "SECTION,TOWNSHIP,RANGE" Then
                    tbl = ThisDrawing.PaperSpace.AddText(strSection & "," & strTownship & "," & strRange, R1Pt4, ht * SF)
                ElseIf UCase(Col2) = "VOLUME,PAGE" Then
                    tbl = ThisDrawing.PaperSpace.AddText(strVolume & "," & strPage, R1Pt4, ht * SF)
                ElseIf UCase(Col2) = "SURVEY,ABSTRACT" Then
                    tbl = ThisDrawing.PaperSpace.AddText(strSurvey & "," & strAbstract, R1Pt4, ht * SF)
                ElseIf UCase(Col2) = "RODDAGE" Then
                    tbl = ThisDrawing.PaperSpace.AddText(sectext, R1Pt4, ht * SF)
                ElseIf UCase(Col2) = "DISTANCE" Then
                    tbl = ThisDrawing.PaperSpace.AddText(str_off, R1Pt4, ht * SF)
                End If

                If Not IsNothing(tbl) Then
                tbl.Alignment = Just2
                tbl.TextAlignmentPoint = R1Pt4
                tbl.ScaleFactor = wd
                tbl.Rotation = 0
                tbl.Layer = Trim(layr)
                tbl.StyleName = fn
                tbl.ObliqueAngle = D2R(txstyle.Oblique)
                tbl.SetXData(fields1, fieldvalues1)
                End If
                tbl = Nothing

                ' Cells for columns 3 to 6 follow the same pattern and are skipped when cols does
                ' not reach that column.
                If cols > 2 Then
                    '...................3rd column..................
                    If UCase(Col3) = "PARCEL" Then
                        tbl = ThisDrawing.PaperSpace.AddText(strParcel, R1PT5, ht * SF)
                    ElseIf UCase(Col3) = "OWNER" Then
                        tbl = ThisDrawing.PaperSpace.AddText(strOwner, R1PT5, ht * SF)
                    ElseIf UCase(Col3) = "AREA" Then
                        tbl = ThisDrawing.PaperSpace.AddText(strArea, R1PT5, ht * SF)
                    ElseIf UCase(Col3) = "CITY,STATE" Then
                        tbl = ThisDrawing.PaperSpace.AddText(strCity & "," & strState, R1PT5, ht * SF)
                    ElseIf UCase(Col3) = "COUNTY" Then
                        tbl = ThisDrawing.PaperSpace.AddText(strCounty, R1PT5, ht * SF)
                    ElseIf UCase(Col3) = "SECTION,TOWNSHIP,RANGE" Then
                        tbl = ThisDrawing.PaperSpace.AddText(strSection & "," & strTownship & "," & strRange, R1PT5, ht * SF)
                    ElseIf UCase(Col3) = "VOLUME,PAGE" Then
                        tbl = ThisDrawing.PaperSpace.AddText(strVolume & "," & strPage, R1PT5, ht * SF)
                    ElseIf UCase(Col3) = "SURVEY,ABSTRACT" Then
                        tbl = ThisDrawing.PaperSpace.AddText(strSurvey & "," & strAbstract, R1PT5, ht * SF)
                    ElseIf UCase(Col3) = "RODDAGE" Then
                        tbl = ThisDrawing.PaperSpace.AddText(sectext, R1PT5, ht * SF)
                    ElseIf UCase(Col3) = "DISTANCE" Then
                        tbl = ThisDrawing.PaperSpace.AddText(str_off, R1PT5, ht * SF)
                    End If
                    If Not IsNothing(tbl) Then
                    tbl.Alignment = Just3
                    tbl.TextAlignmentPoint = R1PT5
                    tbl.ScaleFactor = wd
                    tbl.Rotation = 0
                    tbl.Layer = Trim(layr)
                    tbl.StyleName = fn
                    tbl.ObliqueAngle = D2R(txstyle.Oblique)
                    tbl.SetXData(fields1, fieldvalues1)
                    End If
                    tbl = Nothing
                End If

                If cols > 3 Then
                    '...................4th column..................
                    If UCase(Col4) = "PARCEL" Then
                        tbl = ThisDrawing.PaperSpace.AddText(strParcel, R1PT6, ht * SF)
                    ElseIf UCase(Col4) = "OWNER" Then
                        tbl = ThisDrawing.PaperSpace.AddText(strOwner, R1PT6, ht * SF)
                    ElseIf UCase(Col4) = "AREA" Then
                        tbl = ThisDrawing.PaperSpace.AddText(strArea, R1PT6, ht * SF)
                    ElseIf UCase(Col4) = "CITY,STATE" Then
                        tbl = ThisDrawing.PaperSpace.AddText(strCity & "," & strState, R1PT6, ht * SF)
                    ElseIf UCase(Col4) = "COUNTY" Then
                        tbl = ThisDrawing.PaperSpace.AddText(strCounty, R1PT6, ht * SF)
                    ElseIf UCase(Col4) = "SECTION,TOWNSHIP,RANGE" Then
                        tbl = ThisDrawing.PaperSpace.AddText(strSection & "," & strTownship & "," & strRange, R1PT6, ht * SF)
                    ElseIf UCase(Col4) = "VOLUME,PAGE" Then
                        tbl = ThisDrawing.PaperSpace.AddText(strVolume & "," & strPage, R1PT6, ht * SF)
                    ElseIf UCase(Col4) = "SURVEY,ABSTRACT" Then
                        tbl = ThisDrawing.PaperSpace.AddText(strSurvey & "," & strAbstract, R1PT6, ht * SF)
                    ElseIf UCase(Col4) = "RODDAGE" Then
                        tbl = ThisDrawing.PaperSpace.AddText(sectext, R1PT6, ht * SF)
                    ElseIf UCase(Col4) = "DISTANCE" Then
                        tbl = ThisDrawing.PaperSpace.AddText(str_off, R1PT6, ht * SF)
                    End If

                    If Not IsNothing(tbl) Then
                    tbl.Alignment = Just4
                    tbl.TextAlignmentPoint = R1PT6
                    tbl.ScaleFactor = wd
                    tbl.Rotation = 0
                    tbl.Layer = Trim(layr)
                    tbl.StyleName = fn
                    tbl.ObliqueAngle = D2R(txstyle.Oblique)
                    tbl.SetXData(fields1, fieldvalues1)
                    End If
                    tbl = Nothing
                End If

                If cols > 4 Then
                    'column 5
                    If UCase(Col5) = "PARCEL" Then
                        tbl = ThisDrawing.PaperSpace.AddText(strParcel, UpRowPt6, ht * SF)
                    ElseIf UCase(Col5) = "OWNER" Then
                        tbl = ThisDrawing.PaperSpace.AddText(strOwner, UpRowPt6, ht * SF)
                    ElseIf UCase(Col5) = "AREA" Then
                        tbl = ThisDrawing.PaperSpace.AddText(strArea, UpRowPt6, ht * SF)
                    ElseIf UCase(Col5) = "CITY,STATE" Then
                        tbl = ThisDrawing.PaperSpace.AddText(strCity & "," & strState, UpRowPt6, ht * SF)
                    ElseIf UCase(Col5) = "COUNTY" Then
                        tbl = ThisDrawing.PaperSpace.AddText(strCounty, UpRowPt6, ht * SF)
                    ElseIf UCase(Col5) = "SECTION,TOWNSHIP,RANGE" Then
                        tbl = ThisDrawing.PaperSpace.AddText(strSection & "," & strTownship & "," & strRange, UpRowPt6, ht * SF)
                    ElseIf UCase(Col5) = "VOLUME,PAGE" Then
                        tbl = ThisDrawing.PaperSpace.AddText(strVolume & "," & strPage, UpRowPt6, ht * SF)
                    ElseIf UCase(Col5) = "SURVEY,ABSTRACT" Then
                        tbl = ThisDrawing.PaperSpace.AddText(strSurvey & "," & strAbstract, UpRowPt6, ht * SF)
                    ElseIf UCase(Col5) = "RODDAGE" Then
                        tbl = ThisDrawing.PaperSpace.AddText(sectext, UpRowPt6, ht * SF)
                    ElseIf UCase(Col5) = "DISTANCE" Then
                        tbl = ThisDrawing.PaperSpace.AddText(str_off, UpRowPt6, ht * SF)
                    End If

                    If Not IsNothing(tbl) Then
                    tbl.Alignment = Just5
                    tbl.TextAlignmentPoint = UpRowPt6
                    tbl.ScaleFactor = wd
                    tbl.Rotation = 0
                    tbl.Layer = Trim(layr)
                    tbl.StyleName = fn
                    tbl.ObliqueAngle = D2R(txstyle.Oblique)
                    tbl.SetXData(fields1, fieldvalues1)
                    End If
                    tbl = Nothing
                End If

                If cols > 5 Then
                    'column 6
                    If UCase(Col6) = "PARCEL" Then
                        tbl = ThisDrawing.PaperSpace.AddText(strParcel, UpRowPt7, ht * SF)
                    ElseIf UCase(Col6) = "OWNER" Then
                        tbl = ThisDrawing.PaperSpace.AddText(strOwner, UpRowPt7, ht * SF)
                    ElseIf UCase(Col6) = "AREA" Then
                        tbl = ThisDrawing.PaperSpace.AddText(strArea, UpRowPt7, ht * SF)
                    ElseIf UCase(Col6) = "CITY,STATE" Then
                        tbl = ThisDrawing.PaperSpace.AddText(strCity & "," & strState, UpRowPt7, ht * SF)
                    ElseIf UCase(Col6) = "COUNTY" Then
                        tbl = ThisDrawing.PaperSpace.AddText(strCounty, UpRowPt7, ht * SF)
                    ElseIf UCase(Col6) = "SECTION,TOWNSHIP,RANGE" Then
                        tbl = ThisDrawing.PaperSpace.AddText(strSection & "," & strTownship & "," & strRange, UpRowPt7, ht * SF)
                    ElseIf UCase(Col6) = "VOLUME,PAGE" Then
                        tbl = ThisDrawing.PaperSpace.AddText(strVolume & "," & strPage, UpRowPt7, ht * SF)
                    ElseIf UCase(Col6) = "SURVEY,ABSTRACT" Then
                        tbl = ThisDrawing.PaperSpace.AddText(strSurvey & "," & strAbstract, UpRowPt7, ht * SF)
                    ElseIf UCase(Col6) = "RODDAGE" Then
                        tbl = ThisDrawing.PaperSpace.AddText(sectext, UpRowPt7, ht * SF)
                    ElseIf UCase(Col6) = "DISTANCE" Then
                        tbl = ThisDrawing.PaperSpace.AddText(str_off, UpRowPt7, ht * SF)
                    End If

                    If Not IsNothing(tbl) Then
                    tbl.Alignment = Just6
                    tbl.TextAlignmentPoint = UpRowPt7
                    tbl.ScaleFactor = wd
                    tbl.Rotation = 0
                    tbl.Layer = Trim(layr)
                    tbl.StyleName = fn
                    tbl.ObliqueAngle = D2R(txstyle.Oblique)
                    tbl.SetXData(fields1, fieldvalues1)
                    End If
                    tbl = Nothing
                End If

                'draw lines only if traced
                If linessing = True Then
                    ' Per-row box lines use the same cases as the header. Each row draws its own
                    ' top and bottom edges, so the bottom of one row and the top of the next are
                    ' separate lines that lie on top of each other.
                    Select Case cols
                        Case 2
                            'column 1 and 2
                            TbLine = ThisDrawing.PaperSpace.AddLine(Ptb, RowPt3)    'Top Hz line
                            TbLine.Layer = Trim(linet)
                            TbLine.SetXData(fields1, fieldvalues1)
                            TbLine = Nothing
                            TbLine = ThisDrawing.PaperSpace.AddLine(RowphtPT1, RowphtPT4)    'Bot Hz line
                            TbLine.Layer = Trim(linet)
                            TbLine.SetXData(fields1, fieldvalues1)
                            TbLine = Nothing
                            TbLine = ThisDrawing.PaperSpace.AddLine(Ptb, RowphtPT1)    'Left Vt line
                            TbLine.Layer = Trim(linet)
                            TbLine.SetXData(fields1, fieldvalues1)
                            TbLine = Nothing
                            TbLine = ThisDrawing.PaperSpace.AddLine(RowPt3, RowphtPT4)    'Right Vt line
                            TbLine.Layer = Trim(linet)
                            TbLine.SetXData(fields1, fieldvalues1)
                            TbLine = Nothing
                            TbLine = ThisDrawing.PaperSpace.AddLine(RowPt1, DRowPt1)    'Vt line after column 1
                            TbLine.Layer = Trim(linet)
                            TbLine.SetXData(fields1, fieldvalues1)
                            TbLine = Nothing
                        Case 3
                            'column 1,2 and 3
                            RowPt3 = BSD_Acad_Utilities.PolarPoint(Ptb, 0, (ht1 + ht2 + ht3) * SF)
                            RowphtPT4 = BSD_Acad_Utilities.PolarPoint(RowphtPT1, 0, (ht1 + ht2 + ht3) * SF)
                            TbLine = ThisDrawing.PaperSpace.AddLine(Ptb, RowPt3)    'Top Hz line
                            TbLine.Layer = Trim(linet)
                            TbLine.SetXData(fields1, fieldvalues1)
                            TbLine = Nothing
                            TbLine = ThisDrawing.PaperSpace.AddLine(RowphtPT1, RowphtPT4)    'Bot Hz line
                            TbLine.Layer = Trim(linet)
                            TbLine.SetXData(fields1, fieldvalues1)
                            TbLine = Nothing
                            TbLine = ThisDrawing.PaperSpace.AddLine(Ptb, RowphtPT1)    'Left Vt line
                            TbLine.Layer = Trim(linet)
                            TbLine.SetXData(fields1, fieldvalues1)
                            TbLine = Nothing
                            TbLine = ThisDrawing.PaperSpace.AddLine(RowPt3, RowphtPT4)    'Right Vt line
                            TbLine.Layer = Trim(linet)
                            TbLine.SetXData(fields1, fieldvalues1)
                            TbLine = Nothing
                            TbLine = ThisDrawing.PaperSpace.AddLine(RowPt1, DRowPt1)    'Vt line after column 1
                            TbLine.Layer = Trim(linet)
                            TbLine.SetXData(fields1, fieldvalues1)
                            TbLine = Nothing
                            TbLine = ThisDrawing.PaperSpace.AddLine(RowPt2, DRowpt2)    'Vt line after column 2
                            TbLine.Layer = Trim(linet)
                            TbLine.SetXData(fields1, fieldvalues1)
                            TbLine = Nothing
                        Case 4
                            'column 4
                            RowPt3 = BSD_Acad_Utilities.PolarPoint(Ptb, 0, (ht1 + ht2 + ht3 + ht4) * SF)
                            RowphtPT4 = BSD_Acad_Utilities.PolarPoint(RowphtPT1, 0, (ht1 + ht2 + ht3 + ht4) * SF)
                            TbLine = ThisDrawing.PaperSpace.AddLine(Ptb, RowPt3)    'Top Hz line
                            TbLine.Layer = Trim(linet)
                            TbLine.SetXData(fields1, fieldvalues1)
                            TbLine = Nothing
                            TbLine = ThisDrawing.PaperSpace.AddLine(RowphtPT1, RowphtPT4)    'Bot Hz line
                            TbLine.Layer = Trim(linet)
                            TbLine.SetXData(fields1, fieldvalues1)
                            TbLine = Nothing
                            TbLine = ThisDrawing.PaperSpace.AddLine(Ptb, RowphtPT1)    'Left Vt line
                            TbLine.Layer = Trim(linet)
                            TbLine.SetXData(fields1, fieldvalues1)
                            TbLine = Nothing
                            TbLine = ThisDrawing.PaperSpace.AddLine(RowPt3, RowphtPT4)    'Right Vt line
                            TbLine.Layer = Trim(linet)
                            TbLine.SetXData(fields1, fieldvalues1)
                            TbLine = Nothing
                            TbLine = ThisDrawing.PaperSpace.AddLine(RowPt1, DRowPt1)    'Vt line after column 1
                            TbLine.Layer = Trim(linet)
                            TbLine.SetXData(fields1, fieldvalues1)
                            TbLine = Nothing
                            TbLine = ThisDrawing.PaperSpace.AddLine(RowPt2, DRowpt2)    'Vt line after column 2
                            TbLine.Layer = Trim(linet)
                            TbLine.SetXData(fields1, fieldvalues1)
                            TbLine = Nothing
                            TbLine = ThisDrawing.PaperSpace.AddLine(UPRowPT1, DRowPt3)    'Vt line after column 3
                            TbLine.Layer = Trim(linet)
                            TbLine.SetXData(fields1, fieldvalues1)
                            TbLine = Nothing
                        Case 5
                            'column 5
                            RowPt3 = BSD_Acad_Utilities.PolarPoint(Ptb, 0, (ht1 + ht2 + ht3 + ht4 + ht5) * SF)
                            RowphtPT4 = BSD_Acad_Utilities.PolarPoint(RowphtPT1, 0, (ht1 + ht2 + ht3 + ht4 + ht5) * SF)
                            TbLine = ThisDrawing.PaperSpace.AddLine(Ptb, RowPt3)    'Top Hz line
                            TbLine.Layer = Trim(linet)
                            TbLine.SetXData(fields1, fieldvalues1)
                            TbLine = Nothing
                            TbLine = ThisDrawing.PaperSpace.AddLine(RowphtPT1, RowphtPT4)    'Bot Hz line
                            TbLine.Layer = Trim(linet)
                            TbLine.SetXData(fields1, fieldvalues1)
                            TbLine = Nothing
                            TbLine = ThisDrawing.PaperSpace.AddLine(Ptb, RowphtPT1)    'Left Vt line
                            TbLine.Layer = Trim(linet)
                            TbLine.SetXData(fields1, fieldvalues1)
                            TbLine = Nothing
                            TbLine = ThisDrawing.PaperSpace.AddLine(RowPt3, RowphtPT4)    'Right Vt line
                            TbLine.Layer = Trim(linet)
                            TbLine.SetXData(fields1, fieldvalues1)
                            TbLine = Nothing
                            TbLine = ThisDrawing.PaperSpace.AddLine(RowPt1, DRowPt1)    'Vt line after column 1
                            TbLine.Layer = Trim(linet)
                            TbLine.SetXData(fields1, fieldvalues1)
                            TbLine = Nothing
                            TbLine = ThisDrawing.PaperSpace.AddLine(RowPt2, DRowpt2)    'Vt line after column 2
                            TbLine.Layer = Trim(linet)
                            TbLine.SetXData(fields1, fieldvalues1)
                            TbLine = Nothing
                            TbLine = ThisDrawing.PaperSpace.AddLine(UPRowPT1, DRowPt3)    'Vt line after column 3
                            TbLine.Layer = Trim(linet)
                            TbLine.SetXData(fields1, fieldvalues1)
                            TbLine = Nothing
                            TbLine = ThisDrawing.PaperSpace.AddLine(UPRowPt2, DRowPt4)    'Vt line after column 4
                            TbLine.Layer = Trim(linet)
                            TbLine.SetXData(fields1, fieldvalues1)
                            TbLine = Nothing
                        Case 6
                            'column 6
                            RowPt3 = BSD_Acad_Utilities.PolarPoint(Ptb, 0, (ht1 + ht2 + ht3 + ht4 + ht5 + ht6) * SF)
                            RowphtPT4 = BSD_Acad_Utilities.PolarPoint(RowphtPT1, 0, (ht1 + ht2 + ht3 + ht4 + ht5 + ht6) * SF)
                            TbLine = ThisDrawing.PaperSpace.AddLine(Ptb, RowPt3)    'Top Hz line
                            TbLine.Layer = Trim(linet)
                            TbLine.SetXData(fields1, fieldvalues1)
                            TbLine = Nothing
                            TbLine = ThisDrawing.PaperSpace.AddLine(RowphtPT1, RowphtPT4)    'Bot Hz line
                            TbLine.Layer = Trim(linet)
                            TbLine.SetXData(fields1, fieldvalues1)
                            TbLine = Nothing
                            TbLine = ThisDrawing.PaperSpace.AddLine(Ptb, RowphtPT1)    'Left Vt line
                            TbLine.Layer = Trim(linet)
                            TbLine.SetXData(fields1, fieldvalues1)
                            TbLine = Nothing
                            TbLine = ThisDrawing.PaperSpace.AddLine(RowPt3, RowphtPT4)    'Right Vt line
                            TbLine.Layer = Trim(linet)
                            TbLine.SetXData(fields1, fieldvalues1)
                            TbLine = Nothing
                            TbLine = ThisDrawing.PaperSpace.AddLine(RowPt1, DRowPt1)    'Vt line after column 1
                            TbLine.Layer = Trim(linet)
                            TbLine.SetXData(fields1, fieldvalues1)
                            TbLine = Nothing
                            TbLine = ThisDrawing.PaperSpace.AddLine(RowPt2, DRowpt2)    'Vt line after column 2
                            TbLine.Layer = Trim(linet)
                            TbLine.SetXData(fields1, fieldvalues1)
                            TbLine = Nothing
                            TbLine = ThisDrawing.PaperSpace.AddLine(UPRowPT1, DRowPt3)    'Vt line after column 3
                            TbLine.Layer = Trim(linet)
                            TbLine.SetXData(fields1, fieldvalues1)
                            TbLine = Nothing
                            TbLine = ThisDrawing.PaperSpace.AddLine(UPRowPt2, DRowPt4)    'Vt line after column 4
                            TbLine.Layer = Trim(linet)
                            TbLine.SetXData(fields1, fieldvalues1)
                            TbLine = Nothing
                            TbLine = ThisDrawing.PaperSpace.AddLine(UpRowPt3, DRowPt5)    'Vt line after column 5
                            TbLine.Layer = Trim(linet)
                            TbLine.SetXData(fields1, fieldvalues1)
                            TbLine = Nothing
                    End Select

                End If
                'ADD GAP BETWEEN ROWS
                R1Pt1 = BSD_Acad_Utilities.PolarPoint(R1Pt1, D2R(270), rt * SF)
                ' Advance all points one row height down; RowPt3 and RowphtPT4 are shifted as
                ' well, even though cases 3 to 6 recompute them on the next row.
                R1Pt4 = BSD_Acad_Utilities.PolarPoint(R1Pt4, D2R(270), rt * SF)
                R1PT5 = BSD_Acad_Utilities.PolarPoint(R1PT5, D2R(270), rt * SF)
                R1PT6 = BSD_Acad_Utilities.PolarPoint(R1PT6, D2R(270), rt * SF)
                UpRowPt6 = BSD_Acad_Utilities.PolarPoint(UpRowPt6, D2R(270), rt * SF)
                UpRowPt7 = BSD_Acad_Utilities.PolarPoint(UpRowPt7, D2R(270), rt * SF)
                Ptb = BSD_Acad_Utilities.PolarPoint(Ptb, D2R(270), rt * SF)
                RowPt1 = BSD_Acad_Utilities.PolarPoint(RowPt1, D2R(270), rt * SF)
                RowPt2 = BSD_Acad_Utilities.PolarPoint(RowPt2, D2R(270), rt * SF)
                UPRowPT1 = BSD_Acad_Utilities.PolarPoint(UPRowPT1, D2R(270), rt * SF)
                UPRowPt2 = BSD_Acad_Utilities.PolarPoint(UPRowPt2, D2R(270), rt * SF)
                UpRowPt3 = BSD_Acad_Utilities.PolarPoint(UpRowPt3, D2R(270), rt * SF)
                RowPt3 = BSD_Acad_Utilities.PolarPoint(RowPt3, D2R(270), rt * SF)
                ' Rebuilt from the moved Ptb, as after the header, so Ptb must already have been
                ' shifted above.
                RowphtPT1 = BSD_Acad_Utilities.PolarPoint(Ptb, D2R(270), rt * SF)
                DRowPt1 = BSD_Acad_Utilities.PolarPoint(DRowPt1, D2R(270), rt * SF)
                DRowpt2 = BSD_Acad_Utilities.PolarPoint(DRowpt2, D2R(270), rt * SF)
                DRowPt3 = BSD_Acad_Utilities.PolarPoint(DRowPt3, D2R(270), rt * SF)
                DRowPt4 = BSD_Acad_Utilities.PolarPoint(DRowPt4, D2R(270), rt * SF)
                DRowPt5 = BSD_Acad_Utilities.PolarPoint(DRowPt5, D2R(270), rt * SF)
                RowphtPT4 = BSD_Acad_Utilities.PolarPoint(RowphtPT4, D2R(270), rt * SF)

            Next
        End If

        ' Restores the text style saved at the start; this also runs when readPropLocBySht
        ' returned no rows.
        ThisDrawing.SetVariable("textstyle", oldstyl)
        ' Drops the reference to the PROPERTY style; the style itself stays in the drawing.
        cur_style = Nothing
    End Function
#End Region

#End Region

End Class
