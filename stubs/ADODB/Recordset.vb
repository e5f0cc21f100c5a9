' Stand-in for the ADODB COM interop (ADO 2.x): Recordset, Fields and Field, as a fully read, updatable keyset over SQLite.
Imports System.Collections
Imports System.Runtime.InteropServices

Namespace ADODB

    Friend Class ColumnInfo
        Public Name As String
        Public Decl As String = ""
        Public Kind As String = ""
        Public BaseTable As String = ""
        Public BaseColumn As String = ""
    End Class

    Public Class Recordset
        Private _open As Boolean
        Private _conn As Connection
        Private _cols As New List(Of ColumnInfo)
        Private _rows As New List(Of Object())
        Private _rowids As New List(Of Long?)
        Private _rowidTable As String
        ' Keyless tables of a joined SELECT whose rowids are read too, kept after the row's fields.
        Private _joinTables As New List(Of String)
        Private _pos As Integer
        Private _deleted As Boolean ' the current row was deleted: the next MoveNext lands on the row that followed it
        Private _edit As New Dictionary(Of Integer, Object)
        Private _adding As Boolean
        Private _posBeforeAdd As Integer
        Private _fields As Fields
        Private _lock As LockTypeEnum = LockTypeEnum.adLockReadOnly

        ''' <summary>
        ''' Every row is read at Open whatever this says, so a forward-only cursor still allows
        ''' MoveFirst, MovePrevious and a real RecordCount. In ADO a forward-only cursor refuses to
        ''' move backward, and CursorType is read-only once the recordset is open.
        ''' </summary>
        Public Property CursorType As CursorTypeEnum = CursorTypeEnum.adOpenForwardOnly
        ''' <summary>
        ''' Can be changed while the recordset is open, unlike ADO, where LockType is read-only once
        ''' open. Raising it later allows updates, but rowids were only fetched if Open already ran
        ''' with a non-read-only lock.
        ''' </summary>
        Public Property LockType As LockTypeEnum
            Get
                Return _lock
            End Get
            Set(value As LockTypeEnum)
                _lock = value
            End Set
        End Property
        Public Property Source As Object

        Public Sub New()
            _fields = New Fields(Me)
        End Sub

        ''' <summary>
        ''' Options counts only for adCmdTable and adCmdTableDirect. Asynchronous flags and
        ''' adCmdStoredProc have no effect here, unlike ADO.
        ''' </summary>
        Public Sub Open(Optional Source As Object = Nothing, Optional ActiveConnection As Object = Nothing, Optional CursorType As CursorTypeEnum = CursorTypeEnum.adOpenUnspecified, Optional LockType As LockTypeEnum = LockTypeEnum.adLockUnspecified, Optional Options As Integer = CommandTypeEnum.adCmdUnspecified)
            If _open Then Throw SqliteBridge.AdoError("Operation is not allowed when the object is open.")
            Dim values As IEnumerable(Of KeyValuePair(Of String, Object)) = Nothing
            Dim sql As String
            Dim cmd = TryCast(Source, Command)
            If cmd IsNot Nothing Then
                sql = cmd.CommandText
                values = cmd.Parameters.Values()
                If ActiveConnection Is Nothing OrElse TypeOf ActiveConnection Is Reflection.Missing Then ActiveConnection = cmd.ActiveConnection
                If (cmd.CommandType = CommandTypeEnum.adCmdTable OrElse cmd.CommandType = CommandTypeEnum.adCmdTableDirect) Then Options = cmd.CommandType
            Else
                If Source Is Nothing OrElse TypeOf Source Is Reflection.Missing Then Source = Me.Source
                sql = CStr(Source)
            End If
            Dim conn = TryCast(ActiveConnection, Connection)
            If conn Is Nothing AndAlso TypeOf ActiveConnection Is String Then
                conn = New Connection
                conn.Open(CStr(ActiveConnection))
            End If
            If conn Is Nothing Then Throw SqliteBridge.AdoError("The connection cannot be used to perform this operation. It is either closed or invalid in this context.")
            If Options = CommandTypeEnum.adCmdTable OrElse Options = CommandTypeEnum.adCmdTableDirect OrElse Regex.IsMatch(If(sql, ""), "^\s*(\[[^\]]+\]|[\w\-]+)\s*$") Then
                sql = "SELECT * FROM " & SqliteBridge.Bracket(sql.Trim().Trim("["c, "]"c))
            End If
            If CursorType = CursorTypeEnum.adOpenUnspecified Then CursorType = CursorTypeEnum.adOpenForwardOnly
            If LockType = LockTypeEnum.adLockUnspecified Then LockType = LockTypeEnum.adLockReadOnly
            OpenOn(conn, sql, values, CursorType, LockType)
        End Sub


        Friend Sub OpenOn(conn As Connection, sql As String, values As IEnumerable(Of KeyValuePair(Of String, Object)), cursor As CursorTypeEnum, lock As LockTypeEnum)
            Dim db = conn.Database
            Dim text As String
            Try
                text = SqliteBridge.Prepare(db, sql)
            Catch ex As Exception
                Throw SqliteBridge.ProviderError(ex)
            End Try
            _rowidTable = Nothing : _joinTables.Clear()
            If lock <> LockTypeEnum.adLockReadOnly Then text = WithRowid(db, text)
            _cols.Clear() : _rows.Clear() : _rowids.Clear() : _edit.Clear() : _adding = False
            Try
                Using c = db.CreateCommand()
                    c.CommandText = text
                    If values IsNot Nothing Then SqliteBridge.BindParameters(c, values)
                    Using r = c.ExecuteReader()
                        Dim schema As DataTable = Nothing
                        Try
                            schema = r.GetSchemaTable()
                        Catch
                        End Try
                        Dim first = If(_rowidTable IsNot Nothing, 1, _joinTables.Count)
                        For i = first To r.FieldCount - 1
                            Dim ci As New ColumnInfo With {.Name = r.GetName(i), .Decl = If(r.GetDataTypeName(i), "")}
                            ci.Kind = SqliteBridge.ColumnKind(ci.Decl)
                            If schema IsNot Nothing AndAlso i < schema.Rows.Count Then
                                ci.BaseTable = If(TryCast(schema.Rows(i)("BaseTableName"), String), "")
                                ci.BaseColumn = If(TryCast(schema.Rows(i)("BaseColumnName"), String), "")
                            End If
                            _cols.Add(ci)
                        Next
                        For Each grp In _cols.GroupBy(Function(x) x.Name, StringComparer.OrdinalIgnoreCase).Where(Function(g) g.Count() > 1)
                            For Each ci In grp
                                If ci.BaseTable <> "" Then ci.Name = ci.BaseTable & "." & ci.Name
                            Next
                        Next
                        Do While r.Read()
                            Dim row(_cols.Count - 1 + _joinTables.Count) As Object
                            For i = 0 To _cols.Count - 1
                                row(i) = SqliteBridge.ReadValue(r, i + first)
                            Next
                            For k = 0 To _joinTables.Count - 1
                                row(_cols.Count + k) = If(r.IsDBNull(k), Nothing, CObj(r.GetInt64(k)))
                            Next
                            _rows.Add(row)
                            _rowids.Add(If(_rowidTable IsNot Nothing AndAlso Not r.IsDBNull(0), CType(r.GetInt64(0), Long?), Nothing))
                        Loop
                    End Using
                End Using
            Catch ex As Exception
                Throw SqliteBridge.ProviderError(ex)
            End Try
            _conn = conn
            Me.CursorType = cursor
            _lock = lock
            Source = sql
            _pos = 0
            _open = True
        End Sub

        Friend Sub OpenOnTable(dt As DataTable)
            _cols.Clear() : _rows.Clear() : _rowids.Clear() : _edit.Clear()
            For Each c As DataColumn In dt.Columns
                _cols.Add(New ColumnInfo With {.Name = c.ColumnName, .Decl = If(c.DataType Is GetType(String), "TEXT", If(c.DataType Is GetType(DateTime), "DATETIME", If(c.DataType Is GetType(Boolean), "YESNO", If(c.DataType Is GetType(Integer), "LONG", "")))), .Kind = ""})
                _cols(_cols.Count - 1).Kind = SqliteBridge.ColumnKind(_cols(_cols.Count - 1).Decl)
            Next
            For Each r As DataRow In dt.Rows
                _rows.Add(r.ItemArray)
                _rowids.Add(Nothing)
            Next
            _pos = 0 : _open = True : _lock = LockTypeEnum.adLockReadOnly
        End Sub

        ' A single-table SELECT also reads the rowid, so rows without a key can be updated and deleted.
        Private Function WithRowid(db As SqliteConnection, text As String) As String
            If Regex.IsMatch(text, "^\s*SELECT\s[^*]*?\sFROM\s.*\bJOIN\b", RegexOptions.IgnoreCase Or RegexOptions.Singleline) AndAlso Not Regex.IsMatch(text, "\b(UNION|GROUP\s+BY|DISTINCT)\b|;.*\S", RegexOptions.IgnoreCase Or RegexOptions.Singleline) Then
                ' Each keyless table becomes a subquery under its own name that also gives its rowid (SQLite hides the rowid of a
                ' table inside a parenthesized join).
                For Each jm As Match In Regex.Matches(text, "\b(?:FROM|JOIN)[\s(]+(\[[^\]]+\]|\w+)(?=[\s)]+(?:INNER|LEFT|RIGHT|JOIN|ON|WHERE|ORDER)\b|[\s)]*$)", RegexOptions.IgnoreCase).Cast(Of Match).Reverse()
                    Dim jt = jm.Groups(1).Value.Trim("["c, "]"c)
                    Using c = db.CreateCommand()
                        c.CommandText = "SELECT count(*) FROM pragma_table_info(@t) WHERE pk > 0"
                        c.Parameters.AddWithValue("@t", jt)
                        If CLng(c.ExecuteScalar()) > 0 OrElse _joinTables.Contains(jt) Then Continue For
                        c.CommandText = "SELECT count(*) FROM sqlite_master WHERE type='table' AND name=@t COLLATE NOCASE"
                        If CLng(c.ExecuteScalar()) = 0 Then Continue For
                    End Using
                    _joinTables.Insert(0, jt)
                    text = text.Substring(0, jm.Groups(1).Index) & "(SELECT rowid AS [__rowid__" & jt & "], * FROM " & SqliteBridge.Bracket(jt) & ") AS " & SqliteBridge.Bracket(jt) & text.Substring(jm.Groups(1).Index + jm.Groups(1).Length)
                Next
                Dim sel = Regex.Match(text, "^\s*SELECT\s+", RegexOptions.IgnoreCase)
                Return text.Substring(0, sel.Length) & String.Concat(_joinTables.Select(Function(jn) SqliteBridge.Bracket(jn) & ".[__rowid__" & jn & "], ")) & text.Substring(sel.Length)
            End If
            If Regex.IsMatch(text, "\b(UNION|JOIN|GROUP\s+BY|DISTINCT)\b|;.*\S", RegexOptions.IgnoreCase Or RegexOptions.Singleline) Then Return text
            Dim m = Regex.Match(text, "^\s*SELECT\s+(?<cols>.*?)\s+FROM\s+(?<t>\[[^\]]+\]|[\w\-]+)(?:\s+(?:AS\s+)?(?<a>(?!WHERE\b|ORDER\b|LIMIT\b)\w+))?\s*(?<rest>(?:WHERE\b|ORDER\b|LIMIT\b|;).*)?$", RegexOptions.IgnoreCase Or RegexOptions.Singleline)
            If Not m.Success Then Return text
            Dim t = m.Groups("t").Value.Trim("["c, "]"c)
            Using c = db.CreateCommand()
                c.CommandText = "SELECT count(*) FROM sqlite_master WHERE type='table' AND name=@t COLLATE NOCASE"
                c.Parameters.AddWithValue("@t", t)
                If CLng(c.ExecuteScalar()) = 0 Then Return text
            End Using
            _rowidTable = t
            Dim q = If(m.Groups("a").Success AndAlso m.Groups("a").Value <> "", m.Groups("a").Value, m.Groups("t").Value)
            Return text.Substring(0, m.Groups("cols").Index) & q & ".rowid AS [__rowid__], " & text.Substring(m.Groups("cols").Index)
        End Function

        Public ReadOnly Property State As Integer
            Get
                Return If(_open, ObjectStateEnum.adStateOpen, ObjectStateEnum.adStateClosed)
            End Get
        End Property

        ' Whether the current row holds an AddNew or changed fields that Update has not yet written.
        Public ReadOnly Property EditMode As EditModeEnum
            Get
                MustBeOpen()
                ' Never gives adEditDelete: after Delete the row is removed and this reads
                ' adEditNone. ADO reports adEditDelete for a deleted current record.
                Return If(_adding, EditModeEnum.adEditAdd, If(_edit.Count > 0, EditModeEnum.adEditInProgress, EditModeEnum.adEditNone))
            End Get
        End Property

        Private Sub MustBeOpen()
            If Not _open Then Throw SqliteBridge.AdoError("Operation is not allowed when the object is closed.")
        End Sub

        ''' <summary>
        ''' Pending AddNew or field changes are dropped without error, unlike ADO, which raises when
        ''' Close is called during an edit until Update or CancelUpdate runs.
        ''' </summary>
        Public Sub Close()
            MustBeOpen()
            _open = False
            _edit.Clear() : _adding = False
            _rows.Clear() : _rowids.Clear()
        End Sub

        ''' <summary>
        ''' Always the number of rows read, even on a forward-only cursor, where ADO returns -1.
        ''' </summary>
        Public ReadOnly Property RecordCount As Integer
            Get
                MustBeOpen()
                Return _rows.Count
            End Get
        End Property

        Public ReadOnly Property EOF As Boolean
            Get
                MustBeOpen()
                If _adding Then Return False
                Return _rows.Count = 0 OrElse _pos >= _rows.Count
            End Get
        End Property

        Public ReadOnly Property BOF As Boolean
            Get
                MustBeOpen()
                If _adding Then Return False
                Return _rows.Count = 0 OrElse _pos < 0
            End Get
        End Property

        Public ReadOnly Property Fields As Fields
            Get
                MustBeOpen()
                Return _fields
            End Get
        End Property

        ' rs!Name = value writes the field's value, as ADO's default member does.
        Default Public Property Item(Index As Object) As Object
            Get
                Return Fields(Index)
            End Get
            Set(value As Object)
                Fields(Index).Value = value
            End Set
        End Property

        Private Sub Flush()
            If _adding OrElse _edit.Count > 0 Then Update()
            _deleted = False
        End Sub

        ' On an empty recordset (BOF and EOF both True) ADO's MoveFirst and MoveLast raise.
        Public Sub MoveFirst()
            MustBeOpen() : Flush()
            If _rows.Count = 0 Then Throw NoCurrentRecord()
            _pos = 0
        End Sub

        Public Sub MoveLast()
            MustBeOpen() : Flush()
            If _rows.Count = 0 Then Throw NoCurrentRecord()
            _pos = Math.Max(0, _rows.Count - 1)
        End Sub

        Public Sub MoveNext()
            Dim deleted = _deleted
            MustBeOpen() : Flush()
            If deleted Then Return
            If _pos >= _rows.Count Then Throw NoCurrentRecord()
            _pos += 1
        End Sub

        Public Sub MovePrevious()
            MustBeOpen() : Flush()
            If _pos < 0 OrElse _rows.Count = 0 Then Throw NoCurrentRecord()
            _pos -= 1
        End Sub

        Private Shared Function NoCurrentRecord() As COMException
            Return New COMException("Either BOF or EOF is True, or the current record has been deleted. Requested operation requires a current record.", -2146825267)
        End Function

        Private Sub MustBeUpdatable()
            MustBeOpen()
            If _lock = LockTypeEnum.adLockReadOnly Then Throw SqliteBridge.AdoError("Current Recordset does not support updating. This may be a limitation of the provider, or of the selected locktype.")
        End Sub

        Public Sub AddNew(Optional FieldList As Object = Nothing, Optional Values As Object = Nothing)
            MustBeUpdatable() : Flush()
            _posBeforeAdd = _pos
            _adding = True
            _edit.Clear()
            If FieldList IsNot Nothing AndAlso Not TypeOf FieldList Is Reflection.Missing Then
                Dim names = If(TryCast(FieldList, Object()), New Object() {FieldList})
                Dim vals = If(TryCast(Values, Object()), New Object() {Values})
                For i = 0 To names.Length - 1
                    SetValue(IndexOf(names(i)), vals(i))
                Next
            End If
        End Sub

        Public Sub CancelUpdate()
            MustBeOpen()
            If _adding Then _pos = _posBeforeAdd
            _adding = False
            _edit.Clear()
        End Sub

        Public Sub Update(Optional Fields As Object = Nothing, Optional Values As Object = Nothing)
            MustBeUpdatable()
            If Fields IsNot Nothing AndAlso Not TypeOf Fields Is Reflection.Missing Then
                Dim names = If(TryCast(Fields, Object()), New Object() {Fields})
                Dim vals = If(TryCast(Values, Object()), New Object() {Values})
                For i = 0 To names.Length - 1
                    SetValue(IndexOf(names(i)), vals(i))
                Next
            End If
            If Not _adding AndAlso _edit.Count = 0 Then Return
            Dim db = _conn.Database
            Try
                If _adding Then
                    Dim table = BaseTable()
                    Dim cols = _edit.Keys.Where(Function(i) String.Equals(_cols(i).BaseTable, table, StringComparison.OrdinalIgnoreCase) AndAlso _cols(i).BaseColumn <> "").ToList()
                    Dim sql = "INSERT INTO " & SqliteBridge.Bracket(table) &
                        If(cols.Count = 0, " DEFAULT VALUES", " (" & String.Join(", ", cols.Select(Function(i) SqliteBridge.Bracket(_cols(i).BaseColumn))) & ") VALUES (" & String.Join(", ", cols.Select(Function(i, k) "@p" & (k + 1))) & ")")
                    Dim rowid As Long
                    Using c = db.CreateCommand()
                        c.CommandText = sql
                        SqliteBridge.BindParameters(c, cols.Select(Function(i) New KeyValuePair(Of String, Object)(_cols(i).Kind, _edit(i))))
                        c.ExecuteNonQuery()
                        c.Parameters.Clear()
                        c.CommandText = "SELECT last_insert_rowid()"
                        rowid = CLng(c.ExecuteScalar())
                    End Using
                    Dim row(_cols.Count - 1) As Object
                    For i = 0 To row.Length - 1
                        row(i) = If(_edit.ContainsKey(i), _edit(i), DBNull.Value)
                    Next
                    _rows.Add(row)
                    _rowids.Add(If(String.Equals(table, _rowidTable, StringComparison.OrdinalIgnoreCase), CType(rowid, Long?), Nothing))
                    _pos = _rows.Count - 1
                    Refresh(db, table, "rowid", rowid)
                Else
                    If _pos < 0 OrElse _pos >= _rows.Count Then Throw NoCurrentRecord()
                    For Each grp In _edit.Keys.GroupBy(Function(i) _cols(i).BaseTable, StringComparer.OrdinalIgnoreCase)
                        If grp.Key = "" Then Throw SqliteBridge.AdoError("Insufficient base table information for updating or refreshing.")
                        Dim keyCol As String = Nothing, keyVal As Object = Nothing
                        RowKey(db, grp.Key, keyCol, keyVal)
                        Using c = db.CreateCommand()
                            c.CommandText = "UPDATE " & SqliteBridge.Bracket(grp.Key) & " SET " & String.Join(", ", grp.Select(Function(i, k) SqliteBridge.Bracket(_cols(i).BaseColumn) & " = @p" & (k + 1))) & " WHERE " & keyCol & " = @p" & (grp.Count() + 1)
                            Dim vals = grp.Select(Function(i) New KeyValuePair(Of String, Object)(_cols(i).Kind, _edit(i))).ToList()
                            vals.Add(New KeyValuePair(Of String, Object)("", keyVal))
                            SqliteBridge.BindParameters(c, vals)
                            If c.ExecuteNonQuery() = 0 Then Throw SqliteBridge.AdoError("Row cannot be located for updating. Some values may have been changed since it was last read.")
                        End Using
                        For Each i In grp
                            _rows(_pos)(i) = SqliteBridge.Coerce(SqliteBridge.ToStorage(_edit(i), _cols(i).Kind), _cols(i).Kind)
                        Next
                        Refresh(db, grp.Key, keyCol, keyVal)
                    Next
                End If
            Catch ex As Exception
                Throw SqliteBridge.ProviderError(ex)
            End Try
            _adding = False
            _edit.Clear()
        End Sub

        ''' <summary>
        ''' AffectRecords is ignored and only the current row is deleted, unlike ADO, where
        ''' adAffectGroup deletes every record that passes the current Filter.
        ''' </summary>
        Public Sub Delete(Optional AffectRecords As Integer = 1)
            MustBeUpdatable()
            If _adding Then CancelUpdate() : Return
            If _pos < 0 OrElse _pos >= _rows.Count Then Throw NoCurrentRecord()
            Dim db = _conn.Database
            Dim table = BaseTable()
            Dim keyCol As String = Nothing, keyVal As Object = Nothing
            RowKey(db, table, keyCol, keyVal)
            Try
                Using c = db.CreateCommand()
                    c.CommandText = "DELETE FROM " & SqliteBridge.Bracket(table) & " WHERE " & keyCol & " = @p1"
                    SqliteBridge.BindParameters(c, {New KeyValuePair(Of String, Object)("", keyVal)})
                    c.ExecuteNonQuery()
                End Using
            Catch ex As Exception
                Throw SqliteBridge.ProviderError(ex)
            End Try
            _rows.RemoveAt(_pos)
            _rowids.RemoveAt(_pos)
            _edit.Clear()
            ' The row leaves the set at once, so its fields now read the row that followed it. EOF
            ' turns True at once when the last row is deleted. ADO instead keeps a deleted current
            ' row, which raises on field access until the next move.
            _deleted = True
        End Sub

        Private Function BaseTable() As String
            Dim tables = _cols.Select(Function(c) c.BaseTable).Where(Function(t) t <> "").Distinct(StringComparer.OrdinalIgnoreCase).ToList()
            If _rowidTable IsNot Nothing Then Return _rowidTable
            If tables.Count = 1 Then Return tables(0)
            Throw SqliteBridge.AdoError("Insufficient base table information for updating or refreshing.")
        End Function

        ' The current row's identity in a table: its rowid, or the table's key column read with the row.
        Private Sub RowKey(db As SqliteConnection, table As String, ByRef keyCol As String, ByRef keyVal As Object)
            If String.Equals(table, _rowidTable, StringComparison.OrdinalIgnoreCase) AndAlso _rowids(_pos).HasValue Then
                keyCol = "rowid" : keyVal = _rowids(_pos).Value : Return
            End If
            Dim j = _joinTables.FindIndex(Function(t) String.Equals(t, table, StringComparison.OrdinalIgnoreCase))
            If j >= 0 AndAlso _rows(_pos).Length > _cols.Count + j AndAlso _rows(_pos)(_cols.Count + j) IsNot Nothing Then
                keyCol = "rowid" : keyVal = _rows(_pos)(_cols.Count + j) : Return
            End If
            Dim pks As New List(Of String)
            Using c = db.CreateCommand()
                c.CommandText = "PRAGMA table_info(" & SqliteBridge.Bracket(table) & ")"
                Using r = c.ExecuteReader()
                    Do While r.Read()
                        If r.GetInt64(5) > 0 Then pks.Add(r.GetString(1))
                    Loop
                End Using
            End Using
            If pks.Count = 1 Then
                For i = 0 To _cols.Count - 1
                    If String.Equals(_cols(i).BaseTable, table, StringComparison.OrdinalIgnoreCase) AndAlso String.Equals(_cols(i).BaseColumn, pks(0), StringComparison.OrdinalIgnoreCase) AndAlso Not TypeOf _rows(_pos)(i) Is DBNull Then
                        keyCol = SqliteBridge.Bracket(pks(0)) : keyVal = _rows(_pos)(i) : Return
                    End If
                Next
            End If
            Throw SqliteBridge.AdoError("Insufficient key column information for updating or refreshing.")
        End Sub

        ' Re-reads the current row's columns of one table, so keys and defaults read as stored.
        Private Sub Refresh(db As SqliteConnection, table As String, keyCol As String, keyVal As Object)
            Dim idx = Enumerable.Range(0, _cols.Count).Where(Function(i) String.Equals(_cols(i).BaseTable, table, StringComparison.OrdinalIgnoreCase) AndAlso _cols(i).BaseColumn <> "").ToList()
            If idx.Count = 0 Then Return
            Using c = db.CreateCommand()
                c.CommandText = "SELECT " & String.Join(", ", idx.Select(Function(i) SqliteBridge.Bracket(_cols(i).BaseColumn))) & " FROM " & SqliteBridge.Bracket(table) & " WHERE " & keyCol & " = @p1"
                SqliteBridge.BindParameters(c, {New KeyValuePair(Of String, Object)("", keyVal)})
                Using r = c.ExecuteReader()
                    If r.Read() Then
                        For k = 0 To idx.Count - 1
                            _rows(_pos)(idx(k)) = SqliteBridge.ReadValue(r, k)
                        Next
                    End If
                End Using
            End Using
        End Sub

        Friend ReadOnly Property ColumnCount As Integer
            Get
                Return _cols.Count
            End Get
        End Property

        Friend Function Column(i As Integer) As ColumnInfo
            Return _cols(i)
        End Function

        Friend Function IndexOf(index As Object) As Integer
            MustBeOpen()
            If index Is Nothing Then Throw ItemNotFound()
            If TypeOf index Is String Then
                Dim name = CStr(index).Trim().Replace("[", "").Replace("]", "")
                For i = 0 To _cols.Count - 1
                    If String.Equals(_cols(i).Name, name, StringComparison.OrdinalIgnoreCase) Then Return i
                Next
                Dim dot = name.LastIndexOf("."c)
                For i = 0 To _cols.Count - 1
                    If dot > 0 Then
                        If String.Equals(_cols(i).BaseTable, name.Substring(0, dot), StringComparison.OrdinalIgnoreCase) AndAlso String.Equals(_cols(i).BaseColumn, name.Substring(dot + 1), StringComparison.OrdinalIgnoreCase) Then Return i
                    ElseIf _cols(i).Name.EndsWith("." & name, StringComparison.OrdinalIgnoreCase) Then
                        Return i
                    End If
                Next
                Throw ItemNotFound()
            End If
            Dim n = CInt(index)
            If n < 0 OrElse n >= _cols.Count Then Throw ItemNotFound()
            Return n
        End Function

        Private Shared Function ItemNotFound() As COMException
            Return New COMException("Item cannot be found in the collection corresponding to the requested name or ordinal.", -2146825023)
        End Function

        Friend Function GetValue(i As Integer) As Object
            If _edit.ContainsKey(i) Then Return _edit(i)
            If _adding Then Return DBNull.Value
            If _pos < 0 OrElse _pos >= _rows.Count Then Throw NoCurrentRecord()
            Return _rows(_pos)(i)
        End Function

        Friend Sub SetValue(i As Integer, value As Object)
            MustBeUpdatable()
            If Not _adding AndAlso (_pos < 0 OrElse _pos >= _rows.Count) Then Throw NoCurrentRecord()
            If _cols(i).BaseColumn = "" OrElse _cols(i).BaseTable = "" Then Throw SqliteBridge.AdoError("Field cannot be updated.")
            If value Is Nothing Then value = DBNull.Value
            SqliteBridge.ToStorage(value, _cols(i).Kind)
            _edit(i) = value
        End Sub
    End Class

    Public Class RecordsetClass
        Inherits Recordset
    End Class

    Public Class Fields
        Implements IEnumerable
        Private ReadOnly _rs As Recordset

        Friend Sub New(rs As Recordset)
            _rs = rs
        End Sub

        Default Public ReadOnly Property Item(Index As Object) As Field
            Get
                Return New Field(_rs, _rs.IndexOf(Index))
            End Get
        End Property

        Public ReadOnly Property Count As Integer
            Get
                Return _rs.ColumnCount
            End Get
        End Property

        Public Sub Refresh()
        End Sub

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return Enumerable.Range(0, Count).Select(Function(i) New Field(_rs, i)).GetEnumerator()
        End Function
    End Class

    Public Class Field
        Private ReadOnly _rs As Recordset
        Private ReadOnly _i As Integer

        Friend Sub New(rs As Recordset, i As Integer)
            _rs = rs : _i = i
        End Sub

        Public Property Value As Object
            Get
                Return _rs.GetValue(_i)
            End Get
            Set(v As Object)
                _rs.SetValue(_i, v)
            End Set
        End Property

        ''' <summary>
        ''' Returns the same as Value, including a pending edited value, unlike ADO, where
        ''' OriginalValue keeps the value read before the edit.
        ''' </summary>
        Public ReadOnly Property OriginalValue As Object
            Get
                Return _rs.GetValue(_i)
            End Get
        End Property

        Public ReadOnly Property Name As String
            Get
                Return _rs.Column(_i).Name
            End Get
        End Property

        Public ReadOnly Property Type As DataTypeEnum
            Get
                Return SqliteBridge.AdoType(_rs.Column(_i).Decl)
            End Get
        End Property

        Public ReadOnly Property DefinedSize As Integer
            Get
                Return SqliteBridge.DefinedSize(_rs.Column(_i).Decl)
            End Get
        End Property

        Public ReadOnly Property ActualSize As Integer
            Get
                Dim v = Value
                If TypeOf v Is DBNull Then Return 0
                If TypeOf v Is String Then Return CStr(v).Length * 2
                Return DefinedSize
            End Get
        End Property

        Public Overrides Function ToString() As String
            Return Convert.ToString(Value)
        End Function
    End Class
End Namespace
