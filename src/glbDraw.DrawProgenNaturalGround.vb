' Draws the elevation labels of the natural ground band of one profile sheet. Each entry of
' ProfStas between stSta and endSta gets a label showing its matching ProfElev value. Settings
' come from US.GetSettings and may be overridden by a stored text style. An origin is built from
' ActiveBorder, the sheet direction and the group begin/end gaps. The origin and the alignment
' points at the sheet's end stations are computed once, before the loop. Each label is then spaced
' out from the previous one and written through BSD_DRAW.DrawStationText with extended data that
' tags it to the drawing, alignment and sheet index.
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Interop
Imports Autodesk.AutoCAD.Interop.Common
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.Colors
Imports System.Runtime.InteropServices

Partial Public Class glbDraw

    ''' <summary>
    ''' dist is the sheet's drawn length, and i is its index in shtStas. The loop below reuses i as
    ''' its counter, so on return the caller's i holds the last profile index visited. The function
    ''' returns 0 when it stops at a station past endSta; every other exit returns no explicit
    ''' value.
    ''' </summary>
    Function DrawProgenNaturalGround(ByVal dist As Double, ByRef stSta As Double, ByRef endSta As Double, ByRef i As Integer, ByRef Shtrow As DataRow)

        Dim NgDrw As New BSD_DRAW
        Dim tStart As Date = Now
        Dim et1 As Date
        Dim et2 As Date
        Dim etTot As Date = CDate("1/1/2000")
        Dim TotTS As TimeSpan
        Dim ToTS2 As TimeSpan
        Dim ExtBox As Extents3d
        Dim ids As New ObjectIdCollection
        Dim ng1 As String
        Dim fntFile As String
        Dim tSz As Double = 0.08
        Dim NGLayer As String = "NaturalGround"
        Dim NgStyle As String = ""
        Dim Txtang As Double
        Dim tWid As Double
        Dim lBorderOs As Double
        Dim hgap As Double
        Dim NGDesWrap As Boolean
        Dim NGDesChar As Integer
        Dim NGSF As Double
        Dim tStyle As New BSD_TextStyle
        Dim myTs As AcadTextStyle
        Dim apTsty As BSD_TextStyle
        Dim NGfont As String
        Dim stPrec As String
        Dim NGMid As Boolean
        Dim NgSty As Integer
        Dim tsID As Long

        Dim NGAp As AttachmentPoint
        Dim NGCol As String
        Dim stype As String
        Dim txStyle As String
        Dim NGTa As Double
        Dim ptRes As Integer

        Dim NGBxUL(2) As Double
        Dim NGBxLL(2) As Double
        Dim NGBxUR(2) As Double
        Dim NGot As Object
        Dim NgorigElevC(2) As Double
        Dim NGldrEnd(2) As Double
        Dim NgLdrST(2) As Double
        Dim NGorigTL(2) As Double
        Dim NGorigElevP(2) As Double
        Dim SdC(2) As Double
        Dim SdP(2) As Double
        Dim lBorder6 As Double
        Dim stStaOld As String
        Dim stStaNew As String
        Dim xTslope As Double
        Dim xang As Double
        Dim et1a As Long
        Dim et2a As Double
        Dim xltangx As Double
        Dim PtText As Object
        Dim hsv(2) As Double

        Dim NumLoops As Long = 0

        ' globalDbs must be open before any table lookup such as GetTextStyle.
        If globalDbs.State = 0 Then
            globalDbs.Open(DwgDB)
        End If

        'Get settings if drawing fresh -  else read from table
        With US
            ' Each setting falls back to the given default when nothing is stored; a stored text
            ' style (NgSty > 0) later replaces most of them.
            tSz = .GetSettings("AlignmentDB", "SheetExtract", "TextSize", "0.06", "<DEFAULT>", "<NA>")
            NGLayer = .GetSettings("AlignmentDB", "SheetExtract", "NGLayer", "PROGENNG", "<DEFAULT>", "<NA>")
            aligndir = .GetSettings("AlignmentDB", "SheetExtract", "Direction", True, "<DEFAULT>", "<NA>")
            Txtang = .GetSettings("AlignmentDB", "SheetExtract", "TextAngle", 90.0#, "<DEFAULT>", "<NA>")
            NGfont = .GetSettings("AlignmentDB", "SheetExtract", "NGFont", "Romans", "<DEFAULT>", "<NA>")
            tWid = .GetSettings("AlignmentDB", "SheetExtract", "Width", 0.8, "<DEFAULT>", "<NA>")
            hgap = .GetSettings("AlignmentDB", "SheetExtract", "HorGap", "0.0", "<DEFAULT>", "<NA>")
            NGDesWrap = .GetSettings("AlignmentDB", "SheetExtract", "WrapDesc", False, "<DEFAULT>", "<NA>")
            NGDesChar = .GetSettings("AlignmentDB", "SheetExtract", "MaxChars", 30, "<DEFAULT>", "<NA>")
            NGSF = .GetSettings("AlignmentDB", "SheetExtract", "Scale", 200, "<DEFAULT>", "<NA>")
            stPrec = .GetSettings("AlignmentDB", "ProfExtract", "NGPrec", "0", "<DEFAULT>", "<NA>")
            NGMid = .GetSettings("AlignmentDB", "ProfExtract", "NGMiddle", False, "<DEFAULT>", "<NA>")
        End With

        ' Without viewport scaling, sizes are not multiplied by NGSF. Station distances in the
        ' loop are instead divided by Shtrow("Scale").
        If bViewportScale = False Then
            NGSF = 1
        End If

        ' A value of -1 or 0 means no stored style, so the NGTEXT branch below is used.
        NgSty = US.GetSettings("AlignmentDB", "ProfExtract", "NGTextStyle", -1, "<DEFAULT>", "<NA>")

        NGBxUL(0) = 0.0#
        NGBxUL(1) = 0.0#
        NGBxUL(2) = 0.0#
        Dim vals(3) As Short
        Dim newVals(3) As Object

        ' Extended data pairs: 1001 is the registered application name and 1000 marks a string.
        ' The label is tagged with the drawing, the alignment and the sheet index that i holds at
        ' call time.
        vals(0) = 1001 : newVals(0) = "AD_SHT032404PROFNG"
        vals(1) = 1000 : newVals(1) = DwgDB
        vals(2) = 1000 : newVals(2) = alignID
        vals(3) = 1000 : newVals(3) = i

        staprecision = stPrec

        ' Precision picks the elevation format, e.g. staprecision 2 gives "##0.00", so 123.456
        ' prints as 123.46; unknown values print whole numbers.
        Select Case staprecision
            Case 1
                stype = "##0.0"
            Case 2
                stype = "##0.00"
            Case 3
                stype = "##0.000"
            Case 4
                stype = "##0.0000"
            Case 5
                stype = "##0.00000"
            Case Else
                stype = "##0"
        End Select

        ' Justification (ng1) is only read from a stored style; in the other branch ng1 stays
        ' unset when passed to GetAcadTextAlignment.
        If NgSty > 0 Then 'read from table
            tsID = NgSty
            apTsty = GetTextStyle(tsID)
            NgSty = tsID
            tStyle = apTsty

            If IsNothing(tStyle) = False Then

                NgStyle = tStyle.Name
                NGLayer = tStyle.Layer
                NGCol = tStyle.Color
                tWid = tStyle.Width
                Txtang = tStyle.Angle
                tSz = tStyle.Height
                NGfont = tStyle.Font
                ng1 = tStyle.Just
                lBorderOs = tStyle.Offset
                NGDesChar = tStyle.Chars
                NGDesWrap = tStyle.Wrap
                txStyle = tStyle.Style
                If txStyle = "" Then
                    txStyle = "desc"
                End If

                myTs = ThisDrawing.TextStyles.Add(NgStyle)

                ' A font name with no extension is treated as an SHX file, e.g. "Romans" becomes
                ' "romans.shx" after lowercasing.
                If InStr(1, NGfont, ".", CompareMethod.Text) = 0 Then
                    NGfont = NGfont & ".shx"
                End If
                NGfont = StrConv(NGfont, vbLowerCase)
                If NGfont.EndsWith(".ttf") Then
                    If NGfont.Contains("\") = False Then
                        ' A bare TrueType name such as "arial.ttf" is looked up under the Windows
                        ' Fonts folder taken from windir.
                        NGfont = System.Environment.GetEnvironmentVariable("windir") & "\Fonts\" & NGfont
                    End If
                End If
                fntFile = NGfont
                ' If AutoCAD rejects the font file, the user is told which style to check and
                ' nothing is drawn.
                Try
                    myTs.FontFile = fntFile
                    ThisDrawing.ActiveTextStyle = myTs
                Catch ex As COMException
                    MsgBox(ex.Message & "! Please check Font of Text Style '" & NgStyle & "'", MsgBoxStyle.Information, "Surface Features")
                    NgDrw.Dispose()
                    Exit Function
                End Try


                Dim nglayr As AcadLayer
                ' The style's layer is created or fetched before its colour is applied, so labels
                ' drawn on NGLayer show that colour.
                nglayr = ThisDrawing.Layers.Add(Trim(NGLayer))
                SetTextStyleColor(nglayr, NGCol)
            Else
                tStyle = New BSD_TextStyle
            End If

        Else 'not reading text-style from table
            NGAp = AttachmentPoint.BottomLeft
            NgStyle = "NGTEXT"
            myTs = ThisDrawing.TextStyles.Add(NgStyle)

            If InStr(1, NGfont, ".", CompareMethod.Text) = 0 Then
                NGfont = NGfont & ".shx"
            End If
            NGfont = StrConv(NGfont, vbLowerCase)
            If NGfont.EndsWith(".ttf") Then
                If NGfont.Contains("\") = False Then
                    Try
                        NGfont = System.Environment.GetEnvironmentVariable("windir") & "\Fonts\" & NGfont
                    Catch ex As System.Exception
                        MsgBox("Font not found!", MsgBoxStyle.Information, "Natural Ground Band")
                        Exit Function
                    End Try
                End If
            End If

            ' Same font normalisation as above, applied to the settings font for the fixed NGTEXT
            ' style.
            Try
                myTs.FontFile = NGfont
            Catch ex As COMException
                MsgBox("Font not found!", MsgBoxStyle.Information, "Natural Ground Band")
                NgDrw.Dispose()
                Exit Function
            End Try
            ThisDrawing.ActiveTextStyle = myTs

        End If

        NGAp = BSD_Acad_Utilities.GetAcadTextAlignment(ng1, AttachmentPoint.BottomLeft)
        ' The sheet origin starts at half the drawing length plus the border's X offset, scaled by
        ' NGSF.
        NgorigElevC = BSD_Acad_Utilities.PolarPoint(NGBxUL, 0, (ActiveBorder.BdrDrwL * 0.5 + ActiveBorder.BdrDrwXD) * NGSF)

        ' When aligndir is set, stations run right to left, so the origin moves back by half the
        ' sheet length. The first sheet (i = 0) and the last sheet (i = UBound(shtStas, 2)) are
        ' then adjusted by half the group begin and end gaps.
        If aligndir = True Then
            'reverse align dir
            lBorder6 = tSz * -0.5# * NGSF
            NgorigElevC = BSD_Acad_Utilities.PolarPoint(NgorigElevC, BSD_Cmath.D2R(180), dist * 0.5#)

            If i = 0 Then
                NgorigElevC = BSD_Acad_Utilities.PolarPoint(NgorigElevC, 0, GroupBeg * 0.5#)
            ElseIf i = UBound(shtStas, 2) Then
                NgorigElevC = BSD_Acad_Utilities.PolarPoint(NgorigElevC, BSD_Cmath.D2R(180), GroupEnd * 0.5#)
            End If
        Else
            ' Mirror of the branch above for stations running left to right.
            lBorder6 = tSz * 0.5# * NGSF
            NgorigElevC = BSD_Acad_Utilities.PolarPoint(NgorigElevC, 0, dist * 0.5#)

            If i = 0 Then
                NgorigElevC = BSD_Acad_Utilities.PolarPoint(NgorigElevC, BSD_Cmath.D2R(180), GroupBeg * 0.5#)
            ElseIf i = UBound(shtStas, 2) Then
                NgorigElevC = BSD_Acad_Utilities.PolarPoint(NgorigElevC, 0, GroupEnd * 0.5#)
            End If
        End If



        ' The label baseline sits either at the centre of the NG band or at its lower offset,
        ' BdrProfNGYD.
        If NGMid = True Then
            NgorigElevC = BSD_Acad_Utilities.PolarPoint(NgorigElevC, BSD_Cmath.D2R(90), (ActiveBorder.BdrProfNGYD + ActiveBorder.BdrProfNGH * 0.5) * NGSF) 'Base position on middle of the band
        Else
            NgorigElevC = BSD_Acad_Utilities.PolarPoint(NgorigElevC, BSD_Cmath.D2R(90), ActiveBorder.BdrProfNGYD * NGSF)
        End If

        ' NgLdrST is the fixed reference from which both the overlap distance NGot and the slope
        ' distance xTslope are measured.
        NgLdrST = BSD_Acad_Utilities.PolarPoint(NgorigElevC, 0, 0.00001)
        ' The round trip through a string also writes the value back into the caller's stSta.
        stStaOld = CStr(stSta)
        stSta = stStaOld
        stStaNew = stStaOld

        If ProjUnits = 1 Or ProjUnits = 4 Then
            US.ChangeDefaults(BSD_DataTypes.ProjectUnitType.Metric)
        End If

        ' calc_ptFromHSta and calc_ptFromSSta leave their result in the shared ptCalcX/Y/Z. Each
        ' call must therefore be read before the next one overwrites it.
        xTslope = 0#
        If GroupStaType = 0 Then
            ptRes = glbu1.calc_ptFromHSta(stSta, staprecision)
        Else
            ptRes = glbu1.calc_ptFromSSta(stSta, staprecision)
        End If

        SdC(0) = ptCalcX
        SdC(1) = ptCalcY
        SdC(2) = ptCalcZ

        If GroupStaType = 0 Then
            ptRes = glbu1.calc_ptFromHSta(endSta, 10)
        Else
            ptRes = glbu1.calc_ptFromSSta(endSta, 10)
        End If

        SdP(0) = ptCalcX
        SdP(1) = ptCalcY
        SdP(2) = ptCalcZ

        ' xang is the direction of the sheet from its start point to its end point. Each label's
        ' deviation from it later scales station gaps by cos(TT).
        xang = BSD_Acad_Utilities.AngleFromXAxis(SdC, SdP)
        NGTa = ActiveBorder.BdrDrwL * NGSF

        et1a = UBound(ProfStas)
        PtText = BSD_Acad_Utilities.PolarPoint(NgorigElevC, 0, 0.0#)
        Dim numTX As Long = 0

        ' ProfStas and ProfElev are parallel arrays indexed by the same i.
        For i = 0 To et1a
            ' Once a station passes endSta, no later entry is examined, so ProfStas must ascend
            ' for every in-range station to be drawn.
            If ProfStas(i) > endSta + 0.00001 Then
                NgDrw.Dispose()
                et2 = Now
                TotTS = et1.Subtract(tStart)
                ToTS2 = et2.Subtract(etTot)

                Return 0
            End If

            If ProfStas(i) >= stSta And ProfStas(i) <= endSta + 0.00001 Then
                numTX += 1
                If etTot = CDate("1/1/2000") Then
                    etTot = Now
                End If

                stStaNew = CStr(ProfStas(i))
                ' The offset along the band is the station distance from the sheet start, divided
                ' by the sheet scale when viewport scaling is off.
                If bViewportScale Then
                    xltangx = (CDbl(stStaNew) - stSta)
                Else
                    xltangx = CDbl((CDbl(stStaNew) - stSta)) / Shtrow("Scale")
                End If

                ' Text moves half a text height past its station so that rotated text centres on
                ' the station.
                If aligndir = True Then
                    If i = 0 Then
                        PtText = BSD_Acad_Utilities.PolarPoint(NgorigElevC, 0, 0)
                    Else
                        PtText = BSD_Acad_Utilities.PolarPoint(NgorigElevC, 0, xltangx)

                    End If
                    PtText = BSD_Acad_Utilities.PolarPoint(PtText, 0, CDbl(tSz) * NGSF * 0.5)
                Else
                    If i = 0 Then
                        PtText = BSD_Acad_Utilities.PolarPoint(NgorigElevC, BSD_Cmath.D2R(180), 0)
                    Else
                        PtText = BSD_Acad_Utilities.PolarPoint(NgorigElevC, BSD_Cmath.D2R(180), xltangx)

                    End If
                    PtText = BSD_Acad_Utilities.PolarPoint(PtText, BSD_Cmath.D2R(180), 0 - CDbl(tSz) * NGSF * 0.5)
                End If

                ' A lift of 2% of the band height keeps text off the band's lower line.
                PtText = BSD_Acad_Utilities.PolarPoint(PtText, BSD_Cmath.D2R(90), ActiveBorder.BdrProfNGH * NGSF * 0.02)

                ' hsv holds the previous label's position. Example with tSz 0.06 and NGSF 1:
                ' previous x 1.00 and new x 1.03 is closer than 0.06, so xshift = 0.03 and x
                ' becomes 1.03 + 0.03 + 0.03 = 1.09.
                If aligndir = True Then
                    '--- Test the next x of Actual text
                    If PtText(0) < hsv(0) + CDbl(tSz) * NGSF Then
                        Dim xshift As Double = (hsv(0) + (CDbl(tSz) * NGSF)) - PtText(0)
                        PtText(0) = PtText(0) + (CDbl(tSz) * NGSF * 0.5) + xshift

                    End If
                Else
                    ' Reverse case, e.g. previous 1.00 and new 0.97 gives xover 0.03 and x 0.91.
                    ' The first label is exempt so it may sit at the band start.
                    If PtText(0) > hsv(0) - CDbl(tSz) * NGSF And numTX <> 1 Then 'is it the first letter ? - yes - allow full pos at start of band
                        Dim xover As Double = (PtText(0) - (hsv(0) - (CDbl(tSz) * NGSF)))
                        PtText(0) = PtText(0) - (CDbl(tSz) * NGSF * 0.5) - xover

                    End If
                End If

                ' The angle from the previous label point (the start station's alignment point on
                ' the first pass) to this label gives TT against the sheet direction xang.
                SdP(0) = CDbl(PtText(0)) : SdP(1) = CDbl(PtText(1)) : SdP(2) = CDbl(PtText(2))

                et2a = BSD_Acad_Utilities.AngleFromXAxis(SdC, SdP)
                Dim TT As Double
                TT = BSD_Cmath.CalcDelta(xang, et2a, False)

                NGot = Math.Abs(PtText(0) - NgLdrST(0)) + hgap

                ' xTslope accumulates station gaps projected by cos(TT). It is the distance along
                ' the band that the stations themselves would need.
                If bViewportScale Then
                    xTslope = (CDbl(stStaNew) - CDbl(stStaOld)) * Math.Cos(TT) + xTslope
                Else
                    xTslope = (CDbl(stStaNew) - CDbl(stStaOld)) / Shtrow("Scale") * Math.Cos(TT) + xTslope
                End If

                Dim xtol As Double

                If ProjUnits = 1 Or ProjUnits = 4 Then
                    xtol = 0.0005
                Else
                    xtol = 0.1
                End If

                ' Only when the station advanced by more than the unit tolerance (0.0005 metric,
                ' otherwise 0.1, times NGSF) does the projected distance replace the spaced
                ' position, and only if it lies farther than NGot.
                If CDbl(stStaNew) > CDbl(stStaOld) + xtol * NGSF Then
                    If xTslope > NGot Then
                        If aligndir = True Then
                            PtText = BSD_Acad_Utilities.PolarPoint(NgLdrST, 0, xTslope)
                        Else
                            PtText = BSD_Acad_Utilities.PolarPoint(NgLdrST, BSD_Cmath.D2R(180), xTslope)
                        End If
                    End If

                End If

                Dim tt2 As String

                tt2 = Format(ProfElev(i), stype)


                ' Elevation text is drawn in the active layout with the extended data built above.
                ' Oblique comes from tStyle, which is an empty style when no stored style was
                ' loaded.
                ExtBox = NgDrw.DrawStationText(ThisDrawing.ActiveLayout.Name, PtText, ThisDrawing.ActiveTextStyle.Name, tt2, (tSz * NGSF), BSD_Cmath.D2R(Txtang), tWid, NGLayer, vals, newVals, ids, NGAp, tStyle.Oblique, "")

                ' These updates make the next label's overlap test, angle and station gap relative
                ' to this label.
                hsv = PtText
                SdC(0) = SdP(0) : SdC(1) = SdP(1) : SdC(2) = SdP(2)

                stStaOld = stStaNew

            End If
        Next
        ' NgDrw is released on every exit path that follows its creation.
        NgDrw.Dispose()

    End Function


End Class
