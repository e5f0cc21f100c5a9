' Collects the parcels whose station span overlaps a requested station range along the alignment
' identified by alignID into a 19-row table, with one column per parcel. The method joins
' PropLocation to Property through an ADODB connection opened on DwgDB and reads the rows in
' ascending start-station order. It classifies each row's span against the range and clips the
' span's length to the part that falls inside it. StationType chooses which station and roddage
' columns are read, so the same clipping logic serves both sets. Results come back only through
' the ByRef PropTableLst, and On Error Resume Next passes over runtime errors.
Imports ADODB

Partial Public Class glbUtils

    ''' <summary>
    ''' The branch tests treat stSta as the lower bound and endsta as the upper bound. Neither bound
    ''' is assigned here, so the caller's values are unchanged. StationType False reads Station1,
    ''' Station2 and Roddage, while True reads SlopeStation1, SlopeStation2 and SlopeRoddage.
    ''' </summary>
    Public Sub readPropLocBySht(ByRef stSta As Double, ByRef endsta As Double, ByRef PropTableLst As Object, ByRef StationType As Boolean)

        Dim rs As ADODB.Recordset
        Dim cn As ADODB.Connection
        Dim strsql As String
        Dim i As Integer

        rs = New ADODB.Recordset
        cn = New ADODB.Connection

        ' A failing statement is skipped rather than raised. If the connection or the query fails,
        ' rs never reaches the open state, the While loop does not run, and the caller receives
        ' the bare table from the ReDim below. A failing cell assignment leaves that cell as
        ' Nothing.
        On Error Resume Next
        i = 0
        ' Rows 0 to 18 hold the fields of one parcel and the second dimension indexes parcels,
        ' because ReDim Preserve can only grow the last dimension. Rows 0 and 1 hold the raw
        ' stations, 2 the clipped length, 3 and 4 the equation stations, 5 the roddage, 6 the
        ' parcel number, and 7 to 18 owner and location fields. If nothing matches, UBound stays 0
        ' with every entry Nothing, just as one match gives UBound 0 but with entries filled.
        ReDim PropTableLst(18, 0)
        ' Both queries put the five location columns first, so Fields(0) to Fields(4) always mean
        ' start, end, EQStation1, EQStation2 and roddage, and Property.* supplies the named fields
        ' after them. Rows whose ShowPlanView is 2 or 3 are left out.
        If StationType = False Then
            strsql = "select [PropLocation].[Station1], [PropLocation].[Station2], [PropLocation].[EQStation1], [PropLocation].[EQStation2], [PropLocation].[Roddage], [Property].* from [PropLocation], [Property] where [PropLocation].[PARCEL_ID] = [Property].[PARCEL_ID] and [PropLocation].[AID] =" & alignID & " and ([Property].[ShowPlanView] <> 2) and ([Property].[ShowPlanView] <> 3) order by [PropLocation].[Station1]"
        Else
            ' Sorting on SlopeStation1 keeps the output columns in ascending order of the value
            ' read as Fields(0) in slope mode as well.
            strsql = "select [PropLocation].[SlopeStation1], [PropLocation].[SlopeStation2], [PropLocation].[EQStation1], [PropLocation].[EQStation2], [PropLocation].[SlopeRoddage], [Property].* from [PropLocation], [Property] where [PropLocation].[PARCEL_ID] = [Property].[PARCEL_ID] and [PropLocation].[AID] =" & alignID & " and ([Property].[ShowPlanView] <> 2) and ([Property].[ShowPlanView] <> 3) order by [PropLocation].[SlopeStation1]"
        End If

        ' A new ADODB.Connection starts closed, so this test always opens it with the DwgDB
        ' connection string.
        If cn.State = ObjectStateEnum.adStateClosed Then
            cn.Open(DwgDB)
        End If

        ' Keyset cursor with optimistic locking, although the loop only reads fields.
        rs.Open(strsql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockOptimistic)
        While rs.State = ObjectStateEnum.adStateOpen AndAlso rs.EOF = False
            ' DoEvents lets the UI process pending messages between records. The If chain below
            ' runs in order and the first true test wins. Spans wholly at or past endsta (start >=
            ' endsta and end > endsta) are skipped. Spans wholly before stSta (start < stSta and
            ' end <= stSta) are also skipped. With range 100-200, the span 250-300 is skipped,
            ' 50-100 is skipped, and 200-260 is skipped because its start equals endsta.
            Application.DoEvents()

            'Get Proprty changes on the range that righ of CL changes
            If rs.Fields(0).Value >= endsta And rs.Fields(1).Value > endsta Then

            ElseIf rs.Fields(0).Value < stSta And rs.Fields(1).Value <= stSta Then

            ElseIf rs.Fields(0).Value >= stSta And endsta >= rs.Fields(1).Value Then
                ' Span wholly inside the range, for example 120-180 in 100-200. The full length of
                ' 60 is stored, and 100-150 also lands here because a start equal to stSta counts
                ' as inside.
                ReDim Preserve PropTableLst(18, i)
                PropTableLst(0, i) = rs.Fields(0).Value
                PropTableLst(1, i) = rs.Fields(1).Value
                ' Math.Abs keeps the length non-negative even if a row's end station is below its
                ' start.
                PropTableLst(2, i) = Math.Abs(rs.Fields(1).Value - rs.Fields(0).Value)
                PropTableLst(3, i) = rs.Fields("EQStation1").Value
                PropTableLst(4, i) = rs.Fields("EQStation2").Value
                ' A non-zero stored roddage is used as it is. Zero falls back to length times
                ' 0.0606060606060606, so a length of 60 gives about 3.64. Only this fully-inside
                ' branch consults the stored roddage.
                If rs.Fields(4).Value <> 0 Then
                    PropTableLst(5, i) = rs.Fields(4).Value
                Else
                    PropTableLst(5, i) = Math.Abs(rs.Fields(1).Value - rs.Fields(0).Value) * 0.0606060606060606
                End If

                ' PARCELNO and both EQStation fields are copied without a DBNull check, unlike the
                ' text fields below.
                PropTableLst(6, i) = rs.Fields("PARCELNO").Value

                ' Each nullable field in rows 7 to 18 becomes the string "0" when null, so
                ' consumers see "0" rather than DBNull, including in the Area row.
                If Not IsDBNull(rs.Fields("OwnerName").Value) Then
                    PropTableLst(7, i) = rs.Fields("OwnerName").Value
                Else
                    PropTableLst(7, i) = "0"
                End If
                If Not IsDBNull(rs.Fields("County").Value) Then
                    PropTableLst(8, i) = rs.Fields("County").Value
                Else
                    PropTableLst(8, i) = "0"
                End If

                If Not IsDBNull(rs.Fields("State").Value) Then
                    PropTableLst(9, i) = rs.Fields("State").Value
                Else
                    PropTableLst(9, i) = "0"
                End If
                If Not IsDBNull(rs.Fields("City").Value) Then
                    PropTableLst(10, i) = rs.Fields("City").Value
                Else
                    PropTableLst(10, i) = "0"
                End If
                If Not IsDBNull(rs.Fields("Section").Value) Then
                    PropTableLst(11, i) = rs.Fields("Section").Value
                Else
                    PropTableLst(11, i) = "0"
                End If
                If Not IsDBNull(rs.Fields("Township").Value) Then
                    PropTableLst(12, i) = rs.Fields("Township").Value
                Else
                    PropTableLst(12, i) = "0"
                End If
                If Not IsDBNull(rs.Fields("Range").Value) Then
                    PropTableLst(13, i) = rs.Fields("Range").Value
                Else
                    PropTableLst(13, i) = "0"
                End If
                If Not IsDBNull(rs.Fields("Volume").Value) Then
                    PropTableLst(14, i) = rs.Fields("Volume").Value
                Else
                    PropTableLst(14, i) = "0"
                End If
                If Not IsDBNull(rs.Fields("Page").Value) Then
                    PropTableLst(15, i) = rs.Fields("Page").Value
                Else
                    PropTableLst(15, i) = "0"
                End If
                If Not IsDBNull(rs.Fields("Survey").Value) Then
                    PropTableLst(16, i) = rs.Fields("Survey").Value
                Else
                    PropTableLst(16, i) = "0"
                End If
                If Not IsDBNull(rs.Fields("Abstract").Value) Then
                    PropTableLst(17, i) = rs.Fields("Abstract").Value
                Else
                    PropTableLst(17, i) = "0"
                End If
                If Not IsDBNull(rs.Fields("Area").Value) Then
                    PropTableLst(18, i) = rs.Fields("Area").Value
                Else
                    PropTableLst(18, i) = "0"
                End If
                ' i is both the count of stored parcels and the next column index. It advances
                ' only when a column was written, so skipped rows leave no gaps.
                i = i + 1
            ElseIf rs(0).Value >= stSta And endsta < rs(1).Value Then
                ' Reached when the span starts at or after stSta and ends past endsta. The first
                ' test has already dropped starts at or after endsta, so the start here lies below
                ' endsta.
                If rs(0).Value <= endsta Then
                    ReDim Preserve PropTableLst(18, i)
                    PropTableLst(0, i) = rs.Fields(0).Value
                    PropTableLst(1, i) = rs.Fields(1).Value
                    ' The length is clipped at endsta. For 150-260 in 100-200 it is 50, and the
                    ' roddage becomes 50 × 0.0606… ≈ 3.03, ignoring any stored roddage. Row 4
                    ' receives endsta instead of EQStation2, while row 1 keeps the unclipped end
                    ' station.
                    PropTableLst(2, i) = Math.Abs(endsta - rs.Fields(0).Value)
                    PropTableLst(3, i) = rs.Fields("EQStation1").Value
                    PropTableLst(4, i) = endsta
                    PropTableLst(5, i) = Math.Abs(endsta - rs.Fields(0).Value) * 0.0606060606060606
                    PropTableLst(6, i) = rs.Fields("PARCELNO").Value

                    If Not IsDBNull(rs.Fields("OwnerName").Value) Then
                        PropTableLst(7, i) = rs.Fields("OwnerName").Value
                    Else
                        PropTableLst(7, i) = "0"
                    End If
                    If Not IsDBNull(rs.Fields("County").Value) Then
                        PropTableLst(8, i) = rs.Fields("County").Value
                    Else
                        PropTableLst(8, i) = "0"
                    End If
                    If Not IsDBNull(rs.Fields("State").Value) Then
                        PropTableLst(9, i) = rs.Fields("State").Value
                    Else
                        PropTableLst(9, i) = "0"
                    End If
                    If Not IsDBNull(rs.Fields("City").Value) Then
                        PropTableLst(10, i) = rs.Fields("City").Value
                    Else
                        PropTableLst(10, i) = "0"
                    End If
                    If Not IsDBNull(rs.Fields("Section").Value) Then
                        PropTableLst(11, i) = rs.Fields("Section").Value
                    Else
                        PropTableLst(11, i) = "0"
                    End If
                    If Not IsDBNull(rs.Fields("Township").Value) Then
                        PropTableLst(12, i) = rs.Fields("Township").Value
                    Else
                        PropTableLst(12, i) = "0"
                    End If
                    If Not IsDBNull(rs.Fields("Range").Value) Then
                        PropTableLst(13, i) = rs.Fields("Range").Value
                    Else
                        PropTableLst(13, i) = "0"
                    End If
                    If Not IsDBNull(rs.Fields("Volume").Value) Then
                        PropTableLst(14, i) = rs.Fields("Volume").Value
                    Else
                        PropTableLst(14, i) = "0"
                    End If
                    If Not IsDBNull(rs.Fields("Page").Value) Then
                        PropTableLst(15, i) = rs.Fields("Page").Value
                    Else
                        PropTableLst(15, i) = "0"
                    End If
                    If Not IsDBNull(rs.Fields("Survey").Value) Then
                        PropTableLst(16, i) = rs.Fields("Survey").Value
                    Else
                        PropTableLst(16, i) = "0"
                    End If
                    If Not IsDBNull(rs.Fields("Abstract").Value) Then
                        PropTableLst(17, i) = rs.Fields("Abstract").Value
                    Else
                        PropTableLst(17, i) = "0"
                    End If
                    If Not IsDBNull(rs.Fields("Area").Value) Then
                        PropTableLst(18, i) = rs.Fields("Area").Value
                    Else
                        PropTableLst(18, i) = "0"
                    End If
                    i = i + 1
                End If
                'Get Property Changes on the range that Left of CL changes
            ElseIf rs(0).Value < stSta And endsta >= rs(1).Value Then
                ' Span starts before stSta and ends at or before endsta. The second test has
                ' already dropped ends at or below stSta, so the end here lies above stSta.
                If stSta <= rs(1).Value Then
                    ReDim Preserve PropTableLst(18, i)
                    PropTableLst(0, i) = rs.Fields(0).Value
                    PropTableLst(1, i) = rs.Fields(1).Value
                    ' The length is clipped at stSta, so 50-150 in 100-200 gives 50 and a roddage
                    ' of about 3.03. Unlike the end-overhang branch, rows 3 and 4 keep the
                    ' unclipped EQStation1 and EQStation2.
                    PropTableLst(2, i) = Math.Abs(rs.Fields(1).Value - stSta)
                    PropTableLst(3, i) = rs.Fields("EQStation1").Value
                    PropTableLst(4, i) = rs.Fields("EQStation2").Value
                    PropTableLst(5, i) = Math.Abs(rs.Fields(1).Value - stSta) * 0.0606060606060606
                    PropTableLst(6, i) = rs.Fields("PARCELNO").Value

                    If Not IsDBNull(rs.Fields("OwnerName").Value) Then
                        PropTableLst(7, i) = rs.Fields("OwnerName").Value
                    Else
                        PropTableLst(7, i) = "0"
                    End If
                    If Not IsDBNull(rs.Fields("County").Value) Then
                        PropTableLst(8, i) = rs.Fields("County").Value
                    Else
                        PropTableLst(8, i) = "0"
                    End If
                    If Not IsDBNull(rs.Fields("State").Value) Then
                        PropTableLst(9, i) = rs.Fields("State").Value
                    Else
                        PropTableLst(9, i) = "0"
                    End If
                    If Not IsDBNull(rs.Fields("City").Value) Then
                        PropTableLst(10, i) = rs.Fields("City").Value
                    Else
                        PropTableLst(10, i) = "0"
                    End If
                    If Not IsDBNull(rs.Fields("Section").Value) Then
                        PropTableLst(11, i) = rs.Fields("Section").Value
                    Else
                        PropTableLst(11, i) = "0"
                    End If
                    If Not IsDBNull(rs.Fields("Township").Value) Then
                        PropTableLst(12, i) = rs.Fields("Township").Value
                    Else
                        PropTableLst(12, i) = "0"
                    End If
                    If Not IsDBNull(rs.Fields("Range").Value) Then
                        PropTableLst(13, i) = rs.Fields("Range").Value
                    Else
                        PropTableLst(13, i) = "0"
                    End If
                    If Not IsDBNull(rs.Fields("Volume").Value) Then
                        PropTableLst(14, i) = rs.Fields("Volume").Value
                    Else
                        PropTableLst(14, i) = "0"
                    End If
                    If Not IsDBNull(rs.Fields("Page").Value) Then
                        PropTableLst(15, i) = rs.Fields("Page").Value
                    Else
                        PropTableLst(15, i) = "0"
                    End If
                    If Not IsDBNull(rs.Fields("Survey").Value) Then
                        PropTableLst(16, i) = rs.Fields("Survey").Value
                    Else
                        PropTableLst(16, i) = "0"
                    End If
                    If Not IsDBNull(rs.Fields("Abstract").Value) Then
                        PropTableLst(17, i) = rs.Fields("Abstract").Value
                    Else
                        PropTableLst(17, i) = "0"
                    End If
                    If Not IsDBNull(rs.Fields("Area").Value) Then
                        PropTableLst(18, i) = rs.Fields("Area").Value
                    Else
                        PropTableLst(18, i) = "0"
                    End If
                    i = i + 1
                End If
            ElseIf rs(0).Value < stSta And endsta <= rs(1).Value Then
                ' Span starts before stSta and ends past endsta, covering the whole range. An end
                ' exactly equal to endsta was already taken by the previous branch.
                ReDim Preserve PropTableLst(18, i)
                PropTableLst(0, i) = rs.Fields(0).Value
                PropTableLst(1, i) = rs.Fields(1).Value
                ' The stored length is the range width itself: 50-260 in 100-200 gives 100, and a
                ' roddage of 100 × 0.06060606060606 ≈ 6.06.
                PropTableLst(2, i) = Math.Abs(endsta - stSta)
                PropTableLst(3, i) = rs.Fields("EQStation1").Value
                PropTableLst(4, i) = rs.Fields("EQStation2").Value
                PropTableLst(5, i) = Math.Abs(endsta - stSta) * 0.06060606060606
                PropTableLst(6, i) = rs.Fields("PARCELNO").Value

                If Not IsDBNull(rs.Fields("OwnerName").Value) Then
                    PropTableLst(7, i) = rs.Fields("OwnerName").Value
                Else
                    PropTableLst(7, i) = "0"
                End If
                If Not IsDBNull(rs.Fields("County").Value) Then
                    PropTableLst(8, i) = rs.Fields("County").Value
                Else
                    PropTableLst(8, i) = "0"
                End If
                If Not IsDBNull(rs.Fields("State").Value) Then
                    PropTableLst(9, i) = rs.Fields("State").Value
                Else
                    PropTableLst(9, i) = "0"
                End If
                If Not IsDBNull(rs.Fields("City").Value) Then
                    PropTableLst(10, i) = rs.Fields("City").Value
                Else
                    PropTableLst(10, i) = "0"
                End If
                If Not IsDBNull(rs.Fields("Section").Value) Then
                    PropTableLst(11, i) = rs.Fields("Section").Value
                Else
                    PropTableLst(11, i) = "0"
                End If
                If Not IsDBNull(rs.Fields("Township").Value) Then
                    PropTableLst(12, i) = rs.Fields("Township").Value
                Else
                    PropTableLst(12, i) = "0"
                End If
                If Not IsDBNull(rs.Fields("Range").Value) Then
                    PropTableLst(13, i) = rs.Fields("Range").Value
                Else
                    PropTableLst(13, i) = "0"
                End If
                If Not IsDBNull(rs.Fields("Volume").Value) Then
                    PropTableLst(14, i) = rs.Fields("Volume").Value
                Else
                    PropTableLst(14, i) = "0"
                End If
                If Not IsDBNull(rs.Fields("Page").Value) Then
                    PropTableLst(15, i) = rs.Fields("Page").Value
                Else
                    PropTableLst(15, i) = "0"
                End If
                If Not IsDBNull(rs.Fields("Survey").Value) Then
                    PropTableLst(16, i) = rs.Fields("Survey").Value
                Else
                    PropTableLst(16, i) = "0"
                End If
                If Not IsDBNull(rs.Fields("Abstract").Value) Then
                    PropTableLst(17, i) = rs.Fields("Abstract").Value
                Else
                    PropTableLst(17, i) = "0"
                End If
                If Not IsDBNull(rs.Fields("Area").Value) Then
                    PropTableLst(18, i) = rs.Fields("Area").Value
                Else
                    PropTableLst(18, i) = "0"
                End If
                i = i + 1
            End If
            ' MoveNext follows the whole chain, so skipped rows advance the cursor too and the
            ' loop ends at EOF.
            rs.MoveNext()
        End While
        rs.Close()
        rs = Nothing
        ' State 1 is adStateOpen, so the connection is closed only if the earlier Open succeeded.
        If cn.State = 1 Then
            cn.Close()
        End If
        cn = Nothing
    End Sub

End Class
