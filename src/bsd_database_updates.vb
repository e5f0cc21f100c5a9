Namespace Global.bsd_database_updates

    ''' <summary>
    ''' The start's database check: reads the version row of a Skyline database (table DbVersion in
    ''' Skyline.seed.sql) and says whether it is a Skyline database of a version this build knows.
    ''' </summary>
    Public Class DbUpdates
        Private Shared ReadOnly KnownVersions As String() = {"15.1.0"}

        ''' <summary>True after CheckVersion found a Skyline database of a known version.</summary>
        Public Property PorFstatus As Boolean

        ''' <summary>
        ''' Opens conn on connectionString if it is closed and reads the version once per database:
        ''' a non-empty checkedVersion (cleared by Skyline_Globals when DwgDB changes) is taken as
        ''' already read. Never raises; a file that is not a Skyline database gives PorFstatus False.
        ''' </summary>
        Public Sub CheckVersion(conn As ADODB.Connection, connectionString As String, ByRef checkedVersion As String, schema As String)
            PorFstatus = False
            If Not String.IsNullOrEmpty(checkedVersion) Then
                PorFstatus = KnownVersions.Contains(checkedVersion)
                Return
            End If
            Dim rs As New ADODB.Recordset
            Try
                If conn.State = ADODB.ObjectStateEnum.adStateClosed Then conn.Open(connectionString)
                Dim prefix = If(Skyline.Skyline_Globals.ConnectionType = Skyline.BSD_DataTypes.ConnectionType.SQLServer AndAlso Not String.IsNullOrEmpty(schema), "[" & schema & "].", "")
                rs.Open("SELECT TOP 1 [Version] FROM " & prefix & "[DbVersion]", conn, ADODB.CursorTypeEnum.adOpenStatic, ADODB.LockTypeEnum.adLockReadOnly)
                If rs.EOF Then Return
                checkedVersion = If(IsDBNull(rs.Fields("Version").Value), "", CStr(rs.Fields("Version").Value).Trim())
                PorFstatus = KnownVersions.Contains(checkedVersion)
            Catch ex As Exception
                PorFstatus = False
            Finally
                If rs.State = ADODB.ObjectStateEnum.adStateOpen Then rs.Close()
            End Try
        End Sub
    End Class
End Namespace
