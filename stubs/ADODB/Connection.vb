' Stand-in for the ADODB COM interop (ADO 2.x): Connection, over a SQLite file (see SqliteBridge).
Namespace ADODB

    Public Class Connection
        Private _cs As String = ""
        Private _db As SqliteConnection

        Public Property CommandTimeout As Integer = 30
        Public Property ConnectionTimeout As Integer = 15
        ''' <summary>Rows changed by this connection's last Execute.</summary>
        Public Property RecordsAffected As Integer

        Public Property ConnectionString As String
            Get
                If _db IsNot Nothing Then Return SqliteBridge.ExpandedConnectionString(_cs)
                Return _cs
            End Get
            Set(value As String)
                If _db IsNot Nothing Then Throw SqliteBridge.AdoError("Operation is not allowed when the object is open.")
                _cs = If(value, "")
            End Set
        End Property

        Public ReadOnly Property State As Integer
            Get
                Return If(_db Is Nothing, ObjectStateEnum.adStateClosed, ObjectStateEnum.adStateOpen)
            End Get
        End Property

        ''' <summary>
        ''' UserID, Password and Options are ignored in this stub, unlike ADO, which passes the
        ''' credentials to the provider and honours adAsyncConnect.
        ''' </summary>
        Public Sub Open(Optional ConnectionString As String = "", Optional UserID As String = "", Optional Password As String = "", Optional Options As Integer = ConnectOptionEnum.adConnectUnspecified)
            If _db IsNot Nothing Then Throw SqliteBridge.AdoError("Operation is not allowed when the object is open.")
            If Not String.IsNullOrEmpty(ConnectionString) Then _cs = ConnectionString
            _db = SqliteBridge.OpenDatabase(_cs)
        End Sub

        Public Sub Close()
            If _db Is Nothing Then Throw SqliteBridge.AdoError("Operation is not allowed when the object is closed.")
            _db.Close()
            _db.Dispose()
            _db = Nothing
        End Sub

        Friend ReadOnly Property Database As SqliteConnection
            Get
                If _db Is Nothing Then Throw SqliteBridge.AdoError("Operation is not allowed when the object is closed.")
                Return _db
            End Get
        End Property

        ''' <summary>Runs a statement. A row-returning statement gives an open, read-only Recordset; any other a closed one.</summary>
        Public Function Execute(CommandText As String, Optional ByRef RecordsAffected As Object = Nothing, Optional Options As Integer = -1) As Recordset
            Return ExecuteWith(CommandText, Nothing, RecordsAffected)
        End Function

        Friend Function ExecuteWith(CommandText As String, values As IEnumerable(Of KeyValuePair(Of String, Object)), ByRef RecordsAffected As Object) As Recordset
            Dim rs As New Recordset
            If Regex.IsMatch(If(CommandText, ""), "^\s*\(*\s*(SELECT|PRAGMA|WITH)\b", RegexOptions.IgnoreCase) Then
                rs.OpenOn(Me, CommandText, values, CursorTypeEnum.adOpenForwardOnly, LockTypeEnum.adLockReadOnly)
                RecordsAffected = 0
            Else
                Dim n = SqliteBridge.ExecuteNonQuery(Database, CommandText, values)
                Me.RecordsAffected = n
                RecordsAffected = n
            End If
            Return rs
        End Function

        Public Function OpenSchema(Schema As SchemaEnum, Optional Restrictions As Object = Nothing, Optional SchemaID As Object = Nothing) As Recordset
            Dim r As Object() = If(TryCast(Restrictions, Object()), New Object() {})
            Dim pick = Function(i As Integer) As String
                           If i < r.Length AndAlso r(i) IsNot Nothing AndAlso Not TypeOf r(i) Is DBNull Then Return CStr(r(i))
                           Return Nothing
                       End Function
            Dim dt As DataTable
            Select Case Schema
                Case SchemaEnum.adSchemaTables : dt = SqliteBridge.TablesSchema(Database, pick(2), pick(3))
                Case SchemaEnum.adSchemaColumns : dt = SqliteBridge.ColumnsSchema(Database, pick(2), pick(3))
                Case Else : Throw SqliteBridge.AdoError("Object or provider is not capable of performing requested operation.")
            End Select
            Dim rs As New Recordset
            rs.OpenOnTable(dt)
            Return rs
        End Function
    End Class

    Public Class ConnectionClass
        Inherits Connection
    End Class
End Namespace
