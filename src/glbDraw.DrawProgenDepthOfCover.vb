' Places depth-of-cover values as text along a profile band on the current sheet. It reads band
' settings, which a configured text style can override, and sets up the AutoCAD text style, font
' and layer. It then finds the band's base point from the active border and the sheet's station
' span. Finally it walks the global station list, turning each station inside stSta..endSta into a
' text position and writing the matching value from ProfCurrentShtDOC. Text is pushed sideways
' when it would crowd the previous label. The station-to-point helpers return their results
' through the global ptCalcX/Y/Z, so each call must be read before the next one.
Option Strict Off
Option Explicit On

Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Interop.Common
Imports ADODB
Imports System.Runtime.InteropServices
Imports System.Math

Partial Public Class glbDraw

    ''' <summary>
    ''' Because i is ByRef and is reused as the loop counter, the caller's i ends at the last index
    ''' visited. The xdata built below stores i as it was on entry.
    ''' </summary>
    Public Function DrawProgenDepthOfCover(dist As Double, ByRef stSta As Double, ByRef endSta As Double, ByRef i As Integer, ByRef Shtrow As DataRow)
        Dim bd As New BSD_DRAW
        Dim nowBegin As Date = Now
        Dim nowEnd As Date
        Dim nowFinish As Date
        Dim nowStart As Date = CDate("1/1/2000")
        Dim runningTime As TimeSpan
        Dim runningTime2 As TimeSpan
        Dim theExts As Extents3d
        Dim Ids As New ObjectIdCollection
        Dim txth As Double = 0.08
        Dim lyr As String = "DepthOfCover"
        Dim txtStyle As String = ""
        Dim asrot, TxtWid, tmp2, HorGap As Double
        Dim wrap As Boolean
        Dim numchar As Integer
        Dim attp As AttachmentPoint
        Dim TextStyle As New BSD_TextStyle
        Dim AcadTxtStyle As AcadTextStyle
        Dim font, fstr, strjustify As String
        Dim coltxt As String
        Dim decpts As Integer
        Dim WPt(2), WEPt(2), NewPt(2), NewPt2(2), NewPt3(2), NewPt4(2), NewPtp(2), NewBeg(2), NewEnd(2) As Double
        Dim ang As Double
        Dim prevSta, tststa As String
        Dim gapDist As Object
        Dim incl, intext As Double
        Dim SumOfHoriGaps As Double
        Dim Plwth As Double
        Dim LastAng, angdiff As Double
        Dim rcnt As Long
        Dim lastIdx As Long
        Dim origPt As Object

        ' ADODB state 0 means closed, so the shared drawing database is opened only when needed.
        If Skyline_Globals.globalDbs.State = 0 Then Skyline_Globals.globalDbs.Open(Skyline_Globals.DwgDB)
        'get settings
        Dim staprec As String
        Dim txtFormat As String
        Dim WkStadrag As Boolean
        Dim txtStyleId As Integer
        Dim fmtstr As String

        ' Each setting is read with the fifth-from-last argument as its default, e.g. text size
        ' 0.06 and layer PROGENDC when nothing is stored.
        txth = Skyline_Globals.US.GetSettings("AlignmentDB", "SheetExtract", "TextSize", "0.06", "<DEFAULT>", "<NA>")
        lyr = Skyline_Globals.US.GetSettings("AlignmentDB", "SheetExtract", "DOCLayer", "PROGENDC", "<DEFAULT>", "<NA>")
        aligndir = Skyline_Globals.US.GetSettings("AlignmentDB", "SheetExtract", "Direction", True, "<DEFAULT>", "<NA>")
        asrot = Skyline_Globals.US.GetSettings("AlignmentDB", "SheetExtract", "TextAngle", 90.0, "<DEFAULT>", "<NA>")
        TxtWid = Skyline_Globals.US.GetSettings("AlignmentDB", "SheetExtract", "Width", 0.8, "<DEFAULT>", "<NA>")
        font = Skyline_Globals.US.GetSettings("AlignmentDB", "SheetExtract", "DOCFont", "Romans", "<DEFAULT>", "<NA>")
        HorGap = Skyline_Globals.US.GetSettings("AlignmentDB", "SheetExtract", "HorGap", "0.0", "<DEFAULT>", "<NA>")
        wrap = Skyline_Globals.US.GetSettings("AlignmentDB", "SheetExtract", "WrapDesc", False, "<DEFAULT>", "<NA>")
        numchar = Skyline_Globals.US.GetSettings("AlignmentDB", "SheetExtract", "MaxChars", 30, "<DEFAULT>", "<NA>")
        incl = Skyline_Globals.US.GetSettings("AlignmentDB", "SheetExtract", "Scale", 200, "<DEFAULT>", "<NA>")
        staprec = Skyline_Globals.US.GetSettings("AlignmentDB", "ProfExtract", "DOCPrec", "0", "<DEFAULT>", "<NA>")
        WkStadrag = Skyline_Globals.US.GetSettings("AlignmentDB", "ProfExtract", "DOCMiddle", False, "<DEFAULT>", "<NA>")
        ' Without viewport scaling, sizes stay in sheet units and station offsets are divided by
        ' the sheet row's Scale instead.
        If Skyline_Globals.bViewportScale = False Then incl = 1

        'Get Text Style from the Table
        txtStyleId = Skyline_Globals.US.GetSettings("AlignmentDB", "ProfExtract", "DOCTextStyle", -1, "<DEFAULT>", "<NA>")
        WPt(0) = 0.0
        WPt(1) = 0.0
        WPt(2) = 0.0
        ' Xdata attached to every label: group 1001 holds the registered application name and each
        ' 1000 holds a string. The strings are the drawing database, the alignment ID and the
        ' entry value of i.
        Dim SDataC(3) As Short
        Dim SDataV(3) As Object

        SDataC(0) = 1001
        SDataV(0) = "AD_SHT032404PROFDOC"
        SDataC(1) = 1000
        SDataV(1) = Skyline_Globals.DwgDB
        SDataC(2) = 1000
        SDataV(2) = Skyline_Globals.alignID
        SDataC(3) = 1000
        SDataV(3) = i
        Skyline_Globals.staprecision = CInt(staprec)   'added on 4/21/07

        ' Precision picks the number of decimals. For example, 2 gives "##0.00", so 3.456 prints
        ' as 3.46, and any value outside 1 to 5 prints as a whole number.
        If Skyline_Globals.staprecision = 1 Then
            txtFormat = "##0.0"
        ElseIf Skyline_Globals.staprecision = 2 Then
            txtFormat = "##0.00"
        ElseIf Skyline_Globals.staprecision = 3 Then
            txtFormat = "##0.000"
        ElseIf Skyline_Globals.staprecision = 4 Then
            txtFormat = "##0.0000"
        ElseIf Skyline_Globals.staprecision = 5 Then
            txtFormat = "##0.00000"
        Else
            txtFormat = "##0"
        End If


        ' A positive style ID replaces the setting values with those of the stored style. When no
        ' ID is set, the drawing's current active text style is used unchanged.
        If txtStyleId > 0 Then

            TextStyle = GetTextStyle(txtStyleId)
            If IsNothing(TextStyle) = False Then

                txtStyle = TextStyle.Name
                lyr = TextStyle.Layer
                coltxt = TextStyle.Color
                TxtWid = TextStyle.Width
                asrot = TextStyle.Angle
                txth = TextStyle.Height
                font = TextStyle.Font
                strjustify = TextStyle.Just
                tmp2 = TextStyle.Offset
                numchar = TextStyle.Chars
                wrap = TextStyle.Wrap
                fmtstr = TextStyle.Style
                ' A blank style format falls back to "desc".
                If fmtstr = "" Then fmtstr = "desc"

                AcadTxtStyle = Skyline_Globals.ThisDrawing.TextStyles.Add(txtStyle)
                ' A font name with no extension is taken as a shape font. A bare TrueType name
                ' gets the Windows Fonts folder prefixed, so "Arial.TTF" becomes
                ' "<windir>\Fonts\arial.ttf".
                If InStr(1, font, ".", CompareMethod.Text) = 0 Then font = font & ".shx"

                font = StrConv(font, VbStrConv.Lowercase)

                If font.EndsWith(".ttf") Then
                    If Not font.Contains("\") Then
                        font = System.Environment.GetEnvironmentVariable("windir") & "\Fonts\" & font 'from email 12/07/19
                    End If
                End If
                fstr = font
                ' An invalid font file makes AutoCAD throw, and the whole band is abandoned with a
                ' message rather than drawn in a wrong font.
                Try
                    AcadTxtStyle.fontFile = fstr
                    Skyline_Globals.ThisDrawing.ActiveTextStyle = AcadTxtStyle
                Catch ex As COMException
                    MsgBox(ex.Message & "! Please check Font of Text Style '" & txtStyle & "'", MsgBoxStyle.Information, "Surface Features")
                    bd.Dispose()
                    Exit Function
                End Try

                Dim xx As AcadLayer = Skyline_Globals.ThisDrawing.Layers.Add(Trim(lyr))
                SetTextStyleColor(xx, coltxt)
            Else
                ' The ID pointed to no stored style, so a DOCTEXT style is built from the settings
                ' font.
                TextStyle = New BSD_TextStyle
                attp = AttachmentPoint.BottomLeft
                txtStyle = "DOCTEXT"
                AcadTxtStyle = Skyline_Globals.ThisDrawing.TextStyles.Add(txtStyle)
                If InStr(1, font, ".", CompareMethod.Text) = 0 Then font = font & ".shx"

                font = StrConv(font, VbStrConv.Lowercase)

                If font.EndsWith(".ttf") Then
                    If Not font.Contains("\") Then
                        Try
                            font = System.Environment.GetEnvironmentVariable("windir") & "\Fonts\" & font  'from email 12/07/19
                        Catch ex As Exception
                            MsgBox("Font not found!", MsgBoxStyle.Information, "Depth of Cover Band")
                            Exit Function
                        End Try
                    End If
                End If

                Try
                    AcadTxtStyle.fontFile = font
                    Skyline_Globals.ThisDrawing.ActiveTextStyle = AcadTxtStyle
                Catch ex As Exception
                    MsgBox(ex.Message & "! Please check Font '" & font & "'", MsgBoxStyle.Information, "Depth of Cover Band")
                    bd.Dispose()
                    Exit Function
                End Try

            End If


            ' Inside the style branch, justification comes from the stored style, with BottomLeft
            ' passed as the fallback.
            attp = BSD_Acad_Utilities.GetAcadTextAlignment(strjustify, AttachmentPoint.BottomLeft)

        End If



        ' The base point starts at the sheet's horizontal centre plus the border X offset. For
        ' example, BdrDrwL 30, BdrDrwXD 2 and incl 1 give x = 17.
        WEPt = BSD_Acad_Utilities.PolarPoint(WPt, 0, (Skyline_Globals.ActiveBorder.BdrDrwL * 0.5 + Skyline_Globals.ActiveBorder.BdrDrwXD) * incl)
        ' The base point moves half the station span against the drawing direction, reaching the
        ' span's starting end. The first and last sheets are also shifted by half the group begin
        ' or end allowance, so a span of 20 moves x from 17 to 7 when aligndir is True.
        If aligndir = True Then
            intext = -1 * txth * 0.5 * incl

            WEPt = BSD_Acad_Utilities.PolarPoint(WEPt, CDbl(BSD_Cmath.D2R(180)), dist * 0.5)
            If i = 0 Then
                WEPt = BSD_Acad_Utilities.PolarPoint(WEPt, 0, Skyline_Globals.GroupBeg * 0.5)
            ElseIf i = UBound(Skyline_Globals.shtStas, 2) Then
                WEPt = BSD_Acad_Utilities.PolarPoint(WEPt, CDbl(BSD_Cmath.D2R(180)), Skyline_Globals.GroupEnd * 0.5)
            End If
        Else
            intext = txth * 0.5 * incl
            WEPt = BSD_Acad_Utilities.PolarPoint(WEPt, 0, dist * 0.5)
            If i = 0 Then
                WEPt = BSD_Acad_Utilities.PolarPoint(WEPt, CDbl(BSD_Cmath.D2R(180)), Skyline_Globals.GroupBeg * 0.5)
            ElseIf i = UBound(Skyline_Globals.shtStas, 2) Then
                WEPt = BSD_Acad_Utilities.PolarPoint(WEPt, 0, Skyline_Globals.GroupEnd * 0.5)
            End If
        End If

        ' DOCMiddle raises the text to the middle of the band instead of leaving it at the band's
        ' Y offset.
        If WkStadrag = True Then
            WEPt = BSD_Acad_Utilities.PolarPoint(WEPt, CDbl(BSD_Cmath.D2R(90)), (Skyline_Globals.ActiveBorder.BdrProfDCYD + Skyline_Globals.ActiveBorder.BdrProfDCH * 0.5) * incl)
        Else
            WEPt = BSD_Acad_Utilities.PolarPoint(WEPt, CDbl(BSD_Cmath.D2R(90)), (Skyline_Globals.ActiveBorder.BdrProfDCYD) * incl)
        End If

        'start points
        NewBeg = BSD_Acad_Utilities.PolarPoint(WEPt, 0, 0.00001)

        ' prevSta and tststa are strings. Arithmetic on them relies on Option Strict Off
        ' converting them implicitly.
        prevSta = stSta
        stSta = prevSta
        tststa = prevSta

        ' Project units 1 and 4 switch the settings defaults to metric.
        If Skyline_Globals.ProjUnits = 1 Or Skyline_Globals.ProjUnits = 4 Then
            Skyline_Globals.US.ChangeDefaults(BSD_DataTypes.ProjectUnitType.Metric)
        End If
        SumOfHoriGaps = 0
        'determine starting point

        If Skyline_Globals.GroupStaType = 0 Then
            decpts = glbu1.calc_ptFromHSta(stSta, Skyline_Globals.staprecision)
        Else
            decpts = glbu1.calc_ptFromSSta(stSta, Skyline_Globals.staprecision)
        End If

        NewPt3(0) = Skyline_Globals.ptCalcX
        NewPt3(1) = Skyline_Globals.ptCalcY
        NewPt3(2) = Skyline_Globals.ptCalcZ

        'determine last point
        If Skyline_Globals.GroupStaType = 0 Then
            decpts = glbu1.calc_ptFromHSta(endSta, 10)
        Else
            decpts = glbu1.calc_ptFromSSta(endSta, 10)
        End If

        NewPt4(0) = Skyline_Globals.ptCalcX
        NewPt4(1) = Skyline_Globals.ptCalcY
        NewPt4(2) = Skyline_Globals.ptCalcZ

        ' ang is the direction of the sheet's run from start station to end station. Each label's
        ' angle is compared against it below.
        ang = BSD_Acad_Utilities.AngleFromXAxis(NewPt3, NewPt4)

        Plwth = Skyline_Globals.ActiveBorder.BdrDrwL * incl
        lastIdx = UBound(Skyline_Globals.ProfCurrentShtSta)

        origPt = BSD_Acad_Utilities.PolarPoint(WEPt, 0, 0)
        rcnt = 0
        For i = 0 To lastIdx
            ' The loop stops at the first station more than 0.00001 past endSta, so later entries
            ' are never examined and the list is expected in ascending order.
            If Skyline_Globals.ProfCurrentShtSta(i) > endSta + 0.00001 Then
                bd.Dispose()
                nowFinish = Now
                runningTime = (nowEnd.Subtract(nowBegin))
                runningTime2 = (nowFinish.Subtract(nowStart))
                Return 0
            End If
            ' Stations before stSta are skipped without drawing anything.
            If (Skyline_Globals.ProfCurrentShtSta(i) >= stSta And Skyline_Globals.ProfCurrentShtSta(i) <= endSta) Then
                rcnt = rcnt + 1
                If nowStart = CDate("1/1/2000") Then
                    nowStart = Now
                End If

                tststa = Skyline_Globals.ProfCurrentShtSta(i)

                Dim TSta As Double

                ' TSta is the station offset from the sheet start. For example, station 150 with
                ' stSta 100 and Scale 50 gives 1.0 without viewport scaling, or 50 with it.
                If Skyline_Globals.bViewportScale = True Then
                    TSta = CDbl(tststa) - stSta

                Else
                    TSta = (CDbl(tststa) - stSta) / Shtrow("Scale")

                End If
                ' The index-0 station sits on the base point and the others sit TSta along the
                ' drawing direction. Half a text height is then added so the text is centred on
                ' its station.
                If aligndir = True Then
                    If i = 0 Then
                        origPt = BSD_Acad_Utilities.PolarPoint(WEPt, 0, 0)
                    Else
                        origPt = BSD_Acad_Utilities.PolarPoint(WEPt, 0, TSta)

                    End If
                    origPt = BSD_Acad_Utilities.PolarPoint(origPt, 0.0, (txth * incl) * 0.5)
                Else
                    If i = 0 Then
                        origPt = BSD_Acad_Utilities.PolarPoint(WEPt, BSD_Cmath.D2R(180), 0)
                    Else
                        origPt = BSD_Acad_Utilities.PolarPoint(WEPt, BSD_Cmath.D2R(180), TSta)

                    End If
                    origPt = BSD_Acad_Utilities.PolarPoint(origPt, BSD_Cmath.D2R(180), (-txth * incl) * 0.5)
                End If

                ' Lifts the text by 2% of the band height.
                origPt = BSD_Acad_Utilities.PolarPoint(origPt, BSD_Cmath.D2R(90), Skyline_Globals.ActiveBorder.BdrProfDCH * incl * 0.02)

                ' The label is kept at least one text height clear of the previous one. For
                ' example, with txth 0.08, incl 1, a previous x of 5.00 and a new x of 5.03, idx0
                ' is 0.05 and the new x becomes 5.12. NewPtp starts at zero, and the
                ' reversed-direction test skips the first drawn label through rcnt.
                If aligndir Then
                    If origPt(0) < NewPtp(0) + (txth * incl) Then
                        Dim idx0 As Double = (NewPtp(0) + (txth * incl)) - origPt(0)
                        origPt(0) = origPt(0) + ((txth * incl) * 0.5) + idx0
                    End If
                Else
                    If origPt(0) > NewPtp(0) - (txth * incl) And rcnt <> 1 Then
                        Dim idx0 As Double = origPt(0) - (NewPtp(0) - (txth * incl))
                        origPt(0) = origPt(0) - ((txth * incl) * 0.5) - idx0
                    End If

                End If

                ' The label point becomes NewPt4 so that its angle from the previous label can be
                ' measured against the run direction.
                NewPt4(0) = origPt(0)
                NewPt4(1) = origPt(1)
                NewPt4(2) = origPt(2)
                LastAng = BSD_Acad_Utilities.AngleFromXAxis(NewPt3, NewPt4)
                angdiff = BSD_Cmath.CalcDelta(ang, LastAng, False)

                ' gapDist is how far the computed label lies from NewBeg, plus the configured
                ' extra horizontal gap.
                gapDist = Abs(origPt(0) - NewBeg(0)) + HorGap

                ' SumOfHoriGaps accumulates each station step, scaled like TSta and projected by
                ' the cosine of the angle difference. It is a running along-band distance from
                ' NewBeg.
                If Skyline_Globals.bViewportScale = True Then
                    SumOfHoriGaps = CDbl(tststa - CDbl(prevSta)) * Cos(angdiff) + SumOfHoriGaps
                Else
                    SumOfHoriGaps = ((CDbl(tststa - CDbl(prevSta)) / Shtrow("Scale")) * Cos(angdiff)) + SumOfHoriGaps
                End If
                Dim de As Double
                ' The minimum station step that counts as a real advance is 0.0005 in metric units
                ' and 0.1 otherwise, times incl.
                If Skyline_Globals.ProjUnits = 1 Or Skyline_Globals.ProjUnits = 4 Then
                    de = 0.0005
                Else
                    de = 0.1
                End If
                If CDbl(tststa) > CDbl(CDbl(prevSta) + (de * incl)) Then
                    ' When the accumulated distance is beyond the computed position, the label is
                    ' moved out to NewBeg plus that distance, keeping labels in station order.
                    If SumOfHoriGaps > gapDist Then
                        If aligndir = True Then
                            origPt = BSD_Acad_Utilities.PolarPoint(NewBeg, 0, SumOfHoriGaps)
                        Else
                            origPt = BSD_Acad_Utilities.PolarPoint(NewBeg, CDbl(BSD_Cmath.D2R(180)), SumOfHoriGaps)
                        End If
                    End If

                End If

                'Text placing
                Dim oldsta1 As String
                ' The printed text is the depth-of-cover value at the same index, not the station
                ' itself.
                oldsta1 = Format(Skyline_Globals.ProfCurrentShtDOC(i), txtFormat)
                theExts = bd.DrawStationText(Skyline_Globals.ThisDrawing.ActiveLayout.Name, origPt, Skyline_Globals.ThisDrawing.ActiveTextStyle.Name, oldsta1, (txth * incl), BSD_Cmath.D2R(asrot), TxtWid, Trim(lyr), SDataC, SDataV, Ids, attp, TextStyle.Oblique, "")
                ' The state for the next station is carried forward: the last label point for the
                ' overlap test, the angle origin, and the previous station.
                NewPtp = origPt
                NewPt3(0) = NewPt4(0)
                NewPt3(1) = NewPt4(1)
                NewPt3(2) = NewPt4(2)
                prevSta = tststa


            End If

        Next
        ' This is reached only when no station went past endSta.
        bd.Dispose()
    End Function

End Class
