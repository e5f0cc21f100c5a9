Imports Microsoft.Win32
Imports System.Security.Cryptography

''' <summary>
''' Builds connection strings and stores them under the current user's registry key.
''' </summary>
Public Class BSD_ConStr
    ''' <summary>
    ''' Every method opens this key without creating it, so the key must already exist.
    ''' </summary>
    Public Const ConnectionKey As String = "Software\VB and VBA Program Settings\AlignmentDB\Startup"
    'Build connection string
    ' Builds a SqlServer Connectionstring for connecting
    ' to a (local) SqlServer Database.
    ' <param name="servername">The Servername</param>
    ' <param name="databasename">The Databasename to which you want to connect</param>
    ' <param name="usersCredentials">If True, then Windows authetication is used</param>
    ' <returns>The Connectionstring</returns>
    Public Function BuildSQLConStr(ByVal Servername As String, ByVal databasename As String, ByVal PassWord As String, ByVal UserName As String, ByVal UsersCredentials As Boolean) As String
        ' Doubled braces escape String.Format. For example, ("srv", "db") gives "driver={SQL
        ' Server};Server=srv;Database=db".
        Dim mConStr As String = String.Format("driver={{SQL Server}};Server={0};Database={1}", Servername, databasename)

        If UsersCredentials = False Then
            ' Use SqlServer authentication
            mConStr &= ";User ID=" & UserName & ";Password=" & PassWord & ";Trusted_Connection=False;"
        Else
            ' Use WIndows authentication
            mConStr &= ";Trusted_Connection=True;"
        End If
        Return mConStr
    End Function


    ' Saves a Connection to the Registry for saving the login data only!!
    ' <param name="ConStr"></param>
    ' <param name="ConName"></param>
    Public Function SaveConnectionToReg(ByVal ConStr As String, ByVal ConName As String) As Boolean
        ' Numbered connections live in Dbcon1, Dbcon2 and so on, each with a matching _Name value.
        ' The default connection has its own unnumbered pair.
        Dim NextOpen As Integer = FindNextOpenSpot()
        Dim regKey As RegistryKey = Registry.CurrentUser.OpenSubKey(ConnectionKey, True)
        If ConStr = "" Or ConName = "" Then
            MsgBox("Cannot save connection", MsgBoxStyle.Information, "Save")
            regKey.Close()
            Return False
        Else
            With regKey
                ' For example, if Dbcon1_Name and Dbcon2_Name are set, this saves to Dbcon3 and
                ' Dbcon3_Name.
                .SetValue("Dbcon" & NextOpen.ToString, ConStr)
                .SetValue("Dbcon" & NextOpen.ToString & "_Name", ConName)
                .Close()
            End With
            Return True
        End If
    End Function
    Public Function SaveDefaultConnectionToReg(ByVal ConStr As String, ByVal ConName As String) As Boolean
        Dim regKey As RegistryKey = Registry.CurrentUser.OpenSubKey(ConnectionKey, True)
        If ConStr = "" Or ConName = "" Then
            MsgBox("Cannot save Default connection", MsgBoxStyle.Information, "Save")
            regKey.Close()
            Return False
        Else
            With regKey
                ' There is only one default slot, so each save replaces the previous default.
                .SetValue("Dbcon", ConStr)
                .SetValue("Dbcon_Name", ConName)
                .Close()
            End With

            Return True
        End If
    End Function

    ' Builds a AccessDB connectionstring
    ' to a (local) mdb file
    ' <param name="dbname">The dbname</param>
    ' Returns: ODBC connectionstring for the given Access database file
    Public Function BuildAccessConStr(ByVal dbname As String) As String
        Return "Driver={Microsoft Access Driver (*.mdb, *.accdb)};DBQ=" & dbname
    End Function
    ' Finds the next unused key
    ' <returns>The next free integer</returns>
    Public Function FindNextOpenSpot() As Integer
        'Define list to hold the connection strings
        Dim i As Integer = 1
        Dim RegKey As RegistryKey = Registry.CurrentUser.OpenSubKey(ConnectionKey, True)

        Dim finished As Boolean
        While Not finished
            ' A slot counts as free when its _Name value is empty, and the scan stops at the first
            ' gap. With only Dbcon1 and Dbcon3 set, this returns 2.
            Dim value As String = RegKey.GetValue("Dbcon" & i.ToString & "_Name", "").ToString()
            If value = "" Then
                finished = True
            Else
                i += 1
            End If
        End While
        RegKey.Close()
        Return i
    End Function
    'Read the connection strings
    ' Loads the current connectionstrings from the registry
    Public Function GetConnections() As DataSet
        ' Rows come out in this order: the default connection if it has a name, then the Access
        ' file entry, then the numbered slots up to the first gap.
        Dim ds As New DataSet("Seeds")
        Dim dt As New DataTable
        Dim dr As DataRow
        Dim col1 As New DataColumn("Name", Type.GetType("System.String"))
        Dim col2 As New DataColumn("Constr", Type.GetType("System.String"))

        With dt
            .TableName = "Seeds"
            .Columns.Add("SeedId", Type.GetType("System.Int32")).AutoIncrement = True
            .Columns.Add(col1)
            .Columns.Add(col2)
        End With

        Dim ConName As String = ""
        Dim ConString As String = ""
        Dim i As Integer = 1
        Dim done As Boolean = False

        Dim RegKey As RegistryKey = Registry.CurrentUser.OpenSubKey(ConnectionKey, True)
        ConName = RegKey.GetValue("Dbcon_Name", "").ToString
        ConString = RegKey.GetValue("Dbcon", "").ToString
        If ConName <> "" Then
            dr = dt.NewRow()
            dr.Item("Name") = ConName
            dr.Item("Constr") = ConString
            dt.Rows.Add(dr)
        End If

        ConName = RegKey.GetValue("DbaseFile", "").ToString
        ' DbaseDir is joined directly to DbaseFile, so it needs its trailing separator. This row
        ' is always added, even when DbaseFile is empty.
        ConString = "Provider=Microsoft.ACE.OLEDB.12.0;Data Source=" & RegKey.GetValue("DbaseDir", "").ToString & ConName & ";Persist Security Info=False;"

        ' Strips the extension, so "Align.mdb" becomes "Align". A name without a dot is kept
        ' as it is.
        If InStrRev(ConName, ".", , CompareMethod.Text) > 0 Then
            ConName = Mid(ConName, 1, InStrRev(ConName, ".", , CompareMethod.Text) - 1)
        End If
        dr = dt.NewRow()
        dr.Item("Name") = ConName
        dr.Item("Constr") = ConString

        While Not done
            ConName = RegKey.GetValue("Dbcon" & i.ToString & "_Name", "").ToString
            ConString = RegKey.GetValue("Dbcon" & i.ToString, "").ToString
            If ConName = "" Then
                done = True
            Else
                ' The pending row is added only when the next slot is found; the last pending row
                ' is added after the loop.
                dt.Rows.Add(dr)
                dr = dt.NewRow()
                dr.Item("Name") = ConName
                dr.Item("Constr") = ConString
                i += 1
            End If
        End While
        dt.Rows.Add(dr)
        RegKey.Close()

        ds.Tables.Add(dt)
        Return ds
    End Function
End Class
