' Places milepost marker blocks and station-equation labels along the current alignment in the
' active AutoCAD drawing. StationAlignMP reads its marker settings through US and inserts the
' marker drawing once as a template. For each milepost it copies that template and places the copy
' at the point and angle that calc_ptFromHSta or calc_ptFromSSta leave in ptCalcX, ptCalcY and
' ptCalcAng, then fills its attributes. StationAlignEquation draws a line and EQ, BK and AH text
' for each equation that EquationList returns, and SetTextStyleColor colors that text's layer.
' Both routines stamp what they create with XData holding DwgDB and alignID, and they read shared
' alignment state such as the station arrays, ProjUnits and AlignBegMP.
Imports System.IO
Imports Microsoft.Win32
Imports System.Drawing.Printing
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Interop
Imports Autodesk.AutoCAD.Interop.Common
Imports DevExpress.XtraEditors
Imports DevExpress.XtraBars.Docking
Imports DevExpress.XtraCharts
Imports DevExpress.XtraGrid
Imports DevExpress.XtraGrid.Views.Grid
Imports DevExpress.XtraGrid.Views.BandedGrid
Imports System.Data.OleDb
Imports System.Collections.Generic
Imports System.Runtime.InteropServices
Imports System.Runtime.InteropServices.Marshal

Partial Public Class glbUtils

    ''' <summary>
    ''' Inserts one marker block per milepost step along the alignment. The step is maxm times the
    ''' MpEverymile setting, where maxm is 5280, or 1000 when ProjUnits is 1 or 4. Any runtime error
    ''' jumps to L0, which removes the template block and shows a message.
    ''' </summary>
    Public Function StationAlignMP(ByRef withText As Integer, ByRef grpid As Integer, ByRef SF As Double, Optional ByVal bZeroMilepost As Boolean = False) As Integer
        Dim s As Integer, ipt As Integer
        Dim stamin As Double, stamax As Double, maxm As Double, sta As Double
        Dim modelpt(2) As Double
        Dim orig(2) As Double
        Dim nbr1 As Integer, nbr2 As Integer
        Dim rotation1 As Double, dm As Double
        Dim attArray As Object
        Dim newblkref As AcadBlockReference
        Dim sc As Double
        Dim xint As Short
        Dim UseMidpoint As Boolean
        Dim dblIncre As Double, blnDIncre As Boolean
        Dim Layername As String
        Dim xData1(2) As Short, xdataValue1(2) As Object
        Dim MPFilename As String
        Dim intMPFormat As String
        Dim strDefMPformat As String
        Dim blnLeftToRight As Object
        Dim DefMPMod As Double
        Dim blnStationZero As Boolean
        On Error GoTo L0

        maxm = 5280
        If ProjUnits = 1 Or ProjUnits = 4 Then
            maxm = 1000
        Else
            maxm = 5280
        End If
        ThisDrawing = CType(Autodesk.AutoCAD.ApplicationServices.DocumentExtension.GetAcadDocument(Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument), AcadDocument)
        With US
            Layername = .GetSettings("AlignmentDB", "StationAlign", "MPLayer", "MP", "<DEFAULT>", "<NA>")
            UseMidpoint = .GetSettings("AlignmentDB", "StationAlign", "Horizontal", True, "<DEFAULT>", "<NA>")
            MPFilename = .GetSettings("AlignmentDB", "StationAlign", "MPFilename", "c:\block\mp1.dwg", "<DEFAULT>", "<NA>")
            sc = .GetSettings("AlignmentDB", "SymbolInsert", "SymScale", 1, "<DEFAULT>", "<NA>")
            intMPFormat = .GetSettings("AlignmentDB", "StationAlign", "Mpformat", "0", "<DEFAULT>", "<NA>")
            blnLeftToRight = .GetSettings("AlignmentDB", "StationAlign", "LeftToRight", True, "<DEFAULT>", "<NA>")
            xint = .GetSettings("AlignmentDB", "StationAlign", "StaPrec", "0", "<DEFAULT>", "<NA>")
            DefMPMod = .GetSettings("AlignmentDB", "StationAlign", "MpEverymile", "1", "<DEFAULT>", "<NA>")
            blnStationZero = .GetSettings("AlignmentDB", "StationAlign", "MPStationZero", False, "<DEFAULT>", "<NA>")
        End With
        ' The check runs on the text of the setting, so values such as 0.5 or 1.5 turn on
        ' alternating marker sizes. dblIncre starts at 1 so that the loop's first pass sets it to
        ' 0.5.
        If InStr(1, DefMPMod, ".5", vbTextCompare) > 0 Then
            blnDIncre = True
            dblIncre = 1
        End If
        ' Mpformat 1 to 5 gives that many decimal places in the label. Any other value gives whole
        ' numbers.
        If intMPFormat = 1 Then
            strDefMPformat = "##0.0"
        Else
            If intMPFormat = 2 Then
                strDefMPformat = "##0.00"
            Else
                If intMPFormat = 3 Then
                    strDefMPformat = "##0.000"
                Else
                    If intMPFormat = 4 Then
                        strDefMPformat = "##0.0000"
                    Else
                        If intMPFormat = 5 Then
                            strDefMPformat = "##0.00000"
                        Else
                            strDefMPformat = "##0"
                        End If
                    End If
                End If
            End If
        End If
        ' Settings can come back as DBNull, and this replaces that with the default direction.
        If IsDBNull(blnLeftToRight) Then blnLeftToRight = True
        If IsDBNull(UseMidpoint) Then UseMidpoint = True
        ' The XData uses group 1001 for the application name and two group 1000 strings, so each
        ' marker carries DwgDB and alignID.
        xData1(0) = 1001
        xdataValue1(0) = "ALIGNDB_STAMP022202"
        xData1(1) = 1000
        xdataValue1(1) = DwgDB
        xData1(2) = 1000
        xdataValue1(2) = alignID
        If ProjUnits = 1 Or ProjUnits = 4 Then
            maxm = 1000
        End If


        ' The Horizontal setting picks which station array bounds the run. It also picks which
        ' point routine runs in the loop: alignSTAs goes with calc_ptFromHSta, and alignSSTAs goes
        ' with calc_ptFromSSta.
        If UseMidpoint = True Then
            stamin = alignSTAs(LBound(alignSTAs))
            stamax = alignSTAs(UBound(alignSTAs))
        Else
            stamin = alignSSTAs(LBound(alignSSTAs))
            stamax = alignSSTAs(UBound(alignSSTAs))
        End If
        If bZeroMilepost = True Then
            ' The marker count is the number of whole steps in the range plus one. For example,
            ' stamin 7920, stamax 21120 and a step of 5280 give Fix(2.5) + 1 = 3. Both branches
            ' use the same formula.
            s = Math.Abs(Fix((stamax - stamin) / (maxm * DefMPMod))) + 1
        Else
            s = Math.Abs(Fix((stamax - stamin) / (maxm * DefMPMod))) + 1
        End If


        ' dm is the distance from stamin to the next step boundary. For example, stamin 7920 with
        ' a step of 2640 gives (1 - 0.5) * 2640 = 1320, so the first marker lands at 9240. When
        ' stamin is already on a boundary, the fraction is 0 and the first marker is a full step
        ' past stamin.
        dm = (1 - ((stamin / maxm) - Fix(stamin / maxm))) * (maxm * DefMPMod)
        If bZeroMilepost = True Then
            sta = stamin
        Else
            sta = stamin + dm
        End If
        orig(0) = 0
        orig(1) = 0
        orig(2) = 0
        Dim blockref As AcadBlockReference

        ' The template is inserted while modelpt is still all zeros, so it sits at the origin.
        ' Each copy is then moved from orig to its station point.
        blockref = ThisDrawing.ModelSpace.InsertBlock(modelpt, MPFilename, 1, 1, 1, 0)
        blockref.SetXData(xData1, xdataValue1)
        If BSD_Acad_Utilities.DoesLayerExist(Layername) = False Then
            BSD_Acad_Utilities.CreateLayer(Layername, 0, "Continuous")
        End If


        ' The loop also ends early once sta passes stamax, so no marker is placed beyond the end
        ' of the alignment.
        For nbr1 = 1 To s
            ' When alternating sizes are on, dblIncre toggles 1, 0.5, 1, 0.5 across passes. The
            ' first marker is drawn at half size, the second at full size, and so on.
            If dblIncre > 0.5 And blnDIncre = True Then dblIncre = 0.5 Else dblIncre = 1
            If sta > stamax Then Exit For
            If UseMidpoint = True Then
                ipt = calc_ptFromHSta(sta, 10)
            Else
                ipt = calc_ptFromSSta(sta, 10)
            End If
            modelpt(0) = ptCalcX
            modelpt(1) = ptCalcY
            modelpt(2) = 0
            ' With LeftToRight off, the marker is turned 180 degrees from the alignment direction.
            If blnLeftToRight = True Then
                rotation1 = ptCalcAng
            Else
                rotation1 = ptCalcAng + BSD_Cmath.D2R(180)
            End If
            newblkref = CType(blockref.Copy, AcadBlockReference)
            newblkref.Move(orig, modelpt)
            ' Scaling happens about the insertion point, first by the drawing scale times SymScale
            ' and then optionally by dblIncre. Because of this, the marker stays on its station.
            newblkref.ScaleEntity(modelpt, (SF * sc))
            newblkref.Rotate(modelpt, rotation1)
            newblkref.SetXData(xData1, xdataValue1)
            If blnDIncre = True Then
                newblkref.ScaleEntity(modelpt, dblIncre)
            End If
            attArray = newblkref.GetAttributes
            For nbr2 = LBound(attArray) To UBound(attArray)
                ' DoEvents lets the UI process messages while attributes are filled.
                System.Windows.Forms.Application.DoEvents()
                Select Case UCase(attArray(nbr2).tagstring)
                    Case "STATION"
                        ' This gives the station of marker nbr1. For example, stamin
                        ' 7920 and nbr1 1 give 10560.
                        attArray(nbr2).TextString = Format(sta, strDefMPformat)
                    Case Else
                        ' Attributes other than STATION show the milepost value. For example, sta
                        ' 10560 with maxm 5280 shows 2. With MPStationZero the value is relative
                        ' to stamin, so (10560 - 7920) / 5280 shows 0.5 with one decimal.
                        If sta > 0 Then
                            If blnStationZero = True Then
                                attArray(nbr2).TextString = Format(((sta - stamin) / maxm), strDefMPformat)
                            Else
                                attArray(nbr2).TextString = Format((sta / maxm), strDefMPformat)
                            End If
                        Else
                            ' A station of zero or less falls back to stamin / maxm, or to
                            ' AlignBegMP when MPStationZero is off.
                            If blnStationZero = True Then
                                attArray(nbr2).TextString = Format((stamin / maxm), strDefMPformat)
                            Else
                                attArray(nbr2).TextString = Format((AlignBegMP), strDefMPformat)
                            End If
                        End If
                End Select
            Next
            attArray = DBNull.Value
            newblkref.Layer = Layername
            newblkref.Update()
            newblkref = Nothing
            ' The next station is one full step later, for example 10560 + 5280 = 15840.
            sta = sta + (maxm * DefMPMod)
        Next
        ' The template was only a source for copies, so it is removed once every marker is placed.
        blockref.Delete()
        Exit Function
L0:
        If Not blockref Is Nothing Then blockref.Delete()
        MsgBox("There was an error inserting the markers.", vbExclamation, "Error")
    End Function
    ''' <summary>
    ''' stationType 0 locates each equation with calc_ptFromHSta, and any other value uses
    ''' calc_ptFromSSta. SF scales the text height and the gaps between labels.
    ''' </summary>
    Public Sub StationAlignEquation(ByVal SF As Double, ByVal stationType As Short)
        Dim eqListObj As EquationList
        Dim eqList As List(Of EquationList)
        Dim xDataType() As Short
        Dim xDataValue() As Object
        Dim useMPs As Boolean
        Dim userPivotPt() As Double
        Dim newLayer As String
        Dim tstyle As AcadTextStyle
        Dim dlen As Double
        Dim gaph As Double

        'Check active drawing file in MDI of AutoCAD.
        Try
            ThisDrawing = CType(Autodesk.AutoCAD.ApplicationServices.DocumentExtension.GetAcadDocument(Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument), AcadDocument)
        Catch ex As Exception
            MsgBox("No Active .dwg Open. Please Open a .dwg file.", vbInformation, "Information")
            Exit Sub
        End Try
        eqListObj = New EquationList
        eqList = New List(Of EquationList)
        ' The list is limited to equations up to the alignment's end station, AlignBegSta +
        ' AlignHlength. If there are none, nothing is drawn.
        Call eqListObj.GetEquationList(eqList, AlignBegSta + AlignHlength)
        If eqList.Count = 0 Then Exit Sub

        ReDim xDataType(2)
        ReDim xDataValue(2)
        xDataType(0) = 1001
        xDataValue(0) = "ALIGNDB_STAEQ102615"
        xDataType(1) = 1000
        xDataValue(1) = DwgDB
        xDataType(2) = 1000
        xDataValue(2) = alignID
        useMPs = US.GetSettings("AlignmentDB", "StationAlign", "LeftToRight", True, "<DEFAULT>", "<NA>")

        ReDim userPivotPt(2)
        newLayer = "ALIGN_EQUATIONS"
        Dim textstyle As BSD_TextStyle
        textstyle = GetTextStyle(US.GetSettings("AlignmentDB", "StationAlign", "MajorTextStyle", -1, "<DEFAULT>", "<NA>"))
        ' The ALIGN_EQUATIONS layer takes the color of the MajorTextStyle setting. That style also
        ' becomes the drawing's active text style.
        Call SetTextStyleColor(ThisDrawing.Layers.Add(newLayer), textstyle.Color)
        tstyle = ThisDrawing.TextStyles.Add(textstyle.Name)
        tstyle.fontFile = textstyle.Font
        ThisDrawing.ActiveTextStyle = tstyle
        dlen = 0
        gaph = 0
        ' The LeftToRight setting decides which side the BK and AH labels sit on relative to the
        ' equation line. With SF 1 and text height 0.1, the BK label ends up 0.02 before the line
        ' and the AH label 0.12 past it. With the setting off, these become 0.12 before and 0.02
        ' past.
        If useMPs = True Then
            gaph = 0.02 * SF
            dlen = (0.02 + textstyle.Height) * SF
        Else
            gaph = (0.02 + textstyle.Height) * SF
            dlen = 0.02 * SF
        End If
        Dim pt As Object, pt2 As Object
        Dim pt_1 As Object
        Dim pt_2 As Object
        Dim ept As Object
        Dim ptAng As Double
        Dim eqlen As Double
        eqlen = US.GetSettings("AlignmentDB", "StationAlign", "EquationLineLength", 80, "<DEFAULT>", "<NA>")
        Dim sFormat As String
        ' The station format puts a plus sign before the last two digits, so 12345 prints as
        ' 123+45.
        sFormat = "##0+00"
        Try
            For i As Integer = 0 To eqList.Count - 1
                If stationType = 0 Then
                    Call calc_ptFromHSta(eqList.Item(i).StaBehind, 10)
                Else
                    Call calc_ptFromSSta(eqList.Item(i).StaBehind, 10)
                End If
                userPivotPt(0) = ptCalcX
                userPivotPt(1) = ptCalcY
                userPivotPt(2) = 0#
                ' ptAng is perpendicular to the alignment, turned left or right by 90 degrees
                ' according to the LeftToRight setting.
                If useMPs = True Then
                    ptAng = ptCalcAng + BSD_Cmath.D2R(90)
                Else
                    ptAng = ptCalcAng - BSD_Cmath.D2R(90)
                End If


                ' The equation line is centered on the equation station and spans
                ' EquationLineLength, for example 40 on each side for the default of 80.
                pt_1 = BSD_Acad_Utilities.PolarPoint(userPivotPt, ptAng, -(eqlen / 2))
                pt_2 = BSD_Acad_Utilities.PolarPoint(userPivotPt, ptAng, (eqlen / 2))

                Dim eqLine As AcadPolyline = ThisDrawing.ModelSpace.AddPolyline(New Double() {pt_1(0), pt_1(1), pt_1(2), pt_2(0), pt_2(1), pt_2(2)})
                eqLine.Layer = newLayer
                eqLine.Linetype = "Continuous"
                eqLine.SetXData(xDataType, xDataValue)

                Dim txtObj As AcadText
                Dim txtLen As Double
                ' The EQ label is numbered from 1 and sits at the first end of the line, shifted
                ' back along the alignment by gaph.
                pt = BSD_Acad_Utilities.PolarPoint(pt_1, ptCalcAng, -gaph)
                txtObj = ThisDrawing.ModelSpace.AddText("EQ " & i + 1, pt, textstyle.Height * SF)
                txtObj.Rotation = ptAng
                txtObj.Layer = newLayer
                txtObj.ObliqueAngle = BSD_Cmath.D2R(textstyle.Oblique)
                txtObj.SetXData(xDataType, xDataValue)

                pt2 = BSD_Acad_Utilities.PolarPoint(pt_2, ptCalcAng, -gaph)
                txtObj = ThisDrawing.ModelSpace.AddText("BK " & Format(eqList.Item(i).StaBehind, sFormat), pt2, textstyle.Height * SF)
                txtObj.Rotation = ptAng
                txtObj.Layer = newLayer
                txtObj.ObliqueAngle = BSD_Cmath.D2R(textstyle.Oblique)
                txtObj.SetXData(xDataType, xDataValue)
                Dim minPt(2) As Double
                Dim maxPt(2) As Double
                ' The BK label is shifted back along ptAng by the diagonal of its bounding box, so
                ' its text ends near the second end of the line instead of starting there.
                txtObj.GetBoundingBox(minPt, maxPt)
                txtLen = BSD_Cmath.Dis2D(minPt(0), minPt(1), maxPt(0), maxPt(1))
                pt2 = BSD_Acad_Utilities.PolarPoint(pt2, ptAng, -txtLen)
                txtObj.Move(txtObj.InsertionPoint, pt2)

                ' The AH label starts from the shifted BK point and moves forward along the
                ' alignment by gaph + dlen. This places it on the other side of the line from BK.
                ept = BSD_Acad_Utilities.PolarPoint(pt2, ptCalcAng, gaph + dlen)
                txtObj = ThisDrawing.ModelSpace.AddText("AH " & Format(eqList.Item(i).StaAhead, sFormat), ept, textstyle.Height * SF)
                txtObj.Rotation = ptAng
                txtObj.Layer = newLayer
                txtObj.ObliqueAngle = BSD_Cmath.D2R(textstyle.Oblique)
                txtObj.SetXData(xDataType, xDataValue)
            Next
        Catch ex2 As Exception
            ' The raw exception text is shown only while a debugger is attached. Otherwise the
            ' user sees a generic message.
            If Debugger.IsAttached Then
                MessageBox.Show(ex2.Message)
            Else
                MessageBox.Show("There was an error inserting the Equation labels.")
            End If
        Finally
            eqListObj = Nothing
            eqList = Nothing
        End Try
    End Sub
    ''' <summary>
    ''' stycolor is assigned directly as an AutoCAD color index.
    ''' </summary>
    Public Sub SetTextStyleColor(ByRef lyr As AcadLayer, ByVal stycolor As String)
        'Sets the color info for a text style.
        Dim newcolor As New AcadAcCmColor

        Try
            newcolor.ColorIndex = stycolor
        Catch e As COMException
            newcolor.ColorIndex = AcColor.acWhite
        Finally
            lyr.TrueColor = newcolor
        End Try
    End Sub


End Class
