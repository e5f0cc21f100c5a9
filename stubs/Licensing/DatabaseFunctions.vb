' Stand-in for the licence service client BSELicenseManagement.DatabaseFunctions: a licence server that has no licence to give.
Imports System.Net
Imports Amazon.CognitoIdentityProvider.Model

Namespace BSELicenseManagement
    Public Class DatabaseFunctions

        ' Sign-in against the user pool: this pool knows no user, so every sign-in is refused
        ' with Cognito's status for a rejected user name or password.
        Public Function ValidateUser(userName As String, password As String, clientId As String) As InitiateAuthResponse
            Return New InitiateAuthResponse With {.HttpStatusCode = HttpStatusCode.BadRequest, .ContentLength = 0}
        End Function

        ' Licences the user may check out for appName, as "[f0;f1;...]": none here, so the list is empty.
        Public Function ValidateLicense(userId As String, password As String, appName As String) As String
            Return "[]"
        End Function

        ' Check-out request; answer "true|false,licenseId,message|expiry|99[,oldComputer]". Always refused.
        Public Function UpdateLicenseManagement(licenseId As Long, companyId As String, userId As String, appName As String,
                                                appType As String, checkoutType As Integer, borrowDays As Integer,
                                                computerName As String, macAddress As String) As String
            Return Chr(34) & "false,0,No license is assigned to this user" & Chr(34)
        End Function
    End Class
End Namespace
