' Draws the material band of a sheet. It first reads the material table settings and sets up a
' MATERIAL text style with the configured font. It then derives scaled heights, text gaps and
' station and offset number formats, with one set for project units 1 or 4 and another for all
' other units. When a band is requested, it places the band box half the band length to one side
' of the drawing center and walks the material table. It calls DrawMatCatBand once for each entry
' with a positive quantity, choosing the insertion point and flags from the entry's event code and
' catalog match.
Imports System.Runtime.InteropServices
Imports Autodesk.AutoCAD.Interop.Common
Imports DevExpress.XtraEditors
Imports Microsoft.Win32

Partial Public Class glbDraw


    ''' <summary>
    ''' All parameters are ByRef, so callers see changes made here: SF is forced to 1 when
    ''' bViewportScale is False. dist is the band length used to offset the box center. Nothing is
    ''' drawn unless DrawBandPresent is True.
    ''' </summary>
    Sub DrawPSMatTable(ByRef X As Double, ByRef Y As Double, ByRef dist As Double, ByRef i As Integer, ByRef SF As Double, ByRef DrawBandPresent As Boolean, shtrow As DataRow)
        Dim dStartPt(0 To 2) As Double
        Dim ent As Object
        Dim MatBoxCenter As Object
        Dim txstyle As AcadTextStyle
        Dim current_txtstyle As Object
        Dim MatTableTextStyle As String
        Dim DgDirection As Boolean
        Dim unitText As String
        Dim TablePref As Boolean
        Dim strStationFmtNumber As String
        Dim MatStaTextSize As String
        Dim MatTextLayPref As String
        Dim rotang As Double
        Dim station_ref_on As Boolean
        Dim strOffsetFmtNumberMeter As String
        Dim MatTableGap As Double
        Dim MatBandRowHt As Double
        Dim MatBandNumCols As Short
        Dim MatCatTextHt As Double
        Dim MatBandTextWid As Double
        Dim MatTableLayerText As String
        Dim MatBandLayerLine As String
        Dim MatBandTitle1 As String
        Dim MatBandTitle2 As String
        Dim MatBandTitle3 As String
        Dim MatBandColWid1 As Double
        Dim MatBandColWid2 As Double
        Dim MatBandColWid3 As Double
        Dim MatBandTitleHorzJust As String
        Dim MatBandTitleVertJust As String
        Dim MatBandTitleWidthJust As String
        Dim TextMatHorzJustAlign As AcAlignment
        Dim TextMatVertJustAlign As AcAlignment
        Dim TextMatWidJustAlign As AcAlignment
        Dim MatBandTitles As Boolean
        Dim MatBandLines As Boolean
        Dim DrawMatAutoNumBand As Boolean
        Dim matTable1 As Object
        Dim MatTableRadius As Double
        Dim vMovePt As Object
        Dim vStartPt As Object
        Dim vEntExt As Object
        Dim vUCSAng As Object
        Dim MatCatModSF As Double
        Dim MatStaTextGap As Double
        Dim MatTableTextGap As Double
        Dim MatTableTitleText As String
        Dim MatchSeperatorHeight As Boolean
        ' In AutoCAD extended data, group code 1001 holds the registered application name and code
        ' 1000 holds string entries.
        Dim codes(3) As Short
        Dim values(3) As Object
        ' Every exception inside this Try is swallowed by the empty Catch at the end, so a failure
        ' part way through silently leaves any entities already drawn in place.
        Try
            Dim MatTableDimLayer, MatTableDimStyle As String
            Dim MatTableEndDimAbv, MatTableInclEndDim, MatTableInclBOMInDim As Boolean
            ' Filled later from the border's BdrBOMTableXDis value.
            Dim dblEndBox As Double = 0.0# 'width of end boxes

            Dim dblMatBandHT, SeparatorY, matSize As Double
            SeparatorY = 0.0

            dblMatBandHT = ActiveBorder.BdrBOMTableHT
            codes(0) = 1001 : values(0) = "AD_SHT032404MATBAND"
            codes(1) = 1000 : values(1) = DwgDB
            codes(2) = 1000 : values(2) = alignID
            codes(3) = 1000 : values(3) = i
            Dim addnum As Integer = 1

            ' ProjUnits 1 or 4 selects the meter length label format; every other value gets the
            ' feet-mark format.
            If ProjUnits = 1 Or ProjUnits = 4 Then
                unitText = "#####0.0m" 'can be replaced with "m"
            Else
                unitText = "#####0'"
            End If

            ' The station text gap is scaled by MatCatModSF. For units 1 or 4 it is SF times
            ' 0.0254 (inches to meters), so SF 40 gives 1.016. It is computed before SF can be
            ' reset to 1 below, so it keeps the caller's scale.
            MatCatModSF = SF
            If ProjUnits = 1 Or ProjUnits = 4 Then
                MatCatModSF = SF * 0.0254#
            End If

            Dim MatCatLength As Double
            ' Half of this length shifts the box center left or right of the drawing center
            ' further down.
            MatCatLength = dist

            Try
                ' Gets the COM document of the active MDI drawing. If there is none, the user is
                ' told and the method leaves before any settings are read or anything is drawn.
                ThisDrawing = Autodesk.AutoCAD.ApplicationServices.DocumentExtension.GetAcadDocument(Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument)

            Catch ex As Exception
                MsgBox("No Active .dwg Open. Please Open a .dwg file.", MsgBoxStyle.Information, "Information")
                Exit Sub
            End Try

            current_txtstyle = ThisDrawing.GetVariable("textstyle")

            txstyle = ThisDrawing.TextStyles.Add("MATERIAL")
            MatTableTextStyle = US.GetSettings("AlignmentDB", "MatTable1", "Font", US.Default_Font, "<DEFAULT>", "<NA>")
            ' A blank or single-space font setting skips all font handling and leaves the active
            ' text style unchanged.
            If MatTableTextStyle <> " " And MatTableTextStyle <> "" Then
                ' A name without a dot gets .shx appended, so "romans" becomes "romans.shx".
                ' Lowercasing it next makes the .ttf check case-insensitive, so "Arial.TTF"
                ' matches.
                If InStr(1, MatTableTextStyle, ".", CompareMethod.Text) = 0 Then MatTableTextStyle = MatTableTextStyle & ".shx"

                MatTableTextStyle = StrConv(MatTableTextStyle, VbStrConv.Lowercase)

                If MatTableTextStyle.EndsWith(".ttf") Then
                    ' A TrueType name with no folder part is prefixed with the Windows folder's
                    ' Fonts path, for example windir plus "\Fonts\arial.ttf".
                    If Not MatTableTextStyle.Contains("\") Then    ' need to test to see if ttf file is located in Window Font folder
                        Try
                            MatTableTextStyle = System.Environment.GetEnvironmentVariable("windir") + "\Fonts\" & MatTableTextStyle
                        Catch ex As Exception
                            MsgBox("Font not found!", MsgBoxStyle.Information, "Event Feature")
                            Exit Sub
                        End Try
                    End If

                End If

                ' If the font file cannot be assigned, Romans.shx is used instead and the failure
                ' is written to the error log.
                Try
                    txstyle.fontFile = MatTableTextStyle
                Catch ex As Exception
                    txstyle.fontFile = "Romans.shx"
                    glbu1.Write_Error_Log("MatTable: Font " & MatTableTextStyle & "Error. Used Romans.shx Instead!", 0.0#, 0.0#)
                End Try

                ' Making the style active means text drawn after this point uses the MATERIAL
                ' style.
                ThisDrawing.ActiveTextStyle = txstyle
            End If

            ' Each setting is read from the AlignmentDB section under the named group, with the
            ' given default. The result is assigned to the typed local on the left.
            MatTableTitleText = US.GetSettings("AlignmentDB", "PipeMaterialBand", "TextSize1", US.Default_FontHeight, "<DEFAULT>", "<NA>")
            MatTableGap = US.GetSettings("AlignmentDB", "MatTable1", "Gap", "0.0", "<DEFAULT>", "<NA>")
            MatBandRowHt = US.GetSettings("AlignmentDB", "MatTable1", "RowHT", "0.125", "<DEFAULT>", "<NA>")
            MatBandNumCols = US.GetSettings("AlignmentDB", "MatTable1", "NumCols", "3", "<DEFAULT>", "<NA>")
            MatCatTextHt = US.GetSettings("AlignmentDB", "MatTable1", "Height", US.Default_FontHeight, "<DEFAULT>", "<NA>")
            MatBandTextWid = US.GetSettings("AlignmentDB", "MatTable1", "Width", US.Default_FontWidth, "<DEFAULT>", "<NA>")
            MatTableLayerText = US.GetSettings("AlignmentDB", "MatTable1", "TextLayer", "MATTEXT", "<DEFAULT>", "<NA>")
            MatBandLayerLine = US.GetSettings("AlignmentDB", "MatTable1", "Layer", "MATTABLE", "<DEFAULT>", "<NA>")
            MatBandTitle1 = US.GetSettings("AlignmentDB", "MatTable1", "Title1", "ITEM", "<DEFAULT>", "<NA>")
            MatBandTitle2 = US.GetSettings("AlignmentDB", "MatTable1", "Title2", "DESCRIPTION", "<DEFAULT>", "<NA>")
            MatBandTitle3 = US.GetSettings("AlignmentDB", "MatTable1", "Title3", "QTY", "<DEFAULT>", "<NA>")
            MatBandColWid1 = US.GetSettings("AlignmentDB", "MatTable1", "ColWidth1", "0.50", "<DEFAULT>", "<NA>")
            MatBandColWid2 = US.GetSettings("AlignmentDB", "MatTable1", "ColWidth2", "2.0", "<DEFAULT>", "<NA>")
            MatBandColWid3 = US.GetSettings("AlignmentDB", "MatTable1", "ColWidth3", "0.50", "<DEFAULT>", "<NA>")
            MatBandTitles = US.GetSettings("AlignmentDB", "MatTable1", "Titles", True, "<DEFAULT>", "<NA>")
            MatBandLines = US.GetSettings("AlignmentDB", "MatTable1", "Lines", True, "<DEFAULT>", "<NA>")
            DrawMatAutoNumBand = US.GetSettings("AlignmentDB", "MatTable1", "AutoNum", False, "<DEFAULT>", "<NA>")
            DgDirection = US.GetSettings("AlignmentDB", "SheetExtract", "Direction", True, "<DEFAULT>", "<NA>")
            MatStaTextSize = US.GetSettings("AlignmentDB", "MaterialStations", "TextSize", US.Default_FontHeight, "<DEFAULT>", "<NA>")
            MatTextLayPref = US.GetSettings("AlignmentDB", "MaterialStations", "LayerCalls", "MATTEXT", "<DEFAULT>", "<NA>")
            MatStaTextGap = US.GetSettings("AlignmentDB", "MaterialStations", "TextGap", US.Default_TextGap, "<DEFAULT>", "<NA>")
            MatTableRadius = US.GetSettings("AlignmentDB", "MatTable1", "Radius", US.Default_Radius, "<DEFAULT>", "<NA>")
            MatBandTitleHorzJust = US.GetSettings("AlignmentDB", "MatTable1", "Just1", "MiddleCenter", "<DEFAULT>", "<NA>")
            MatBandTitleVertJust = US.GetSettings("AlignmentDB", "MatTable1", "Just2", "MiddleLeft", "<DEFAULT>", "<NA>")
            MatBandTitleWidthJust = US.GetSettings("AlignmentDB", "MatTable1", "Just3", "MiddleCenter", "<DEFAULT>", "<NA>")

            MatTableDimLayer = US.GetSettings("AlignmentDB", "MatTable1", "DimLayer", "DIM", "<DEFAULT>", "<NA>")
            MatTableDimStyle = US.GetSettings("AlignmentDB", "MatTable1", "DimStyle", "Length Above Bubble", "<DEFAULT>", "<NA>")
            MatTableEndDimAbv = US.GetSettings("AlignmentDB", "MatTable1", "Above", False, "<DEFAULT>", "<NA>")
            MatTableInclEndDim = US.GetSettings("AlignmentDB", "MatTable1", "IncludeDim", False, "<DEFAULT>", "<NA>")
            MatTableInclBOMInDim = US.GetSettings("AlignmentDB", "MatTable1", "IncludeDimSep", False, "<DEFAULT>", "<NA>")
            MatTableTextGap = US.GetSettings("AlignmentDB", "MatTable1", "TextGap", "0.02", "<DEFAULT>", "<NA>")

            TablePref = US.GetSettings("AlignmentDB", "MatTable1", "includebom", False, "<DEFAULT>", "<NA>")

            MatchSeperatorHeight = US.GetSettings("AlignmentDB", "MatTable1", "MatchSeperatorHeight", False, "<DEFAULT>", "<NA>")

            ' Without viewport scaling every later length uses a scale of 1. Because SF is ByRef,
            ' the caller's value changes too.
            If bViewportScale = False Then
                SF = 1
            End If

            staprec = US.GetSettings("AlignmentDB", "SheetExtract", "StaPrec", "0", "<DEFAULT>", "<NA>")
            station_ref_on = US.GetSettings("AlignmentDB", "MatTable1", "Stations", True, "<DEFAULT>", "<NA>")

            ' staprec picks the decimals of the station format. Value 2 gives "##0+00.00", which
            ' formats 1234.5 as "12+34.50". Values outside 1 to 5 give no decimals.
            If staprec = 1 Then
                strStationFmtNumber = "##0+00.0"
            ElseIf staprec = 2 Then
                strStationFmtNumber = "##0+00.00"
            ElseIf staprec = 3 Then
                strStationFmtNumber = "##0+00.000"
            ElseIf staprec = 4 Then
                strStationFmtNumber = "##0+00.0000"
            ElseIf staprec = 5 Then
                strStationFmtNumber = "##0+00.00000"
            Else
                strStationFmtNumber = "##0+00"
            End If

            ' The border's table height is scaled by SF. A zero height falls back to 0.1 times SF
            ' for units 1 or 4 and to 0.3 times SF otherwise.
            dblMatBandHT = ActiveBorder.BdrBOMTableHT * SF
            If ProjUnits = 1 Or ProjUnits = 4 Then
                If dblMatBandHT = 0.0# Then
                    dblMatBandHT = 0.1 * SF
                End If
                ' Units 1 or 4 put three digits after the plus sign, so 1234.5 with staprec 1
                ' formats as "1+234.5".
                If staprec = 1 Then
                    strStationFmtNumber = "##0+000.0"
                ElseIf staprec = 2 Then
                    strStationFmtNumber = "##0+000.00"
                ElseIf staprec = 3 Then
                    strStationFmtNumber = "##0+000.000"
                ElseIf staprec = 4 Then
                    strStationFmtNumber = "##0+000.0000"
                ElseIf staprec = 5 Then
                    strStationFmtNumber = "##0+000.00000"
                Else
                    strStationFmtNumber = "##0+000"
                End If

                ' OffPrec picks the decimals of the meter offset format. Values outside 1 to 5
                ' give a whole number.
                If OffPrec = 1 Then
                    strOffsetFmtNumberMeter = "####0.0"
                ElseIf OffPrec = 2 Then
                    strOffsetFmtNumberMeter = "####0.00"
                ElseIf OffPrec = 3 Then
                    strOffsetFmtNumberMeter = "####0.000"
                ElseIf OffPrec = 4 Then
                    strOffsetFmtNumberMeter = "####0.0000"
                ElseIf OffPrec = 5 Then
                    strOffsetFmtNumberMeter = "####0.00000"
                Else
                    strOffsetFmtNumberMeter = "####0"
                End If
            Else
                If dblMatBandHT = 0.0# Then
                    dblMatBandHT = 0.3 * SF
                End If
            End If

            ' The three justification names from the settings are turned into AcAlignment values,
            ' with bottom-left passed as the second argument.
            TextMatHorzJustAlign = GetAcadTextAlignment(MatBandTitleHorzJust, AcAlignment.acAlignmentBottomLeft)
            TextMatVertJustAlign = GetAcadTextAlignment(MatBandTitleVertJust, AcAlignment.acAlignmentBottomLeft)
            TextMatWidJustAlign = GetAcadTextAlignment(MatBandTitleWidthJust, AcAlignment.acAlignmentBottomLeft)
            ' The radius follows SF after the possible reset to 1, while the text gap uses
            ' MatCatModSF, which was fixed from the original SF.
            MatTableRadius = MatTableRadius * SF


            MatStaTextGap = MatStaTextGap * MatCatModSF

            ' Drawing direction False turns text by 180 degrees, converted to radians by D2R.
            If DgDirection = False Then
                rotang = D2R(180)
            Else
                rotang = 0
            End If
            If IsDBNull(TablePref) Then TablePref = False
            If IsDBNull(station_ref_on) Then station_ref_on = False

            dblEndBox = ActiveBorder.BdrBOMTableXDis
            ' matTable1 is used as a two-row array indexed by column. Row 0 is passed on as the
            ' material key and row 1 as a quantity that must be positive to draw. matSize counts
            ' the columns.
            glbu1.readMatTables(matTable1)
            matSize = UBound(matTable1, 2) + 1
            ' dStartPt is never assigned, so it stays at the origin. ent lies along the X axis at
            ' half the drawing length plus the X offset, scaled: BdrDrwL 30, BdrDrwXD 2 and SF 1
            ' give (17, 0, 0).
            ent = BSD_Acad_Utilities.PolarPoint(dStartPt, 0.0#, (ActiveBorder.BdrDrwL * 0.5 + ActiveBorder.BdrDrwXD) * SF)

            If DrawBandPresent = True Then
                '****************DRAW THE MATBAND FIRST********************************************
                MatBoxCenter = BSD_Acad_Utilities.PolarPoint(ent, D2R(90), (ActiveBorder.BdrMatYD + ActiveBorder.BdrMatH * 0.5) * SF)

                ' vEntExt sits on the band's bottom edge, BdrMatYD above ent. MatBoxCenter is the
                ' band's vertical middle, a further half of BdrMatH up.
                vEntExt = BSD_Acad_Utilities.PolarPoint(ent, D2R(90), ActiveBorder.BdrMatYD * SF)
                ' Both points move by half the band length, left when the direction is True and
                ' right otherwise. A dist of 10 moves them by 5.
                If DgDirection = True Then
                    MatBoxCenter(0) = MatBoxCenter(0) - (MatCatLength * 0.5)
                    vEntExt(0) = vEntExt(0) - (MatCatLength * 0.5)


                Else
                    MatBoxCenter(0) = MatBoxCenter(0) + (MatCatLength * 0.5)
                    vEntExt(0) = vEntExt(0) + (MatCatLength * 0.5)
                End If


                ' The start point lies above or below the box center by half the band height minus
                ' the configured text height. vUCSAng is the band's top edge in both branches.
                If MatTableEndDimAbv = True Then
                    vStartPt = BSD_Acad_Utilities.PolarPoint(MatBoxCenter, D2R(90), (ActiveBorder.BdrMatH * 0.5 - MatCatTextHt) * SF)

                    vUCSAng = BSD_Acad_Utilities.PolarPoint(vEntExt, D2R(90), ActiveBorder.BdrMatH * SF)
                Else
                    vStartPt = BSD_Acad_Utilities.PolarPoint(MatBoxCenter, D2R(270), (ActiveBorder.BdrMatH * 0.5 - MatCatTextHt) * SF)

                    vUCSAng = BSD_Acad_Utilities.PolarPoint(vEntExt, D2R(90), ActiveBorder.BdrMatH * SF)
                End If


                'move for one end cap
                vMovePt = BSD_Acad_Utilities.PolarPoint(MatBoxCenter, 0.0#, 0.0#)
                ' These fixed text heights and separator offsets replace the setting read earlier.
                ' The start points above were computed with the configured height, but
                ' DrawMatCatBand receives these fixed values.
                If ProjUnits = 1 Or ProjUnits = 4 Then
                    MatCatTextHt = 0.02
                    SeparatorY = 0.2
                Else
                    MatCatTextHt = 0.08
                    SeparatorY = 0.8
                End If

                Dim list As New List(Of String)

                ' SetItemNums receives the sheet id and the list to work with.
                Dim itemNum As Integer = glbu1.SetItemNums(shtrow("sid"), list)

                ' DoEvents lets the application process pending window messages between entries of
                ' a long table.
                For j As Integer = 0 To UBound(matTable1, 2)
                    Application.DoEvents()
                    ' Columns with a zero or negative quantity draw nothing.
                    If matTable1(1, j) > 0 Then
                        '1 item in material catalog
                        If glbu1.readMatEvent(matTable1(0, j)) = 0 Or glbu1.readMatEvent(matTable1(0, j)) = 2 Then
                            ' A catalog match draws at vStartPt with True and a separator offset
                            ' of 0.
                            If glbu1.MatchDef2Cat(AlignMatKey, matTable1(0, j)) = 1 Then
                                DrawMatCatBand(vStartPt, DgDirection, matTable1(0, j), MatTextLayPref, MatTableRadius, shtrow("sid"), SF, DrawMatAutoNumBand, (MatCatTextHt), 0, i, MatBoxCenter, 0.0#, 1, MatStaTextGap, matTable1(1, j), True, vEntExt, vUCSAng, dist, shtrow)
                            Else
                                ' Entries that do not match are stacked. vMovePt moves down
                                ' cumulatively for each one, either by half the band height minus
                                ' text height or by BdrMatH divided by twice matSize; BdrMatH 2,
                                ' matSize 4 and SF 1 give 0.25 per entry.
                                If MatchSeperatorHeight Then
                                    vMovePt = BSD_Acad_Utilities.PolarPoint(vMovePt, D2R(270), (ActiveBorder.BdrMatH * 0.5 - MatCatTextHt) * SF)
                                Else
                                    vMovePt = BSD_Acad_Utilities.PolarPoint(vMovePt, D2R(270), 1.0# / matSize * 0.5 * ActiveBorder.BdrMatH * SF)
                                End If
                                DrawMatCatBand(vMovePt, DgDirection, matTable1(0, j), MatTextLayPref, MatTableRadius, shtrow("sid"), SF, DrawMatAutoNumBand, (MatCatTextHt), 0, i, MatBoxCenter, SeparatorY, 0, MatStaTextGap, matTable1(1, j), False, vEntExt, vUCSAng, dist, shtrow)
                                ' Each stacked entry raises the next separator offset by 0.02
                                ' times MatCatModSF, for example 0.02032 when MatCatModSF is
                                ' 1.016.
                                SeparatorY = SeparatorY + 0.02 * MatCatModSF
                            End If

                        Else
                            ' Entries with any other event code all share vStartPt and pass the
                            ' running SeparatorY without advancing it.
                            DrawMatCatBand(vStartPt, DgDirection, matTable1(0, j), MatTextLayPref, MatTableRadius, shtrow("sid"), SF, DrawMatAutoNumBand, (MatCatTextHt), 1, i, MatBoxCenter, SeparatorY, 0, MatStaTextGap, matTable1(1, j), False, vEntExt, vUCSAng, dist, shtrow)
                        End If

                    End If
                Next
            End If

        Catch ex As Exception
        End Try


    End Sub

End Class
