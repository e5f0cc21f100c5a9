' Draws one sheet's graph band into paper space and returns the elevation at which its grid
' starts. The band has a frame and end verticals, optional top and bottom lines, and an optional
' rotated title. It also has start and end station labels, horizontal elevation lines with minor
' subdivisions and axis labels, and vertical station lines every station interval with optional
' labels and half-interval lines. Settings come from column 0 of GVLst, from user settings, and
' from the shared sheet state in Skyline_Globals: shtStas, shtProfPts and glbShtMinEl. Every
' entity gets the same four-item xdata tagged with band index i. The grid start point is written
' back to shtProfStPt, and the drawing's text style is restored at the end.
Option Strict Off
Option Explicit On

Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Interop
Imports Autodesk.AutoCAD.Interop.Common


Partial Public Class glbDraw
  Inherits Object

  ''' <summary>
  ''' Vertical distances (BandY, bandht, text heights) are multiplied by sf, but dist and the
  ''' station interval are used unscaled along the band. Column i of shtStas supplies the sheet's
  ''' start and end stations. YAxis must be exactly "Left", "Right" or "Both" for elevation labels
  ''' to appear.
  ''' </summary>
  Function DrawGVGrid(ByVal X As Double, ByVal Y As Double, ByVal dist As Double, ByVal i As Long,
  ByVal sf As Double, ByVal GVLst As Object, ByVal BandY As Double, ByVal bandht As Double,
  ByVal YAxis As String, ByVal Datm As Double, Optional ByVal inverty As Boolean = False, Optional ByVal LineAbove As Boolean = False,
         Optional ByVal linebelow As Boolean = False,
         Optional ByVal titlelayer As String = "GV_Title", Optional ByVal Showtitle As Boolean = False,
         Optional ByVal titletxtht As String = "0.15",
  Optional ByVal titletext As String = ".") As Double
    Dim pt1(2) As Double
    Dim Lid As Object
    Dim n As Object
    Dim sid As Object
    Dim Rid As Object
    Dim Rid2 As Object
    Dim stid As Object
    Dim PtEndC As Object
    Dim PntBC As Object = Nothing
    Dim PntTC As Object = Nothing
    Dim ptsid As Object
    Dim ptstid As Object
    Dim PtStartTC As Object
    Dim p1s As Object
    Dim p1n As Object
    Dim ptL As Object
    Dim ptR As Object
    Dim LineOb As Object
    Dim LineOb2 As Object
    Dim l1sid As Object
    Dim l2sid As Object
    Dim l1stid As Object
    Dim txt1 As AcadText
    Dim txtgv8 As Object
    Dim txt1st As String
    Dim txt1sid As String
    Dim txt2sid As String
    Dim txt1stid As String
    Dim DrizPrec As String
    Dim StartStaFmt As String
    Dim txt1id As AcadTextStyle
    Dim OrigTextStyle As Object
    Dim fontsl As String
    Dim XStStArB As Double
    Dim XEndStArB As Double
    Dim GVTitle As Double
    Dim nl As Double
    Dim CurSta As Double
    Dim MinStaAdj As Long
    Dim j As Long
    Dim ended As Long
    Dim ns As Long
    Dim m As Long
    Dim GrTitArBs As Long
    Dim baseElev As Double
    Dim GVtyphi As String
    Dim TxtHt As Double
    Dim delMinEl As Double
    Dim el As Double
    Dim MinStaInt As Double
    Dim slp As Double
    Dim offrec As Double
    Dim ReBarCompTransp As Boolean
    Dim GrTiScale As Double
    Dim Txt2 As String
    Dim usertxt1 As String
    Dim usertxt2 As String
    Dim vertorig As Double
    Dim SubInt As Double
    Dim nRemain As Long
    Dim ScVFact As Double
    Dim user1 As Object
    Dim user2 As Object
    Dim NewMinEl As Double
    Dim eltol As Double
    Dim xDataType(3) As Short
    Dim xDataValue(3) As Object

    ' Every AddText and AddLine below goes into the paper space of this COM document, so it must
    ' be bound to the active document before anything is drawn.
    Skyline_Globals.ThisDrawing = Autodesk.AutoCAD.ApplicationServices.DocumentExtension.GetAcadDocument(Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument)

    ' Group code 1001 carries the registered application name, and the 1000 codes carry strings.
    ' Band index i is stored last so every entity of this band can be found again by its index.
    xDataType(0) = 1001 : xDataValue(0) = "AD_SHT032404USERBAND"
    xDataType(1) = 1000 : xDataValue(1) = Skyline_Globals.DwgDB
    xDataType(2) = 1000 : xDataValue(2) = Skyline_Globals.alignID
    xDataType(3) = 1000 : xDataValue(3) = i
    ' ShowStaPort decides which band end holds the start station, and which way the station lines
    ' march. ShowStationsAbove puts station labels over the band instead of under it.
    Dim ShowStaPort As Boolean = Skyline_Globals.US.GetSettings("AlignmentDB", "SheetExtract", "Direction", True)
    Dim ShowStationsAbove As Boolean = Skyline_Globals.US.GetSettings("AlignmentDB", "GraphExtract", "ShowStationsAbove", False)

    ' Saved here because activating GVTEXT below changes the current style; it is put back just
    ' before returning.
    OrigTextStyle = Skyline_Globals.ThisDrawing.GetVariable("textstyle")

    ' Only column 0 of GVLst is read. Its rows, by how they are used here: 17 font, 23 frame
    ' layer, 24 minor-line layer, 18 text layer, 14 scale divisor, 16 minor subdivisions per step,
    ' 13 text height, 19 station label height, 20 label angle, 21 elevation step, 22 station
    ' interval, 25 label switch, 8 fallback minimum elevation.
    fontsl = GVLst(17, 0)

    txt1sid = GVLst(23, 0)
    txt2sid = GVLst(24, 0)
    txt1stid = GVLst(18, 0)

    baseElev = GVLst(14, 0)

    GVtyphi = Skyline_Globals.US.GetSettings("AlignmentDB", "SheetExtract", "MLPrefix", "SHT. ")

    GrTitArBs = GVLst(16, 0)

    TxtHt = GVLst(13, 0)

    delMinEl = GVLst(19, 0)

    ' A database null angle becomes 0, which later selects centred, unrotated station labels.
    If IsDBNull(GVLst(20, 0)) Then el = 0 Else el = GVLst(20, 0)

    slp = GVLst(21, 0)

    offrec = GVLst(22, 0)

    ReBarCompTransp = True
    Txt2 = GVLst(14, 0)

    usertxt1 = Skyline_Globals.GroupScale

    Dim CBML As Boolean = Skyline_Globals.US.GetSettings("AlignmentDB", "SheetExtract", "CBMLProfile", True)
    If IsDBNull(el) Then el = 0
    If IsDBNull(CBML) Then CBML = True
    ' With a label angle over 45 degrees, the station label offset direction turns by 135 degrees.
    ' For labels below the band this gives 135 - 90 = 45 degrees instead of straight down.
    If el > 45 Then
      ScVFact = 135
    Else
      ScVFact = 0
    End If

    ' GrTiScale converts elevation units to drawing height. With GroupScale 40 and row 14 equal to
    ' 20 it is 2. A divisor of zero or less leaves it at its default 0, and the next line turns
    ' any non-positive result into 1.
    If Txt2 > 0 Then
      GrTiScale = usertxt1 / Txt2
    End If
    If GrTiScale <= 0 Then GrTiScale = 1

    ' eltol is the first profile value minus the sheet minimum elevation, rounded down to hundreds
    ' when the divisor is 1000 or more, and to tens between 5 and 60. For example 523.4 -
    ' Int(48.76)*10 = 523.4 - 480 = 43.4. Int floors toward negative infinity, so negative
    ' minimums round away from zero.
    If Txt2 >= 1000 Then
      eltol = Skyline_Globals.shtProfPts(1, 0) - Int(Skyline_Globals.glbShtMinEl * 0.01) * 100
    ElseIf Txt2 > 5 And Txt2 < 60 Then
      eltol = Skyline_Globals.shtProfPts(1, 0) - Int(Skyline_Globals.glbShtMinEl * 0.1) * 10
    Else
      eltol = Skyline_Globals.shtProfPts(1, 0) - Skyline_Globals.glbShtMinEl

    End If

    ' A font with no extension is taken as a compiled shape font: "romans" becomes "romans.shx".
    ' The name is lowercased. A bare TrueType name like "Arial.TTF" is turned into the Fonts
    ' folder under %windir%, giving %windir%\Fonts\arial.ttf.
    txt1id = Skyline_Globals.ThisDrawing.TextStyles.Add("GVTEXT")
    If InStr(1, fontsl, ".", CompareMethod.Text) = 0 Then fontsl = fontsl & ".shx"
    fontsl = StrConv(fontsl, VbStrConv.Lowercase)
    If fontsl.EndsWith(".ttf") Then
      If Not fontsl.Contains("\") Then fontsl = System.Environment.GetEnvironmentVariable("windir") & "\Fonts\" & fontsl
    End If
    ' From here to the end of the function any failing statement is skipped instead of raising.
    ' The Err check after the style is activated reports a failure of either the font assignment
    ' or the activation.
    On Error Resume Next
    txt1id.fontFile = fontsl

    Skyline_Globals.ThisDrawing.ActiveTextStyle = txt1id
    If Err.Number <> 0 Then
      MsgBox("Error With Font: " & fontsl, MsgBoxStyle.Critical, "Error")
    End If
    MinStaInt = baseElev

    If Skyline_Globals.OffPrec = 1 Then
      DrizPrec = "####0.0'"
    ElseIf Skyline_Globals.OffPrec = 2 Then
      DrizPrec = "####0.00'"
    ElseIf Skyline_Globals.OffPrec = 3 Then
      DrizPrec = "####0.000'"
    ElseIf Skyline_Globals.OffPrec = 4 Then
      DrizPrec = "####0.0000'"
    ElseIf Skyline_Globals.OffPrec = 5 Then
      DrizPrec = "####0.00000'"
    Else
      DrizPrec = "####0'"
    End If

    ' In VB Format the plus sign is a literal, so with "##0+00.0" station 1234.5 prints "12+34.5".
    ' The metric branch below uses three digits after the plus, printing "1+234.5". It also
    ' recomputes eltol, rounding to tens unless the divisor is 1000 or more.
    If Skyline_Globals.staprec = 1 Then
      StartStaFmt = "##0+00.0"
    ElseIf Skyline_Globals.staprec = 2 Then
      StartStaFmt = "##0+00.00"
    ElseIf Skyline_Globals.staprec = 3 Then
      StartStaFmt = "##0+00.000"
    ElseIf Skyline_Globals.staprec = 4 Then
      StartStaFmt = "##0+00.0000"
    ElseIf Skyline_Globals.staprec = 5 Then
      StartStaFmt = "##0+00.00000"
    Else
      StartStaFmt = "##0+00"
    End If

    If Skyline_Globals.ProjUnits = 1 Or Skyline_Globals.ProjUnits = 4 Then
      If Skyline_Globals.staprec = 1 Then
        StartStaFmt = "##0+000.0"
      ElseIf Skyline_Globals.staprec = 2 Then
        StartStaFmt = "##0+000.00"
      ElseIf Skyline_Globals.staprec = 3 Then
        StartStaFmt = "##0+000.000"
      ElseIf Skyline_Globals.staprec = 4 Then
        StartStaFmt = "##0+000.0000"
      ElseIf Skyline_Globals.staprec = 5 Then
        StartStaFmt = "##0+000.00000"
      Else
        StartStaFmt = "##0+000"
      End If
      If Txt2 >= 1000 Then
        eltol = Skyline_Globals.shtProfPts(1, 0) - Int(Skyline_Globals.glbShtMinEl * 0.01) * 100
      Else
        eltol = Skyline_Globals.shtProfPts(1, 0) - Int(Skyline_Globals.glbShtMinEl * 0.1) * 10

      End If
    End If

    pt1(0) = X
    pt1(1) = Y
    pt1(2) = 0

    ' The title is centred at mid-band height. It is shifted right of the origin by one and a half
    ' title heights plus the border's BdrDrwXD, all scaled by sf, and rotated 90 degrees.
    ' titletxtht is a string converted with CDbl, and a title of "." or "" gets a placeholder
    ' text.
    If Showtitle = True Then
      If titletext = "." Or titletext = "" Then titletext = "?? No Title ????"

      Lid = TORRAVIO_Acad_Utilities.PolarPoint(pt1, TORRAVIO_Cmath.D2R(90), (BandY + bandht * 0.5) * sf)
      Lid = TORRAVIO_Acad_Utilities.PolarPoint(Lid, TORRAVIO_Cmath.D2R(0), (CDbl(titletxtht) * 1.5 + Skyline_Globals.ActiveBorder.BdrDrwXD) * sf)
      Dim TitleTxtObj As AcadText = Skyline_Globals.ThisDrawing.PaperSpace.AddText(titletext, Lid, (CDbl(titletxtht)) * sf)
      ' Layers.Add makes sure the title layer exists before the Layer property is set.
      Skyline_Globals.ThisDrawing.Layers.Add(titlelayer)
      TitleTxtObj.SetXData(xDataType, xDataValue)
      TitleTxtObj.Layer = titlelayer
      TitleTxtObj.Rotation = TORRAVIO_Cmath.D2R(90)
      TitleTxtObj.Alignment = AcAlignment.acAlignmentCenter
      TitleTxtObj.TextAlignmentPoint = Lid

    End If

    ' The band is centred on half the border drawing length plus BdrDrwXD (scaled), then backed
    ' off by half its length. With BdrDrwL 10, BdrDrwXD 1, sf 1 and dist 8 it runs from X+2 to
    ' X+10. n is its bottom-left corner and sid its top-left. stid is mid-height, pulled half a
    ' text height left. Rid and Rid2 are the right-hand corners.
    Lid = TORRAVIO_Acad_Utilities.PolarPoint(pt1, 0, (Skyline_Globals.ActiveBorder.BdrDrwL * 0.5 + Skyline_Globals.ActiveBorder.BdrDrwXD) * sf)
    Lid = TORRAVIO_Acad_Utilities.PolarPoint(Lid, TORRAVIO_Cmath.D2R(180), dist * 0.5)

    n = TORRAVIO_Acad_Utilities.PolarPoint(Lid, TORRAVIO_Cmath.D2R(90), BandY * sf)

    stid = TORRAVIO_Acad_Utilities.PolarPoint(Lid, TORRAVIO_Cmath.D2R(90), (BandY + bandht * 0.5) * sf)
    stid = TORRAVIO_Acad_Utilities.PolarPoint(stid, TORRAVIO_Cmath.D2R(180), TxtHt * sf * 0.5)

    sid = TORRAVIO_Acad_Utilities.PolarPoint(Lid, TORRAVIO_Cmath.D2R(90), (BandY + bandht) * sf)

    Rid = TORRAVIO_Acad_Utilities.PolarPoint(n, 0.0, dist)
    ' The end label sits 1.75 text heights beyond the right end, measured from stid, so it mirrors
    ' the start label on the other side.
    PtEndC = TORRAVIO_Acad_Utilities.PolarPoint(stid, 0.0, dist + TxtHt * 1.75 * sf)
    Rid2 = TORRAVIO_Acad_Utilities.PolarPoint(sid, 0.0, dist)
    ' Creating the three layers up front lets the Layer assignments below succeed. The names are
    ' trimmed both here and at each use so they match.
    l1sid = Skyline_Globals.ThisDrawing.Layers.Add(Trim(txt1sid))
    l2sid = Skyline_Globals.ThisDrawing.Layers.Add(Trim(txt2sid))
    l1stid = Skyline_Globals.ThisDrawing.Layers.Add(Trim(txt1stid))

    ' These two lines are the band's left and right ends, drawn on the frame layer.
    LineOb = Skyline_Globals.ThisDrawing.PaperSpace.AddLine(n, sid)
    LineOb.layer = Trim(txt1sid)
    LineOb.SetXData(xDataType, xDataValue)

    LineOb2 = Skyline_Globals.ThisDrawing.PaperSpace.AddLine(Rid, Rid2)
    LineOb2.layer = Trim(txt1sid)
    LineOb2.SetXData(xDataType, xDataValue)

    If LineAbove = True Then ' draws line at top
      Dim line221 As AcadLine = Skyline_Globals.ThisDrawing.PaperSpace.AddLine(sid, Rid2)
      line221.Layer = Trim(txt1sid)
      line221.SetXData(xDataType, xDataValue)
    End If

    If linebelow = True Then ' draws line at bottom
      Dim line222 As AcadLine = Skyline_Globals.ThisDrawing.PaperSpace.AddLine(n, Rid)
      line222.Layer = Trim(txt1sid)
      line222.SetXData(xDataType, xDataValue)
    End If


    ' When the direction setting is off, station lines march leftward (180 degrees) from the right
    ' end. The left label then shows the end station and the right label the start station. When
    ' it is on, both are swapped. Both labels carry the GVtyphi prefix and are drawn only when
    ' CBML is set.
    If ShowStaPort = False Then
      vertorig = TORRAVIO_Cmath.D2R(180)
      txt1st = GVtyphi & Format(Skyline_Globals.shtStas(1, i), StartStaFmt)
    Else
      vertorig = 0
      txt1st = GVtyphi & Format(Skyline_Globals.shtStas(0, i), StartStaFmt)
    End If
    l1sid = Nothing

    If CBML Then
      txt1 = Skyline_Globals.ThisDrawing.PaperSpace.AddText(txt1st, stid, TxtHt * sf)
      txt1.HorizontalAlignment = AcHorizontalAlignment.acHorizontalAlignmentCenter
      txt1.TextAlignmentPoint = stid
      txt1.Rotation = TORRAVIO_Cmath.D2R(90)
      txt1.Layer = Trim(txt1stid)
      txt1.SetXData(xDataType, xDataValue)
    End If

    If ShowStaPort = False Then
      txt1st = GVtyphi & Format(Skyline_Globals.shtStas(0, i), StartStaFmt)
    Else
      txt1st = GVtyphi & Format(Skyline_Globals.shtStas(1, i), StartStaFmt)
    End If

    If CBML Then
      txtgv8 = Skyline_Globals.ThisDrawing.PaperSpace.AddText(txt1st, PtEndC, TxtHt * sf)
      txtgv8.HorizontalAlignment = AcHorizontalAlignment.acHorizontalAlignmentCenter
      txtgv8.TextAlignmentPoint = PtEndC
      txtgv8.Rotation = TORRAVIO_Cmath.D2R(90)
      txtgv8.layer = Trim(txt1stid)
      txtgv8.SetXData(xDataType, xDataValue)

    End If

    ' Vertical station labels use whole stations only, so 1250 prints "12+50", or "1+250" in
    ' metric.
    StartStaFmt = "##0+00"

    If Skyline_Globals.ProjUnits = 1 Or Skyline_Globals.ProjUnits = 4 Then
      StartStaFmt = "##0+000"
    End If
    ' ended counts whole station intervals in the sheet, truncated. A start of 1000, an end of
    ' 1475 and an interval of 100 give Fix(4.75) = 4.
    XStStArB = Skyline_Globals.shtStas(0, i)
    XEndStArB = Skyline_Globals.shtStas(1, i)
    Dim stalen As Double = (XEndStArB - XStStArB)
    ended = CLng(Fix(stalen / offrec))
    ' MinStaAdj is the number of whole elevation steps of height slp*GrTiScale that fit in the
    ' band. For example bandht 4, sf 1, slp 0.5 and GrTiScale 2 give Fix(4/1) = 4.
    GVTitle = bandht * sf
    MinStaAdj = CLng(Fix(GVTitle / (slp * GrTiScale)))

    ' A zero offset just copies the bottom corners. With inverty the grid starts at the top
    ' corners instead and its full steps go downward (270 degrees).
    p1s = TORRAVIO_Acad_Utilities.PolarPoint(n, TORRAVIO_Cmath.D2R(90), 0.0)
    p1n = TORRAVIO_Acad_Utilities.PolarPoint(Rid, TORRAVIO_Cmath.D2R(90), 0.0)

    If inverty = True Then
      p1s = TORRAVIO_Acad_Utilities.PolarPoint(n, TORRAVIO_Cmath.D2R(90), GVTitle)
      p1n = TORRAVIO_Acad_Utilities.PolarPoint(Rid, TORRAVIO_Cmath.D2R(90), GVTitle)
    End If

    ' Records the grid start so the remainder loop below can stop at the band's top.
    Skyline_Globals.shtProfStPt(0) = p1s(0)
    Skyline_Globals.shtProfStPt(1) = p1s(1)
    Skyline_Globals.shtProfStPt(2) = 0

    ' minel is the band height in elevation units, rounded to tens, minus eltol. Math.Round rounds
    ' halves to even. NewMinEl then centres the grid around the rounded sheet minimum, to tens.
    ' Example: glbShtMinEl 487.6 and minel -23 give Round((488 + 11.5)*0.1)*10 = 500. That is
    ' above 487.6, so it is floored to 480 and the grid never starts above the sheet minimum. A
    ' divisor of 5 or less takes row 8 instead. ElevTxt captures this value before the loops raise
    ' NewMinEl, so the return is the bottom label.
    Dim minel As Integer = CInt(Math.Round(Fix(GVTitle / GrTiScale) * 0.1) * 10 - eltol)

    NewMinEl = Math.Round((Math.Round(Skyline_Globals.glbShtMinEl) - minel * 0.5) * 0.1) * 10
    If NewMinEl > Skyline_Globals.glbShtMinEl Then NewMinEl = Math.Floor(Skyline_Globals.glbShtMinEl * 0.1) * 10
    If Txt2 <= 5 Then
      NewMinEl = GVLst(8, 0)
    End If
    ' elev
    Dim ElevTxt As String = NewMinEl

    ' Elevation labels sit two text heights outside each end. A divisor of 10 or more prints whole
    ' numbers, so 480 prints "480". Smaller divisors keep one decimal, so 480 prints "480.0".
    user1 = TORRAVIO_Acad_Utilities.PolarPoint(p1s, TORRAVIO_Cmath.D2R(180), sf * TxtHt * 2)
    user2 = TORRAVIO_Acad_Utilities.PolarPoint(p1n, 0.0, sf * TxtHt * 2)

    If Txt2 >= 10 Then
      usertxt2 = Format(NewMinEl, "###0")
    Else
      usertxt2 = Format(NewMinEl, "#0.0")
    End If

    ' These comparisons are exact and case-sensitive, so any other YAxis value draws no elevation
    ' labels.
    If YAxis = "Left" Or YAxis = "Both" Then
      txt1 = Skyline_Globals.ThisDrawing.PaperSpace.AddText(usertxt2, user1, TxtHt * sf)
      txt1.HorizontalAlignment = AcHorizontalAlignment.acHorizontalAlignmentRight
      txt1.TextAlignmentPoint = user1
      txt1.Layer = Trim(txt1stid)
      txt1.SetXData(xDataType, xDataValue)
      txt1 = Nothing
    End If
    If YAxis = "Right" Or YAxis = "Both" Then
      txt1 = Skyline_Globals.ThisDrawing.PaperSpace.AddText(usertxt2, user2, TxtHt * sf)
      txt1.HorizontalAlignment = AcHorizontalAlignment.acHorizontalAlignmentLeft
      txt1.TextAlignmentPoint = user2
      txt1.Layer = Trim(txt1stid)
      txt1.SetXData(xDataType, xDataValue)
      txt1 = Nothing
    End If


    ' Each step draws GrTitArBs minor lines at equal fractions of the step on the minor layer,
    ' then a full-width major line on the frame layer. It also raises the label by slp. With 4
    ' subdivisions and a step of 1.0, minors fall at 0.2, 0.4, 0.6 and 0.8, and the major line at
    ' 1.0. The minors are measured from p1s, so each step restarts from the last major line.
    If MinStaAdj > 0 Then

      ' The inverted grid walks downward, but its label value still grows by slp per step.
      If inverty = True Then
        For j = 1 To MinStaAdj
          ptL = TORRAVIO_Acad_Utilities.PolarPoint(p1s, TORRAVIO_Cmath.D2R(270), slp * GrTiScale * (1 / (GrTitArBs + 1)))
          ptR = TORRAVIO_Acad_Utilities.PolarPoint(p1n, TORRAVIO_Cmath.D2R(270), slp * GrTiScale * (1 / (GrTitArBs + 1)))
          For m = 1 To GrTitArBs
            LineOb = Nothing
            LineOb = Skyline_Globals.ThisDrawing.PaperSpace.AddLine(ptL, ptR)
            LineOb.layer = Trim(txt2sid)
            LineOb.SetXData(xDataType, xDataValue)
            ptL = TORRAVIO_Acad_Utilities.PolarPoint(ptL, TORRAVIO_Cmath.D2R(270), slp * GrTiScale * (1 / (GrTitArBs + 1)))
            ptR = TORRAVIO_Acad_Utilities.PolarPoint(ptR, TORRAVIO_Cmath.D2R(270), slp * GrTiScale * (1 / (GrTitArBs + 1)))
          Next m

          p1s = TORRAVIO_Acad_Utilities.PolarPoint(p1s, TORRAVIO_Cmath.D2R(270), slp * GrTiScale)
          p1n = TORRAVIO_Acad_Utilities.PolarPoint(p1n, TORRAVIO_Cmath.D2R(270), slp * GrTiScale)
          LineOb = Nothing
          LineOb = Skyline_Globals.ThisDrawing.PaperSpace.AddLine(p1s, p1n)
          LineOb.layer = Trim(txt1sid)
          LineOb.SetXData(xDataType, xDataValue)
          NewMinEl = NewMinEl + slp

          user1 = TORRAVIO_Acad_Utilities.PolarPoint(p1s, TORRAVIO_Cmath.D2R(180), sf * TxtHt * 2)
          user2 = TORRAVIO_Acad_Utilities.PolarPoint(p1n, 0.0, sf * TxtHt * 2)

          If Txt2 >= 10 Then
            usertxt2 = Format(NewMinEl, "###0")
          Else
            usertxt2 = Format(NewMinEl, "#0.0")
          End If

          If YAxis = "Left" Or YAxis = "Both" Then
            txt1 = Skyline_Globals.ThisDrawing.PaperSpace.AddText(usertxt2, user1, TxtHt * sf)
            txt1.HorizontalAlignment = AcHorizontalAlignment.acHorizontalAlignmentRight
            txt1.TextAlignmentPoint = user1
            txt1.Layer = Trim(txt1stid)
            txt1.SetXData(xDataType, xDataValue)
            txt1 = Nothing
          End If
          If YAxis = "Right" Or YAxis = "Both" Then
            txt1 = Skyline_Globals.ThisDrawing.PaperSpace.AddText(usertxt2, user2, TxtHt * sf)
            txt1.HorizontalAlignment = AcHorizontalAlignment.acHorizontalAlignmentLeft
            txt1.TextAlignmentPoint = user2
            txt1.Layer = Trim(txt1stid)
            txt1.SetXData(xDataType, xDataValue)
            txt1 = Nothing
          End If
        Next j
      Else
        For j = 1 To MinStaAdj
          ptL = TORRAVIO_Acad_Utilities.PolarPoint(p1s, TORRAVIO_Cmath.D2R(90), slp * GrTiScale * (1 / (GrTitArBs + 1)))
          ptR = TORRAVIO_Acad_Utilities.PolarPoint(p1n, TORRAVIO_Cmath.D2R(90), slp * GrTiScale * (1 / (GrTitArBs + 1)))
          For m = 1 To GrTitArBs
            LineOb = Nothing
            LineOb = Skyline_Globals.ThisDrawing.PaperSpace.AddLine(ptL, ptR)
            LineOb.layer = Trim(txt2sid)
            LineOb.SetXData(xDataType, xDataValue)
            ptL = TORRAVIO_Acad_Utilities.PolarPoint(ptL, TORRAVIO_Cmath.D2R(90), slp * GrTiScale * (1 / (GrTitArBs + 1)))
            ptR = TORRAVIO_Acad_Utilities.PolarPoint(ptR, TORRAVIO_Cmath.D2R(90), slp * GrTiScale * (1 / (GrTitArBs + 1)))
          Next m

          p1s = TORRAVIO_Acad_Utilities.PolarPoint(p1s, TORRAVIO_Cmath.D2R(90), slp * GrTiScale)
          p1n = TORRAVIO_Acad_Utilities.PolarPoint(p1n, TORRAVIO_Cmath.D2R(90), slp * GrTiScale)
          LineOb = Nothing
          LineOb = Skyline_Globals.ThisDrawing.PaperSpace.AddLine(p1s, p1n)
          LineOb.layer = Trim(txt1sid)
          LineOb.SetXData(xDataType, xDataValue)
          NewMinEl = NewMinEl + slp

          user1 = TORRAVIO_Acad_Utilities.PolarPoint(p1s, TORRAVIO_Cmath.D2R(180), sf * TxtHt * 2)
          user2 = TORRAVIO_Acad_Utilities.PolarPoint(p1n, 0.0, sf * TxtHt * 2)

          If Txt2 >= 10 Then
            usertxt2 = Format(NewMinEl, "###0")
          Else
            usertxt2 = Format(NewMinEl, "#0.0")
          End If

          If YAxis = "Left" Or YAxis = "Both" Then
            txt1 = Skyline_Globals.ThisDrawing.PaperSpace.AddText(usertxt2, user1, TxtHt * sf)
            txt1.HorizontalAlignment = AcHorizontalAlignment.acHorizontalAlignmentRight
            txt1.TextAlignmentPoint = user1
            txt1.Layer = Trim(txt1stid)
            txt1.SetXData(xDataType, xDataValue)
            txt1 = Nothing
          End If
          If YAxis = "Right" Or YAxis = "Both" Then
            txt1 = Skyline_Globals.ThisDrawing.PaperSpace.AddText(usertxt2, user2, TxtHt * sf)
            txt1.HorizontalAlignment = AcHorizontalAlignment.acHorizontalAlignmentLeft
            txt1.TextAlignmentPoint = user2
            txt1.Layer = Trim(txt1stid)
            txt1.SetXData(xDataType, xDataValue)
            txt1 = Nothing
          End If
        Next j
      End If

      ' If the full steps leave room, minor lines continue upward from the last major line, spaced
      ' SubInt*GrTiScale. They stop after nRemain lines or once above the recorded start plus the
      ' band height. With slp 0.5, GrTiScale 2, 4 subdivisions and a band of 4.5, nRemain is
      ' Fix(2.5/0.2) = 12. Lines go at 4.2 and 4.4, and 4.6 exits.
      If MinStaAdj * slp < GVTitle Then
        SubInt = slp / (GrTitArBs + 1)
        nRemain = CLng(Fix((GVTitle - MinStaAdj * slp) / (SubInt * GrTiScale)))
        If nRemain > 0 Then
          ptL = TORRAVIO_Acad_Utilities.PolarPoint(p1s, TORRAVIO_Cmath.D2R(90), slp * GrTiScale * (1 / (GrTitArBs + 1)))
          ptR = TORRAVIO_Acad_Utilities.PolarPoint(p1n, TORRAVIO_Cmath.D2R(90), slp * GrTiScale * (1 / (GrTitArBs + 1)))
          For m = 1 To nRemain
            If ptL(1) > (Skyline_Globals.shtProfStPt(1) + GVTitle) Then Exit For
            LineOb = Nothing
            LineOb = Skyline_Globals.ThisDrawing.PaperSpace.AddLine(ptL, ptR)
            LineOb.layer = Trim(txt2sid)
            LineOb.SetXData(xDataType, xDataValue)
            ptL = TORRAVIO_Acad_Utilities.PolarPoint(ptL, TORRAVIO_Cmath.D2R(90), slp * GrTiScale * (1 / (GrTitArBs + 1)))
            ptR = TORRAVIO_Acad_Utilities.PolarPoint(ptR, TORRAVIO_Cmath.D2R(90), slp * GrTiScale * (1 / (GrTitArBs + 1)))
          Next m
        End If
      Else
        ' Otherwise minor lines are added upward at sub-step spacing until they reach the band's
        ' top, taken from n. Both this branch and the one above always go upward, even with
        ' inverty.
        ptL = TORRAVIO_Acad_Utilities.PolarPoint(p1s, TORRAVIO_Cmath.D2R(90), slp * GrTiScale * (1 / (GrTitArBs + 1)))
        ptR = TORRAVIO_Acad_Utilities.PolarPoint(p1n, TORRAVIO_Cmath.D2R(90), slp * GrTiScale * (1 / (GrTitArBs + 1)))

        While ptL(1) < n(1) + GVTitle
          LineOb = Nothing
          LineOb = Skyline_Globals.ThisDrawing.PaperSpace.AddLine(ptL, ptR)
          LineOb.layer = Trim(txt2sid)
          LineOb.SetXData(xDataType, xDataValue)
          ptL = TORRAVIO_Acad_Utilities.PolarPoint(ptL, TORRAVIO_Cmath.D2R(90), slp * GrTiScale * (1 / (GrTitArBs + 1)))
          ptR = TORRAVIO_Acad_Utilities.PolarPoint(ptR, TORRAVIO_Cmath.D2R(90), slp * GrTiScale * (1 / (GrTitArBs + 1)))
        End While
      End If
    End If

    'vertical station lines
    If ended > 0 Then
      ' The first pass sets up the walk. nl is the distance from the start station to the next
      ' multiple of the interval; start 1030 with interval 100 gives (1 - 0.3)*100 = 70. Lines
      ' start at the left end when the direction setting is on, and at the right end otherwise,
      ' moving with vertorig. Labels sit half a label height above the top, or two label heights
      ' below the bottom.
      For ns = 1 To ended

        If ns = 1 Then
          nl = (1 - (XStStArB / offrec - Fix(XStStArB / offrec))) * offrec

          If ShowStaPort = True Then
            PntBC = TORRAVIO_Acad_Utilities.PolarPoint(n, vertorig, 0)
            PntTC = TORRAVIO_Acad_Utilities.PolarPoint(sid, vertorig, 0)
          Else
            'right side
            PntBC = TORRAVIO_Acad_Utilities.PolarPoint(Rid, vertorig, 0)
            PntTC = TORRAVIO_Acad_Utilities.PolarPoint(Rid2, vertorig, 0)
          End If

          If ShowStationsAbove Then
            PtStartTC = TORRAVIO_Acad_Utilities.PolarPoint(PntTC, TORRAVIO_Cmath.D2R(ScVFact + 90), sf * delMinEl * 0.5)
          Else
            PtStartTC = TORRAVIO_Acad_Utilities.PolarPoint(PntBC, TORRAVIO_Cmath.D2R(ScVFact - 90), sf * delMinEl * 2)
          End If

          txt1 = Nothing
          CurSta = XStStArB
          txt1st = Format(CurSta, StartStaFmt)
          ' Label alignment follows the angle from row 20. Over 65 degrees the label is
          ' right-aligned on the point, and near zero it is centred. Otherwise it is left-aligned
          ' at its insertion point, since no alignment point is set.
          If GVLst(25, 0) = True Then
            txt1 = Skyline_Globals.ThisDrawing.PaperSpace.AddText(txt1st, PtStartTC, delMinEl * sf)
            If el > 65 Then
              txt1.HorizontalAlignment = AcHorizontalAlignment.acHorizontalAlignmentRight
              txt1.TextAlignmentPoint = PtStartTC
            ElseIf el < 0.01 Then
              txt1.HorizontalAlignment = AcHorizontalAlignment.acHorizontalAlignmentCenter
              txt1.TextAlignmentPoint = PtStartTC
            Else
              txt1.HorizontalAlignment = AcHorizontalAlignment.acHorizontalAlignmentLeft
            End If
            txt1.Layer = Trim(txt1stid)
            txt1.Rotation = TORRAVIO_Cmath.D2R(el)
            txt1.SetXData(xDataType, xDataValue)
          End If

          LineOb = Nothing
          LineOb = Skyline_Globals.ThisDrawing.PaperSpace.AddLine(PntBC, PntTC)
          LineOb.layer = Trim(txt1sid)
          LineOb.SetXData(xDataType, xDataValue)

          ' A half-interval line at the first station is added only when the gap to the next round
          ' station exceeds half an interval. nl 70 with interval 100 draws it.
          If ReBarCompTransp = True Then
            If nl > offrec * 0.5 Then
              ptsid = TORRAVIO_Acad_Utilities.PolarPoint(PntBC, vertorig, offrec * 0.5)
              ptstid = TORRAVIO_Acad_Utilities.PolarPoint(PntTC, vertorig, offrec * 0.5)
              LineOb = Nothing
              LineOb = Skyline_Globals.ThisDrawing.PaperSpace.AddLine(ptsid, ptstid)
              LineOb.layer = Trim(txt2sid)
              LineOb.SetXData(xDataType, xDataValue)
            End If
          End If
        End If

        ' Each pass moves one interval along the band, unscaled, and draws the label and line only
        ' while still within the end station. Start 1000, end 1475 and interval 100 give full
        ' lines at 1000, 1100, 1200, 1300 and 1400.
        PntBC = TORRAVIO_Acad_Utilities.PolarPoint(PntBC, vertorig, offrec)
        PntTC = TORRAVIO_Acad_Utilities.PolarPoint(PntTC, vertorig, offrec)

        If ShowStationsAbove Then
          PtStartTC = TORRAVIO_Acad_Utilities.PolarPoint(PntTC, TORRAVIO_Cmath.D2R(ScVFact + 90), sf * delMinEl * 0.5)
        Else
          PtStartTC = TORRAVIO_Acad_Utilities.PolarPoint(PntBC, TORRAVIO_Cmath.D2R(ScVFact - 90), sf * delMinEl * 2)
        End If

        CurSta = CurSta + offrec
        txt1st = Format(CurSta, StartStaFmt)
        txt1 = Nothing
        If CurSta <= XEndStArB Then
          If GVLst(25, 0) = True Then
            txt1 = Skyline_Globals.ThisDrawing.PaperSpace.AddText(txt1st, PtStartTC, delMinEl * sf)
            If el > 65 Then
              txt1.HorizontalAlignment = AcHorizontalAlignment.acHorizontalAlignmentRight
              txt1.TextAlignmentPoint = PtStartTC
            ElseIf el < 0.01 Then
              txt1.HorizontalAlignment = AcHorizontalAlignment.acHorizontalAlignmentCenter
              txt1.TextAlignmentPoint = PtStartTC
            Else
              txt1.HorizontalAlignment = AcHorizontalAlignment.acHorizontalAlignmentLeft
            End If
            txt1.Layer = Trim(txt1stid)
            txt1.Rotation = TORRAVIO_Cmath.D2R(el)
            txt1.SetXData(xDataType, xDataValue)
          End If

          LineOb = Nothing
          LineOb = Skyline_Globals.ThisDrawing.PaperSpace.AddLine(PntBC, PntTC)
          LineOb.layer = Trim(txt1sid)
          LineOb.SetXData(xDataType, xDataValue)
        End If

        If ReBarCompTransp = True Then
          ' Past the end station the walk stops. Half lines are drawn after each station except
          ' the last pass, so the example gets 1150, 1250 and 1350 here.
          If CurSta > XEndStArB Then Exit For
          If ns < ended Then
            ptsid = TORRAVIO_Acad_Utilities.PolarPoint(PntBC, vertorig, offrec * 0.5)
            ptstid = TORRAVIO_Acad_Utilities.PolarPoint(PntTC, vertorig, offrec * 0.5)
            LineOb = Nothing
            LineOb = Skyline_Globals.ThisDrawing.PaperSpace.AddLine(ptsid, ptstid)
            LineOb.layer = Trim(txt2sid)
            LineOb.SetXData(xDataType, xDataValue)
          End If
        End If
      Next ns

      ' A last half line is added when it still falls before the end station. In the example 1400
      ' + 50 = 1450 < 1475 draws it.
      If ReBarCompTransp = True Then
        If CurSta + offrec * 0.5 < XEndStArB Then
          ptsid = TORRAVIO_Acad_Utilities.PolarPoint(PntBC, vertorig, offrec * 0.5)
          ptstid = TORRAVIO_Acad_Utilities.PolarPoint(PntTC, vertorig, offrec * 0.5)
          LineOb = Nothing
          LineOb = Skyline_Globals.ThisDrawing.PaperSpace.AddLine(ptsid, ptstid)
          LineOb.layer = Trim(txt2sid)
          LineOb.SetXData(xDataType, xDataValue)
        End If
      End If
    End If

    ' Restores the text style saved at the start; the assignments after it release the COM
    ' references.
    Skyline_Globals.ThisDrawing.SetVariable("textstyle", OrigTextStyle) 'back to original text style
    l1sid = Nothing
    l2sid = Nothing
    LineOb = Nothing
    LineOb2 = Nothing
    txt1 = Nothing
    txtgv8 = Nothing
    ' The function returns Double, so with Option Strict Off the elevation text is converted back
    ' to a number: "480" returns 480.
    Return ElevTxt
  End Function


End Class
