' Reads and edits alignment and user-band data through the shared ADO connection globalDbs, which
' each function opens from DwgDB only when it finds it closed. Results go either into shared
' class-level arrays (DefAngleStasLst, DefAngleEqStasLst, DefAngleData, AllUserBandsLoc) or into a
' return value: a count, a 1/0 status flag, or a pipe-delimited string. findUBSymbol closes the
' connection when it finishes, while the others leave it open. Because every function reopens the
' connection on demand, they can be called in any order.
Imports System.Math
Imports Microsoft.VisualBasic.FileIO
Imports ADODB
Partial Public Class glbUtils
    ''' <summary>
    ''' Collects deflection-angle points of the current alignment whose station lies from stSta up
    ''' to but not including endsta, storing each point at the same index in the three shared
    ''' arrays, and returns how many it stored. Arrays are resized only when a row matches, so with
    ''' no match they keep an earlier call's contents and only the returned count says what is
    ''' valid. None of the ByRef arguments is assigned.
    ''' </summary>
    Public Function readDefAngle(ByRef stSta As Double, ByRef endsta As Double, ByRef StEqSta As Double, ByRef endeqsta As Double) As Integer
        Dim sSQL As String, rs As New ADODB.Recordset, cnt As Integer
        'Read Sta and Equ Sta and Def Angle from POINT table
        If GroupStaType = 0 Then
            ' GroupStaType 0 filters and sorts on Station, any other value on SlopeStation, so
            ' field 0 in the loop is whichever station was chosen and matches arrive in ascending
            ' order.
            sSQL = "select [Station],[EQStation],[DefAngle] from [POINT] where ([AID] = " & alignID & " and Type = 0 and [DefAngle] <> 0) order by [Station]"
        Else
            sSQL = "select [SlopeStation],[EQStation],[DefAngle] from [POINT] where ([AID] = " & alignID & " and Type = 0 and [DefAngle] <> 0) order by [SlopeStation]"
        End If
        ' Any error below jumps to label 1, including the one MoveFirst raises on an empty
        ' recordset, so no matching points also ends there.
        On Error GoTo 1
        If globalDbs.State = ObjectStateEnum.adStateClosed Then globalDbs.Open(DwgDB)
        rs.Open(sSQL, globalDbs, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockOptimistic)
        rs.MoveFirst()
        cnt = 0
        ' With stSta 100 and endsta 200, a row at 200 takes the first branch and one at 95 the
        ' second, both skipped; a row at 150 reaches the third and is stored.
        Do Until rs.EOF
            'Selected stas starts within this group
            'sta is less than the end sta of the group, but is greater than beginning of current group sta
            If rs.Fields(0).Value >= endsta Then
                'If First sta in table is  > end of group sta,  no affect on current group then
            ElseIf rs.Fields(0).Value < stSta Then
                'If First sta in table is less than 1st sta in group, and next StaGrp record is >= endsta group
                'then nothing can be affected in current group
            ElseIf rs.Fields(0).Value >= stSta And endsta >= rs.Fields(0).Value Then
                ' All three arrays grow to cnt+1 elements together and keep earlier entries, so
                ' one index always refers to the same point in each.
                ReDim Preserve DefAngleStasLst(cnt)
                ReDim Preserve DefAngleEqStasLst(cnt)
                ReDim Preserve DefAngleData(cnt)
                DefAngleStasLst(cnt) = rs.Fields(0).Value
                DefAngleEqStasLst(cnt) = rs.Fields(1).Value
                '.00' check for value in def angle table
                If IsDBNull(rs.Fields(2).Value) Then
                    ' A null deflection angle is kept as an empty string so its slot still lines
                    ' up with the station arrays.
                    DefAngleData(cnt) = ""
                Else
                    DefAngleData(cnt) = rs.Fields(2).Value
                End If
                cnt = cnt + 1
            ElseIf rs.Fields(0).Value >= stSta And endsta < rs.Fields(0).Value Then
                If rs.Fields(0).Value <= endsta Then
                    ReDim Preserve DefAngleStasLst(cnt)
                    ReDim Preserve DefAngleEqStasLst(cnt)
                    ReDim Preserve DefAngleData(cnt)
                    DefAngleStasLst(cnt) = CDbl(endsta)
                    DefAngleEqStasLst(cnt) = CDbl(endsta)
                    '.00' check for value in def angle table
                    If IsDBNull(rs.Fields(2).Value) = True Then
                        DefAngleData(cnt) = ""
                    Else
                        DefAngleData(cnt) = rs.Fields(2).Value
                    End If
                    cnt = cnt + 1
                End If
            ElseIf rs.Fields(0).Value < stSta And endsta >= rs.Fields(0).Value Then
                'Prev sta record is less than the begin group sta, but x sta is >= beginsta
                If CDbl(stSta) <= rs.Fields(0).Value Then
                    ReDim Preserve DefAngleStasLst(cnt)
                    ReDim Preserve DefAngleEqStasLst(cnt)
                    ReDim Preserve DefAngleData(cnt)
                    DefAngleStasLst(cnt) = CDbl(stSta)
                    DefAngleEqStasLst(cnt) = CDbl(stSta)
                    '.00' check for value in def angle table
                    If IsDBNull(rs.Fields(2).Value) = True Then
                        DefAngleData(cnt) = ""
                    Else
                        DefAngleData(cnt) = rs.Fields(2).Value
                    End If
                    cnt = cnt + 1
                End If
            ElseIf rs.Fields(0).Value < stSta And endsta <= rs.Fields(0).Value Then
                'Prev sta is < beginGrpSta) and current sta is >= previous sta
                ReDim Preserve DefAngleStasLst(cnt)
                ReDim Preserve DefAngleEqStasLst(cnt)
                ReDim Preserve DefAngleData(cnt)
                DefAngleStasLst(cnt) = CDbl(stSta)
                DefAngleEqStasLst(cnt) = CDbl(stSta)
                '.00' check for value in def angle table
                If IsDBNull(rs.Fields(2).Value) = True Then
                    DefAngleData(cnt) = ""
                Else
                    DefAngleData(cnt) = rs.Fields(2).Value
                End If
                cnt = cnt + 1
            End If
            rs.MoveNext()
        Loop
        rs.Close()
        ' cnt equals the number of filled slots, one past the last index written.
        Return cnt
1:
        ' Return Nothing gives 0 for an Integer, so callers see the same result for failure and
        ' for no points.
        If rs.State = ObjectStateEnum.adStateOpen Then rs.Close()
        Return Nothing
    End Function
    ''' <summary>
    ''' Deletes every user-band symbol row of one sheet; returns 1 if the statement ran and 0 if
    ''' anything threw.
    ''' </summary>
    Public Function DeleteUDBandBySht(ByRef SheetID As Integer) As Integer
        Dim sSQL As String
        Try
            sSQL = "delete * from [UBANDSYMS] WHERE [SID] = " & SheetID
            ' The string delete * from is written for Access, so for SQL Server the star is
            ' blanked to leave a plain delete from.
            If ConnectionType = BSD_DataTypes.ConnectionType.SQLServer Then sSQL = sSQL.Replace("*", " ")
            If globalDbs.State = ObjectStateEnum.adStateClosed Then globalDbs.Open(DwgDB)
            globalDbs.Execute(sSQL)
            Return 1
        Catch ex As Exception
            Return 0
        End Try
    End Function
    ''' <summary>
    ''' Looks up one symbol by SYMID and returns name|layer|length|text, or an empty string when no
    ''' row matches or an error occurs.
    ''' </summary>
    Public Function findUBSymbol(ByRef SymID As Integer) As String
        'Read UBAND symbol from database and set Symbol,SymLayer,SymLen,SymText
        On Error GoTo 1
        Dim rs As New ADODB.Recordset, sSQL, SymName As String, SymLayer As String
        Dim SymLen As String, SymText As String
        findUBSymbol = ""
        sSQL = "select * from [symbol] WHERE [SYMID] = " & SymID
        If globalDbs.State = ObjectStateEnum.adStateClosed Then globalDbs.Open(DwgDB)
        rs.Open(sSQL, globalDbs, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockOptimistic)
        ' Each row overwrites the result, so if several rows share the id the last one wins.
        Do Until rs.EOF
            ' A null symbol name yields the fallback record "|0|0.125| " regardless of the other
            ' columns.
            If IsDBNull(rs.Fields("SYM_Name").Value) Then
                SymName = ""
                SymLayer = "0"
                SymText = " "
                SymLen = "0.125"
            Else
                ' Path and name are joined with no separator added between them.
                SymName = rs.Fields("SYM_Path").Value & rs.Fields("SYM_Name").Value
                If IsDBNull(rs.Fields("SYM_Layer").Value) Then : SymLayer = "0"
                Else : SymLayer = rs.Fields("SYM_Layer").Value : End If
                If IsDBNull(rs.Fields("SYM_Len").Value) Then : SymLen = "0.12"
                Else : SymLen = Round(rs.Fields("SYM_Len").Value, 6) : End If
                ' Null or empty text becomes one space, so a symbol named S1 with no path, layer,
                ' length or text returns "S1|0|0.12| ".
                If IsDBNull(rs.Fields("SYM_Text").Value) Then : SymText = " "
                ElseIf rs.Fields("SYM_Text").Value = "" Then : SymText = " "
                Else : SymText = rs.Fields("SYM_Text").Value : End If
            End If
            findUBSymbol = SymName & "|" & SymLayer & "|" & SymLen & "|" & SymText
            rs.MoveNext()
        Loop
        rs.Close()
        ' Unlike the other functions here, this one closes the shared connection; the next caller
        ' reopens it.
        If globalDbs.State = ObjectStateEnum.adStateOpen Then globalDbs.Close()
        Exit Function
1:
        ' Errors are shown in a modal message box before the empty result is returned.
        MsgBox(Err.Description, MsgBoxStyle.ApplicationModal)
        If rs.State = ObjectStateEnum.adStateOpen Then rs.Close()
        If globalDbs.State = ObjectStateEnum.adStateOpen Then globalDbs.Close()
        findUBSymbol = ""
    End Function
    ''' <summary>
    ''' Loads every used user band of border BID into AllUserBandsLoc, one column per band, and
    ''' returns 1 on success or 0 when there are no rows or an exception occurs.
    ''' </summary>
    Public Function readUserBandsLocByBdr(ByRef BID As Integer) As Integer
        Dim found As Boolean
        Dim rs As New ADODB.Recordset, sSQL As String, cnt As Object
        Try
            'order userbands by priority instead of BName
            sSQL = "select * from [UserDefBand] where (([Used]=True)) and ([BID] = " & BID & ")"
            sSQL = "SELECT UserDefBand.* FROM UserDefBand INNER JOIN [BAND] ON UserDefBand.BName = [BAND].BName Where (((UserDefBand.[Used]) = True) And ((UserDefBand.[BID]) = " & BID & ")) oRDER BY [BAND].Priority"
            ' This is the query that runs: it joins BAND to order bands by Priority, then by
            ' DrawGrid, and the left join keeps bands that have no GVTable match.
            sSQL = "SELECT UserDefBand.* FROM (UserDefBand INNER JOIN [BAND] ON UserDefBand.BName = [BAND].BName) LEFT JOIN GVTable ON [BAND].GVID = GVTable.GVID Where (((UserDefBand.[Used]) = True) And ((UserDefBand.[BID]) = " & BID & "))ORDER BY [BAND].Priority, GVTable.DrawGrid"
            If ConnectionType = BSD_DataTypes.ConnectionType.SQLServer Then
                ' SQL Server stores booleans as bits, so True and False are rewritten as 1 and 0.
                sSQL = sSQL.Replace("False", 0).Replace("True", 1)
            End If
            ' Resetting the array to a single empty column clears bands left by an earlier call.
            ReDim AllUserBandsLoc(11, 0)
            If globalDbs.State = ObjectStateEnum.adStateClosed Then globalDbs.Open(DwgDB)
            rs.Open(sSQL, globalDbs, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockOptimistic)
            cnt = 0
            Dim k As Integer, index As Integer = 0
            ' With no rows the function exits through label 2 and returns the default 0, leaving
            ' the one empty column in place.
            If rs.RecordCount < 1 Then MsgBox("No Userbands") : rs.Close() : GoTo 2
            Do Until rs.EOF
                found = False
                ' The joins can repeat a UDBID, so the ids already stored are scanned and only the
                ' first occurrence is kept: rows 5, 5, 7 give cnt 2.
                For k = 1 To CInt(cnt)
                    If AllUserBandsLoc(0, k - 1) = rs.Fields("UDBID").Value Then
                        found = True : Exit For
                    End If
                Next
                If found = False Then
                    ' ReDim Preserve can only resize the last dimension, which is why bands are
                    ' columns and the twelve attributes are rows 0 to 11.
                    ReDim Preserve AllUserBandsLoc(11, CInt(cnt))
                    AllUserBandsLoc(0, cnt) = rs.Fields("UDBID").Value
                    AllUserBandsLoc(1, cnt) = rs.Fields("BID").Value
                    AllUserBandsLoc(2, cnt) = rs.Fields("BName").Value
                    AllUserBandsLoc(3, cnt) = rs.Fields("YDist").Value
                    AllUserBandsLoc(4, cnt) = rs.Fields("Height").Value
                    If Not IsDBNull(rs.Fields("Title").Value) Then
                        AllUserBandsLoc(5, cnt) = rs.Fields("Title").Value
                    Else : AllUserBandsLoc(5, cnt) = "." : End If
                    If Not IsDBNull(rs.Fields("Font").Value) Then
                        AllUserBandsLoc(6, cnt) = rs.Fields("Font").Value
                    Else : AllUserBandsLoc(6, cnt) = US.Default_Font : End If
                    AllUserBandsLoc(7, cnt) = rs.Fields("ShowTitle").Value
                    AllUserBandsLoc(8, cnt) = rs.Fields("LineAbove").Value
                    AllUserBandsLoc(9, cnt) = rs.Fields("LineBelow").Value
                    If Not IsDBNull(rs.Fields("TitleLayer").Value) Then
                        AllUserBandsLoc(10, cnt) = rs.Fields("TitleLayer").Value
                    Else : AllUserBandsLoc(10, cnt) = "0" : End If
                    If Not IsDBNull(rs.Fields("TextHt").Value) Then
                        AllUserBandsLoc(11, cnt) = rs.Fields("TextHt").Value
                    Else : AllUserBandsLoc(11, cnt) = "0.12" : End If
                    cnt += 1
                End If
                rs.MoveNext()
            Loop
            rs.Close()
            Return 1
2:          Exit Function
        Catch ex As Exception
            If rs.State = ObjectStateEnum.adStateOpen Then rs.Close()
            Return 0
        End Try
    End Function

End Class
