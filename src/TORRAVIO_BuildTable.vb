''' <summary>
''' Creates per-code database tables and alters their columns over either an Access or a SQL Server
''' connection. DoBuildSubCodeTable reads the code's attribute rows through the shared globalDbs
''' connection and globalRst recordset. It turns each row into a bracketed column definition using
''' the type translator for the current ConnectionType, appends those to a fixed column set chosen
''' by FTType, and hands the CREATE TABLE text to ExecuteNonQuery. When that statement fails with a
''' message containing "already", ExecuteNonQuery uses AddField and addConstraint to add a Projid
''' column and its Project foreign key. TableExist checks the schema over its own OleDb connection.
''' </summary>
Public Class TORRAVIO_BuildTable

Enum BuildTableOption
    DropNoRename = 1
    RenameExisting   'renames existing table
End Enum

Public Shared Function TableExist(tblName As String, Optional cnnStr As String = "") As Boolean   'Returns True If Table Exists in Schema

    ' An empty connection string falls back to DwgDB, so callers normally pass only the table
    ' name.
    If cnnStr = "" Then cnnStr = DwgDB
    Using cn As New OleDb.OleDbConnection(cnnStr)
        cn.Open()
        ' The restriction array is catalog, schema, table name, table type; only the name is
        ' fixed, so a match in any schema or of any table type counts.
        Dim rs As DataTable = cn.GetSchema("Tables", New String() {Nothing, Nothing, tblName, Nothing})
        Return rs.Rows.Count > 0
    End Using
End Function

''' <summary>
''' Returns no value on any path, so callers get 0. The FT_LINE and FT_POINT tables are named by
''' code alone, while every other FTType gets an SC_ prefix.
''' </summary>
Public Function DoBuildSubCodeTable(ByVal code As String, Optional ByVal CheckIfExists As Boolean = False, Optional ByVal frm As frmStatus = Nothing, Optional FTType As String = "") As Integer

    If CheckIfExists Then
        ' The check is always made against the SC_ name, whatever FTType is.
        If TableExist("SC_" & code) Then Exit Function
    End If
    'If Exists means we've already set the table up
    Dim Fields As String = ""
    Dim i As Integer = 0
    Dim Attributes() As TORRAVIO_CodeAttributes
    ' Doubling quotes keeps the code a single SQL literal, so O'Neil becomes O''Neil inside the
    ' WHERE clause.
    Dim SqlCode As String = Replace(code, "'", "''")
    ' Only attribute rows whose Column is above the threshold become extra columns. The threshold
    ' is 7 by default, 12 for FT_LINE and 8 for FT_POINT, and rows are kept in Column order so
    ' table columns follow it.
    Dim CodeQuery As String = "select [Code],[Column], [Attribute], [Dictionary] from [Attribute] Where [Column] > 7 AND [Code] = '" & SqlCode & "' order by [Column]"
    If FTType = "FT_LINE" Then
        CodeQuery = "select [Code],[Column], [Attribute], [Dictionary] from [Attribute] Where [Column] > 12 AND [Code] = '" & SqlCode & "' order by [Column]"
    ElseIf FTType = "FT_POINT" Then
        CodeQuery = "select [Code],[Column], [Attribute], [Dictionary] from [Attribute] Where [Column] > 8 AND [Code] = '" & SqlCode & "' order by [Column]"
    End If

    ' State 0 is adStateClosed, so the shared connection is opened only when no earlier call has
    ' left it open.
    If globalDbs.State = 0 Then globalDbs.Open(DwgDB)
    Try
        ' A keyset cursor is needed because RecordCount sizes the array below; a forward-only
        ' cursor reports -1 there.
        globalRst.Open(CodeQuery, globalDbs, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockOptimistic)
        ' The outer loop runs at most once, because the inner loop leaves the recordset at EOF.
        ' With no matching rows, Fields stays empty and only the fixed columns are created.
        Do While globalRst.EOF = False
            Dim Attribute As TORRAVIO_CodeAttributes
            globalRst.MoveFirst()
            ' The array is sized once from RecordCount, so i must start at 0 and stay in step with
            ' MoveNext.
            ReDim Attributes(globalRst.RecordCount - 1)
            Do While globalRst.EOF = False
                Attribute = New TORRAVIO_CodeAttributes
                Attribute.Code = globalRst.Fields(0).Value
                Attribute.Column = globalRst.Fields(1).Value
                Attribute.Attribute = globalRst.Fields(2).Value
                ' The Dictionary value is stored already translated, so Attributes(j).Dictionary
                ' can be pasted straight into the DDL.
                If ConnectionType = ConnectionType.SQLServer Then
                    Attribute.Dictionary = TranslateFieldTypeSqlSvr(globalRst.Fields(3).Value)
                Else
                    Attribute.Dictionary = TranslateFieldTypeAccess(globalRst.Fields(3).Value)
                End If
                Attributes(i) = Attribute
                i += 1
                globalRst.MoveNext()
            Loop
            ' Each definition starts with a comma so Fields can follow a fixed column directly. On
            ' Access, attributes Depth (Number) and Note (Text50) give ",[Depth] Double,[Note]
            ' TEXT(50)".
            For j As Long = 0 To Attributes.Count - 1
                Fields = Fields & "," & BracketName(Attributes(j).Attribute) & " " & Attributes(j).Dictionary
            Next
        Loop
    Catch ex As Exception
        Dim ut As New glbUtils
        ' After a read failure the error is logged and the method returns before any table is
        ' created.
        ut.Write_Error_Log(ex.Message, 0, 0)
        Exit Function
    Finally
        ' Closing in Finally leaves the shared globalRst free for the next caller, whether or not
        ' the read succeeded.
        If globalRst.State <> ADODB.ObjectStateEnum.adStateClosed Then globalRst.Close()
    End Try

    Dim TblSqlAccess As String = ""
    If FTType = "FT_LINE" Then
        If ConnectionType = ConnectionType.SQLServer Then
            ' On SQL Server every fixed column type goes through TranslateFieldTypeSqlSvr, and
            ' FTID becomes an identity column to match the Access counter.
            TblSqlAccess = "CREATE TABLE " & BracketName(code) & " (FTID  int identity(1,1) not null,AID " & TranslateFieldTypeSqlSvr("Long") & ",MID " & TranslateFieldTypeSqlSvr("Long") & ",Code " & TranslateFieldTypeSqlSvr("Text50") & ",Beg_Sta " & TranslateFieldTypeSqlSvr("DOUBLE") & ",End_Sta " & TranslateFieldTypeSqlSvr("DOUBLE") & ",Beg_Mea " & TranslateFieldTypeSqlSvr("DOUBLE") & ",End_Mea " & TranslateFieldTypeSqlSvr("DOUBLE") & ",BegEQSta " & TranslateFieldTypeSqlSvr("DOUBLE") & ",EndEQSta " & TranslateFieldTypeSqlSvr("DOUBLE") & ",BegSlopeSta " & TranslateFieldTypeSqlSvr("DOUBLE") & ",EndSlopeSta " & TranslateFieldTypeSqlSvr("DOUBLE") & ",FileName " & TranslateFieldTypeSqlSvr("Text255") & ",[User] " & TranslateFieldTypeSqlSvr("Text255") & ",[Active] " & TranslateFieldTypeSqlSvr("YESNO") & " DEFAULT 1,[LastModifiedDate] DATETIME, Source " & TranslateFieldTypeSqlSvr("Long") & Fields & ",Primary Key (FTID))"
        Else
            TblSqlAccess = "CREATE TABLE " & BracketName(code) & " (FTID  counter NOT NULL, AID LONG,MID LONG,Code TEXT(50),Beg_Sta DOUBLE,End_Sta DOUBLE,Beg_Mea DOUBLE,End_Mea DOUBLE,BegEQSta DOUBLE,EndEQSta DOUBLE,BegSlopeSta DOUBLE,EndSlopeSta DOUBLE,FileName TEXT(255),[User] TEXT(255),[Active] YESNO DEFAULT 1,[LastModifiedDate] DATETIME, Source LONG" & Fields & ",Primary Key (FTID))"
        End If
    ElseIf FTType = "FT_POINT" Then
        If ConnectionType = ConnectionType.SQLServer Then
            TblSqlAccess = "CREATE TABLE " & BracketName(code) & " (FTID  int identity(1,1) not null,AID " & TranslateFieldTypeSqlSvr("Long") & ",MID " & TranslateFieldTypeSqlSvr("Long") & ",Code " & TranslateFieldTypeSqlSvr("Text50") & ",Station " & TranslateFieldTypeSqlSvr("DOUBLE") & ",Measure " & TranslateFieldTypeSqlSvr("DOUBLE") & ",EQSta " & TranslateFieldTypeSqlSvr("DOUBLE") & ",SlopeSta " & TranslateFieldTypeSqlSvr("DOUBLE") & ",FileName " & TranslateFieldTypeSqlSvr("Text255") & ",[User] " & TranslateFieldTypeSqlSvr("Text255") & ",[Active] " & TranslateFieldTypeSqlSvr("YESNO") & " DEFAULT 1,[LastModifiedDate]  DATETIME, Source " & TranslateFieldTypeSqlSvr("Long") & Fields & ",Primary Key (FTID))"
        Else
            TblSqlAccess = "CREATE TABLE " & BracketName(code) & " (FTID  counter NOT NULL, AID LONG,MID LONG,Code TEXT(50),Station DOUBLE,Measure DOUBLE,EQSta DOUBLE,SlopeSta DOUBLE,FileName TEXT(255),[User] TEXT(255),[Active] YESNO DEFAULT 1,[LastModifiedDate] DATETIME, Source LONG" & Fields & ",Primary Key (FTID))"
        End If
    Else
        If ConnectionType = ConnectionType.SQLServer Then
            ' The attribute columns sit between Elevation and Projid in this layout, whereas the
            ' FT layouts add them at the end.
            TblSqlAccess = "CREATE TABLE " & BracketName("SC_" & code) & " (POINT_ID  int identity(1,1) not null,ImportID " & TranslateFieldTypeSqlSvr("Long") & ",Point_No " & TranslateFieldTypeSqlSvr("Text255") & ",Code " & TranslateFieldTypeSqlSvr("Text50") & ",Northing " & TranslateFieldTypeSqlSvr("DOUBLE") & ",Easting " & TranslateFieldTypeSqlSvr("DOUBLE") & ",Elevation " & TranslateFieldTypeSqlSvr("DOUBLE") & Fields & ",Projid " & TranslateFieldTypeSqlSvr("LONG") & ",[LastScanDate] DATETIME, [Active] " & TranslateFieldTypeSqlSvr("YESNO") & " DEFAULT 1,[TORRAVIO_Identifier] " & TranslateFieldTypeSqlSvr("Long") & " DEFAULT 1,Primary Key (POINT_ID))"
        Else
            TblSqlAccess = "CREATE TABLE " & BracketName("SC_" & code) & " (POINT_ID  counter NOT NULL, ImportID LONG,Point_No TEXT(255),Code TEXT(50),Northing DOUBLE,Easting DOUBLE,Elevation DOUBLE" & Fields & ",Projid LONG, [LastScanDate] DATETIME, [Active] YESNO DEFAULT 1,[TORRAVIO_Identifier] LONG DEFAULT 1,Primary Key (POINT_ID))"
        End If

    End If

    ' A status form, when given, shows progress; without one, the branch below may write a log
    ' line.
    If IsNothing(frm) = False Then
        frm.txtStatus.Text = "Build Table : SC_" & code
    Else
        If FTType <> "FT_LINE" = True Or FTType = "FT_POINT" Then
            Dim ut As New glbUtils
            ut.Write_Error_Log("Cannot Create SC_" & code & " Table!", 0, 0)
        End If
    End If

    ExecuteNonQuery(TblSqlAccess, code)
End Function

''' <summary>
''' Errors are swallowed here rather than raised, so DoBuildSubCodeTable always finishes after
''' attempting the CREATE.
''' </summary>
Private Sub ExecuteNonQuery(ByVal TblSqlAccess As String, ByRef code As String)
    If globalDbs.State = 0 Then globalDbs.Open(DwgDB)
    Try
        globalDbs.Execute(TblSqlAccess)
    Catch ex As Exception
        ' For codes not starting with FT_, an "already" error counts as the table existing; Projid
        ' and its constraint are then added so older tables gain them. Both helpers suppress their
        ' own failures.
        If Not code.StartsWith("FT_") Then
            Dim Tbl As String = "SC_" & code
            If ex.Message.Contains("already") Then
                'table exists - skip
                'Lets make sure ProjID is in table first
                AddField(globalDbs, Tbl, "Projid", "", "LONG")
                addConstraint(globalDbs, "Project_" & Tbl, Tbl, "Project", "ProjID", "ProjID")
            Else
                Dim ut As New glbUtils
                ut.Write_Error_Log(ex.Message, 0, 0)

            End If
        Else
            ' FT_ codes ignore an existing table and log every other error.
            If Not ex.Message.Contains("already") Then
                Dim ut As New glbUtils
                ut.Write_Error_Log(ex.Message, 0, 0)
            End If
        End If

    End Try
End Sub

Public Function AddField(ByVal Conn As ADODB.Connection, ByVal txtTableName As String, ByVal Txtfieldname As String, ByVal TxtDefault As String, ByVal FieldDatatype As String) As Boolean
    Dim Sql As String = ""
    ' A connection string containing ":" or two backslashes is treated as a file path and the type
    ' is used as given. Any other string goes through TranslateFieldTypeSqlSvr.
    If Conn.ConnectionString.Contains(":") = True Or Conn.ConnectionString.Contains("\\") Then
    Else
        FieldDatatype = TranslateFieldTypeSqlSvr(FieldDatatype.ToString)
    End If
    Try
        Sql = "ALTER TABLE " & BracketName(txtTableName) & " ADD " & BracketName(Txtfieldname) & " " & FieldDatatype.ToString
        ' A default is appended only when it has non-blank text; it is inserted raw, so string
        ' defaults must carry their own quotes.
        If Len(Trim(TxtDefault)) > 0 Then
            Sql = Sql & " DEFAULT " & TxtDefault
        End If
        Conn.Execute(Sql)
        AddField = True
    Catch ex As Exception
        ' Errors containing "already" or "unique" are silent, so re-adding an existing column
        ' returns False without a message box.
        If ex.Message.Contains("already") = False And ex.Message.Contains("unique") = False Then
            MsgBox(ex.Message)
        End If

        AddField = False
    End Try

End Function

Public Function addConstraint(ByVal Conn As ADODB.Connection, ByVal Constraintname As String, ByVal Maintable As String, ByVal ForeignTable As String, ByVal MaintableField As String, ByVal ForeignTableField As String) As Boolean
    Try
        ' The cascade clauses mean deleting or renumbering a Project row also removes or updates
        ' the matching rows in Maintable.
        Dim sql As String = "ALTER TABLE " & BracketName(Maintable) & " ADD CONSTRAINT " & BracketName(Constraintname) & " FOREIGN KEY (" & BracketName(MaintableField) & ")  REFERENCES " & BracketName(ForeignTable) & " (" & BracketName(ForeignTableField) & ") ON DELETE CASCADE ON UPDATE CASCADE"
        ' CommandTimeout is in seconds, allowing 300 seconds for adding the key to a large
        ' existing table.
        Conn.CommandTimeout = 300
        Conn.Execute(sql)
        addConstraint = True
    Catch ex As Exception
        ' Every failure, including an existing constraint, simply yields False with nothing
        ' logged.
        addConstraint = False
    End Try

End Function

Public Function UpdateField(ByVal Conn As ADODB.Connection, ByVal txtTableName As String, ByVal Txtfieldname As String, ByVal TxtDefault As String, ByVal FieldDatatype As String) As Boolean
    Dim Sql As String = ""
    Try
        If ConnectionType = ConnectionType.SQLServer Then
            ' FieldDatatype is used as given here, with no translation, so callers pass a type the
            ' target database accepts.
            Sql = String.Format("ALTER TABLE {0} ALTER COLUMN {1} {2}", BracketName(txtTableName), BracketName(Txtfieldname), FieldDatatype)
            If Len(Trim(TxtDefault)) > 0 Then

                ' On SQL Server a non-blank default replaces the whole statement, so that call
                ' only adds a default constraint and leaves the column type unchanged.
                Sql = String.Format("ALTER TABLE {0} ADD DEFAULT ({1}) FOR {2}", BracketName(txtTableName), TxtDefault, BracketName(Txtfieldname))
            End If
        Else

            Sql = String.Format("ALTER TABLE {0} ALTER COLUMN {1} {2}", BracketName(txtTableName), BracketName(Txtfieldname), FieldDatatype)
            If Len(Trim(TxtDefault)) > 0 Then
                ' On Access the default is appended to the same ALTER COLUMN statement.
                Sql &= String.Format(" DEFAULT {0}", TxtDefault)
            End If

        End If
        Conn.Execute(Sql)

        UpdateField = True
    Catch ex As Exception
        If ex.Message.Contains("already") = False And ex.Message.Contains("unique") = False Then

            MsgBox(ex.Message)
        End If

        UpdateField = False
    End Try

End Function

Private Shared Function BracketName(ByVal name As String) As String
    ' Doubling closing brackets keeps a name one identifier, so a]b becomes [a]]b].
    Return "[" & Replace(name, "]", "]]") & "]"
End Function

Private Function TranslateFieldTypeAccess(value As String) As String
    ' The prefix test is case-sensitive, unlike the Select below, which lowercases the value.
    If value.StartsWith("Text") = True Then
        Dim sCount = Replace(value, "Text", "")
        If sCount = "" Then
            Return "Text(255)"
        End If

        ' The numeric suffix is compared to 255. Text300 becomes Memo, Text100 falls through to
        ' the Else branch as TEXT(255), and Text50 matches its own case.
        If Replace(value, "Text", "") > 255 Then
            Return "Memo"
        End If
    End If
    Select Case value.ToLower
        Case "autonumber"
            Return "counter"
        Case "text50"
            Return "TEXT(50)"
        Case "text255"
            Return "TEXT(255)"
        Case "number"
            Return "Double"
        Case "memo"
            Return "MEMO"
        Case "date"
            Return "DATETIME"
        Case "long"
            Return "LONG"
        Case "typelong"
            Return "LONG"
        Case Else
            ' Any unrecognised type, including unknown names, becomes TEXT(255).
            Return "TEXT(255)"
    End Select
End Function

Private Function TranslateFieldTypeSqlSvr(ByVal FieldType As String) As String
    If FieldType.StartsWith("Text") = True Then
        Dim sCount = Replace(FieldType, "Text", "")
        If sCount = "" Then
            Return "VARCHAR(255)"
        End If

        ' SQL Server output is capped at VARCHAR(255), so Text300 and memo both map to
        ' VARCHAR(255), unlike the Access Memo.
        If Replace(FieldType, "Text", "") > 255 Then
            Return "VARCHAR(255)"
        End If
    End If
    Select Case FieldType.ToLower
        Case "autonumber"
            ' Autonumber carries its own PRIMARY KEY, so it must not be combined with another
            ' primary key clause.
            Return "integer PRIMARY KEY"
        Case "text50"
            Return "VARCHAR(50)"
        Case "text255"
            Return "VARCHAR(255)"
        Case "number"
            Return "FLOAT"
        Case "double"
            Return "FLOAT"
        Case "memo"
            Return "VARCHAR(255)"
        Case "date"
            Return "DATETIME"
        Case "typelong"
            Return "INT"
        Case "long"
            Return "INT"
        Case "yesno"
            Return "Bit"
        Case Else
            Return "VARCHAR(255)"
    End Select
End Function

End Class
