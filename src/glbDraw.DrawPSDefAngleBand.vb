' Draws the deflection-angle band for one plan sheet: for each deflection-angle station that
' readDefAngle reports between the sheet's begin and end stations, it inserts a positive or
' negative symbol block and a degree-formatted angle label, plus a station label when the
' IncludeStation setting is on. Band settings, the station and angle format strings and a text
' style are prepared first. Then an anchor point is derived from the border geometry, the sheet's
' position in its group and the sheet direction. Each label then advances from that anchor by a
' fixed spacing, or jumps further when the projected station distance is larger. Every drawn
' entity carries the same XData so the band can be identified later.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Interop.Common

Partial Public Class glbDraw
    ''' <summary>
    ''' pt is the sheet's base point and SF the viewport scale. dist and the group offsets centre
    ''' the band, and shtrow must supply Beg_Sta, End_Sta, Beg_staEQ and End_staEQ. SF and i are
    ''' ByRef, so the caller sees any change made to them here.
    ''' </summary>
    Public Function DrawPSDefAngleBand(ByVal pt() As Double, ByRef dist As Double, ByRef i As Integer, ByRef SF As Double, ByVal shtrow As DataRow)
        Dim Pc1(2) As Double
        Dim Pc3(2) As Double
        Dim Pg1(2) As Double
        Dim Ps1(2) As Double

        Dim stl As AcadTextStyle
        Dim oStyle As Object
        Dim newFontFile As String

        Dim TxtHt As Double = 0.08
        Dim TxtPrecision As Integer
        Dim FontName As String
        Dim Prefix, Suffix As String

        Dim sStationStr As String
        Dim BoolFlag As Boolean
        Dim j As Integer

        Dim StaPrec, AnglePrec As String
        Dim StaStr, AngleStr As String

        Dim iStaPrec, iAnglePrec As Integer


        Dim xSymbolID As Integer
        Dim SymbolFile As String
        Dim ptCalc(2) As Double
        Dim TextLayer As String
        Dim da(2) As Double
        Dim PtAngle As Double
        Dim NumDefAngles As Long
        Dim LastDefAngle As Long
        Dim stopsta, begsta As Double

        Dim TrueBorderLngth As Double

        Dim GrpBeg As Long

        Dim NegSymbol As String
        Dim PosSymbol As String
        Dim YDist As Double
        Dim XDist As Double
        Dim bIncludeStation As Boolean
        Dim gRadSymReverse As Boolean

        Dim symScale As Double

        Dim pntarr(2) As Double
        Dim txtpnt(2) As Double
        Dim txtpnt_loc(2) As Double
        Dim sympnt(2) As Double
        Dim TR As New BSD_DRAW

        Dim ents As New ObjectIdCollection
        Dim txtExt As Extents3d
        Dim arrObj As Object
        Dim retPt As Object

        Dim bubbleSymbolIndex As Integer
        Dim Symbols(), SymName As String
        Dim holdSymFile, holdSym As String
        Dim symdims As String
        Dim XDataType(3) As Short
        Dim XDataValue(3) As Object
        Dim gRadStaType As Integer
        Dim oBldSTD As New BSD_TextStyle
        Dim txt As String

        Dim gDefAngleSymNegHt As Double
        Dim gDefAngleSymPosHt As Double

        Dim tName, tLayer, tColor As String
        Dim tWidth, tAngle As Double
        Dim tJust, tStyle, tBaseFont As String
        Dim rhts As Double
        Dim AttPt As AttachmentPoint

        Dim Ang As Double
        Dim BorderLengthCalc As Double
        Dim TrueBorderLngthCalc As Double
        Dim LengthDiff As Double
        Dim SpacingOFF As Double


        TrueBorderLngth = CDbl(shtrow("end_sta")) - CDbl(shtrow("beg_sta"))
        ' XData tags every symbol and text drawn below: group code 1001 holds the application
        ' name, and three 1000 strings hold the database path, the alignment id and the sheet
        ' index.
        XDataType(0) = 1001
        XDataValue(0) = "AD_SHT032404DeflectionAngleBAND"
        XDataType(1) = 1000
        XDataValue(1) = DwgDB
        XDataType(2) = 1000
        XDataValue(2) = alignID
        XDataType(3) = 1000
        ' The caller's i, the sheet's index in the group, is stored here and in GrpBeg (for the
        ' group begin and end shifts) before the loop below reuses it as its counter. After the
        ' loop, the caller's i is LastDefAngle + 1.
        XDataValue(3) = i
        GrpBeg = i

        ' The active document is fetched through COM for the Acad* calls. The shared ADODB
        ' connection is reopened on DwgDB if closed, before any settings or alignment data are
        ' read.
        ThisDrawing = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.GetAcadDocument()
        If globalDbs.State = ADODB.ObjectStateEnum.adStateClosed Then
            globalDbs.Open(DwgDB)
        End If

        Dim bsdSettings As BSD_Settings = US
        StaPrec = bsdSettings.GetSettings("AlignmentDB", "DefAngleBand", "StaPrec", "0", "<DEFAULT>", "<NA>")

        Dim bsdSettings1 As BSD_Settings = US
        AnglePrec = bsdSettings1.GetSettings("AlignmentDB", "DefAngleBand", "AnglePrec", "0", "<DEFAULT>", "<NA>")

        Dim bsdSettings2 As BSD_Settings = US
        ' gRadSymReverse, from the SheetExtract Direction setting, decides throughout whether
        ' labels advance toward +X (True) or toward -X.
        gRadSymReverse = bsdSettings2.GetSettings("AlignmentDB", "SheetExtract", "Direction", True, "<DEFAULT>", "<NA>")

        Dim bsdSettings3 As BSD_Settings = US
        Prefix = bsdSettings3.GetSettings("AlignmentDB", "DefAngleBand", "Prefix1", "", "<DEFAULT>", "<NA>")

        Dim bsdSettings4 As BSD_Settings = US
        Suffix = bsdSettings4.GetSettings("AlignmentDB", "DefAngleBand", "Suffix1", "", "<DEFAULT>", "<NA>")


        Dim bsdSettings5 As BSD_Settings = US
        TextLayer = bsdSettings5.GetSettings("AlignmentDB", "DefAngleBand", "Layers1", "TEXT", "<DEFAULT>", "<NA>")

        Dim bsdSettings6s As BSD_Settings = US
        gRadStaType = bsdSettings6s.GetSettings("AlignmentDB", "DefAngleBand", "SymbolDegreeTextStyle", -1, "<DEFAULT>", "<NA>")

        Dim bsdSettings6ss As BSD_Settings = US
        bubbleSymbolIndex = bsdSettings6ss.GetSettings("AlignmentDB", "DefAngleBand", "SymbolStationTextStyle", -1, "<DEFAULT>", "<NA>")

        Dim bsdSettings6a As BSD_Settings = US
        symScale = bsdSettings6a.GetSettings("AlignmentDB", "DefAngleBand", "SymScale", 0.5, "<DEFAULT>", "<NA>")

        Dim bsdSettings6 As BSD_Settings = US
        gDefAngleSymNegHt = bsdSettings6.GetSettings("AlignmentDB", "DefAngleBand", "SymbolHTNegative", "0.50", "<DEFAULT>", "<NA>")

        Dim bsdSettings7 As BSD_Settings = US
        gDefAngleSymPosHt = bsdSettings7.GetSettings("AlignmentDB", "DefAngleBand", "SymbolHTPositive", "0.50", "<DEFAULT>", "<NA>")

        Dim bsdSettings8 As BSD_Settings = US
        NegSymbol = bsdSettings8.GetSettings("AlignmentDB", "DefAngleBand", "SymbolNegative", "NA", "<DEFAULT>", "<NA>")

        Dim bsdSettings9 As BSD_Settings = US
        PosSymbol = bsdSettings9.GetSettings("AlignmentDB", "DefAngleBand", "SymbolPositive", "NA", "<DEFAULT>", "<NA>")

        Dim bsdSettings10 As BSD_Settings = US
        bIncludeStation = bsdSettings10.GetSettings("AlignmentDB", "DefAngleBand", "IncludeStation", False, "<DEFAULT>", "<NA>")

        ' Without viewport scaling every size is drawn at scale 1, and because SF is ByRef the
        ' caller's value becomes 1 as well.
        If Not bViewportScale Then
            SF = 1
        End If

        iStaPrec = StaPrec
        iAnglePrec = AnglePrec
        ' VB Format treats "+" as a literal, so with precision 1 a station of 1234.5 formats under
        ' "##0+00.0" as "12+34.5".
        If iStaPrec = 1 Then
            StaStr = "##0+00.0"
        ElseIf iStaPrec = 2 Then
            StaStr = "##0+00.00"
        ElseIf iStaPrec = 3 Then
            StaStr = "##0+00.000"
        ElseIf iStaPrec = 4 Then
            StaStr = "##0+00.0000"
        ElseIf iStaPrec = 5 Then
            StaStr = "##0+00.00000"
        Else
            StaStr = "##0+00"
        End If
        ' For project units 1 and 4 the plus sits three digits from the end instead, so 12345.6
        ' with precision 1 becomes "12+345.6".
        If ProjUnits = 1 Or ProjUnits = 4 Then
            If iStaPrec = 1 Then
                StaStr = "##0+000.0"
            ElseIf iStaPrec = 2 Then
                StaStr = "##0+000.00"
            ElseIf iStaPrec = 3 Then
                StaStr = "##0+000.000"
            ElseIf iStaPrec = 4 Then
                StaStr = "##0+000.0000"
            ElseIf iStaPrec = 5 Then
                StaStr = "##0+000.00000"
            Else
                StaStr = "##0+000"
            End If

        End If

        If iAnglePrec = 1 Then
            AngleStr = "##0.0"
        ElseIf iAnglePrec = 2 Then
            AngleStr = "##0.00"
        ElseIf iAnglePrec = 3 Then
            AngleStr = "##0.000"
        ElseIf iAnglePrec = 4 Then
            AngleStr = "##0.0000"
        ElseIf iAnglePrec = 5 Then
            AngleStr = "##0.00000"
        Else
            AngleStr = "##0"
        End If


        begsta = shtrow("Beg_Sta")
        stopsta = shtrow("End_Sta")

        ' From here on a failing statement is skipped and execution continues with the next one,
        ' so a missing style, symbol or point leaves earlier values in use.
        On Error Resume Next

        Dim NewStyledefstep As Long
        Dim BldTextStyle As BSD_TextStyle

        ' A positive SymbolDegreeTextStyle index loads a stored text style definition, whose
        ' fields then drive height, layer, angle, width, justification and spacing below.
        If gRadStaType > 0 Then
            NewStyledefstep = gRadStaType
            BldTextStyle = GetTextStyle(NewStyledefstep)
            gRadStaType = NewStyledefstep
            oBldSTD = BldTextStyle
        End If

        oStyle = ThisDrawing.GetVariable("textstyle")

        If Not IsNothing(oBldSTD) Then

            tName = oBldSTD.Name
            tLayer = oBldSTD.Layer
            tColor = oBldSTD.Color
            tWidth = oBldSTD.Width
            tAngle = oBldSTD.Angle
            TxtHt = oBldSTD.Height
            FontName = oBldSTD.Font
            tJust = oBldSTD.Just
            rhts = oBldSTD.Offset
            SpacingOFF = oBldSTD.Offset
            TxtPrecision = oBldSTD.Chars
            BoolFlag = oBldSTD.Wrap
            tStyle = oBldSTD.Style


            If tStyle = "" Then tStyle = "desc"

            ' A text style with the definition's name is added, given its font file and made
            ' active; both labels later pass ThisDrawing.ActiveTextStyle.Name.
            stl = ThisDrawing.TextStyles.Add( _
                    tName)

            ' Set the properties of the new text style to use
            ' throughout your application.
            newFontFile = FontName
            stl.fontFile = newFontFile
            ThisDrawing.ActiveTextStyle = stl
        Else
            AttPt = AttachmentPoint.BottomLeft

        End If

        'Now assign Autocad text alignment variable to attachment point variable

        AttPt = BSD_Acad_Utilities.GetAcadTextAlignment(tJust, AttachmentPoint.BottomLeft)

        ' Both the band's configured layer and the style's layer are created before drawing, and
        ' the style layer receives the style colour.
        ThisDrawing.Layers.Add(Trim(TextLayer))
        Dim L0 As AcadLayer = ThisDrawing.Layers.Add(Trim(tLayer))
        SetTextStyleColor(L0, tColor)

        ' The anchor starts at the horizontal middle of the border drawing area, shifted by the
        ' border X offset, all scaled by SF.
        arrObj = BSD_Acad_Utilities.PolarPoint(pt, 0, (ActiveBorder.BdrDrwL * 0.5 + ActiveBorder.BdrDrwXD) * SF)


        ' Direction sets the sign of XDist and the side of the half-dist shift. The first sheet of
        ' the group (index 0) and the last (UBound of shtStas) get an extra half GroupBeg or
        ' GroupEnd shift.
        If gRadSymReverse Then
            XDist = TxtHt * SF * -0.5
            arrObj = BSD_Acad_Utilities.PolarPoint(arrObj, BSD_Cmath.D2R(180), dist * 0.5)
            If GrpBeg = 0 Then
                arrObj = BSD_Acad_Utilities.PolarPoint(arrObj, 0, GroupBeg * 0.5)
            ElseIf GrpBeg = UBound(shtStas, 2) Then
                arrObj = BSD_Acad_Utilities.PolarPoint(arrObj, BSD_Cmath.D2R(180), GroupEnd * 0.5)
            End If
        Else
            XDist = TxtHt * SF * 0.5
            arrObj = BSD_Acad_Utilities.PolarPoint(arrObj, 0, dist * 0.5)
            If GrpBeg = 0 Then
                arrObj = BSD_Acad_Utilities.PolarPoint(arrObj, BSD_Cmath.D2R(180), GroupBeg * 0.5)
            ElseIf GrpBeg = UBound(shtStas, 2) Then
                arrObj = BSD_Acad_Utilities.PolarPoint(arrObj, 0, GroupEnd * 0.5)
            End If
        End If

        ' The anchor is then raised by the border's deflection-band Y offset, so labels sit on the
        ' band row.
        arrObj = BSD_Acad_Utilities.PolarPoint(arrObj, BSD_Cmath.D2R(90), ActiveBorder.BdrDefYD * SF)

        ' Pg1 is a fixed reference point just beside the anchor, from which label positions are
        ' measured by projected station distance.
        Pg1 = BSD_Acad_Utilities.PolarPoint(arrObj, 0, 0.00001)
        'Draw defangle annotation;
        Dim anglesta As String
        Dim csta As Double

        ' anglesta holds the previous station as text, starting at the sheet's begin station, and
        ' each loop pass measures from it.
        anglesta = begsta
        begsta = anglesta
        sStationStr = anglesta

        'check for spacing of text so It does not overlap
        '/////////////////////////////////////////////////////////////////////////////////////////////////////////////////////
        If rhts > 0 Then
            SpacingOFF = rhts * SF
        Else
            SpacingOFF = (TxtHt * 1.4) * SF
            If tAngle < 80 Then
                SpacingOFF = SpacingOFF * 1.1
            End If
        End If
        Dim linedist, DefAngleDeltaAngles, LineAngle As Double

        csta = 0
        ' calc_ptFromHSta or calc_ptFromSSta, chosen by GroupStaType (0 is horizontal), set the
        ' shared ptCalcX/Y/Z, which are copied out right after each call.
        If GroupStaType = 0 Then
            '///////////////////////HORIZONTAL
            j = glbu1.calc_ptFromHSta(shtrow("Beg_sta"), iStaPrec)
        Else
            j = glbu1.calc_ptFromSSta(shtrow("Beg_sta"), iStaPrec)
        End If
        ptCalc(0) = ptCalcX
        ptCalc(1) = ptCalcY
        ptCalc(2) = ptCalcZ
        If GroupStaType = 0 Then
            '///////////////////////HORIZONTAL
            j = glbu1.calc_ptFromHSta(shtrow("End_sta"), 10)
        Else
            j = glbu1.calc_ptFromSSta(shtrow("End_sta"), 10)
        End If
        da(0) = ptCalcX
        da(1) = ptCalcY
        da(2) = ptCalcZ

        ' LineAngle is the direction of the chord from the sheet's begin point to its end point.
        LineAngle = BSD_Acad_Utilities.AngleFromXAxis(ptCalc, da)
        'end line angle

        ' check to see if text is going to run over line.
        BorderLengthCalc = ActiveBorder.BdrDrwL * SF
        ' readDefAngle fills DefAngleStasLst and DefAngleData for the sheet range, which the loop
        ' reads in parallel by index.
        j = glbu1.readDefAngle(shtrow("Beg_sta"), shtrow("End_sta"), shtrow("Beg_staEQ"), shtrow("End_staEQ"))
        LastDefAngle = UBound(DefAngleStasLst)
        NumDefAngles = UBound(DefAngleStasLst) + 1
        ' Labels that would overrun the band are packed to fit the border length. Example: BdrDrwL
        ' 10, SF 1, dist 8 gives a limit of 10 - 2 * 0.51 = 8.98; 100 angles at 0.1232 need 12.32,
        ' so spacing becomes 0.1, then 0.11 for angles under 80.
        If ((NumDefAngles * SpacingOFF) > (BorderLengthCalc - ((BorderLengthCalc - dist) * 0.51))) Then
            SpacingOFF = (BorderLengthCalc / NumDefAngles)
            LengthDiff = ((SpacingOFF * NumDefAngles) - BorderLengthCalc)
            If tAngle < 80 Then
                SpacingOFF = SpacingOFF * 1.1
            End If
            If LengthDiff < 0 Then
                LengthDiff = 0
            End If
            ' The earlier half-dist shift is undone, and the anchor is moved half the border
            ' length away from the middle against the advance direction. LengthDiff is near zero
            ' after the clamp.
            If ((ActiveBorder.BdrDrwL * 0.5) > LengthDiff) Then
                If gRadSymReverse Then
                    arrObj(0) += dist * 0.5
                    arrObj = BSD_Acad_Utilities.PolarPoint(arrObj, BSD_Cmath.D2R(180), ((ActiveBorder.BdrDrwL - LengthDiff) * 0.5) * SF)
                Else
                    arrObj(0) -= dist * 0.5
                    arrObj = BSD_Acad_Utilities.PolarPoint(arrObj, 0, ((ActiveBorder.BdrDrwL - LengthDiff) * 0.5) * SF)
                End If
            Else
                If gRadSymReverse Then
                    arrObj(0) += dist * 0.5
                    arrObj = BSD_Acad_Utilities.PolarPoint(arrObj, BSD_Cmath.D2R(180), ((ActiveBorder.BdrDrwL) * 0.5) * SF)
                Else
                    arrObj(0) -= dist * 0.5
                    arrObj = BSD_Acad_Utilities.PolarPoint(arrObj, 0, ((ActiveBorder.BdrDrwL) * 0.5) * SF)
                End If
            End If
        End If
        ' The loop reuses i as its counter, so labels and the ByRef i advance together.
        For i = 0 To LastDefAngle

            sStationStr = DefAngleStasLst(i)

            If GroupStaType = 0 Then
                '///////////////////////HORIZONTAL
                j = glbu1.calc_ptFromHSta(sStationStr, 10)
            Else
                j = glbu1.calc_ptFromSSta(sStationStr, 10)
            End If
            da(0) = ptCalcX
            da(1) = ptCalcY
            da(2) = ptCalcZ
            ' PtAngle is the direction from the previous station's point to this one, and its
            ' delta from LineAngle projects the station step onto the sheet chord.
            PtAngle = BSD_Acad_Utilities.AngleFromXAxis(ptCalc, da)
            DefAngleDeltaAngles = BSD_Cmath.CalcDelta(LineAngle, PtAngle, False)


            ' linedist is where the next label would land by spacing alone, measured from Pg1.
            linedist = Math.Abs(arrObj(0) - Pg1(0)) + SpacingOFF
            ' csta accumulates projected distance: stepping from 1000 to 1050 at delta 0 adds 50,
            ' and at a delta of 60 degrees it adds 25.
            csta = ((CDbl(sStationStr) - CDbl(anglesta)) * Math.Cos(DefAngleDeltaAngles)) + csta
            If ProjUnits = 1 Or ProjUnits = 4 Then
                TrueBorderLngthCalc = 0.0005
            Else
                TrueBorderLngthCalc = 0.01 ' feet
            End If
            ' Only a station ahead of the previous one by more than a small tolerance (0.0005 for
            ' units 1 or 4, otherwise 0.01, times SF) may jump. It jumps only when its projected
            ' distance exceeds the spaced position, so labels never move back onto each other.
            If CDbl(sStationStr) > CDbl(anglesta) + (TrueBorderLngthCalc * SF) Then
                If csta > linedist Then
                    If gRadSymReverse Then
                        arrObj = BSD_Acad_Utilities.PolarPoint(Pg1, 0, csta)
                    Else
                        arrObj = BSD_Acad_Utilities.PolarPoint(Pg1, BSD_Cmath.D2R(180), csta)
                    End If
                End If
            End If
            ' Get angle
            Ang = DefAngleData(i)

            ' The optional station label sits at the anchor, raised by a fixed 5 units when units
            ' are not 1 or 4.
            If bIncludeStation Then
                'if includestation set to true
                retPt = arrObj
                txtpnt_loc(0) = retPt(0)
                If ProjUnits = 1 Or ProjUnits = 4 Then
                    txtpnt_loc(1) = retPt(1)
                Else
                    txtpnt_loc(1) = retPt(1) + 5
                End If

                txtpnt_loc(2) = retPt(2)
                Dim StaStr1 As String = Format$(DefAngleStasLst(i), StaStr)
                txtExt = TR.DrawStationText(ThisDrawing.ActiveLayout.Name, txtpnt_loc, ThisDrawing.ActiveTextStyle.Name, StaStr1, TxtHt * SF, BSD_Cmath.D2R(tAngle), tWidth, tLayer, XDataType, XDataValue, ents, AttPt, oBldSTD.Oblique, "")
            End If

            ' The sign of the angle picks the symbol and its height. An angle of exactly 0 keeps
            ' the previous pass's symbol and height.
            If Ang < 0 Then
                holdSymFile = NegSymbol
                YDist = gDefAngleSymNegHt
            ElseIf Ang > 0 Then
                holdSymFile = PosSymbol
                YDist = gDefAngleSymPosHt
            End If

            ' The symbol record is a "|" separated string; field 0 names the drawing file, field 1
            ' the symbol and field 3 its dimensions.
            xSymbolID = findSymbolID(holdSymFile)
            If Not IsNothing(xSymbolID) Then
                SymbolFile = findSymbol(xSymbolID)
            End If

            If Len(SymbolFile) > 1 Then
                Symbols = Split(SymbolFile, "|")
                SymName = Symbols(0)
                holdSym = Symbols(1)
                symdims = Symbols(3)
            End If
            retPt = arrObj

            ' XDist's sign follows direction, so in both directions the symbol ends up half a
            ' scaled text height toward -X from the anchor.
            If gRadSymReverse Then
                pntarr(0) = retPt(0) + XDist
            Else
                pntarr(0) = retPt(0) - XDist
            End If
            ' With a station label the symbol rises a full symbol height to clear it, otherwise
            ' half.
            If bIncludeStation Then
                pntarr(1) = retPt(1) + YDist * SF
            Else
                pntarr(1) = retPt(1) + YDist * SF / 2
            End If
            pntarr(2) = 0
            InsertPSSymbol(SymName & ".dwg", pntarr, SF * symScale, holdSym, XDataType, XDataValue, "")

            ' "%%d" is the AutoCAD text control code for the degree sign appended to the formatted
            ' angle.
            txt = Format$(Ang, AngleStr)
            txt = txt & "%%d"

            retPt = arrObj
            ' For units other than 1 or 4 the angle text is shifted a fixed 4 units toward -X.
            If ProjUnits = 1 Or ProjUnits = 4 Then
                txtpnt(0) = retPt(0)
            Else
                txtpnt(0) = retPt(0) - 4
            End If
            ' The angle text sits above the symbol: 1.5 symbol heights with a station label,
            ' otherwise 1.
            If bIncludeStation Then
                txtpnt(1) = retPt(1) + YDist * SF + YDist * SF / 2
            Else
                txtpnt(1) = retPt(1) + YDist * SF
            End If

            txtpnt(2) = retPt(2)

            txtExt = TR.DrawStationText(ThisDrawing.ActiveLayout.Name, txtpnt, ThisDrawing.ActiveTextStyle.Name, txt, TxtHt * SF, BSD_Cmath.D2R(tAngle), tWidth, tLayer, XDataType, XDataValue, ents, AttPt, oBldSTD.Oblique, "")
            ' The anchor advances one spacing in the direction of travel, giving the default
            ' position of the next label.
            If gRadSymReverse Then
                arrObj = BSD_Acad_Utilities.PolarPoint(arrObj, 0, SpacingOFF)
            Else
                arrObj = BSD_Acad_Utilities.PolarPoint(arrObj, BSD_Cmath.D2R(180), SpacingOFF)
            End If
            ' This station's point and value become the reference for the next pass's angle and
            ' distance step.
            ptCalc(0) = da(0)
            ptCalc(1) = da(1)
            ptCalc(2) = da(2)
            anglesta = sStationStr

        Next i

        '///////////////////////////////////////////////////////////////////////////////////////////////////////
        TR.Dispose()

    End Function

End Class
