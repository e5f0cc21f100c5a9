' Stand-in for the OLE DB providers behind ADO and System.Data.OleDb (Microsoft.ACE.OLEDB, SQLNCLI): connection strings, the Access SQL dialect and Access value rules, over SQLite.
Imports System.Globalization
Imports System.IO
Imports System.Runtime.InteropServices
Imports System.Text
Imports System.Text.RegularExpressions

Namespace ADODB

    Public NotInheritable Class SqliteBridge
        Private Const RX As RegexOptions = RegexOptions.IgnoreCase Or RegexOptions.Singleline
        Private Const LitOpen As Char = ChrW(1), LitClose As Char = ChrW(2)

        Shared Sub New()
            SqliteFunction.RegisterFunction(GetType(AccessFormat))
            SqliteFunction.RegisterFunction(GetType(AccessUCase))
            SqliteFunction.RegisterFunction(GetType(AccessLCase))
            SqliteFunction.RegisterFunction(GetType(AccessCInt))
        End Sub

#Region "Connection strings"
        Public Shared Function ParseConnectionString(connectionString As String) As Dictionary(Of String, String)
            Dim d As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)
            For Each part In If(connectionString, "").Split(";"c)
                Dim k = part.IndexOf("="c)
                If k > 0 Then d(part.Substring(0, k).Trim()) = part.Substring(k + 1).Trim().Trim(""""c)
            Next
            Return d
        End Function

        ''' <summary>True for the SQL Server forms (SQLNCLI/SQLOLEDB provider, Initial Catalog or Database).</summary>
        Public Shared Function IsServerForm(connectionString As String) As Boolean
            Dim d = ParseConnectionString(connectionString)
            Dim prov = If(d.ContainsKey("Provider"), d("Provider"), "")
            If prov.IndexOf("SQLNCLI", StringComparison.OrdinalIgnoreCase) >= 0 OrElse prov.IndexOf("SQLOLEDB", StringComparison.OrdinalIgnoreCase) >= 0 OrElse prov.IndexOf("MSOLEDBSQL", StringComparison.OrdinalIgnoreCase) >= 0 Then Return True
            Return Not d.ContainsKey("Data Source") AndAlso Not d.ContainsKey("DBQ") AndAlso (d.ContainsKey("Initial Catalog") OrElse d.ContainsKey("Database"))
        End Function

        ''' <summary>The SQLite file a connection string names: the Data Source file for Access, &lt;Initial Catalog&gt;.db in SKYLINE_SQL_DIR for SQL Server.</summary>
        Public Shared Function DataFile(connectionString As String) As String
            Dim d = ParseConnectionString(connectionString)
            If IsServerForm(connectionString) Then
                ' The SQL Server forms here use only the catalog name to pick a local file: the
                ' server named in Data Source and any User ID or Password are ignored. A wrong
                ' server or login therefore still opens the file, where SQL Server would refuse
                ' the connection.
                Dim cat = If(d.ContainsKey("Initial Catalog"), d("Initial Catalog"), If(d.ContainsKey("Database"), d("Database"), ""))
                If cat = "" Then Throw AdoError("Cannot open database requested by the login. No Initial Catalog was given.")
                Dim dir = Environment.GetEnvironmentVariable("SKYLINE_SQL_DIR")
                If String.IsNullOrEmpty(dir) Then dir = Environment.CurrentDirectory
                Return Path.Combine(NormalizePath(dir), cat & ".db")
            End If
            Dim src = If(d.ContainsKey("Data Source"), d("Data Source"), If(d.ContainsKey("DBQ"), d("DBQ"), ""))
            If src = "" Then Throw AdoError("[Microsoft][ODBC Driver Manager] Data source name not found and no default driver specified")
            Return NormalizePath(src)
        End Function

        Public Shared Function NormalizePath(p As String) As String
            If Path.DirectorySeparatorChar = "/"c Then
                p = p.Replace("\"c, "/"c)
                Dim unc = p.StartsWith("//")
                Do While p.Contains("//") : p = p.Replace("//", "/") : Loop
                If unc Then p = "/" & p
            End If
            Return p
        End Function

        ''' <summary>Opens the SQLite file; a missing file is an error, as with the providers.</summary>
        Public Shared Function OpenDatabase(connectionString As String) As SqliteConnection
            Dim file = DataFile(connectionString)
            If Not IO.File.Exists(file) Then
                If IsServerForm(connectionString) Then Throw AdoError("Cannot open database """ & Path.GetFileNameWithoutExtension(file) & """ requested by the login. The login failed.")
                Throw AdoError("Could not find file '" & file & "'.")
            End If
            Dim cn As New SqliteConnection("Data Source=" & file & ";Version=3;")
            cn.Open()
            Try
                Using cmd = cn.CreateCommand()
                    cmd.CommandText = "PRAGMA busy_timeout=10000; SELECT count(*) FROM sqlite_master;"
                    cmd.ExecuteScalar()
                End Using
            Catch ex As Exception
                cn.Close()
                Throw AdoError("Unrecognized database format '" & file & "'. (" & ex.Message & ")")
            End Try
            Return cn
        End Function

        ''' <summary>What ADO's Connection.ConnectionString reads once open: the provider adds its own properties (Jet OLEDB:..., Workstation ID ...).</summary>
        Public Shared Function ExpandedConnectionString(connectionString As String) As String
            Dim cs = If(connectionString, "").TrimEnd(";"c, " "c)
            ' The text given is returned whole with fixed provider properties appended, so a
            ' Password in it stays readable. ADO with Persist Security Info left false removes the
            ' password from ConnectionString once the connection is open.
            If IsServerForm(connectionString) Then Return cs & ";Use Procedure for Prepare=1;Auto Translate=True;Packet Size=4096;Workstation ID=" & Environment.MachineName & ";Use Encryption for Data=False"
            Dim d = ParseConnectionString(connectionString)
            Dim prov = If(d.ContainsKey("Provider"), d("Provider"), "Microsoft.ACE.OLEDB.12.0")
            Dim src = If(d.ContainsKey("Data Source"), d("Data Source"), If(d.ContainsKey("DBQ"), d("DBQ"), ""))
            Return "Provider=" & prov & ";User ID=Admin;Data Source=" & src & ";Mode=Share Deny None;Jet OLEDB:System database="""";Jet OLEDB:Registry Path="""";Jet OLEDB:Database Password="""";Jet OLEDB:Engine Type=5;Jet OLEDB:Database Locking Mode=1;Jet OLEDB:Create System Database=False;Jet OLEDB:Don't Copy Locale on Compact=False"
        End Function
#End Region

#Region "Errors"
        Public Shared Function AdoError(message As String, Optional inner As Exception = Nothing) As COMException
            Return New COMException(message, -2147217900)
        End Function

        ''' <summary>An SQLite error worded as the Access provider words the cases the code tests for ("already ...").</summary>
        Public Shared Function ProviderError(ex As Exception) As Exception
            If TypeOf ex Is COMException Then Return ex
            Dim msg = ex.Message
            Dim m = Regex.Match(msg, "duplicate column name:\s*(\S+)", RX)
            If m.Success Then msg = "Field '" & m.Groups(1).Value & "' already exists in table. (" & msg & ")"
            m = Regex.Match(msg, "no such table:\s*(\S+)", RX)
            If m.Success Then msg = "The Microsoft Access database engine cannot find the input table or query '" & m.Groups(1).Value & "'. (" & msg & ")"
            ' Only duplicate-column and missing-table errors get Access wording; every other
            ' SQLite message passes through as SQLite wrote it. All errors here carry the same
            ' error code, whereas the providers report different codes for different failures.
            Return New COMException(msg.Replace(vbCrLf, " ").Replace(vbLf, " "), -2147217900)
        End Function
#End Region

#Region "SQL translation"
        ''' <summary>Rewrites Access/T-SQL text into SQLite text; statements that need the schema (ALTER COLUMN, ADD DEFAULT) are rebuilt on the connection.</summary>
        Public Shared Function Prepare(cn As SqliteConnection, sql As String) As String
            Dim t = Translate(sql)
            Dim m = Regex.Match(t, "^\s*ALTER\s+TABLE\s+(?<t>\[[^\]]+\]|[\w\-]+)\s+ALTER\s+COLUMN\s+(?<c>\[[^\]]+\]|\w+)\s+(?<d>.+?)\s*;?\s*$", RX)
            If m.Success Then Return RebuildTable(cn, Unbracket(m.Groups("t").Value), Unbracket(m.Groups("c").Value), m.Groups("d").Value, Nothing)
            m = Regex.Match(t, "^\s*ALTER\s+TABLE\s+(?<t>\[[^\]]+\]|[\w\-]+)\s+ADD\s+DEFAULT\s*(?<v>\(.*\))\s+FOR\s+(?<c>\[[^\]]+\]|\w+)\s*;?\s*$", RX)
            If m.Success Then Return RebuildTable(cn, Unbracket(m.Groups("t").Value), Unbracket(m.Groups("c").Value), Nothing, m.Groups("v").Value)
            Return t
        End Function

        Public Shared Function Translate(sql As String) As String
            If String.IsNullOrEmpty(sql) Then Return sql
            Dim lits As New List(Of String)
            Dim s = Mask(sql, lits)
            s = Regex.Replace(s, "\[dbo\]\s*\.|(?<![\w\]])dbo\s*\.(?=\s*[\[\w])", "", RX)
            s = Regex.Replace(s, "\bDELETE\s+(?:(?:\[[^\]]+\]|[\w\-]+)\s*\.\s*)?\*\s*FROM\b", "DELETE FROM", RX)
            s = Regex.Replace(s, "(?<![\w\[\].])group\s*\.(?=\s*[\[\w*])", "[Group].", RX)
            s = Regex.Replace(s, "(?<![\w.\u0001])(\d+(?:\.\d+)?)(?=(?:and|or|order|where|group|union|having|then|else|end|from|inner|left)\b)", "$1 ", RX)
            s = Regex.Replace(s, "(?<![\w\[])(True|False)\b(?!\s*\])", Function(m) If(m.Value.ToUpperInvariant() = "TRUE", "-1", "0"), RX)
            s = Regex.Replace(s, "(\u0001\d+\u0002)\s*\+(?!\+)", "$1 ||", RX)
            s = Regex.Replace(s, "\+\s*(\u0001\d+\u0002)", "|| $1", RX)
            s = TopToLimit(s)
            s = Regex.Replace(s, "\s+ORDER\s+BY\s+[^()]*?(?=\s+UNION\b)", "", RX)
            s = UpdateJoin(s)
            s = UpdateQualifiedSet(s)
            s = Ddl(s)
            Return Unmask(s, lits)
        End Function

        Private Shared Function Mask(sql As String, lits As List(Of String)) As String
            Dim sb As New StringBuilder
            Dim i = 0
            Do While i < sql.Length
                Dim c = sql(i)
                If c = "'"c OrElse c = """"c Then
                    Dim j = i + 1
                    Do While j < sql.Length
                        If sql(j) = c Then
                            If j + 1 < sql.Length AndAlso sql(j + 1) = c Then j += 2 : Continue Do
                            Exit Do
                        End If
                        j += 1
                    Loop
                    lits.Add(sql.Substring(i, Math.Min(j, sql.Length - 1) - i + 1))
                    sb.Append(LitOpen).Append(lits.Count - 1).Append(LitClose)
                    i = j + 1
                ElseIf c = "["c Then
                    Dim j = sql.IndexOf("]"c, i)
                    If j < 0 Then j = sql.Length - 1
                    sb.Append(sql, i, j - i + 1)
                    i = j + 1
                Else
                    sb.Append(c) : i += 1
                End If
            Loop
            Return sb.ToString()
        End Function

        Private Shared Function Unmask(s As String, lits As List(Of String)) As String
            Return Regex.Replace(s, "\u0001(\d+)\u0002", Function(m) lits(CInt(m.Groups(1).Value)))
        End Function

        Private Shared Function Unbracket(name As String) As String
            name = name.Trim()
            If name.StartsWith("[") AndAlso name.EndsWith("]") Then Return name.Substring(1, name.Length - 2)
            Return name
        End Function

        Public Shared Function Bracket(name As String) As String
            Return "[" & name.Replace("]", "]]") & "]"
        End Function

        ' SELECT [DISTINCT] TOP n ... -> SELECT [DISTINCT] ... LIMIT n, at the end of the same (sub)query.
        Private Shared Function TopToLimit(s As String) As String
            ' The PERCENT group is matched but never used, so TOP 10 PERCENT becomes LIMIT 10 and
            ' returns ten rows rather than ten percent of the rows as Access does. DISTINCTROW is
            ' dropped rather than kept.
            Dim topRx As New Regex("\bSELECT\s+(DISTINCT\s+|DISTINCTROW\s+)?TOP\s+(\d+)(\s+PERCENT)?\s+", RX)
            Dim m = topRx.Match(s)
            Do While m.Success
                Dim n = m.Groups(2).Value
                Dim head = "SELECT " & If(m.Groups(1).Value.Trim().ToUpperInvariant() = "DISTINCT", "DISTINCT ", "")
                s = s.Substring(0, m.Index) & head & s.Substring(m.Index + m.Length)
                Dim depth = 0, k = m.Index + head.Length, endAt = -1
                Do While k < s.Length
                    If s(k) = "("c Then
                        depth += 1
                    ElseIf s(k) = ")"c Then
                        depth -= 1
                        If depth < 0 Then endAt = k : Exit Do
                    ElseIf s(k) = ";"c AndAlso depth = 0 Then
                        endAt = k : Exit Do
                    End If
                    k += 1
                Loop
                If endAt < 0 Then endAt = s.Length
                s = s.Substring(0, endAt).TrimEnd() & " LIMIT " & n & s.Substring(endAt)
                m = topRx.Match(s)
            Loop
            Return s
        End Function

        Private Shared ReadOnly TableRef As String = "(?<t>\[[^\]]+\]|[\w\-]+)"

        ' Access: UPDATE A [INNER|LEFT] JOIN B ON ... SET A.x = v WHERE w
        Private Shared Function UpdateJoin(s As String) As String
            Dim m = Regex.Match(s, "^\s*UPDATE\s+" & TableRef & "(?:\s+(?:AS\s+)?(?<a>(?!INNER\b|LEFT\b|RIGHT\b)\w+))?\s+(?<j>(?:INNER|LEFT|RIGHT)(?:\s+OUTER)?\s+JOIN\s+.*?)\s+SET\s+(?<s>.*?)(?:\s+WHERE\s+(?<w>.*?))?\s*;?\s*$", RX)
            If Not m.Success Then Return s
            Dim t = m.Groups("t").Value, a = m.Groups("a").Value
            Dim q = If(a <> "", a, t)
            Dim sets = StripSetQualifier(m.Groups("s").Value, If(a <> "", a, Unbracket(t)))
            Dim inner = "SELECT " & q & ".rowid FROM " & t & If(a <> "", " AS " & a, "") & " " & m.Groups("j").Value & If(m.Groups("w").Success AndAlso m.Groups("w").Value <> "", " WHERE " & m.Groups("w").Value, "")
            Return "UPDATE " & t & " SET " & sets & " WHERE rowid IN (" & inner & ")"
        End Function

        ' UPDATE T SET T.col = ... -> UPDATE T SET col = ...
        Private Shared Function UpdateQualifiedSet(s As String) As String
            Dim m = Regex.Match(s, "^\s*UPDATE\s+" & TableRef & "\s+SET\s+", RX)
            If Not m.Success Then Return s
            Dim rest = s.Substring(m.Index + m.Length)
            Dim w = Regex.Match(rest, "\bWHERE\b", RX)
            Dim setPart = If(w.Success, rest.Substring(0, w.Index), rest)
            Dim tail = If(w.Success, rest.Substring(w.Index), "")
            Return s.Substring(0, m.Index + m.Length) & StripSetQualifier(setPart, Unbracket(m.Groups("t").Value)) & tail
        End Function

        Private Shared Function StripSetQualifier(setPart As String, table As String) As String
            Dim e = Regex.Escape(table)
            Return Regex.Replace(" " & setPart, "(^|,)(\s*)(?:\[" & e & "\]|" & e & ")\s*\.\s*", "$1$2", RX).Substring(1)
        End Function

        Private Shared Function Ddl(s As String) As String
            Dim m = Regex.Match(s, "^\s*CREATE\s+TABLE\s+(?<t>\[[^\]]+\]|[\w\-]+)\s*\((?<b>.*)\)\s*;?\s*$", RX)
            If m.Success Then
                Dim defs = SplitTopLevel(m.Groups("b").Value)
                Dim keyCol As String = Nothing
                For i = 0 To defs.Count - 1
                    Dim d = defs(i).Trim()
                    If Regex.IsMatch(d, "^(?:\[[^\]]+\]|\w+)\s+(counter|autoincrement|int\s+identity|integer\s+identity|long\s+identity)\b", RX) Then
                        keyCol = Unbracket(Regex.Match(d, "^(\[[^\]]+\]|\w+)").Value)
                        defs(i) = Bracket(keyCol) & " INTEGER PRIMARY KEY AUTOINCREMENT"
                    Else
                        defs(i) = ColumnDef(d)
                    End If
                Next
                If keyCol IsNot Nothing Then
                    defs.RemoveAll(Function(d) Regex.IsMatch(d.Trim(), "^(CONSTRAINT\s+\S+\s+)?PRIMARY\s+KEY\s*\(\s*\[?" & Regex.Escape(keyCol) & "\]?\s*\)$", RX))
                End If
                Return "CREATE TABLE " & m.Groups("t").Value & " (" & String.Join(", ", defs) & ")"
            End If
            m = Regex.Match(s, "^\s*ALTER\s+TABLE\s+(?<t>\[[^\]]+\]|[\w\-]+)\s+ADD\s+CONSTRAINT\s+(?<c>\[[^\]]+\]|\w+)\s+FOREIGN\s+KEY\s*\((?<f>[^)]*)\)\s*REFERENCES\s+(?<r>\[[^\]]+\]|[\w\-]+)\s*\((?<rf>[^)]*)\)(?<o>.*?)\s*;?\s*$", RX)
            If m.Success Then
                ' SQLite cannot add a constraint to a table; the cascades become triggers on the referenced table.
                Dim c = Unbracket(m.Groups("c").Value), child = m.Groups("t").Value, parent = m.Groups("r").Value
                Dim f = Bracket(Unbracket(m.Groups("f").Value)), rf = Bracket(Unbracket(m.Groups("rf").Value))
                Dim o = m.Groups("o").Value
                Dim parts As New List(Of String)
                If Regex.IsMatch(o, "ON\s+DELETE\s+CASCADE", RX) Then parts.Add("CREATE TRIGGER " & Bracket(c & "_delete") & " AFTER DELETE ON " & parent & " BEGIN DELETE FROM " & child & " WHERE " & f & " = OLD." & rf & "; END")
                If Regex.IsMatch(o, "ON\s+UPDATE\s+CASCADE", RX) Then parts.Add("CREATE TRIGGER " & Bracket(c & "_update") & " AFTER UPDATE OF " & rf & " ON " & parent & " BEGIN UPDATE " & child & " SET " & f & " = NEW." & rf & " WHERE " & f & " = OLD." & rf & "; END")
                ' A foreign key without cascade options becomes this no-op query, and one with
                ' cascades only gains triggers on the parent. Either way a child row whose key has
                ' no parent is still accepted, unlike Access, which enforces the relationship on
                ' insert and update.
                If parts.Count = 0 Then Return "SELECT 0 WHERE 0"
                Return String.Join("; ", parts)
            End If
            m = Regex.Match(s, "^\s*ALTER\s+TABLE\s+(?<t>\[[^\]]+\]|[\w\-]+)\s+ADD\s+(?!CONSTRAINT\b|DEFAULT\b|PRIMARY\b)(?<b>.*?)\s*;?\s*$", RX)
            If m.Success Then
                Dim defs = SplitTopLevel(m.Groups("b").Value)
                Return String.Join("; ", defs.Select(Function(d) "ALTER TABLE " & m.Groups("t").Value & " ADD COLUMN " & ColumnDef(Regex.Replace(d.Trim(), "^COLUMN\s+", "", RX))))
            End If
            Return s
        End Function

        ''' <summary>One column definition: text columns compare without case; a Yes/No default of 1 is Access's -1.</summary>
        Private Shared Function ColumnDef(d As String) As String
            If Regex.IsMatch(d, "^(CONSTRAINT|PRIMARY|UNIQUE|FOREIGN|CHECK)\b", RX) Then Return d
            Dim m = Regex.Match(d, "^(?<n>\[[^\]]+\]|\w+)\s+(?<ty>\w+(?:\s*\(\s*\w+\s*(?:,\s*\d+\s*)?\))?)(?<r>.*)$", RX)
            If Not m.Success Then Return d
            Dim ty = m.Groups("ty").Value, r = m.Groups("r").Value
            ' A declared size such as TEXT(10) is kept only as text in the type, and SQLite stores
            ' longer strings in full. Access rejects a value longer than the field's size.
            If ColumnKind(ty) = "text" AndAlso Not Regex.IsMatch(r, "\bCOLLATE\b", RX) Then r = " COLLATE NOCASE" & r
            If ColumnKind(ty) = "bool" Then r = Regex.Replace(r, "\bDEFAULT\s+\(?\s*1\s*\)?", "DEFAULT -1", RX)
            Return m.Groups("n").Value & " " & ty & r
        End Function

        Private Shared Function SplitTopLevel(body As String) As List(Of String)
            Dim res As New List(Of String)
            Dim depth = 0, start = 0
            For i = 0 To body.Length - 1
                Select Case body(i)
                    Case "("c : depth += 1
                    Case ")"c : depth -= 1
                    Case ","c
                        If depth = 0 Then res.Add(body.Substring(start, i - start)) : start = i + 1
                End Select
            Next
            res.Add(body.Substring(start))
            res.RemoveAll(Function(x) x.Trim() = "")
            Return res
        End Function

        ' ALTER COLUMN / ADD DEFAULT: SQLite keeps a table's definition fixed, so the table is rebuilt with the new column definition.
        Private Shared Function RebuildTable(cn As SqliteConnection, table As String, column As String, newDef As String, newDefault As String) As String
            Dim createSql As String = Nothing
            Using cmd = cn.CreateCommand()
                cmd.CommandText = "SELECT sql FROM sqlite_master WHERE type='table' AND name=@t COLLATE NOCASE"
                cmd.Parameters.AddWithValue("@t", table)
                createSql = TryCast(cmd.ExecuteScalar(), String)
            End Using
            If createSql Is Nothing Then Throw AdoError("The Microsoft Access database engine cannot find the input table or query '" & table & "'.")
            Dim open = createSql.IndexOf("("c), close = createSql.LastIndexOf(")"c)
            Dim defs = SplitTopLevel(createSql.Substring(open + 1, close - open - 1))
            Dim found = False
            For i = 0 To defs.Count - 1
                Dim d = defs(i).Trim()
                Dim nm = Regex.Match(d, "^(\[[^\]]+\]|""[^""]+""|\w+)")
                If nm.Success AndAlso String.Equals(Unbracket(nm.Value.Trim(""""c)), column, StringComparison.OrdinalIgnoreCase) Then
                    found = True
                    If newDef IsNot Nothing Then
                        defs(i) = ColumnDef(Bracket(column) & " " & newDef)
                    Else
                        defs(i) = Regex.Replace(d, "\s+DEFAULT\s+(\([^)]*\)|\S+)", "", RX) & " DEFAULT " & newDefault
                    End If
                End If
            Next
            If Not found Then Throw AdoError("Invalid field definition '" & column & "' in definition of index or relationship.")
            Dim tmp = Bracket("~tmp_" & table)
            Dim cols As New List(Of String)
            Using cmd = cn.CreateCommand()
                cmd.CommandText = "PRAGMA table_info(" & Bracket(table) & ")"
                Using r = cmd.ExecuteReader()
                    Do While r.Read() : cols.Add(Bracket(r.GetString(1))) : Loop
                End Using
            End Using
            Dim list = String.Join(", ", cols)
            Return "SAVEPOINT rebuild; CREATE TABLE " & tmp & " (" & String.Join(", ", defs) & "); INSERT INTO " & tmp & " (" & list & ") SELECT " & list & " FROM " & Bracket(table) &
                "; DROP TABLE " & Bracket(table) & "; ALTER TABLE " & tmp & " RENAME TO " & Bracket(table) & "; RELEASE rebuild"
        End Function
#End Region

#Region "Values"
        ''' <summary>The Access family of a declared SQLite column type: text, date, bool, int32, int16, byte, int64, double, single, decimal, or "" (as stored).</summary>
        Public Shared Function ColumnKind(declType As String) As String
            Dim t = If(declType, "").ToUpperInvariant()
            If t = "" Then Return ""
            If t.Contains("CHAR") OrElse t.Contains("TEXT") OrElse t.Contains("MEMO") OrElse t.Contains("CLOB") OrElse t.Contains("NOTE") OrElse t.Contains("STRING") Then Return "text"
            If t.Contains("DATE") OrElse t.Contains("TIME") Then Return "date"
            If t.Contains("YESNO") OrElse t.StartsWith("BIT") OrElse t.Contains("BOOL") OrElse t.Contains("LOGICAL") Then Return "bool"
            If t.Contains("BIGINT") Then Return "int64"
            If t.Contains("SMALLINT") OrElse t.StartsWith("SHORT") OrElse t.Contains("INTEGER2") Then Return "int16"
            If t.Contains("TINYINT") OrElse t.StartsWith("BYTE") Then Return "byte"
            If t.Contains("INT") OrElse t.StartsWith("LONG") OrElse t.Contains("COUNTER") OrElse t.Contains("AUTOINCREMENT") Then Return "int32"
            If t.Contains("CURRENCY") OrElse t.Contains("MONEY") OrElse t.Contains("DECIMAL") OrElse t.Contains("NUMERIC") Then Return "decimal"
            If t.StartsWith("REAL") OrElse t.StartsWith("SINGLE") Then Return "single"
            If t.Contains("DOUBLE") OrElse t.Contains("FLOAT") OrElse t.Contains("NUMBER") Then Return "double"
            Return ""
        End Function

        Public Shared Function ClrType(declType As String) As Type
            Select Case ColumnKind(declType)
                Case "text" : Return GetType(String)
                Case "date" : Return GetType(DateTime)
                Case "bool" : Return GetType(Boolean)
                Case "int32" : Return GetType(Integer)
                Case "int16" : Return GetType(Short)
                Case "byte" : Return GetType(Byte)
                Case "int64" : Return GetType(Long)
                Case "double" : Return GetType(Double)
                Case "single" : Return GetType(Single)
                Case "decimal" : Return GetType(Decimal)
            End Select
            Return GetType(Object)
        End Function

        Public Shared Function AdoType(declType As String) As DataTypeEnum
            Select Case ColumnKind(declType)
                Case "text" : Return If(declType.ToUpperInvariant().Contains("MEMO"), DataTypeEnum.adLongVarWChar, DataTypeEnum.adVarWChar)
                Case "date" : Return DataTypeEnum.adDate
                Case "bool" : Return DataTypeEnum.adBoolean
                Case "int32" : Return DataTypeEnum.adInteger
                Case "int16" : Return DataTypeEnum.adSmallInt
                Case "byte" : Return DataTypeEnum.adUnsignedTinyInt
                Case "int64" : Return DataTypeEnum.adBigInt
                Case "double" : Return DataTypeEnum.adDouble
                Case "single" : Return DataTypeEnum.adSingle
                Case "decimal" : Return DataTypeEnum.adCurrency
            End Select
            Return DataTypeEnum.adVariant
        End Function

        Public Shared Function DefinedSize(declType As String) As Integer
            Dim m = Regex.Match(If(declType, ""), "\(\s*(\d+)")
            Select Case ColumnKind(declType)
                Case "text"
                    If m.Success Then Return CInt(m.Groups(1).Value)
                    Return If(declType.ToUpperInvariant().Contains("MEMO"), 536870910, 255)
                Case "date", "double", "int64", "decimal" : Return 8
                Case "int32", "single" : Return 4
                Case "int16", "bool" : Return 2
                Case "byte" : Return 1
            End Select
            Return 16
        End Function

        ''' <summary>A column value as Access gives it: DBNull for NULL, Long as Integer, Yes/No as Boolean, dates (also text written by the code) as Date.</summary>
        Public Shared Function ReadValue(r As SqliteDataReader, i As Integer) As Object
            If r.IsDBNull(i) Then Return DBNull.Value
            Dim kind = ColumnKind(r.GetDataTypeName(i))
            Dim v As Object
            Try
                v = r.GetValue(i)
            Catch ex As Exception
                Try
                    v = r.GetString(i)
                Catch
                    Return DBNull.Value
                End Try
            End Try
            Return Coerce(v, kind)
        End Function

        Public Shared Function Coerce(v As Object, kind As String) As Object
            If v Is Nothing OrElse TypeOf v Is DBNull Then Return DBNull.Value
            Try
                Select Case kind
                    Case "date"
                        If TypeOf v Is DateTime Then Return v
                        If TypeOf v Is String Then
                            Dim d As DateTime
                            If DateTime.TryParse(CStr(v), CultureInfo.CurrentCulture, DateTimeStyles.None, d) OrElse DateTime.TryParse(CStr(v), CultureInfo.InvariantCulture, DateTimeStyles.None, d) Then Return d
                            Return v
                        End If
                        If IsNumeric(v) Then Return DateTime.FromOADate(CDbl(v))
                    Case "bool" : If TypeOf v Is String Then Return CBool(v) Else Return CDbl(v) <> 0
                    Case "int32", "" : If TypeOf v Is Long AndAlso CLng(v) >= Integer.MinValue AndAlso CLng(v) <= Integer.MaxValue Then Return CInt(v)
                    Case "int16" : If IsNumeric(v) Then Return CShort(v)
                    Case "byte" : If IsNumeric(v) Then Return CByte(v)
                    Case "double" : If IsNumeric(v) Then Return CDbl(v)
                    Case "decimal" : If IsNumeric(v) Then Return CDec(v)
                    Case "text" : If Not TypeOf v Is String AndAlso Not TypeOf v Is Byte() Then Return Convert.ToString(v, CultureInfo.InvariantCulture)
                End Select
            Catch
            End Try
            Return v
        End Function

        ''' <summary>What is stored for a value written to a column of that kind: Yes/No as -1/0, dates as ISO text, "" in a number or date column as NULL.</summary>
        Public Shared Function ToStorage(value As Object, kind As String) As Object
            If value Is Nothing OrElse TypeOf value Is DBNull Then Return DBNull.Value
            If TypeOf value Is [Enum] Then value = Convert.ToInt64(value)
            Select Case kind
                Case "text"
                    If TypeOf value Is Boolean Then Return If(CBool(value), "True", "False")
                    If TypeOf value Is DateTime Then Return CStr(value)
                    If TypeOf value Is String OrElse TypeOf value Is Byte() Then Return value
                    Return CStr(value)
                Case "bool"
                    If TypeOf value Is String AndAlso CStr(value).Trim() = "" Then Return DBNull.Value
                    If TypeOf value Is String AndAlso Not IsNumeric(value) Then
                        Dim sv = CStr(value).Trim().ToUpperInvariant()
                        If sv = "YES" OrElse sv = "ON" Then Return -1
                        If sv = "NO" OrElse sv = "OFF" Then Return 0
                    End If
                    Return If(CBool(value), -1, 0)
                Case "date"
                    If TypeOf value Is DateTime Then Return CDate(value).ToString("yyyy-MM-dd HH:mm:ss", CultureInfo.InvariantCulture)
                    If TypeOf value Is String Then
                        If CStr(value).Trim() = "" Then Return DBNull.Value
                        Dim d = Coerce(value, "date")
                        If TypeOf d Is DateTime Then Return CDate(d).ToString("yyyy-MM-dd HH:mm:ss", CultureInfo.InvariantCulture)
                        Throw AdoError("Data type mismatch in criteria expression.")
                    End If
                    If IsNumeric(value) Then Return DateTime.FromOADate(CDbl(value)).ToString("yyyy-MM-dd HH:mm:ss", CultureInfo.InvariantCulture)
                Case "int32", "int16", "byte", "int64", "double", "single", "decimal"
                    If TypeOf value Is Boolean Then Return If(CBool(value), -1, 0)
                    If TypeOf value Is String Then
                        If CStr(value).Trim() = "" Then Return DBNull.Value
                        If Not IsNumeric(value) Then Throw AdoError("Data type mismatch in criteria expression.")
                        If kind = "double" OrElse kind = "single" OrElse kind = "decimal" Then Return CDbl(value)
                        ' A numeric string is rounded and stored with no range check for its kind,
                        ' so "300" goes into a Byte column and "40000" into a SMALLINT one, where
                        ' Access reports an overflow. Non-string numbers further down are stored
                        ' unchecked as well.
                        Return CLng(Math.Round(CDbl(value)))
                    End If
                    If TypeOf value Is DateTime Then Return CDate(value).ToOADate()
                    If TypeOf value Is Decimal Then Return CDbl(value)
                Case Else
                    If TypeOf value Is Boolean Then Return If(CBool(value), -1, 0)
                    If TypeOf value Is DateTime Then Return CDate(value).ToString("yyyy-MM-dd HH:mm:ss", CultureInfo.InvariantCulture)
                    If TypeOf value Is Decimal Then Return CDbl(value)
            End Select
            Return value
        End Function

        ''' <summary>Binds positional parameters ("?" markers) in order.</summary>
        Public Shared Sub BindParameters(cmd As SqliteCommand, values As IEnumerable(Of KeyValuePair(Of String, Object)))
            Dim i = 0
            For Each kv In values
                i += 1
                Dim p = cmd.CreateParameter()
                p.ParameterName = "@p" & i
                p.Value = ToStorage(kv.Value, kv.Key)
                cmd.Parameters.Add(p)
            Next
        End Sub

        ''' <summary>Runs one translated text on a connection; multi-statement texts run in order. Returns the rows changed.</summary>
        Public Shared Function ExecuteNonQuery(cn As SqliteConnection, sql As String, Optional values As IEnumerable(Of KeyValuePair(Of String, Object)) = Nothing) As Integer
            Try
                Using cmd = cn.CreateCommand()
                    cmd.CommandText = Prepare(cn, sql)
                    If values IsNot Nothing Then BindParameters(cmd, values)
                    Return Math.Max(cmd.ExecuteNonQuery(), 0)
                End Using
            Catch ex As Exception
                Throw ProviderError(ex)
            End Try
        End Function

        ''' <summary>Reads a whole result into a DataTable with Access's column types.</summary>
        Public Shared Function Query(cn As SqliteConnection, sql As String, Optional values As IEnumerable(Of KeyValuePair(Of String, Object)) = Nothing) As DataTable
            Try
                Using cmd = cn.CreateCommand()
                    cmd.CommandText = Prepare(cn, sql)
                    If values IsNot Nothing Then BindParameters(cmd, values)
                    Using r = cmd.ExecuteReader()
                        Return ReadTable(r)
                    End Using
                End Using
            Catch ex As Exception
                Throw ProviderError(ex)
            End Try
        End Function

        Public Shared Function ReadTable(r As SqliteDataReader) As DataTable
            Dim dt As New DataTable
            Dim kinds As New List(Of String)
            For i = 0 To r.FieldCount - 1
                Dim name = r.GetName(i), n = name, k = 1
                Do While dt.Columns.Contains(n) : n = name & k : k += 1 : Loop
                kinds.Add(ColumnKind(r.GetDataTypeName(i)))
                dt.Columns.Add(n, ClrType(r.GetDataTypeName(i)))
            Next
            Do While r.Read()
                Dim row = dt.NewRow()
                For i = 0 To r.FieldCount - 1
                    Dim v = ReadValue(r, i)
                    If dt.Columns(i).DataType IsNot GetType(Object) AndAlso Not TypeOf v Is DBNull AndAlso v.GetType() IsNot dt.Columns(i).DataType Then
                        Try
                            v = Convert.ChangeType(v, dt.Columns(i).DataType, CultureInfo.CurrentCulture)
                        Catch
                            v = DBNull.Value
                        End Try
                    End If
                    row(i) = v
                Next
                dt.Rows.Add(row)
            Loop
            dt.AcceptChanges()
            Return dt
        End Function
#End Region

#Region "Schema"
        ''' <summary>OLE DB's TABLES rowset: TABLE_CATALOG, TABLE_SCHEMA, TABLE_NAME, TABLE_TYPE ("TABLE", "VIEW"), ...</summary>
        Public Shared Function TablesSchema(cn As SqliteConnection, Optional tableName As String = Nothing, Optional tableType As String = Nothing) As DataTable
            Dim dt As New DataTable("Tables")
            For Each c In {"TABLE_CATALOG", "TABLE_SCHEMA", "TABLE_NAME", "TABLE_TYPE", "TABLE_GUID", "DESCRIPTION"}
                dt.Columns.Add(c, GetType(String))
            Next
            dt.Columns.Add("TABLE_PROPID", GetType(Long))
            dt.Columns.Add("DATE_CREATED", GetType(DateTime))
            dt.Columns.Add("DATE_MODIFIED", GetType(DateTime))
            Using cmd = cn.CreateCommand()
                cmd.CommandText = "SELECT name, type FROM sqlite_master WHERE type IN ('table','view') AND name NOT LIKE 'sqlite\_%' ESCAPE '\' ORDER BY name"
                Using r = cmd.ExecuteReader()
                    Do While r.Read()
                        Dim n = r.GetString(0), ty = If(r.GetString(1) = "view", "VIEW", "TABLE")
                        If tableName IsNot Nothing AndAlso Not String.Equals(n, tableName, StringComparison.OrdinalIgnoreCase) Then Continue Do
                        If tableType IsNot Nothing AndAlso Not String.Equals(ty, tableType, StringComparison.OrdinalIgnoreCase) Then Continue Do
                        ' TABLE_GUID, DESCRIPTION, TABLE_PROPID and both dates are always null
                        ' here, and only TABLE or VIEW rows appear. The Access provider fills the
                        ' dates and also lists its own system tables as SYSTEM TABLE.
                        dt.Rows.Add(DBNull.Value, DBNull.Value, n, ty, DBNull.Value, DBNull.Value, DBNull.Value, DBNull.Value, DBNull.Value)
                    Loop
                End Using
            End Using
            Return dt
        End Function

        ''' <summary>OLE DB's COLUMNS rowset: TABLE_NAME, COLUMN_NAME, ORDINAL_POSITION, DATA_TYPE, ...</summary>
        Public Shared Function ColumnsSchema(cn As SqliteConnection, Optional tableName As String = Nothing, Optional columnName As String = Nothing) As DataTable
            Dim dt As New DataTable("Columns")
            For Each c In {"TABLE_CATALOG", "TABLE_SCHEMA", "TABLE_NAME", "COLUMN_NAME"}
                dt.Columns.Add(c, GetType(String))
            Next
            dt.Columns.Add("ORDINAL_POSITION", GetType(Long))
            dt.Columns.Add("COLUMN_HASDEFAULT", GetType(Boolean))
            dt.Columns.Add("COLUMN_DEFAULT", GetType(String))
            dt.Columns.Add("IS_NULLABLE", GetType(Boolean))
            dt.Columns.Add("DATA_TYPE", GetType(Integer))
            ' This rowset has only these ten columns. OLE DB's COLUMNS rowset also carries others,
            ' such as COLUMN_FLAGS, NUMERIC_PRECISION and NUMERIC_SCALE, so code that reads them
            ' fails here.
            dt.Columns.Add("CHARACTER_MAXIMUM_LENGTH", GetType(Long))
            Dim tables = TablesSchema(cn, tableName).Rows.Cast(Of DataRow).Select(Function(x) CStr(x("TABLE_NAME"))).ToList()
            For Each t In tables
                Using cmd = cn.CreateCommand()
                    cmd.CommandText = "PRAGMA table_info(" & Bracket(t) & ")"
                    Using r = cmd.ExecuteReader()
                        Do While r.Read()
                            Dim cname = r.GetString(1), decl = If(r.IsDBNull(2), "", r.GetString(2))
                            If columnName IsNot Nothing AndAlso Not String.Equals(cname, columnName, StringComparison.OrdinalIgnoreCase) Then Continue Do
                            dt.Rows.Add(DBNull.Value, DBNull.Value, t, cname, r.GetInt64(0) + 1, Not r.IsDBNull(4), If(r.IsDBNull(4), DBNull.Value, CObj(r.GetValue(4).ToString())), r.GetInt64(3) = 0, CInt(AdoType(decl)), If(ColumnKind(decl) = "text", CObj(CLng(DefinedSize(decl))), DBNull.Value))
                        Loop
                    End Using
                End Using
            Next
            Return dt
        End Function
#End Region
    End Class

#Region "Access functions SQLite lacks"
    <SqliteFunction(Name:="format", Arguments:=2, FuncType:=FunctionType.Scalar)>
    Friend Class AccessFormat
        Inherits SqliteFunction
        Public Overrides Function Invoke(args() As Object) As Object
            If args(0) Is Nothing OrElse TypeOf args(0) Is DBNull Then Return DBNull.Value
            Dim v = args(0)
            If TypeOf v Is String AndAlso IsNumeric(v) Then v = CDbl(v)
            Return Microsoft.VisualBasic.Strings.Format(v, If(TypeOf args(1) Is DBNull, "", CStr(args(1))))
        End Function
    End Class

    <SqliteFunction(Name:="ucase", Arguments:=1, FuncType:=FunctionType.Scalar)>
    Friend Class AccessUCase
        Inherits SqliteFunction
        Public Overrides Function Invoke(args() As Object) As Object
            If args(0) Is Nothing OrElse TypeOf args(0) Is DBNull Then Return DBNull.Value
            Return CStr(args(0)).ToUpper()
        End Function
    End Class

    <SqliteFunction(Name:="lcase", Arguments:=1, FuncType:=FunctionType.Scalar)>
    Friend Class AccessLCase
        Inherits SqliteFunction
        Public Overrides Function Invoke(args() As Object) As Object
            If args(0) Is Nothing OrElse TypeOf args(0) Is DBNull Then Return DBNull.Value
            Return CStr(args(0)).ToLower()
        End Function
    End Class

    <SqliteFunction(Name:="cint", Arguments:=1, FuncType:=FunctionType.Scalar)>
    Friend Class AccessCInt
        Inherits SqliteFunction
        Public Overrides Function Invoke(args() As Object) As Object
            If args(0) Is Nothing OrElse TypeOf args(0) Is DBNull Then Return DBNull.Value
            ' The VB.NET CInt used here is 32-bit, so cint(40000) gives 40000. Access's CInt
            ' returns a 16-bit Integer and raises an overflow above 32767. Both round halves to
            ' even, so cint(2.5) is 2.
            Return CLng(CInt(args(0)))
        End Function
    End Class
#End Region
End Namespace
