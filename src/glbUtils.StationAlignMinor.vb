' Draws minor station tick marks and optional station labels along the current alignment, removes
' drawing entities by their extended-data tag, flattens a two-row sheet point array into a flat
' coordinate list, and writes midpoint latitude and longitude into a sheet table. The drawing and
' station routines share module state. ThisDrawing is the active document. calc_ptFromHSta and
' calc_ptFromSSta leave their result in ptCalcX, ptCalcY and ptCalcAng, and callers must read
' those fields right after each call. alignSTAs, alignSSTAs, shtAlignPts, plinepts, DwgDB and
' alignID are also shared.
Imports System.Collections.Generic
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Interop
Imports Autodesk.AutoCAD.Interop.Common
Imports Autodesk.AutoCAD.Runtime
Imports System.Text.Json

Imports Microsoft.VisualBasic.FileIO.FileSystem
Imports System.IO
Imports Autodesk.AutoCAD.DatabaseServices


Partial Public Class glbUtils


    ''' <summary>
    ''' Places a tick at every multiple of the tick spacing between the first and last station, with
    ''' an optional label at each tick. The text style, layers and station format are all set up
    ''' before the first tick is drawn.
    ''' </summary>
    Public Function StationAlignMinor(ByRef withText As Integer, ByRef SF As Double, ByRef grpid As Integer, Optional ByRef perp As Boolean = False, Optional ByRef Eqstation As Boolean = False) As Integer

        Dim ds As String
        Dim ts As AcadTextStyle
        Dim minLayer, tLayer As AcadLayer
        Dim typecode(0 To 2) As Short, Data(0 To 2) As Object
        Dim newStyle As Object, lrtb As Object

        Dim txtStyle As String, txtFont As String, txtLayer As String, ticLayer As String
        Dim txtHt As Double, minTic As Double, ticHt As Double, txtGap As Double
        Dim txtWidth, txtOblique, txtOff As Double
        Dim leftToRight As Boolean
        Dim minTalign, minText, minpt, staText As Double
        Dim stamin As Integer, minCount As Integer
        Dim mintic_pts(0 To 2) As Double
        Dim perpAngInsert, perpangMin As Object, textang As Double
        Dim Lin, txt As AcadEntity
        Dim Sta As String
        Dim newTextStyle As Object
        Dim defaultStyle As String = "STANDARD"

        Dim eqList As New EquationList
        Dim eqLists As New List(Of EquationList)

        Dim BSD_Style As BSD_TextStyle

        Try
            ' With no active drawing the function stops before any settings are read or entities
            ' are created.
            ThisDrawing = Autodesk.AutoCAD.ApplicationServices.DocumentExtension.GetAcadDocument(Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument)
        Catch ex As System.Exception
            MsgBox("No Active .dwg Open. Please Open a .dwg file.", MsgBoxStyle.Information, "Information")
            Exit Function
        End Try

        ' The equation list is built only when equation stations are wanted. Later it shifts each
        ' label's value through GetCurrentBump.
        If Eqstation = True Then
            eqList.GetEquationList(eqLists, AlignBegSta + AlignHlength)
        End If

        newStyle = ThisDrawing.GetVariable("textstyle")

        ' Each setting falls back to the given default, such as a spacing of 50.0 and a gap of
        ' 0.0.
        ticLayer = CStr(US.GetSettings("AlignmentDB", "StationAlign", "MinorTicLayer", "MINORTIC", "<DEFAULT>", "<NA>"))
        ticHt = CDbl(US.GetSettings("AlignmentDB", "StationAlign", "MinorTicHt", "0.06", "<DEFAULT>", "<NA>"))
        minTic = CDbl(US.GetSettings("AlignmentDB", "StationAlign", "MinorTicSpacing", "50.0", "<DEFAULT>", "<NA>"))
        txtGap = CDbl(US.GetSettings("AlignmentDB", "StationAlign", "minorGap", "0.0", "<DEFAULT>", "<NA>"))
        leftToRight = CBool(US.GetSettings("AlignmentDB", "StationAlign", "Horizontal", True, "<DEFAULT>", "<NA>"))

        BSD_Style = GetTextStyle(CInt(US.GetSettings("AlignmentDB", "StationAlign", "MinorTextStyle", -1, "<DEFAULT>", "<NA>")))
        txtStyle = BSD_Style.Name
        txtLayer = BSD_Style.Layer
        txtHt = CDbl(BSD_Style.Height)
        txtFont = BSD_Style.Font
        txtWidth = CDbl(BSD_Style.Width)
        txtOff = CDbl(BSD_Style.Offset)

        newTextStyle = ThisDrawing.TextStyles.Add(Trim(txtStyle))
        ' A font name with no extension gets ".shx" and is then lowercased. A bare ".ttf" name is
        ' looked up under the Windows Fonts folder, so "Arial.ttf" becomes
        ' "%windir%\Fonts\arial.ttf".
        If InStr(1, txtFont, ".", vbTextCompare) = 0 Then
            txtFont = txtFont + ".shx"
        End If
        txtFont = StrConv(txtFont, vbLowerCase)

        If txtFont.EndsWith(".ttf") = True Then
            If txtFont.Contains("\") = False Then
                txtFont = Environment.GetEnvironmentVariable("windir") + "\Fonts\" + txtFont
            End If
        End If
        ' A COM error when assigning the font stops the run before any tick is drawn.
        Try
            newTextStyle.fontFile = txtFont
            ThisDrawing.ActiveTextStyle = newTextStyle

        Catch ex As System.Runtime.InteropServices.COMException
            MsgBox(ex.Message + "! Please check Font of Text Style '" + txtStyle + "'", vbInformation, "Station Alignment Minjor")
            Exit Function
        End Try

        ThisDrawing.ActiveTextStyle = newTextStyle
        ' lrtb picks which side of the alignment the perpendicular points to and whether
        ' along-line labels are flipped. A DBNull value counts as True.
        lrtb = US.GetSettings("AlignmentDB", "StationAlign", "LeftToRight", True, "<DEFAULT>", "<NA>")
        If IsDBNull(lrtb) = True Then
            lrtb = True
        End If

        If IsDBNull(leftToRight) = True Then
            leftToRight = True
        End If

        ' Every tick and label gets this xdata: an application name (code 1001) followed by two
        ' 1000 values, the database path and the alignment id. This is the same 1001/1000 pairing
        ' that Delete2DMatRep filters on.
        typecode(0) = CShort(1001)
        Data(0) = "ALIGNDB_STAMIN022202"
        typecode(1) = CShort(1000)
        Data(1) = DwgDB
        typecode(2) = CShort(1000)
        Data(2) = alignID

        ' The "+" in the format is a literal character, and staprec sets the number of decimals.
        ' For example, 1234.5 with "##0+00.0" formats as "12+34.5".
        If staprec = 1 Then
            ds = "##0+00.0"
        ElseIf staprec = 2 Then
            ds = "##0+00.00"
        ElseIf staprec = 3 Then
            ds = "##0+00.000"
        ElseIf staprec = 4 Then
            ds = "##0+00.0000"
        ElseIf staprec = 5 Then
            ds = "##0+00.00000"
        Else
            ds = "##0+00"
        End If

        ' These unit codes put three digits after the plus, so 1234.5 formats as "1+234.5".
        If ProjUnits = 1 Or ProjUnits = 4 Then
            If staprec = 1 Then
                ds = "##0+000.0"
            ElseIf staprec = 2 Then
                ds = "##0+000.00"
            ElseIf staprec = 3 Then
                ds = "##0+000.000"
            ElseIf staprec = 4 Then
                ds = "##0+000.0000"
            ElseIf staprec = 5 Then
                ds = "##0+000.00000"
            Else
                ds = "##0+000"
            End If
        End If

        ' The first and last entries of the chosen station array bound the range to be ticked.
        If leftToRight = True Then
            minTalign = CDbl(alignSTAs(LBound(alignSTAs)))
            minText = CDbl(alignSTAs(UBound(alignSTAs)))
        Else
            minTalign = CDbl(alignSSTAs(LBound(alignSSTAs)))
            minText = CDbl(alignSSTAs(UBound(alignSSTAs)))
        End If

        ' Number of ticks is the count of spacing multiples after the start up to the end. For
        ' example, 1234 to 1500 at 50 gives 6.
        minCount = CInt(Fix(minText / minTic) - Fix(minTalign / minTic))
        ' This is the distance from the start to the next spacing multiple. For 1234 at 50, the
        ' fraction is 0.68, so the distance is 16 and the first tick falls at 1250. A start of
        ' exactly 1200 gives a full 50 instead, so the first tick lands at 1250 and never on the
        ' start itself.
        staText = ((1 - (minTalign / minTic - Fix(minTalign / minTic))) * minTic)
        minpt = minTalign + staText

        ' Adding makes sure both layers exist before entities are assigned to them; an existing
        ' layer is simply returned.
        minLayer = ThisDrawing.Layers.Add(ticLayer)
        tLayer = ThisDrawing.Layers.Add(txtLayer)

        ' The return value goes unused. Only the shared ptCalcX, ptCalcY and ptCalcAng fields set
        ' by the call feed the tick.
        For mI As Integer = 1 To minCount
            If leftToRight = True Then
                stamin = calc_ptFromHSta(minpt, 10)
            Else
                stamin = calc_ptFromSSta(minpt, 10)
            End If
            mintic_pts(0) = ptCalcX
            mintic_pts(1) = ptCalcY
            mintic_pts(2) = 0

            ' textang is perpendicular to the alignment bearing at the tick, either 90 degrees
            ' left or right.
            If lrtb = True Then
                textang = ptCalcAng + D2R(90)
            Else
                textang = ptCalcAng - D2R(90)
            End If

            ' The tick is centred on the alignment, running half the tick height to each side
            ' along the perpendicular.
            perpAngInsert = BSD_Acad_Utilities.PolarPoint(mintic_pts, textang, ticHt * 0.5)
            perpangMin = BSD_Acad_Utilities.PolarPoint(mintic_pts, textang, -ticHt * 0.5)
            Dim MinorTic = ThisDrawing.ModelSpace.AddLine(perpAngInsert, perpangMin)
            MinorTic.SetXData(typecode, Data)
            MinorTic.Layer = ticLayer
            MinorTic.Update()

            ' A label is drawn only when withText is exactly 1. With equations on, the bump is
            ' added before formatting, so the label can differ from the station used for
            ' placement.
            If withText = 1 Then
                If Eqstation = False Then
                    Sta = Format(minpt, ds)
                Else
                    Sta = Format(minpt + eqList.GetCurrentBump(minpt, eqLists), ds)
                End If


                ' The label sits txtGap*SF out along the perpendicular, and its height is also
                ' scaled by SF. Centre alignment needs TextAlignmentPoint set to this same point.
                perpAngInsert = BSD_Acad_Utilities.PolarPoint(mintic_pts, textang, txtGap * SF)

                Dim Minortext = ThisDrawing.ModelSpace.AddText(Sta, perpAngInsert, txtHt * SF)
                Minortext.SetXData(typecode, Data)
                Minortext.HorizontalAlignment = AcHorizontalAlignment.acHorizontalAlignmentCenter
                Minortext.TextAlignmentPoint = perpAngInsert

                ' Without perp, the text follows the bearing, turned 180 degrees when lrtb is
                ' False. With perp, it follows the perpendicular.
                If lrtb = False Then
                    If perp = False Then
                        Minortext.Rotation = ptCalcAng + D2R(180)
                    Else
                        Minortext.Rotation = textang
                    End If
                Else
                    If perp = False Then
                        Minortext.Rotation = ptCalcAng
                    Else
                        Minortext.Rotation = textang
                    End If
                End If
                Minortext.ObliqueAngle = D2R(BSD_Style.Oblique)
                Minortext.ScaleFactor = txtWidth
                Minortext.Layer = Trim(txtLayer)
                Minortext.Update()
            End If
            ' Stepping by the spacing keeps every tick on an exact multiple after the first.
            minpt = minpt + minTic
            Lin = Nothing
        Next


    End Function
    ''' <summary>
    ''' Selects every entity whose xdata matches the application name and the value MID in a 1000
    ''' field, then erases those that return xdata. The Finally block deletes "SS1" so the next call
    ''' can create it again.
    ''' </summary>
    Public Function Delete2DMatRep(ByRef appnm As String, ByRef MID As Integer) As Integer

        Dim acSSet As Object = ThisDrawing.SelectionSets.Add("SS1")
        Dim typecode(0 To 1) As Short, Data(0 To 1) As Object
        Dim acSSetObj As Object
        Dim code As Object
        Dim param As Object

        typecode(0) = 1001S
        Data(0) = appnm
        typecode(1) = 1000S
        Data(1) = MID
        Try
        acSSet.Select(AcSelect.acSelectionSetAll, , , typecode, Data)
        For Each acSSetObj In acSSet

            acSSetObj.GetXData(appnm, code, param)
            If VarType(code) Then
                acSSetObj.Erase()
            End If
        Next
        Finally
        ThisDrawing.SelectionSets.Item("SS1").Delete()
        End Try


    End Function

    ''' <summary>
    ''' Copies column pairs of shtAlignPts into plinepts as x0,y0,x1,y1,... and grows the array one
    ''' entry at a time. For example, three points give six entries, indexed 0 to 5. With a single
    ''' point, mx is 0 and plinepts is left unchanged. The function always returns 1.
    ''' </summary>
    Public Function ConvertArray() As Long

        Dim mx, arCx, j As Long
        mx = UBound(shtAlignPts, 2)
        j = 0
        If mx > 0 Then
            For arCx = 0 To mx

                ReDim Preserve plinepts(0 To j)
                plinepts(j) = shtAlignPts(0, arCx)

                j = j + 1

                ReDim Preserve plinepts(0 To j)
                plinepts(j) = shtAlignPts(1, arCx)

                j = j + 1
            Next
        End If
        Return 1

    End Function
    ''' <summary>
    ''' For each selected sheet row, the midpoint station is found, converted to x,y and then to
    ''' latitude and longitude, and written back into that row. For example, a row from 100 to 600
    ''' gets station 350.
    ''' </summary>
    Public Sub CalcSheetMidLL(ByRef GroupID As Object)

        Dim latitude As Double
        Dim Longitude As Double

        ' An empty group id returns before any connection is opened.
        If CStr(GroupID) = "" Then Exit Sub

        Dim ssql As Object
        Dim rs As New ADODB.Recordset
        On Error GoTo err_ret
        Dim i As Integer
        Dim db As New ADODB.Connection
        Dim pt As New Bsd_Point

        If db.State = 0 Then db.Open(DwgDB)

        Dim pt_dirDwgPath(0 To 2) As Double
        On Error GoTo err_

        ' "*" updates every row in the table whatever its alignment. Any other value must convert
        ' to a Long and is combined with the current alignId. The keyset cursor with optimistic
        ' locking lets fields be changed in place with Update.
        If CStr(GroupID) = "*" Then
            ssql = "SELECT Beg_Sta, End_Sta, MidLatitude, MidLongitude from sheet  "
        Else
            ssql = "SELECT Beg_Sta, End_Sta, MidLatitude, MidLongitude from sheet  WHERE aid = " & alignID & " AND  GroupID = " & CLng(GroupID)
        End If
        rs.Open(ssql, db, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockOptimistic)

        ' From here on, errors jump to close the recordset and then the connection.
        On Error GoTo err_close

        Do While rs.EOF = False
            Dim midsta As Double
            midsta = (rs.Fields(1).Value - rs.Fields(0).Value) / 2 + rs.Fields(0).Value

            i = calc_ptFromHSta(midsta, 10)

            pt_dirDwgPath(0) = ptCalcX
            pt_dirDwgPath(1) = ptCalcY
            pt_dirDwgPath(2) = 0

            pt_dirDwgPath(0) = ptCalcX
            pt_dirDwgPath(1) = ptCalcY
            pt_dirDwgPath(2) = 0

            pt = calc_LL(ptCalcX, ptCalcY, latitude, Longitude)

            rs.Fields(2).Value = pt.latitude
            rs.Fields(3).Value = pt.Longitude

            rs.Update()
            rs.MoveNext()
        Loop
' A normal end of the loop falls through both labels, so the recordset and then the connection are
' closed.
err_close:
        rs.Close()

err_:
        If db.State = 1 Then db.Close()
        Exit Sub
' This handler is active only while the connection is being opened, before the handler at err_
' takes over.
err_ret:
        MsgBox("Error updateing Sheet Table!", vbCritical + vbOKOnly, "Adding LL to Sheet table")
        MsgBox(Err.Description)
        Exit Sub

    End Sub

End Class
