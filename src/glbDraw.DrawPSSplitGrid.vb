' Draws one profile grid band into the paper space of the active AutoCAD drawing. The band has a
' border, begin and end station labels, map line labels, horizontal elevation lines with labels,
' vertical station lines with half-station lines, and station equation markers. Settings are read
' through an ADODB connection to DwgDB, which stays open until the text style reads are done.
' Every point is offset from pt1 and the corners derived from it, so those must be computed before
' anything is drawn. Each entity gets the same extended data, and when bViewportScale is off,
' station distances and the remainder test are divided by the row's Scale. The textstyle system
' variable is saved near the start and restored at the end.
Imports Microsoft.Win32
Imports System.Math
Imports Microsoft.VisualBasic.FileIO.FileSystem
Imports Autodesk.AutoCAD.Interop
Imports Autodesk.AutoCAD.Interop.Common

Partial Public Class glbDraw


    ''' <summary>
    ''' X and Y are the base point, dist is the band width in paper units, and i is stored in the
    ''' extended data. With grid 2 the band is shifted right by begSta minus the row's Beg_Sta, and
    ''' the far map line label sits outside the right edge. SF is ByRef, so the caller's variable
    ''' also becomes 1 when bViewportScale is off. numerrs grows by one when the band holds one
    ''' major elevation space or none. sht must supply Scale, Beg_Sta, End_Sta, Beg_StaEq and
    ''' End_StaEq. The function returns no value.
    ''' </summary>
    Public Function DrawPSSplitGrid(ByRef X As Double, ByRef Y As Double, ByRef dist As Double, ByRef i As Integer, ByRef SF As Double, _
                                    ByVal begSta As Double, ByVal endSta As Double,
                                    ByRef numerrs As Long, ByVal grid As Integer, ByVal sht As DataRow)

        ' Create work arrays to draw CAD LINES and POLYLINES
        Dim wrkPt(0 To 2) As Double

        ' pt1 is the reference point below the band, pt2 is the band's bottom-left corner, and pt3
        ' is the mid-height point on the left used for the first map line label.
        Dim pt1, pt2, pt3 As Object
        Dim profTopPt1 As Object
        ' gridLinePoint1 and gridLinePoint2 are the bottom-right and top-right corners, found by
        ' offsetting pt2 and profTopPt1 by dist at angle 0.
        Dim gridLinePoint1 As Object
        Dim gridLinePoint2 As Object
        Dim profGridMLTextPt As Object
        ' profAhGridPt is built from the left top corner and profBkGridPt from the right top
        ' corner; they hold the two end station labels.
        Dim profAhGridPt As Object
        Dim profBkGridPt As Object
        Dim profGridTextPt As Object
        ' Right-hand elevation labels sit 1.65 text heights to the right of the band's right edge.
        Dim elevTextRightPt As Object

        ' Points used for the elevation (horizontal) grid lines
        Dim elevLinePt1 As Object
        ' Each pass of the elevation loop moves elevLinePt1 and elevLinePt2 up the left and right
        ' edges by one major space; minorLinePt1 and minorLinePt2 step through the space in
        ' between.
        Dim elevLinePt2 As Object
        Dim minorLinePt1 As Object
        Dim minorLinePt2 As Object

        ' Points used for the station (vertical) grid lines
        Dim staLinePt1 As Object
        ' staLinePt1 and staLinePt2 are the bottom and top of the current station line.
        ' staTextBase is the label point dropped to the band's bottom when ScaleSta is off.
        ' microPt1 and microPt2 hold the half-station line.
        Dim staLinePt2 As Object
        Dim microPt1 As Object
        Dim microPt2 As Object
        Dim staTextPt As Object
        Dim staTextBase As Object

        ' Declare AutoCAD objects to be drawn
        Dim profLL As Autodesk.AutoCAD.Interop.Common.AcadLine
        Dim oAcadObj As Object
        Dim oAcadText As Autodesk.AutoCAD.Interop.Common.AcadText
        Dim oAcadText2 As Autodesk.AutoCAD.Interop.Common.AcadText
        Dim profText As Object

        Dim profTextString As String

        ' ST_LGRDL comes from the MajorGrid setting and carries the left and right edges and the
        ' major lines. ST_UGRDL comes from MinorGrid and carries the top and bottom edges and the
        ' minor lines. ST_PGRDLTEXT is only created as a layer; the labels take their layer from
        ' the text styles.
        Dim ST_LGRDL As String
        Dim ST_UGRDL As String
        Dim ST_PGRDLTEXT As String

        Dim ST_GRIDSTAFONT As String

        Dim BkBmper As String
        Dim stafmt As String

        Dim textstylereg As Object

        ' AcadElevApp holds the YAxisSuffix setting and AcadStaApp holds YAxisPrefix; each
        ' elevation label is AcadStaApp, then the number, then AcadElevApp.
        Dim AcadElevApp As String
        Dim AcadStaApp As String

        ' When ScaleSta is on, station labels sit 1.5 text heights off the top edge; when it is
        ' off, they are dropped to the band's bottom edge.
        Dim ScaleSta As Boolean

        Dim sMLPrefix As String

        Dim textstyle As BSD_TextStyle
        Dim mltextstyle As BSD_TextStyle
        ' Style ids are read with -1 as their default and resolved through glbu1.GetTextStyle.
        Dim lStaStyle As Long
        Dim lMLStyle As Long

        Dim ProfOffset As Double
        Dim ProfVspace As Double
        ' ProfHspace is the station distance between major vertical lines. ProfVspace is the
        ' elevation distance between major horizontal lines; it is multiplied by ShtPScale to get
        ' a drawing distance.
        Dim ProfHspace As Double
        Dim CurSta As Double
        Dim bshowmicro As Boolean

        ' ShtPScale turns elevation units into paper distance. It is the SheetExtract Scale
        ' setting divided by VerScale, and is also divided by the row's Scale when bViewportScale
        ' is off.
        Dim ShtPScale As Double

        ' ElevGapLeft and ElevGapRight choose which sides get elevation labels; ElevationBoth
        ' switches on both.
        Dim ElevGapLeft As Boolean
        Dim ElevGapRight As Boolean
        Dim ElevGapBoth As Boolean
        Dim ps_ProfGridNo As Object
        Dim uscale As Double
        ' lMajorGridLines is read from the MinorGridLN setting and is the count of minor lines
        ' between two major lines, so each major space is split into lMajorGridLines + 1 parts.
        Dim lMajorGridLines As Integer

        ' ProfDInc is glbShtMaxEl - glbShtMinEl rounded to tens, or to hundreds when VerScale is
        ' 1000 or more; it is subtracted from elevSpan.
        Dim ProfDInc As Double

        ' mTxtAngle is either 0 or 135, and station labels are offset at mTxtAngle + 90 degrees.
        Dim mTxtAngle As Double

        ' bIsEqn (CBMLProfile) enables the map line labels. bApplyEQ (EQGrid), when equations
        ' exist, bumps station labels and draws equation markers. eqstaoff (StaOFF) suppresses
        ' every station and map line label together with the staOff shift, but not the elevation
        ' labels.
        Dim bIsEqn As Boolean
        Dim bApplyEQ As Boolean
        Dim eqstaoff As Boolean

        ' begStaEq and endStaEq come from the row's Beg_StaEq and End_StaEq. They bound which
        ' equations are drawn and feed the end labels when equations apply.
        Dim begStaEq As Object
        Dim endStaEq As Object
        Dim sAhText As String
        Dim sBkText As String
        Dim staBeg As Double
        Dim staEnd As Double
        Dim shtBegSta As Double
        Dim shtEndSta As Double
        ' staDir is 0 radians when bDir is set and D2R(180) otherwise; station lines, half-station
        ' lines and equation markers step along it.
        Dim staDir As Double

        Dim profLength As Object
        Dim profHeight As Object
        Dim numElevGrids As Object
        ' Both counts come from Fix, so a partial last space is not counted.
        Dim numStaGrids As Object
        Dim firstStaDist As Object
        ' firstStaDist is the station distance from begSta up to the next multiple of ProfHspace;
        ' firstStaDistScaled is the same distance divided by the row's Scale.
        Dim firstStaDistScaled As Object

        Dim iElev As Object
        Dim iMinor As Object
        Dim iSta As Object

        ' minorSpace and numRemain size the minor lines that fill the top; elevSpan and curElev
        ' set the first elevation label at the bottom.
        Dim minorSpace As Double
        Dim numRemain As Integer
        Dim elevSpan As Integer
        Dim curElev As Double
        Dim elevText As String

        ' Extended data attached to every entity drawn
        Dim tyint1(3) As Short
        ' Group code 1001 carries the registered application name, and each 1000 entry carries a
        ' value: the DwgDB string, alignID and the band index i. Every SetXData call below passes
        ' these same two arrays.
        Dim tyvar1(3) As Object
        tyint1(0) = 1001
        tyvar1(0) = "AD_SHT032404PROFBAND"
        tyint1(1) = 1000
        tyvar1(1) = DwgDB
        tyint1(2) = 1000
        tyvar1(2) = alignID
        tyint1(3) = 1000
        tyvar1(3) = i

        Dim conn As New ADODB.Connection
        ' DwgDB serves as the connection string; every GetSettingsBatch call shares this
        ' connection until it is closed after the text style reads.
        conn.Open(DwgDB)

        ' fvalue, dval and nval are passed to every settings read, next to each read's own
        ' default.
        Const fvalue As Object = False
        Const dval As String = "<DEFAULT>"
        Const nval As String = "<NA>"

        '-----------------------------------------------------------------------------------
        '   Fetch the elevation label settings
        '
        ElevGapLeft = US.GetSettingsBatch(conn, "AlignmentDB", "ProfExtract", "ElevationLeft", fvalue, dval, nval)
        ElevGapRight = US.GetSettingsBatch(conn, "AlignmentDB", "ProfExtract", "ElevationRight", fvalue, dval, nval)
        ' ElevationBoth defaults to True, so unless it is stored as false, both sides are labelled
        ' whatever ElevationLeft and ElevationRight hold.
        ElevGapBoth = US.GetSettingsBatch(conn, "AlignmentDB", "ProfExtract", "ElevationBoth", True, dval, nval)
        If ElevGapBoth = True Then
            ElevGapLeft = True
            ElevGapRight = True
        End If


        ' Every entity below is added to this document's PaperSpace, and its textstyle variable is
        ' the one saved and later restored.
        ThisDrawing = Autodesk.AutoCAD.ApplicationServices.DocumentExtension.GetAcadDocument(Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument)

        ' staOff lifts every station and end label by staOff * SF, unless eqstaoff is set.
        Dim staOff As Double = US.GetSettingsBatch(conn, "AlignmentDB", "ProfExtract", "StaOffset", "0.0", dval, nval)

        '-----------------------------------------------------------------------------------
        '   Fetch settings
        '
        Dim bDir As Boolean = US.GetSettingsBatch(conn, "AlignmentDB", "SheetExtract", "Direction", True, dval, nval)

        ' Remember the current text style so it can be restored
        textstylereg = ThisDrawing.GetVariable("textstyle")

        ST_GRIDSTAFONT = US.GetSettingsBatch(conn, "AlignmentDB", "ProfExtract", "GridStaFont", US.Default_Font, dval, nval)
        ST_LGRDL = US.GetSettingsBatch(conn, "AlignmentDB", "ProfExtract", "MajorGrid", "PROFILE-GRID1", dval, nval)
        ST_UGRDL = US.GetSettingsBatch(conn, "AlignmentDB", "ProfExtract", "MinorGrid", "PROFILE-GRID2", dval, nval)
        ST_PGRDLTEXT = US.GetSettingsBatch(conn, "AlignmentDB", "ProfExtract", "GridStaLayer", "PROFILE-TEXT", dval, nval)

        uscale = US.GetSettingsBatch(conn, "AlignmentDB", "ProfExtract", "VerScale", "200.0", dval, nval)

        ' Fetch the map line prefix for the sheet extraction
        sMLPrefix = US.GetSettingsBatch(conn, "AlignmentDB", "SheetExtract", "MLPrefix", "SHT. ", dval, nval)

        ' The default of 9 minor lines splits each major space into ten parts.
        lMajorGridLines = US.GetSettingsBatch(conn, "AlignmentDB", "ProfExtract", "MinorGridLN", "9", dval, nval)

        ProfVspace = US.GetSettingsBatch(conn, "AlignmentDB", "ProfExtract", "VSpace", "100.0", dval, nval)
        ProfHspace = US.GetSettingsBatch(conn, "AlignmentDB", "ProfExtract", "HSpace", "100", dval, nval)

        bshowmicro = US.GetSettingsBatch(conn, "AlignmentDB", "ProfExtract", "ShowHorGrid", True, dval, nval)

        ' This reads the same VerScale setting as uscale; it is the divisor in ShtPScale and the
        ' threshold that chooses the ProfDInc rounding.
        ps_ProfGridNo = US.GetSettingsBatch(conn, "AlignmentDB", "ProfExtract", "VerScale", "200.0", dval, nval)

        ' ShtNumber holds the SheetExtract Scale setting (default 400) and is the numerator of
        ' ShtPScale.
        Dim ShtNumber = US.GetSettingsBatch(conn, "AlignmentDB", "SheetExtract", "Scale", "400.0", dval, nval)
        bIsEqn = US.GetSettingsBatch(conn, "AlignmentDB", "SheetExtract", "CBMLProfile", fvalue, dval, nval)
        bApplyEQ = US.GetSettingsBatch(conn, "AlignmentDB", "ProfExtract", "EQGrid", fvalue, dval, nval)
        ScaleSta = US.GetSettingsBatch(conn, "AlignmentDB", "ProfExtract", "StaLocation", fvalue, dval, nval)
        eqstaoff = US.GetSettingsBatch(conn, "AlignmentDB", "ProfExtract", "StaOFF", fvalue, dval, nval)

        ' Fetch the grid elevation prefix and suffix
        AcadElevApp = US.GetSettingsBatch(conn, "AlignmentDB", "ProfExtract", "YAxisSuffix", "", dval, nval)
        AcadStaApp = US.GetSettingsBatch(conn, "AlignmentDB", "ProfExtract", "YAxisPrefix", "", dval, nval)


        ' Get the text style for the grid labels
        lStaStyle = US.GetSettings("AlignmentDB", "ProfExtract", "StationTextStyle", -1, dval, nval)
        ' textstyle sets height, angle, layer and justification for the end, station and elevation
        ' labels; mltextstyle does the same for the two map line labels.
        textstyle = glbu1.GetTextStyle(lStaStyle)
        lMLStyle = US.GetSettings("AlignmentDB", "ProfExtract", "MLStationTextStyle", -1, dval, nval)
        mltextstyle = glbu1.GetTextStyle(lMLStyle)
        '
        '-----------------------------------------------------------------------------------
        ' Make scale factor into "1" if we are not using viewport scaling
        '
        If bViewportScale = False Then SF = 1
        '
        '-----------------------------------------------------------------------------------

        conn.Close()


        '---------------------------------------------------------
        ' Set defaults
        '
        If IsDBNull(bshowmicro) = True Then bshowmicro = True
        If IsDBNull(bIsEqn) = True Then bIsEqn = True

        ' Example: a style angle of 90 gives mTxtAngle 135, so labels are offset at 225 degrees;
        ' an angle of 0 gives an offset at 90 degrees, straight up.
        If CDbl(textstyle.Angle) > 45 Then mTxtAngle = 90 + 45 Else mTxtAngle = 0

        If bViewportScale = True Then
            ' Example: a Scale setting of 400 with VerScale 200 gives ShtPScale 2, so a VSpace of
            ' 100 spans 200 paper units. A VerScale of zero or less leaves ShtPScale at 0, and the
            ' next line turns it into 1.
            If CDbl(ps_ProfGridNo) > 0 Then ShtPScale = CDbl(ShtNumber) / CDbl(ps_ProfGridNo)
            If ShtPScale <= 0 Then ShtPScale = 1

        Else
            ' Without viewport scaling, a row Scale of 40 turns that 2 into 0.05, and the fallback
            ' becomes 1 / Scale.
            If CDbl(ps_ProfGridNo) > 0 Then ShtPScale = CDbl(ShtNumber) / CDbl(ps_ProfGridNo) / CDbl(sht("Scale"))
            If ShtPScale <= 0 Then ShtPScale = 1 / CDbl(sht("Scale"))
        End If

        '---------------------------------------------------------
        If CDbl(ps_ProfGridNo) >= 1000 Then
            ' Example: a range of 470 to 520 gives Round(5) * 10 = 50 under VerScale 1000. At 1000
            ' or more it gives Round(0.5) * 100, and Math.Round sends that midpoint to the even
            ' value 0.
            ProfDInc = Round((glbShtMaxEl - glbShtMinEl) * 0.01) * 100
        Else
            ProfDInc = Round((glbShtMaxEl - glbShtMinEl) * 0.1) * 10
        End If
        '
        '------------------------------------------------------------------------
        ' sets values for text and coordinates required for the profile grids
        '

        ProfOffset = uscale

        ' Select the rounded or full decimal point 
        If OffPrec = 1 Then
            BkBmper = "####0.0'"
        ElseIf OffPrec = 2 Then
            BkBmper = "####0.00'"
        ElseIf OffPrec = 3 Then
            BkBmper = "####0.000'"
        ElseIf OffPrec = 4 Then
            BkBmper = "####0.0000'"
        ElseIf OffPrec = 5 Then
            BkBmper = "####0.00000'"
        Else
            BkBmper = "####0'"
        End If

        ' In these formats the plus sign is a literal placed two digits from the right, so 1234
        ' formats as 12+34, and with precision 1, 1234.5 formats as 12+34.5.
        If staprecision = 1 Then
            stafmt = "##0+00.0"
        ElseIf staprecision = 2 Then
            stafmt = "##0+00.00"
        ElseIf staprecision = 3 Then
            stafmt = "##0+00.000"
        ElseIf staprecision = 4 Then
            stafmt = "##0+00.0000"
        ElseIf staprecision = 5 Then
            stafmt = "##0+00.00000"
        Else
            stafmt = "##0+00"
        End If

        ' For ProjUnits 1 or 4 the plus sign moves three digits from the right (12345 becomes
        ' 12+345); ProfDInc is worked out again by the same rule.
        If ProjUnits = 1 Or ProjUnits = 4 Then
            If staprecision = 1 Then
                stafmt = "##0+000.0"
            ElseIf staprecision = 2 Then
                stafmt = "##0+000.00"
            ElseIf staprecision = 3 Then
                stafmt = "##0+000.000"
            ElseIf staprecision = 4 Then
                stafmt = "##0+000.0000"
            ElseIf staprecision = 5 Then
                stafmt = "##0+000.00000"
            Else
                stafmt = "##0+000"
            End If

            If CDbl(ps_ProfGridNo) >= 1000 Then
                ProfDInc = Round((glbShtMaxEl - glbShtMinEl) * 0.01) * 100
            Else
                ProfDInc = Round((glbShtMaxEl - glbShtMinEl) * 0.1) * 10
            End If
        End If


        '----------------------------------------------------------------------
        ' draws the major and minor grid lines for the profile

        Dim EQList As New EquationList
        Dim EquRecs As New List(Of EquationList)
        Dim bHasEquations As Boolean

        ' EquRecs is filled from the row's End_Sta, and an empty list turns off every equation
        ' bump and marker below.
        EQList.GetEquationList(EquRecs, sht("End_Sta"))

        bHasEquations = (EquRecs.Count > 0)

        ' sngBump holds a station plus the bump that GetCurrentBump returns for it.
        Dim sngBump As Double = 0

        wrkPt(0) = X
        wrkPt(1) = Y
        wrkPt(2) = 0

        ' Create the Major Grid Line
        pt1 = BSD_Acad_Utilities.PolarPoint(wrkPt, 0, (ActiveBorder.BdrDrwL * 0.5 + ActiveBorder.BdrDrwXD) * SF)

        ' Let's adjust the grid to the location of the dashes.
        ' The dashes are lined up with the top of the profile not the text.
        pt1 = BSD_Acad_Utilities.PolarPoint(pt1, D2R(180), (sht("End_Sta") - sht("Beg_Sta")) * 0.5)

        ' Before this, pt1 was moved right by half BdrDrwL plus BdrDrwXD (times SF), then left by
        ' half the row's station length, which is not scaled. Example: with Beg_Sta 1000 and
        ' End_Sta 1800 that left move is 400; with grid 2 and begSta 1400 this line moves pt1 back
        ' right by 400.
        If grid = 2 Then
            pt1 = BSD_Acad_Utilities.PolarPoint(pt1, 0.0, begSta - sht("Beg_Sta"))
        End If

        ' pt2 sits BdrProfYD * SF above pt1 and is the band's bottom-left corner.
        pt2 = BSD_Acad_Utilities.PolarPoint(pt1, D2R(90), ActiveBorder.BdrProfYD * SF)

        ' pt3 is at the band's mid-height, then moved half a text height to the left, where the
        ' left map line label goes.
        pt3 = BSD_Acad_Utilities.PolarPoint(pt1, D2R(90), (ActiveBorder.BdrProfYD + ActiveBorder.BdrProfH * 0.5) * SF)

        pt3 = BSD_Acad_Utilities.PolarPoint(pt3, D2R(180), CDbl(textstyle.Height) * SF * 0.5)

        ' profTopPt1 is the top-left corner, BdrProfYD + BdrProfH above pt1 (times SF).
        profTopPt1 = BSD_Acad_Utilities.PolarPoint(pt1, D2R(90), (ActiveBorder.BdrProfYD + ActiveBorder.BdrProfH) * SF)

        gridLinePoint1 = BSD_Acad_Utilities.PolarPoint(pt2, 0.0, dist)

        ' Map line text point on the far side of the grid
        If grid = 1 Then
            ' With grid 1 the far label sits 1.75 text heights inside the right edge; otherwise it
            ' sits 1.75 text heights outside it.
            profGridMLTextPt = BSD_Acad_Utilities.PolarPoint(pt3, 0.0, dist - CDbl(textstyle.Height) * 1.75 * SF)
        Else
            profGridMLTextPt = BSD_Acad_Utilities.PolarPoint(pt3, 0.0, dist + CDbl(textstyle.Height) * 1.75 * SF)
        End If

        ' Missing layers are created with color 0 and the Continuous linetype before any entity is
        ' placed on them.
        If Not BSD_Acad_Utilities.DoesLayerExist(ST_LGRDL) Then BSD_Acad_Utilities.CreateLayer(ST_LGRDL, 0, "Continuous")
        If Not BSD_Acad_Utilities.DoesLayerExist(ST_UGRDL) Then BSD_Acad_Utilities.CreateLayer(ST_UGRDL, 0, "Continuous")
        If Not BSD_Acad_Utilities.DoesLayerExist(ST_PGRDLTEXT) Then BSD_Acad_Utilities.CreateLayer(ST_PGRDLTEXT, 0, "Continuous")

        gridLinePoint2 = BSD_Acad_Utilities.PolarPoint(profTopPt1, 0.0, dist)

        '------------------------------------------------------------------
        ' Draw the border of the profile grid

        profLL = ThisDrawing.PaperSpace.AddLine(pt2, gridLinePoint1)
        ' The bottom edge and the top edge (next line group) go on the minor layer with ByLayer
        ' color; the left and right edges below go on the major layer and get no color set.
        profLL.color = ACAD_COLOR.acByLayer
        profLL.Layer = ST_UGRDL
        profLL.SetXData(tyint1, tyvar1)

        profLL = ThisDrawing.PaperSpace.AddLine(profTopPt1, gridLinePoint2)
        profLL.color = ACAD_COLOR.acByLayer
        profLL.Layer = ST_UGRDL
        profLL.SetXData(tyint1, tyvar1)

        profLL = ThisDrawing.PaperSpace.AddLine(pt2, profTopPt1)
        profLL.Layer = ST_LGRDL
        profLL.SetXData(tyint1, tyvar1)

        ' The right edge goes through a late-bound object, so its lowercase layer property is
        ' resolved at run time.
        oAcadObj = ThisDrawing.PaperSpace.AddLine(gridLinePoint1, gridLinePoint2)
        oAcadObj.layer = ST_LGRDL
        oAcadObj.SetXData(tyint1, tyvar1)

        '----------------------------------------------------------------------------------
        '  Locate the begin and end station labels
        '
        If ScaleSta = True Then
            profAhGridPt = BSD_Acad_Utilities.PolarPoint(profTopPt1, D2R(90), SF * CDbl(textstyle.Height) * 1.5)

            profBkGridPt = BSD_Acad_Utilities.PolarPoint(gridLinePoint2, D2R(90), SF * CDbl(textstyle.Height) * 1.5)

        Else
            ' The net move is down BdrProfH * SF: down by the band height plus half a text height,
            ' then up by half a text height. The left label lands at pt2's height and the right
            ' one at gridLinePoint1's.
            profAhGridPt = BSD_Acad_Utilities.PolarPoint(profTopPt1, D2R(270), (ActiveBorder.BdrProfH + CDbl(textstyle.Height) * 0.5) * SF)
            profAhGridPt = BSD_Acad_Utilities.PolarPoint(profAhGridPt, D2R(90), SF * CDbl(textstyle.Height) * 0.5)

            profBkGridPt = BSD_Acad_Utilities.PolarPoint(gridLinePoint2, D2R(270), (ActiveBorder.BdrProfH + CDbl(textstyle.Height) * 0.5) * SF)
            profBkGridPt = BSD_Acad_Utilities.PolarPoint(profBkGridPt, D2R(90), SF * CDbl(textstyle.Height) * 0.5)

        End If

        begStaEq = sht("Beg_StaEq")
        endStaEq = sht("End_StaEq")

        oAcadText = Nothing
        oAcadText2 = Nothing
        profText = Nothing

        ' With bDir off, stations run right to left, so the left label shows endSta and the right
        ' label shows begSta.
        If Not bDir Then
            sAhText = Format(endSta, stafmt)
            sBkText = Format(begSta, stafmt)
        Else
            sAhText = Format(begSta, stafmt)
            sBkText = Format(endSta, stafmt)
        End If

        ' When equations apply, both labels use the row's Beg_StaEq and End_StaEq plus their
        ' bumps, whatever bDir is.
        If bHasEquations And bApplyEQ Then
            sngBump = begStaEq + EQList.GetCurrentBump(begStaEq, EquRecs)
            sAhText = Format(sngBump, stafmt)
            sngBump = endStaEq + EQList.GetCurrentBump(endStaEq, EquRecs)
            sBkText = Format(sngBump, stafmt)
        End If

        If Not eqstaoff Then
            If staOff <> 0 Then
                profAhGridPt = BSD_Acad_Utilities.PolarPoint(profAhGridPt, D2R(90), staOff * SF)
                profBkGridPt = BSD_Acad_Utilities.PolarPoint(profBkGridPt, D2R(90), staOff * SF)
            End If

            ' The literal text NULL is removed from the formatted strings before they are drawn.
            sAhText = Replace(sAhText, "NULL", "")
            sBkText = Replace(sBkText, "NULL", "")

            oAcadText = ThisDrawing.PaperSpace.AddText(sAhText, profAhGridPt, CDbl(textstyle.Height) * SF)
            oAcadText2 = ThisDrawing.PaperSpace.AddText(sBkText, profBkGridPt, CDbl(textstyle.Height) * SF)

            ' Styles at 65 degrees or more are bottom-right aligned, styles under 0.01 degrees are
            ' bottom-centered, and others use the style's justification. TextAlignmentPoint is set
            ' after Alignment because AutoCAD places non-left-aligned text by that point.
            If CDbl(textstyle.Angle) >= 65 Then
                oAcadText.Alignment = AcAlignment.acAlignmentBottomRight
                oAcadText.TextAlignmentPoint = profAhGridPt
                oAcadText2.Alignment = AcAlignment.acAlignmentBottomRight
                oAcadText2.TextAlignmentPoint = profBkGridPt
            ElseIf CDbl(textstyle.Angle) < 0.01 Then
                oAcadText.Alignment = AcAlignment.acAlignmentBottomCenter
                oAcadText.TextAlignmentPoint = profAhGridPt
                oAcadText2.Alignment = AcAlignment.acAlignmentBottomCenter
                oAcadText2.TextAlignmentPoint = profBkGridPt
            Else
                oAcadText.Alignment = GetAcadTextAlignment(textstyle.Just, AcAlignment.acAlignmentLeft)
                oAcadText.TextAlignmentPoint = profAhGridPt
                oAcadText2.Alignment = GetAcadTextAlignment(textstyle.Just, AcAlignment.acAlignmentLeft)
                oAcadText2.TextAlignmentPoint = profBkGridPt
            End If

            ' Both labels take their layer, style name and rotation from textstyle; the angle is
            ' converted from degrees to radians.
            oAcadText.Layer = textstyle.Layer
            oAcadText.StyleName = textstyle.Name
            oAcadText.Rotation = D2R(CDbl(textstyle.Angle))
            oAcadText.SetXData(tyint1, tyvar1)

            oAcadText2.Layer = textstyle.Layer
            oAcadText2.StyleName = textstyle.Name
            oAcadText2.Rotation = D2R(CDbl(textstyle.Angle))
            oAcadText2.SetXData(tyint1, tyvar1)
        End If

        oAcadText = Nothing
        oAcadText2 = Nothing

        ' =================================================================================
        ' Draw the map line station labels
        staBeg = begSta
        staEnd = endSta

        ' staDir is set here and kept for the station lines and equation markers below.
        If Not bDir Then
            staDir = D2R(180)
            profTextString = sMLPrefix & Format(staEnd, stafmt)
        Else
            staDir = 0
            profTextString = sMLPrefix & Format(staBeg, stafmt)
        End If

        ' The left map line label sits at pt3, rotated 90 degrees and sized by mltextstyle.
        If bIsEqn Then
            If Not eqstaoff Then
                profTextString = Replace(profTextString, "NULL", "")
                oAcadText = ThisDrawing.PaperSpace.AddText(profTextString, pt3, CDbl(mltextstyle.Height) * SF)
                oAcadText.Alignment = GetAcadTextAlignment(mltextstyle.Just, AcAlignment.acAlignmentLeft)
                oAcadText.TextAlignmentPoint = pt3
                oAcadText.Rotation = D2R(90)
                oAcadText.Layer = mltextstyle.Layer
                oAcadText.StyleName = mltextstyle.Name
                oAcadText.SetXData(tyint1, tyvar1)
                oAcadText = Nothing
            End If
        End If

        ' The right map line label shows the other end station, so which end appears on which side
        ' follows bDir.
        If Not bDir Then
            staDir = D2R(180)
            profTextString = sMLPrefix & Format(staBeg, stafmt)
        Else
            staDir = 0
            profTextString = sMLPrefix & Format(staEnd, stafmt)
        End If

        If bIsEqn And Not eqstaoff Then
            profTextString = Replace(profTextString, "NULL", "")
            profText = ThisDrawing.PaperSpace.AddText(profTextString, profGridMLTextPt, CDbl(mltextstyle.Height) * SF)
            profText.Alignment = GetAcadTextAlignment(mltextstyle.Just, AcAlignment.acAlignmentLeft)
            profText.TextAlignmentPoint = profGridMLTextPt
            profText.rotation = D2R(90)
            profText.layer = mltextstyle.Layer
            profText.StyleName = mltextstyle.Name
            profText.SetXData(tyint1, tyvar1)
        End If

        profText = Nothing

        ' Grid station labels always show whole stations; the decimals chosen earlier apply only
        ' to the end labels and map line labels.
        stafmt = "##0+00"
        If ProjUnits = 1 Or ProjUnits = 4 Then stafmt = "##0+000"

        glbu1.calc_shtProf(begSta, endSta, True, False)

        shtBegSta = begSta
        shtEndSta = endSta

        ' Example: begSta 1030, endSta 1850 and HSpace 100 give a length of 820 and 8 grids.
        ' Without viewport scaling both values are divided by Scale, which gives the same count.
        If bViewportScale = True Then
            profLength = shtEndSta - shtBegSta
            numStaGrids = Fix(profLength / ProfHspace)
        Else
            profLength = (shtEndSta - shtBegSta) / CDbl(sht("Scale"))
            numStaGrids = Fix(profLength / (ProfHspace / CDbl(sht("Scale"))))
        End If

        ' Example: BdrProfH 500 with SF 1, VSpace 100 and ShtPScale 2 gives Fix(2.5) = 2 major
        ' spaces.
        profHeight = ActiveBorder.BdrProfH * SF
        numElevGrids = Fix(profHeight / (ProfVspace * ShtPScale))

        ' The warning is logged and drawing continues; with a count of 0 the loop below is
        ' skipped, but the bottom elevation labels are still drawn.
        If numElevGrids <= 1 Then
            numerrs = numerrs + 1
            glbu1.Write_Error_Log("Profile Grid Vertical Space is Too High! Profile May Go Outside of Your Profile Band!", 0, 0)
        End If

        '----------------------------------------------------------------------
        ' Draw the elevation grid lines and labels
        elevLinePt1 = BSD_Acad_Utilities.PolarPoint(pt2, D2R(90), 0.0)
        ' The two points start at the bottom-left and bottom-right corners and climb from there.
        elevLinePt2 = BSD_Acad_Utilities.PolarPoint(gridLinePoint1, D2R(90), 0.0)

        ' shtProfStPt keeps the band's bottom-left corner; its Y value is the base for the
        ' top-edge checks below.
        shtProfStPt(0) = elevLinePt1(0)
        shtProfStPt(1) = elevLinePt1(1)
        shtProfStPt(2) = 0

        ' Example: ProfH 500, ShtPScale 2 and ProfDInc 50 give Round(25) * 10 - 50 = 200. With a
        ' minimum elevation of 470, curElev is then Round(37) * 10 = 370, the bottom label.
        elevSpan = Round(Fix(profHeight / ShtPScale) * 0.1) * 10 - ProfDInc
        curElev = Round((Round(glbShtMinEl) - elevSpan * 0.5) * 0.1) * 10

        ' The left label sits 1.65 text heights left of the line start, computed with AutoCAD's
        ' own Utility.PolarPoint.
        profGridTextPt = ThisDrawing.Utility.PolarPoint(elevLinePt1, D2R(180), SF * CDbl(textstyle.Height) * 1.65)
        ' The "###0" format gives whole numbers, so 370 prints as 370.
        elevText = Format(curElev, "###0")

        If ElevGapLeft Then
            oAcadText = ThisDrawing.PaperSpace.AddText(AcadStaApp & elevText & AcadElevApp, profGridTextPt, CDbl(textstyle.Height) * SF)
            oAcadText.Alignment = GetAcadTextAlignment(textstyle.Just, AcAlignment.acAlignmentLeft)
            oAcadText.TextAlignmentPoint = profGridTextPt
            oAcadText.Layer = textstyle.Layer
            oAcadText.StyleName = textstyle.Name
            oAcadText.SetXData(tyint1, tyvar1)
            oAcadText = Nothing
        End If

        If ElevGapRight Then
            elevTextRightPt = BSD_Acad_Utilities.PolarPoint(elevLinePt2, D2R(0), SF * CDbl(textstyle.Height) * 1.65)
            oAcadText = ThisDrawing.PaperSpace.AddText(AcadStaApp & elevText & AcadElevApp, elevTextRightPt, CDbl(textstyle.Height) * SF)
            oAcadText.Alignment = GetAcadTextAlignment(textstyle.Just, AcAlignment.acAlignmentLeft)
            oAcadText.TextAlignmentPoint = elevTextRightPt
            oAcadText.Layer = textstyle.Layer
            oAcadText.StyleName = textstyle.Name
            oAcadText.SetXData(tyint1, tyvar1)
            oAcadText = Nothing
        End If

        If numElevGrids > 0 Then
            ' Each pass draws the minor lines of one major space, then the major line at its top,
            ' then that line's labels.
            For iElev = 1 To numElevGrids
                ' DoEvents lets pending window messages run during these long loops.
                System.Windows.Forms.Application.DoEvents()

                ' The first minor line sits one part above the current major line. Example: VSpace
                ' 100, ShtPScale 2 and 9 minor lines give parts of 20, minor lines at 20 to 180,
                ' and the next major line at 200.
                minorLinePt1 = BSD_Acad_Utilities.PolarPoint(elevLinePt1, D2R(90), ProfVspace * ShtPScale * (1 / (lMajorGridLines + 1)))
                minorLinePt2 = BSD_Acad_Utilities.PolarPoint(elevLinePt2, D2R(90), ProfVspace * ShtPScale * (1 / (lMajorGridLines + 1)))

                ' Minor grid lines between the major lines
                For iMinor = 1 To lMajorGridLines
                    System.Windows.Forms.Application.DoEvents()
                    profLL = Nothing
                    profLL = ThisDrawing.PaperSpace.AddLine(minorLinePt1, minorLinePt2)
                    profLL.Layer = ST_UGRDL
                    profLL.SetXData(tyint1, tyvar1)
                    profLL = Nothing

                    minorLinePt1 = BSD_Acad_Utilities.PolarPoint(minorLinePt1, D2R(90), ProfVspace * ShtPScale * (1 / (lMajorGridLines + 1)))
                    minorLinePt2 = BSD_Acad_Utilities.PolarPoint(minorLinePt2, D2R(90), ProfVspace * ShtPScale * (1 / (lMajorGridLines + 1)))
                Next

                ' Major grid line
                elevLinePt1 = BSD_Acad_Utilities.PolarPoint(elevLinePt1, D2R(90), ProfVspace * ShtPScale)
                ' The major line moves up one full space and is drawn on the major layer.
                elevLinePt2 = BSD_Acad_Utilities.PolarPoint(elevLinePt2, D2R(90), ProfVspace * ShtPScale)

                profLL = Nothing
                profLL = ThisDrawing.PaperSpace.AddLine(elevLinePt1, elevLinePt2)
                profLL.Layer = ST_LGRDL
                profLL.SetXData(tyint1, tyvar1)
                profLL = Nothing

                ' The label value steps by VSpace in elevation units while the line moves VSpace *
                ' ShtPScale, so labels read 370, 470, 570.
                curElev += ProfVspace

                profGridTextPt = ThisDrawing.Utility.PolarPoint(elevLinePt1, D2R(180), SF * CDbl(textstyle.Height) * 1.65)
                elevText = Format(curElev, "###0")

                If ElevGapLeft Then
                    oAcadText = ThisDrawing.PaperSpace.AddText(AcadStaApp & elevText & AcadElevApp, profGridTextPt, CDbl(textstyle.Height) * SF)
                    oAcadText.Alignment = GetAcadTextAlignment(textstyle.Just, AcAlignment.acAlignmentLeft)
                    oAcadText.TextAlignmentPoint = profGridTextPt
                    oAcadText.Layer = textstyle.Layer
                    oAcadText.StyleName = textstyle.Name
                    oAcadText.SetXData(tyint1, tyvar1)
                    oAcadText = Nothing
                End If

                If ElevGapRight Then
                    elevTextRightPt = BSD_Acad_Utilities.PolarPoint(elevLinePt2, D2R(0), SF * CDbl(textstyle.Height) * 1.65)
                    oAcadText = ThisDrawing.PaperSpace.AddText(AcadStaApp & elevText & AcadElevApp, elevTextRightPt, CDbl(textstyle.Height) * SF)
                    oAcadText.Alignment = GetAcadTextAlignment(textstyle.Just, AcAlignment.acAlignmentLeft)
                    oAcadText.TextAlignmentPoint = elevTextRightPt
                    oAcadText.Layer = textstyle.Layer
                    oAcadText.StyleName = textstyle.Name
                    oAcadText.SetXData(tyint1, tyvar1)
                    oAcadText = Nothing
                End If
            Next

            ' Fill the remaining space at the top with minor grid lines
            If bViewportScale = True Then
                ' After the loop, elevLinePt1 and elevLinePt2 sit on the last major line, and the
                ' top fill starts from there.
                If numElevGrids * ProfVspace * ShtPScale < profHeight Then
                    minorSpace = ProfVspace / (lMajorGridLines + 1)
                    ' Example: band height 500, two major spaces, VSpace 100 and ShtPScale 2 give
                    ' Fix(100 / (10 * 2)) = 5 candidate lines. The top-edge check below stops
                    ' any that would rise past the top.
                    numRemain = Fix((profHeight - numElevGrids * ProfVspace * ShtPScale) / (minorSpace * ShtPScale))
                    If numRemain > 0 Then
                        minorLinePt1 = BSD_Acad_Utilities.PolarPoint(elevLinePt1, D2R(90), ProfVspace * ShtPScale * (1 / (lMajorGridLines + 1)))
                        minorLinePt2 = BSD_Acad_Utilities.PolarPoint(elevLinePt2, D2R(90), ProfVspace * ShtPScale * (1 / (lMajorGridLines + 1)))
                        For iMinor = 1 To numRemain
                            System.Windows.Forms.Application.DoEvents()
                            ' The test is strict, so a line whose Y equals the top edge is still
                            ' drawn, on top of the border line.
                            If minorLinePt1(1) > shtProfStPt(1) + profHeight Then Exit For
                            profLL = Nothing
                            profLL = ThisDrawing.PaperSpace.AddLine(minorLinePt1, minorLinePt2)
                            profLL.Layer = ST_UGRDL
                            profLL.SetXData(tyint1, tyvar1)

                            minorLinePt1 = BSD_Acad_Utilities.PolarPoint(minorLinePt1, D2R(90), ProfVspace * ShtPScale * (1 / (lMajorGridLines + 1)))
                            minorLinePt2 = BSD_Acad_Utilities.PolarPoint(minorLinePt2, D2R(90), ProfVspace * ShtPScale * (1 / (lMajorGridLines + 1)))
                        Next
                    End If
                End If
            Else
                    ' Without viewport scaling, the used height and minorSpace are divided by the
                    ' row's Scale, while the lines still step by VSpace * ShtPScale /
                    ' (lMajorGridLines + 1); the top-edge check limits how far they go.
                    If numElevGrids * ProfVspace / CDbl(sht("Scale")) < profHeight Then
                        minorSpace = ProfVspace / CDbl(sht("Scale")) / (lMajorGridLines + 1)
                        numRemain = Fix((profHeight - numElevGrids * ProfVspace / CDbl(sht("Scale"))) / (minorSpace * ShtPScale))
                        If numRemain > 0 Then
                            minorLinePt1 = BSD_Acad_Utilities.PolarPoint(elevLinePt1, D2R(90), ProfVspace * ShtPScale * (1 / (lMajorGridLines + 1)))
                            minorLinePt2 = BSD_Acad_Utilities.PolarPoint(elevLinePt2, D2R(90), ProfVspace * ShtPScale * (1 / (lMajorGridLines + 1)))
                            For iMinor = 1 To numRemain
                                System.Windows.Forms.Application.DoEvents()
                                If minorLinePt1(1) > shtProfStPt(1) + profHeight Then Exit For
                                profLL = Nothing
                                profLL = ThisDrawing.PaperSpace.AddLine(minorLinePt1, minorLinePt2)
                                profLL.Layer = ST_UGRDL
                                profLL.SetXData(tyint1, tyvar1)

                                minorLinePt1 = BSD_Acad_Utilities.PolarPoint(minorLinePt1, D2R(90), ProfVspace * ShtPScale * (1 / (lMajorGridLines + 1)))
                                minorLinePt2 = BSD_Acad_Utilities.PolarPoint(minorLinePt2, D2R(90), ProfVspace * ShtPScale * (1 / (lMajorGridLines + 1)))
                            Next
                        End If
                    End If
            End If
        End If

        ' =================================================================================
        ' Draw the station grid lines and labels
        If numStaGrids > 0 Then
            ' Each pass draws the station line one ProfHspace further on; the first pass also
            ' places the first full station before that step.
            For iSta = 1 To numStaGrids
                System.Windows.Forms.Application.DoEvents()

                If iSta = 1 Then
                    ' Distance from the sheet start to the first full station
                    firstStaDist = (1 - (begSta / ProfHspace - Fix(begSta / ProfHspace))) * ProfHspace
                    ' Example: begSta 1030 with HSpace 100 gives 10.3 - 10 = 0.3, so the distance
                    ' is 70 and the first line falls at 1100. A begSta of exactly 1000 gives 100,
                    ' so no line lands on the band's edge.
                    If Not bViewportScale Then firstStaDistScaled = (1 - (begSta / ProfHspace - Fix(begSta / ProfHspace))) * ProfHspace / CDbl(sht("Scale"))

                    ' With bDir the lines start at the left edge and move right; otherwise they
                    ' start at the right edge and move left along staDir.
                    If bViewportScale Then
                        If bDir Then
                            staLinePt1 = BSD_Acad_Utilities.PolarPoint(pt2, staDir, firstStaDist)
                            staLinePt2 = BSD_Acad_Utilities.PolarPoint(profTopPt1, staDir, firstStaDist)
                        Else
                            staLinePt1 = BSD_Acad_Utilities.PolarPoint(gridLinePoint1, staDir, firstStaDist)
                            staLinePt2 = BSD_Acad_Utilities.PolarPoint(gridLinePoint2, staDir, firstStaDist)
                        End If
                    Else
                        If bDir Then
                            staLinePt1 = BSD_Acad_Utilities.PolarPoint(pt2, staDir, firstStaDistScaled)
                            staLinePt2 = BSD_Acad_Utilities.PolarPoint(profTopPt1, staDir, firstStaDistScaled)
                        Else
                            staLinePt1 = BSD_Acad_Utilities.PolarPoint(gridLinePoint1, staDir, firstStaDistScaled)
                            staLinePt2 = BSD_Acad_Utilities.PolarPoint(gridLinePoint2, staDir, firstStaDistScaled)
                        End If
                    End If

                    ' The label point is found in the same way as the end labels: either 1.5 text
                    ' heights off the top, or dropped to the band's bottom edge.
                    If ScaleSta Then
                        staTextPt = BSD_Acad_Utilities.PolarPoint(staLinePt2, D2R(mTxtAngle + 90), SF * CDbl(textstyle.Height) * 1.5)
                    Else
                        staTextBase = BSD_Acad_Utilities.PolarPoint(staLinePt2, D2R(270), (ActiveBorder.BdrProfH + CDbl(textstyle.Height) * 0.5) * SF)
                        staTextPt = BSD_Acad_Utilities.PolarPoint(staTextBase, D2R(mTxtAngle + 90), SF * CDbl(textstyle.Height) * 0.5)
                    End If

                    oAcadText = Nothing
                    ' CurSta is in station units and is not scaled; in the example it is 1030 + 70
                    ' = 1100.
                    CurSta = begSta + firstStaDist
                    profTextString = Format(CurSta, stafmt)

                    If bHasEquations And bApplyEQ Then
                        sngBump = CurSta + EQList.GetCurrentBump(CurSta, EquRecs)
                        profTextString = Format(sngBump, stafmt)
                    End If

                    If Not eqstaoff Then
                        If staOff <> 0 Then
                            staTextPt = BSD_Acad_Utilities.PolarPoint(staTextPt, D2R(90), staOff * SF)
                        End If
                        profTextString = Replace(profTextString, "NULL", "")
                        oAcadText = ThisDrawing.PaperSpace.AddText(profTextString, staTextPt, CDbl(textstyle.Height) * SF)
                        ' Alignment follows the same angle thresholds as the end labels.
                        If CDbl(textstyle.Angle) >= 65 Then
                            oAcadText.Alignment = AcAlignment.acAlignmentBottomRight
                            oAcadText.TextAlignmentPoint = staTextPt
                        ElseIf CDbl(textstyle.Angle) < 0.01 Then
                            oAcadText.Alignment = AcAlignment.acAlignmentBottomCenter
                            oAcadText.TextAlignmentPoint = staTextPt
                        Else
                            oAcadText.Alignment = GetAcadTextAlignment(textstyle.Just, AcAlignment.acAlignmentLeft)
                            oAcadText.TextAlignmentPoint = staTextPt
                        End If
                        oAcadText.Layer = textstyle.Layer
                        oAcadText.StyleName = textstyle.Name
                        oAcadText.Rotation = D2R(CDbl(textstyle.Angle))
                        oAcadText.SetXData(tyint1, tyvar1)
                        ' Update redraws this text entity.
                        oAcadText.Update()
                    End If

                    oAcadText = Nothing
                    profLL = Nothing
                    ' The first station line is drawn without the End_Sta check that the later
                    ' lines get.
                    profLL = ThisDrawing.PaperSpace.AddLine(staLinePt1, staLinePt2)
                    profLL.Layer = ST_LGRDL
                    profLL.SetXData(tyint1, tyvar1)

                    ' Minor station line behind the first station line
                    If bshowmicro Then
                        If bViewportScale Then
                            ' The half-station line behind the first station is drawn only when at
                            ' least half a space fits: 70 > 50 draws one at 1050, while 30 would
                            ' not.
                            If firstStaDist > ProfHspace * 0.5 Then
                                microPt1 = BSD_Acad_Utilities.PolarPoint(staLinePt1, staDir + D2R(180), ProfHspace * 0.5)
                                microPt2 = BSD_Acad_Utilities.PolarPoint(staLinePt2, staDir + D2R(180), ProfHspace * 0.5)
                                profLL = Nothing
                                profLL = ThisDrawing.PaperSpace.AddLine(microPt1, microPt2)
                                profLL.Layer = ST_UGRDL
                                profLL.SetXData(tyint1, tyvar1)
                                profLL = Nothing
                            End If
                        Else
                            If firstStaDistScaled > ProfHspace / CDbl(sht("Scale")) * 0.5 Then
                                microPt1 = BSD_Acad_Utilities.PolarPoint(staLinePt1, staDir + D2R(180), ProfHspace / sht("Scale") * 0.5)
                                microPt2 = BSD_Acad_Utilities.PolarPoint(staLinePt2, staDir + D2R(180), ProfHspace / sht("Scale") * 0.5)
                                profLL = Nothing
                                profLL = ThisDrawing.PaperSpace.AddLine(microPt1, microPt2)
                                profLL.Layer = ST_UGRDL
                                profLL.SetXData(tyint1, tyvar1)
                                profLL = Nothing
                            End If
                        End If
                    End If
                End If

                ' Every pass, the first included, advances one space, so the first pass draws two
                ' station lines (1100 and 1200 in the example).
                If bViewportScale Then
                    staLinePt1 = BSD_Acad_Utilities.PolarPoint(staLinePt1, staDir, ProfHspace)
                    staLinePt2 = BSD_Acad_Utilities.PolarPoint(staLinePt2, staDir, ProfHspace)
                Else
                    staLinePt1 = BSD_Acad_Utilities.PolarPoint(staLinePt1, staDir, ProfHspace / CDbl(sht("Scale")))
                    staLinePt2 = BSD_Acad_Utilities.PolarPoint(staLinePt2, staDir, ProfHspace / CDbl(sht("Scale")))
                End If

                If ScaleSta Then
                    staTextPt = BSD_Acad_Utilities.PolarPoint(staLinePt2, D2R(mTxtAngle + 90), SF * CDbl(textstyle.Height) * 1.5)
                Else
                    staTextBase = BSD_Acad_Utilities.PolarPoint(staLinePt2, D2R(270), (ActiveBorder.BdrProfH + CDbl(textstyle.Height) * 0.5) * SF)
                    staTextPt = BSD_Acad_Utilities.PolarPoint(staTextBase, D2R(mTxtAngle + 90), SF * CDbl(textstyle.Height) * 0.5)
                End If

                ' In the example with 8 passes, CurSta runs through 1200 to 1900.
                CurSta += ProfHspace
                profTextString = Format(CurSta, stafmt)

                If bHasEquations And bApplyEQ Then
                    sngBump = CurSta + EQList.GetCurrentBump(CurSta, EquRecs)
                    profTextString = Format(sngBump, stafmt)
                End If

                oAcadText = Nothing

                ' The test uses the row's End_Sta, not the endSta argument. With End_Sta 1850,
                ' 1900 is skipped, so the major lines run from 1100 to 1800.
                If CurSta < sht("End_Sta") Then
                    If Not eqstaoff Then
                        If staOff <> 0 Then
                            staTextPt = BSD_Acad_Utilities.PolarPoint(staTextPt, D2R(90), staOff * SF)
                        End If
                        profTextString = Replace(profTextString, "NULL", "")
                        oAcadText = ThisDrawing.PaperSpace.AddText(profTextString, staTextPt, CDbl(textstyle.Height) * SF)
                        If CDbl(textstyle.Angle) >= 65 Then
                            oAcadText.Alignment = AcAlignment.acAlignmentBottomRight
                            oAcadText.TextAlignmentPoint = staTextPt
                        ElseIf CDbl(textstyle.Angle) < 0.01 Then
                            oAcadText.Alignment = AcAlignment.acAlignmentBottomCenter
                            oAcadText.TextAlignmentPoint = staTextPt
                        Else
                            oAcadText.Alignment = GetAcadTextAlignment(textstyle.Just, AcAlignment.acAlignmentLeft)
                            oAcadText.TextAlignmentPoint = staTextPt
                        End If
                        oAcadText.Layer = textstyle.Layer
                        oAcadText.StyleName = textstyle.Name
                        oAcadText.Rotation = D2R(CDbl(textstyle.Angle))
                        oAcadText.SetXData(tyint1, tyvar1)
                        oAcadText.Update()
                    End If

                    oAcadText = Nothing
                    profLL = Nothing
                    profLL = ThisDrawing.PaperSpace.AddLine(staLinePt1, staLinePt2)
                    profLL.Layer = ST_LGRDL
                    profLL.SetXData(tyint1, tyvar1)
                    profLL = Nothing
                End If

                ' Minor station line halfway between the major lines
                If bshowmicro Then
                    ' The loop ends as soon as CurSta passes the sheet's End_Sta.
                    If CurSta > sht("End_Sta") Then Exit For

                    ' The half-station line falls halfway back toward the previous line, for
                    ' example 1150 after 1200. It is still drawn when CurSta equals End_Sta
                    ' exactly, where the major line was skipped.
                    If bViewportScale Then
                        microPt1 = BSD_Acad_Utilities.PolarPoint(staLinePt1, staDir + D2R(180), ProfHspace * 0.5)
                        microPt2 = BSD_Acad_Utilities.PolarPoint(staLinePt2, staDir + D2R(180), ProfHspace * 0.5)
                    Else
                        microPt1 = BSD_Acad_Utilities.PolarPoint(staLinePt1, staDir + D2R(180), ProfHspace / CDbl(sht("Scale")) * 0.5)
                        microPt2 = BSD_Acad_Utilities.PolarPoint(staLinePt2, staDir + D2R(180), ProfHspace / CDbl(sht("Scale")) * 0.5)
                    End If

                    profLL = Nothing
                    profLL = ThisDrawing.PaperSpace.AddLine(microPt1, microPt2)
                    profLL.Layer = ST_UGRDL
                    profLL.SetXData(tyint1, tyvar1)
                    profLL = Nothing
                End If
            Next

            ' Minor station line after the last major line
            If bshowmicro Then
                ' One more half-station line is drawn beyond the last major line when it still
                ' falls before End_Sta.
                If CurSta + ProfHspace * 0.5 < sht("End_Sta") Then
                    ' The last station line point is moved half a space forward along staDir;
                    ' after an Exit For, CurSta is already past End_Sta, so this test fails.
                    If bViewportScale Then
                        microPt1 = BSD_Acad_Utilities.PolarPoint(staLinePt1, staDir, ProfHspace * 0.5)
                        microPt2 = BSD_Acad_Utilities.PolarPoint(staLinePt2, staDir, ProfHspace * 0.5)
                    Else
                        microPt1 = BSD_Acad_Utilities.PolarPoint(staLinePt1, staDir, ProfHspace / CDbl(sht("Scale")) * 0.5)
                        microPt2 = BSD_Acad_Utilities.PolarPoint(staLinePt2, staDir, ProfHspace / CDbl(sht("Scale")) * 0.5)
                    End If

                    profLL = Nothing
                    profLL = ThisDrawing.PaperSpace.AddLine(microPt1, microPt2)
                    profLL.Layer = ST_UGRDL
                    profLL.SetXData(tyint1, tyvar1)
                    profLL = Nothing
                End If
            End If
        End If

        ' =================================================================================
        ' Draw the station equations
        If bHasEquations And bApplyEQ Then
            Dim eqntextstyle As BSD_TextStyle
            Dim eqlinetostyle As BSD_LinearStyle
            Dim eqLinePt1 As Object
            Dim eqTextOffBk, eqTextOffAh As Double
            Dim eqLinePt2 As Object
            Dim eqDist As Double
            Dim bFirstEq As Boolean
            Dim lEqStyle As Long = US.GetSettings("AlignmentDB", "ProfExtract", "EquationTextStyle", -1, dval, nval)

            ' If the text style is not found, the function logs it and returns; that return comes
            ' before the textstyle system variable is restored at the end, and the linear style
            ' check below does the same.
            eqntextstyle = GetTextStyle(lEqStyle)
            If eqntextstyle.Name = "" Then
                glbu1.Write_Error_Log("Equation Text Style not found [Profile > Grid Stations]", 0, 0)
                Exit Function
            End If

            ' Layers.Add returns the layer with this name, and its color is then set from the
            ' style.
            Dim oLayer As AcadLayer = ThisDrawing.Layers.Add(Trim(eqntextstyle.Layer))
            SetTextStyleColor(oLayer, eqntextstyle.Color)

            eqlinetostyle = GetLinearStyle(US.GetSettings("AlignmentDB", "ProfExtract", "EquationLinearStyle", -1, dval, nval))
            If eqlinetostyle.name = "" Then
                glbu1.Write_Error_Log("Equation Linear Style not found [Profile > Grid Stations]", 0, 0)
                Exit Function
            End If

            If Not BSD_Acad_Utilities.DoesLayerExist(eqlinetostyle.layer) Then BSD_Acad_Utilities.CreateLayer(eqlinetostyle.layer, 0, "Continuous")
            oLayer = ThisDrawing.Layers.Add(Trim(eqlinetostyle.layer))
            SetTextStyleColor(oLayer, CStr(eqlinetostyle.Color))

            eqTextOffBk = 0
            eqTextOffAh = 0

            ' The line starts at the bottom-left corner with bDir and at the bottom-right corner
            ' without it. The label on the positive-X side gets one extra text height of offset.
            If bDir Then
                eqLinePt1 = BSD_Acad_Utilities.PolarPoint(pt2, 0.0, 0.0)
                eqTextOffBk = (eqlinetostyle.Width / 2 + CDbl(eqntextstyle.Offset)) * SF
                eqTextOffAh = (eqlinetostyle.Width / 2 + CDbl(eqntextstyle.Offset) + CDbl(eqntextstyle.Height)) * SF
            Else
                eqLinePt1 = BSD_Acad_Utilities.PolarPoint(gridLinePoint1, 0.0, 0.0)
                eqTextOffBk = (eqlinetostyle.Width / 2 + CDbl(eqntextstyle.Offset) + CDbl(eqntextstyle.Height)) * SF
                eqTextOffAh = (eqlinetostyle.Width / 2 + CDbl(eqntextstyle.Offset)) * SF
            End If

            ' eqLinePt2 is the top end of the marker, one band height above eqLinePt1.
            eqLinePt2 = BSD_Acad_Utilities.PolarPoint(eqLinePt1, D2R(90), ActiveBorder.BdrProfH * SF)
            eqDist = 0
            bFirstEq = False

            ' Records are read in list order, and the first one whose StaBehind is past endStaEq
            ' ends the loop. The 1e-7 tolerance keeps an equation that falls exactly on begStaEq.
            For iEq As Integer = 0 To EquRecs.Count - 1
                If EquRecs(iEq).StaBehind > endStaEq Then Exit For
                If EquRecs(iEq).StaBehind < begStaEq - 0.0000001 Then Continue For

                If Not bFirstEq Then
                    ' eqLinePt moves step by step, first from this band's start and then from the
                    ' previous equation. Example: begStaEq 1000 with equations at 1200 and 1500
                    ' moves 200, then 300. Records skipped above all come before the first kept
                    ' one, so iEq - 1 here is always an equation that was drawn.
                    eqDist = EquRecs(iEq).StaBehind - begStaEq
                    ' With grid 2, pt1 was already moved right by begSta - Beg_Sta, so the
                    ' distance shrinks by the same amount. Example: Beg_Sta 1000, begSta 1400,
                    ' begStaEq 1000 and an equation at 1500 give 500 - 400 = 100.
                    If grid = 2 Then eqDist = eqDist - (begSta - CDbl(sht("Beg_Sta")))
                    bFirstEq = True
                Else
                    ' Later equations move by the gap from the previous record.
                    eqDist = EquRecs(iEq).StaBehind - EquRecs(iEq - 1).StaBehind
                End If

                ' The marker moves along staDir, and the distance is divided by the row's Scale
                ' when viewport scaling is off.
                If bViewportScale Then
                    eqLinePt1 = BSD_Acad_Utilities.PolarPoint(eqLinePt1, staDir, eqDist)
                    eqLinePt2 = BSD_Acad_Utilities.PolarPoint(eqLinePt2, staDir, eqDist)
                Else
                    eqLinePt1 = BSD_Acad_Utilities.PolarPoint(eqLinePt1, staDir, eqDist / CDbl(sht("Scale")))
                    eqLinePt2 = BSD_Acad_Utilities.PolarPoint(eqLinePt2, staDir, eqDist / CDbl(sht("Scale")))
                End If

                ' Equation line
                Dim eqPts() As Double = {eqLinePt1(0), eqLinePt1(1), 0, eqLinePt2(0), eqLinePt2(1), 0}
                ' AddPolyline takes flat x, y, z triplets, so this builds a two-vertex line from
                ' the bottom to the top; ConstantWidth is scaled by SF.
                Dim eqPline As AcadPolyline = ThisDrawing.PaperSpace.AddPolyline(eqPts)
                eqPline.Layer = eqlinetostyle.layer
                eqPline.Linetype = eqlinetostyle.LineType
                eqPline.ConstantWidth = eqlinetostyle.Width * SF
                eqPline.SetXData(tyint1, tyvar1)

                ' Equation number
                Dim eqTextPt As Object = BSD_Acad_Utilities.PolarPoint(eqLinePt1, staDir + D2R(180), eqTextOffBk)
                ' The EQ label sits on the back side, one eighth of the band height up. Its number
                ' is iEq + 1 counted over the whole list, so skipped records still count.
                eqTextPt = BSD_Acad_Utilities.PolarPoint(eqTextPt, D2R(90), ActiveBorder.BdrProfH * SF / 8)
                oAcadText = ThisDrawing.PaperSpace.AddText("EQ " & (iEq + 1), eqTextPt, CDbl(eqntextstyle.Height) * SF)
                oAcadText.Alignment = GetAcadTextAlignment(eqntextstyle.Just, AcAlignment.acAlignmentLeft)
                oAcadText.Rotation = D2R(90)
                oAcadText.Layer = eqntextstyle.Layer
                oAcadText.StyleName = eqntextstyle.Name
                ' Oblique angles are stored in degrees and converted to radians.
                oAcadText.ObliqueAngle = D2R(eqntextstyle.Oblique)
                oAcadText.SetXData(tyint1, tyvar1)
                oAcadText = Nothing

                ' Station back
                Dim bkTextPt As Object = BSD_Acad_Utilities.PolarPoint(eqLinePt1, staDir + D2R(180), eqTextOffBk)
                ' The BK label sits at 80 percent of the band height on the back side, and the AH
                ' label below matches it on the ahead side.
                bkTextPt = BSD_Acad_Utilities.PolarPoint(bkTextPt, D2R(90), ActiveBorder.BdrProfH * SF * 0.8)
                oAcadText = ThisDrawing.PaperSpace.AddText("BK " & Format(EquRecs(iEq).StaBehind, stafmt), bkTextPt, CDbl(eqntextstyle.Height) * SF)
                oAcadText.Alignment = GetAcadTextAlignment(eqntextstyle.Just, AcAlignment.acAlignmentLeft)
                oAcadText.Rotation = D2R(90)
                oAcadText.Layer = eqntextstyle.Layer
                oAcadText.StyleName = eqntextstyle.Name
                oAcadText.ObliqueAngle = D2R(eqntextstyle.Oblique)
                oAcadText.SetXData(tyint1, tyvar1)
                oAcadText = Nothing

                ' Station ahead
                Dim ahTextPt As Object = BSD_Acad_Utilities.PolarPoint(eqLinePt1, staDir, eqTextOffAh)
                ahTextPt = BSD_Acad_Utilities.PolarPoint(ahTextPt, D2R(90), ActiveBorder.BdrProfH * SF * 0.8)
                ' The AH label uses StaAhead from the same record, formatted as a whole station.
                oAcadText = ThisDrawing.PaperSpace.AddText("AH " & Format(EquRecs(iEq).StaAhead, stafmt), ahTextPt, CDbl(eqntextstyle.Height) * SF)
                oAcadText.Alignment = GetAcadTextAlignment(eqntextstyle.Just, AcAlignment.acAlignmentLeft)
                oAcadText.Rotation = D2R(90)
                oAcadText.Layer = eqntextstyle.Layer
                oAcadText.StyleName = eqntextstyle.Name
                oAcadText.ObliqueAngle = D2R(eqntextstyle.Oblique)
                oAcadText.SetXData(tyint1, tyvar1)
                oAcadText = Nothing
            Next
        End If

        ' Restore the text style
        ThisDrawing.SetVariable("textstyle", textstylereg)

        ' The COM references are released once drawing is finished.
        profLL = Nothing
        oAcadObj = Nothing
        oAcadText = Nothing
        profText = Nothing
        EQList = Nothing
        EquRecs = Nothing
    End Function

End Class
