' Handles sign-in for the application and chooses between an offline and an online check based on
' the result of CheckForInternetConnection. Offline, the typed credentials are validated against a
' locally loaded "SystemUserInfo" table, and an error code picks the message and sets _isLicensed.
' Online, the credentials go to Cognito through ValidateUser; on success the licence mode is saved
' as "Cloud", this form closes and a ValidateLicense form opens for MainForm. Load and FormClosing
' restore and persist the remembered user name and password in application settings, with the
' password protected by DPAPI and stored as Base64.
Imports BSELicenseManagement
Imports Amazon.Runtime
Imports System.Net
Imports BSE.BSELicensing.WS
Imports DevExpress.XtraEditors
Imports DevExpress.XtraEditors.Controls
Imports Amazon.CognitoIdentityProvider.Model
Imports System.Security.Cryptography

Public Class LoginForm
    Dim glbU As New glbUtils
    ''' <summary>
    ''' Declared without a type, but cast to Skyline.SkylineMain on a successful online login, so
    ''' the caller must assign a SkylineMain instance before then.
    ''' </summary>
    Public MainForm
    ''' <summary>
    ''' Handed to CheckTempLoginValidation and read afterwards: 1 means invalid check out, 2 means
    ''' expired borrow licence and 3 means failed login.
    ''' </summary>
    Dim errorCode As Integer = 0
    Dim CLIENTAPP_ID As String = "YOUR_COGNITO_APP_CLIENT_ID"
    Public licenseManagement As New BSELicenseManagement.DatabaseFunctions
    Public licenseUtilities As New BSELicenseManagement.Utilities


    ''' <summary>
    ''' Also handles the form's Enter event, so the whole check can run when the form gains focus.
    ''' The offline and online branches each test the connection again rather than sharing one
    ''' result.
    ''' </summary>
    Private Sub cmdSubmit_Click(sender As Object, e As EventArgs) Handles cmdSubmit.Click, MyBase.Enter
        Dim success As Boolean = False
        Dim blnSuccess As Boolean = False
        Try

            ' Offline path, which uses locally stored login data only.
            If licenseUtilities.CheckForInternetConnection = False Then
                dtTempLogin = licenseUtilities.LoadDataTable("SystemUserInfo")

                If IsNothing(dtTempLogin) = False Then
                    blnSuccess = licenseUtilities.CheckTempLoginValidation(dtTempLogin, errorCode, txtUsername.Text.Trim(), txtPassword.Text.Trim(), licenseType, licType)
                    If blnSuccess = False Then
                        ' Codes 1 and 2 close the form, while code 3 keeps it open so the user can
                        ' retry.
                        If errorCode = 1 Then
                            _isLicensed = False
                            MsgBox("Invalid Check out!", MsgBoxStyle.ApplicationModal, "Log In")
                            Me.Close()
                        ElseIf errorCode = 2 Then
                            _isLicensed = False
                            MsgBox("Borrow License has expired!", MsgBoxStyle.ApplicationModal, "Log In")
                            Me.Close()
                        ElseIf errorCode = 3 Then
                            _isLicensed = False
                            MsgBox("Log in Failed!", MsgBoxStyle.ApplicationModal, "Log In")
                        End If
                    Else
                        _isLicensed = True
                        MsgBox("Log in successfully!", MsgBoxStyle.ApplicationModal, "Log In")
                        Me.Close()
                    End If
                Else
                    _isLicensed = False
                    MsgBox("Cannot log in!", MsgBoxStyle.ApplicationModal, "Log In")
                    Me.Close()
                End If
            End If

            ' Stored before the online branch, so these values are set even when the offline check
            ' has already closed the form.
            strUserId = txtUsername.Text.Trim()
            strPwd = txtPassword.Text.Trim()

            If licenseUtilities.CheckForInternetConnection = True Then
                'Cognito Standard User Validation - from AWS
                Dim initiateAuthResponse As InitiateAuthResponse = licenseManagement.ValidateUser(txtUsername.Text.Trim(), txtPassword.Text.Trim(), CLIENTAPP_ID)

                ' Only HTTP 200 counts as success. An authentication error raised as an exception
                ' lands in the Catch block instead.
                If initiateAuthResponse.HttpStatusCode = HttpStatusCode.OK Then
                    success = True
                End If

                If success Then
                    With My.Settings
                        .licenseMode = "Cloud"
                        .Save()
                    End With
                    ' The form is closed before the new form is shown, and the new form receives
                    ' MainForm.
                    Dim checkLicense As New ValidateLicense
                    Me.Close()
                    checkLicense.MainForm = CType(MainForm, Skyline.SkylineMain)
                    checkLicense.StartPosition = FormStartPosition.CenterParent
                    checkLicense.Show()
                Else
                    MsgBox("Invalid Email or Password. Please check your credentials!", MsgBoxStyle.ApplicationModal, "Log In")
                End If
            End If
        Catch ex As Exception
            ' When online, any exception is reported as bad credentials. When offline, exceptions
            ' are swallowed without a message.
            If licenseUtilities.CheckForInternetConnection = True Then

                MsgBox("Invalid Email or Password. Please check your credentials!", MsgBoxStyle.ApplicationModal, "Log In")
            End If
        End Try
    End Sub

    Private Sub txtLogin_EditValueChanged(sender As Object, e As EventArgs) Handles txtUsername.EditValueChanged, txtPassword.EditValueChanged
        ' The button is only ever enabled here, so clearing a box afterwards leaves it enabled.
        If txtUsername.Text <> "" And txtPassword.Text <> "" Then
            cmdSubmit.Enabled = True
        End If
    End Sub

    Private Sub LoginForm_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Try
            ' An empty setting means no user name was remembered.
            If My.Settings.MyId Is "" Then
            Else
                Me.txtUsername.Text = CStr(My.Settings.MyId)
                Me.chkRemember.Checked = True
            End If
            If My.Settings.MyPwd Is "" Then
            Else
                ' If the stored text cannot be decoded or decrypted, UnprotectPassword returns it
                ' as is.
                Me.txtPassword.Text = UnprotectPassword(CStr(My.Settings.MyPwd))
                Me.chkRememberPwd.Checked = True
            End If
        Catch ex As Exception
        End Try
    End Sub

    Private Sub chkShowPwd_CheckedChanged(sender As Object, e As EventArgs) Handles chkShowPwd.CheckedChanged
        Try
            If chkShowPwd.Checked = True Then
                txtPassword.Properties.UseSystemPasswordChar = False
            Else
                txtPassword.Properties.UseSystemPasswordChar = True
            End If
        Catch ex As Exception
            'Log the error details if needed

        End Try
    End Sub

    Private Sub LoginForm_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        ' Runs on every close, including the closes triggered by cmdSubmit, so the remember
        ' choices persist whatever the login result.
        Try 'save info only if checkbox is checked

            If chkRemember.Checked = True Then
                My.Settings.MyId = CStr(Me.txtUsername.Text)
            Else
                My.Settings.MyId = ""
            End If

            If chkRememberPwd.Checked = True Then
                My.Settings.MyPwd = ProtectPassword(CStr(Me.txtPassword.Text))
            Else
                ' Unchecking the box clears any previously stored password.
                My.Settings.MyPwd = ""
            End If

            My.Settings.Save()
        Catch ex As Exception
            'Log the error details if needed

        End Try
    End Sub

    Private Sub LoginForm_Enter(sender As Object, e As EventArgs) Handles Me.Enter

    End Sub

    ''' <summary>
    ''' CurrentUser scope means only the same Windows user can decrypt the bytes, and Base64 makes
    ''' them storable as a string setting. Null or empty input is returned unchanged.
    ''' </summary>
    Private Shared Function ProtectPassword(value As String) As String
        If String.IsNullOrEmpty(value) Then
            Return value
        End If
        Dim data As Byte() = System.Text.Encoding.UTF8.GetBytes(value)
        Return Convert.ToBase64String(ProtectedData.Protect(data, Nothing, DataProtectionScope.CurrentUser))
    End Function

    ''' <summary>
    ''' A value that is not Base64 raises FormatException, and one that fails to decrypt raises
    ''' CryptographicException. Both are caught and the input is returned unchanged, so a plain-text
    ''' stored value still loads.
    ''' </summary>
    Private Shared Function UnprotectPassword(value As String) As String
        If String.IsNullOrEmpty(value) Then
            Return value
        End If
        Try
            Dim data As Byte() = ProtectedData.Unprotect(Convert.FromBase64String(value), Nothing, DataProtectionScope.CurrentUser)
            Return System.Text.Encoding.UTF8.GetString(data)
        Catch ex As Exception When TypeOf ex Is FormatException OrElse TypeOf ex Is CryptographicException
            Return value
        End Try
    End Function
End Class
