' Places elevation labels for a profile's top-of-pipe band on a sheet. DrawProgenTopOfPipe reads
' sheet and profile settings, prepares a text style and layer, and computes a base insertion point
' from the active border, the segment length dist and the group margins. It then walks the shared
' ProfStas and ProfElev arrays in step. For each station between stSta and endSta it draws the
' matching elevation through a BSD_DRAW instance, spreading the labels so they do not crowd one
' another. Station-to-point conversion goes through glbu1, which hands its results back in the
' shared ptCalcX, ptCalcY and ptCalcZ fields, so each result must be copied out before the next
' call.
Imports Autodesk.AutoCAD.Interop.Common
Imports Autodesk.AutoCAD.DatabaseServices
Imports System.Runtime.InteropServices
Imports bsd_database_updates
Imports Autodesk.AutoCAD.Interop

Partial Public Class glbDraw

    ''' <summary>
    ''' i is passed by reference and reused as the loop counter, so the caller's variable comes back
    ''' holding the index where the walk stopped. Returns 0 when a station beyond endSta ends the
    ''' walk early.
    ''' </summary>
    Function DrawProgenTopOfPipe(ByVal dist As Double, ByRef stSta As Double, ByRef endSta As Double, ByRef i As Integer, ByRef Shtrow As DataRow)
        '----------------------------------------------------------------------------------
        Dim PtCalc1(2) As Double, PtCalc(2) As Double, angt As Double, TextOffset As Double
        Dim ShtBdrPt31(2) As Double, inspt2(2) As Double, StationPoint2(2) As Double
        Dim FileS As String, TextJust As String, rSta As String, maxy As String
        Dim cwBearings As Object, dispsta As Double, distfactor As Double, fact As Double
        Dim angtopOfDeleted As Double, ExistingProgenPoint(2) As Double
        Dim TopofPipeDraw As BSD_DRAW, StationCode As Integer, ElevStr As String
        Dim StartDate As Date, StartTime As Date, EndDate As Date
        Dim EndTime As Date, TimeDiff As TimeSpan, ProcessTime As TimeSpan
        Dim TOPPrec As String, StationFormat As String, TOPMiddle As Boolean
        Dim TstStlId As Integer
        Dim Tags2() As Short, Args2() As Object
        Dim txtstyl As String
        Dim Shtcnt As Long
        Dim InsPtDimText As Object
        Dim cnt2 As Long
        Dim AcadLayer As Autodesk.AutoCAD.Interop.Common.AcadLayer
        Dim TextStyleData As BSD_TextStyle
        Dim TextStyleID As Long
        '------------------------------------------------------------------------
        TopofPipeDraw = New BSD_DRAW
        StartTime = Now
        EndDate = "1/1/2000"
        Dim bext As New Extents3d
        Dim idcol As New ObjectIdCollection
        Dim textheight As Double = 0.08
        Const AlignmentDBSheets As String = "AlignmentDB"
        Dim TopOfPipeDetLayer As String = "TopOfPipe"
        Dim TextStyleName As String = ""
        ' variables for TOP text code
        Dim textangle As Double
        Dim textwidth As Double
        Dim newdist As Double
        Dim textwrap As Boolean
        Dim textChars As Integer
        Dim TextStyle As New BSD_TextStyle
        Dim ts As Autodesk.AutoCAD.Interop.Common.AcadTextStyle
        Dim TextAlignment As Autodesk.AutoCAD.DatabaseServices.AttachmentPoint
        Dim textcolor As String
        Dim ViScale As Double
        Dim textfont As String
        Dim textgap As Double
        '------------------------------------------------------------------------
        If globalDbs.State = ADODB.ObjectStateEnum.adStateClosed Then
            globalDbs.Open(DwgDB)
        End If
        '-------------------------------------------------------------------
        textheight = CDbl(US.GetSettings(AlignmentDBSheets, "SheetExtract", "TextSize", "0.06"))
        TopOfPipeDetLayer = CStr(US.GetSettings(AlignmentDBSheets, "SheetExtract", "TOPLayer", "PROGENTOP"))
        aligndir = CBool(US.GetSettings(AlignmentDBSheets, "SheetExtract", "Direction", True))
        textangle = CDbl(US.GetSettings(AlignmentDBSheets, "SheetExtract", "TextAngle", 90.0))
        textwidth = CDbl(US.GetSettings(AlignmentDBSheets, "SheetExtract", "Width", 0.8))
        textfont = CStr(US.GetSettings(AlignmentDBSheets, "SheetExtract", "TOPFont", "Romans"))
        newdist = CDbl(US.GetSettings(AlignmentDBSheets, "SheetExtract", "HorGap", "0.0"))
        textwrap = CBool(US.GetSettings(AlignmentDBSheets, "SheetExtract", "WrapDesc", False))
        textChars = CInt(US.GetSettings(AlignmentDBSheets, "SheetExtract", "MaxChars", 30))
        ViScale = CDbl(US.GetSettings(AlignmentDBSheets, "SheetExtract", "Scale", 200))
        TOPPrec = CStr(US.GetSettings(AlignmentDBSheets, "ProfExtract", "TOPPrec", "0"))
        TOPMiddle = CBool(US.GetSettings(AlignmentDBSheets, "ProfExtract", "TOPMiddle", False))
        ' Without viewport scaling, station distances are divided by the sheet row's Scale
        ' instead, so ViScale is forced to 1 and offsets are drawn at 1:1.
        If Not bViewportScale Then
            ViScale = 1
        End If
        TstStlId = CInt(US.GetSettings(AlignmentDBSheets, "ProfExtract", "TOPTextStyle", -1))
        If Err.Number Then
            TstStlId = 0
        End If
        ShtBdrPt31(0) = 0.0
        ShtBdrPt31(1) = 0.0
        ShtBdrPt31(2) = 0.0
        ' Extended data attached to every label: group code 1001 carries the application name, and
        ' the 1000 entries carry the drawing database, the alignment id and the caller's index i,
        ' captured here before the loop below overwrites i.
        ReDim Tags2(3)
        ReDim Args2(3)
        Tags2(0) = 1001 : Args2(0) = "AD_SHT032404PROFTOP"
        Tags2(1) = 1000 : Args2(1) = DwgDB
        Tags2(2) = 1000 : Args2(2) = alignID
        Tags2(3) = 1000 : Args2(3) = i
        ' TOPPrec sets the decimal places for the elevation text. Values 1 to 5 give that many
        ' decimals and any other value gives whole numbers; for example, precision 2 turns 12.3456
        ' into 12.35.
        staprecision = CInt(TOPPrec)
        If staprecision = 1 Then
            StationFormat = "##0.0"
        ElseIf staprecision = 2 Then
            StationFormat = "##0.00"
        ElseIf staprecision = 3 Then
            StationFormat = "##0.000"
        ElseIf staprecision = 4 Then
            StationFormat = "##0.0000"
        ElseIf staprecision = 5 Then
            StationFormat = "##0.00000"
        Else
            StationFormat = "##0"
        End If
        ' A positive style id loads a stored text style whose layer, color, size, angle, font,
        ' justification, gap, wrap and style fields replace the settings read above; if the lookup
        ' returns nothing, the settings stay as read.
        If TstStlId > 0 Then
            TextStyleID = TstStlId
            TextStyleData = GetTextStyle(TextStyleID)
            TstStlId = TextStyleID
            If Not IsNothing(TextStyleData) Then TextStyle = TextStyleData
            If Not IsNothing(TextStyleData) Then
                TextStyleName = TextStyle.Name
                TopOfPipeDetLayer = TextStyle.Layer
                textcolor = TextStyle.Color
                textwidth = TextStyle.Width
                textangle = TextStyle.Angle
                textheight = TextStyle.Height
                textfont = TextStyle.Font
                TextJust = TextStyle.Just
                textgap = TextStyle.Offset
                textChars = TextStyle.Chars
                textwrap = TextStyle.Wrap
                txtstyl = TextStyle.Style
                If txtstyl = "" Then
                    txtstyl = "desc"
                End If
                ts = ThisDrawing.TextStyles.Add(TextStyleName)
                ' A font name without an extension is treated as a shape font, and a bare TrueType
                ' name is resolved into the Windows Fonts folder.
                If InStr(1, textfont, ".", CompareMethod.Text) = 0 Then
                    textfont = textfont & ".shx"
                End If
                textfont = StrConv(textfont, VbStrConv.Lowercase)
                If textfont.EndsWith(".ttf") Then
                    If Not textfont.Contains("\") Then textfont = Environment.GetEnvironmentVariable("windir") & "\Fonts\" & textfont
                End If
                FileS = textfont
                ' A rejected font file aborts the whole band, since every label would be drawn in
                ' this style.
                Try
                    ts.FontFile = FileS
                    ThisDrawing.ActiveTextStyle = ts
                Catch ex As COMException
                    MsgBox(ex.Message & "! Please check Font of Text Style '" & TextStyleName & "'",
                           vbInformation, "Surface Features")
                    TopofPipeDraw.Dispose()
                    Exit Function
                End Try
                ' The layer is created or fetched by its trimmed name and given the style's color
                ' before any text lands on it.
                AcadLayer = ThisDrawing.Layers.Add(Trim(TopOfPipeDetLayer))
                Call SetTextStyleColor(AcadLayer, textcolor)
            End If
        Else
            ' Without a stored style, a style named TOPTEXT is built from the configured font.
            TextAlignment = AttachmentPoint.BottomLeft
            TextStyleName = "TOPTEXT"
            ts = ThisDrawing.TextStyles.Add(TextStyleName)
            If InStr(1, textfont, ".", CompareMethod.Text) = 0 Then
                textfont = textfont & ".shx"
            End If
            textfont = StrConv(textfont, VbStrConv.Lowercase)
            If textfont.EndsWith(".ttf") Then
                If Not textfont.Contains("\") Then
                    Try
                        textfont = Environment.GetEnvironmentVariable("windir") & "\Fonts\" & textfont
                    Catch ex As Exception
                        MsgBox("Font not found!", vbInformation, "Top of Pipe Band")
                        Exit Function
                    End Try
                End If
            End If
            FileS = textfont
            Try
                ts.FontFile = FileS
                ThisDrawing.ActiveTextStyle = ts
            Catch ex As COMException
                MsgBox(ex.Message & "! Please check Font of Text Style '" & TextStyleName & "'",
                       vbInformation, "Progen")
                Exit Function
            End Try
        End If
        ' TextJust is set only by a stored style; BottomLeft is passed as the default for when it
        ' is empty.
        TextAlignment = BSD_Acad_Utilities.GetAcadTextAlignment(TextJust, AttachmentPoint.BottomLeft)
        ' The base point starts at the sheet origin, moved right by half the drawing length plus
        ' the border's X offset. It is then shifted by half the segment length, left when aligndir
        ' is set and right otherwise, and the first and last segments are pulled back by half the
        ' group margin. Example: BdrDrwL 30, BdrDrwXD 2, ViScale 1, dist 20, aligndir, i 0 and
        ' GroupBeg 4 give x 17, then 7, then 9.
        inspt2 = BSD_Acad_Utilities.PolarPoint(ShtBdrPt31, 0, (ActiveBorder.BdrDrwL * 0.5 + ActiveBorder.BdrDrwXD) * ViScale)
        If aligndir Then
            TextOffset = textheight * -0.5 * ViScale 'put text just below dimension line
            inspt2 = BSD_Acad_Utilities.PolarPoint(inspt2, BSD_Cmath.D2R(180), dist * 0.5)
            If i = 0 Then
                inspt2 = BSD_Acad_Utilities.PolarPoint(inspt2, 0, GroupBeg * 0.5)
            ElseIf i = UBound(shtStas, 2) Then
                inspt2 = BSD_Acad_Utilities.PolarPoint(inspt2, BSD_Cmath.D2R(180), GroupEnd * 0.5)
            End If
        Else
            TextOffset = textheight * 0.5 * ViScale 'put text just above dimension line
            inspt2 = BSD_Acad_Utilities.PolarPoint(inspt2, 0, dist * 0.5)
            If i = 0 Then
                inspt2 = BSD_Acad_Utilities.PolarPoint(inspt2, BSD_Cmath.D2R(180), GroupBeg * 0.5)
            ElseIf i = UBound(shtStas, 2) Then
                inspt2 = BSD_Acad_Utilities.PolarPoint(inspt2, 0, GroupEnd * 0.5)
            End If
        End If
        ' TOPMiddle centers the labels vertically in the band; otherwise they sit at the band's
        ' bottom offset.
        If TOPMiddle Then
            inspt2 = BSD_Acad_Utilities.PolarPoint(inspt2, BSD_Cmath.D2R(90), (ActiveBorder.BdrProfTOPYD + ActiveBorder.BdrProfTOPH * 0.5) * ViScale)
        Else
            inspt2 = BSD_Acad_Utilities.PolarPoint(inspt2, BSD_Cmath.D2R(90), ActiveBorder.BdrProfTOPYD * ViScale)
        End If
        ' StationPoint2 is the reference from which accumulated projected distances are laid out
        ' when labels are respaced; it keeps inspt2's height.
        StationPoint2 = BSD_Acad_Utilities.PolarPoint(inspt2, 0, 0.00001)
        ' rSta holds the station of the last drawn label and starts at the segment's start
        ' station.
        rSta = stSta
        stSta = CStr(rSta)
        maxy = rSta
        If ProjUnits = 1 Or ProjUnits = 4 Then 'metric
            Call US.ChangeDefaults(BSD_DataTypes.ProjectUnitType.Metric)
        End If
        ' Minimum spacing between labels is the style gap when one is given. Otherwise it is 1.4
        ' text heights, widened by 10% for text angled under 80 degrees; for example, height 0.06,
        ' ViScale 200 and angle 45 give 12 × 1.4 × 1.1 = 18.48.
        If textgap > 0 Then
            newdist = textgap * ViScale
        Else
            newdist = textheight * 1.4 * ViScale
            If textangle < 80 Then
                newdist *= 1.1
            End If
        End If
        dispsta = 0
        ' Start and end stations become drawing points, horizontal or station-type per
        ' GroupStaType, so angt is the direction of the run the labels follow.
        If GroupStaType = 0 Then
            StationCode = glbu1.calc_ptFromHSta(stSta, CDbl(staprecision))
        Else
            StationCode = glbu1.calc_ptFromSSta(stSta, CDbl(staprecision))
        End If
        PtCalc1(0) = ptCalcX
        PtCalc1(1) = ptCalcY
        PtCalc1(2) = ptCalcZ
        If GroupStaType = 0 Then
            StationCode = glbu1.calc_ptFromHSta(endSta, 10)
        Else
            StationCode = glbu1.calc_ptFromSSta(endSta, 10)
        End If
        PtCalc(0) = ptCalcX
        PtCalc(1) = ptCalcY
        PtCalc(2) = ptCalcZ
        angt = BSD_Acad_Utilities.AngleFromXAxis(PtCalc1, PtCalc)
        fact = ActiveBorder.BdrDrwL * ViScale
        Shtcnt = UBound(ProfStas, 1)
        InsPtDimText = BSD_Acad_Utilities.PolarPoint(inspt2, 0, 0)
        cnt2 = 0
        ' The walk relies on ProfStas being ascending. The first station past endSta, allowing a
        ' small tolerance, ends the drawing and returns 0, while stations before stSta are
        ' skipped.
        For i = 0 To Shtcnt
            If ProfStas(i) > endSta + 0.00001 Then
                TopofPipeDraw.Dispose()
                EndTime = Now
                TimeDiff = StartDate.Subtract(StartTime)
                ProcessTime = EndTime.Subtract(EndDate)
                Return 0
            End If
            If ProfStas(i) >= stSta And ProfStas(i) <= endSta Then
                cnt2 = cnt2 + 1
                If EndDate = "1/1/2000" Then
                    EndDate = Now
                End If
                maxy = ProfStas(i)
                ' distnoticed is the label's offset from the segment start, divided by the sheet
                ' row's Scale unless viewport scaling already applies.
                Dim distnoticed As Double
                If bViewportScale Then
                    distnoticed = maxy - stSta
                Else
                    distnoticed = (maxy - stSta) / Shtrow("Scale")
                End If
                ' Labels run right from the base point when aligndir is set and left otherwise,
                ' with the first station on the base point. Both branches then move right by half
                ' a text height, because the second one uses 180 degrees with a negative distance.
                If aligndir Then
                    If i = 0 Then
                        InsPtDimText = BSD_Acad_Utilities.PolarPoint(inspt2, 0, 0)
                    Else
                        InsPtDimText = BSD_Acad_Utilities.PolarPoint(inspt2, 0, distnoticed)
                    End If
                    InsPtDimText = BSD_Acad_Utilities.PolarPoint(InsPtDimText, 0, textheight * ViScale * 0.5)

                Else
                    If i = 0 Then
                        InsPtDimText = BSD_Acad_Utilities.PolarPoint(inspt2, BSD_Cmath.D2R(180), 0)
                    Else
                        InsPtDimText = BSD_Acad_Utilities.PolarPoint(inspt2, BSD_Cmath.D2R(180), distnoticed)
                    End If
                    InsPtDimText = BSD_Acad_Utilities.PolarPoint(InsPtDimText, BSD_Cmath.D2R(180), -textheight * ViScale * 0.5)
                End If


                ' A lift of 2% of the band height keeps the text off the band's lower edge.
                InsPtDimText = BSD_Acad_Utilities.PolarPoint(InsPtDimText, BSD_Cmath.D2R(90), (ActiveBorder.BdrProfTOPH * ViScale * 0.02))

                ' Overlap guard: a label closer than one text height to the previous one is pushed
                ' to 1.5 text heights past it. Example with a scaled height of 12, previous x 100
                ' and new x 105: deltadiff is 7, so the new x is 105 + 6 + 7 = 118.
                ' ExistingProgenPoint starts at the origin, so in this direction the first label
                ' is also checked against x 12.
                If aligndir Then
                    ' gap between text
                    If InsPtDimText(0) < (ExistingProgenPoint(0) + textheight * ViScale) Then
                        Dim deltadiff As Double
                        deltadiff = ((ExistingProgenPoint(0) + (textheight * ViScale)) - InsPtDimText(0))
                        InsPtDimText(0) = (InsPtDimText(0) + textheight * ViScale * 0.5) + deltadiff
                    End If
                Else
                    ' Mirror of the guard for leftward runs, skipped for the first drawn label;
                    ' the result lands 1.5 text heights left of the previous label.
                    If InsPtDimText(0) > (ExistingProgenPoint(0) - textheight * ViScale) And cnt2 <> 1 Then
                        Dim deltadiff As Double
                        deltadiff = InsPtDimText(0) - (ExistingProgenPoint(0) - textheight * ViScale)
                        InsPtDimText(0) = (InsPtDimText(0) - textheight * ViScale * 0.5) - deltadiff
                    End If
                End If
                ' PtCalc now holds this label's position. Its angle from the previous label is
                ' compared with the run direction angt to project station advances onto the run.
                PtCalc(0) = InsPtDimText(0) 'last position
                PtCalc(1) = InsPtDimText(1)
                PtCalc(2) = InsPtDimText(2)
                angtopOfDeleted = BSD_Acad_Utilities.AngleFromXAxis(PtCalc1, PtCalc)
                Dim angdiff As Double
                angdiff = BSD_Cmath.CalcDelta(angt, angtopOfDeleted, False)
                ' cwBearings is the label's current distance from the reference point plus the
                ' minimum spacing.
                cwBearings = (Math.Abs((InsPtDimText(0) - StationPoint2(0))) + newdist)
                ' dispsta accumulates station advances since the last drawn label, scaled like
                ' distnoticed and shortened by the cosine of the angle difference. Example:
                ' previous 100, this 110, viewport scaling and angdiff 0 add 10.
                If bViewportScale Then
                    dispsta = ((maxy) - rSta) * Math.Cos(angdiff) + dispsta
                Else
                    dispsta = (((maxy) - rSta) / Shtrow("Scale")) * Math.Cos(angdiff) + dispsta
                End If
                'the extra 0.0005 factor if being added because the cloant engineers and surveyors good code.  You have to add a fact or else the
                'computer will loose the sta and if the sta equals it then it juts reports the same sta over and over again.
                If ProjUnits = 1 Or ProjUnits = 4 Then 'metric
                    distfactor = 0.0005
                Else
                    distfactor = 0.1
                End If
                ' The label is relocated to StationPoint2 plus dispsta only when the station has
                ' moved beyond the tolerance and the accumulated projection exceeds cwBearings.
                ' That point drops the half-height shift and the 2% lift applied above.
                If maxy > rSta + distfactor * ViScale Then
                    If dispsta > cwBearings Then
                        If aligndir Then
                            InsPtDimText = BSD_Acad_Utilities.PolarPoint(StationPoint2, 0, dispsta)
                        Else
                            InsPtDimText = BSD_Acad_Utilities.PolarPoint(StationPoint2, BSD_Cmath.D2R(180), dispsta)
                        End If
                    End If
                End If
                ' ProfElev is indexed in step with ProfStas and formatted with the precision
                ' chosen earlier.
                ElevStr = Format(ProfElev(i), StationFormat)
                bext = TopofPipeDraw.DrawStationText(CStr(ThisDrawing.ActiveLayout.Name), InsPtDimText, CStr(ThisDrawing.ActiveTextStyle.Name), ElevStr, textheight * ViScale, BSD_Cmath.D2R(textangle), textwidth,
                                                     TopOfPipeDetLayer, Tags2, Args2, idcol, TextAlignment, TextStyle.Oblique, "")
                ' This label becomes the reference for the next label's overlap guard, angle
                ' calculation and station delta.
                ExistingProgenPoint = InsPtDimText
                PtCalc1(0) = PtCalc(0)
                PtCalc1(1) = PtCalc(1)
                PtCalc1(2) = PtCalc(2)
                rSta = maxy
            End If
        Next i
        ' Reached when no station passes endSta; the drawing helper is released here, as on the
        ' early exit.
        TopofPipeDraw.Dispose()
    End Function
End Class
