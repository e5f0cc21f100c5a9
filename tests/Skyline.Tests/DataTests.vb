Imports System.Reflection
Imports Mono.Data.Sqlite

' The project's data paths over the SQLite seed: clsMain, BSD_Settings, recordsets as the forms use them, the start's
' version check, and the Access SQL the code sends.
<Collection("Skyline globals")>
Public Class DataTests
    Implements IDisposable

    ''' <summary>
    ''' Every reflective lookup in G resolves its type against this assembly; GetType is called with
    ''' True, so a renamed module throws at once instead of yielding Nothing.
    ''' </summary>
    Private Shared ReadOnly SkylineAsm As Assembly = GetType(Skyline.clsMain).Assembly
    ''' <summary>
    ''' xUnit builds a fresh instance for each test, and the new GUID gives each one its own folder
    ''' and seed file, so no test sees another's rows; Dispose deletes the folder.
    ''' </summary>
    Private ReadOnly _dir As String = Path.Combine(Path.GetTempPath(), "skyline_data_" & Guid.NewGuid().ToString("N"))
    ''' <summary>
    ''' Built once in the constructor and pushed into every global connection setting; the SQL
    ''' Server test restores AlignDB from it in its Finally.
    ''' </summary>
    Private ReadOnly _cs As String

    ' Skyline_Globals is a Friend module: its members are reached by reflection.
    Private Shared Property G(name As String) As Object
        Get
            ' The field is tried first, then the property; a name that is neither leaves
            ' GetProperty returning Nothing, so the call throws.
            Dim m = SkylineAsm.GetType("Skyline.Skyline_Globals", True)
            Dim f = m.GetField(name)
            Return If(f IsNot Nothing, f.GetValue(Nothing), m.GetProperty(name).GetValue(Nothing))
        End Get
        Set(value As Object)
            Dim m = SkylineAsm.GetType("Skyline.Skyline_Globals", True)
            Dim f = m.GetField(name)
            ' Same field-then-property order as the getter; the target is Nothing because the
            ' module's members are shared.
            If f IsNot Nothing Then f.SetValue(Nothing, value) Else m.GetProperty(name).SetValue(Nothing, value)
        End Set
    End Property

    ''' <summary>
    ''' The shared connection held in globalDbs; the constructor and Dispose close it, so each test
    ''' starts closed, and Rs opens it on demand.
    ''' </summary>
    Private Shared ReadOnly Property Db As ADODB.Connection
        Get
            Return CType(G("globalDbs"), ADODB.Connection)
        End Get
    End Property

    ' The seed .ci/run makes with sqlite3 (SKYLINE_SEED), or else one made here from the schema that ships in src/.
    Friend Shared Function MakeSeed(file As String) As String
        ' A prepared seed wins only when the variable is set and names an existing file; the copy
        ' overwrites, so the destination path is always returned fresh.
        Dim made = Environment.GetEnvironmentVariable("SKYLINE_SEED")
        If Not String.IsNullOrEmpty(made) AndAlso System.IO.File.Exists(made) Then
            System.IO.File.Copy(made, file, True)
            Return file
        End If
        ' Walks up from the test binaries until a folder holds src/Skyline.seed.sql; if no
        ' ancestor does, d ends as Nothing and the read below fails.
        Dim d = New DirectoryInfo(AppDomain.CurrentDomain.BaseDirectory)
        Do Until d Is Nothing OrElse System.IO.File.Exists(Path.Combine(d.FullName, "src", "Skyline.seed.sql"))
            d = d.Parent
        Loop
        ' Opening creates the SQLite file; the whole schema script goes in as one command text.
        Using cn As New SqliteConnection("Data Source=" & file)
            cn.Open()
            Using cmd = cn.CreateCommand()
                cmd.CommandText = System.IO.File.ReadAllText(Path.Combine(d.FullName, "src", "Skyline.seed.sql"))
                cmd.ExecuteNonQuery()
            End Using
        End Using
        ' Both branches return the path they were given, so GroupTests can use the result as its
        ' own seed file name.
        Return file
    End Function

    ''' <summary>
    ''' Tests in the "Skyline globals" collection run one at a time, which is what lets this
    ''' constructor repoint shared globals without racing other tests.
    ''' </summary>
    Public Sub New()
        Directory.CreateDirectory(_dir)
        MakeSeed(Path.Combine(_dir, "Skyline.mdb"))
        ' The string classMain.InitSkyline builds for an Access seed (it appends "\" to DbaseDir).
        _cs = "Provider=Microsoft.ACE.OLEDB.12.0;Data Source=" & _dir & "/\Skyline.mdb;Persist Security Info=False;"
        ' The shared connection can be left open by an earlier test in the collection and would
        ' still point at that test's folder, so it is closed before the globals change.
        If Db.State <> ADODB.ObjectStateEnum.adStateClosed Then Db.Close()
        ' Every test starts as MSAccess; the SQL Server test switches this and puts it back in its
        ' Finally.
        G("ConnectionType") = Skyline.BSD_DataTypes.ConnectionType.MSAccess
        G("AlignDB") = _cs
        G("SeedDB") = _cs
        G("DwgDB") = _cs
        ' A second global on another type that also carries the project connection string, kept
        ' equal to the three module settings.
        Skyline.Globals.ProjectConnectionString = _cs
    End Sub

    ''' <summary>
    ''' Closes the shared connection and blanks the database strings so nothing later reaches the
    ''' deleted folder; a failed delete is swallowed so cleanup never fails a test.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        If Db.State <> ADODB.ObjectStateEnum.adStateClosed Then Db.Close()
        G("DwgDB") = ""
        G("AlignDB") = ""
        G("SeedDB") = ""
        Try
            Directory.Delete(_dir, True)
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' Opens the shared connection from DwgDB when closed; a keyset cursor with optimistic locking
    ''' gives a recordset that supports AddNew, Update and a real RecordCount.
    ''' </summary>
    Private Function Rs(sql As String) As ADODB.Recordset
        If Db.State = ADODB.ObjectStateEnum.adStateClosed Then Db.Open(CStr(G("DwgDB")))
        Dim r As New ADODB.Recordset
        r.Open(sql, Db, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockOptimistic)
        Return r
    End Function

    <Fact>
    Public Sub ClsMainWritesAndReadsThroughOleDb()
        ' ExecuteQuery's result is taken as the affected row count: one inserted row gives 1.
        Assert.Equal(1, CInt(Skyline.clsMain.ExecuteQuery("INSERT INTO [Alignment] ([ProjID], [Name], [Active]) VALUES (1, 'CL-1', True)")))
        ' The stored name is 'CL-1' but the filter says 'cl-1', so the single row found shows text
        ' comparison is case-insensitive.
        Dim dt = Skyline.clsMain.CreateDatatable("SELECT * FROM [Alignment] WHERE [Name] = 'cl-1' AND [Active] = True")
        Assert.Equal(1, dt.Rows.Count)
        ' The Access Boolean arrives typed as Boolean, the first autonumber on the empty table is
        ' 1, and an unset column reads as DBNull.
        Assert.Equal(GetType(Boolean), dt.Columns("Active").DataType)
        Assert.Equal(1, dt.Rows(0)("AID"))
        Assert.True(IsDBNull(dt.Rows(0)("Description")))
    End Sub

    <Fact>
    Public Sub SettingsAreReadFromAndSavedToTheDefaultsTable()
        Dim us As New Skyline.BSD_Settings
        ' A new key on every run keeps registry values left by earlier runs from answering instead
        ' of the table.
        Dim key = "K" & Guid.NewGuid().ToString("N")
        ' A row the registry has never seen: only the table can answer, whatever the case of the lookup.
        Skyline.clsMain.ExecuteQuery("INSERT INTO [Defaults] ([Category],[Setting],[Value],[Name],[User]) VALUES ('Tests','" & key & "','from table','ALIGNDB','" & Environment.UserName & "')")
        ' Category 'TESTS' and a lowercased key differ in case from the stored 'Tests' and key;
        ' "default" would come back if the lookup missed.
        Assert.Equal("from table", us.GetSettings("AlignmentDB", "TESTS", key.ToLower(), "default"))

        ' Saving the same key twice must update one row rather than add a second, and the Boolean
        ' is stored as the text "False".
        us.SaveSettings("AlignmentDB", "Tests", key & "b", True)
        us.SaveSettings("AlignmentDB", "Tests", key & "b", False)
        Dim rows = Skyline.clsMain.CreateDatatable("SELECT [Value], [IsBoolean] FROM [Defaults] WHERE [Setting] = '" & key & "b'")
        Assert.Equal(1, rows.Rows.Count)
        Assert.Equal("False", rows.Rows(0)("Value"))
        ' The default passed is True, so getting False back proves the stored text was read and
        ' converted to a Boolean.
        Assert.Equal(False, us.GetSettings("AlignmentDB", "Tests", key & "b", True))
    End Sub

    ' A SQL Server seed (SKYLINE_SQL_DIR/<catalog>.db): the defaults row goes in with the Boolean as SQL Server takes it.
    <Fact>
    Public Sub InsertDefaultWritesTheBooleanAsSqlServerTakesIt()
        ' The seed copied under the catalog name SkyTest gives the SQL Server connection string
        ' below a database file to open.
        System.IO.File.Copy(Path.Combine(_dir, "Skyline.mdb"), Path.Combine(_dir, "SkyTest.db"))
        Dim oldDir = Environment.GetEnvironmentVariable("SKYLINE_SQL_DIR")
        Environment.SetEnvironmentVariable("SKYLINE_SQL_DIR", _dir)
        ' The ConnectionType and AlignDB changes last only for this call and are undone in the
        ' Finally.
        G("ConnectionType") = Skyline.BSD_DataTypes.ConnectionType.SQLServer
        G("AlignDB") = "Provider=SQLNCLI11;Data Source=server;Initial Catalog=SkyTest;Integrated Security=SSPI;"
        Try
            ' The class is reached through Activator and reflection; the arguments are category,
            ' setting, value, name, two empty strings and the Boolean flag.
            Dim up = Activator.CreateInstance(SkylineAsm.GetType("Skyline.clsDataBaseDefaultsUpdate", True))
            up.GetType().GetMethod("InsertDefault").Invoke(up, {"Sheets", "Adjustment", "10", "SkylinePlat", "", "", True})
        Finally
            G("ConnectionType") = Skyline.BSD_DataTypes.ConnectionType.MSAccess
            G("AlignDB") = _cs
            Environment.SetEnvironmentVariable("SKYLINE_SQL_DIR", oldDir)
        End Try
        Using cn As New SqliteConnection("Data Source=" & Path.Combine(_dir, "SkyTest.db"))
            cn.Open()
            Using cmd = cn.CreateCommand()
                ' Adding 0 forces the stored flag into a number, so the row reads back as "1" only
                ' when the Boolean went in as a numeric 1.
                cmd.CommandText = "SELECT [Value], [IsBoolean] + 0 FROM [Defaults] WHERE [Category] = 'Sheets' AND [Setting] = 'Adjustment'"
                Using r = cmd.ExecuteReader()
                    Assert.True(r.Read())
                    Assert.Equal({"10", "1"}, {CStr(r(0)), CStr(r(1))})
                End Using
            End Using
        End Using
    End Sub

    ' MELVOVO_ADODB opens a SQL Server database by its name (SKYLINE_SQL_DIR/<name>.db).
    <Fact>
    Public Sub OpenAlignDBDatabaseOpensTheNamedSqlServerDatabase()
        System.IO.File.Copy(Path.Combine(_dir, "Skyline.mdb"), Path.Combine(_dir, "SkyTest.db"))
        Dim oldDir = Environment.GetEnvironmentVariable("SKYLINE_SQL_DIR")
        Environment.SetEnvironmentVariable("SKYLINE_SQL_DIR", _dir)
        Try
            ' The closer records any message box shown during the open; an empty list means no
            ' error dialog appeared.
            Using closer As New CenterlineTests.MessageBoxCloser()
                ' Only the bare name is passed, with no path or extension, together with the MsSQL
                ' type.
                Dim cn = New Skyline.MELVOVO_ADODB().OpenAlignDBDatabase("SkyTest", Skyline.MELVOVO_ADODB.DataBaseType.MsSQL)
                Assert.Empty(closer.Messages)
                Assert.Equal(ADODB.ObjectStateEnum.adStateOpen, cn.State)
                cn.Close()
            End Using
        Finally
            Environment.SetEnvironmentVariable("SKYLINE_SQL_DIR", oldDir)
        End Try
    End Sub

    <Fact>
    Public Sub AddNewThenUpdateLeavesTheAutonumberInTheKeyField()
        ' As NewProject.FileBasedProject adds a project, then NewAlignment a centerline of it.
        Dim p = Rs("select top 1 * from [project]")
        ' The recordset comes from a TOP 1 query on an empty table, so AddNew starts the only row.
        p.AddNew()
        p.Fields("Name").Value = "Line 1"
        p.Fields("CreatedBy").Value = "tester"
        p.Fields("Date_Created").Value = FormatDateTime(#3/4/2024#, DateFormat.ShortDate)
        p.Fields("Units").Value = 0
        p.Update()
        ' Read after Update: the autonumber must already be in the field, and on the empty table
        ' it is 1.
        Dim projId = p.Fields("Projid").Value
        p.Close()
        Assert.Equal(1, projId)

        Dim a = Rs("select top 1 * from [Alignment]")
        a.AddNew()
        ' The project's new key becomes the alignment's foreign key, as the forms chain them.
        a.Fields("ProjID").Value = projId
        a.Fields("Name").Value = "CL"
        a.Fields("Active").Value = True
        a.Update()
        Dim aid = a.Fields("AID").Value
        a.Close()

        ' The inner join returns a row only if the alignment's ProjID matches the new project, and
        ' RecordCount counts it thanks to the keyset cursor.
        Dim back = Rs("SELECT [Project].[Date_Created], [Alignment].[AID], [Alignment].[Active] FROM [Project] INNER JOIN [Alignment] ON [Project].[ProjID] = [Alignment].[ProjID]")
        Assert.Equal(1, back.RecordCount)
        Assert.Equal(aid, back.Fields("AID").Value)
        ' Date_Created was written as a short-date string and must read back as the same Date
        ' value.
        Assert.Equal(#3/4/2024#, back.Fields("Date_Created").Value)
        Assert.Equal(True, back.Fields("Active").Value)
        back.Close()
    End Sub

    <Fact>
    Public Sub EditInPlaceChangesOnlyTheCurrentRowOfATableWithoutKey()
        ' Both rows share Category and Value, so an update that matched on non-key columns would
        ' change both.
        Skyline.clsMain.ExecuteQuery("INSERT INTO [Defaults] ([Category],[Setting],[Value]) VALUES ('E','a','1')")
        Skyline.clsMain.ExecuteQuery("INSERT INTO [Defaults] ([Category],[Setting],[Value]) VALUES ('E','b','1')")
        Dim r = Rs("SELECT [Value] FROM [Defaults] WHERE [Setting] = 'b'")
        r.Fields("Value").Value = "2"
        r.Update()
        r.Close()
        ' Ordered by Setting, 'a' comes first and must keep "1", 'b' holds "2", and a third move
        ' reaches EOF.
        r = Rs("SELECT [Setting], [Value] FROM [Defaults] WHERE [Category] = 'E' ORDER BY [Setting]")
        Assert.Equal("1", r.Fields("Value").Value)
        r.MoveNext()
        Assert.Equal("2", r.Fields("Value").Value)
        r.MoveNext()
        Assert.True(r.EOF)
        r.Close()
    End Sub

    <Fact>
    Public Sub CheckVersionAcceptsTheSeedOnceAndRefusesOtherFiles()
        Dim updates As New bsd_database_updates.DbUpdates
        Dim checkedVersion = ""
        ' Db is closed on entry; CheckVersion opens it from _cs and fills the version argument, so
        ' State 1 is adStateOpen.
        updates.CheckVersion(Db, _cs, checkedVersion, "dbo")
        Assert.True(updates.PorFstatus)
        Assert.Equal(1, Db.State)
        Assert.Equal("15.1.0", checkedVersion)

        ' Three sources that must all be refused: a SQLite file holding only an Alignment table, a
        ' plain text file and a path that does not exist.
        Dim other = Path.Combine(_dir, "other.mdb")
        Using cn As New SqliteConnection("Data Source=" & other)
            cn.Open()
            Using cmd = cn.CreateCommand()
                cmd.CommandText = "CREATE TABLE Alignment (AID INTEGER)"
                cmd.ExecuteNonQuery()
            End Using
        End Using
        Dim text = Path.Combine(_dir, "notes.mdb")
        System.IO.File.WriteAllText(text, "not a database at all, just some text that is long enough to fill a header")
        For Each f In {other, text, Path.Combine(_dir, "missing.mdb")}
            Dim conn As New ADODB.Connection
            Dim v = ""
            ' A fresh connection and an empty version each time; a refusal leaves the version at
            ' "".
            updates.CheckVersion(conn, "Provider=Microsoft.ACE.OLEDB.12.0;Data Source=" & f & ";", v, "dbo")
            Assert.False(updates.PorFstatus, f)
            Assert.Equal("", v)
        Next

        ' A version already recorded for this DwgDB is not read again.
        Dim closed As New ADODB.Connection
        ' The file does not exist, so success here and a connection left at 0 (closed) show that
        ' no open was tried.
        updates.CheckVersion(closed, "Provider=Microsoft.ACE.OLEDB.12.0;Data Source=" & Path.Combine(_dir, "missing.mdb") & ";", checkedVersion, "dbo")
        Assert.True(updates.PorFstatus)
        Assert.Equal(0, closed.State)
    End Sub

    <Fact>
    Public Sub TheAccessDmlTheCodeSendsRunsAsAccessRunsIt()
        ' Opened explicitly because the constructor left the shared connection closed.
        Db.Open(_cs)
        Dim n As Object = 0
        Db.Execute("INSERT INTO Code ( Code, Description, SymID, SubCode, ScanToTBL, layer )Values( 'TREE','Tree',1,0 , 3,'pnts_Tree')")
        ' n receives the records-affected count; 'tree' matches 'TREE', and the nested parentheses
        ' are Access's own style.
        Db.Execute("UPDATE Code SET Code.SubCode = 4 WHERE (((Code.Code)='tree'));", n)
        Assert.Equal(1, n)
        Db.Execute("INSERT INTO IMPORT (ProjID, PT, [Desc]) VALUES (7, '1', 'TREE')")
        Db.Execute("INSERT INTO IMPORT (ProjID, PT, [Desc]) VALUES (7, '2', 'ROCK')")
        ' An Access UPDATE over a LEFT JOIN; only 'ROCK' has no Code row, so exactly one IMPORT
        ' row is marked.
        Db.Execute("UPDATE IMPORT LEFT JOIN Code ON IMPORT.[Desc] = Code.[Code] SET IMPORT.reftable = 'IMPORT-NOCODE' WHERE (((Code.[Code]) Is Null));", n)
        Assert.Equal(1, n)
        Dim id = 7
        ' Only PT '2' has a reftable, so TOP 1 returns it; ucase gives "IMPORT-NOCODE" and ProjID
        ' 7 formatted as '0.00' after '$' gives "$7.00".
        Dim r = Rs("SELECT TOP 1 [PT], ucase([reftable]) AS R, '$' + format([ProjID], '0.00') AS C FROM dbo.[IMPORT] WHERE [ProjID] = " & id & "and [REFTABLE] Is Not Null ORDER BY [PT] DESC")
        Assert.Equal(1, r.RecordCount)
        Assert.Equal("IMPORT-NOCODE", r.Fields("R").Value)
        Assert.Equal("$7.00", r.Fields("C").Value)
        r.Close()
        ' One Code row with SubCode 4 (TREE) plus the two IMPORT PT values make 3; the inner ORDER
        ' BY is accepted, and the outer one sorts by the alias.
        r = Rs("Select [Code] as c From [Code] Where [SubCode] = 4 ORDER BY [Code] UNION SELECT [PT] FROM [IMPORT] ORDER BY c")
        Assert.Equal(3, r.RecordCount)
        r.Close()
        ' Access's DELETE * form removes both ProjID 7 rows.
        Db.Execute("DELETE * FROM [IMPORT] WHERE [ProjID] = 7", n)
        Assert.Equal(2, n)
    End Sub

    <Fact>
    Public Sub TheAccessDdlTheCodeSendsBuildsWorkingTables()
        ' Opened explicitly, since DDL and DML here go straight through Execute.
        Db.Open(_cs)
        ' TORRAVIO_BuildTable's FT_POINT table and MaterialReport's Report_View, as the Access branch writes them.
        Db.Execute("CREATE TABLE [FT_TREE] (FTID  counter NOT NULL, AID LONG,MID LONG,Code TEXT(50),Station DOUBLE,[User] TEXT(255),[Active] YESNO DEFAULT 1,[LastModifiedDate] DATETIME, Source LONG,Primary Key (FTID))")
        Db.Execute("CREATE TABLE Report_View (ViewID AUTOINCREMENT PRIMARY KEY, ViewName TEXT(255), ViewColumns Text(255), ViewTitle TEXT(255), [User] Text(50), ProjID LONG)")
        Db.Execute("ALTER TABLE [Report_View] ADD Column [SheetNo] Text(255), Column [MatDesc] Text(255)")
        ' The table was created as FT_TREE, so finding "ft_tree" shows TableExist ignores case.
        Assert.True(Skyline.TORRAVIO_BuildTable.TableExist("ft_tree"))
        Assert.True(Db.ConnectionString.Contains(":"))

        ' The date goes in as a general-date string and must come back as the same Date value.
        Db.Execute("INSERT INTO [FT_TREE] (AID, Code, LastModifiedDate) VALUES (1, 'Oak', '" & FormatDateTime(#5/6/2024 1:02:03 PM#, DateFormat.GeneralDate) & "')")
        Db.Execute("INSERT INTO [Report_View] (ViewName, SheetNo) VALUES ('v', '1')")
        Db.Execute("ALTER TABLE [FT_TREE] ALTER COLUMN [Code] TEXT(100)")
        ' 'OAK' matches 'Oak', and the YESNO default of 1 reads as Access's True, -1.
        Dim r = Rs("SELECT * FROM [FT_TREE] WHERE [Code] = 'OAK' AND [Active] = -1")
        Assert.Equal(1, r.RecordCount)
        Assert.Equal(1, r.Fields("FTID").Value)
        Assert.Equal(#5/6/2024 1:02:03 PM#, r.Fields("LastModifiedDate").Value)
        ' The ALTER COLUMN widened Code from 50 to 100, and DefinedSize reports the new width.
        Assert.Equal(100, r.Fields("Code").DefinedSize)
        r.Close()

        Db.Execute("INSERT INTO [Project] ([ProjID], [Name]) VALUES (1, 'P')")
        ' The row's AID is 1, the same as the new project's ProjID, so the cascade ties the two.
        Db.Execute("ALTER TABLE [FT_TREE] ADD CONSTRAINT [Project_FT_TREE] FOREIGN KEY ([AID]) REFERENCES [Project] ([ProjID]) ON DELETE CASCADE ON UPDATE CASCADE")
        ' Deleting the project must cascade to FT_TREE and leave it empty.
        Db.Execute("DELETE * FROM [Project] WHERE [ProjID] = 1")
        Assert.Equal(0, Skyline.clsMain.CreateDatatable("SELECT * FROM [FT_TREE]").Rows.Count)
    End Sub
End Class
