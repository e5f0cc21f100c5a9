' Reads and writes drawing-database records for a band of material symbols along an alignment,
' per-sheet datum values, and text-style settings, all through the shared globalDbs connection.
' Each method reopens that connection from DwgDB when it is closed, so any of them can be called
' first. WriteMat2UBANDSYM reads material segments for one alignment and sheet, sizes each symbol
' through GetLSymLength, and writes a linked pair of rows to UBANDSYMS for it. GetDatum and
' WriteDatum read and upsert one Datum row keyed by sheet, reference table and reference id.
' GetTextStyle builds a TORRAVIO_TextStyle from TSYMTable with defaults for missing columns, and
' findTextStyle flattens it into a pipe-delimited string.
Imports ADODB

Partial Public Class glbUtils


    ''' <summary>
    ''' Writes two UBANDSYMS rows for each MatBySheet row matching Aid and SheetIndx: one at the
    ''' segment's begin station and one at its end station. It returns 1 on success; the Catch is
    ''' empty and never assigns the result, so any exception returns 0 and leaves already written
    ''' rows in place. The type parameter is not read.
    ''' </summary>
    Public Function WriteMat2UBANDSYM(ByRef Aid As Integer, ByRef SheetIndx As Integer, Optional ByVal type As Integer = 0) As Integer
        'User defines aligments to use for the band
        '(This sub is for plain use of the alignment band)
        Dim YDist As Double
        ' supplb is never assigned in this method, so Styang is written as 0 on every row.
        Dim supplb As Double
        Dim tsymid As Integer
        Dim LUnitScale As Double
        Dim rec As Integer
        Dim Rs As New Recordset
        Dim RsSegs As New Recordset
        Dim tSymMatDist As Double
        Dim myname As String


        Try

            If globalDbs.State = ADODB.ObjectStateEnum.adStateClosed Then
                globalDbs.Open(DwgDB)
            End If

            LUnitScale = GroupScale
            ' Without viewport scaling every length is written unscaled, because the factor
            ' becomes 1.
            If (bViewportScale = False) Then LUnitScale = 1.0
            ' Places the band at the vertical middle of the border's material area. Example:
            ' BdrMatYD 2, BdrMatH 1 and GroupScale 50 give (2 + 0.5) × 50 = 125.
            YDist = (ActiveBorder.BdrMatYD + (ActiveBorder.BdrMatH * 0.5)) * LUnitScale
            myname = CStr(US.GetSettings("AlignmentDB", "MaterialStations", "TextSize", US.Default_FontHeight, "<DEFAULT>", "<NA>"))
            ' CDbl throws on a non-numeric setting, which ends the method through the Catch with a
            ' result of 0.
            tSymMatDist = CDbl(myname)
            ' A zero or negative setting falls back to 0.002 when ProjUnits is 1 or 4 and to 0.175
            ' otherwise.
            If tSymMatDist <= 0 Then
                If ProjUnits = 1 Or ProjUnits = 4 Then
                    tSymMatDist = 0.002
                Else
                    tSymMatDist = 0.175
                End If
            End If
            Rs.Open("select * from [UBANDSYMS]", globalDbs, CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockOptimistic)
            RsSegs.Open("select * from [MatBySheet] where [AID] = " & Aid & " and [SID] = " & SheetIndx, globalDbs, CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockOptimistic)

            Do While RsSegs.EOF = False
                ' DoEvents runs once per segment so the UI keeps processing messages during long
                ' loops.
                System.Windows.Forms.Application.DoEvents()
                tsymid = RsSegs.Fields("SymID").Value
                ' GetLSymLength returns a value above 0.001 or one of its own fallbacks. When that
                ' value is non-zero it replaces tSymMatDist, and the value carries over to later
                ' segments.
                Dim symlen As Double = GetLSymLength(tsymid)
                RsSegs.Fields("SymID").Value = tsymid
                If symlen <> 0 Then
                    tsymid = RsSegs.Fields("SymID").Value
                    symlen = GetLSymLength(tsymid)
                    RsSegs.Fields("SymID").Value = tsymid
                    tSymMatDist = symlen
                End If
                With Rs
                    'beginning
                    .AddNew()
                    .Fields("aid").Value = Aid
                    .Fields("SID").Value = SheetIndx
                    .Fields("station").Value = RsSegs.Fields("BegSta").Value
                    .Fields("displaystation").Value = RsSegs.Fields("BegEQSta").Value
                    .Fields("description").Value = RsSegs.Fields("MatDesc").Value	  'string desc
                    ' SF keeps the scale, so symlen below holds the scaled length and matminlen
                    ' the unscaled one.
                    .Fields("SF").Value = LUnitScale
                    .Fields("name").Value = "Event_Feature_Band"
                    .Fields("stylayer").Value = "Event_Feature_Band" 'String layer name
                    .Fields("styname").Value = "Event_Feature_Band"	 'String name
                    .Fields("Stycolor").Value = 1	'Integer color
                    .Fields("Stywidth").Value = 1.0  'Double width (percent of font height)
                    .Fields("Styang").Value = supplb 'String angle
                    .Fields("Styfont").Value = US.Default_Font	  'String font
                    .Fields("Styjust").Value = "Left" 'String justification
                    .Fields("StyHeight").Value = 0
                    .Fields("Symlayer").Value = "Event_Feature_Band"
                    .Fields("Symname").Value = RsSegs.Fields("MatCat").Value
                    .Fields("symlen").Value = tSymMatDist * LUnitScale
                    .Fields("matminlen").Value = tSymMatDist
                    .Fields("ydist").Value = YDist 'UBAND band ydistance from centerline
                    .Fields("tsymid").Value = RsSegs.Fields("SymID").Value
                    .Fields("ytoff").Value = 0 ' Yoffset
                    .Fields("maxchars").Value = 0
                    .Fields("cattype").Value = RsSegs.Fields("MatEvent")
                    .Fields("refubandsym").Value = 0
                    .Fields("mid").Value = RsSegs.Fields("MatID").Value
                    .Fields("xdist").Value = 0
                    .Update()
                    ' MoveLast after Update moves to the newly added row so its UBANDSYMS key can
                    ' be read. The end-point row stores that key in refubandsym, which pairs it
                    ' with this begin row. The begin row itself stores 0 there.
                    .MoveLast()
                    rec = .Fields("UBANDSYMS").Value
                    'end point
                    .AddNew()
                    .Fields("aid").Value = Aid
                    .Fields("SID").Value = SheetIndx
                    .Fields("station").Value = RsSegs.Fields("EndSta").Value
                    .Fields("displaystation").Value = RsSegs.Fields("EndEQSta").Value
                    .Fields("description").Value = RsSegs.Fields("MatDesc").Value	  'string desc
                    .Fields("SF").Value = LUnitScale
                    .Fields("name").Value = "Event_Feature_Band"
                    .Fields("stylayer").Value = "Event_Feature_Band" 'String layer name
                    .Fields("styname").Value = "Event_Feature_Band"	 'String name
                    .Fields("Stycolor").Value = 1	'Integer color
                    .Fields("Stywidth").Value = 1.0  'Double width (percent of font height)
                    .Fields("Styang").Value = supplb 'String angle
                    .Fields("Styfont").Value = US.Default_Font	  'String font
                    .Fields("Styjust").Value = "Left" 'String justification
                    .Fields("StyHeight").Value = 0
                    .Fields("Symlayer").Value = "Event_Feature_Band"
                    .Fields("Symname").Value = RsSegs.Fields("MatCat").Value
                    .Fields("symlen").Value = tSymMatDist * LUnitScale
                    .Fields("matminlen").Value = tSymMatDist
                    .Fields("ydist").Value = YDist 'UBAND band ydistance from centerline
                    .Fields("tsymid").Value = RsSegs.Fields("SymID").Value
                    .Fields("ytoff").Value = 0 ' Yoffset
                    .Fields("maxchars").Value = 0
                    .Fields("cattype").Value = RsSegs.Fields("MatEvent")
                    .Fields("refubandsym").Value = rec
                    .Fields("mid").Value = RsSegs.Fields("MatID").Value
                    .Fields("xdist").Value = 0
                    .Update()
                End With
                RsSegs.MoveNext()
            Loop
            ' Both recordsets are closed only on the success path. On an exception they stay open
            ' until they are garbage-collected.
            RsSegs.Close()
            Rs.Close()
            Rs = Nothing
            WriteMat2UBANDSYM = 1
            Exit Function

        Catch ex As Exception
        End Try
    End Function

    ''' <summary>
    ''' Reads MinLength for one LSYMTable id. A value of 0.001 or less, a missing row, or a DBNull
    ''' that fails conversion to Double all return a fallback instead. The fallback is 0.0025 when
    ''' ProjUnits is 1 or 4 and 0.12 otherwise. Example: a MinLength of 0.0005 in other units
    ''' returns 0.12.
    ''' </summary>
    Public Function GetLSymLength(ByRef LSymID As Integer) As Double
        Dim Rs As New Recordset
        Dim SQLstring As String
        Dim ndset As Object
        Dim tSymMatDist As Double


        Try

            If globalDbs.State = ADODB.ObjectStateEnum.adStateClosed Then
                globalDbs.Open(DwgDB)
            End If

            ndset = 0
            If ProjUnits = 1 Or ProjUnits = 4 Then
                tSymMatDist = 0.0025
            Else
                tSymMatDist = 0.12
            End If
            SQLstring = "select [MinLength] from [LSYMTable] WHERE [LSYMID] = " & LSymID
            Rs.Open(SQLstring, globalDbs, CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockOptimistic)

            ' With no matching row, Fields(0) at EOF throws, so the Catch returns the fallback.
            GetLSymLength = Rs.Fields(0).Value
            Rs.Close()
            If GetLSymLength <= 0.001 Then GetLSymLength = tSymMatDist

        Catch ex As Exception
            If Rs.State <> ADODB.ObjectStateEnum.adStateClosed Then Rs.Close()
            GetLSymLength = tSymMatDist
        End Try
    End Function

    ''' <summary>
    ''' Returns the Datum stored for sheet SID, reference id GVID and reference table GVName. It
    ''' returns -10000.0 when no row matches or any error occurs, so callers must treat that value
    ''' as "no datum".
    ''' </summary>
    Public Function GetDatum(ByRef SID As Integer, ByRef GVID As Integer, ByRef GVName As String) As Double
        Dim Rs As New Recordset
        Dim SQLstring As String
        Dim ndset As Object

        Try

            If globalDbs.State = ADODB.ObjectStateEnum.adStateClosed Then
                globalDbs.Open(DwgDB)
            End If

            ndset = 0
            GetDatum = -10000.0
            ' Single quotes in GVName are doubled so the name stays one SQL string literal. The
            ' numeric keys are concatenated directly.
            SQLstring = "select [Datum] from [Datum] WHERE ([SID] = " & SID & ") and ([RefTable_ID] = " & GVID & ") and ([RefTable] = '" & Replace(GVName, "'", "''") & "')"
            Rs.Open(SQLstring, globalDbs, CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockOptimistic)

            If Rs.RecordCount > 0 Then
                GetDatum = Rs.Fields(0).Value
            Else
                GetDatum = -10000.0
            End If

            Rs.Close()
            Rs = Nothing

        Catch ex As Exception
            GetDatum = -10000.0
        End Try
    End Function

    ''' <summary>
    ''' Updates the existing Datum row for SID, RefTable and GVID, or inserts one when none exists,
    ''' and returns 1 either way. The key order in its WHERE clause differs from GetDatum's, but the
    ''' lookup is the same.
    ''' </summary>
    Public Function WriteDatum(ByRef SID As Integer, ByRef GVID As Integer, ByRef RefTable As String, ByRef Datm As Double) As Integer
        Dim Rs As New Recordset
        Dim SQLstring As String
        Dim Rs1 As New Recordset

        Try

            If globalDbs.State = ADODB.ObjectStateEnum.adStateClosed Then
                globalDbs.Open(DwgDB)
            End If

            SQLstring = "Select [Datum] from [Datum] where ([SID] = " & SID & ") and ([RefTable] = '" & Replace(RefTable, "'", "''") & "') and ([RefTable_ID] = " & GVID & ")"
            Rs.Open(SQLstring, globalDbs, CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockOptimistic)

            With Rs
                If .EOF = False Then
                    .Fields("Datum").Value = Datm
                    .Update()
                Else
                    ' The recordset is closed before jumping, so AddElem opens a fresh one on the
                    ' whole table.
                    .Close()
                    GoTo AddElem
                End If
                .Close()
            End With

            Rs = Nothing
            WriteDatum = 1
            Exit Function

        Catch ex As Exception
        End Try

' The insert path has no handler, so a failure there propagates to the caller instead of returning
' a code.
AddElem:
        If globalDbs.State = ADODB.ObjectStateEnum.adStateClosed Then
            globalDbs.Open(DwgDB)
        End If

        ' Every column not set below keeps the table's default on insert.
        Rs1.Open("select * from [Datum]", globalDbs, CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockOptimistic)
        With Rs1
            .AddNew()
            .Fields("SID").Value = SID
            .Fields("RefTable_ID").Value = GVID
            .Fields("RefTable").Value = RefTable
            .Fields("Datum").Value = Datm
            .Update()
        End With
        Rs1.Close()
        Rs1 = Nothing
        WriteDatum = 1
    End Function

    ''' <summary>
    ''' Returns the style fields joined by "|" in a fixed order: Name, Layer, Color, Width, Angle,
    ''' Height, Font, Just, Offset, Chars and Style. Callers that split the string depend on this
    ''' order. Wrap and Oblique are not included. Example:
    ''' ALIGNDB|TEXT|0|1|90|0.1|romans.shx|Left|0|100|DESC.
    ''' </summary>
    Public Function findTextStyle(ByRef SymID As Integer) As String
        Dim tstyle As String
        Dim TextStyle As New TORRAVIO_TextStyle
        TextStyle = GetTextStyle(SymID)

        With TextStyle
            tstyle = .Name & "|" & .Layer & "|" & .Color & "|" & .Width & "|" & .Angle & "|" & .Height & "|" & .Font & "|" & .Just & "|" & .Offset & "|" & .Chars & "|" & .Style
        End With

        findTextStyle = tstyle
    End Function

    ''' <summary>
    ''' Loads one TSYMTable row whose Class is 0 or null. With no row, it returns fixed defaults
    ''' taken from US, with Angle "90", Just "Left" and Chars "100". Each null column takes its own
    ''' default. On an exception the Catch is empty and the result is never assigned, so the caller
    ''' gets the type's default value.
    ''' </summary>
    Public Function GetTextStyle(ByRef TextStyleID As Integer) As TORRAVIO_TextStyle
        Dim TextStyle As New TORRAVIO_TextStyle
        Dim Rs As New Recordset
        Dim SQLstring As String
        Dim UpdateAcadWidthHeightFont As Boolean = False

        Try

            If globalDbs.State = ADODB.ObjectStateEnum.adStateClosed Then
                globalDbs.Open(DwgDB)
            End If

            SQLstring = "select * from [TSYMTable] WHERE [Tsymid] = " & TextStyleID & " And ([Class] = 0 or Class is Null)"
            Rs.Open(SQLstring, globalDbs, CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockOptimistic)

            If Rs.RecordCount = 0 Then
                TextStyle.Name = "ALIGNDB"
                TextStyle.Layer = US.Default_TextLayer
                TextStyle.Color = "0"
                TextStyle.Width = US.Default_FontWidth
                TextStyle.Angle = "90"
                TextStyle.Height = US.Default_FontHeight
                TextStyle.Font = US.Default_Font
                TextStyle.Just = "Left"
                TextStyle.Offset = "0"
                TextStyle.Chars = "100"
                TextStyle.Wrap = False
                TextStyle.Oblique = 0
            Else

                ' When Name is empty, only Name and Layer are set. Every other member keeps the
                ' value of a new TORRAVIO_TextStyle.
                If IsDBNull(Rs.Fields("Name").Value) Then
                    TextStyle.Name = "ALIGNDB"
                    TextStyle.Layer = US.Default_TextLayer
                Else
                    TextStyle.Name = Rs.Fields("Name").Value
                    If IsDBNull(Rs.Fields("Layer").Value) Then
                        TextStyle.Layer = US.Default_TextLayer
                    Else
                        TextStyle.Layer = Rs.Fields("Layer").Value
                    End If
                    If IsDBNull(Rs.Fields("Color").Value) Then
                        TextStyle.Color = "0"
                    Else
                        TextStyle.Color = Rs.Fields("Color").Value
                    End If
                    ' The Widthacad, Heightacad and Fontacad columns take priority. When one is
                    ' null but its base column has a value, the base value is used and also copied
                    ' into the acad column. Later reads then find it there.
                    If IsDBNull(Rs.Fields("Widthacad").Value) Then
                        If IsDBNull(Rs.Fields("Width").Value) Then
                            TextStyle.Width = US.Default_FontWidth
                        Else
                            TextStyle.Width = Rs.Fields("Width").Value
                            Rs.Fields("Widthacad").Value = Rs.Fields("Width").Value
                            UpdateAcadWidthHeightFont = True
                        End If
                    Else
                        TextStyle.Width = Rs.Fields("Widthacad").Value
                    End If
                    If IsDBNull(Rs.Fields("Angle").Value) Then
                        TextStyle.Angle = "90"
                    Else
                        TextStyle.Angle = Rs.Fields("Angle").Value
                    End If
                    If IsDBNull(Rs.Fields("Heightacad").Value) Then
                        If IsDBNull(Rs.Fields("Height").Value) Then
                            TextStyle.Height = US.Default_FontHeight
                        Else
                            TextStyle.Height = Rs.Fields("Height").Value
                            Rs.Fields("Heightacad").Value = Rs.Fields("Height").Value
                            UpdateAcadWidthHeightFont = True
                        End If
                    Else
                        TextStyle.Height = Rs.Fields("Heightacad").Value
                    End If
                    If IsDBNull(Rs.Fields("Fontacad").Value) Then
                        If IsDBNull(Rs.Fields("Font").Value) Then
                            TextStyle.Font = US.Default_Font
                        Else
                            TextStyle.Font = Rs.Fields("Font").Value
                            Rs.Fields("Fontacad").Value = Rs.Fields("Font").Value
                            UpdateAcadWidthHeightFont = True
                        End If
                    Else
                        TextStyle.Font = Rs.Fields("Fontacad").Value
                    End If
                    ' A font name without an extension is treated as a shape font. For example,
                    ' "romans" becomes "romans.shx".
                    If InStr(1, TextStyle.Font, ".", CompareMethod.Text) = 0 Then TextStyle.Font = TextStyle.Font + ".shx"
                    ' Lowercasing makes the ".ttf" test case-insensitive. For example, "Arial.TTF"
                    ' becomes "arial.ttf".
                    TextStyle.Font = StrConv(TextStyle.Font, VbStrConv.Lowercase)
                    If TextStyle.Font.EndsWith(".ttf") = True Then
                        ' A TrueType name without a backslash is taken as a bare file name and is
                        ' prefixed with the Windows font folder from windir, giving
                        ' windir\Fonts\arial.ttf.
                        If (TextStyle.Font.Contains("\") = False) Then
                            TextStyle.Font = Environment.GetEnvironmentVariable("windir") + "\Fonts\" + TextStyle.Font
                        End If
                    End If
                    If IsDBNull(Rs.Fields("Justification").Value) Then
                        TextStyle.Just = "Left"
                    Else
                        TextStyle.Just = Rs.Fields("Justification").Value
                    End If
                    If IsDBNull(Rs.Fields("TOffset").Value) Then
                        ' A missing offset defaults to the height just resolved above.
                        TextStyle.Offset = TextStyle.Height
                    Else
                        TextStyle.Offset = Rs.Fields("TOffset").Value
                    End If
                    If IsDBNull(Rs.Fields("MaxChar").Value) = True Then
                        TextStyle.Chars = "100"
                    Else
                        TextStyle.Chars = Rs.Fields("MaxChar").Value
                    End If
                    If IsDBNull(Rs.Fields("Style").Value) = True Then
                        TextStyle.Style = "DESC"
                    Else
                        TextStyle.Style = Rs.Fields("Style").Value
                    End If
                    If IsDBNull(Rs.Fields("WrapText").Value) = True Then
                        TextStyle.Wrap = False
                    Else
                        TextStyle.Wrap = Rs.Fields("Wraptext").Value
                    End If
                    If IsDBNull(Rs.Fields("Oblique").Value) = True Then
                        TextStyle.Oblique = 0.0
                    Else
                        TextStyle.Oblique = Rs.Fields("Oblique").Value
                    End If
                End If
                ' The row is written back only when at least one acad column was filled from its
                ' base column. Otherwise the edits made through the recordset are never saved.
                If UpdateAcadWidthHeightFont = True Then Rs.Update()

            End If

            Rs.Close()
            Rs = Nothing
            GetTextStyle = TextStyle
            Exit Function

        Catch ex As Exception

        End Try
    End Function

End Class
