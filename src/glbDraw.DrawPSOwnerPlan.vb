' Places vertical property-owner labels in paper space along a plan sheet, one label per property
' record found between the sheet's start and end stations. A temporary "PROPERTY" text style is
' made active while labels are drawn, and the previous style is restored at the end. Settings
' choose the font, text size, layer, label prefix, station precision and drawing direction. Each
' label carries XData naming the drawing database, the alignment and the sheet index.
Option Strict Off
Option Explicit On

Imports Autodesk.AutoCAD.Interop
Imports Autodesk.AutoCAD.Interop.Common

Partial Public Class glbDraw

    Public Sub DrawPSOwnerPlan(ByRef X As Double, ByRef Y As Double,
    ByRef dist As Double, ByRef i As Integer, ByRef SF As Double)

        'PURPOSE: Draw Plan view of owners on Mainline PS sheets
        Dim pt1(2) As Double
        Dim pt2 As Object
        Dim tmpSng As Double
        Dim p1 As Integer
        Dim rtn2 As Long
        Dim cOwnerCall As String
        Dim rtn4 As Object
        Dim LP, LP3 As Object
        Dim TextStyle2 As AcadTextStyle
        Dim TextStyle2SV As Object
        Dim fname2 As String
        Dim OwnerLayer As AcadLayer
        Dim OwnerText As AcadText
        Dim Precis As String
        Dim sta As Double
        Dim cDir As Boolean
        Dim ctemp3 As String
        Dim LotText As String
        Dim ctemp2, ctemp As String
        Dim Precision As Integer
        Dim XDataType(3) As Short
        Dim XDataValue(3) As Object

        'STATION PRECISION
        Precision = US.GetSettings("AlignmentDB", "SheetExtract", "StaPrec", "0")
        ' A precision of 2 gives "##0+00.00", so a station of 1234.5 prints as "12+34.50". Any
        ' value outside 1 to 5 gives whole stations.
        If Precision = 1 Then
            Precis = "##0+00.0"
        ElseIf Precision = 2 Then
            Precis = "##0+00.00"
        ElseIf Precision = 3 Then
            Precis = "##0+00.000"
        ElseIf Precision = 4 Then
            Precis = "##0+00.0000"
        ElseIf Precision = 5 Then
            Precis = "##0+00.00000"
        Else
            Precis = "##0+00"
        End If

        'XDATA VARIABLES
        XDataType(0) = 1001
        ' This group-1001 entry is the XData application name, and the three 1000 entries that
        ' follow it tie the label to its sheet.
        XDataValue(0) = "AD_SHT032404OWNERBAND"
        XDataType(1) = 1000
        XDataValue(1) = DwgDB
        XDataType(2) = 1000
        XDataValue(2) = alignID
        XDataType(3) = 1000
        XDataValue(3) = i

        'SCALE
        sta = shtStas(1, i) - shtStas(0, i)

        'CHANGE TEXT STYLE
        TextStyle2SV = ThisDrawing.GetVariable("textstyle")
        TextStyle2 = ThisDrawing.TextStyles.Add("PROPERTY")
        fname2 = US.GetSettings("AlignmentDB", "PropertyPlanStations", "Font", US.Default_Font)
        ' A font name without an extension is taken to be an SHX font. A TrueType name without a
        ' folder is resolved to the Windows Fonts folder.
        If InStr(1, fname2, ".", CompareMethod.Text) = 0 Then fname2 = fname2 & ".shx"
        fname2 = StrConv(fname2, vbLowerCase)
        If fname2.EndsWith(".ttf") Then
            If fname2.Contains("\") = False Then
                fname2 = System.Environment.GetEnvironmentVariable("windir") & "\Fonts\" & fname2
            End If
        End If
        TextStyle2.fontFile = fname2
        ' SF is ByRef, so when viewport scaling is off, the caller's scale factor is reset to 1 as
        ' well.
        If bViewportScale = False Then
            SF = 1.0#
        End If
        ThisDrawing.ActiveTextStyle = TextStyle2

        cDir = US.GetSettings("AlignmentDB", "SheetExtract", "Direction", True)

        cOwnerCall = US.GetSettings("AlignmentDB", "PropertyPlanStations", "Prefix1", "CL ")
        ctemp = US.GetSettings("AlignmentDB", "PropertyPlanStations", "Line1", "OwnerName")
        ctemp2 = US.GetSettings("AlignmentDB", "PropertyStations", "TextSize", US.Default_FontHeight)
        ctemp3 = US.GetSettings("AlignmentDB", "PropertyStations", "LayerCalls", "TEXT")

        OwnerLayer = ThisDrawing.Layers.Add(Trim(ctemp3))

        'POINTS
        pt1(0) = X
        pt1(1) = Y
        pt1(2) = 0.0#

        ' If the direction setting is False, every along-station offset below is turned 180
        ' degrees, so stations run right to left.
        If Not cDir Then
            tmpSng = D2R(180.0#)
        Else
            tmpSng = 0.0#
        End If

        rtn2 = glbu1.readPropLocPlan(ctemp, shtStas(0, i), shtStas(1, i), shtStasEQ(0, i), shtStasEQ(1, i))
        ' These steps move from the sheet origin to the border's horizontal centre, then back by
        ' half the sheet's station length to reach the start station. From there they rise to the
        ' label baseline, and rtn4 keeps that point as a fixed base.
        LP = BSD_Acad_Utilities.PolarPoint(pt1, 0.0#, (ActiveBorder.BdrDrwL * 0.5 + ActiveBorder.BdrDrwXD) * SF)
        LP = BSD_Acad_Utilities.PolarPoint(LP, D2R(180.0#) + tmpSng, (shtStas(1, i) - shtStas(0, i)) * 0.5)
        LP3 = BSD_Acad_Utilities.PolarPoint(LP, D2R(90.0#), (ActiveBorder.BdrDrwYD + ActiveBorder.BdrDrwH * 0.5) * SF)
        rtn4 = BSD_Acad_Utilities.PolarPoint(LP3, 0.0#, 0)

        If rtn2 > 0 Then ' > 0 means there are records.
            If PropStasLst(0, 0) > shtStas(0, i) Then
                LP3 = BSD_Acad_Utilities.PolarPoint(LP3, 0.0# + tmpSng, PropStasLst(0, 0) - shtStas(0, i))
            End If
            pt2 = BSD_Acad_Utilities.PolarPoint(LP3, D2R(90.0#), ActiveBorder.BdrPropYD * SF)

            pt2 = BSD_Acad_Utilities.PolarPoint(pt2, D2R(135.0#), CDbl(ctemp2) * SF * 0.25)

            LotText = Format(shtStasEQ(0, i), Precis)

            For p1 = 0 To UBound(PropStasLst, 2)
                ' Each label starts from the base point, not from the previous label. For a sheet
                ' starting at 1000, a property at 1250 lands 250 units along the drawing
                ' direction. That distance is not multiplied by SF.
                LP3 = BSD_Acad_Utilities.PolarPoint(rtn4, 0.0# + tmpSng, PropStasLst(0, p1) - shtStas(0, i))
                pt2 = BSD_Acad_Utilities.PolarPoint(LP3, D2R(90.0#), 0.0#)
                ' The 135-degree nudge of a quarter text height moves the insertion point up and
                ' to the left. This keeps the rotated text clear of the station point.
                pt2 = BSD_Acad_Utilities.PolarPoint(pt2, D2R(135.0#), CDbl(ctemp2) * SF * 0.25)

                LotText = Format(PropEqStasLst(1, p1), Precis) & " " & cOwnerCall & " " & PropDescLst(0, p1)

                OwnerText = ThisDrawing.PaperSpace.AddText(LotText, pt2, (CDbl(ctemp2) * SF))
                OwnerText.HorizontalAlignment = AcHorizontalAlignment.acHorizontalAlignmentLeft
                ' At 90 degrees with left alignment, each label reads upward from its station.
                OwnerText.Rotation = D2R(90.0#)
                OwnerText.Layer = Trim(ctemp3)
                OwnerText.SetXData(XDataType, XDataValue)
                OwnerText.Update()
                OwnerText = Nothing
            Next
        End If

        ' The saved style is restored only on this normal path through the routine.
        ThisDrawing.SetVariable("textstyle", TextStyle2SV)
        TextStyle2 = Nothing
    End Sub

End Class
