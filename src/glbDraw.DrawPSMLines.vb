' Draws the two matchlines for one plan sheet into paper space of the active AutoCAD drawing,
' along with their station, milepost or kilometre labels. It can also add sheet-reference text,
' wipeout masks, milepost symbols, perpendicular adjustments and hatching. Options come from the
' AlignmentDB/SheetExtract settings, and a stored linear style and text style can override them.
' Eight points are then derived from the sheet origin, the ActiveBorder extents and the sheet's
' pad and group distances. The sheet's DataRow supplies the begin and end equation stations and
' the neighbouring sheet names, while the Direction setting decides which end of the sheet each
' label describes. Every created entity carries the same XData tag, and ActiveBorder.BdrDrwYD may
' be lowered for a vertical offset and is restored on both the normal and the error path.
Imports System.Math
Imports Autodesk.AutoCAD.Interop.Common
Imports Autodesk.AutoCAD.Interop
Imports System.Runtime.InteropServices
Imports ADODB
Imports Autodesk.AutoCAD
Imports Skyline.TORRAVIO_Cmath
Imports Skyline.TORRAVIO_Acad_Utilities
Imports Skyline.TORRAVIO_DataTypes
Imports Skyline.TORRAVIO_RailDataDB2
Imports Autodesk
Imports Skyline.TORRAVIO_LicenseType
Partial Public Class glbDraw


        ''' <summary>
        ''' X and Y give the start point P1, and dist is the spacing between the two lines along
        ''' angle 0. The value i is tested against 0 and the upper bound of shtStas to choose the
        ''' pad and group terms, and it is written into the XData. SF is ByRef, so the caller's
        ''' variable becomes 1 whenever bViewportScale is False. SheetVOffset is only tested for
        ''' being nonzero; the amount applied comes from the row's VOffset column. Exceptions are
        ''' logged rather than raised, apart from a font COM failure, which shows a message box and
        ''' exits.
        ''' </summary>
        Public Function DrawPSMLines(ByRef X As Double, ByRef Y As Double, ByRef dist As Double, ByRef dist1 As Double, ByRef i As Integer, ByRef SF As Double, ByRef numerrs As Integer, ByVal shtrow As DataRow, Optional ByRef SheetVOffset As Double = 0) As Long
            'draws matchlines on the plan sheet
            ' This is version two that uses X- DATA tagging to allow Skyline to control the Look and placement of the matchlines.
            Dim ThisRL As AcadText
            Dim ThisML As AcadText
            Dim thisML2 As AcadText
            Dim thisML3 As AcadText
            Dim Tmpstr As String
            Dim hscale As Double
            Dim Patterntext As String
            Dim linewidth As Double
            Dim EraseBoundry As Boolean
            Dim PerpBlock1 As AcadBlockReference
            Dim PerpBlock2 As AcadBlockReference
            Dim MatchlinebeforeTextStyle As String
            Dim MLJUST As String
            Dim TXSTStyle As String
            Dim LandedStaStr As String
            Dim desc As String
            ' P1 is the origin and P2 the baseline point of the first line. P3 and P6 are the ends
            ' of the first line, P5 and P8 the ends of the second line, and P4 and P7 the anchor
            ' points of their labels.
            Dim P1(2), P2(2), P3(2), P4(2), P5(2), P6(2), P7(2), P8(2) As Double
            Dim ThisAL As AcadLayer
            Dim objML2 As AcadLayer
            Dim docname As String
            Dim ml2Line As String
            Dim StaFormat As String
            Dim MPLAYER As String
            Dim MLWidth As String
            Dim MLPrefix As String
            Dim FontType As String
            Dim MLLayer As String
            Dim MLTextHight As String
            Dim ML2Prefix As String
            Dim RRSymbol As String
            Dim layer As String
            Dim MC2Direction As String
            Dim CBMP As Boolean
            Dim CBMatchLine1 As Boolean
            Dim Direction As Boolean
            Dim CBMatchLine2 As Boolean
            Dim obRR As Boolean
            Dim ShowMPOnCB As Boolean
            Dim Offset As String
            ' These group codes pair index by index with the values in TempArray when SetXData is
            ' called on each entity.
            Dim xDataArrayValue(3) As Short
            Dim TempArray(3) As Object
            Dim MLOffset As Double
            Dim UseMilePost As Boolean
            Dim MLlength As Double
            Dim FullMatchline As Boolean
            Dim LinearStyle_db As Integer
            Dim TextStyle_db As Integer
            Dim linearstyle As New TORRAVIO_LinearStyle
            Dim HPattern As String
            Dim ML2 As AcadLWPolyline
            Dim MatchLine As AcadLWPolyline
            Dim mlLayerbeforeTextStyle As String
            Dim TextColor As String
            Dim MLTextWidth As String
            Dim TextAngle As Double
            Dim TextHeight As String
            Dim MLFONT As String
            Dim textOffset As String
            Dim MLCHARS As String
            Dim TxtAlign As AcAlignment
            Dim tstring As String
            Dim MLStaStr As String
            Dim Stareq As String
            Dim MPStr As String
            Dim TopInsPt As Object
            Dim ML2HTInsPt As Object
            Dim SaveYD As Double
            Dim MLAppend As Boolean
            Dim textstyle As New TORRAVIO_TextStyle
            Dim MPPrecision As Integer
            Dim masktext As Boolean = False
            Dim objSettings As New TORRAVIO_Settings
            Dim DrawToHi As Double
            Dim DrawToLow As Double
            Dim BeBackDist As Double
            Dim MainInsPt As Object
            Dim angle As Object
            Dim tmp1 As Object
            Dim tmp2 As Object
            Dim MainInsPt2 As Object
            Dim angle2 As Object
            Dim tmp3 As Object
            Dim tmp4 As Object
            Dim SymbolString As String
            Dim ft As Array
            Dim POINTCODE As String
            Try
                ' BdrDrwYD is saved before anything can change it. Both the normal end and the
                ' Catch write it back, so the lowering for a vertical sheet offset never outlives
                ' this call.
                SaveYD = ActiveBorder.BdrDrwYD
                tstring = "##0.0000"

                ' MLOffset is how far P6, the top of the first line, stops short of full height
                ' when CBMilePost is on. It is 0.01 for DesignBuild projects and 0.4 otherwise,
                ' and it is multiplied by SF together with the rest of that height.
                If Skyline_Globals.ProjType = TORRAVIO_DataTypes.ProjectType.DesignBuild Then
                    MLOffset = 0.01
                Else
                    MLOffset = 0.4
                End If

                ' All entities below are added to PaperSpace of this COM document, so the active
                ' editor document must be the sheet being drawn.
                Skyline_Globals.ThisDrawing = Autodesk.AutoCAD.ApplicationServices.DocumentExtension.GetAcadDocument(Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument)
                ' An ADO connection State of 0 means closed, so the drawing database is opened
                ' only when it is not already open.
                If globalDbs.State = 0 Then globalDbs.Open(DwgDB)

                Dim rs As New Recordset
                ' DrawToLow and DrawToHi are the border's drawable extents. Half of DrawToLow,
                ' plus BdrDrwXD, sets the horizontal placement, and DrawToHi sets the line height
                ' and the full matchline length.
                DrawToLow = ActiveBorder.BdrDrwL
                DrawToHi = ActiveBorder.BdrDrwH

                Dim Perp As Boolean 'label perpendicular flag

                ' Each option is read from the AlignmentDB / SheetExtract settings with its own
                ' default argument. MLAppend, read here, later turns off the separate sheet-name
                ' text and appends the name to the station label instead.
                MLAppend = objSettings.GetSettings("AlignmentDB", "SheetExtract", "MLAppend", "False", "<DEFAULT>", "<NA>")
                MLPrefix = objSettings.GetSettings("AlignmentDB", "SheetExtract", "MLPrefix", "STA. ", "<DEFAULT>", "<NA>")
                ML2Prefix = objSettings.GetSettings("AlignmentDB", "SheetExtract", "ML2Prefix", "SHT. ", "<DEFAULT>", "<NA>")
                MLTextHight = objSettings.GetSettings("AlignmentDB", "SheetExtract", "MLHeight", objSettings.Default_FontHeight, "<DEFAULT>", "<NA>")
                MLWidth = objSettings.GetSettings("AlignmentDB", "SheetExtract", "MLWidth", objSettings.Default_FontWidth, "<DEFAULT>", "<NA>")
                MLLayer = objSettings.GetSettings("AlignmentDB", "SheetExtract", "MLLayer", "MTEXT", "<DEFAULT>", "<NA>")
                layer = objSettings.GetSettings("AlignmentDB", "SheetExtract", "MLLine", "MatchLine", "<DEFAULT>", "<NA>")
                Direction = objSettings.GetSettings("AlignmentDB", "SheetExtract", "Direction", True, "<DEFAULT>", "<NA>")


                CBMatchLine1 = objSettings.GetSettings("AlignmentDB", "SheetExtract", "CBMLLine1", True, "<DEFAULT>", "<NA>")
                CBMatchLine2 = objSettings.GetSettings("AlignmentDB", "SheetExtract", "CBMLLine2", True, "<DEFAULT>", "<NA>")
                masktext = objSettings.GetSettings("AlignmentDB", "SheetExtract", "MaskMatchLineText", True, "<DEFAULT>", "<NA>")

                ml2Line = objSettings.GetSettings("AlignmentDB", "SheetExtract", "MLLine2", "<Reference Sheets>", "<DEFAULT>", "<NA>")
                CBMP = objSettings.GetSettings("AlignmentDB", "SheetExtract", "CBMilePost", False, "<DEFAULT>", "<NA>")
                ShowMPOnCB = objSettings.GetSettings("AlignmentDB", "SheetExtract", "CBPlusStations", True, "<DEFAULT>", "<NA>")
                MPLAYER = objSettings.GetSettings("AlignmentDB", "SheetExtract", "MPLayer", "MILEPOST", "<DEFAULT>", "<NA>")
                RRSymbol = objSettings.GetSettings("AlignmentDB", "SheetExtract", "MPSymbol", -1, "<DEFAULT>", "<NA>")
                obRR = objSettings.GetSettings("AlignmentDB", "SheetExtract", "obRR", True, "<DEFAULT>", "<NA>")
                UseMilePost = objSettings.GetSettings("AlignmentDB", "SheetExtract", "UseMP", True, "<DEFAULT>", "<NA>")
                ' MLlength is the drawn length of each line before SF is applied; FullMatchline
                ' replaces it with DrawToHi. A length of zero or less leaves both polylines at
                ' their computed P3–P6 and P5–P8 spans and also skips the PerpML step.
                MLlength = objSettings.GetSettings("AlignmentDB", "SheetExtract", "MLlength", "2.0", "<DEFAULT>", "<NA>")
                FullMatchline = objSettings.GetSettings("AlignmentDB", "SheetExtract", "FullMatchline", True, "<DEFAULT>", "<NA>")
                If FullMatchline = True Then MLlength = DrawToHi

                MPPrecision = objSettings.GetSettings("AlignmentDB", "SheetExtract", "MPPrecision", 0, "<DEFAULT>", "<NA>")


                ' A stored linear style is fetched only for ids above -1, and its layer, hatch
                ' pattern, scale, width and erase flag are taken only when it has a name.
                ' Otherwise linewidth stays 0 and Patterntext stays unset, which later means no
                ' polyline width, no BeBackDist shift and no hatch.
                LinearStyle_db = objSettings.GetSettings("AlignmentDB", "SheetExtract", "MatchlineStyle", -1, "<DEFAULT>", "<NA>")

                If LinearStyle_db > -1 Then
                    linearstyle = GetLinearStyle(LinearStyle_db)
                    If linearstyle.name <> "" Then
                        HPattern = linearstyle.HPattern
                        layer = linearstyle.layer
                        hscale = linearstyle.Hscale
                        Patterntext = UCase(Trim(linearstyle.HPattern))
                        linewidth = linearstyle.Width
                        EraseBoundry = linearstyle.EraseBoundry
                    End If

                    ' BuildLayer runs for any id above -1, even when the style has no name. In
                    ' that case layer still holds the MLLine setting.
                    BuildLayer(layer, linearstyle.LineType, CInt(linearstyle.Color))
                End If
                TextStyle_db = objSettings.GetSettings("AlignmentDB", "SheetExtract", "MatchlineTextStyle", -1, "<DEFAULT>", "<NA>")

                Dim ts As AcadTextStyle
                ' Text-style overrides apply only for ids above 0, unlike the linear style's test
                ' above -1. The style's layer is created and coloured, and a drawing text style
                ' with the stored name is added and made active.
                If TextStyle_db > 0 Then
                    textstyle = GetTextStyle(TextStyle_db)
                    MatchlinebeforeTextStyle = textstyle.Name
                    mlLayerbeforeTextStyle = textstyle.Layer
                    TextColor = textstyle.Color
                    MLTextWidth = CDbl(textstyle.Width)
                    TextAngle = textstyle.Angle
                    TextHeight = CDbl(textstyle.Height)
                    ' The style's height replaces the MLHeight setting, so every label created
                    ' below uses it.
                    MLTextHight = TextHeight
                    MLFONT = textstyle.Font
                    MLJUST = textstyle.Just
                    textOffset = CDbl(textstyle.Offset)
                    MLCHARS = textstyle.Chars
                    TXSTStyle = textstyle.Style

                    ThisAL = ThisDrawing.Layers.Add(Trim(mlLayerbeforeTextStyle))
                    SetTextStyleColor(ThisAL, TextColor)

                    ts = ThisDrawing.TextStyles.Add(MatchlinebeforeTextStyle)


                    ' A font name with no dot gets .shx appended, so arial becomes arial.shx. A
                    ' .TTF name without a backslash is prefixed with the windir environment value
                    ' and \Fonts\.
                    If InStr(1, MLFONT, ".", CompareMethod.Text) = 0 Then MLFONT = MLFONT & ".shx"

                    If MLFONT.ToUpper.EndsWith(".TTF") Then

                        If Not MLFONT.Contains("\") Then MLFONT = Environment.GetEnvironmentVariable("windir") & "\Fonts\" & MLFONT

                    End If

                    FontType = MLFONT
                    ' A COMException while assigning the font file shows which text style to check
                    ' and leaves the function. This happens before BdrDrwYD or paper space has
                    ' been touched, so nothing needs restoring.
                    Try
                        ts.fontFile = FontType

                        ThisDrawing.ActiveTextStyle = ts
                    Catch ex As COMException
                        MsgBox(ex.Message & "! Please check Font of Text Style '" & MatchlinebeforeTextStyle & "'", MsgBoxStyle.Information, "Ownership")
                        Exit Function
                    End Try
                Else
                    ' Without a stored text style, labels use the MLLayer and MLWidth settings, a
                    ' TextAngle of 90 and a textOffset of 0.7. TXSTStyle stays unset, so the label
                    ' text falls through to the plain station formats further down.
                    TxtAlign = AcAlignment.acAlignmentBottomCenter
                    TextAngle = 90
                    mlLayerbeforeTextStyle = MLLayer
                    MLTextWidth = MLWidth
                    textOffset = 0.7

                End If

                ' This runs after both branches above, so the alignment mapped from MLJUST, with
                ' bottom-left as the second argument, is the one every label receives.
                TxtAlign = GetAcadTextAlignment(MLJUST, AcAlignment.acAlignmentBottomLeft)
                ' With MLAppend on, the neighbour sheet name is appended to the station text, so
                ' the separate second text lines are switched off.
                If MLAppend Then CBMatchLine2 = False

                If IsDBNull(obRR) = True Then obRR = True
                ' MC2Direction goes to InsertPSMP with each milepost symbol: RR when obRR is set,
                ' HWY otherwise.
                If obRR Then
                    MC2Direction = "RR"
                Else
                    MC2Direction = "HWY"
                End If

                ' Both tstring and StaFormat come from glbu1 using MPPrecision. StaFormat gets the
                ' opposite of CBPlusStations as its first argument, so showing stations and
                ' mileposts together requests the False variant.
                tstring = glbu1.SetOffFormat(MPPrecision)

                If ShowMPOnCB Then  'if user wants to see Stations AND Mileposts
                    StaFormat = glbu1.SetStaformat(False, MPPrecision)
                Else  'User wants to see EITHER Stations or Mileposts
                    StaFormat = glbu1.SetStaformat(True, MPPrecision)
                End If
                If IsDBNull(CBMatchLine2) = True Then CBMatchLine2 = True
                If IsDBNull(CBMP) = True Then CBMP = True

                'draw matchline top
                xDataArrayValue(0) = 1001
                ' Group code 1001 holds the registered application name and 1000 holds string
                ' values. Each tagged entity therefore stores this name followed by DwgDB, alignID
                ' and the sheet index i.
                TempArray(0) = "AD_SHT032404MATCHLINE"
                xDataArrayValue(1) = 1000
                TempArray(1) = DwgDB
                xDataArrayValue(2) = 1000
                TempArray(2) = alignID
                xDataArrayValue(3) = 1000
                TempArray(3) = i

                ' P1 is the sheet origin at Z 0, and every other point is built from it by polar
                ' steps.
                P1(0) = X
                P1(1) = Y
                P1(2) = 0


                ' Only when a vertical offset is given and the line is not full height, the border
                ' Y distance is lowered by the row's VOffset divided by the incoming SF. For
                ' example, VOffset 10 with SF 20 lowers it by 0.5. This must come before SF is
                ' reset just below, or the division would use 1.
                If SheetVOffset <> 0 And FullMatchline = False Then
                    ActiveBorder.BdrDrwYD = ActiveBorder.BdrDrwYD - CDbl(shtrow("VOffset")) / SF

                Else

                End If
                ' Without viewport scaling, SF becomes 1 for the rest of the call and for the
                ' caller. The pad and group distances are then divided by the row's Scale column
                ' instead.
                If bViewportScale = False Then
                    SF = 1
                End If


                ' The first sheet (i = 0) uses padBeg and GroupBeg, the last sheet uses padEnd and
                ' GroupEnd, and any other sheet uses neither. P2 steps (DrawToLow*0.5 +
                ' BdrDrwXD)*SF at angle 0 from P1, then half of dist less the pad at D2R(180).
                ' With DrawToLow 20, BdrDrwXD 1, SF 1, dist 30 and no pad, the steps are 11 and
                ' 15.
                If i = 0 Then
                    If bViewportScale = True Then
                        P2 = TORRAVIO_Acad_Utilities.PolarPoint(P1, 0, ((DrawToLow * 0.5 + ActiveBorder.BdrDrwXD) * SF))
                    Else
                        P2 = TORRAVIO_Acad_Utilities.PolarPoint(P1, 0, ((DrawToLow * 0.5 + ActiveBorder.BdrDrwXD) * SF))
                    End If
                    If bViewportScale = True Then
                        P2 = BSD_Acad_Utilities.PolarPoint(P2, D2R(180), (dist * 0.5) - padBeg)
                    Else
                        P2 = BSD_Acad_Utilities.PolarPoint(P2, D2R(180), (dist * 0.5) - padBeg / CDbl(shtrow("Scale")))
                    End If
                    ' From P2 along D2R(90), P3 sits at BdrDrwYD, P4 at BdrDrwYD + DrawToHi/2, and
                    ' P6 at BdrDrwYD + DrawToHi, less MLOffset with CBMP, all times SF. With
                    ' BdrDrwYD 2, DrawToHi 20, SF 1 and CBMP on, these are 2, 12 and 21.6.
                    P3 = BSD_Acad_Utilities.PolarPoint(P2, D2R(90), (ActiveBorder.BdrDrwYD) * SF)
                    P4 = BSD_Acad_Utilities.PolarPoint(P2, D2R(90), (ActiveBorder.BdrDrwYD + DrawToHi * 0.5) * SF)
                    ' P4 is then moved (linewidth/2 + textOffset)*SF at D2R(180), so the label
                    ' clears half of the line's width plus the text gap.
                    P4 = BSD_Acad_Utilities.PolarPoint(P4, D2R(180), ((linewidth / 2) + textOffset) * SF)

                    If CBMP = True Then
                        P6 = BSD_Acad_Utilities.PolarPoint(P2, D2R(90), (ActiveBorder.BdrDrwYD + DrawToHi - MLOffset) * SF)  'get the insertion point for the
                    Else
                        P6 = BSD_Acad_Utilities.PolarPoint(P2, D2R(90), (ActiveBorder.BdrDrwYD + DrawToHi) * SF)          'get the insertion point for the
                    End If
                    If bViewportScale = True Then
                        ' P5 and P8 repeat P3 and P6 one dist further along angle 0, less the pad,
                        ' giving the second line.
                        P5 = BSD_Acad_Utilities.PolarPoint(P3, 0, dist - padBeg)
                    Else
                        P5 = BSD_Acad_Utilities.PolarPoint(P3, 0, dist - padBeg / CDbl(shtrow("Scale")))
                    End If
                    If Direction = True Then
                        If bViewportScale = True Then
                            ' For the first sheet, P7 moves from P4 by the text height times
                            ' textOffset, then by dist less GroupBeg and padBeg, then by two text
                            ' heights, then by textOffset, each scaled by SF. With SF 1, height
                            ' 0.1, textOffset 0.7, dist 30, GroupBeg 2 and padBeg 1, the step is
                            ' 0.07 + 27 + 0.2 + 0.7 = 27.97.
                            P7 = BSD_Acad_Utilities.PolarPoint(P4, 0, (SF * (MLTextHight * textOffset)) + ((dist - GroupBeg - padBeg) + (MLTextHight * SF * 2)) + textOffset * SF)  'plus mlTextHeight*sf*2 gets pass the milepost dash
                        Else
                            P7 = BSD_Acad_Utilities.PolarPoint(P4, 0, (SF * (MLTextHight * textOffset)) + ((dist - GroupBeg / CDbl(shtrow("Scale")) - padBeg / CDbl(shtrow("Scale"))) + (MLTextHight * SF * 2)) + textOffset * SF)  'get the insertion point for the
                        End If
                    Else
                        If bViewportScale = True Then
                            P7 = BSD_Acad_Utilities.PolarPoint(P4, 0, (SF * (MLTextHight * textOffset)) + ((dist - GroupBeg - padBeg) + (MLTextHight * SF * 2)) + textOffset * SF)  'get the insertion point for the
                        Else
                            P7 = BSD_Acad_Utilities.PolarPoint(P4, 0, (SF * (MLTextHight * textOffset)) + ((dist - GroupBeg / CDbl(shtrow("Scale")) - padBeg / CDbl(shtrow("Scale"))) + (MLTextHight * SF * 2)) + textOffset * SF)  'get the insertion point for the
                        End If
                    End If
                    If bViewportScale = True Then
                        P8 = BSD_Acad_Utilities.PolarPoint(P6, 0, dist - padBeg)
                    Else
                        P8 = BSD_Acad_Utilities.PolarPoint(P6, 0, dist - padBeg / CDbl(shtrow("Scale")))
                    End If
                Else
                    ' The last sheet is the one whose i equals the upper bound of the second
                    ' dimension of shtStas. Its GroupEnd is added to the first baseline step,
                    ' before the half-dist step.
                    If i = UBound(shtStas, 2) Then
                        If bViewportScale = True Then
                            P2 = BSD_Acad_Utilities.PolarPoint(P1, 0, ((DrawToLow * 0.5 + ActiveBorder.BdrDrwXD) * SF) + GroupEnd)
                        Else
                            P2 = BSD_Acad_Utilities.PolarPoint(P1, 0, ((DrawToLow * 0.5 + ActiveBorder.BdrDrwXD) * SF) + GroupEnd / CDbl(shtrow("Scale")))
                        End If
                        P2 = BSD_Acad_Utilities.PolarPoint(P2, D2R(180), (dist * 0.5))
                        P3 = BSD_Acad_Utilities.PolarPoint(P2, D2R(90), ActiveBorder.BdrDrwYD * SF)
                        P4 = BSD_Acad_Utilities.PolarPoint(P2, D2R(90), (ActiveBorder.BdrDrwYD + DrawToHi * 0.5) * SF)
                        P4 = BSD_Acad_Utilities.PolarPoint(P4, D2R(180), ((linewidth / 2) + textOffset) * SF)
                        If CBMP = True Then
                            P6 = BSD_Acad_Utilities.PolarPoint(P2, D2R(90), (ActiveBorder.BdrDrwYD + DrawToHi - MLOffset) * SF)  'get the insertion point for the
                        Else
                            P6 = BSD_Acad_Utilities.PolarPoint(P2, D2R(90), (ActiveBorder.BdrDrwYD + DrawToHi) * SF)          'get the insertion point for the
                        End If
                        If bViewportScale = True Then
                            P5 = BSD_Acad_Utilities.PolarPoint(P3, 0, dist - padEnd)
                        Else
                            P5 = BSD_Acad_Utilities.PolarPoint(P3, 0, dist - padEnd / CDbl(shtrow("Scale")))
                        End If
                        If Direction = True Then
                            If bViewportScale = True Then
                                ' With SF 1, dist 30, GroupEnd 2, padEnd 1, height 0.1 and
                                ' textOffset 0.7, P7 lies 30 - 2 - 1 + 0.2 + 0.7 = 27.9 from P4 at
                                ' angle 0.
                                P7 = BSD_Acad_Utilities.PolarPoint(P4, 0, (dist) - GroupEnd - padEnd + (MLTextHight * SF * 2) + textOffset * SF)  'plus mlTextHeight*sf*2 gets pass the milepost dash
                            Else
                                P7 = BSD_Acad_Utilities.PolarPoint(P4, 0, (dist) - GroupEnd / CDbl(shtrow("Scale")) - padEnd / CDbl(shtrow("Scale")) + (MLTextHight * SF * 2) + textOffset * SF)  'get the insertion point for the
                            End If
                        Else
                            If bViewportScale = True Then
                                P7 = BSD_Acad_Utilities.PolarPoint(P4, 0, (dist) - GroupEnd - padEnd + (MLTextHight * SF * 2) + textOffset * SF)  'get the insertion point for the
                            Else
                                P7 = BSD_Acad_Utilities.PolarPoint(P4, 0, (dist) - GroupEnd / CDbl(shtrow("Scale")) - padEnd / CDbl(shtrow("Scale")) + (MLTextHight * SF * 2) + textOffset * SF)  'get the insertion point for the
                            End If
                        End If
                        If bViewportScale = True Then
                            P8 = BSD_Acad_Utilities.PolarPoint(P6, 0, dist - padEnd)
                        Else
                            P8 = BSD_Acad_Utilities.PolarPoint(P6, 0, dist - padEnd / CDbl(shtrow("Scale")))
                        End If
                    Else
                        ' A middle sheet has no pad or group terms. Its P7 gets an extra step of
                        ' text height times textOffset, so the same numbers give 30 + 0.2 + 0.7 +
                        ' 0.07 = 30.97.
                        P2 = BSD_Acad_Utilities.PolarPoint(P1, 0, ((DrawToLow * 0.5 + ActiveBorder.BdrDrwXD) * SF))
                        P2 = BSD_Acad_Utilities.PolarPoint(P2, D2R(180), (dist * 0.5))
                        P3 = BSD_Acad_Utilities.PolarPoint(P2, D2R(90), ActiveBorder.BdrDrwYD * SF)
                        P4 = BSD_Acad_Utilities.PolarPoint(P2, D2R(90), (ActiveBorder.BdrDrwYD + DrawToHi * 0.5) * SF)
                        P4 = BSD_Acad_Utilities.PolarPoint(P4, D2R(180), ((linewidth / 2) + textOffset) * SF)
                        If CBMP = True Then
                            P6 = BSD_Acad_Utilities.PolarPoint(P2, D2R(90), (ActiveBorder.BdrDrwYD + DrawToHi - MLOffset) * SF)  'get the insertion point for the matchline
                        Else
                            P6 = BSD_Acad_Utilities.PolarPoint(P2, D2R(90), (ActiveBorder.BdrDrwYD + DrawToHi) * SF)          'get the insertion point for the matchline
                        End If
                        P5 = BSD_Acad_Utilities.PolarPoint(P3, 0, dist)
                        P7 = BSD_Acad_Utilities.PolarPoint(P4, 0, (dist) + (MLTextHight * SF * 2) + textOffset * SF)    'get the insertion point for the matchline
                        P7 = BSD_Acad_Utilities.PolarPoint(P7, D2R(0), (MLTextHight * SF) * textOffset)
                        P8 = BSD_Acad_Utilities.PolarPoint(P6, 0, dist)   'get the insertion point for the matchline
                    End If
                End If

                ' BeBackDist is half the scaled line width; for example, width 0.1 and SF 20 give
                ' 1. The first line's vertices shift that much to lower X and the second line's to
                ' higher X, so a wide line's edge, not its centre, sits on the computed X.
                BeBackDist = 0
                If linewidth > 0 Then
                    BeBackDist = linewidth * SF / 2
                End If
                ' Layers.Add makes sure the matchline layer exists before both polylines are
                ' assigned to it.
                objML2 = ThisDrawing.Layers.Add(Trim(layer))
                ' A lightweight polyline takes a flat array of X,Y pairs, so four values make one
                ' segment from P3 to P6.
                Dim ML2Pts(3) As Double
                Dim MLPts(3) As Double
                ML2Pts(0) = P3(0) - BeBackDist
                ML2Pts(1) = P3(1)
                ML2Pts(2) = P6(0) - BeBackDist
                ML2Pts(3) = P6(1)
                ML2 = ThisDrawing.PaperSpace.AddLightWeightPolyline(ML2Pts)

                ML2.Layer = Trim(layer)
                ML2.SetXData(xDataArrayValue, TempArray)

                ' MainInsPt is half the polyline's length along the P3-to-P6 angle from P3. The
                ' length equals the P3–P6 distance because both vertices shifted by the same
                ' BeBackDist.
                angle = TORRAVIO_Acad_Utilities.AngleFromXAxis(P3, P6)
                MainInsPt = TORRAVIO_Acad_Utilities.PolarPoint(P3, angle, ML2.Length / 2)
                Dim P3tmp(1) As Double
                Dim P4tmp(1) As Double
                ' With a positive MLlength, the two vertices are replaced by points MLlength*SF/2
                ' from MainInsPt at +π/2 and -π/2 radians. For example, MLlength 2 and SF 50 give
                ' 50 each way, 100 in all. Only X and Y are copied, because each vertex takes a
                ' two-element array, and then segment 0 gets the scaled width.
                If MLlength > 0 Then
                    tmp2 = TORRAVIO_Acad_Utilities.PolarPoint(MainInsPt, 1.570796327, MLlength * SF / 2)
                    tmp1 = TORRAVIO_Acad_Utilities.PolarPoint(MainInsPt, -1.570796327, MLlength * SF / 2)
                    P4tmp(0) = tmp1(0)
                    P3tmp(0) = tmp2(0)
                    P4tmp(1) = tmp1(1)
                    P3tmp(1) = tmp2(1)
                    ML2.Coordinate(0) = P3tmp
                    ML2.Coordinate(1) = P4tmp
                    ML2.SetWidth(0, linewidth * SF, linewidth * SF)
                End If
                ML2.Update()

                ' The second line repeats the same steps from P5 and P8, shifted to higher X by
                ' BeBackDist, with its own midpoint MainInsPt2.
                MLPts(0) = P5(0) + BeBackDist
                MLPts(1) = P5(1)
                MLPts(2) = P8(0) + BeBackDist
                MLPts(3) = P8(1)

                MatchLine = ThisDrawing.PaperSpace.AddLightWeightPolyline(MLPts)

                MatchLine.Layer = Trim(layer)
                MatchLine.SetXData(xDataArrayValue, TempArray)

                angle2 = TORRAVIO_Acad_Utilities.AngleFromXAxis(P5, P8)
                MainInsPt2 = TORRAVIO_Acad_Utilities.PolarPoint(P5, angle2, MatchLine.Length / 2)
                Dim P5tmp(1) As Double
                Dim P6tmp(1) As Double

                If MLlength > 0 Then
                    tmp4 = TORRAVIO_Acad_Utilities.PolarPoint(MainInsPt2, 1.570796327, MLlength * SF / 2)
                    tmp3 = TORRAVIO_Acad_Utilities.PolarPoint(MainInsPt2, -1.570796327, MLlength * SF / 2)
                    P6tmp(0) = tmp3(0)
                    P5tmp(0) = tmp4(0)
                    P6tmp(1) = tmp3(1)
                    P5tmp(1) = tmp4(1)
                    MatchLine.Coordinate(0) = P5tmp
                    MatchLine.Coordinate(1) = P6tmp
                    MatchLine.SetWidth(0, linewidth * SF, linewidth * SF)
                End If
                MatchLine.Update()

                ' Stareq starts as the sheet's beginning equation station in kilometres (divided by 1000)
                ' or miles (divided by 5280). For example, 10560 ft gives 2.0000 with four
                ' decimals.
                If ProjUnits = TORRAVIO_DataTypes.ProjectUnitType.Metric Or ProjUnits = TORRAVIO_DataTypes.ProjectUnitType.MetricISO Then
                    Stareq = Format(shtrow("Beg_StaEQ") / 1000.0, tstring)
                Else
                    Stareq = Format(shtrow("Beg_StaEQ") / 5280.0, tstring)
                End If
                Dim ptCalc(2) As Double

                ' Direction True makes the first label describe the sheet's beginning (Beg_StaEQ
                ' and the previous sheet) and the second label its end (End_StaEQ and the next
                ' sheet). Direction False swaps both.
                If Direction Then

                    ' For MILEPOST and KILOMETER styles, the first label's text is taken from
                    ' Stareq.
                    If TXSTStyle = "MILEPOST" Or TXSTStyle = "KILOMETER" Then
                        If ProjUnits = TORRAVIO_DataTypes.ProjectUnitType.Metric Or ProjUnits = TORRAVIO_DataTypes.ProjectUnitType.MetricISO Then
                            Tmpstr = Stareq
                            objSettings.ChangeDefaults(TORRAVIO_DataTypes.ProjectUnitType.Metric)
                        Else
                            Tmpstr = Stareq
                        End If
                    Else
                        ' GroupStaType 0 selects calc_ptFromHSta, and any other value selects
                        ' calc_ptFromSSta, each given Beg_Sta. Their results are read back from
                        ' ptCalcX and ptCalcY.
                        If GroupStaType = 0 Then
                            glbu1.calc_ptFromHSta(CDbl(shtrow("Beg_Sta")), 10)
                        Else
                            glbu1.calc_ptFromSSta(CDbl(shtrow("Beg_Sta")), 10)
                        End If
                        ptCalc(0) = ptCalcX
                        ptCalc(1) = ptCalcY
                        ptCalc(2) = 0
                    End If
                    ' Offset is the milepost value passed with the symbol. It is the equation
                    ' station in kilometres (times 0.001) or in miles (times 0.0001893939…, which
                    ' equals 1/5280), plus AlignBegMP. For example, 5280 ft with AlignBegMP 10
                    ' gives 11 before tstring formatting.
                    If ProjUnits = TORRAVIO_DataTypes.ProjectUnitType.Metric Or ProjUnits = TORRAVIO_DataTypes.ProjectUnitType.MetricISO Then  'convert to Kms if XT set to UNITS_METRIC
                        Offset = Format((CDbl(shtrow("Beg_StaEQ")) * 0.001) + AlignBegMP, tstring)
                    Else  'else we just assume that the user wants to see Stationing in feet
                        If Direction Then   'if this is a Station/MP Matchline
                            Offset = Format((CDbl(shtrow("Beg_StaEQ")) * 0.0001893939393939394) + AlignBegMP, tstring)
                        Else  'this is a MP/Station Matchline
                            Offset = Format((CDbl(shtrow("End_StaEQ")) * 0.0001893939393939394) + AlignBegMP, tstring)
                        End If
                    End If

                    ' A missing neighbour sheet leaves docname as a single space, and that value
                    ' later suppresses the extra sheet-name text.
                    If Not shtrow("Prevsheet").Equals(System.DBNull.Value) Then 'PREVENTS NULL VALUES TO BREAK protocol
                        docname = ML2Prefix & shtrow("Prevsheet")
                    Else
                        docname = " "
                    End If

                    ' MLStaStr is the station text that the combined styles put before or after
                    ' Stareq.
                    MLStaStr = Format(CDbl(shtrow("Beg_StaEQ")), StaFormat)
                Else

                    If CBMP Then

                        If ProjUnits = TORRAVIO_DataTypes.ProjectUnitType.Metric Or ProjUnits = TORRAVIO_DataTypes.ProjectUnitType.MetricISO Then  'convert to Kms if XT set to UNITS_METRIC
                            MPStr = Format(CDbl(shtrow("End_StaEQ")) / 1000, StaFormat)
                        Else  'else we just assume that the user wants to see Stationing in feet
                            MPStr = Format(CDbl(shtrow("End_StaEQ")) / 5280, StaFormat)
                        End If
                    Else
                    End If
                    If ProjUnits = TORRAVIO_DataTypes.ProjectUnitType.Metric Or ProjUnits = TORRAVIO_DataTypes.ProjectUnitType.MetricISO Then  'convert to Kms if XT set to UNITS_METRIC
                        Offset = Format((CDbl(shtrow("End_StaEQ")) * 0.001) + AlignBegMP, tstring)
                    Else
                        Offset = Format((CDbl(shtrow("End_StaEQ")) * 0.0001893939393939394) + AlignBegMP, tstring)
                    End If
                    ' This test sits inside the Direction False branch, so the first label names
                    ' the next sheet.
                    If Direction Then
                        If Not shtrow("Prevsheet").Equals(System.DBNull.Value) Then
                            docname = ML2Prefix & shtrow("prevsheet")
                        Else
                            docname = " "
                        End If
                    Else
                        If Not shtrow("Nextsheet").Equals(System.DBNull.Value) Then
                            docname = ML2Prefix & shtrow("Nextsheet")
                        Else
                            docname = " "
                        End If
                    End If
                    ' In the reversed direction, Stareq is recomputed from End_StaEQ so that the
                    ' first label describes the sheet's end.
                    If ProjUnits = TORRAVIO_DataTypes.ProjectUnitType.Metric Or ProjUnits = TORRAVIO_DataTypes.ProjectUnitType.MetricISO Then
                        Stareq = Format(shtrow("End_StaEQ") / 1000.0, tstring)
                    Else
                        Stareq = Format(shtrow("End_StaEQ") / 5280.0, tstring)
                    End If
                    MLStaStr = Format(CDbl(shtrow("End_StaEQ")), StaFormat)
                End If
                ' TXSTStyle picks the layout. STATION / … puts the station first, the reverse
                ' styles put the milepost or kilometre first, and MILEPOST or KILOMETER use the
                ' number alone. Any other value, including an unset style, leaves Tmpstr as it
                ' was.
                Select Case TXSTStyle

                    Case "STATION / MILEPOST"
                        Tmpstr = MLStaStr & " / " & Stareq
                    Case "STATION / KILOMETER"
                        Tmpstr = MLStaStr & " / " & Stareq
                    Case "MILEPOST / STATION"
                        Tmpstr = Stareq & " / " & MLStaStr
                    Case "KILOMETER / STATION"
                        Tmpstr = Stareq & " / " & MLStaStr
                    Case "KILOMETER"
                        Tmpstr = Stareq
                    Case "MILEPOST"
                        Tmpstr = Stareq
                End Select
                ' VB treats Nothing as equal to an empty string, so an unset Tmpstr also lands
                ' here. MILEPOST and KILOMETER fall back to the begin or end value divided by 1000
                ' or 5280, and everything else to the station in StaFormat.
                If Tmpstr = "" Then
                    If TXSTStyle = "MILEPOST" Or TXSTStyle = "KILOMETER" Then
                        If ProjUnits = TORRAVIO_DataTypes.ProjectUnitType.Metric Or ProjUnits = TORRAVIO_DataTypes.ProjectUnitType.MetricISO Then  'convert to Kms if XT set to UNITS_METRIC
                            If Direction Then
                                Tmpstr = Format(CDbl(shtrow("Beg_StaEQ")) / 1000, tstring)
                            Else
                                Tmpstr = Format(CDbl(shtrow("End_StaEQ")) / 1000, tstring)
                            End If

                        Else  'else we just assume that the user wants to see Stationing in feet
                            If Direction Then
                                Tmpstr = Format(CDbl(shtrow("Beg_StaEQ")) / 5280, tstring)
                            Else
                                Tmpstr = Format(CDbl(shtrow("End_StaEQ")) / 5280, tstring)
                            End If
                        End If
                    Else
                        If Direction Then
                            Tmpstr = Format(CDbl(shtrow("Beg_StaEQ")), StaFormat)
                        Else
                            Tmpstr = Format(CDbl(shtrow("End_StaEQ")), StaFormat)
                        End If
                    End If

                End If
                ' MLPrefix, by default "STA. ", goes in front whichever branch produced the text.
                Tmpstr = MLPrefix & Tmpstr

                ' A milepost symbol is inserted at P6 only when CBMilePost is on and a symbol id
                ' above -1 is configured. findSymbol is expected to return desc|POINTCODE; a
                ' result without a bar makes ft(1) throw, which ends in the outer Catch.
                If CBMP And RRSymbol > -1 Then

                    SymbolString = findSymbol(RRSymbol)

                    If Len(SymbolString) > 1 Then
                        ft = Split(SymbolString, "|")

                        desc = ft(0)
                        POINTCODE = ft(1)

                        ' The symbol file is desc plus .dwg, and the first label's Offset and
                        ' MC2Direction travel with it.
                        InsertPSMP(desc & ".dwg", P6, SF, POINTCODE, Offset, MC2Direction)

                    Else
                        glbu1.Write_Error_Log("unable to locate Symbol " & desc & ".dwg", 0, 0)
                    End If
                End If

                ' When there is no neighbour sheet, docname is a single space, so appending it
                ' adds only spaces.
                If MLAppend Then
                    Tmpstr = Tmpstr & " " & docname
                End If

                'NOW WRITE TEXT ABOVE/BELOW THE MATCHLINE
                If CBMatchLine1 = True Then
                    ' With CBMatchLine1, the first label carries the station text. With only
                    ' CBMatchLine2, it carries the sheet name alone. With neither, ThisML stays
                    ' Nothing and no first label or mask is made.
                    ThisML = ThisDrawing.PaperSpace.AddText(Tmpstr, P4, MLTextHight * SF)
                End If

                If CBMatchLine1 = False And CBMatchLine2 = True Then
                    ThisML = ThisDrawing.PaperSpace.AddText(docname, P4, MLTextHight * SF)
                End If

                If IsNothing(ThisML) = False Then
                    ThisML.Alignment = TxtAlign
                    ThisML.TextAlignmentPoint = P4
                    ThisML.Rotation = D2R(TextAngle)
                    ' MLTextWidth is a string and is converted implicitly to the numeric width
                    ' factor. Rotation and ObliqueAngle both pass through D2R.
                    ThisML.ScaleFactor = MLTextWidth
                    ThisML.Layer = Trim(mlLayerbeforeTextStyle)
                    ThisML.StyleName = MatchlinebeforeTextStyle
                    ThisML.SetXData(xDataArrayValue, TempArray)
                    ThisML.ObliqueAngle = D2R(textstyle.Oblique)
                    ThisML.InsertionPoint = P4
                    ThisML.Update()

                    ' Masks are made only when MaskMatchLineText is on. Each wipeout is given the
                    ' label, the sheet index and the MATCHLINE and MatchlineMask1 names.
                    If masktext Then CreateWipeout(ThisML, i, "MATCHLINE", "MatchlineMask1")
                End If

                TopInsPt = P4

                ' The separate sheet-name text is added only when both flags are on and a
                ' neighbour exists. It sits 1.45 text heights from P4 at D2R(180); for example,
                ' height 0.1 and SF 50 give 7.25.
                If CBMatchLine2 = True And CBMatchLine1 = True Then

                    If docname <> " " Then
                        P4 = BSD_Acad_Utilities.PolarPoint(P4, D2R(180), MLTextHight * 1.45 * SF)
                        ML2HTInsPt = P4
                        thisML2 = ThisDrawing.PaperSpace.AddText(docname, P4, MLTextHight * SF)
                        thisML2.Alignment = TxtAlign
                        thisML2.TextAlignmentPoint = ML2HTInsPt
                        thisML2.Rotation = D2R(TextAngle)
                        thisML2.ScaleFactor = MLTextWidth
                        thisML2.Layer = Trim(mlLayerbeforeTextStyle)
                        thisML2.StyleName = MatchlinebeforeTextStyle
                        thisML2.ObliqueAngle = D2R(textstyle.Oblique)
                        thisML2.SetXData(xDataArrayValue, TempArray)
                        thisML2.Update()
                        If masktext = True Then CreateWipeout(thisML2, i, "MATCHLINE", "MatchlineMask1")
                    End If
                End If

                'NOW DO BOTTOM LABELS

                Tmpstr = ""
                ' For the second label, MPStr uses the end value when Direction is True and the
                ' begin value otherwise, in kilometres or miles with tstring.
                If ProjUnits = TORRAVIO_DataTypes.ProjectUnitType.Metric Or ProjUnits = TORRAVIO_DataTypes.ProjectUnitType.MetricISO Then
                    If Direction Then   'convert to Kms if XT set to UNITS_METRIC
                        MPStr = Format(CDbl(shtrow("End_staeq")) / 1000, tstring)
                    Else
                        MPStr = Format(CDbl(shtrow("Beg_staeq")) / 1000, tstring)
                    End If
                Else  'else we just assume that the user wants to see Stationing in feet
                    If Direction Then
                        MPStr = Format(CDbl(shtrow("End_staeq")) / 5280, tstring)
                    Else
                        MPStr = Format(CDbl(shtrow("Beg_staeq")) / 5280, tstring)
                    End If
                End If

                'get the next sheets stationing
                If Direction = True Then
                    ' For Direction True, MILEPOST and KILOMETER styles set the text directly.
                    ' Combined styles get LandedStaStr from End_staeq for the Select below.
                    If TXSTStyle = "MILEPOST" Or TXSTStyle = "KILOMETER" Then

                        If ProjUnits = TORRAVIO_DataTypes.ProjectUnitType.Metric Or ProjUnits = TORRAVIO_DataTypes.ProjectUnitType.MetricISO Then
                            Tmpstr = Format(CDbl(shtrow("End_staeq")) / 1000, tstring)
                        Else
                            Tmpstr = Format(CDbl(shtrow("End_staeq")) / 5280, tstring)
                        End If
                    Else
                        LandedStaStr = Format(CDbl(shtrow("End_staeq")), StaFormat)
                    End If
                    If ProjUnits = TORRAVIO_DataTypes.ProjectUnitType.Metric Or ProjUnits = TORRAVIO_DataTypes.ProjectUnitType.MetricISO Then  'convert to Kms if XT set to UNITS_METRIC
                        Offset = Format((CDbl(shtrow("End_staeq")) * 0.001) + AlignBegMP, tstring)
                    Else  'else we just assume that the user wants to see Stationing in feet
                        If Direction Then
                            Offset = Format((CDbl(shtrow("End_staeq")) * 0.0001893939393939394) + AlignBegMP, tstring)
                        Else
                            Offset = Format((CDbl(shtrow("beg_staeq")) * 0.0001893939393939394) + AlignBegMP, tstring)


                        End If
                    End If

                    ' The second label names the next sheet when Direction is True and the
                    ' previous sheet otherwise, with a single space when there is none.
                    If Direction = True Then
                        If Not shtrow("Nextsheet").Equals(System.DBNull.Value) Then
                            docname = ML2Prefix & shtrow("Nextsheet")
                        Else
                            docname = " "
                        End If
                    Else
                        If Not shtrow("Prevsheet").Equals(System.DBNull.Value) Then
                            docname = ML2Prefix & shtrow("Prevsheet")
                        Else
                            docname = " "
                        End If
                    End If
                Else
                    ' With Direction False, the second label's text starts as the begin value:
                    ' divided by 1000 or 5280 for MILEPOST and KILOMETER styles, or in StaFormat
                    ' otherwise. Combined styles replace it in the Select below.
                    If TXSTStyle = "MILEPOST" Or TXSTStyle = "KILOMETER" Then
                        If ProjUnits = TORRAVIO_DataTypes.ProjectUnitType.Metric Or ProjUnits = TORRAVIO_DataTypes.ProjectUnitType.MetricISO Then
                            Tmpstr = Format(CDbl(shtrow("beg_staeq")) / 1000, tstring)
                        Else
                            Tmpstr = Format(CDbl(shtrow("beg_staeq")) / 5280, tstring)
                        End If
                    Else
                        Tmpstr = Format(CDbl(shtrow("beg_staeq")), StaFormat)
                    End If
                    If Direction = True Then
                        If Not shtrow("Nextsheet").Equals(System.DBNull.Value) Then
                            docname = ML2Prefix & shtrow("Nextsheet")
                        Else
                            docname = " "
                        End If
                    Else
                        If Not shtrow("prevsheet").Equals(System.DBNull.Value) Then
                            docname = ML2Prefix & shtrow("prevsheet")
                        Else
                            docname = " "
                        End If
                    End If
                End If
                ' LandedStaStr is set only in the Direction True branch, so for Direction False
                ' the combined styles use the begin station formatted here.
                If LandedStaStr = "" Then LandedStaStr = Format(CDbl(shtrow("beg_staeq")), StaFormat)
                ' These are the same layouts as the first label, with MPStr in place of Stareq and
                ' LandedStaStr in place of MLStaStr.
                Select Case TXSTStyle

                    Case "STATION / MILEPOST"
                        Tmpstr = LandedStaStr & " / " & MPStr
                    Case "STATION / KILOMETER"
                        Tmpstr = LandedStaStr & " / " & MPStr
                    Case "MILEPOST / STATION"
                        Tmpstr = MPStr & " / " & LandedStaStr
                    Case "KILOMETER / STATION"
                        Tmpstr = MPStr & " / " & LandedStaStr
                    Case "KILOMETER"
                        Tmpstr = MPStr
                    Case "MILEPOST"
                        Tmpstr = MPStr
                End Select



                ' Tmpstr is still empty here only for Direction True with a style outside the
                ' Select, including no text style, because the Direction False branch always sets
                ' it. The fallback then uses the end value.
                If Tmpstr = "" Then
                    If TXSTStyle = "MILEPOST" Or TXSTStyle = "KILOMETER" Then
                        If Direction Then
                            If ProjUnits = TORRAVIO_DataTypes.ProjectUnitType.Metric Or ProjUnits = TORRAVIO_DataTypes.ProjectUnitType.MetricISO Then  'convert to Kms if XT set to UNITS_METRIC
                                Tmpstr = Format(CDbl(shtrow("end_staeq")) / 1000, tstring)
                            Else
                                Tmpstr = Format(CDbl(shtrow("end_staeq")) / 5280, tstring)
                            End If
                        Else
                            If ProjUnits = TORRAVIO_DataTypes.ProjectUnitType.Metric Or ProjUnits = TORRAVIO_DataTypes.ProjectUnitType.MetricISO Then  'convert to Kms if XT set to UNITS_METRIC
                                Tmpstr = Format(CDbl(shtrow("beg_staeq")) / 1000, tstring)
                            Else
                                Tmpstr = Format(CDbl(shtrow("beg_staeq")) / 5280, tstring)
                            End If
                        End If

                    Else
                        If Direction Then
                            Tmpstr = Format(CDbl(shtrow("end_staeq")), StaFormat)
                        Else
                            Tmpstr = Format(CDbl(shtrow("beg_staeq")), StaFormat)
                        End If
                    End If
                End If
                Tmpstr = MLPrefix & Tmpstr

                ' This Offset is the one passed with the second milepost symbol: the end value for
                ' Direction True and the begin value otherwise, converted and shifted by
                ' AlignBegMP as above.
                If ProjUnits = TORRAVIO_DataTypes.ProjectUnitType.Metric Or ProjUnits = TORRAVIO_DataTypes.ProjectUnitType.MetricISO Then  'convert to Kms if XT set to UNITS_METRIC
                    Offset = Format((CDbl(shtrow(If(Direction, "end_staeq", "beg_staeq"))) * 0.001) + AlignBegMP, tstring)
                Else  'else we just assume that the user wants to see Stationing in feet
                    If Direction Then
                        Offset = Format((CDbl(shtrow("end_staeq")) * 0.0001893939393939394) + AlignBegMP, tstring)
                    Else
                        Offset = Format((CDbl(shtrow("beg_staeq")) * 0.0001893939393939394) + AlignBegMP, tstring)


                    End If
                End If
                ' The second symbol goes at P8, the top of the second line, under the same
                ' CBMilePost and symbol-id conditions and the same desc|POINTCODE split.
                If CBMP And RRSymbol > -1 Then

                    SymbolString = findSymbol(RRSymbol)

                    If Len(SymbolString) > 1 Then
                        ft = Split(SymbolString, "|")

                        desc = ft(0)
                        POINTCODE = ft(1)

                        InsertPSMP(desc & ".dwg", P8, SF, POINTCODE, Offset, MC2Direction)
                    Else
                        glbu1.Write_Error_Log("unable to locate Symbol " & desc & ".dwg", 0, 0)
                    End If
                End If
                If MLAppend Then
                    Tmpstr = Tmpstr & " " & docname
                End If

                ' The second label follows the same flag rules as the first and is anchored at P7.
                ' ThisRL stays Nothing when both flags are off.
                If CBMatchLine1 = True Then
                    ThisRL = ThisDrawing.PaperSpace.AddText(Tmpstr, P7, MLTextHight * SF)
                End If

                If CBMatchLine1 = False And CBMatchLine2 = True Then
                    ThisRL = ThisDrawing.PaperSpace.AddText(docname, P7, MLTextHight * SF)
                End If

                If IsNothing(ThisRL) = False Then
                    ThisRL.Alignment = TxtAlign
                    ThisRL.TextAlignmentPoint = P7
                    ThisRL.Rotation = D2R(TextAngle)
                    ThisRL.ScaleFactor = MLTextWidth
                    ThisRL.Layer = Trim(mlLayerbeforeTextStyle)
                    ThisRL.StyleName = MatchlinebeforeTextStyle
                    ThisRL.ObliqueAngle = D2R(textstyle.Oblique)
                    ThisRL.Highlight(True)
                    ThisRL.SetXData(xDataArrayValue, TempArray)
                    ThisRL.Update()
                    If masktext Then CreateWipeout(ThisRL, i, "MATCHLINE", "MatchlineMask1")
                End If

                ' The second line's extra sheet-name text moves 1.45 text heights from P7 at angle
                ' 0, rather than at D2R(180) as for the first line. It is added only when docname
                ' is not the single-space placeholder.
                If CBMatchLine2 = True And CBMatchLine1 = True Then

                    If docname <> " " Then
                        P7 = BSD_Acad_Utilities.PolarPoint(P7, 0, MLTextHight * 1.45 * SF)
                        thisML3 = ThisDrawing.PaperSpace.AddText(docname, P7, MLTextHight * SF)
                        thisML3.Alignment = TxtAlign
                        thisML3.TextAlignmentPoint = P7
                        thisML3.Rotation = D2R(TextAngle)
                        thisML3.ScaleFactor = MLTextWidth
                        thisML3.Layer = Trim(mlLayerbeforeTextStyle)
                        thisML3.StyleName = MatchlinebeforeTextStyle
                        thisML3.ObliqueAngle = D2R(textstyle.Oblique)
                        thisML3.Highlight(False)
                        thisML3.SetXData(xDataArrayValue, TempArray)
                        thisML3.Update()
                        If masktext = True Then CreateWipeout(thisML3, i, "MATCHLINE", "MatchlineMask1")
                    End If
                End If
                ' PerpML runs only when GroupPerp is set and MLlength is positive. One call gets
                ' the first line, its labels and P6, and the other gets the second line, its
                ' labels and P8, each with the scaled MLlength. Perp is True for the first call
                ' and False for the second.
                If GroupPerp = True And MLlength > 0 Then


                    ' The station passed follows Direction. The first line gets beg_sta when True
                    ' and end_sta less 0.01 when False, and the second line gets the other.
                    If Direction = True Then
                        Perp = True
                        PerpML(CDbl(shtrow("beg_sta")), ML2, ThisML, SF, Perp, i, thisML2, PerpBlock1, P6, MLlength * SF, GroupPerp, masktext)
                        Perp = False
                        PerpML(CDbl(shtrow("end_sta")) - 0.01, MatchLine, ThisRL, SF, Perp, i, thisML3, PerpBlock2, P8, MLlength * SF, GroupPerp, masktext)

                    Else
                        Perp = True
                        PerpML(CDbl(shtrow("end_sta")) - 0.01, ML2, ThisML, SF, Perp, i, thisML2, PerpBlock1, P6, MLlength * SF, GroupPerp, masktext)
                        Perp = False
                        PerpML(CDbl(shtrow("beg_sta")), MatchLine, ThisRL, SF, Perp, i, thisML3, PerpBlock2, P8, MLlength * SF, GroupPerp, masktext)

                    End If
                End If

                'Now if there is hatching involved, call the DrawPSHatchObjectByBB function.
                If (Patterntext <> "SOLID") And (Patterntext <> "") And (Patterntext <> "<NONE>") And (Patterntext <> "<CASING>") Then
                    ' Hatching skips SOLID, empty, <NONE> and <CASING>. An unset Patterntext also
                    ' fails the test, because Nothing equals an empty string in VB. Each polyline
                    ' is hatched with the SF-scaled hatch scale, the XData application name, the
                    ' sheet index and the style's hatch angle, width and erase flag.
                    Call DrawPSHatchObjectByBB(MatchLine, Patterntext, hscale * SF, CStr(TempArray(0)), (i), True, CDbl(linearstyle.HatchAngle), linewidth, EraseBoundry)
                End If
                If (Patterntext <> "SOLID") And (Patterntext <> "") And (Patterntext <> "<NONE>") And (Patterntext <> "<CASING>") Then
                    Call DrawPSHatchObjectByBB(ML2, Patterntext, hscale * SF, CStr(TempArray(0)), (i), True, CDbl(linearstyle.HatchAngle), linewidth, EraseBoundry)
                End If

                ' This restores the border Y distance saved at the start, so the next sheet begins
                ' from the original value.
                ActiveBorder.BdrDrwYD = SaveYD
            Catch ex As Exception
                ' The error path restores the same value before logging. The exception is
                ' swallowed, and entities already added stay in paper space.
                ActiveBorder.BdrDrwYD = SaveYD
                glbu1.Write_Error_Log(ex.Message, 0, 0)
            End Try
        End Function


End Class
