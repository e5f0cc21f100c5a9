' Loads, saves and deletes drawing-database rows for user band symbols and material tables, and
' lists the material tables for the current project type. LoadUBItems fills the shared colUBItems
' collection from UBandSyms for the current alignID and one sheet ID. WriteUBItems later writes
' each item's XDist back by its UBandSyms key, so it depends on a prior load. LoadUBItems opens
' its own connection, while the other methods use the shared globalDbs connection and open it only
' when it is closed. Errors are caught and returned as False or 0, or ignored, and are never
' rethrown.
Imports System.Data.OleDb
Imports ADODB

Partial Public Class glbUtils

    ''' <summary>
    ''' Returns True only when at least one row was read, and False on zero rows or any error.
    ''' colUBItems is replaced before the query runs, so an error mid-read leaves it holding only
    ''' the rows read so far.
    ''' </summary>
    Public Function LoadUBItems(ByRef SID As Integer) As Boolean
        Dim NewUBItem As New CUBandSym
        Dim rs As New Recordset
        Dim connect As New Connection
        Dim sSQL As String
        Dim iCnt As Integer
        Try
            colUBItems = New Collection
            NewUBItem = New CUBandSym
            If connect.State = 0 Then connect.Open(DwgDB)   'open connection to the database

            ' Ordering by Station, then Description, fixes the order of items in the 1-based
            ' colUBItems, which WriteUBItems walks by index.
            sSQL = "select * from [UBandSyms] where [AID] = " & alignID & " and [SID] = " & SID & " order by [Station],[Description]"
            rs.Open(sSQL, connect, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockOptimistic)  'Open the recordset based on sSQL from which we can add, delete and move from record to record
            iCnt = 0
            With rs
                Do While Not .EOF
                    ' DoEvents on each row keeps the window responsive while a long result set is
                    ' read.
                    System.Windows.Forms.Application.DoEvents()
                    NewUBItem = New CUBandSym
                    ' Each property is copied only when its column is not DBNull, so a null column
                    ' leaves that CUBandSym property at its default.
                    If Not IsDBNull(.Fields("UBandSyms").Value) Then NewUBItem.UBandSyms = .Fields("UBandSyms").Value
                    If Not IsDBNull(.Fields("AID").Value) Then NewUBItem.Aid = .Fields("AID").Value
                    If Not IsDBNull(.Fields("SID").Value) Then NewUBItem.SID = .Fields("SID").Value
                    If Not IsDBNull(.Fields("Station").Value) Then NewUBItem.station = .Fields("Station").Value
                    If Not IsDBNull(.Fields("Description").Value) Then NewUBItem.Description = .Fields("Description").Value
                    If Not IsDBNull(.Fields("SF").Value) Then NewUBItem.SF = .Fields("SF").Value
                    If Not IsDBNull(.Fields("StyLayer").Value) Then NewUBItem.StyLayer = .Fields("StyLayer").Value
                    If Not IsDBNull(.Fields("StyName").Value) Then NewUBItem.Name = .Fields("StyName").Value
                    If Not IsDBNull(.Fields("StyColor").Value) Then NewUBItem.stycolor = .Fields("StyColor").Value
                    If Not IsDBNull(.Fields("StyWidth").Value) Then NewUBItem.StyWidth = .Fields("StyWidth").Value
                    If Not IsDBNull(.Fields("StyAng").Value) Then NewUBItem.StyAng = .Fields("StyAng").Value
                    If Not IsDBNull(.Fields("StyFont").Value) Then NewUBItem.styfont = .Fields("StyFont").Value
                    If Not IsDBNull(.Fields("StyJust").Value) Then NewUBItem.StyJust = .Fields("StyJust").Value
                    If Not IsDBNull(.Fields("StyHeight").Value) Then NewUBItem.StyHeight = .Fields("StyHeight").Value
                    If Not IsDBNull(.Fields("Symlayer").Value) Then NewUBItem.Symlayer = .Fields("Symlayer").Value
                    If Not IsDBNull(.Fields("SymName").Value) Then NewUBItem.SymName = .Fields("SymName").Value
                    If Not IsDBNull(.Fields("SymLen").Value) Then NewUBItem.SymLen = .Fields("SymLen").Value
                    ' Name was already set from StyName above, so a non-null Name column
                    ' overwrites it, and StyName survives only when Name is null.
                    If Not IsDBNull(.Fields("Name").Value) Then NewUBItem.Name = .Fields("Name").Value
                    If Not IsDBNull(.Fields("YDist").Value) Then NewUBItem.YDist = .Fields("YDist").Value
                    If Not IsDBNull(.Fields("XDist").Value) Then NewUBItem.XDist = .Fields("XDist").Value
                    If Not IsDBNull(.Fields("YTOff").Value) Then NewUBItem.YTOff = .Fields("YTOff").Value
                    If Not IsDBNull(.Fields("TSYMID").Value) Then NewUBItem.TSymID = .Fields("TSYMID").Value
                    If Not IsDBNull(.Fields("MaxChars").Value) Then NewUBItem.MaxChars = .Fields("MaxChars").Value
                    If Not IsDBNull(.Fields("MID").Value) Then NewUBItem.MID_Renamed = .Fields("MID").Value
                    If Not IsDBNull(.Fields("CatType").Value) Then NewUBItem.CatType = .Fields("CatType").Value
                    If Not IsDBNull(.Fields("RefUBANDSYM").Value) Then NewUBItem.RefUBandSym = .Fields("RefUBANDSYM").Value
                    If Not IsDBNull(.Fields("DisplayStation").Value) Then NewUBItem.DisplayStation = .Fields("DisplayStation").Value
                    If Not IsDBNull(.Fields("MatMinLen").Value) Then NewUBItem.MatMinLen = .Fields("MatMinLen").Value
                    colUBItems.Add(NewUBItem)
                    iCnt = iCnt + 1
                    NewUBItem = Nothing
                    .MoveNext()
                Loop
                .Close()
            End With

            If connect.State = 1 Then connect.Close()
            rs = Nothing
            connect = Nothing

            LoadUBItems = False
            If iCnt > 0 Then LoadUBItems = True

            Exit Function
        Catch ex As Exception
            ' The error path also closes the connection, and the function returns False even if
            ' some rows were already added.
            If connect.State = 1 Then connect.Close()
            LoadUBItems = False
            Exit Function
        End Try
    End Function
    ''' <summary>
    ''' Sends one UPDATE per item with no transaction. If the third of five statements fails, the
    ''' first two stay written and the method returns False.
    ''' </summary>
    Public Function WriteUBItems() As Boolean
        Dim strUpdate As String
        Dim I As Integer
        Try
            If globalDbs.State = 0 Then globalDbs.Open(DwgDB)
            For I = 1 To colUBItems.Count
                System.Windows.Forms.Application.DoEvents()
                ' The invariant culture writes XDist with a period, e.g. 12.5 rather than 12,5 on
                ' a comma-decimal locale, which would break the numeric value in the SQL text.
                strUpdate = "UPDATE UBANDSYMS SET XDist = " & Convert.ToString(colUBItems(I).XDist, System.Globalization.CultureInfo.InvariantCulture) & " WHERE UBandSyms = " & colUBItems(I).UBandSyms
                globalDbs.Execute(strUpdate)
            Next
            ' Closes the shared connection afterwards, and the other methods reopen it on demand
            ' by checking State.
            If globalDbs.State = 1 Then globalDbs.Close()
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function
    'pick category and MatTable this includes only the MatTables for Profile and Plan
    Public Sub readMatTables(ByRef MatTableLst)
        ' Fills MatTableLst as a two-row array, with the category in row 0, the MATTable name in
        ' row 1, and one column per kept record.
        Dim rs As New Recordset
        Dim sSQL As String
        Dim iCnt As Integer = 0
        Try
            If globalDbs.State = 0 Then globalDbs.Open(DwgDB)                                   'open connection to Dwg DataBase
            ' The starting shape (1,0) gives one empty column. The record index sits in the last
            ' dimension because ReDim Preserve can only grow the last dimension.
            MatTableLst = New Object(1, 0) {}
            sSQL = "select [MatCategory], [MATTable] from [MatCategory] where [MatType] = " & ProjType & ";"
            rs.Open(sSQL, globalDbs, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockOptimistic)    'select all categories for profile and Plan
            If rs Is Nothing Then Exit Sub
            ' On an empty result MoveFirst is skipped, so the list keeps its one blank column.
            If Not rs.EOF Then rs.MoveFirst()
            Do While Not rs.EOF
                ' Records with a null MATTable are skipped. For example, three records where the
                ' second has a null table give columns 0 and 1, from the first and third records.
                If Not IsDBNull(rs.Fields(1).Value) Then
                    ReDim Preserve MatTableLst(1, iCnt)
                    MatTableLst(0, iCnt) = rs.Fields(0).Value
                    MatTableLst(1, iCnt) = rs.Fields(1).Value
                    iCnt = iCnt + 1
                End If
                rs.MoveNext()
            Loop
            ' globalDbs is left open. An error at any step is swallowed and leaves MatTableLst
            ' with whatever columns were filled.
            rs.Close()

        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Removes every MatBySheet row for the sheet. Returns 1 once the statement runs, or 0 if
    ''' opening the connection or executing the statement throws.
    ''' </summary>
    Public Function DeleteSheetMat(ByRef SheetID As Integer) As Integer
        Dim sSQL As String
        Try
            sSQL = "delete * from [MatBySheet] WHERE [SID] = " & SheetID
            ' SQL Server does not accept the "delete * from" form. Replacing the asterisk with a
            ' space gives "delete   from [MatBySheet] WHERE ...", which it does accept.
            If ConnectionType = BSD_DataTypes.ConnectionType.SQLServer Then sSQL = sSQL.Replace("*", " ")
            If globalDbs.State = 0 Then globalDbs.Open(DwgDB)
            globalDbs.Execute(sSQL)
            DeleteSheetMat = 1
            Exit Function
        Catch ex As Exception
            DeleteSheetMat = 0
            Exit Function
        End Try
    End Function

End Class
