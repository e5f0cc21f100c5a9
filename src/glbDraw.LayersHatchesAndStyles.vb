' Draws and styles AutoCAD entities through the COM interop object ThisDrawing, writing into model
' space or paper space depending on which one is active. DrawPlineCircle wraps the box between two
' corner points in a closed polyline with rounded ends, and DrawPSHatchObjectByBB builds a
' rectangle of a given width along a polyline and hatches it, tagging both entities with the same
' extended data. BuildLayer makes sure a linetype is loaded before it creates a coloured layer.
' GetLinearStyle reads one LSYMTable row through the shared globalDbs connection, opening it if
' needed and closing it afterwards. The other functions parse bearing text, optionally upper-case
' a string and flatten a text style into a pipe-delimited string.
Imports Autodesk.AutoCAD.Interop.Common
Imports ADODB
Imports System.Runtime.InteropServices

Imports Autodesk.AutoCAD.Interop
Imports Autodesk.AutoCAD.ApplicationServices

Partial Public Class glbDraw

    ''' <summary>
    ''' Returns the new polyline's entity name. minExt and maxExt are ByRef and are overwritten with
    ''' the expanded corners, so the caller's points change. lyr is also written back as "Circle"
    ''' when it was empty. cntTextLines must be nonzero because it divides the radius.
    ''' </summary>
    Function DrawPlineCircle(ByRef minExt As Object, ByRef maxExt As Object, ByRef lyr As String, ByRef xdataType As Object, ByRef xdata As Object, Optional rotate As Boolean = False, Optional cntTextLines As Integer = 1) As String

        Dim bvertPoints(2) As Double
        Dim rvertPoints(2) As Double
        Dim ll As AcadLWPolyline

        Dim vPoints(7) As Double

        Dim lylrs As Object

        Dim reRad As Double

        If lyr = "" Or IsDBNull(lyr) Then lyr = "Circle"

        lylrs = ThisDrawing.Layers.Add(lyr)

        ' The end radius is half the box height split by line count: a height of 4 with
        ' cntTextLines 2 gives 4*0.5/2 = 1.
        reRad = Math.Abs(maxExt(1) - minExt(1)) * 0.5 / cntTextLines

        ' Pushing the lower corner out at 225 degrees and the upper corner at 45 degrees grows the
        ' box by reRad on every side, making room for the arcs.
        minExt = BSD_Acad_Utilities.PolarPoint(minExt, BSD_Cmath.D2R(225), reRad)
        maxExt = BSD_Acad_Utilities.PolarPoint(maxExt, BSD_Cmath.D2R(45), reRad)

        rvertPoints(0) = minExt(0)
        rvertPoints(1) = maxExt(1)
        rvertPoints(2) = 0#

        bvertPoints(0) = maxExt(0)
        bvertPoints(1) = minExt(1)
        bvertPoints(2) = 0#

        ' The vertices go counterclockwise: lower-left, lower-right, upper-right, upper-left.
        vPoints(0) = minExt(0)             '  defPoints
        vPoints(1) = minExt(1)
        vPoints(2) = bvertPoints(0)
        vPoints(3) = bvertPoints(1)
        vPoints(4) = maxExt(0)
        vPoints(5) = maxExt(1)
        vPoints(6) = rvertPoints(0)
        vPoints(7) = rvertPoints(1)

        If ThisDrawing.ActiveSpace = AcActiveSpace.acModelSpace Then
            ll = ThisDrawing.ModelSpace.AddLightWeightPolyline(vPoints)
        Else
            ll = ThisDrawing.PaperSpace.AddLightWeightPolyline(vPoints)
        End If

        ll.Layer = Trim(lyr)
        ll.Closed = True
        ' A bulge of 1 turns a segment into a half circle. Vertex 1 starts the right edge and
        ' vertex 3 starts the left edge, so both vertical sides become outward arcs while the top
        ' and bottom stay straight.
        ll.SetBulge(1, 1.0#)
        ll.SetBulge(3, 1.0#)

        ll.SetXData(xdataType, xdata)
        ll.Update()
        lylrs = Nothing

        DrawPlineCircle = ll.EntityName
        Exit Function

    End Function

    ''' <summary>
    ''' Upper-cases the text only when tog is True; otherwise it returns the text unchanged.
    ''' </summary>
    Function UpperOpt(ByVal txtstr As String, ByRef tog As Boolean) As String

        If tog = True Then
            txtstr = UCase(txtstr)
        End If
        UpperOpt = txtstr

    End Function

    ''' <summary>
    ''' Returns 1 when the layer was created and given its colour and linetype. It returns 0 when
    ''' the name is blank, when no drawing is active, or when any step throws.
    ''' </summary>
    Function BuildLayer(ByRef lyrname As String, ByRef lyrLtype As String, ByRef lyrColor As Integer) As Integer
        Dim aLayer As AcadLayer
        Dim colorX As AcadAcCmColor
        colorX = New AcadAcCmColor
        Dim i As Integer
        BuildLayer = 0
        Try
            ' The name match ignores case. When the linetype is already present, the jump skips
            ' the Load call, which would otherwise fail on a duplicate name.
            For i = 0 To ThisDrawing.Linetypes.Count - 1
                If UCase(lyrLtype) = UCase(ThisDrawing.Linetypes.Item(i).Name) Then
                    GoTo skip
                End If
            Next i
            Try
                ' ThisDrawing is refreshed from the active document only on the load path. If that
                ' fails, the user is told and the function leaves with 0.
                ThisDrawing = DocumentExtension.GetAcadDocument(Core.Application.DocumentManager.MdiActiveDocument)
            Catch ex As Exception
                MsgBox("No Active .dwg Open. Please Open a .dwg file.", MsgBoxStyle.Information, "Information")
                GoTo exit_routine
            End Try
            ThisDrawing.Linetypes.Load(lyrLtype, "acad.lin")
skip:
            ' The name test comes after the linetype load, so a blank name still loads the
            ' linetype even though no layer is made.
            If lyrname = "" Then GoTo Exit_Routine
            If IsDBNull(lyrname) Then GoTo Exit_Routine
            aLayer = ThisDrawing.Layers.Add(Trim(lyrname))

            Try
                ' An index the colour object rejects raises a COMException and falls back to 7.
                ' Finally then assigns the colour either way.
                colorX.ColorIndex = lyrColor
            Catch exCOM As COMException
                colorX.ColorIndex = 7
            Finally
                aLayer.TrueColor = colorX
            End Try

            aLayer.Linetype = lyrLtype
            aLayer = Nothing
            BuildLayer = 1
        Catch ex As Exception
            BuildLayer = 0
        End Try

Exit_Routine:

    End Function

    ''' <summary>
    ''' Returns 1 on success and 0 on failure. On success it clears the caller's plobj reference,
    ''' because that argument is ByRef.
    ''' </summary>
    Function DrawPSHatchObjectByBB(ByRef plobj As AcadEntity,
                                   ByRef patternname As String,
                                   ByRef hsf As Double,
                                   ByRef band As String, ByRef i As Integer, ByRef ErasePL As Boolean, ByRef AngleOfHatch As Double, ByRef wdth As Double, Optional ByRef EraseBoundry As Boolean = False) As Integer

        Dim vobj As AcadLWPolyline
        Dim hachvals As AcadHatch

        Dim ll As AcadLWPolyline

        Dim firstPoint(2) As Double
        Dim lastPoint(2) As Double

        Dim xdata As Object
        Dim xdataType As Object
        Dim objOuterLoop(0) As AcadEntity


        ' Angle brackets are stripped from the pattern name, so "<SOLID>" becomes "SOLID".
        patternname = Replace(patternname, "<", "")
        patternname = Replace(patternname, ">", "")

        If ThisDrawing.ActiveSpace = AcActiveSpace.acModelSpace Then
            ' The hatch is created first, so that badLine can delete it whatever step fails later.
            hachvals = ThisDrawing.ModelSpace.AddHatch(0, patternname, True)
        Else
            hachvals = ThisDrawing.PaperSpace.AddHatch(0, patternname, True)
        End If

        vobj = plobj
        ' From here a failing step below jumps to badLine, so the function returns 0.
        On Error GoTo badLine    '   Pline may not start from world 0,0 but must be 2nd pt layout prob
        ' The first two vertices give the rectangle its direction, whatever the polyline does
        ' afterwards.
        xdata = vobj.Coordinate(0)
        xdataType = vobj.Coordinate(1)


        firstPoint(0) = xdata(0)
        firstPoint(1) = xdata(1)
        firstPoint(2) = 0.0#
        ' get last point
        lastPoint(0) = xdataType(0)
        lastPoint(1) = xdataType(1)
        lastPoint(2) = 0.0#

        Dim vertPoints(9) As Double
        Dim angle As Double
        angle = 0.000001
        angle = BSD_Acad_Utilities.AngleFromXAxis(firstPoint, lastPoint)

        ' The function returns 0 and draws no boundary when AngleFromXAxis returns exactly
        ' this value.
        If angle = 0.000001 Then GoTo badLine
        Dim pt1 As Object
        Dim pt2 As Object
        Dim pt3 As Object
        Dim pt4 As Object

        ' The rectangle starts half the width to the right of the first vertex, using pi/2 to turn
        ' the direction. It then runs the polyline's total Length straight along the first
        ' segment, steps across the full width, and comes back. A bent polyline is therefore
        ' covered by one straight band.
        pt1 = BSD_Acad_Utilities.PolarPoint(firstPoint, angle - 1.57079633, (wdth / 2))

        pt2 = BSD_Acad_Utilities.PolarPoint(pt1, angle, vobj.Length)
        pt3 = BSD_Acad_Utilities.PolarPoint(pt2, (angle + 1.57079633), wdth)
        pt4 = BSD_Acad_Utilities.PolarPoint(pt3, (angle + 3.14159266), vobj.Length)

        vertPoints(0) = pt1(0)
        vertPoints(1) = pt1(1)
        vertPoints(2) = pt2(0)
        vertPoints(3) = pt2(1)
        vertPoints(4) = pt3(0)
        vertPoints(5) = pt3(1)
        vertPoints(6) = pt4(0)
        vertPoints(7) = pt4(1)
        ' Repeating pt1 gives five vertices, so the outline ends where it starts.
        vertPoints(8) = pt1(0)
        vertPoints(9) = pt1(1)


        If ThisDrawing.ActiveSpace = AcActiveSpace.acModelSpace Then

            ll = ThisDrawing.ModelSpace.AddLightWeightPolyline(vertPoints)
        Else
            ll = ThisDrawing.PaperSpace.AddLightWeightPolyline(vertPoints)
        End If
        Dim skipPoint As Boolean = US.GetSettings("AlignmentDB", "SheetExtract", "Direction", True, "<DEFAULT>", "<NA>")

        objOuterLoop(0) = ll
        ThisDrawing.Layers.Add(vobj.Layer & "_HatchBoundry")
        hachvals.Layer = vobj.Layer
        hachvals.PatternScale = hsf
        hachvals.PatternAngle = AngleOfHatch * BSD_Cmath.D2R(1) 'hatchpatternangle 1/16/08
        ' The outer loop must be appended before Evaluate can compute the hatch fill.
        hachvals.AppendOuterLoop(objOuterLoop)
        hachvals.Evaluate()
        hachvals.Update()

        ' Group code 1001 holds the application name (band), followed by three 1000 string
        ' entries. The same list goes onto both the boundary and the hatch, so either one can be
        ' traced back to the same band and index.
        Dim xdataCodes As Short() = {1001, 1000, 1000, 1000}
        Dim xdataValues As Object() = {band, DwgDB, alignID, i}

        ll.Layer = vobj.Layer

        ll.SetXData(xdataCodes, xdataValues)
        hachvals.SetXData(xdataCodes, xdataValues)

        ' The boundary and the source polyline are deleted only after the hatch has been evaluated
        ' from them.
        If EraseBoundry = True Then ll.Delete()
        If ErasePL = True Then plobj.Delete()


        DrawPSHatchObjectByBB = 1
        ReDim vertPoints(0)
        pt1 = Nothing
        pt2 = Nothing
        pt3 = Nothing
        pt4 = Nothing
        plobj = Nothing

        vobj = Nothing
        Exit Function

badLine:
        hachvals.Delete()
        DrawPSHatchObjectByBB = 0
    End Function

    ''' <summary>
    ''' Returns the style for SymID with a default for each column that is null. When Name itself is
    ''' null, only the name and layer are set. If the query fails or matches no row, the Catch runs
    ''' and the function returns BSD_LinearStyle's default value.
    ''' </summary>
    Public Function GetLinearStyle(ByRef SymID As Integer) As BSD_LinearStyle
        Dim SQLStmt As String
        Dim rs As New Recordset
        Dim newStyle As New BSD_LinearStyle
        Dim X0 As String
        Dim X1 As String
        Dim X2 As String
        Dim X3 As String
        Dim X4 As String
        Dim X5 As String
        Dim X5a As String
        Dim X6 As String
        Dim X6a As String
        Dim X7 As String

        Try
            ' SymID is an Integer, so joining it into the statement yields a plain numeric filter.
            SQLStmt = "select * from [LSYMTable] WHERE [LSYMID] = " & SymID

            If globalDbs.State = ADODB.ObjectStateEnum.adStateClosed Then
                globalDbs.Open(DwgDB)
            End If
            rs.Open(Source:=SQLStmt, ActiveConnection:=globalDbs,
                             CursorType:=ADODB.CursorTypeEnum.adOpenKeyset, LockType:=ADODB.LockTypeEnum.adLockOptimistic)

            If IsDBNull(rs.Fields("Name").Value) Then
                newStyle.name = "ALIGNDB"
                newStyle.layer = "0"
            Else
                newStyle.name = rs.Fields("Name").Value
                If IsDBNull(rs.Fields("Layer").Value) Then
                    newStyle.layer = "0"
                Else
                    newStyle.layer = rs.Fields("Layer").Value
                End If
                If IsDBNull(rs.Fields("Color").Value) Then
                    newStyle.Color = CDbl("0")
                Else
                    newStyle.Color = rs.Fields("Color").Value
                End If
                If IsDBNull(rs.Fields("Width").Value) Then
                    newStyle.Width = CDbl("0.80")
                Else
                    newStyle.Width = rs.Fields("Width").Value
                End If

                If IsDBNull(rs.Fields("HatchScale").Value) Then
                    newStyle.Hscale = CDbl("1")
                Else
                    newStyle.Hscale = rs.Fields("HatchScale").Value
                End If
                ' This field is tested for DBNull and also compared with a literal marker text.
                If IsDBNull(rs.Fields("HatchPattern").Value) OrElse rs.Fields("HatchPattern").Value = "[EditValue is null]" Then
                    newStyle.HPattern = "SOLID"
                Else
                    newStyle.HPattern = rs.Fields("HatchPattern").Value
                End If

                If IsDBNull(rs.Fields("MinLength").Value) Then
                    newStyle.MinLength = CDbl("0.01")
                Else
                    newStyle.MinLength = rs.Fields("MinLength").Value
                End If
                If IsDBNull(rs.Fields("Linetype").Value) Then
                    newStyle.LineType = "Continuous"
                Else
                    newStyle.LineType = rs.Fields("Linetype").Value
                End If

                If IsDBNull(rs.Fields("HatchAngle").Value) Then
                    newStyle.HatchAngle = CDbl("0")
                Else
                    newStyle.HatchAngle = rs.Fields("Hatchangle").Value
                End If
                If IsDBNull(rs.Fields("EraseBoundry").Value) Then
                    newStyle.EraseBoundry = CBool("0")
                Else
                    newStyle.EraseBoundry = rs.Fields("EraseBoundry").Value
                End If
            End If
            rs.Close()

            ' The connection is closed even when it was already open before this call, so callers
            ' must not rely on it staying open.
            If globalDbs.State = ADODB.ObjectStateEnum.adStateOpen Then
                globalDbs.Close()
            End If

            Return newStyle
        Catch ex As Exception
            If rs.State = ADODB.ObjectStateEnum.adStateOpen Then
                rs.Close()
            End If
            If globalDbs.State = ADODB.ObjectStateEnum.adStateOpen Then
                globalDbs.Close()
            End If
        End Try
    End Function

    ''' <summary>
    ''' Converts degree, minute and second text to decimal degrees with four decimals. With text
    ''' compare, "d" also matches "D". Text with no "d" gives "00.0000", and a parse error returns
    ''' an empty result.
    ''' </summary>
    Function FormatSurveyAngletoDDmmss(ByVal strBearing As String, ByVal DropSS As Boolean) As String

        Dim i As Decimal
        Dim cntr As Long
        Dim k As Decimal
        Dim l As Decimal
        Dim BearingNumberRemaining As String
        On Error GoTo exit_routine

        cntr = InStr(1, strBearing, "d", 1)
        If cntr > 0 Then
            ' Two characters before the "d" are dropped. For 45%%d30'36" the "d" is at position 5,
            ' so Left takes "45". The minutes 30 become 0.5 and the seconds 36 become 0.01, giving
            ' "45.5100".
            i = Trim(Left(strBearing, cntr - 3))
            BearingNumberRemaining = Right(strBearing, Len(strBearing) - cntr)

            cntr = InStr(1, BearingNumberRemaining, "'", 1)
            k = Left(BearingNumberRemaining, cntr - 1)
            k = k / 60
            BearingNumberRemaining = Right(BearingNumberRemaining, Len(BearingNumberRemaining) - cntr)

            cntr = InStr(1, BearingNumberRemaining, Chr(34), 1)
            l = Left(BearingNumberRemaining, cntr - 1)
            l = l / 3600

        End If

        FormatSurveyAngletoDDmmss = Format((i + k + l), "00.0000")

exit_routine:

    End Function

    ''' <summary>
    ''' Joins eleven style fields with "|" in a fixed order, so callers that split the string read
    ''' each field by its position.
    ''' </summary>
    Function findTextStyle(ByRef SymID As Integer) As String
        Dim newStyle As New BSD_TextStyle

        newStyle = GetTextStyle(SymID)
        findTextStyle = newStyle.Name & "|" & newStyle.Layer & "|" & newStyle.Color & "|" & newStyle.Width & "|" & newStyle.Angle & "|" & newStyle.Height & "|" & newStyle.Font & "|" & newStyle.Just & "|" & newStyle.Offset & "|" & newStyle.Chars & "|" & newStyle.Style
        findTextStyle = findTextStyle

    End Function

End Class
