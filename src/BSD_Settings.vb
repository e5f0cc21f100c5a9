' Holds drawing and text defaults for a project, and reads and writes named settings kept both in
' a [Defaults] database table and in the per-user VB registry store. A setting is keyed by
' category (section), setting (key), name and user, and on SQL Server also by the project id from
' Skyline_Globals; Name falls back to ALIGNDB and User to the Windows user name. Reads try the
' table first, then the registry, then the caller's default. When the registry copy differs from
' the resolved value, reads write it back through SaveSettings. The batch variants follow the same
' pattern, and the two shared subs store form sizes directly in the registry.
Imports ADODB
Imports Microsoft.Win32

Public Class BSD_Settings : Inherits BSD_DataTypes

    ''' <summary>
    ''' The text defaults start at the same height, width and sheet scale that ChangeDefaults
    ''' applies for English_Imperial; ChangeDefaults leaves the font and the layer as they are.
    ''' </summary>
    Dim TextHeight As Double = 0.08
    Dim TextWidth As Double = 0.8
    Dim TextFont As String = "Romans"
    Dim TextLayer As String = "0"
    Dim Sheet_Scale As Double = 200
    ''' <summary>
    ''' Projid, Aid and GroupID are public and also exposed through ProjectId, AlignID and Group_ID,
    ''' so writes through either route reach the same value.
    ''' </summary>
    Public Projid As Long = 0
    Public Aid As Long = 0
    Public GroupID As Long = 0
    ''' <summary>
    ''' Some initial values differ from what ChangeDefaults sets for English_Imperial, e.g. vertical
    ''' spacing 50 against 100 and text gap 0.11 against 0.115, so the results depend on whether
    ''' ChangeDefaults has run.
    ''' </summary>
    Dim _default_Profile_Hor_Spacing As Double = 50
    Dim _default_Profile_Ver_Spacing As Double = 50
    Dim _default_Profile_Text_Height As Double = 0.09375
    Dim _defaultSheetScale As Double = 200
    Dim _default_TextGap As Double = 0.11
    Dim _default_Radius As Double = 0.09
    Dim _default_MP_KP_String As String = "MP"
    Property Default_Profile_Hor_Spacing As Double
        Get
            Return (_default_Profile_Hor_Spacing)
        End Get
        Set(ByVal value As Double)
            _default_Profile_Hor_Spacing = value
        End Set
    End Property
    Property Default_Profile_ver_Spacing As Double
        Get
            Return (_default_Profile_Ver_Spacing)
        End Get
        Set(ByVal value As Double)
            _default_Profile_Ver_Spacing = value
        End Set
    End Property

    Property Default_Profile_Text_Height As Double
        Get
            Return (_default_Profile_Text_Height)
        End Get
        Set(ByVal value As Double)
            _default_Profile_Text_Height = value
        End Set
    End Property
    ''' <summary>
    ''' _defaultSheetScale backs this property and is separate from Sheet_Scale, which backs
    ''' Default_Sheet_Scale; ChangeDefaults updates only Sheet_Scale.
    ''' </summary>
    Property DefaultSheetScale As Double
        Get
            Return (_defaultSheetScale)
        End Get
        Set(ByVal value As Double)
            _defaultSheetScale = value
        End Set
    End Property
    Property Default_TextGap As Double
        Get
            Return (_default_TextGap)
        End Get
        Set(ByVal value As Double)
            _default_TextGap = value
        End Set
    End Property
    Property Default_Radius As Double
        Get
            Return (_default_Radius)
        End Get
        Set(ByVal value As Double)
            _default_Radius = value
        End Set
    End Property

    Property Default_MP_KP_String As String
        Get
            Return (_default_MP_KP_String)
        End Get
        Set(ByVal value As String)
            _default_MP_KP_String = value
        End Set
    End Property

    Property Default_Sheet_Scale As Double
        Get
            Return (Sheet_Scale)
        End Get
        Set(ByVal value As Double)
            Sheet_Scale = value
        End Set
    End Property
    Property ProjectId As Long
        Get
            Return (Projid)
        End Get
        Set(ByVal value As Long)
            Projid = value
        End Set
    End Property
    Property AlignID As Long
        Get
            Return (Aid)
        End Get
        Set(ByVal value As Long)
            Aid = value
        End Set
    End Property
    Property Group_ID As Long
        Get
            Return (GroupID)
        End Get
        Set(ByVal value As Long)
            GroupID = value
        End Set
    End Property
    Property Default_TextLayer As String
        Get
            Return (TextLayer)
        End Get
        Set(ByVal value As String)
            TextLayer = value
        End Set
    End Property

    Property Default_Font As String
        Get
            Return (TextFont)
        End Get
        Set(ByVal value As String)
            TextFont = value
        End Set
    End Property

    Property Default_FontHeight As Double
        Get
            Return (TextHeight)
        End Get
        Set(ByVal value As Double)
            TextHeight = value
        End Set
    End Property

    Property Default_FontWidth As Double
        Get
            Return (TextWidth)
        End Get
        Set(ByVal value As Double)
            TextWidth = value
        End Set
    End Property

    ''' <summary>
    ''' There is no initializer, so Default_Blocklength reads 0 until ChangeDefaults or a caller
    ''' sets it.
    ''' </summary>
    Dim _default_Blocklength As Double
    Property Default_Blocklength As Double
        Get
            Return (_default_Blocklength)
        End Get
        Set(ByVal value As Double)
            _default_Blocklength = value
        End Set
    End Property

    ''' <summary>
    ''' Switches the scale-dependent defaults between the imperial and metric sets; for any other
    ''' ProjectUnitType nothing changes. Default_Font is assigned TextFont, its own backing field,
    ''' so the current font is kept.
    ''' </summary>
    Sub ChangeDefaults(ByRef ProjUnitType As ProjectUnitType)
        If ProjUnitType = ProjectUnitType.English_Imperial Then
            Default_Font = TextFont
            Default_FontHeight = 0.08
            Default_FontWidth = 0.8
            Default_Sheet_Scale = 200
            Default_MP_KP_String = "MP"
            Default_TextGap = 0.115
            Default_Radius = 0.09
            Default_Profile_Text_Height = 0.09375
            Default_Profile_Hor_Spacing = 50
            Default_Profile_ver_Spacing = 100
            Default_Blocklength = 0.25
        ElseIf ProjUnitType = ProjectUnitType.Metric Then
            Default_Font = TextFont
            Default_FontHeight = 0.002
            Default_FontWidth = 0.8
            Default_Sheet_Scale = 1000
            Default_MP_KP_String = "KP"
            Default_TextGap = 0.0021
            Default_Radius = 0.0023
            Default_Profile_Text_Height = 0.0024
            Default_Profile_Hor_Spacing = 10
            Default_Profile_ver_Spacing = 10
            Default_Blocklength = 0.00635
        End If
    End Sub

    ''' <summary>
    ''' Escapes a value for a single-quoted SQL literal by doubling each apostrophe, e.g. it's
    ''' becomes it''s. Nothing comes back as Nothing, which the &amp; concatenations then treat as
    ''' an empty string.
    ''' </summary>
    Private Shared Function SqlText(ByVal value As String) As String
        If value Is Nothing Then Return value
        Return value.Replace("'", "''")
    End Function

    ''' <summary>
    ''' Resolves one setting to text and returns it. Vvalstr1 is declared As String, so Boolean
    ''' results come back as "True" or "False" text, not Boolean values. Name "&lt;DEFAULT&gt;"
    ''' becomes ALIGNDB and User "&lt;NA&gt;" becomes the Windows user name; because both are ByRef,
    ''' a caller's variables can receive these resolved values.
    ''' </summary>
    Function GetSettings(ByRef appname As String, ByRef section As String, ByRef Key As String,
                         DefaultVal As Object, Optional ByRef Name As String = "<DEFAULT>",
                         Optional ByRef User As String = "<NA>") As Object
        Dim rs2 As New ADODB.Recordset
        Dim strsql, Vvalstr, Vvalstr1 As String
        ' Errors before the recordset opens jump to L1, which skips closing rs2. After the open,
        ' errors go to L0, which closes rs2 and then falls into L1.
        On Error GoTo L1


        If User = "<NA>" Then User = Environment.UserName
        If Name = "<DEFAULT>" Then Name = "ALIGNDB"
        strsql = "SELECT [Defaults].[Setting], [Defaults].[Value] " &
                   "FROM [Defaults] " &
           "WHERE (([Defaults].[Category])='" & SqlText(section) & "') AND (([Defaults].[Setting])='" & SqlText(Key) &
            "') AND [Defaults].[Name]='" & SqlText(Name) & "'  AND (([Defaults].[User])='" & SqlText(User) & "') "
        ' On SQL Server the query also admits shared rows whose Projid is null or 0 beside rows
        ' for the current project, so one key can match two rows here.
        If Skyline_Globals.ConnectionType = ConnectionType.SQLServer Then
            strsql = "SELECT [Defaults].[Value], [Defaults].Projid " &
           "FROM [Defaults] " &
   "WHERE (([Defaults].[Category])='" & SqlText(section) & "') AND (([Defaults].[Setting])='" & SqlText(Key) & "') AND [Defaults].[Name]='" & SqlText(Name) & "'  AND ([Defaults].[User])='" & SqlText(User) & "' AND ( [Defaults].Projid= " & Skyline_Globals.ProjectID & " OR [Defaults].Projid Is Null OR [Defaults].Projid = 0)"

        End If
        ' With no database path the default is returned untouched, with no registry lookup and no
        ' write-back.
        If DwgDB = "" Then GetSettings = DefaultVal : Exit Function
        ' State 0 is adStateClosed; the shared connection is opened on first use and left open.
        If globalDbs.State = 0 Then globalDbs.Open(DwgDB)
        rs2.Open(strsql, globalDbs, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockOptimistic)
        On Error GoTo L0

        ' Only exactly one matching row is used. Zero rows, or two rows such as a project row plus
        ' a shared row on SQL Server, go to the registry branch below.
        If rs2.RecordCount = 1 Then
            ' A blank value (DBNull, one space or empty) counts as stored but unset. The "-1"
            ' default yields True, a False Boolean default yields False, and a non-Boolean default
            ' is used as it is.
            If IsDBNull(rs2.Fields("VALUE").Value) Or rs2.Fields("VALUE").Value = " " Or rs2.Fields("VALUE").Value = "" Then
                If DefaultVal = "-1" Then  '' false is used for dockWindwos
                    Vvalstr1 = True
                Else
                    If VarType(DefaultVal) = vbBoolean Then
                        If DefaultVal = False Then
                            Vvalstr1 = False
                        End If


                    Else
                        Vvalstr1 = DefaultVal
                    End If
                End If
            Else

                ' For a Boolean default the stored text is parsed with CBool, which accepts TRUE,
                ' true and True alike, and the result is normalised to True or False.
                If VarType(DefaultVal) = vbBoolean Then
                    '' Problems with case of boolean value, string "TRUE" or "true"

                    If rs2.Fields("VALUE").Value = "" Then rs2.Fields("VALUE").Value = "TRUE"
                    If CBool(rs2.Fields("VALUE").Value) = CBool("True") Then
                        Vvalstr1 = True
                    Else
                        Vvalstr1 = False
                    End If
                Else
                    Vvalstr1 = rs2.Fields("VALUE").Value


                End If
            End If
        Else
            ' Registry fallback when the table gives no single row; an empty registry value is
            ' replaced by DefaultVal.
            rs2.Close()
            Vvalstr1 = GetSetting(appname, section, Key, Vvalstr1)
            If Vvalstr1.ToUpper = "" Then Vvalstr1 = DefaultVal
        End If

        ' For string defaults, the literal NULL in any letter case stands for an empty value, e.g.
        ' a stored "null" is returned as "".
        If VarType(DefaultVal) = vbString Then
            If Vvalstr1.ToUpper = "NULL" Then
                Vvalstr1 = ""
            End If
        End If

        ' The resolved value is the default here, so a missing registry key compares equal and
        ' causes no write.
        Vvalstr = GetSetting(appname, section, Key, Vvalstr1)


        ' The resolved value is written back through SaveSettings only when it differs from the
        ' registry copy. It is saved under the resolved Name and User that were read. Resume Next
        ' keeps a failed save from changing the return value.
        If Vvalstr1.ToString <> Vvalstr.ToString Then On Error Resume Next : Call SaveSettings(appname, section, Key, Vvalstr1, Name, User, "NA", "NA", "NA", False)

        If rs2.State = ObjectStateEnum.adStateOpen Then rs2.Close()
        GetSettings = Vvalstr1
        Exit Function
L0:
        If rs2.State = ObjectStateEnum.adStateOpen Then rs2.Close()
' Last-resort path. It derives a default from DefaultVal, with Booleans as lowercase "false" or
' "true", returns the registry value under that default, and maps NULL to empty. Unlike the normal
' path it writes nothing back.
L1:
        On Error Resume Next
        Select Case VarType(DefaultVal)
            Case vbString
                Vvalstr1 = DefaultVal
            Case vbBoolean
                If DefaultVal = False Then
                    Vvalstr1 = "false"
                Else
                    Vvalstr1 = "true"
                End If
            Case Else
                Vvalstr1 = DefaultVal
        End Select
        Vvalstr = GetSetting(appname, section, Key, Vvalstr1)
        If Vvalstr.ToUpper = "NULL" Then Vvalstr = ""
        GetSettings = Vvalstr

    End Function

    ''' <summary>
    ''' Follows GetSettings with these differences: there is no DwgDB check, any positive row count
    ''' uses the first row, the SQL Server lookup tries an exact Projid match before rows with
    ''' Projid 0, and write-backs pass Name and User as "NA".
    ''' </summary>
    Function GetSettingsBatch(ByVal dbs As ADODB.Connection, ByRef appname As String, ByRef section As String, ByRef Key As String,
                              DefaultVal As Object, Optional ByRef Name As String = "<DEFAULT>",
                              Optional ByRef User As String = "<NA>") As Object
        Dim rs2 As New ADODB.Recordset
        Dim strsql, Vvalstr, Vvalstr1 As String
        ' If the connection or either query fails, control goes to L1 and the default handling.
        On Error GoTo L1
        If User = "<NA>" Then User = Environment.UserName
        If Name = "<DEFAULT>" Then Name = "ALIGNDB"
        strsql = "SELECT Defaults.Value " &
                   "FROM Defaults " &
           "WHERE ((Defaults.Category)='" & SqlText(section) & "') AND ((Defaults.Setting)='" & SqlText(Key) &
            "') AND Defaults.Name='" & SqlText(Name) & "'  AND ((Defaults.[User])='" & SqlText(User) & "') "
        ' Unlike GetSettings, only rows for exactly the current project match here; rows with a
        ' null Projid are never matched.
        If Skyline_Globals.ConnectionType = ConnectionType.SQLServer Then
            strsql = "SELECT Defaults.Value, Defaults.Projid " &
           "FROM Defaults " &
   "WHERE ((Defaults.Category)='" & SqlText(section) & "') AND ((Defaults.Setting)='" & SqlText(Key) & "') AND Defaults.Name='" & SqlText(Name) & "'  AND (Defaults.[User])='" & SqlText(User) & "' AND (Defaults.Projid= " & Skyline_Globals.ProjectID & ")"
        End If

        If globalDbs.State = 0 Then globalDbs.Open(DwgDB)
        rs2.Open(strsql, globalDbs, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockOptimistic)
        ' No row for this project on SQL Server: the query is retried against shared rows stored
        ' with Projid 0, with a pessimistic lock.
        If Skyline_Globals.ConnectionType = ConnectionType.SQLServer And rs2.RecordCount = 0 Then
            strsql = "SELECT [Value], [DESC], [Ctype], [Band], [IsBoolean], [Projid], [Category],[setting],[name], [user] " &
   "FROM [Defaults] " &
   " WHERE (([Category])='" & SqlText(section) & "') AND (([Setting])='" & SqlText(Key) & "') AND ((Defaults.[Name])='" & SqlText(Name) & "') AND (([User])='" & SqlText(User) & "' ) AND (Projid= 0)"
            rs2.Close()
            rs2.Open(strsql, globalDbs, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        End If
        On Error GoTo L0

        If rs2.RecordCount > 0 Then
            If IsDBNull(rs2.Fields("VALUE").Value) Or rs2.Fields("VALUE").Value = "" Or rs2.Fields("VALUE").Value = " " Then
                If DefaultVal = "-1" Then  '' false is used for dockWindwos
                    Vvalstr1 = True
                Else
                    ' A True Boolean default falls through to DefaultVal here.
                    If VarType(DefaultVal) = vbBoolean AndAlso DefaultVal = False Then
                        Vvalstr1 = False
                    Else
                        Vvalstr1 = DefaultVal
                    End If
                End If
            Else

                If VarType(DefaultVal) = vbBoolean Then
                    '' Problems with case of boolean value, string "TRUE" or "true"

                    If rs2.Fields("VALUE").Value = "" Then rs2.Fields("VALUE").Value = "TRUE"
                    If CBool(rs2.Fields("VALUE").Value) = CBool("True") Then
                        Vvalstr1 = True
                    Else
                        Vvalstr1 = False
                    End If
                Else
                    Vvalstr1 = rs2.Fields("VALUE").Value


                End If
            End If
        Else
            If rs2.State = ObjectStateEnum.adStateOpen Then rs2.Close()

            Vvalstr1 = GetSetting(appname, section, Key, Vvalstr1)
            If Vvalstr1.ToUpper = "" Then Vvalstr1 = DefaultVal
        End If
        If VarType(DefaultVal) = vbString Then
            If Vvalstr1.ToUpper = "NULL" Then
                Vvalstr1 = ""
            End If
        End If

        Vvalstr = GetSetting(appname, section, Key, Vvalstr1)

        ' Passing "NA" makes SaveSettings write to the ALIGNDB row of the current Windows user,
        ' even when this read used another Name or User.
        If Vvalstr1.ToString <> Vvalstr.ToString Then On Error Resume Next : Call SaveSettings(appname, section, Key, Vvalstr1, "NA", "NA", "NA", "NA", "NA", False)
        GetSettingsBatch = Vvalstr1
        Exit Function
L0:
        If rs2.State = ObjectStateEnum.adStateOpen Then rs2.Close()
L1:
        On Error Resume Next
        Select Case VarType(DefaultVal)
            Case vbString
                Vvalstr1 = DefaultVal
            Case vbBoolean
                If DefaultVal = False Then
                    Vvalstr1 = "false"
                Else
                    Vvalstr1 = "true"
                End If
            Case Else
                Vvalstr1 = DefaultVal
        End Select
        Vvalstr = GetSetting(appname, section, Key, Vvalstr1)
        If Vvalstr.ToUpper = "NULL" Then Vvalstr = ""
        ' In the fallback, a registry value that differs from the text of DefaultVal is also
        ' written to the table, e.g. default "5" with a registry value of "7" saves "7".
        If DefaultVal.ToString <> Vvalstr Then SaveSettings(appname, section, Key, Vvalstr, "NA", "NA", "NA", "NA", "NA", False)
        GetSettingsBatch = Vvalstr

    End Function

    ''' <summary>
    ''' Removes every KeyPlanViewPortLayer* setting for the given category, name and user. The
    ''' Setting values read from the table are used to delete the matching registry entries first,
    ''' and then one statement deletes the rows. Name and User default as in SaveSettings.
    ''' </summary>
    Sub DeleteSettings(ByRef appname As String, ByRef section As String, Optional ByRef Name As String = "NA",
                       Optional ByRef User As String = "NA", Optional ByRef CCtype As String = "NA",
                       Optional ByRef Description As String = "NA", Optional ByRef band As String = "NA",
                       Optional ByRef IsBoolean As Boolean = False)

        ''' Purpose to delete settings in defaults Table for saved Keyplan ViewPort layer

        Dim rs As ADODB.Recordset
        Dim Sstr, SettingStr As String, ex As System.Exception
        If globalDbs.State = 0 Then globalDbs.Open(DwgDB)
        Dim strSQL As String
        rs = New ADODB.Recordset
        If User = "" Or User = "NA" Then User = Environment.UserName
        If User = "NA" Then User = Environment.UserName
        If Name = "NA" Then Name = "ALIGNDB"
        If User = "" Then User = Environment.UserName
        If Name = "" Then Name = "ALIGNDB"
        If Description = "" Then Description = "NA"
        strSQL = "SELECT * " &
                             "FROM [Defaults] " &
                             " WHERE (([Category]='" & SqlText(section) & "') AND ([Name]='" & SqlText(Name) & "') AND ([User]='" & SqlText(User) & "') and ([SETTING] LIKE 'KeyPlanViewPortLayer%'))"
        ' On SQL Server only rows of the current project are removed; rows with another Projid, or
        ' with a null one, stay.
        If Skyline_Globals.ConnectionType = ConnectionType.SQLServer Then
            strSQL = "SELECT * " &
                 "FROM [Defaults] " &
                 " WHERE (([SETTING] LIKE 'KeyPlanViewPortLayer%') and ([Category]='" & SqlText(section) & "') AND ([Name]='" & SqlText(Name) & "') AND ([User]='" & SqlText(User) & "' ) AND ( Projid=" & Skyline_Globals.ProjectID & "))"
        End If
        Try
            rs.Open(strSQL, globalDbs, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        Catch ex
        End Try
        ' With no matching rows, neither the registry nor the table is touched.
        If rs.RecordCount < 1 Then
            If rs.State = ObjectStateEnum.adStateOpen Then rs.Close()
            Exit Sub
        End If
        rs.MoveFirst()
        While Not rs.EOF
            SettingStr = rs.Fields("SETTING").Value

            ' If DeleteSetting fails for one entry, e.g. because it is already absent from the
            ' registry, the catch lets the loop go on to the next row.
            Try
                Call DeleteSetting(appname, section, SettingStr)
            Catch ex

            End Try
            rs.MoveNext()
        End While
        rs.Close()

        ' The DELETE repeats the SELECT filter, so it removes the rows whose registry entries were
        ' just cleared, as long as nothing changes between the two statements.
        Sstr = "delete from [Defaults] WHERE (([Category]='" & SqlText(section) & "') AND ([Name]='" & SqlText(Name) & "') AND ([User]='" & SqlText(User) & "') and ([SETTING] LIKE 'KeyPlanViewPortLayer%'))"
        If Skyline_Globals.ConnectionType = ConnectionType.SQLServer Then
            Sstr = "delete from [Defaults] WHERE (([Category]='" & SqlText(section) & "') AND ([Name]='" & SqlText(Name) & "') AND ([User]='" & SqlText(User) & "') and ([SETTING] LIKE 'KeyPlanViewPortLayer%') AND ( Projid=" & Skyline_Globals.ProjectID & "))"
        End If

        Call globalDbs.Execute(Sstr)

    End Sub

    ''' <summary>
    ''' Writes one setting to the [Defaults] table and then to the registry. It inserts a row when
    ''' none matches and otherwise overwrites the first match. Booleans are stored as the text
    ''' "True" or "False" and a DBNull value as one space; because DefaultVal is ByRef, these
    ''' rewrites can reach the caller's variable. Returns DefaultVal if the query cannot open,
    ''' otherwise Nothing.
    ''' </summary>
    Function SaveSettings(ByRef appname As String, ByRef section As String, ByRef Key As String,
                          ByRef DefaultVal As Object, Optional ByRef Name As String = "NA",
                          Optional ByRef User As String = "NA", Optional ByRef CCtype As String = "NA",
                          Optional ByRef Description As String = "NA", Optional ByRef band As String = "NA",
                          Optional ByRef IsBoolean As Boolean = False) As Object

        If globalDbs.State = 0 Then globalDbs.Open(DwgDB)
        Dim STrsql, Dvalue As String
        Dim rs3 As New ADODB.Recordset
        Dim ex As System.Exception

        If User = "" Or User = "NA" Then User = Environment.UserName
        If VarType(DefaultVal) = vbString Then
            If DefaultVal = "" Then
                DefaultVal = ""
                Dvalue = ""
            Else
                Dvalue = "'"

            End If
        End If
        ''Problems with case of boolean value, string false or False
        If VarType(DefaultVal) = vbBoolean Then
            If DefaultVal = False Then
                ''Use the string "False" instead of False to avoid case problems on testing
                DefaultVal = "False"
            Else
                DefaultVal = "True"
            End If
        End If
        ' Normalising gives the same result however it is reached: User "" or "NA" becomes the
        ' Windows user name, and Name "" or "NA" becomes ALIGNDB.
        If User = "NA" Then User = Environment.UserName
        If Name = "NA" Then Name = "ALIGNDB"
        If User = "" Then User = Environment.UserName
        If Name = "" Then Name = "ALIGNDB"
        If VarType(DefaultVal) = vbString Then
        ElseIf VarType(DefaultVal) = vbNull Then
            ''  Use " " instead of null for field
            DefaultVal = " "
        End If
        If Description = "" Then Description = "NA"

        STrsql = "SELECT [Value], [DESC], [Ctype], [Band], [IsBoolean], [Category],[setting],[name], [user] " &
           "FROM [Defaults] " &
           " WHERE (([Category])='" & SqlText(section) & "') AND (([Setting])='" & SqlText(Key) & "') AND ((Defaults.[Name])='" & SqlText(Name) & "') AND (([User])='" & SqlText(User) & "' )"
        ' On SQL Server only a row with exactly the current Projid is updated; otherwise a new row
        ' is added.
        If Skyline_Globals.ConnectionType = ConnectionType.SQLServer Then
            STrsql = "SELECT [Value], [DESC], [Ctype], [Band], [IsBoolean], [Projid], [Category],[setting],[name], [user] " &
           "FROM [Defaults] " &
           " WHERE (([Category])='" & SqlText(section) & "') AND (([Setting])='" & SqlText(Key) & "') AND ((Defaults.[Name])='" & SqlText(Name) & "') AND (([User])='" & SqlText(User) & "' ) AND ( Projid=" & Skyline_Globals.ProjectID & ")"
        End If
        Try
            rs3.Open(STrsql, globalDbs, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        Catch ex
            SaveSettings = DefaultVal : Exit Function
        End Try
        With rs3
            ' The same field writes serve both insert and update; only AddNew decides which.
            If rs3.RecordCount < 1 Then .AddNew()
            rs3.Fields("Setting").Value = Key
            rs3.Fields("User").Value = User
            rs3.Fields("Category").Value = section
            rs3.Fields("Name").Value = Name
            ' Numbers are stored through ToString, e.g. 200 as "200". A string is stored as it is,
            ' except that an empty one becomes one space in the table while the registry still
            ' gets "". A value that is neither keeps the field as it was.
            If IsNumeric(DefaultVal) And Not IsNothing(DefaultVal) Then
                rs3.Fields("Value").Value = DefaultVal.ToString
            ElseIf VarType(DefaultVal) = vbString Then
                If DefaultVal = "" Then
                    rs3.Fields("Value").Value = " "
                Else

                    rs3.Fields("Value").Value = DefaultVal.ToString
                End If
            End If

            rs3.Fields("Desc").Value = Description
            rs3.Fields("Ctype").Value = CCtype
            rs3.Fields("Band").Value = band
            rs3.Fields("IsBoolean").Value = IsBoolean
            If Skyline_Globals.ConnectionType = ConnectionType.SQLServer Then
                ' A project id below 1 is stored as NULL rather than 0.
                If Skyline_Globals.ProjectID < 1 Then
                    rs3.Fields("Projid").Value = System.DBNull.Value

                Else
                    rs3.Fields("Projid").Value = Skyline_Globals.ProjectID
                End If
            End If
            ' An update failure is shown to the user, and the method still goes on to write the
            ' registry.
            Try
                .Update()
            Catch ex
                MsgBox(ex.Message)
            End Try
            rs3.Close()
        End With

        ' GetSettings compares against this registry copy, so writing it here keeps the next read
        ' of the same value from saving again.
        If Not IsNothing(DefaultVal) Then Call SaveSetting(appname, section, Key, DefaultVal)

        If rs3.State = ObjectStateEnum.adStateOpen Then rs3.Close()
        SaveSettings = Nothing

    End Function
    ''' <summary>
    ''' Works on the connection passed in and closes it before returning on both the update and the
    ''' insert path, so each call reopens it from DwgDB when it finds it closed. It updates the
    ''' first matching row, or jumps to salval to insert one when none matches.
    ''' </summary>
    Function SaveSettingsBatch(ByVal dbs As ADODB.Connection, ByRef appname As String, ByRef section As String, ByRef Key As String,
                          ByRef DefaultVal As Object, Optional ByRef Name As String = "NA",
                          Optional ByRef User As String = "NA", Optional ByRef CCtype As String = "NA",
                          Optional ByRef Description As String = "NA", Optional ByRef band As String = "NA",
                          Optional ByRef IsBoolean As Boolean = False) As Object
        Dim rs3 As New ADODB.Recordset
        Dim STrsql, Dvalue As String

        Dim ex As Exception
        If dbs.State = ObjectStateEnum.adStateClosed Then dbs.Open(DwgDB)

        If User = "" Or User = "NA" Then User = Environment.UserName
        If VarType(DefaultVal) = vbString Then
            If DefaultVal = "" Then
                DefaultVal = ""
                Dvalue = ""
            Else
                Dvalue = "'"

            End If
        End If
        If VarType(DefaultVal) = vbBoolean Then
            If DefaultVal = False Then
                ''Use the string "False" instead of False to avoid case problems on testing
                DefaultVal = "False"
            Else
                DefaultVal = "True"
            End If

            ' On SQL Server Booleans become "0" or "1" instead, and that text is also what the
            ' registry receives.
            If Skyline_Globals.ConnectionType = ConnectionType.SQLServer Then
                DefaultVal = DefaultVal.Replace("False", 0).Replace("True", 1)
            End If
        End If

        If User = "NA" Then User = Environment.UserName
        If Name = "NA" Then Name = "ALIGNDB"
        If User = "" Then User = Environment.UserName
        If Name = "" Then Name = "ALIGNDB"
        If VarType(DefaultVal) = vbString Then
        ElseIf VarType(DefaultVal) = vbNull Then
            DefaultVal = " "
        End If
        If Description = "" Then Description = "NA"
        STrsql = "SELECT Defaults.[Value], Defaults.[DESC], Defaults.[Ctype], Defaults.[Band], Defaults.[IsBoolean] FROM [Defaults]" &
           "WHERE ((Defaults.[Category])='" & SqlText(section) & "') AND ((Defaults.[Setting])='" & SqlText(Key) & "') AND ((Defaults.[Name])='" & SqlText(Name) & "') AND ((Defaults.[User])='" & SqlText(User) & "' )"
        ' On SQL Server the update can land on a shared row, with Projid null or 0, as well as on
        ' a project row.
        If Skyline_Globals.ConnectionType = ConnectionType.SQLServer Then
            STrsql = "SELECT Defaults.[Value], Defaults.[DESC], Defaults.[Ctype], Defaults.[Band], Defaults.[IsBoolean], Defaults.[Projid] FROM [Defaults]" &
               "WHERE ((Defaults.[Category])='" & SqlText(section) & "') AND ((Defaults.[Setting])='" & SqlText(Key) & "') AND ((Defaults.[Name])='" & SqlText(Name) & "') AND ((Defaults.[User])='" & SqlText(User) & "' ) AND ( Defaults.Projid=" & Skyline_Globals.ProjectID & " OR Defaults.Projid Is Null OR Defaults.Projid = 0)"
        End If
        Try
            rs3.Open(STrsql, dbs, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        Catch ex
            MsgBox(ex.Message)


        End Try

        With rs3
            ' An existing row takes the value as it is, so an empty string stays empty here,
            ' unlike in SaveSettings. On SQL Server its Projid is set to the current project,
            ' which turns a matched shared row into a project row.
            If Not .EOF Then
                rs3.Fields("Value").Value = DefaultVal
                rs3.Fields("Desc").Value = Description
                rs3.Fields("Ctype").Value = CCtype
                rs3.Fields("Band").Value = band
                rs3.Fields("IsBoolean").Value = IsBoolean
                If Skyline_Globals.ConnectionType = ConnectionType.SQLServer Then
                    rs3.Fields("Projid").Value = Skyline_Globals.ProjectID
                End If
                .Update()


            Else
                rs3.Close()
                GoTo salval
            End If
        End With

        Call SaveSetting(appname, section, Key, DefaultVal)

        rs3.Close()
        If dbs.State = ObjectStateEnum.adStateOpen Then dbs.Close()
        SaveSettingsBatch = Nothing
        Exit Function

' Insert path: the top-1 query only supplies an updatable recordset with every column of
' [Defaults] for AddNew.
salval:
        If dbs.State = ObjectStateEnum.adStateClosed Then dbs.Open(DwgDB)

        STrsql = "select top 1 * from [Defaults]"
        rs3.Open(STrsql, dbs, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockOptimistic)
        With rs3
            .AddNew()
            rs3.Fields("Value").Value = DefaultVal
            rs3.Fields("category").Value = section
            rs3.Fields("setting").Value = Key
            rs3.Fields("name").Value = Name
            ' New rows take the resolved User argument, and
            ' IsBoolean is not set on this path.
            rs3.Fields("User").Value = User
            rs3.Fields("desc").Value = Description
            rs3.Fields("ctype").Value = CCtype
            rs3.Fields("band").Value = band
            If Skyline_Globals.ConnectionType = ConnectionType.SQLServer Then
                rs3.Fields("projid").Value = Skyline_Globals.ProjectID
            End If
            .Update()
        End With
        rs3.Close()
        If dbs.State = ObjectStateEnum.adStateOpen Then dbs.Close()
        If VarType(DefaultVal) = vbBoolean Then
            If DefaultVal = False Then
                ''Use the string "False" instead of False to avoid case problems on testing
                DefaultVal = "False"
            Else
                DefaultVal = "True"
            End If
        End If

        Call SaveSetting(appname, section, Key, DefaultVal)

        SaveSettingsBatch = Nothing

    End Function

    ''' <summary>
    ''' Stores the form's Width and Height under value names built from its name, in the registry
    ''' root that VB's SaveSetting uses for appname AlignmentDB and section FormSettings.
    ''' CreateSubKey runs first so that the writable OpenSubKey after it finds the key. frm is
    ''' late-bound, so any object with name, Width and Height members works.
    ''' </summary>
    Shared Sub Form_ResizeEnd(ByVal frm)
        Registry.CurrentUser.CreateSubKey("Software\VB and VBA Program Settings\AlignmentDB\FormSettings").Close()
        Dim rkAlignmentDbForm As RegistryKey = Registry.CurrentUser.
    OpenSubKey("Software\VB and VBA Program Settings\AlignmentDB\FormSettings", True)

        With rkAlignmentDbForm

            .SetValue("SheetForm_Width_" & frm.name, frm.Width)
            .SetValue("SheetForm_Height_" & frm.name, frm.Height)
            .Close()
        End With
    End Sub

    ''' <summary>
    ''' Restores a size saved by Form_ResizeEnd; a stored 0 or a missing value keeps the form's
    ''' current dimension. With On Error Resume Next, a missing key, where rk is Nothing, raises no
    ''' error, and the sizes stay 0.
    ''' </summary>
    Shared Sub FormGetSettings(ByVal frm)
        Dim rk As RegistryKey = Registry.CurrentUser.
    OpenSubKey("Software\VB and VBA Program Settings\AlignmentDB\FormSettings", True)
        Dim popupHeight, popupWidth As Integer

        On Error Resume Next

        popupHeight = CInt(rk.GetValue("SheetForm_Height_" & frm.name, 0))
        If popupHeight > 0 Then
            frm.Height = popupHeight
        End If
        popupWidth = CInt(rk.GetValue("SheetForm_Width_" & frm.name, 0))
        If popupWidth > 0 Then
            frm.Width = popupWidth
        End If
        rk.Close()
    End Sub

End Class
