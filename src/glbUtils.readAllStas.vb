' Loads the stationed points of one alignment into a set of parallel arrays, so that entry k of
' AllStas, AllEQStas, AllOffs, AllDesc, AllPids, AllPnts, AllXs, AllYs, AllZs, AllCDs and AllTypes
' all describe the same point. readAllStas builds one SQL query from the alignment id, an offset
' band, a point-kind selector and an optional station window. It opens the shared connection if
' needed and walks the rows in equation-station order. Depending on a user setting, nearby typed
' points are folded into the previous entry by joining their descriptions. Callers read the
' arrays, since every path returns 0.
Option Strict Off
Option Explicit On
Imports DevExpress.Charts.Model
Imports Microsoft.VisualBasic.FileIO.FileSystem
Imports Microsoft.VisualBasic.Information
Imports Microsoft.Win32

Partial Public Class glbUtils

    ''' <summary>
    ''' A row is kept only when its offset lies in the band from -mxOff to mxOffR, so both limits
    ''' are given as positive distances. The ByRef arguments are never changed here. staprec is the
    ''' digit count passed to Math.Round before the proximity test, so it must stay within that
    ''' method's 0 to 15 range.
    ''' </summary>
    Public Function readAllStas(ByRef Aid As Integer, ByRef mxOff As Double, ByRef mxOffR As Double, ByRef pis As Integer, Optional ByRef staprec As Integer = 12, Optional Stations As Boolean = False, Optional BeginStation As Double = -9999999.0#, Optional EndStation As Double = 999999999.0#) As Integer

        Dim i As Integer
        Dim Cnt2 As Integer
        Dim S As String = ""
        Dim X As Double
        Dim Xrc As Double
        Dim AppendDesc As Boolean
        Dim IncludeOffset As Boolean
        Dim SQLDB As Object
        Dim SaveDesc As Boolean
        Dim tmppoint As Integer
        Dim apostr As Integer
        Dim rs As New ADODB.Recordset
        Dim asql As String
        Dim pnum As Short

        ' SaveDesc turns on the apostrophe/quote trimming of type 0 descriptions, and AppendDesc
        ' turns on merging of close typed points. Both apply only inside the record loop.
        SaveDesc = US.GetSettings("AlignmentDB", "SheetExtract", "PIFormatDropSS", False, "<DEFAULT>", "<NA>")
        AppendDesc = US.GetSettings("AlignmentDB", "SheetExtract", "AppendDesc", True, "<DEFAULT>", "<NA>")
        IncludeOffset = US.GetSettings("AlignmentDB", "SheetExtract", "IncludeOffset", True, "<DEFAULT>", "<NA>")

        If Stations = True Then
            If GroupStaType <> 1 Then
                ' The window is widened by 0.25 on each side and compared strictly. For example,
                ' Begin 100 and End 200 give station > 99.75 and < 200.25. The column used,
                ' station or slopestation, matches the one read into X below, so filtering and
                ' merging use the same measure.
                S = " AND (a.station < " & EndStation + 0.25 & " and  a.station > " & BeginStation - 0.25 & ")"
            Else
                S = " AND (a.slopestation < " & EndStation + 0.25 & " and  a.slopestation > " & BeginStation - 0.25 & ")"
            End If
        End If

        ' pis selects the extra filter. 1 means displayed and not a BEGIN/END STA. row. 2 and any
        ' unlisted value mean typed and displayed. 3 means untyped and displayed. 4 means typed,
        ' whatever the display flag. 5 means displayed, or a BEGIN/END STA. row even when hidden.
        If pis = 1 Then
            asql = "select a.pid, a.x, a.y, a.station, a.slopestation, a.eqstation, a.desc, a.code, a.offset, defpoints.pnt, a.type ,a.z from point a " &
                                           "LEFT JOIN defpoints ON a.PID = defpoints.PID " &
                                           "WHERE a.aid = " & Aid &
                                           " and a.offset <= " & mxOffR &
                                           " and a.offset >= " & -mxOff &
                                           " and a.StaDisplay > 0 AND ( a.desc <> ""BEGIN STA."" and a.desc <> ""END STA."")" & S &
                                           " order by a.eqstation"
        ElseIf pis = 2 Then
            asql = "select a.pid, a.x, a.y, a.station, a.slopestation, a.eqstation, a.desc, a.code, a.offset, defpoints.pnt, a.type , a.z from point a " &
                                           "LEFT JOIN defpoints ON a.PID = defpoints.PID " &
                                           "WHERE a.aid = " & Aid &
                                           " and a.offset <= " & mxOffR &
                                           " and a.offset >= " & -mxOff &
                                           " and a.Type > 0 " &
                                           " and a.StaDisplay > 0 " & S &
                                           " order by a.eqstation"
        ElseIf pis = 3 Then
            asql = "select a.pid, a.x, a.y, a.station, a.slopestation, a.eqstation, a.desc, a.code, a.offset, defpoints.pnt, a.type , a.z from point a " &
                                           "LEFT JOIN defpoints ON a.PID = defpoints.PID " &
                                           "WHERE a.aid = " & Aid &
                                           " and a.offset <= " & mxOffR &
                                           " and a.offset >= " & -mxOff &
                                           " and a.Type = 0 " &
                                           " and a.StaDisplay > 0 " & S &
                                           " order by a.eqstation"
        ElseIf pis = 4 Then
            asql = "select a.pid, a.x, a.y, a.station, a.slopestation, a.eqstation, a.desc, a.code, a.offset, defpoints.pnt, a.type, a.z from point a " &
                                           "LEFT JOIN defpoints ON a.PID = defpoints.PID " &
                                           "WHERE a.aid = " & Aid &
                                           " and a.offset <= " & mxOffR &
                                           " and a.offset >= " & -mxOff &
                                           " and a.Type > 0 " & S &
                                           " order by a.eqstation"
        ElseIf pis = 5 Then
            asql = "select a.pid, a.x, a.y, a.station, a.slopestation, a.eqstation, a.desc, a.code, a.offset, defpoints.pnt, a.type, a.z from point a " &
                                           "LEFT JOIN defpoints ON a.PID = defpoints.PID " &
                                           "WHERE a.aid = " & Aid &
                                           " and a.offset <= " & mxOffR &
                                           " and a.offset >= " & -mxOff &
                                           " and ((a.StaDisplay > 0) or (a.desc = 'BEGIN STA.' or a.desc = 'END STA.'))" & S &
                                           " order by a.eqstation"
        Else
            asql = "select a.pid, a.x, a.y, a.station, a.slopestation, a.eqstation, a.desc, a.code, a.offset, defpoints.pnt, a.type, a.z from point a " &
                                           "LEFT JOIN defpoints ON a.PID = defpoints.PID " &
                                           "WHERE a.aid = " & Aid &
                                           " and a.offset <= " & mxOffR &
                                           " and a.offset >= " & -mxOff &
                                           " and a.Type > 0" &
                                           " and a.StaDisplay > 0" & S &
                                           " order by a.eqstation"
        End If

        ' The shared connection is opened on demand and left open for later callers. Only the
        ' recordset is closed here.
        If (globalDbs.State = ADODB.ObjectStateEnum.adStateClosed) Then
            globalDbs.Open(DwgDB)
        End If

        ' Every lowercase "desc" in the text becomes "[desc]", including a.desc in SELECT and
        ' WHERE, so the column name is not parsed as the DESC keyword. A keyset cursor is used
        ' because it reports a real RecordCount, which the empty check and Cnt2 rely on.
        rs.Open(asql.Replace("desc", "[desc]"), globalDbs, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockOptimistic)
        Try

        i = 0
        ' All arrays are reset to one slot. On an empty result they stay at one default element
        ' each, so callers cannot tell "no rows" from the length alone.
        ReDim AllStas(i)
        ReDim AllEQStas(i)
        ReDim AllOffs(i)
        ReDim AllDesc(i)
        ReDim AllPids(i)
        ReDim AllPnts(i)
        ReDim AllXs(i)
        ReDim AllYs(i)
        ReDim AllZs(i)
        ReDim AllCDs(i)
        ReDim AllTypes(i)

        ' Xrc starts far from any real station, and pnum starts at 0. The first row therefore
        ' always takes the store branch, which guarantees i >= 1 before any merge touches
        ' AllDesc(i - 1).
        Xrc = -99999

        If rs.RecordCount < 1 Then
            rs.Close()
            Return 0
        End If
        ' An error from MoveFirst is swallowed, and reading continues from wherever the cursor
        ' already is.
        Try
            rs.MoveFirst()
        Catch ex As Exception
        End Try

        If rs.RecordCount > 0 Then

            ' DoEvents lets the UI process pending messages before the record loop runs.
            Application.DoEvents()

            Cnt2 = rs.RecordCount

            Do While Not rs.EOF

                If GroupStaType <> 1 Then
                    X = rs.Fields("Station").Value
                Else
                    X = rs.Fields("SlopeStation").Value
                End If

                If AppendDesc = True Then

                    ' A row is merged when its rounded station is within 0.2 of the last kept row,
                    ' the row is typed, and the previous row was typed too. For example, a row at
                    ' 100.05 of type 2 followed by one at 100.10 of type 3 gives a difference of
                    ' 0.05, so the second joins the first entry.
                    If (Math.Abs(Math.Round(X, staprec) - Math.Round(Xrc, staprec)) < 0.2) And rs.Fields("type").Value <> 0 And pnum <> 0 Then

                        ' pnum tracks the type of the latest row read, whether stored or merged,
                        ' so a run of typed rows keeps merging.
                        pnum = rs.Fields("type").Value

                        ' When the description is null or equal to the one already held, the row
                        ' is dropped entirely; none of its coordinates or ids are stored.
                        ' Otherwise descriptions chain, e.g. "PC" then "MH" gives "PC & MH".
                        If Not IsDBNull(rs.Fields("desc").Value) AndAlso AllDesc(i - 1) <> rs.Fields("desc").Value Then
                            AllDesc(i - 1) = AllDesc(i - 1) & " & " & rs.Fields("Desc").Value
                            ' Cnt2 is set to the kept count i, so it never drops
                            ' below i. The shrink only trims unused tail slots, and entries 0 to
                            ' i-1 stay intact.
                            Cnt2 = i
                            ReDim Preserve AllStas(0 To Cnt2 - 1)
                            ReDim Preserve AllEQStas(0 To Cnt2 - 1)
                            ReDim Preserve AllOffs(0 To Cnt2 - 1)
                            ReDim Preserve AllDesc(0 To Cnt2 - 1)
                            ReDim Preserve AllPids(0 To Cnt2 - 1)
                            ReDim Preserve AllPnts(0 To Cnt2 - 1)
                            ReDim Preserve AllXs(0 To Cnt2 - 1)
                            ReDim Preserve AllYs(0 To Cnt2 - 1)
                            ReDim Preserve AllZs(0 To Cnt2 - 1)
                            ReDim Preserve AllCDs(0 To Cnt2 - 1)
                            ReDim Preserve AllTypes(0 To Cnt2 - 1)
                        End If
                    Else
                        ' A kept row grows every array by one slot, which keeps all eleven arrays
                        ' the same length.
                        pnum = rs.Fields("type").Value
                        ReDim Preserve AllStas(0 To i)
                        ReDim Preserve AllEQStas(0 To i)
                        ReDim Preserve AllOffs(0 To i)
                        ReDim Preserve AllDesc(0 To i)
                        ReDim Preserve AllPids(0 To i)
                        ReDim Preserve AllPnts(0 To i)
                        ReDim Preserve AllXs(0 To i)
                        ReDim Preserve AllYs(0 To i)
                        ReDim Preserve AllZs(0 To i)
                        ReDim Preserve AllCDs(0 To i)
                        ReDim Preserve AllTypes(0 To i)

                        AllXs(i) = rs.Fields("X").Value
                        AllYs(i) = rs.Fields("Y").Value
                        AllZs(i) = rs.Fields("Z").Value
                        AllPids(i) = rs.Fields("PID").Value
                        If GroupStaType <> 1 Then
                            AllStas(i) = rs.Fields("Station").Value
                        Else
                            AllStas(i) = rs.Fields("SlopeStation").Value
                        End If
                        AllEQStas(i) = rs.Fields("EQStation").Value
                        If IsDBNull(rs.Fields("desc").Value) = True Then
                            AllDesc(i) = ""
                        Else
                            ' For untyped points with SaveDesc on, the text from the first
                            ' apostrophe up to and including the next double quote after it is
                            ' removed, and the apostrophe is kept. "10'6"" LT" becomes "10' LT".
                            ' Without a later double quote, the description is stored as is.
                            If rs.Fields("type").Value = 0 And SaveDesc = True Then
                                AllDesc(i) = rs.Fields("Desc").Value
                                tmppoint = InStr(1, AllDesc(i), "'", CompareMethod.Text)
                                apostr = 0
                                If tmppoint > 0 Then
                                    apostr = InStr(tmppoint, AllDesc(i), """", CompareMethod.Text)
                                End If
                                If apostr > 0 Then
                                    AllDesc(i) = Mid(AllDesc(i), 1, tmppoint) + Mid(AllDesc(i), apostr + 1)
                                End If
                            Else
                                AllDesc(i) = rs.Fields("Desc").Value
                            End If
                        End If
                        If IsDBNull(rs.Fields("Code").Value) = True Then
                            AllCDs(i) = ""
                        Else
                            AllCDs(i) = rs.Fields("Code").Value
                        End If
                        If IsDBNull(rs.Fields("PNT").Value) = True Then
                            AllPnts(i) = ""
                        Else
                            AllPnts(i) = rs.Fields("PNT").Value
                        End If
                        AllOffs(i) = rs.Fields("Offset").Value
                        AllTypes(i) = rs.Fields("Type").Value
                        ' Xrc moves only on kept rows. Merged rows are therefore measured against
                        ' the entry's first station: after 100.05, rows at 100.20 (0.15 away)
                        ' still merge, while one at 100.30 starts a new entry.
                        Xrc = X
                        i = i + 1
                    End If
                Else
                    ' With AppendDesc off, each returned row becomes its own entry, and
                    ' descriptions are stored unaltered even when SaveDesc is set.
                    pnum = rs.Fields("type").Value
                    ReDim Preserve AllStas(0 To i)
                    ReDim Preserve AllEQStas(0 To i)
                    ReDim Preserve AllOffs(0 To i)
                    ReDim Preserve AllDesc(0 To i)
                    ReDim Preserve AllPids(0 To i)
                    ReDim Preserve AllPnts(0 To i)
                    ReDim Preserve AllXs(0 To i)
                    ReDim Preserve AllYs(0 To i)
                    ReDim Preserve AllZs(0 To i)
                    ReDim Preserve AllCDs(0 To i)
                    ReDim Preserve AllTypes(0 To i)

                    AllXs(i) = rs.Fields("X").Value
                    AllYs(i) = rs.Fields("Y").Value
                    AllZs(i) = rs.Fields("Z").Value
                    AllPids(i) = rs.Fields("PID").Value
                    If GroupStaType <> 1 Then
                        AllStas(i) = rs.Fields("Station").Value
                    Else
                        AllStas(i) = rs.Fields("SlopeStation").Value
                    End If
                    AllEQStas(i) = rs.Fields("EQStation").Value
                    If IsDBNull(rs.Fields("desc").Value) = True Then
                        AllDesc(i) = ""
                    Else
                        AllDesc(i) = rs.Fields("Desc").Value
                    End If
                    If IsDBNull(rs.Fields("Code").Value) = True Then
                        AllCDs(i) = ""
                    Else
                        AllCDs(i) = rs.Fields("Code").Value
                    End If
                    If IsDBNull(rs.Fields("PNT").Value) = True Then
                        AllPnts(i) = ""
                    Else
                        AllPnts(i) = rs.Fields("PNT").Value
                    End If
                    AllOffs(i) = rs.Fields("Offset").Value
                    AllTypes(i) = rs.Fields("Type").Value
                    Xrc = X
                    i = i + 1
                End If

                rs.MoveNext()

            Loop

        End If

        rs.Close()
        Finally
            ' The Finally block closes the recordset only when an exception skipped the normal
            ' Close calls on the empty-result and end-of-loop paths.
            If rs.State <> ADODB.ObjectStateEnum.adStateClosed Then rs.Close()
        End Try
        SQLDB = Nothing

        ' The count of entries is not returned. Callers take it from the array bounds.
        Return 0

    End Function


End Class
