' Reads material records through the shared ADO connection globalDbs and writes per-sheet material
' rows back through it. Every method first opens that connection from DwgDB if it is closed, then
' opens a recordset. Most methods return 0, "0" or an empty string when no row is found or an
' error occurs, rather than raising. readMatCatFT fills the shared arrays MatStasLst, MatEqStasLst
' and MatDescLst, and returns how many columns it filled. WriteSheetMaterial appends one row to
' MatBySheet. Option Strict Off lets untyped Field values be assigned to typed variables and
' compared with Doubles without explicit casts.
Option Strict Off
Option Explicit On

Partial Public Class glbUtils

    ''' <summary>
    ''' Collects the stations of one material-category table for the current alignment that fall
    ''' within the start and end station range, and returns the number of entries written. The
    ''' shared arrays keep one column per entry, and callers must use the returned count rather than
    ''' UBound, because an empty result still leaves one column.
    ''' </summary>
    Public Function readMatCatFT(ByRef MatCat As String, ByRef stSta As Double, ByRef endsta As Double, ByRef StStaEQ As Double, ByRef EndStaEQ As Double) As Integer
        Dim i As Integer
        Dim sSQL As String
        Dim rs As ADODB.Recordset = New ADODB.Recordset
        Try
            ' The category name is used as a table name, so any "]" is doubled to keep it inside
            ' the brackets. Rows are sorted by station so the arrays come out in station order.
            sSQL = "select [Station], [Comments] from [" & Replace(MatCat, "]", "]]") & "] where [AID] = " & alignID & " order by [STATION]"
            ' Each call resets the three arrays to a single column, discarding any previous
            ' contents. Columns are then added with ReDim Preserve, which can only grow the last
            ' dimension, so the entry index is the second subscript.
            ReDim MatStasLst(2, 0)
            ReDim MatEqStasLst(2, 0)
            ReDim MatDescLst(1, 0)
            If globalDbs.State = 0 Then globalDbs.Open(DwgDB)
            ' If the query returns no rows, MoveFirst raises an error and the Catch block returns
            ' 0.
            rs.Open(sSQL, globalDbs, ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockOptimistic)
            rs.MoveFirst()
            i = 0
            While Not rs.EOF
                ' A station past the end station or before the start station matches one of the
                ' first two empty branches and is skipped. For example, with start 100 and end
                ' 200, stations 250 and 50 are skipped, while stations 100, 150 and 200 reach the
                ' third branch.
                If (rs.Fields(0).Value >= endsta) And (rs.Fields(0).Value > endsta) Then
                ElseIf ((rs.Fields(0).Value < stSta) And (rs.Fields(0).Value <= stSta)) Then
                ElseIf ((rs.Fields(0).Value >= stSta) And (endsta >= rs.Fields(0).Value)) Then
                    ' A station inside the range is stored as a zero-length span: station 150
                    ' gives start 150, end 150 and length 0 in both the station and
                    ' equation-station arrays.
                    ReDim Preserve MatStasLst(2, i)
                    ReDim Preserve MatEqStasLst(2, i)
                    ReDim Preserve MatDescLst(1, i)
                    MatStasLst(0, i) = rs.Fields(0).Value
                    MatStasLst(1, i) = rs.Fields(0).Value
                    MatStasLst(2, i) = Math.Abs(rs.Fields(0).Value - rs.Fields(0).Value)
                    MatEqStasLst(0, i) = rs.Fields(0).Value
                    MatEqStasLst(1, i) = rs.Fields(0).Value
                    MatEqStasLst(2, i) = Math.Abs(rs.Fields(0).Value - rs.Fields(0).Value)
                    MatDescLst(0, i) = rs.Fields(1).Value
                    ' Row 0 keeps the raw Comments value, which may be DBNull. Row 1 substitutes
                    ' "X" when it is null.
                    If IsDBNull(rs.Fields(1).Value) Then
                        MatDescLst(1, i) = "X"
                    Else
                        MatDescLst(1, i) = rs.Fields(1).Value
                    End If
                    i = i + 1
                ElseIf ((rs.Fields(0).Value >= stSta) And (endsta < rs.Fields(0).Value)) Then
                    If rs.Fields(0).Value <= endsta Then
                        ReDim Preserve MatStasLst(2, i)
                        ReDim Preserve MatEqStasLst(2, i)
                        ReDim Preserve MatDescLst(1, i)
                        MatStasLst(0, i) = rs.Fields(0).Value
                        MatStasLst(1, i) = endsta
                        MatStasLst(2, i) = Math.Abs(endsta - rs.Fields(0).Value)
                        MatEqStasLst(0, i) = rs.Fields(0).Value
                        MatEqStasLst(1, i) = EndStaEQ
                        MatEqStasLst(2, i) = Math.Abs(endsta - rs.Fields(0).Value)
                        MatDescLst(0, i) = rs.Fields(1).Value
                        If IsDBNull(rs.Fields(1).Value) Then MatDescLst(1, i) = "X" Else MatDescLst(1, i) = rs.Fields(1).Value
                        i = i + 1
                    End If
                ElseIf ((rs.Fields(0).Value < stSta) And (endsta >= rs.Fields(0).Value)) Then
                    If stSta <= rs.Fields(0).Value Then
                        ReDim Preserve MatStasLst(2, i)
                        ReDim Preserve MatEqStasLst(2, i)
                        ReDim Preserve MatDescLst(1, i)
                        MatStasLst(0, i) = stSta
                        MatStasLst(1, i) = rs.Fields(0).Value
                        MatStasLst(2, i) = Math.Abs(rs.Fields(0).Value - stSta)
                        MatEqStasLst(0, i) = StStaEQ
                        MatEqStasLst(1, i) = rs.Fields(0).Value
                        MatEqStasLst(2, i) = Math.Abs(rs.Fields(0).Value - stSta)
                        MatDescLst(0, i) = rs.Fields(1).Value
                        If IsDBNull(rs.Fields(1).Value) Then MatDescLst(1, i) = "X" Else MatDescLst(1, i) = rs.Fields(1).Value
                        i = i + 1
                    End If
                ElseIf ((rs.Fields(0).Value < stSta) And (endsta <= rs.Fields(0).Value)) Then
                    ReDim Preserve MatStasLst(2, i)
                    ReDim Preserve MatEqStasLst(2, i)
                    ReDim Preserve MatDescLst(1, i)
                    MatStasLst(0, i) = stSta
                    MatStasLst(1, i) = endsta
                    MatStasLst(2, i) = Math.Abs(endsta - stSta)
                    MatEqStasLst(0, i) = StStaEQ
                    MatEqStasLst(1, i) = EndStaEQ
                    MatEqStasLst(2, i) = Math.Abs(endsta - stSta)
                    MatDescLst(0, i) = rs.Fields(1).Value
                    If IsDBNull(rs.Fields(1).Value) Then MatDescLst(1, i) = "X" Else MatDescLst(1, i) = rs.Fields(1).Value
                    i = i + 1
                End If
                rs.MoveNext()
            End While
            rs.Close()
            rs = Nothing
            Return i
        Catch ex As System.Exception
            ' On failure the shared connection is closed. The next call reopens it through the
            ' State = 0 check.
            If globalDbs.State = 1 Then globalDbs.Close()
            Return 0
        End Try
    End Function

    ''' <summary>
    ''' Looks up the MatEvent number for a category name. An empty name jumps past the query and
    ''' returns the default 0. A missing row or a failed read also returns 0.
    ''' </summary>
    Public Function readMatEvent(ByRef MatCat As String) As Long
        Dim sSQL As String
        Dim rs As ADODB.Recordset = New ADODB.Recordset
        Dim value As Integer
        Try
            If globalDbs.State = 0 Then globalDbs.Open(DwgDB)
            If (MatCat = vbNullString) Or (MatCat = "") Then GoTo exitfunction
            ' Single quotes in the name are doubled so it stays inside the SQL string literal.
            sSQL = "select [MatEvent] from [MatCategory] where [MatCategory] = '" & Replace(MatCat, "'", "''") & "'"
            rs.Open(sSQL, globalDbs, ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockOptimistic)
            rs.MoveFirst()
            value = rs.Fields(0).Value
            rs.Close()
            readMatEvent = value
        Catch ex As System.Exception
            ' This handler closes only the recordset and leaves the shared connection open.
            If rs.State = ADODB.ObjectStateEnum.adStateOpen Then rs.Close()
            readMatEvent = 0
        End Try
exitfunction:
    End Function

    ''' <summary>
    ''' Returns 1 when the MatCategory of material key matkey equals MatCat ignoring case (compared
    ''' through UCase), and 0 otherwise or on error.
    ''' </summary>
    Public Function MatchDef2Cat(ByRef matkey As Integer, ByRef MatCat As String) As Integer
        Try
            If globalDbs.State = 0 Then globalDbs.Open(DwgDB)
            ' A key of -1 shows a warning but does not stop the lookup. If that lookup finds no
            ' row, MoveFirst fails and the function returns 0.
            If matkey = -1 Then MsgBox("Default material for alignment not defined!", MsgBoxStyle.Critical, "Material")
            Dim sSQL As String
            Dim rs As ADODB.Recordset = New ADODB.Recordset
            sSQL = "select [MatCategory] from [MatDesc] where [MatKey] = " & matkey
            rs.Open(sSQL, globalDbs, ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockOptimistic)
            rs.MoveFirst()
            Dim defCat As String = rs.Fields(0).Value
            rs.Close()
            rs = Nothing
            If UCase(defCat) = UCase(MatCat) Then MatchDef2Cat = 1 Else MatchDef2Cat = 0
        Catch ex As System.Exception
            If globalDbs.State = 1 Then globalDbs.Close()
            MatchDef2Cat = 0
        End Try
    End Function

    ''' <summary>
    ''' Returns the MatDesc text for a material key. When the row is missing or the read fails, it
    ''' returns the empty string produced by DBNull.Value.ToString().
    ''' </summary>
    Public Function readMatdesc(ByRef matid As Integer) As String
        Try
            Dim SSQL As String
            Dim rs As ADODB.Recordset = New ADODB.Recordset
            SSQL = "select [MatDesc] from [MatDesc] where [MatKey] = " & matid
            If globalDbs.State = 0 Then globalDbs.Open(DwgDB)
            rs.Open(SSQL, globalDbs, ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockOptimistic)
            rs.MoveFirst()
            readMatdesc = rs.Fields("Matdesc").Value
            rs.Close()
            rs = Nothing
        Catch ex As System.Exception
            If globalDbs.State = 1 Then globalDbs.Close()
            readMatdesc = DBNull.Value.ToString()
        End Try
    End Function

    ''' <summary>
    ''' Returns the SYMID symbol number for a material key, using 0 both for a null column and for
    ''' any error.
    ''' </summary>
    Public Function readMatSYMID(ByRef matid As Integer) As Integer
        Dim sSQL As String
        Dim rs As ADODB.Recordset = New ADODB.Recordset
        Dim SYMID As Integer

        Try
            If globalDbs.State = 0 Then globalDbs.Open(DwgDB)
            sSQL = "select [SYMID] from [MatDesc] where [MatKey] = " & matid

            rs.Open(sSQL, globalDbs, ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockOptimistic)
            rs.MoveFirst()
            If IsDBNull(rs.Fields("SYMID").Value) Then SYMID = 0 Else SYMID = rs.Fields("SYMID").Value
            rs.Close()
            rs = Nothing
            readMatSYMID = SYMID
        Catch ex As System.Exception
            If rs.State = ADODB.ObjectStateEnum.adStateOpen Then rs.Close()
            readMatSYMID = 0
        End Try
    End Function

    ''' <summary>
    ''' Returns MatNum as text for a material key, using "0" for a null column, a missing row or an
    ''' error.
    ''' </summary>
    Public Function readMatNum(ByRef matid As Integer) As String
        Dim rs As ADODB.Recordset = New ADODB.Recordset
        Dim sSQL As String
        Dim MatNum As String

        Try
            If globalDbs.State = 0 Then globalDbs.Open(DwgDB)
            sSQL = "select [MatNum] from [MatDesc] where [MatKey] = " & matid
            rs.Open(sSQL, globalDbs, ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockOptimistic)
            rs.MoveFirst()
            If Not IsDBNull(rs.Fields("MatNum").Value) Then MatNum = rs.Fields("MatNum").Value Else MatNum = "0"
            rs.Close()
            rs = Nothing
            Return MatNum
        Catch ex As System.Exception
            If rs.State = ADODB.ObjectStateEnum.adStateOpen Then rs.Close()
            Return "0"
        End Try
    End Function

    ''' <summary>
    ''' Returns the BOMOrder column converted to a string. On error it returns an empty string, and
    ''' a null column value also ends up in the Catch path.
    ''' </summary>
    Public Function readMatBOMOrder(ByRef matid As Integer) As String
        Dim rs As ADODB.Recordset = New ADODB.Recordset
        Dim sSQL As String

        Try
            If globalDbs.State = 0 Then globalDbs.Open(DwgDB)
            sSQL = "select [BOMOrder] from [MatDesc] where [MatKey] = " & matid
            rs.Open(sSQL, globalDbs, ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockOptimistic)
            rs.MoveFirst()
            readMatBOMOrder = rs.Fields("BOMOrder").Value
            rs.Close()
            rs = Nothing
        Catch ex As System.Exception
            If rs.State = ADODB.ObjectStateEnum.adStateOpen Then rs.Close()
            readMatBOMOrder = DBNull.Value.ToString()
        End Try
    End Function

    ''' <summary>
    ''' Appends one row to MatBySheet from the given values and returns 1 on success. It returns the
    ''' default 0 without writing when matDesc or MatNum is empty, and 0 after cancelling the
    ''' pending row when an error occurs.
    ''' </summary>
    Public Function WriteSheetMaterial(ByRef Aid As Integer, ByRef SheetIndx As Integer, ByRef BSta As Double, ByRef ESta As Double, ByRef matDesc As String, ByRef MatNum As String, ByRef MatItem As Integer, ByRef matEvent As Short, ByRef QTY As Double, ByRef BStaEQ As Double, ByRef EStaEQ As Double, ByRef Cat As String, ByRef SymID As Integer) As Integer
        Dim comm As New ADODB.Recordset
        Dim sSQL As String
        Try
            If globalDbs.State = 0 Then globalDbs.Open(DwgDB)
            If matDesc = "" Then Exit Function
            If MatNum = "" Then Exit Function
            ' The whole table is opened only to get an updatable recordset for AddNew, and no rows
            ' are read from it.
            sSQL = "select * from [MatBySheet]"
            comm.Open(sSQL, globalDbs, ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockOptimistic)
            With comm
                .AddNew()
                .Fields("AID").Value = Aid
                .Fields("SID").Value = SheetIndx
                .Fields("begsta").Value = BSta
                .Fields("endsta").Value = ESta
                .Fields("MatDesc").Value = matDesc
                .Fields("MatNum").Value = MatNum
                ' MatItem is written as text through CStr.
                .Fields("MatItem").Value = CStr(MatItem)
                .Fields("MatEvent").Value = matEvent
                .Fields("Qty").Value = QTY
                .Fields("BegEqSta").Value = BStaEQ
                .Fields("endEqSta").Value = EStaEQ
                .Fields("MatCat").Value = Cat
                .Fields("SymId").Value = SymID
                .Update()
            End With
            comm.Close()
            comm = Nothing
            Return 1
        Catch
            If comm.State = ADODB.ObjectStateEnum.adStateOpen Then
                ' If AddNew has started but Update has not completed, the pending row is cancelled
                ' before closing, so the failed insert is discarded.
                If comm.EditMode <> ADODB.EditModeEnum.adEditNone Then comm.CancelUpdate()
                comm.Close()
            End If
        End Try
    End Function

End Class
