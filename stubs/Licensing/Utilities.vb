' Stand-in for the licence service client BSELicenseManagement.Utilities: real machine facts, local check-out store, offline check that refuses.
Imports System.Net.NetworkInformation
Imports System.Security.Cryptography

Namespace BSELicenseManagement
    Public Class Utilities
        ' Whether a connection is up: a working network card with a gateway (read off the machine, no traffic sent).
        Public Function CheckForInternetConnection() As Boolean
            If Not NetworkInterface.GetIsNetworkAvailable() Then Return False
            Return NetworkInterface.GetAllNetworkInterfaces().Any(Function(n) n.OperationalStatus = OperationalStatus.Up AndAlso
                n.NetworkInterfaceType <> NetworkInterfaceType.Loopback AndAlso n.GetIPProperties().GatewayAddresses.Count > 0)
        End Function

        Public Function GetComputerName() As String
            Return Environment.MachineName
        End Function

        ' Physical address of the first working, non-loopback network interface ("" if none).
        Public Function getMacAddress() As String
            Try
                For Each nic In NetworkInterface.GetAllNetworkInterfaces()
                    If nic.NetworkInterfaceType = NetworkInterfaceType.Loopback Then Continue For
                    Dim mac = nic.GetPhysicalAddress().ToString()
                    If mac <> "" AndAlso nic.OperationalStatus = OperationalStatus.Up Then Return mac
                Next
            Catch ex As Exception
            End Try
            Return ""
        End Function

        Private Shared Function StorePath(tableName As String) As String
            Return Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData),
                                "BSELicenseManagement", tableName & ".xml")
        End Function

        ' The local table of checked-out licences; Nothing when no check-out was ever stored here.
        Public Function LoadDataTable(tableName As String) As DataTable
            Dim file = StorePath(tableName)
            If Not IO.File.Exists(file) Then Return Nothing
            Dim dt As New DataTable(tableName)
            dt.ReadXml(file)
            Return dt
        End Function

        Public Sub SaveCredentials(userId As String, password As String, appName As String, licenseType As Short,
                                   licType As String, expDate As String, tableName As String)
            Dim dt = LoadDataTable(tableName)
            If dt Is Nothing Then
                dt = New DataTable(tableName)
                For Each col In {"UserId", "PwdHash", "AppName", "LicenseType", "LicType", "ExpDate"}
                    dt.Columns.Add(col, GetType(String))
                Next
            End If
            For Each r In dt.Select("UserId = '" & userId.Replace("'", "''") & "'")
                r.Delete()
            Next
            dt.Rows.Add(userId, Hash(password), appName, CStr(licenseType), licType, expDate)
            Directory.CreateDirectory(Path.GetDirectoryName(StorePath(tableName)))
            dt.WriteXml(StorePath(tableName), XmlWriteMode.WriteSchema)
        End Sub

        ' Offline sign-in against the local table. Error codes: 1 invalid check-out, 2 borrow
        ' expired, 3 sign-in failed. The stand-in service issues no check-out, so none is valid.
        Public Function CheckTempLoginValidation(dt As DataTable, ByRef errorCode As Integer, userId As String, password As String,
                                                 ByRef licenseType As Short, ByRef licType As String) As Boolean
            errorCode = 3
            If dt Is Nothing OrElse Not dt.Columns.Contains("UserId") Then Return False
            For Each r As DataRow In dt.Rows
                If String.Equals(CStr(r("UserId")), userId, StringComparison.OrdinalIgnoreCase) AndAlso
                   CStr(r("PwdHash")) = Hash(password) Then
                    errorCode = 1
                End If
            Next
            Return False
        End Function

        Private Shared Function Hash(value As String) As String
            Using sha = SHA256.Create()
                Return Convert.ToBase64String(sha.ComputeHash(Text.Encoding.UTF8.GetBytes(If(value, ""))))
            End Using
        End Function
    End Class
End Namespace
