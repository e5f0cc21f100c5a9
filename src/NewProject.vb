' A dialog that collects a project's name, description, author, date, folder, unit system and map
' projection. It then inserts a row into the Project table through the ADODB connection dbs and,
' for non-SQL-Server connections, copies the seed file into the chosen folder. On load it reads
' existing project names and fills the DataSet ds with the Projections, Datum and FileName tables,
' which are bound to lookup editors; the file and datum lookups narrow the projection list through
' BS.Filter. Choosing a projection copies its parameter string, number, file and datum into the
' form, and the units combo rewrites the units token in that string. When the form closes,
' NewProjid goes to Mainform.LoadingUP1, and it is still 0 unless an insert succeeded.
Imports ADODB
Imports System.Data.OleDb
Imports devexpress.Utils
Imports devexpress.XtraEditors.DXErrorProvider
Imports System.IO

Friend Class NewProject
    Inherits DevExpress.XtraEditors.XtraForm

    ''' <summary>
    ''' Auto-increment ProjID read back after the insert; it stays 0 when the dialog closes without
    ''' creating a project, and FormClosed hands on whichever value it holds.
    ''' </summary>
    Dim NewProjid As Long = 0
    Dim m_strDatum As String
    Dim m_strFile As String
    Dim m_blnEPSGOK As Boolean
    Dim defType As Short
    ''' <summary>
    ''' ADODB connection opened against SeedDB on demand; State 0 means closed and 1 means open,
    ''' which every open and close check in this form relies on.
    ''' </summary>
    Dim dbs As New ADODB.Connection
    ''' <summary>
    ''' True once tbPath no longer follows SeedPath plus the name, either from load or from the
    ''' folder picker; while it is True, tbName_Leave leaves the path alone and CanCreateProject
    ''' checks tbPath instead of SeedPath.
    ''' </summary>
    Dim CustomPath As Boolean = False
    Dim Us As New BSD_Settings
    ''' <summary>
    ''' Fills ds straight from ADODB recordsets, so one adapter serves all three lookup tables
    ''' without any OleDb command.
    ''' </summary>
    Private myDa As New System.Data.OleDb.OleDbDataAdapter
    ''' <summary>
    ''' Replaced in LoadProjections by a binding source over the Projections table; its Filter is
    ''' what the file and datum lookups change.
    ''' </summary>
    Dim BS As New BindingSource()
    Private ds As New DataSet()
    Dim DatumBS As New BindingSource()
    Dim FileBS As New BindingSource()
    Dim AlignID As Long = 0
    ''' <summary>
    ''' The last file and datum conditions are both kept so that setting either one can AND it with
    ''' the other.
    ''' </summary>
    Dim FileFilterString As String = ""
    Dim DatumFilterString As String = ""
    ''' <summary>
    ''' Characters that CleanUpInvalidChars strips from the project name.
    ''' </summary>
    Private ar() As Char = {","c, "<"c, ">"c, "?"c, """"c, "/"c, "{"c, "["c, "}"c, "]"c, ChrW(96), "~"c, "!"c, "@"c, "#"c, "$"c, "%"c, "^"c, "&"c, "*"c, "("c, ")"c, "|"c, "\"c, ":"c, "'"c}

    ''' <summary>
    ''' Existing project names read once at load; CheckProjectName looks for the typed name here to
    ''' refuse duplicates.
    ''' </summary>
    Dim Projects As New List(Of String)

    Public Mainform As SkylineMain

    ''' <summary>
    ''' Reads every Name in Project into Projects through dbs as opened by the load handler, so it
    ''' must run after that open. On an empty table MoveFirst raises an error, which the empty Catch
    ''' absorbs, leaving the list empty; Finally closes the recordset in every case.
    ''' </summary>
    Private Sub getexistingProjects()
        Dim rs As Recordset
        rs = New Recordset
        rs.Open("Select [Name] from Project", dbs, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockOptimistic)

        Try
            rs.MoveFirst()
            While Not rs.EOF
                Projects.Add(CStr(rs.Fields("Name").Value))
                rs.MoveNext()
            End While

        Catch ex As Exception

        Finally
            rs.Close()
        End Try

    End Sub

    ''' <summary>
    ''' Runs however the form closes, so Mainform receives 0 after Cancel and the new ProjID after a
    ''' successful create.
    ''' </summary>
    Private Sub NewProjectForm_FormClosed(sender As Object, e As FormClosedEventArgs) Handles Me.FormClosed

        If Not IsNothing(Mainform) Then
            Mainform.LoadingUP1(NewProjid)
        Else

        End If
    End Sub

    ''' <summary>
    ''' Order matters here: the connection opens first because getexistingProjects and the three
    ''' loaders read through it, and ProjectionChanged needs cbProjections already bound before it
    ''' can look up the default number. Stored defaults are applied next, and the connection is
    ''' closed at the end so it is not held while the user fills in the form.
    ''' </summary>
    Private Sub frmNewProj_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load

        If dbs.State = 0 Then
            dbs.Open(SeedDB, "", "")
        End If

        SetFormTransparentcy(Me)
        getexistingProjects()
        cbunits.SelectedIndex = 0
        Getdatums()
        GetFilenames()
        LoadProjections()
        tbDate.Text = Date.Now.ToString("mm/dd/yyyy")
        tbBy.Text = Environment.UserName
        tbName.Focus()

        ' The stored default projection number drives ProjectionChanged below; a number with no
        ' matching row leaves the projection fields blank.
        tbProjNo.Text = Us.GetSettings("AlignmentDB", "AlignDBDefaults", "DefaultProjNo", "0", "ALIGNDB", "ALIGNDB")

        ' A non-empty stored file filter is put in LuFile and applied directly, because
        ' LuFile_EditValueChanged only acts while that editor has focus.
        Dim tmploc As String = Us.GetSettings("AlignmentDB", "AlignDBDefaults", "DefaultFileFilter", "*", "ALIGNDB", "ALIGNDB")
        If tmploc <> "" Then
            LuFile.EditValue = tmploc
            ApplyFileFilter()
        End If

        CbExtentedDirs.Checked = Us.GetSettings("AlignmentDB", "AlignDBDefaults", "ExtendedDirs", True, "ALIGNDB", "ALIGNDB")

        tbPath.Text = DbaseDir

        If tbProjNo.Text <> "" Then
            ProjectionChanged(tbProjNo.Text)
        End If

        ' Stored type codes map 0 or 2 to English with us-ft and 1 or 3 to Metric with m; any
        ' other code also ends up Metric.
        defType = Us.GetSettings("AlignmentDB", "AlignDBDefaults", "DefaultProjectType", 0, "ALIGNDB", "ALIGNDB")

        If defType = 0 Or defType = 2 Then
            cbunits.Text = "us-ft"
            obEnglish.Checked = True
            obMetric.Checked = False
            obInches.Checked = False
            obBoth.Checked = False
            obMils.Checked = False
        ElseIf defType = 1 Or defType = 3 Then
            cbunits.Text = "m"
            obMetric.Checked = True
            obEnglish.Checked = False
            obInches.Checked = False
            obBoth.Checked = False
            obMils.Checked = False
        Else
            cbunits.Text = "m"
            obMetric.Checked = True
            obMils.Checked = False
            obEnglish.Checked = False
            obInches.Checked = False
            obBoth.Checked = False
        End If

        tbBy.Text = Environment.UserName
        ' The date text is set again here in long form, replacing the value written earlier in
        ' this handler.
        tbDate.Text = FormatDateTime(Now, DateFormat.LongDate)
        ' For Access the path starts at SeedPath; otherwise it comes from the registry value that
        ' CmdProjectLocation_Click writes, with SeedPath as the fallback, and CustomPath records
        ' whether the two differ.
        If ConnectionType = BSD_DataTypes.ConnectionType.MSAccess Then
            tbPath.Text = SeedPath
        Else
            tbPath.Text = My.Computer.Registry.GetValue("HKEY_CURRENT_USER\Software\VB and VBA Program Settings\AlignmentDB\Startup\", "SQL_Project_Path", SeedPath)
        End If
        CustomPath = If(tbPath.Text <> SeedPath, True, False)

        If dbs.State = 1 Then dbs.Close()

    End Sub

    ''' <summary>
    ''' Choosing the "*" row clears the whole projection filter and blanks the editor. Any other
    ''' datum is quoted with inner single quotes doubled and ANDed with the current file condition,
    ''' so file "a.txt" and datum "O'Neil" give "FileName = 'a.txt' AND Datum = 'O''Neil'".
    ''' </summary>
    Private Sub LuDatum_Leave(ByVal sender As Object, ByVal e As EventArgs) Handles LuDatum.Leave

        Dim Andor As String = ""

        If LuDatum.EditValue = "*" Then
            BS.Filter = ""
            LuDatum.EditValue = ""
        Else
            DatumFilterString = "Datum = '" & Replace(CStr(LuDatum.EditValue), "'", "''", 1, -1, CompareMethod.Text) & "'"
            If FileFilterString <> "" Then Andor = " AND "
            BS.Filter = FileFilterString & Andor & DatumFilterString
        End If
    End Sub

    ''' <summary>
    ''' Loads all projections ordered by name into the ds table "Projections" and binds
    ''' cbProjections to it through BS, showing ProjName and keyed on ProjNum, the key
    ''' ProjectionChanged looks rows up by.
    ''' </summary>
    Private Sub LoadProjections()

        Dim rstProj As Recordset
        rstProj = New ADODB.Recordset
        Dim SQLStmt As String

        SQLStmt = "SELECT " & " projections.ProjName," &
        " projections.Datum," &
        " projections.ProjID," &
        "projections.ProjNum," &
        "projections.Param," &
        " Projections.FileName " &
        " FROM projections " &
         " Order BY ProjName;"

        ' The connection may already be open from load; opening only when State is 0 avoids the
        ' error ADO raises on opening an open connection.
        If dbs.State = 0 Then
            dbs.Open(SeedDB, "", "")
        End If
        rstProj.Open(SQLStmt, dbs, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockOptimistic)

        'Use Data Adapter to fill Data Table

        myDa.Fill(ds, rstProj, "Projections")
        BS = New BindingSource(ds, "Projections")

        cbProjections.Properties.DataSource = BS

        cbProjections.Properties.AutoSearchColumnIndex = 1
        cbProjections.Properties.BestFitMode = DevExpress.XtraEditors.Controls.BestFitMode.BestFitResizePopup

        'set how many rows to show 
        cbProjections.Properties.BestFitRowCount = 5

        'set the Display and Value Fields for when a selection has been made.
        cbProjections.Properties.DisplayMember = "ProjName"

        ' Specify custom sorting settings.
        ' ********************************
        cbProjections.Properties.DropDownRows = 15              ' Set  Number of rows visible when DropDown 
        cbProjections.Properties.SortColumnIndex = 1
        cbProjections.Properties.HeaderClickMode = DevExpress.XtraEditors.Controls.HeaderClickMode.Default  ' Sort Column when Header is Clicked.
        cbProjections.Properties.SearchMode = DevExpress.XtraEditors.Controls.SearchMode.AutoFilter          ' Search list as letters are typed. 
        cbProjections.Properties.ValueMember = "ProjNum"

        ' PopulateColumns builds columns from the bound fields, so the ProjID and Param columns
        ' exist by name for the hiding that follows.
        cbProjections.Properties.PopulateColumns()
        ' Hide the ProjID and Param columns.
        With cbProjections.Properties.Columns
            .Item("ProjID").Visible = False
            .Item("Param").Visible = False
        End With

        cbProjections.Properties.Columns(0).Width = 250

    End Sub
    ''' <summary>
    ''' Builds the distinct datum list, adds a "*" row that LuDatum_Leave treats as all datums, and
    ''' binds LuDatum with display and value both set to the datum text.
    ''' </summary>
    Private Sub Getdatums()
        'Datums

        Dim rstDatum As Recordset = New ADODB.Recordset

        If dbs.State = 0 Then
            dbs.Open(SeedDB, "", "")
        End If

        rstDatum.Open("SELECT Distinct projections.Datum from Projections", dbs, CursorTypeEnum.adOpenForwardOnly, LockTypeEnum.adLockReadOnly)

        ' On the first call the table does not exist yet, so Tables returns Nothing and Clear
        ' throws; the empty Catch lets Fill create the table.
        Try
            'Clear Table if it has already been filled
            ds.Tables("Datum").Clear()
        Catch ex As Exception

        End Try

        myDa.Fill(ds, rstDatum, "Datum")

        'Add the "All" selection value to table
        Dim dr As DataRow = ds.Tables("Datum").NewRow()
        ' The "*" row is added after Fill, so it is not part of the query result and exists only
        ' in the local table.
        dr("Datum") = "*"
        ds.Tables("Datum").Rows.Add(dr)

        'setup binding source
        DatumBS = New BindingSource(ds, "Datum")

        'Create Sort string
        DatumBS.Sort = "Datum"

        'setup dropdown choice of ids
        LuDatum.Properties.DataSource = DatumBS
        LuDatum.Properties.DisplayMember = "Datum"
        LuDatum.Properties.ValueMember = "Datum"

        LuDatum.Properties.SortColumnIndex = 1

    End Sub
    ''' <summary>
    ''' Same pattern as Getdatums for distinct projection file names, with "*" meaning no file
    ''' filter in ApplyFileFilter.
    ''' </summary>
    Private Sub GetFilenames()
        'File Names

        Dim rstFile As Recordset = New ADODB.Recordset

        If dbs.State = 0 Then
            dbs.Open(SeedDB, "", "")
        End If

        rstFile.Open("SELECT Distinct [projections].[FileName] from [projections]", dbs, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockOptimistic)
        Try

            'Clear Table if it has already been filled
            ds.Tables("FileName").Clear()
        Catch ex As Exception

        End Try


        myDa.Fill(ds, rstFile, "FileName")

        'Add the "All" selection value to table
        Dim dr As DataRow = ds.Tables("FileName").NewRow()
        dr("FileName") = "*"
        ds.Tables("FileName").Rows.Add(dr)

        'setup binding source
        FileBS = New BindingSource(ds, "FileName")

        'Create Sort string
        FileBS.Sort = "FileName"

        'setup dropdown choice of ids
        LuFile.Properties.DataSource = FileBS
        LuFile.Properties.DisplayMember = "FileName"
        LuFile.Properties.ValueMember = "FileName"

        LuFile.Properties.SortColumnIndex = 1

    End Sub

    ''' <summary>
    ''' Finds the projection row whose ProjNum equals ProjNo and copies its parameters, number, file
    ''' and datum into the form. When no row matches, row is Nothing and the first Item call throws,
    ''' so the Catch blanks the datum, parameters and number; errors from the two unit steps land
    ''' there as well.
    ''' </summary>
    Private Sub ProjectionChanged(ProjNo As String)

        Dim row = cbProjections.Properties.GetDataSourceRowByKeyValue(ProjNo)

        Try
            tbparam.Text = row.Item("Param")
            tbProjNo.Text = row.Item("Projnum")
            LuFile.EditValue = row.Item("FileName")
            LuDatum.EditValue = row.Item("Datum")
            ' Setunits runs first so a units combo already past index 0 rewrites the units token
            ' of the loaded string; GetUnitsFromProjection then sets the combo from whatever units
            ' token the string holds.
            Setunits()       ' Get Units From Params 
            GetUnitsFromProjection()
        Catch ex As Exception
            LuDatum.EditValue = ""
            tbparam.Text = ""
            tbProjNo.Text = ""
        End Try


    End Sub
    Private Sub cbProjections_ButtonClick(sender As Object, e As DevExpress.XtraEditors.Controls.ButtonPressedEventArgs) Handles cbProjections.ButtonClick

    End Sub

    ''' <summary>
    ''' The EditValue passed on is the ProjNum of the chosen row; when other code sets EditValue to
    ''' "", that empty value comes through here as well.
    ''' </summary>
    Private Sub cbProjections_EditValueChanged(sender As Object, e As EventArgs) Handles cbProjections.EditValueChanged

        ProjectionChanged(cbProjections.EditValue)

    End Sub

    ''' <summary>
    ''' Splits the parameter string on white space and puts the text after "=" of the first token
    ''' starting with "units" or "+units" into cbunits, so "+proj=utm +units=us-ft" sets the combo
    ''' to "us-ft". A matching token with no "=" makes ares(1) throw, which reaches the caller's
    ''' Catch. Join rebuilds the string with single spaces.
    ''' </summary>
    Private Sub GetUnitsFromProjection()

        Dim units As String = ""
        Dim temp() As String
        Dim ares() As String

        temp = tbparam.Text.Split()

        For x = 0 To temp.Count - 1
            If temp(x).ToLower.StartsWith("units") Or temp(x).ToLower.StartsWith("+units") Then
                ares = Split(temp(x), "=")
                cbunits.EditValue = ares(1)
                Exit For
            End If
        Next

        tbparam.Text = Join(temp)

    End Sub
    ''' <summary>
    ''' Does nothing while the combo is at index 0 or unselected. Otherwise it replaces the first
    ''' units token with the combo's units text, prefixed by "+" when the whole string starts with
    ''' "+"; if a bare "no_defs" token comes first, the units go in front of it. "+proj=tmerc
    ''' +units=m +no_defs" at index 14 becomes "+proj=tmerc +units=us-ft +no_defs", and "proj=utm
    ''' no_defs" at index 3 becomes "proj=utm units=m no_defs".
    ''' </summary>
    Private Sub Setunits()

        Dim units As String = ""
        Dim temp() As String
        If cbunits.SelectedIndex < 1 Then
            Exit Sub
        End If


        temp = tbparam.Text.Split()

        If tbparam.Text.StartsWith("+") Then
            units = "+"
        End If

        For x = 0 To temp.Count - 1
            If temp(x).ToLower.StartsWith("units") Or temp(x).ToLower.StartsWith("+units") Then
                temp(x) = units & GetUnits(cbunits.SelectedIndex)
                ' An index past 17 makes GetUnits return "", which would leave a lone "+" token;
                ' blanking it keeps that out of the string.
                If temp(x) = "+" Then temp(x) = ""
                Exit For
            ElseIf temp(x).ToLower.StartsWith("no_defs") Then
                temp(x) = units & GetUnits(cbunits.SelectedIndex) & " no_defs"
                Exit For
            End If
        Next

        tbparam.Text = Join(temp)

    End Sub
    Private Sub cmdunits_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cbunits.SelectedIndexChanged
        Setunits()
    End Sub

    ''' <summary>
    ''' Maps the cbunits index to a units token, for example 7 gives "units=ft" and 14 gives
    ''' "units=us-ft"; -1, 0 and anything past 17 give an empty string.
    ''' </summary>
    Private Function GetUnits(Indx As Integer) As String

        Dim prefix As String = "units="

        Select Case Indx

            Case -1

                Return ""

            Case 0

                Return ""

            Case 1


                Return prefix & "cm"

            Case 2

                Return prefix & "dm"

            Case 3

                Return prefix & "m"
            Case 4

                Return prefix & "km"

            Case 5

                Return prefix & "kmi"

            Case 6

                Return prefix & "in"

            Case 7

                Return prefix & "ft"

            Case 8

                Return prefix & "yd"

            Case 9

                Return prefix & "mi"

            Case 10

                Return prefix & "fath"

            Case 11

                Return prefix & "ch"

            Case 12

                Return prefix & "link"

            Case 13

                Return prefix & "us-in"

            Case 14

                Return prefix & "us-ft"

            Case 15

                Return prefix & "us-yd"

            Case 16

                Return prefix & "us-ch"

            Case 17

                Return prefix & "us-mi"

            Case Else

                Return ""


        End Select

    End Function

    ''' <summary>
    ''' Strips the characters in ar from the name, then, unless the path is custom, sets the path to
    ''' SeedPath plus the name. The description is filled from the name while it is empty or still
    ''' "Project Description".
    ''' </summary>
    Private Sub tbName_Leave(ByVal sender As Object, ByVal e As EventArgs) Handles tbName.Leave

        If tbName.Text = "" Then
            Exit Sub
        End If

        Try
            tbName.Text = CleanUpInvalidChars(tbName.Text).ToString
            If CustomPath <> True Then tbPath.Text = SeedPath & tbName.Text

            If tbDesc.Text = "" Or tbDesc.Text = "Project Description" Then tbDesc.Text = CleanUpInvalidChars(tbName.Text).ToString


        Catch ex As Exception
            MsgBox(ex.Message)
        End Try

    End Sub
    ''' <summary>
    ''' Removes every character listed in ar, so "Road #5 (East)" becomes "Road 5 East"; spaces and
    ''' letters pass through.
    ''' </summary>
    Function CleanUpInvalidChars(ByVal des As String) As String
        Dim invalidChars() As Char = System.IO.Path.GetInvalidFileNameChars()
        Dim invalidPathletters() As Char = System.IO.Path.GetInvalidPathChars()
        Dim Str As String = des
        Dim i As Integer = 0
        For Each c As Char In ar
            des = Replace(des, c, "")
        Next
        Return des
    End Function

    ''' <summary>
    ''' After verify succeeds it closes both connections and stops if the file at DbaseDir plus
    ''' DbaseFile cannot be locked. It then reopens dbs, appends one Project row and reads its new
    ''' ProjID. Next it copies the seed file into the project folder, optionally creates subfolders,
    ''' and closes the form. Each early Exit Sub leaves the dialog open.
    ''' </summary>
    Private Sub FileBasedProject()

        Dim TableParam(1, 7) As Object
        Dim rsaligns As Recordset
        Dim Inuse As Boolean
        rsaligns = New Recordset
        If verify() = 1 Then

            ' Both connections are closed before the lock test so that neither of this form's own
            ' connections holds the file while it is tested.
            If Skyline_Globals.globalDbs.State = 1 Then Skyline_Globals.globalDbs.Close()

            If dbs.State = 1 Then dbs.Close()

            Inuse = False

            If ConnectionType <> BSD_DataTypes.ConnectionType.SQLServer Then
                Inuse = FileInUse(DbaseDir & DbaseFile)
            End If
            If Inuse = True Then
                MsgBox("Unable to Open Seed Exclusively! Cannot Create Project Database!", MsgBoxStyle.Critical, "New Project")
                Exit Sub
            End If

            If dbs.State = 0 Then
                dbs.Open(SeedDB, "", "")
            End If

            'Open Recordset on base table
            rsaligns.Open("select top 1 * from [project]", dbs, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockOptimistic)

            ' A projection number that is not a whole number, or a failed save, cancels the new
            ' row and closes the seed; the message shows and the dialog stays open.
            Try
                'Create new spot and fill with parameters
                rsaligns.AddNew()
                rsaligns.Fields("Name").Value = tbName.Text
                rsaligns.Fields("Description").Value = tbDesc.Text
                rsaligns.Fields("CreatedBy").Value = tbBy.Text

                rsaligns.Fields("Date_Created").Value = FormatDateTime(CDate(tbDate.Text), DateFormat.ShortDate)
                rsaligns.Fields("Path").Value = tbPath.Text

                ' Unit option codes stored in Units are English 0, Metric 1, Inches 2, Both 3 and
                ' anything else 4; ProjUnits is set alongside for use outside this form.
                If obEnglish.Checked = True Then
                    rsaligns.Fields("Units").Value = 0
                    Skyline_Globals.ProjUnits = DefaultUnits.US_Feet
                ElseIf obMetric.Checked = True Then
                    rsaligns.Fields("Units").Value = 1
                    Skyline_Globals.ProjUnits = DefaultUnits.Meters
                ElseIf obInches.Checked = True Then
                    rsaligns.Fields("Units").Value = 2
                    Skyline_Globals.ProjUnits = DefaultUnits.US_Inches
                ElseIf obBoth.Checked = True Then
                    rsaligns.Fields("Units").Value = 3
                    Skyline_Globals.ProjUnits = DefaultUnits.Percentage
                Else
                    rsaligns.Fields("Units").Value = 4
                    Skyline_Globals.ProjUnits = DefaultUnits.Meters
                End If

                rsaligns.Fields("ProjType").Value = 1

                ' An empty projection name, datum, parameter string or file name is stored as
                ' "Unknown" rather than left blank.
                If cbProjections.Text <> "" Then
                    rsaligns.Fields("Projection_Desc").Value = cbProjections.Text
                Else
                    rsaligns.Fields("Projection_Desc").Value = "Unknown"
                End If

                If tbProjNo.Text <> "" Then
                    ' A number with a leading "C", such as "C2229", is stored as 2229.
                    If tbProjNo.Text.StartsWith("C") Then
                        tbProjNo.Text.Substring(1)
                        rsaligns.Fields("Projection_No").Value = CInt(tbProjNo.Text.Substring(1))
                    Else
                        rsaligns.Fields("Projection_No").Value = CInt(tbProjNo.Text)
                    End If
                Else
                    rsaligns.Fields("Projection_No").Value = 0
                End If

                If LuDatum.EditValue <> "" Then
                    rsaligns.Fields("Projection_Datum").Value = LuDatum.EditValue
                Else
                    rsaligns.Fields("Projection_Datum").Value = "Unknown"
                End If


                If tbparam.Text <> "" Then
                    rsaligns.Fields("Projection_Param").Value = tbparam.Text
                Else
                    rsaligns.Fields("Projection_Param").Value = "Unknown"
                End If

                If LuFile.EditValue <> "" Then
                    rsaligns.Fields("Projection_FileName").Value = LuFile.EditValue
                Else
                    rsaligns.Fields("Projection_FileName").Value = "Unknown"
                End If

                'Update Database
                rsaligns.Update()
            Catch ex As Exception
                rsaligns.CancelUpdate()
                rsaligns.Close()
                If dbs.State = 1 Then dbs.Close()
                MsgBox(ex.Message)
                Exit Sub
            End Try

            ' Get ProjID because it AutoIncrements and I want to know what it is!
            NewProjid = rsaligns.Fields("Projid").Value
            rsaligns.Close()

            If dbs.State = 1 Then dbs.Close()

            ' Create Project Directory

            If ConnectionType <> BSD_DataTypes.ConnectionType.SQLServer Then

                ' Only non-SQL-Server connections get a folder and a copy of the seed file named
                ' after the project with SeedExt; a failure here shows the message and keeps the
                ' dialog open even though the row is already saved.
                Try

                    If Not System.IO.Directory.Exists(tbPath.Text) Then
                        System.IO.Directory.CreateDirectory(tbPath.Text)
                    End If

                    ' tbPath normally ends in "\" because its change handler appends one, so the
                    ' first branch is the usual one.
                    If tbPath.Text.EndsWith("\") Then
                        System.IO.File.Copy(SeedPath & SeedFile, tbPath.Text & tbName.Text & SeedExt)
                    Else
                        System.IO.File.Copy(SeedPath & SeedFile, tbPath.Text & "\" & tbName.Text & SeedExt)
                    End If


                Catch ex As Exception
                    MsgBox(ex.Message)
                    Exit Sub
                End Try

            End If

            Try
                ' Subfolder errors are swallowed so that a partial set of folders still lets the
                ' form close.
                If CbExtentedDirs.Checked Then
                    System.IO.Directory.CreateDirectory(tbPath.Text & "\Xings")
                    System.IO.Directory.CreateDirectory(tbPath.Text & "\Images")
                    System.IO.Directory.CreateDirectory(tbPath.Text & "\Survey")
                    System.IO.Directory.CreateDirectory(tbPath.Text & "\property")
                    System.IO.Directory.CreateDirectory(tbPath.Text & "\Base")
                    System.IO.Directory.CreateDirectory(tbPath.Text & "\Environmental")
                End If
            Catch

            End Try

        Else
            Exit Sub
        End If
        Me.Close()

    End Sub

    ''' <summary>
    ''' Tests for a lock by opening the file for read/write with all sharing denied; if that open
    ''' fails the file counts as in use. A missing file, or a SQL Server connection, counts as free.
    ''' </summary>
    Function FileInUse(ByVal sFile As String) As Boolean
        ' General function to test to see if a file is in use and therefore locked.

        Dim F As Integer
        If ConnectionType = BSD_DataTypes.ConnectionType.SQLServer Then
            FileInUse = False
            Exit Function
        End If
        If System.IO.File.Exists(sFile) = True Then

            Try
                F = FreeFile()
                FileOpen(F, sFile, OpenMode.Binary, OpenAccess.ReadWrite, OpenShare.LockReadWrite)
                FileClose(F)
                ' Yep, not in use!
                FileInUse = False

            Catch

                ' File is in use
                FileInUse = True

            End Try

        Else

            FileInUse = False

        End If
    End Function
    Private Sub cmdOK_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdOK.Click
        FileBasedProject()
    End Sub
    ''' <summary>
    ''' Closes both connections before closing the form, which still reports NewProjid, normally 0,
    ''' through FormClosed.
    ''' </summary>
    Private Sub cmdCancel_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdCancel.Click

        If dbs.State = 1 Then
            dbs.Close()
        End If

        If Skyline_Globals.globalDbs.State = 1 Then Skyline_Globals.globalDbs.Close()

        Me.Close()

    End Sub

    ''' <summary>
    ''' Decides whether OK is enabled after each name or description edit. A duplicate name shows a
    ''' critical error and an empty name an information hint; otherwise errors are cleared, the base
    ''' folder must exist for non-SQL-Server connections, and name and description must be
    ''' non-empty.
    ''' </summary>
    Private Function CanCreateProject() As Boolean

        ' CheckProjectName is False for an empty name as well as a duplicate, which is why the
        ' empty case is told apart here.
        If Not CheckProjectName() Then
            If tbName.Text <> "" Then
                DxErrorProvider1.SetError(tbName, "Alignment Already Exists with " & tbName.Text & " Name!")
                DxErrorProvider1.SetErrorType(tbName, ErrorType.Critical)
            Else
                DxErrorProvider1.SetErrorType(tbName, ErrorType.Information)
                DxErrorProvider1.SetError(tbName, "Must Provide Project Name.")
            End If
            Return False
        Else
            DxErrorProvider1.ClearErrors()
        End If

        If Not CustomPath Then
            If Not System.IO.Directory.Exists(SeedPath) And ConnectionType <> BSD_DataTypes.ConnectionType.SQLServer Then Return False
        Else
            If Not System.IO.Directory.Exists(tbPath.Text) And ConnectionType <> BSD_DataTypes.ConnectionType.SQLServer Then Return False
        End If

        If tbName.Text = "" Then Return False
        If tbDesc.Text = "" Then Return False

        Return True

    End Function

    ''' <summary>
    ''' Strips path and quoting characters from the name, then checks name, description, user, date
    ''' and path in that order. It returns 1 when all are filled; otherwise it shows the first
    ''' missing item and returns 0.
    ''' </summary>
    Private Function verify() As Integer

        Dim Strtemp As String
        Dim errMsg As String = "Alignment Database"
        Dim invalidChars() As Char = System.IO.Path.GetInvalidFileNameChars()

        If tbName.Text = "" Then
            Strtemp = "No Name Specified!"
        Else
            tbName.Text = Replace(tbName.Text, "\", "")
            tbName.Text = Replace(tbName.Text, "/", "")
            tbName.Text = Replace(tbName.Text, "[", "")
            tbName.Text = Replace(tbName.Text, "]", "")
            tbName.Text = Replace(tbName.Text, "#", "")
            tbName.Text = Replace(tbName.Text, """", "")
            tbName.Text = Replace(tbName.Text, "'", "")
            tbName.Text = Replace(tbName.Text, ChrW(96), "")
            tbName.Text = Replace(tbName.Text, "?", "")
            tbName.Text = Replace(tbName.Text, "<", "")
            tbName.Text = Replace(tbName.Text, ">", "")
            tbName.Text = Replace(tbName.Text, "|", "")

            If tbDesc.Text = "" Then
                Strtemp = "No Description Specified!"
            Else
                If tbBy.Text = "" Then
                    Strtemp = "No User Name Specified!"
                Else
                    If tbDate.Text = "" Then
                        Strtemp = "No Date Specified!"
                    Else
                        If tbPath.Text = "" Then
                            Strtemp = "No Path Specified!"
                        Else
                            verify = 1
                            Exit Function
                        End If
                    End If

                End If
            End If

        End If
        MsgBox(Strtemp, vbCritical + vbApplicationModal, errMsg)
        verify = 0

    End Function

    ''' <summary>
    ''' Saves the selected unit option as the type code 0 to 4 that the load handler reads back;
    ''' English, Metric and the last option also reset the units text, while Inches and Both leave
    ''' it unchanged.
    ''' </summary>
    Private Sub cmdDefaultType_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdDefaultType.Click

        ' Save Project Defaults
        If obEnglish.Checked = True Then
            defType = 0
            cbunits.Text = "us-ft"
        ElseIf obMetric.Checked = True Then
            defType = 1
            cbunits.Text = "m"
        ElseIf obInches.Checked = True Then
            defType = 2
        ElseIf obBoth.Checked = True Then
            defType = 3
        Else
            defType = 4
            cbunits.Text = "m"
        End If

        Us.SaveSettings("AlignmentDB", "AlignDBDefaults", "DefaultProjectType", defType, "ALIGNDB", "ALIGNDB", "NA", "NA", "NA", False)

    End Sub

    ''' <summary>
    ''' Saves the current projection as the defaults the load handler reads; an empty or "0" number
    ''' saves placeholder values instead of the form's contents.
    ''' </summary>
    Private Sub cmdDefault_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdDefault.Click
        ' Make these default based on current selection. 

        If tbProjNo.Text = "" Then
            Us.SaveSettings("AlignmentDB", "AlignDBDefaults", "DefaultProjNo", "0", "ALIGNDB", "ALIGNDB", "NA", "NA", "NA", False)
            Us.SaveSettings("AlignmentDB", "AlignDBDefaults", "DefaultProjDesc", "Unknown", "ALIGNDB", "ALIGNDB", "NA", "NA", "NA", False)
            Us.SaveSettings("AlignmentDB", "AlignDBDefaults", "DefaultProjDatum", "", "ALIGNDB", "ALIGNDB", "NA", "NA", "NA", False)
            Us.SaveSettings("AlignmentDB", "AlignDBDefaults", "DefaultProjParam", "", "ALIGNDB", "ALIGNDB", "NA", "NA", "NA", False)
            Us.SaveSettings("AlignmentDB", "AlignDBDefaults", "DefaultProjFname", "", "ALIGNDB", "ALIGNDB", "NA", "NA", "NA", False)
        ElseIf tbProjNo.Text = "0" Then
            Us.SaveSettings("AlignmentDB", "AlignDBDefaults", "DefaultProjNo", "0", "ALIGNDB", "ALIGNDB", "NA", "NA", "NA", False)
            Us.SaveSettings("AlignmentDB", "AlignDBDefaults", "DefaultProjDesc", "Unknown", "ALIGNDB", "ALIGNDB", "NA", "NA", "NA", False)
            Us.SaveSettings("AlignmentDB", "AlignDBDefaults", "DefaultProjDatum", "", "ALIGNDB", "ALIGNDB", "NA", "NA", "NA", False)
            Us.SaveSettings("AlignmentDB", "AlignDBDefaults", "DefaultProjParam", "", "ALIGNDB", "ALIGNDB", "NA", "NA", "NA", False)
            Us.SaveSettings("AlignmentDB", "AlignDBDefaults", "DefaultProjFname", "", "ALIGNDB", "ALIGNDB", "NA", "NA", "NA", False)
        Else
            Us.SaveSettings("AlignmentDB", "AlignDBDefaults", "DefaultProjNo", tbProjNo.Text, "ALIGNDB", "ALIGNDB", "NA", "NA", "NA", False)
            Us.SaveSettings("AlignmentDB", "AlignDBDefaults", "DefaultProjDesc", cbProjections.EditValue, "ALIGNDB", "ALIGNDB", "NA", "NA", "NA", False)
            Us.SaveSettings("AlignmentDB", "AlignDBDefaults", "DefaultProjDatum", LuDatum.EditValue, "ALIGNDB", "ALIGNDB", "NA", "NA", "NA", False)
            Us.SaveSettings("AlignmentDB", "AlignDBDefaults", "DefaultProjParam", tbparam.Text, "ALIGNDB", "ALIGNDB", "NA", "NA", "NA", False)
            Us.SaveSettings("AlignmentDB", "AlignDBDefaults", "DefaultProjFname", tbProjFileName.Text, "ALIGNDB", "ALIGNDB", "NA", "NA", "NA", False)
        End If

    End Sub

    ''' <summary>
    ''' Returns the chosen folder, or "" when it does not exist or its attributes are exactly
    ''' ReadOnly, so the caller treats "" as no choice.
    ''' </summary>
    Private Function SelectFolderPath() As String

        Dim dirinfo As DirectoryInfo
        FBD.Description = "Select Project Location"
        FBD.RootFolder = Environment.SpecialFolder.MyComputer
        FBD.ShowDialog()
        FBD.ShowNewFolderButton = True
        ' If the folder doesn't exist let the user know then exit
        If Not System.IO.Directory.Exists(FBD.SelectedPath) Then
            MsgBox("Sorry the Folder Selected does not Exist", 16, "Error")
            Return ""
        Else
            '  need to check if their selection of a path is in a read only area

            dirinfo = New DirectoryInfo(FBD.SelectedPath)
            If dirinfo.Attributes = FileAttributes.ReadOnly Then
                MsgBox("Sorry the Folder Selected is Read Only" & vbLf & "Please select a folder you have rights for", 16, "Error")
                Return ""
            Else
                Return FBD.SelectedPath
            End If
        End If

    End Function
    ''' <summary>
    ''' A chosen folder becomes a custom path, is shown in grey and saved to the registry value the
    ''' load handler reads for non-Access connections; no choice reverts to SeedPath plus the name.
    ''' </summary>
    Private Sub CmdProjectLocation_Click(ByVal sender As Object, ByVal e As EventArgs) Handles CmdProjectLocation.Click

        Dim FilePath As String = SelectFolderPath()

        If FilePath <> "" Then

            CustomPath = True
            tbPath.Text = FilePath
            tbPath.BackColor = Color.DimGray
            My.Computer.Registry.SetValue("HKEY_CURRENT_USER\Software\VB and VBA Program Settings\AlignmentDB\Startup\", "SQL_Project_Path", tbPath.Text)
        Else
            CustomPath = False
            tbPath.Text = SeedPath & tbName.Text
            tbPath.BackColor = Color.White
        End If

    End Sub

    Private Sub tbName_EditValueChanged(sender As Object, e As EventArgs) Handles tbName.EditValueChanged
        cmdOK.Enabled = CanCreateProject()
    End Sub
    ''' <summary>
    ''' Find returns the first entry FindByName accepts, or Nothing when none match. Comparing the
    ''' name with Nothing treats Nothing as "", so an unused name gives True while both a duplicate
    ''' and an empty name give False.
    ''' </summary>
    Private Function CheckProjectName() As Boolean
        Return Not tbName.Text = Projects.Find(New Predicate(Of String)(AddressOf FindByName))

    End Function
    ''' <summary>
    ''' Rejects every item while the name is empty, so an empty name never counts as found.
    ''' </summary>
    Public Function FindByName(item As String) As Boolean

        If tbName.Text = "" Then Return False

        If item = tbName.Text Then
            Return True
        Else
            Return False
        End If


    End Function
    ''' <summary>
    ''' Setting Text inside this handler raises it once more; on that pass the text already ends in
    ''' "\" and nothing changes.
    ''' </summary>
    Private Sub tbPath_EditValueChanged(sender As Object, e As EventArgs) Handles tbPath.EditValueChanged
        tbPath.ToolTip = tbPath.Text
        tbPath.ToolTipTitle = "Project Path:"
        If Not tbPath.Text.EndsWith("\") Then
            tbPath.Text = tbPath.Text & "\"
        End If

    End Sub

    Private Sub tbDesc_EditValueChanged(sender As Object, e As EventArgs) Handles tbDesc.EditValueChanged
        cmdOK.Enabled = CanCreateProject()
    End Sub

    ''' <summary>
    ''' "*" drops the whole projection filter, datum condition included, and moves FileBS to its
    ''' first row. Any other file builds a quoted condition, ANDs it with the datum condition, and
    ''' clears the projection choice, which runs ProjectionChanged with "".
    ''' </summary>
    Private Sub ApplyFileFilter()

        Dim Andor As String = ""

        If LuFile.Text = "*" Then
            BS.Filter = ""
            FileBS.Position = 0
        Else
            FileFilterString = "FileName = '" & Replace(LuFile.Text, "'", "''", 1, -1, CompareMethod.Text) & "'"
            If DatumFilterString <> "" Then Andor = " AND "
            BS.Filter = FileFilterString & Andor & DatumFilterString
            cbProjections.EditValue = ""
        End If

    End Sub
    ''' <summary>
    ''' Acting only while LuFile has focus keeps programmatic sets, such as those from
    ''' ProjectionChanged or load, from saving a default or refiltering.
    ''' </summary>
    Private Sub LuFile_EditValueChanged(sender As Object, e As EventArgs) Handles LuFile.EditValueChanged

        If LuFile.Focused And LuFile.EditValue <> "" Then
            Us.SaveSettings("AlignmentDB", "AlignDBDefaults", "DefaultFileFilter", LuFile.EditValue, "ALIGNDB", "ALIGNDB", "NA", "NA", "NA", False)
            ApplyFileFilter()
            If Skyline_Globals.globalDbs.State = 1 Then
                Skyline_Globals.globalDbs.Close()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Handles both option buttons, so any change between English and Metric sets the units text to
    ''' us-ft or m.
    ''' </summary>
    Private Sub obEnglish_CheckedChanged(sender As Object, e As EventArgs) Handles obEnglish.CheckedChanged, obMetric.CheckedChanged
        If obEnglish.Checked = True Then
            cbunits.Text = "us-ft"
        Else
            cbunits.Text = "m"
        End If

    End Sub

End Class
