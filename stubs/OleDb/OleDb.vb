' Stand-in for System.Data.OleDb (Mono's throws NotImplementedException): connections, commands and adapters over the same SQLite files and SQL translation as the ADODB stand-in.
Imports System.Collections
Imports System.ComponentModel
Imports System.Data.Common
Imports System.Globalization
Imports Mono.Data.Sqlite

Namespace Global.System.Data.OleDb

    Public Class OleDbConnection
        Inherits Component
        Private _db As SqliteConnection

        Public Sub New()
        End Sub

        Public Sub New(connectionString As String)
            Me.ConnectionString = connectionString
        End Sub

        Public Property ConnectionString As String = ""
        ''' <summary>
        ''' This property and CommandTimeout on the command are settable here and nothing reads
        ''' them. In OleDb, ConnectionTimeout is read-only and comes from the connection string.
        ''' </summary>
        Public Property ConnectionTimeout As Integer = 15

        Public ReadOnly Property State As ConnectionState
            Get
                Return If(_db Is Nothing, ConnectionState.Closed, ConnectionState.Open)
            End Get
        End Property

        Public ReadOnly Property DataSource As String
            Get
                Return ADODB.SqliteBridge.ParseConnectionString(ConnectionString).Where(Function(kv) kv.Key.Equals("Data Source", StringComparison.OrdinalIgnoreCase)).Select(Function(kv) kv.Value).FirstOrDefault()
            End Get
        End Property

        Public Sub Open()
            If _db IsNot Nothing Then Throw New InvalidOperationException("The connection was not closed. The connection's current state is open.")
            Try
                _db = ADODB.SqliteBridge.OpenDatabase(ConnectionString)
            Catch ex As Exception
                Throw New OleDbException(ex.Message, ex)
            End Try
        End Sub

        Public Sub Close()
            If _db Is Nothing Then Return
            _db.Close()
            _db.Dispose()
            _db = Nothing
        End Sub

        Protected Overrides Sub Dispose(disposing As Boolean)
            If disposing Then Close()
            MyBase.Dispose(disposing)
        End Sub

        Friend ReadOnly Property Database As SqliteConnection
            Get
                If _db Is Nothing Then Throw New InvalidOperationException("The connection is not open.")
                Return _db
            End Get
        End Property

        ''' <summary>
        ''' With no name, this stub lists only Tables and Columns. OleDb's MetaDataCollections lists
        ''' many more collections.
        ''' </summary>
        Public Function GetSchema() As DataTable
            Return GetSchema("MetaDataCollections")
        End Function

        ''' <summary>"Tables" and "Columns" in OleDb's shape; restrictions are {catalog, schema, table, type|column}.</summary>
        Public Function GetSchema(collectionName As String, Optional restrictionValues As String() = Nothing) As DataTable
            ' Only the table-name and type/column restrictions (indexes 2 and 3) are used. The
            ' catalog and schema values are ignored, whereas OleDb filters by them too.
            Dim r = If(restrictionValues, New String() {})
            Dim pick = Function(i As Integer) If(i < r.Length, r(i), Nothing)
            Select Case If(collectionName, "").ToUpperInvariant()
                Case "TABLES" : Return ADODB.SqliteBridge.TablesSchema(Database, pick(2), pick(3))
                Case "COLUMNS" : Return ADODB.SqliteBridge.ColumnsSchema(Database, pick(2), pick(3))
                Case "METADATACOLLECTIONS"
                    Dim dt As New DataTable("MetaDataCollections")
                    dt.Columns.Add("CollectionName", GetType(String))
                    dt.Rows.Add("Tables") : dt.Rows.Add("Columns")
                    Return dt
            End Select
            Throw New ArgumentException("The requested collection (" & collectionName & ") is not defined.")
        End Function

        Public Function GetOleDbSchemaTable(schema As Guid, restrictions As Object()) As DataTable
            Dim r = If(restrictions, New Object() {})
            Dim pick = Function(i As Integer) As String
                           If i < r.Length AndAlso r(i) IsNot Nothing AndAlso Not TypeOf r(i) Is DBNull Then Return CStr(r(i))
                           Return Nothing
                       End Function
            ' Only the Tables and Columns rowsets are answered, and any other schema Guid throws.
            ' As in GetSchema, the catalog and schema restrictions are ignored.
            If schema = OleDbSchemaGuid.Tables Then Return ADODB.SqliteBridge.TablesSchema(Database, pick(2), pick(3))
            If schema = OleDbSchemaGuid.Columns Then Return ADODB.SqliteBridge.ColumnsSchema(Database, pick(2), pick(3))
            Throw New ArgumentException("The schema rowset is not supported by the provider.")
        End Function
    End Class

    Friend Class OleDbCommand
        Inherits Component

        Public Sub New()
        End Sub

        Public Sub New(cmdText As String)
            CommandText = cmdText
        End Sub

        Public Sub New(cmdText As String, connection As OleDbConnection)
            CommandText = cmdText
            Me.Connection = connection
        End Sub

        Public Property CommandText As String = ""
        Public Property CommandType As CommandType = CommandType.Text
        Public Property CommandTimeout As Integer = 30
        Public Property Connection As OleDbConnection
        Public ReadOnly Property Parameters As New OleDbParameterCollection

        Private Function Db(what As String) As SqliteConnection
            If Connection Is Nothing OrElse Connection.State <> ConnectionState.Open Then Throw New InvalidOperationException(what & " requires an open and available Connection. The connection's current state is closed.")
            Return Connection.Database
        End Function

        Friend Function Text() As String
            If CommandType = CommandType.TableDirect Then Return "SELECT * FROM " & ADODB.SqliteBridge.Bracket(CommandText)
            Return CommandText
        End Function

        Public Function ExecuteNonQuery() As Integer
            Dim cn = Db("ExecuteNonQuery")
            Try
                Return ADODB.SqliteBridge.ExecuteNonQuery(cn, Text(), Parameters.Values())
            Catch ex As Exception
                Throw New OleDbException(ex.Message, ex)
            End Try
        End Function

        Public Function ExecuteScalar() As Object
            Dim dt = ExecuteTable("ExecuteScalar")
            If dt.Rows.Count = 0 OrElse dt.Columns.Count = 0 Then Return Nothing
            Return dt.Rows(0)(0)
        End Function

        Public Function ExecuteReader() As OleDbDataReader
            ' The whole result is read into memory before the reader is returned. Its rows
            ' therefore stay readable after the connection closes, whereas OleDb's reader streams
            ' from an open connection.
            Return New OleDbDataReader(ExecuteTable("ExecuteReader"))
        End Function

        Public Function ExecuteReader(behavior As CommandBehavior) As OleDbDataReader
            Dim rd = ExecuteReader()
            If (behavior And CommandBehavior.CloseConnection) <> 0 Then rd.CloseWith = Connection
            Return rd
        End Function

        Friend Function ExecuteTable(what As String) As DataTable
            Dim cn = Db(what)
            Try
                Return ADODB.SqliteBridge.Query(cn, Text(), Parameters.Values())
            Catch ex As Exception
                Throw New OleDbException(ex.Message, ex)
            End Try
        End Function
    End Class

    Friend Class OleDbParameter
        Public Sub New()
        End Sub

        Public Sub New(name As String, value As Object)
            ParameterName = name
            Me.Value = value
        End Sub

        Public Property ParameterName As String = ""
        Public Property Value As Object
        ''' <summary>
        ''' Direction, Size and IsNullable are stored but never used, and only Value reaches the
        ''' SQL. Output and return parameters never get a value back, unlike OleDb.
        ''' </summary>
        Public Property Direction As ParameterDirection = ParameterDirection.Input
        Public Property Size As Integer
        Public Property IsNullable As Boolean
    End Class

    Friend Class OleDbParameterCollection
        Implements IEnumerable
        Private ReadOnly _list As New List(Of OleDbParameter)

        Public Function AddWithValue(parameterName As String, value As Object) As OleDbParameter
            Return Add(New OleDbParameter(parameterName, value))
        End Function

        Public Function Add(value As OleDbParameter) As OleDbParameter
            _list.Add(value)
            Return value
        End Function

        Public Sub Clear()
            _list.Clear()
        End Sub

        Public ReadOnly Property Count As Integer
            Get
                Return _list.Count
            End Get
        End Property

        Default Public ReadOnly Property Item(index As Integer) As OleDbParameter
            Get
                Return _list(index)
            End Get
        End Property

        Default Public ReadOnly Property Item(parameterName As String) As OleDbParameter
            Get
                ' An unknown name throws InvalidOperationException from First. OleDb's collection
                ' throws IndexOutOfRangeException.
                Return _list.First(Function(p) String.Equals(p.ParameterName, parameterName, StringComparison.OrdinalIgnoreCase))
            End Get
        End Property

        Friend Function Values() As List(Of KeyValuePair(Of String, Object))
            Return _list.Select(Function(p) New KeyValuePair(Of String, Object)("", p.Value)).ToList()
        End Function

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return _list.GetEnumerator()
        End Function
    End Class

    ''' <summary>A forward reader over a result read in full.</summary>
    Friend Class OleDbDataReader
        Implements IDisposable
        Private ReadOnly _rd As DataTableReader
        Private ReadOnly _hasRows As Boolean
        Friend CloseWith As OleDbConnection

        Friend Sub New(dt As DataTable)
            _rd = dt.CreateDataReader()
            _hasRows = dt.Rows.Count > 0
        End Sub

        Public Function Read() As Boolean
            Return _rd.Read()
        End Function

        Public ReadOnly Property HasRows As Boolean
            Get
                Return _hasRows
            End Get
        End Property

        Public ReadOnly Property FieldCount As Integer
            Get
                Return _rd.FieldCount
            End Get
        End Property

        Default Public ReadOnly Property Item(i As Integer) As Object
            Get
                Return _rd(i)
            End Get
        End Property

        Default Public ReadOnly Property Item(name As String) As Object
            Get
                Return _rd(name)
            End Get
        End Property

        Public Function GetName(i As Integer) As String
            Return _rd.GetName(i)
        End Function

        Public Function GetOrdinal(name As String) As Integer
            Return _rd.GetOrdinal(name)
        End Function

        Public Function GetValue(i As Integer) As Object
            Return _rd.GetValue(i)
        End Function

        Public Function IsDBNull(i As Integer) As Boolean
            Return _rd.IsDBNull(i)
        End Function

        ''' <summary>
        ''' The typed getters convert with Convert, so a column of another type is converted rather
        ''' than refused, and DBNull comes back as an empty string. OleDb's reader throws
        ''' InvalidCastException in both cases.
        ''' </summary>
        Public Function GetString(i As Integer) As String
            Return Convert.ToString(_rd.GetValue(i))
        End Function

        Public Function GetInt32(i As Integer) As Integer
            Return Convert.ToInt32(_rd.GetValue(i))
        End Function

        Public Function GetDouble(i As Integer) As Double
            Return Convert.ToDouble(_rd.GetValue(i))
        End Function

        Public Function GetBoolean(i As Integer) As Boolean
            Return Convert.ToBoolean(_rd.GetValue(i))
        End Function

        Public Function GetDateTime(i As Integer) As DateTime
            Return Convert.ToDateTime(_rd.GetValue(i))
        End Function

        Public Sub Close()
            _rd.Close()
            If CloseWith IsNot Nothing Then CloseWith.Close()
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            Close()
        End Sub
    End Class

    Friend Class OleDbDataAdapter
        Inherits Component

        Public Sub New()
        End Sub

        Public Sub New(selectCommand As OleDbCommand)
            Me.SelectCommand = selectCommand
        End Sub

        Public Sub New(selectCommandText As String, selectConnection As OleDbConnection)
            SelectCommand = New OleDbCommand(selectCommandText, selectConnection)
        End Sub

        Public Sub New(selectCommandText As String, selectConnectionString As String)
            SelectCommand = New OleDbCommand(selectCommandText, New OleDbConnection(selectConnectionString))
        End Sub

        Public Property SelectCommand As OleDbCommand

        Public Function Fill(dataTable As DataTable) As Integer
            Return Merge(dataTable, RunSelect())
        End Function

        Public Function Fill(dataSet As DataSet) As Integer
            Return Fill(dataSet, "Table")
        End Function

        Public Function Fill(dataSet As DataSet, srcTable As String) As Integer
            Return Merge(TableIn(dataSet, srcTable), RunSelect())
        End Function

        ''' <summary>Copies an ADO Recordset from its current record to EOF; the Recordset stays open.</summary>
        Public Function Fill(dataTable As DataTable, ADODBRecordSet As Object) As Integer
            Return Merge(dataTable, FromRecordset(ADODBRecordSet))
        End Function

        Public Function Fill(dataSet As DataSet, ADODBRecordSet As Object, srcTable As String) As Integer
            Return Merge(TableIn(dataSet, srcTable), FromRecordset(ADODBRecordSet))
        End Function

        Private Shared Function TableIn(ds As DataSet, name As String) As DataTable
            If String.IsNullOrEmpty(name) Then name = "Table"
            If Not ds.Tables.Contains(name) Then ds.Tables.Add(name)
            Return ds.Tables(name)
        End Function

        Private Function RunSelect() As DataTable
            If SelectCommand Is Nothing OrElse SelectCommand.Connection Is Nothing Then Throw New InvalidOperationException("The SelectCommand property has not been initialized before calling 'Fill'.")
            Dim cn = SelectCommand.Connection
            Dim opened = cn.State = ConnectionState.Closed
            If opened Then cn.Open()
            Try
                Return SelectCommand.ExecuteTable("Fill")
            Finally
                If opened Then cn.Close()
            End Try
        End Function

        Private Shared Function FromRecordset(o As Object) As DataTable
            Dim rs = TryCast(o, ADODB.Recordset)
            If rs Is Nothing Then Throw New ArgumentException("Object is not an ADODB.RecordSet or an ADODB.Record.", "ADODBRecordSet")
            Dim dt As New DataTable
            Dim n = rs.Fields.Count
            Dim rows As New List(Of Object())
            Do While Not rs.EOF
                Dim vals(n - 1) As Object
                For i = 0 To n - 1
                    vals(i) = rs.Fields(i).Value
                Next
                rows.Add(vals)
                rs.MoveNext()
            Loop
            For i = 0 To n - 1
                Dim f = rs.Fields(i)
                Dim t = ClrType(f.Type)
                If t Is GetType(Object) Then
                    Dim col = i
                    Dim seen = rows.Select(Function(r) r(col)).Where(Function(v) v IsNot Nothing AndAlso Not TypeOf v Is DBNull).Select(Function(v) v.GetType()).Distinct().ToList()
                    If seen.Count = 1 Then t = seen(0)
                End If
                Dim name = f.Name, c = name, k = 1
                Do While dt.Columns.Contains(c) : c = name & k : k += 1 : Loop
                dt.Columns.Add(c, t)
            Next
            For Each vals In rows
                dt.Rows.Add(vals.Select(Function(v, i) Fit(v, dt.Columns(i).DataType)).ToArray())
            Next
            Return dt
        End Function

        Private Shared Function ClrType(t As ADODB.DataTypeEnum) As Type
            Select Case t
                Case ADODB.DataTypeEnum.adVarWChar, ADODB.DataTypeEnum.adLongVarWChar, ADODB.DataTypeEnum.adVarChar, ADODB.DataTypeEnum.adLongVarChar, ADODB.DataTypeEnum.adWChar, ADODB.DataTypeEnum.adChar, ADODB.DataTypeEnum.adBSTR : Return GetType(String)
                Case ADODB.DataTypeEnum.adInteger : Return GetType(Integer)
                Case ADODB.DataTypeEnum.adSmallInt : Return GetType(Short)
                Case ADODB.DataTypeEnum.adUnsignedTinyInt, ADODB.DataTypeEnum.adTinyInt : Return GetType(Byte)
                Case ADODB.DataTypeEnum.adBigInt : Return GetType(Long)
                Case ADODB.DataTypeEnum.adDouble : Return GetType(Double)
                Case ADODB.DataTypeEnum.adSingle : Return GetType(Single)
                Case ADODB.DataTypeEnum.adCurrency, ADODB.DataTypeEnum.adDecimal, ADODB.DataTypeEnum.adNumeric : Return GetType(Decimal)
                Case ADODB.DataTypeEnum.adDate, ADODB.DataTypeEnum.adDBDate, ADODB.DataTypeEnum.adDBTimeStamp : Return GetType(DateTime)
                Case ADODB.DataTypeEnum.adBoolean : Return GetType(Boolean)
            End Select
            Return GetType(Object)
        End Function

        Private Shared Function Fit(v As Object, t As Type) As Object
            If v Is Nothing OrElse TypeOf v Is DBNull OrElse t Is GetType(Object) OrElse v.GetType() Is t Then Return If(v, DBNull.Value)
            Try
                Return Convert.ChangeType(v, t, CultureInfo.CurrentCulture)
            Catch
                ' A value that will not convert is stored as DBNull without notice. The real
                ' adapter reports the row through FillError and throws if no handler continues.
                Return DBNull.Value
            End Try
        End Function

        ' Adds the rows of src to dest, adding the columns dest lacks and matching the others by name.
        Private Shared Function Merge(dest As DataTable, src As DataTable) As Integer
            For Each c As DataColumn In src.Columns
                If Not dest.Columns.Contains(c.ColumnName) Then dest.Columns.Add(c.ColumnName, c.DataType)
            Next
            dest.BeginLoadData()
            For Each r As DataRow In src.Rows
                Dim nr = dest.NewRow()
                For Each c As DataColumn In src.Columns
                    nr(c.ColumnName) = Fit(r(c), dest.Columns(c.ColumnName).DataType)
                Next
                ' Rows are always appended. If dest has a primary key and a matching row already
                ' exists, this Add throws, where the real Fill updates that row in place.
                dest.Rows.Add(nr)
            Next
            dest.EndLoadData()
            dest.AcceptChanges()
            Return src.Rows.Count
        End Function
    End Class

    Friend NotInheritable Class OleDbException
        Inherits DbException

        Public Sub New(message As String, inner As Exception)
            MyBase.New(message, inner)
        End Sub

        Public Overrides ReadOnly Property ErrorCode As Integer
            Get
                Return If(TypeOf InnerException Is Runtime.InteropServices.ExternalException, CType(InnerException, Runtime.InteropServices.ExternalException).ErrorCode, -2147467259)
            End Get
        End Property
    End Class

    Friend NotInheritable Class OleDbSchemaGuid
        Public Shared ReadOnly Tables As New Guid("c8b52229-5cf3-11ce-ade5-00aa0044773d")
        Public Shared ReadOnly Columns As New Guid("c8b52214-5cf3-11ce-ade5-00aa0044773d")
    End Class
End Namespace
