' Runs SQL through OleDb, choosing the align database or the seed database by the forseed flag.
' Each query first passes through ProcessQuery, which rewrites it when the global connection type
' is SQL Server. CreateDatatable returns a filled DataTable, and ExecuteQuery returns the
' affected-row count. GetConnection builds an unopened connection. Exceptions are caught and
' dropped, so callers get an empty table or zero.
Imports ACA = Autodesk.AutoCAD.ApplicationServices
Imports System.Data.OleDb
Imports System.Data

Public Class clsMain

    Shared Function CreateDatatable(sqlstr As String, Optional forseed As Boolean = False, Optional theconnection As OleDbConnection = Nothing) As DataTable
        sqlstr = ProcessQuery(sqlstr)
        Dim dtt As New DataTable, connection As OleDbConnection = Nothing
        Try

            If IsNothing(theconnection) Then
                If Not forseed Then connection = New OleDbConnection(Skyline_Globals.AlignDB) Else connection = New OleDbConnection(Globals.SeedConnectionString)
            Else
                connection = theconnection
            End If
            Dim dt As New DataTable
            Dim da As New OleDb.OleDbDataAdapter(sqlstr, connection)
            ' A caller-supplied connection is opened here if it is closed, but the Finally block
            ' closes only a connection this method created, so the caller keeps ownership of its
            ' own.
            If connection.State = ConnectionState.Closed Then connection.Open()
            da.Fill(dt)
            dtt = dt
        Catch ex As OleDb.OleDbException

        Catch ex As Exception

        Finally
            If IsNothing(theconnection) AndAlso connection IsNot Nothing Then connection.Close()
        End Try
        Return dtt
    End Function
    Private Shared Function ProcessQuery(query As String) As String
        Dim str As String = query
        If Skyline_Globals.ConnectionType = BSD_DataTypes.ConnectionType.SQLServer Then
            ' Even-indexed parts lie outside single-quoted literals, so only they are uppercased
            ' and rewritten; for example "select a from t where b = true and c = 'true'" becomes
            ' "SELECT A FROM T WHERE B = 1 AND C = 'true'".
            Dim parts() As String = str.Split("'"c)
            For i As Integer = 0 To parts.Length - 1 Step 2
                parts(i) = parts(i).ToUpper.Replace("TRUE", "1").Replace("FALSE", "0").Replace("UCASE", "UPPER").Replace("LCASE", "LOWER")
            Next
            str = String.Join("'", parts)
        End If
        Return str
    End Function
    Shared Function GetConnection(forseed As Boolean) As OleDbConnection
        Dim connection As OleDbConnection = Nothing
        Try
            ' Unlike the other two methods, the non-seed case here uses ProjectConnectionString
            ' rather than AlignDB.
            If Not forseed Then connection = New OleDbConnection(Globals.ProjectConnectionString) Else connection = New OleDbConnection(Globals.SeedConnectionString)
        Catch ex As Exception

        Finally

        End Try
        Return connection
    End Function
    Shared Function ExecuteQuery(sqlstr As String, Optional forseed As Boolean = False) As Object
        sqlstr = ProcessQuery(sqlstr)
        Dim retv = 0
        Dim connection As OleDbConnection = Nothing
        Try
            If Not forseed Then connection = New OleDbConnection(Skyline_Globals.AlignDB) Else connection = New OleDbConnection(Globals.SeedConnectionString)
            Using connection
                connection.Open()
                Dim comm As New OleDbCommand(sqlstr, connection)
                ' If opening or executing throws, retv keeps its initial 0.
                retv = comm.ExecuteNonQuery
            End Using
        Catch ex As Exception
            Dim msg As String = ex.Message
        Finally
            If connection IsNot Nothing Then connection.Close()
        End Try
        Return retv
    End Function
End Class
