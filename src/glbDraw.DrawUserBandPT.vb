' Draws the material station marks for one user-defined band into the paper space of the active
' AutoCAD drawing, using the COM interop API. DrawUserBandPT reads band settings and builds a
' layer and a text style, either from a pipe-delimited style record or from fixed defaults. It
' then works out a band origin from the sheet border and the band location tables. It walks the
' sheet's material records and, for each one, may insert a symbol and place a station label, a
' description label or both at the record's midpoint. Labels get xdata naming the database,
' alignment and sheet index, and the drawing's text style is restored when the loop finishes.
Imports System.Runtime.InteropServices
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.Interop
Imports Autodesk.AutoCAD.Interop.Common

Partial Public Class glbDraw


    ''' <summary>
    ''' Several ByRef parameters are changed in place, so callers see the updates; SF, for example,
    ''' is forced to 1 when viewport scaling is off.
    ''' </summary>
    Public Function DrawUserBandPT(ByRef X As Double, ByRef Y As Double, ByRef dist As Double, ByRef i As Integer, ByRef SF As Double, ByRef MatCat As String, ByRef k As Integer, ByRef n As Integer, ByRef shtrow As DataRow)
        Dim sStas(2) As Double
        Dim sPoint1 As Object
        Dim sPoint2 As Object
        Dim sPoint3 As Object
        Dim bInd As Boolean
        Dim ctr As Integer
        Dim tList As String
        Dim shxArr As Object
        Dim shxFile As String
        Dim shxLayer As String
        Dim sText As Object
        Dim MatRecArr As Integer
        Dim aBlock As AcadText
        Dim pt1(3) As Double
        Dim MatRec
        Dim eqSta As String
        Dim staLabel As String
        Dim sHt As Double
        Dim cY As Double
        Dim dX As Double
        Dim aLayer As AcadLayer
        Dim tStyleLyr As String
        Dim mSta As Double
        Dim letterHT As Double
        Dim txtStyleAR As String
        Dim stArr As Object
        Dim tyStyleStr As String
        Dim tColor As String
        Dim tWidth As String
        Dim tRot As String
        Dim tHeight As String
        Dim tFont As String
        Dim tJust As String
        Dim tOblique As String
        Dim tMScale As String
        Dim oldtextStyle

        Dim textStyle As AcadTextStyle
        Dim pCode(3) As Short
        Dim pData(3) As Object
        Dim bError As Boolean
        bError = False

        Dim vaObjectSymbol As String
        Dim vaStartUp As Integer
        Dim sSymbolScale As Double

        Try
            ' Every later drawing call goes through ThisDrawing, so without an open document the
            ' function shows a message and returns before doing anything.
            ThisDrawing = CType(Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.GetAcadDocument(), AcadDocument)
        Catch ex As Exception
            MsgBox("No Active .dwg Open. Please Open a .dwg file.", MsgBoxStyle.Information, "Information")
            Exit Function
        End Try

        Try

            ' Attach a xData to the base point
            pCode(0) = 1001
            ' The xdata uses group code 1001 for the application name, followed by three 1000
            ' strings: DwgDB, alignID and the sheet index i. The same pCode and pData arrays go to
            ' each label and to each symbol insert.
            Dim sAppName As String
            sAppName = "AD_SHT032404USERBAND"
            pData(0) = sAppName
            pCode(1) = 1000
            pData(1) = DwgDB
            pCode(2) = 1000
            pData(2) = alignID
            pCode(3) = 1000
            pData(3) = i

            Dim pointName As String = "MaterialStations"
            ' The Font setting is read from the MaterialStations section; only its missing/"NONE"
            ' default keeps that section, and any other value switches the later Width and
            ' TextSize reads to UserBandMaterialStations.
            If US.GetSettings("AlignmentDB", pointName, "Font", "NONE", "<DEFAULT>", "<NA>") = "NONE" Then
                pointName = "MaterialStations"
            Else
                pointName = "UserBandMaterialStations"
            End If

            ' Direction decides which side of the origin the half-distance shift goes to and
            ' whether records are laid out at 0 or 180 degrees.
            bInd = US.GetSettings("AlignmentDB", "SheetExtract", "Direction", True, "<DEFAULT>", "<NA>")

            staprec = US.GetSettings("AlignmentDB", "SheetExtract", "StaPrec", "0", "<DEFAULT>", "<NA>")
            sHt = US.GetSettings("AlignmentDB", pointName, "Width", "0.8", "<DEFAULT>", "<NA>")
            tList = US.GetSettings("AlignmentDB", "PipeMaterialBand", "LayerCalls", "TEXT", "<DEFAULT>", "<NA>")

            If ProjUnits = BSD_DataTypes.ProjectUnitType.English Or ProjUnits = BSD_DataTypes.ProjectUnitType.USER Then
                US.ChangeDefaults(BSD_DataTypes.ProjectUnitType.Metric)
            End If
            ' For English and USER projects the call on 93 runs before TextSize is read, and
            ' US.Default_FontHeight is the fallback.
            letterHT = US.GetSettings("AlignmentDB", pointName, "TextSize", US.Default_FontHeight, "<DEFAULT>", "<NA>")

            If bViewportScale = False Then
                SF = 1
            End If

            aLayer = ThisDrawing.Layers.Add(Trim(tList))

            oldtextStyle = ThisDrawing.GetVariable("textstyle")
            ' Column 6 of AllUserBands for band n selects the style record; a result of one
            ' character or less falls through to the hard-coded defaults in the Else branch.
            tStyleLyr = findTextStyle(CType(AllUserBands(6, n), Integer))

            If Len(tStyleLyr) > 1 Then
                ' Fields are positional: style name, layer, color, width factor, rotation in
                ' degrees, height, font, justification, oblique, scale; a record with fewer than
                ' ten fields throws and ends in the generic error message.
                stArr = Split(tStyleLyr, "|")
                txtStyleAR = stArr(0)
                tyStyleStr = stArr(1)
                tColor = stArr(2)
                tWidth = stArr(3)
                tRot = stArr(4)
                tHeight = stArr(5)
                tFont = stArr(6)
                tJust = stArr(7)
                tOblique = stArr(8)
                tMScale = stArr(9)
                textStyle = ThisDrawing.TextStyles.Add(txtStyleAR)
                ' A font with no extension is treated as SHX, so "romans" becomes "romans.shx";
                ' the name is then lowercased so the ".ttf" test is case-insensitive.
                If InStr(1, tFont, ".", CompareMethod.Text) = 0 Then
                    tFont = tFont & ".shx"
                End If
                tFont = StrConv(tFont, VbStrConv.Lowercase)
                If tFont.EndsWith(".ttf") Then
                    If Not tFont.Contains("\") Then 'Only want to prepend if it's not already a path
                        Try
                            ' A bare TrueType name is resolved under the windir environment folder
                            ' plus "\Fonts\", while a name that already contains a backslash is
                            ' used unchanged.
                            tFont = System.Environment.GetEnvironmentVariable("windir") & "\Fonts\" & tFont
                        Catch ex As Exception
                            MsgBox("Font not found!", MsgBoxStyle.Information, "User Defined Band")
                            Exit Function
                        End Try
                    End If
                End If
                Try
                    ' When AutoCAD rejects the font file with a COM error, the style falls back to
                    ' romans.shx instead of aborting the band.
                    textStyle.fontFile = tFont
                Catch ex As COMException

                    If Err.Number Then
                        textStyle.fontFile = "romans.shx"
                        Err.Clear()
                    End If
                End Try
                ThisDrawing.ActiveTextStyle = textStyle
            Else
                txtStyleAR = "STD"
                tyStyleStr = "TEXT"
                tColor = 0
                tWidth = "0.9"
                tRot = "90"
                tHeight = "0.08"
                tFont = US.Default_Font
                tJust = "MiddleLeft"
                tOblique = "0.12"
                tMScale = "100"
                textStyle = ThisDrawing.TextStyles.Add(txtStyleAR)
                If InStr(1, tFont, ".", CompareMethod.Text) = 0 Then
                    tFont = tFont & ".shx"
                End If
                tFont = StrConv(tFont, VbStrConv.Lowercase)
                If tFont.EndsWith(".ttf") Then
                    If Not tFont.Contains("\") Then 'Only want to prepend if it's not already a path
                        tFont = System.Environment.GetEnvironmentVariable("windir") & "\Fonts\" & tFont
                    End If
                End If
                Try
                    textStyle.fontFile = tFont
                Catch ex As COMException
                    If Err.Number Then
                        textStyle.fontFile = "romans.shx"
                        Err.Clear()
                    End If
                End Try
                ThisDrawing.ActiveTextStyle = textStyle
            End If

            aLayer = Nothing
            ' The layer reference is replaced by the text layer named in the style record; labels
            ' are put on this layer and it gets the style color.
            aLayer = ThisDrawing.Layers.Add(Trim(tyStyleStr))

            Dim al As AcAlignment

            al = GetAcadTextAlignment(tJust, AcAlignment.acAlignmentMiddleLeft)

            SetTextStyleColor(aLayer, tColor)

            ' cY scales the gap between a symbol and its label.
            cY = SF
            Dim backupDistance As Double = 0.5

            ' Metric precision example: staprec 2 gives "##0+00.00", so 1234.5 formats as
            ' "12+34.50".
            If staprec = 1 Then
                eqSta = "##0+00.0"
            ElseIf staprec = 2 Then
                eqSta = "##0+00.00"
            ElseIf staprec = 3 Then
                eqSta = "##0+00.000"
            ElseIf staprec = 4 Then
                eqSta = "##0+00.0000"
            ElseIf staprec = 5 Then
                eqSta = "##0+00.00000"
            Else
                eqSta = "##0+00"
            End If

            ' English and USER projects use three digits after the plus instead, so the same
            ' 1234.5 with staprec 2 formats as "1+234.50".
            If ProjUnits = BSD_DataTypes.ProjectUnitType.English Or ProjUnits = BSD_DataTypes.ProjectUnitType.USER Then

                If staprec = 1 Then
                    eqSta = "##0+000.0"
                ElseIf staprec = 2 Then
                    eqSta = "##0+000.00"
                ElseIf staprec = 3 Then
                    eqSta = "##0+000.000"
                ElseIf staprec = 4 Then
                    eqSta = "##0+000.0000"
                ElseIf staprec = 5 Then
                    eqSta = "##0+000.00000"
                Else
                    eqSta = "##0+000"
                End If

            End If

            ' The return value is used as a record count for the sheet's station range; below 1
            ' the function returns with nothing drawn and the text style unchanged.
            MatRecArr = glbu1.readMatCat(MatCat, shtStas(0, i), shtStas(1, i), shtStasEQ(0, i), shtStasEQ(1, i), shtSheetIndx(i), 2)
            If MatRecArr < 1 Then
                Exit Function
            End If

            ' A value above zero in column 5 turns on symbol insertion; zero or less means labels
            ' only, placed directly on the record point.
            vaStartUp = CType(AllUserBands(5, n), Integer)
            If ProjUnits = BSD_DataTypes.ProjectUnitType.English Or ProjUnits = BSD_DataTypes.ProjectUnitType.USER Then
                sSymbolScale = 0.004
            Else
                sSymbolScale = 0.125
            End If
            shxLayer = "SYMBOL"
            shxFile = ""

            If vaStartUp > 0 Then
                ' The symbol record is "file|layer|scale"; its scale replaces the unit default,
                ' then is floored at 0.003 (English/USER) or 0.125 (metric).
                vaObjectSymbol = findSymbol(vaStartUp)
                If Len(vaObjectSymbol) > 1 Then
                    shxArr = Split(vaObjectSymbol, "|")
                    shxFile = shxArr(0)
                    shxLayer = shxArr(1)
                    sSymbolScale = CType(shxArr(2), Double)
                ElseIf vaStartUp <> -1 Then
                    Exit Function
                End If
                If ProjUnits = BSD_DataTypes.ProjectUnitType.English Or ProjUnits = BSD_DataTypes.ProjectUnitType.USER Then
                    If sSymbolScale < 0.003 Then
                        sSymbolScale = 0.003
                    End If
                Else
                    If sSymbolScale < 0.125 Then
                        sSymbolScale = 0.125
                    End If
                End If
            End If

            sStas(0) = X
            sStas(1) = Y
            sStas(2) = 0
            ' Origin example: with BdrDrwL 34, BdrDrwXD 1 and SF 1, sPoint1 sits 18 units right of
            ' (X, Y). sPoint2 then rises by the band's row offset times SF, plus half the band
            ' height.
            sPoint1 = BSD_Acad_Utilities.PolarPoint(sStas, 0, ((ActiveBorder.BdrDrwL * 0.5) + ActiveBorder.BdrDrwXD) * SF)
            sPoint2 = BSD_Acad_Utilities.PolarPoint(sPoint1, BSD_Cmath.D2R(90), CType(AllUserBandsLoc(3, k), Double) * SF + CType(AllUserBandsLoc(4, k), Double) * 0.5)

            ' The half-distance shift is divided by the sheet row's Scale when viewport scaling is
            ' off; for example, dist 100 and Scale 50 move sPoint2 by 1 unit.
            If bInd = True Then
                If bViewportScale = True Then
                    sPoint2(0) -= dist * 0.5
                Else
                    sPoint2(0) -= dist * 0.5 / CType(shtrow("Scale"), Double)
                End If
            Else
                If bViewportScale = True Then
                    sPoint2(0) += dist * 0.5
                Else
                    sPoint2(0) += dist * 0.5 / CType(shtrow("Scale"), Double)
                End If
            End If

            ' MatRec is declared without a value, so it stays Nothing unless this call fills it,
            ' and then no marks are drawn. Records are stored as columns, which is why the loop
            ' runs over dimension 2.
            MatRecArr = glbu1.ReadMatBySheet(MatCat, shtrow("SID"), MatRec, 0)

            If IsNothing(MatRec) = False Then
                For ctr = 0 To UBound(MatRec, 2)
                    dX = Me.findXDist(MatRec(3, ctr), shtrow("SID"))
                    mSta = Me.findXDist(MatRec(4, ctr), shtrow("SID"))

                    ' The mark goes at the midpoint of the record's two converted stations; dX 20
                    ' and mSta 60 give 20 + 40 * 0.5 = 40 along the band.
                    Dim dmstarec As Double = Math.Abs(mSta - dX)

                    If bInd = True Then
                        If bViewportScale = True Then
                            sPoint3 = Skyline.BSD_Acad_Utilities.PolarPoint(sPoint2, 0, dX + dmstarec * 0.5)
                        Else
                            sPoint3 = Skyline.BSD_Acad_Utilities.PolarPoint(sPoint2, 0, (dX + dmstarec * 0.5) / CType(shtrow("Scale"), Double))
                        End If
                    Else
                        If bViewportScale = True Then
                            sPoint3 = Skyline.BSD_Acad_Utilities.PolarPoint(sPoint2, BSD_Cmath.D2R(180), dX + dmstarec * 0.5)
                        Else
                            sPoint3 = Skyline.BSD_Acad_Utilities.PolarPoint(sPoint2, BSD_Cmath.D2R(180), (dX + dmstarec * 0.5) / CType(shtrow("Scale"), Double))
                        End If
                    End If
                    ' The label comes from MatEqStasLst at the same index as the record, so that
                    ' list must line up column-for-column with MatRec.
                    staLabel = Format(MatEqStasLst(0, ctr), eqSta)
                    If vaStartUp > 0 Then
                        ' bError starts False, so without symbols the labels are always drawn;
                        ' with symbols, a True return skips the label for that record only.
                        bError = Me.InsertPSSymbol(shxFile & ".dwg", CType(sPoint3, Double()), SF, shxLayer, pCode, pData, staLabel)
                    End If

                    If bError = False Then
                        If vaStartUp > 0 Then
                            ' With a symbol, the label drops below it by twice the text height
                            ' times cY; tHeight 0.08 and SF 1 move it down 0.16.
                            sText = BSD_Acad_Utilities.PolarPoint(sPoint3, BSD_Cmath.D2R(90), -CType(tHeight, Double) * cY * 2)
                        Else
                            sText = BSD_Acad_Utilities.PolarPoint(sPoint3, BSD_Cmath.D2R(90), 0)
                        End If

                        ' Column 10 turns on the station label and column 9 adds the description
                        ' with every "!" removed; with only column 9 set, the description is drawn
                        ' alone, and with neither, no text is placed.
                        If AllUserBands(10, n) Then
                            If AllUserBands(9, n) Then
                                aBlock = ThisDrawing.PaperSpace.AddText(staLabel & " " & MatDescLst(0, ctr).Replace("!", ""), sText, CType(tHeight, Double) * SF)
                            Else
                                aBlock = ThisDrawing.PaperSpace.AddText(staLabel, sText, CType(tHeight, Double) * SF)

                            End If
                            ' For alignments other than Left, AutoCAD positions text by
                            ' TextAlignmentPoint, so it is set after Alignment to the same point
                            ' used in AddText.
                            aBlock.Alignment = al

                            aBlock.TextAlignmentPoint = sText
                            aBlock.Layer = Trim(tyStyleStr)
                            aBlock.StyleName = txtStyleAR
                            aBlock.ScaleFactor = CType(tWidth, Double)

                            aBlock.Update()
                            ' Rotation is applied after the first Update, and a second Update
                            ' follows the xdata so the finished entity is regenerated.
                            aBlock.Rotation = BSD_Cmath.D2R(CType(tRot, Double))
                            aBlock.SetXData(pCode, pData)
                            aBlock.Update()

                            aBlock = Nothing
                        Else
                            If AllUserBands(9, n) Then
                                staLabel = MatDescLst(0, ctr)
                                aBlock = ThisDrawing.PaperSpace.AddText(MatDescLst(0, ctr), sText, CType(tHeight, Double) * SF)
                                aBlock.Alignment = al

                                aBlock.TextAlignmentPoint = sText
                                aBlock.Layer = Trim(tyStyleStr)
                                aBlock.StyleName = txtStyleAR
                                aBlock.ScaleFactor = CType(tWidth, Double)

                                aBlock.Update()
                                aBlock.Rotation = BSD_Cmath.D2R(CType(tRot, Double))
                                aBlock.SetXData(pCode, pData)
                                aBlock.Update()

                                aBlock = Nothing
                            End If
                        End If
                    End If
                Next

            End If
            ' Restores the text style saved before the style was switched; this line is reached
            ' only when the body finishes without an early exit or exception.
            ThisDrawing.SetVariable("textstyle", oldtextStyle)
        Catch ex As Exception
            ' Any exception in the body, such as a failed CType on a style field or a missing
            ' "Scale" or "SID" column, ends up here.
            MsgBox("Error in Band Definition", MsgBoxStyle.ApplicationModal)
        End Try

    End Function

End Class
