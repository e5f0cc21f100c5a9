' Reads user band definitions and category event codes through the shared ADODB connection, and
' lays user band items out along a station range. readUserBands fills the shared AllUserBands
' array with one column per BAND row that matches a name. findCatType returns the MATEvent code
' for a category. SortMatData loads the items for an ID into colUBItems and gives each an XDist
' offset so that items do not overlap. It then shrinks the offsets to fit the station span before
' WriteUBItems runs. The two lookups open globalDbs from DwgDB when it is closed, and they return
' 0 on any error instead of raising it.
Partial Public Class glbUtils
    Function readUserBands(ByRef BandName As String) As Integer
        Dim rsSearch As ADODB.Recordset
        Dim sqlSearch As String
        Dim i As Object

        Try

            rsSearch = New ADODB.Recordset
            ' Single quotes in the name are doubled so it stays one SQL string literal; sorting by
            ' cat and then Priority sets the column order of the result.
            sqlSearch = "select * from [BAND] where [BName] = '" & Replace(BandName, "'", "''") & "' order by [cat] ,[Priority];"

            'Resize user bands array with no items
            ReDim AllUserBands(11, 0)

            'open Data
            If globalDbs.State = 0 Then globalDbs.Open(DwgDB)
            rsSearch.Open(sqlSearch, globalDbs, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockOptimistic)
            i = 0

            ' An empty result makes MoveFirst raise an error, so a name with no rows returns 0 and
            ' leaves AllUserBands with one empty column.
            rsSearch.MoveFirst()
            Do Until rsSearch.EOF

                'Resize user band array to current number of items
                ReDim Preserve AllUserBands(11, CInt(i))

                ' Each row is stored as a column: the row index is the last dimension, the only
                ' one ReDim Preserve can grow. Slots 0 to 11 hold the fields in the order below.
                AllUserBands(0, i) = CStr(rsSearch.Fields("BANDID").Value) 'ID
                AllUserBands(1, i) = CStr(rsSearch.Fields("BName").Value) 'Band Name
                AllUserBands(2, i) = CStr(rsSearch.Fields("CAT").Value) 'Band Category
                AllUserBands(3, i) = CStr(rsSearch.Fields("Priority").Value) 'Band Priority
                ' Appending an empty string turns a Null SymID into an empty string, so these
                ' three slots never hold Null.
                AllUserBands(4, i) = rsSearch.Fields("LSYMID").Value & ""  'Leader Text & Symbol SymID
                AllUserBands(5, i) = rsSearch.Fields("PSYMID").Value & "" 'Symbol SymID
                AllUserBands(6, i) = rsSearch.Fields("TSYMID").Value & "" 'Text SymID
                ' For Separator, Dimension, Text, Station and GVID, Null is stored as the number 0
                ' and other values as strings.
                If IsDBNull(rsSearch.Fields("Separator").Value) = True Then
                    AllUserBands(7, i) = 0
                Else
                    AllUserBands(7, i) = CStr(rsSearch.Fields("Separator").Value) 'Separator
                End If
                If IsDBNull(rsSearch.Fields("Dimension").Value) = True Then
                    AllUserBands(8, i) = 0
                Else
                    AllUserBands(8, i) = CStr(rsSearch.Fields("Dimension").Value) 'Dimension
                End If
                If IsDBNull(rsSearch.Fields("Text").Value) = True Then
                    AllUserBands(9, i) = 0
                Else
                    AllUserBands(9, i) = CStr(rsSearch.Fields("Text").Value) 'Text
                End If
                If IsDBNull(rsSearch.Fields("Station").Value) = True Then
                    AllUserBands(10, i) = 0
                Else
                    AllUserBands(10, i) = CStr(rsSearch.Fields("Station").Value) 'Station
                End If
                If IsDBNull(rsSearch.Fields("GVID").Value) = True Then
                    AllUserBands(11, i) = 0
                Else
                    AllUserBands(11, i) = CStr(rsSearch.Fields("GVID").Value) 'Unique ID For Global Variable
                End If
                rsSearch.MoveNext()
                i += 1
            Loop
            rsSearch.Close()
            readUserBands = 1

        Catch ex As Exception
            ' Any failure returns 0, and the recordset is closed if it was opened.
            If Not rsSearch Is Nothing AndAlso rsSearch.State <> ADODB.ObjectStateEnum.adStateClosed Then rsSearch.Close()
            readUserBands = 0
        End Try

    End Function

    '*Function:      findCatType
    '*Date:             6/12/98
    '*Description:   This function finds the corresponding matchline
    '*                  and linwork event associated with a category

    Function findCatType(ByRef Cat As String) As Integer
        ' Returns 0 when MATEvent is Null, when no row matches, because reading a field at EOF
        ' fails, and on any other error.
        Dim rsTables As New ADODB.Recordset 'Recordset object.
        Dim sqlTables As String
        Dim Evt As Integer
        Try

            sqlTables = "select [MATEvent] from [MatCategory] WHERE [MatCategory] = '" & Replace(Cat, "'", "''") & "'"
            'Open Database
            If globalDbs.State = 0 Then globalDbs.Open(DwgDB)
            rsTables.Open(sqlTables, globalDbs, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockOptimistic)
            'store matchline and linework information
            If IsDBNull(rsTables.Fields("MATEvent").Value) = True Then
                Evt = 0
            Else
                Evt = CInt(rsTables.Fields("MATEvent").Value)
            End If

            rsTables.Close()
            findCatType = Evt

        Catch ex As Exception
            If rsTables.State <> ADODB.ObjectStateEnum.adStateClosed Then rsTables.Close()
            findCatType = 0

        End Try

    End Function

    '*Function: SortMatData
    '*Date:     6/26/01
    '*Description:  This function takes all of the displaced info from
    '*              all the vertice and rearranges the segments to not overlap
    Function SortMatData(ByRef SID As Integer, ByRef BSta As Double, ByRef ESta As Double) As Integer
        ' NewStat holds the station of the last item whose CatType is not 1, and PrevDelta holds
        ' the running offset. MIN carries a length ratio from an item that was placed on to the
        ' items stacked after it.
        Dim MIN As Double

        Try
            Dim baseUnit As Double
            Dim MinDist As Double
            Dim needScale As Boolean
            ' When UBBestFitOff is true, items are not pushed apart and the final shrink to the
            ' span is skipped.
            needScale = US.GetSettings("AlignmentDB", "UserBands", "UBBestFitOff", True, "<DEFAULT>", "<NA>")

            Dim TScale As Double
            TScale = GroupScale
            If bViewportScale = False Then TScale = 1

            Dim Delta, PrevDelta, TotalDelta As Double
            Dim NewStat As Double
            MinDist = 0.05
            Delta = 0
            PrevDelta = 0
            TotalDelta = 0
            NewStat = BSta
            ' If loading fails, the code jumps past WriteUBItems, so nothing is written back.
            If LoadUBItems(SID) = False Then GoTo ExitSort
            For I = 1 To colUBItems.Count
                System.Windows.Forms.Application.DoEvents()
                Delta = Math.Abs(colUBItems(I).station - NewStat)
                ' MIN starts at 0, so it becomes 1 before its first use.
                If MIN = 0 Then MIN = 1
                ' Items within 0.05 of NewStat stack at the current offset. Other items get placed
                ' and need space.
                If Delta > MinDist Then
                    MIN = 1
                    ' Wrapped text needs one height per line plus one, times 1.25. For example, 25
                    ' characters with MaxChars 10 give Fix(2.5)+1 = 3, so 3.75 × TScale × SymLen
                    ' for CatType 0, or × StyHeight for other types.
                    If colUBItems(I).MaxChars <> 0 And Len(colUBItems(I).Description) > colUBItems(I).MaxChars Then
                        If colUBItems(I).CatType = 0 Then
                            baseUnit = (Fix(Len(colUBItems(I).Description) / colUBItems(I).MaxChars) + 1) * 1.25 * TScale * colUBItems(I).SymLen
                        Else
                            baseUnit = (Fix(Len(colUBItems(I).Description) / colUBItems(I).MaxChars) + 1) * 1.25 * TScale * colUBItems(I).StyHeight
                        End If
                    Else
                        If Not IsDBNull(colUBItems(I).MatMinLen) Then
                            If colUBItems(I).MatMinLen > -1 Then
                                ' A MatMinLen scaled by GroupScale that is longer than SymLen
                                ' replaces SymLen. The growth ratio goes into MIN so stacked items
                                ' that follow grow by the same amount.
                                If GroupScale * colUBItems(I).MatMinLen > colUBItems(I).SymLen Then
                                    If colUBItems(I).SymLen > 0 Then MIN = GroupScale * colUBItems(I).MatMinLen / colUBItems(I).SymLen
                                    colUBItems(I).SymLen = GroupScale * colUBItems(I).MatMinLen
                                End If
                            End If
                        End If
                        If colUBItems(I).SymLen <= 0 Then
                            baseUnit = 0.15 * TScale
                        Else
                            baseUnit = colUBItems(I).SymLen
                        End If
                    End If
                    ' A gap smaller than the space needed is pushed out. With PrevDelta 0 and
                    ' baseUnit 0.15, a gap of 0.1 gives XDist 0.15, while a gap of 0.3 keeps XDist
                    ' 0.3. CatType 1 items never advance PrevDelta.
                    If Delta < baseUnit And needScale = False Then
                        colUBItems(I).XDist = PrevDelta + baseUnit
                        If colUBItems(I).CatType <> 1 Then PrevDelta = PrevDelta + baseUnit
                    Else
                        colUBItems(I).XDist = Delta + PrevDelta
                        If colUBItems(I).CatType <> 1 Then
                            PrevDelta = PrevDelta + Delta
                            TotalDelta = TotalDelta + Delta
                        End If
                    End If
                Else
                    colUBItems(I).XDist = PrevDelta
                    If MIN <= 0 Then MIN = 1
                    ' A stacked item takes its length scaled by the last MIN set.
                    colUBItems(I).SymLen = colUBItems(I).SymLen * MIN
                End If
                If colUBItems(I).CatType <> 1 Then NewStat = colUBItems(I).station

            Next

            Dim ScaleFactor As Double
            If Math.Abs(ESta - BSta) <> 0 And needScale = False Then
                ' Offsets are shrunk only when they overrun the span. A span of 10 and a PrevDelta
                ' of 12.5 give a factor of 0.8 for every XDist.
                If PrevDelta > ESta - BSta Then
                    ScaleFactor = Math.Abs(ESta - BSta) / PrevDelta
                    baseUnit = 0.15 * TScale
                    For I = 1 To colUBItems.Count
                        System.Windows.Forms.Application.DoEvents()
                        colUBItems(I).XDist = colUBItems(I).XDist * ScaleFactor
                    Next I
                End If
            End If
            WriteUBItems()
ExitSort:

        Catch ex As Exception

        End Try
    End Function


End Class 'glbUtils
