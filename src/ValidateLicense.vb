' The form asks the license service which application editions the user may run, shows them as
' checkboxes, lets the user pick an edition and a checkout mode, and submits the checkout. On
' load, ValidateLicense_Load calls licenseManagement.ValidateLicense, stores the
' semicolon-separated reply in Skyline_Globals and lstappType, and enables edition boxes through
' EnableAppType. Checking an edition runs cbAppType_CheckedChanged, which sets licenseType and
' appName and calls EnableLicenseType to arrange the Permanent, Regular and Borrow boxes and
' enable cmdSubmit. cmdSubmit_Click sends the choice to UpdateLicenseManagement, parses the
' comma-separated reply and, when licensed, closes the form and drives MainForm. The steps share
' form fields (strAppType, strExpDate, appName, borrowDays, bCheckedouFound) and Skyline_Globals,
' so load must come before edition selection, and selection before submit.
Imports System.Net.NetworkInformation
Imports BSELicenseManagement
Imports System.Collections.Generic
Imports System.Diagnostics

Imports System.Security.Cryptography
Imports DevExpress.Utils

Public Class ValidateLicense
    Dim CLIENTAPP_ID As String = "YOUR_CLIENT_APP_ID"
    Dim licenseId As Long
    ''' <summary>
    ''' Stays 0 until submit maps the checked mode to 1 Permanent, 2 Regular or 3 Borrow for
    ''' UpdateLicenseManagement.
    ''' </summary>
    Dim checkoutType As Integer = 0
    ''' <summary>
    ''' Set from tbDays or, for an existing borrow, from daysLeft in EnableLicenseType, and sent
    ''' with the checkout.
    ''' </summary>
    Dim borrowDays As Integer = 0
    ''' <summary>
    ''' Expiry text from the load reply, or from the submit reply; the literal text "null" is what
    ''' the Permanent and Borrow checks treat as having no expiry.
    ''' </summary>
    Dim strExpDate As String
    Dim glbU As New glbUtils

    Public MainForm As Skyline.SkylineMain
    Public licenseManagement As New BSELicenseManagement.DatabaseFunctions
    Public licenseUtilities As New BSELicenseManagement.Utilities

    ''' <summary>
    ''' Editions licensed by the load reply; EnableLicenseType acts only when the selected appName
    ''' equals one of these names.
    ''' </summary>
    Dim lstappType As New List(Of appType)
    Dim strApp As String = "Skyline"
    ''' <summary>
    ''' Set by EnableLicenseType to the matched edition and sent as the application type on submit.
    ''' </summary>
    Dim strAppType As String
    ''' <summary>
    ''' Taken from the seventh load field; when true the user's current edition is locked to
    ''' Regular.
    ''' </summary>
    Dim bCheckedouFound As Boolean = False
    ''' <summary>
    ''' Edition name from the last edition checkbox handled, passed to EnableLicenseType and
    ''' SaveCredentials.
    ''' </summary>
    Dim appName As String

    Private Sub cmdCancel_Click(sender As Object, e As EventArgs) Handles cmdCancel.Click
        ' Answering Yes closes without touching Skyline_Globals._isLicensed; No leaves the form
        ' open.
        If MsgBox("You will not have license to proceed, are you sure?", MsgBoxStyle.YesNo, "License Validation") = MsgBoxResult.Yes Then
            Me.Close()
        Else

        End If
    End Sub

    Private Sub cmdSubmit_Click(sender As Object, e As EventArgs) Handles cmdSubmit.Click
        Try

            ' With no mode checked, checkoutType and licType keep whatever values they already
            ' had.
            If cbPermanent.Checked Then
                checkoutType = 1
                Skyline_Globals.licType = "Permanent"
            ElseIf cbRegular.Checked Then
                checkoutType = 2
                Skyline_Globals.licType = "Regular"
            ElseIf cbTemporary.Checked Then
                checkoutType = 3
                Skyline_Globals.licType = "Borrow"
            End If

            Dim computerName As String = licenseUtilities.GetComputerName()
            Dim macAddress As String = licenseUtilities.getMacAddress

            ' The reply may be wrapped in double quotes; Trim(Chr(34)) strips them at both ends
            ' before splitting on commas.
            Dim tmpLicense As String = licenseManagement.UpdateLicenseManagement(Skyline_Globals.licenseId, Skyline_Globals.companyId, Skyline_Globals.strUserId, strApp, strAppType, checkoutType, borrowDays, computerName, macAddress)
            ' Example: "true,42,99,PC-A" gives licInUse "true", licenseId "42", and field 2 "99"
            ' marks a transfer whose previous computer name is field 3.
            Dim myLicense As Array = tmpLicense.Trim(Chr(34)).ToString.Split(",")
            ' A reply with one field does nothing: no message and the form stays open.
            If myLicense.Length > 1 Then
                Dim licInUse As String = myLicense(0).ToString

                Skyline_Globals.licenseId = myLicense(1).ToString
                If IsDBNull(Skyline_Globals.licenseId) Then
                    MsgBox("Not an assigned User to run this application. Please check with your administrator.", MsgBoxStyle.Information, "Checking out License")
                    Exit Sub
                End If

                Dim msg As String
                ' On "false", field 2 holds the service's explanation, which is appended to the
                ' message below.
                If licInUse = "false" Then
                    Skyline_Globals._isLicensed = False
                    msg = myLicense(2).ToString
                ElseIf licInUse = "true" Then
                    Skyline_Globals._isLicensed = True
                    If myLicense(2).ToString = "99" Then
                        Skyline_Globals.strOldCompName = myLicense(3).ToString
                        MsgBox("You have transferred your license from '" & Skyline_Globals.strOldCompName & "' to this machine!", MsgBoxStyle.Information, "Update License Management")
                    Else
                        strExpDate = myLicense(2).ToString
                    End If
                    ' Credentials are saved locally only for Permanent and Borrow; a Regular
                    ' checkout saves nothing.
                    If checkoutType = 1 Then
                        licenseUtilities.SaveCredentials(Skyline_Globals.strUserId, Skyline_Globals.strPwd, appName, Skyline_Globals.licenseType, "Permanent", strExpDate, "SystemUserInfo")
                    ElseIf checkoutType = 3 Then
                        licenseUtilities.SaveCredentials(Skyline_Globals.strUserId, Skyline_Globals.strPwd, appName, Skyline_Globals.licenseType, "Borrow", strExpDate, "SystemUserInfo")
                    End If

                End If

                If Skyline_Globals._isLicensed Then
                    lblAvaLic.Visible = False
                    ' Execution continues after Close, so the MainForm calls still run once the
                    ' form is closed.
                    Me.Close()

                    If Not IsNothing(MainForm) Then
                        MainForm.LicenseAction()
                        MainForm.CboProj.Enabled = True
                        MainForm.LoadingUP1(0)
                    End If

                Else
                    MsgBox("No License is available at the moment! " & msg, MsgBoxStyle.Information, "License Validation")
                    lblAvaLic.Visible = True
                End If

            End If

        Catch ex As Exception
            ' Any exception from the service call or the parsing is shown as its message and the
            ' form stays open.
            MsgBox(ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Every edition and mode box starts disabled and unchecked, so only editions named in the
    ''' reply can be enabled.
    ''' </summary>
    Private Sub ValidateLicense_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Dim myType As New appType
        Dim bFoundLicense As Boolean = False
        lblAuthLic.Visible = False
        lblAvaLic.Visible = False
        cbEnterprise.Enabled = False
        cbEnterprise.Checked = False
        cbStandard.Enabled = False
        cbStandard.Checked = False
        cbIntegEnterprise.Enabled = False
        cbIntegEnterprise.Checked = False
        cbIntegStandard.Enabled = False
        cbIntegStandard.Checked = False
        cbTelecom.Enabled = False
        cbTelecom.Checked = False
        cbPermanent.Enabled = False
        cbPermanent.Checked = False
        cbRegular.Enabled = False
        cbRegular.Checked = False
        cbTemporary.Enabled = False
        cbTemporary.Checked = False
        cbReports.Enabled = False
        cbReports.Checked = False
        GrpDays.Enabled = False
        GrpDays.Visible = False
        grpExpire.Visible = False
        lblNumDays.Text = "0"
        tbDays.EditValue = 0
        Dim myLicense As Array = Nothing

        Try
            Dim tmpLicense As String
            ' Cleared so the list reflects only this reply.
            lstappType.Clear()

            tmpLicense = licenseManagement.ValidateLicense(Skyline_Globals.strUserId, Skyline_Globals.strPwd, strApp)
            ' Replies are bracketed lists split on ";"; brackets and inner quotes are removed
            ' field by field below.
            If tmpLicense.StartsWith("[") Then myLicense = tmpLicense.Trim(Chr(34)).ToString.Split(";")

            ' Two fields mean a status plus one edition name; with status "false", e.g.
            ' ["false;Standard"], the Standard box is enabled but left unchecked.
            If myLicense.Length = 2 Then
                myLicense(0) = myLicense(0).ToString.Replace("[", "")
                myLicense(0) = myLicense(0).ToString.Replace(Chr(34), "")
                If myLicense(0).ToString = "false" Then
                    myLicense(1) = myLicense(1).ToString.Replace("]", "")
                    myLicense(1) = myLicense(1).ToString.Replace(Chr(34), "")
                    EnableAppType(myLicense(1).ToString)
                    Exit Sub
                End If
            ElseIf myLicense.Length > 2 Then
                myLicense(0) = myLicense(0).ToString.Replace("[", "")
                myLicense(0) = myLicense(0).ToString.Replace(Chr(34), "")
                Skyline_Globals.licenseId = myLicense(0)
                Skyline_Globals.companyId = myLicense(1).ToString
                Skyline_Globals.licType = myLicense(2).ToString
                Skyline_Globals.appType = myLicense(3).ToString
                strExpDate = myLicense(4).ToString
                Skyline_Globals.daysLeft = myLicense(5).ToString
                ' CBool accepts "True" or "False" text in any case; other text throws into the
                ' catch below.
                bCheckedouFound = CBool(myLicense(6))
                ' Comma-separated "Name+code" pairs, e.g. "Standard+S1,Civil+C2".
                Dim tmpName As String = myLicense(7).ToString
                Dim importType As String
                If myLicense.Length >= 9 Then
                    myLicense(8) = myLicense(8).ToString.Replace("]", "")
                    myLicense(8) = myLicense(8).ToString.Replace(Chr(34), "")
                    importType = myLicense(8).ToString
                Else

                End If

                ' Several codes: each code enables, unchecked, the box of the first pair with that
                ' code and adds its name. Example: codes "S1,C2" with the pairs above add Standard
                ' and Civil and check neither.
                If importType.Contains(",") Then
                    Dim arrapptypeQty As Array = importType.Split(",")
                    Dim licType As String

                    Dim oneApptypeQty As Array

                    For i As Integer = 0 To arrapptypeQty.Length - 1
                        ' A fresh appType per code keeps each list entry a separate object.
                        myType = New appType
                        Dim arrNameType As Array = tmpName.Split(",")
                        For j As Integer = 0 To arrNameType.Length - 1
                            oneApptypeQty = arrNameType(j).Split("+")
                            licType = arrapptypeQty(i)
                            ' Each pair must contain "+", or indexing field 1 throws into the
                            ' catch.
                            If licType = oneApptypeQty(1).ToString Then
                                EnableAppType(oneApptypeQty(0).ToString)
                                myType.APP_TypeName = oneApptypeQty(0).ToString
                                lstappType.Add(myType)
                                bFoundLicense = True
                                Exit For
                            End If
                        Next
                    Next

                Else
                    ' One code with an existing checkout: the edition from field 3 is the only
                    ' entry, and checking its box fires cbAppType_CheckedChanged, which runs
                    ' EnableLicenseType.
                    If bCheckedouFound Then
                        myType.APP_TypeName = Skyline_Globals.appType
                        lstappType.Add(myType)
                        EnableAppType(Skyline_Globals.appType, True)
                    Else
                        ' One code without a checkout: the first pair with that code becomes the
                        ' only entry and its box is checked, firing the same handler; with no
                        ' match nothing is enabled.
                        myType = New appType
                        Dim oneApptypeQty As Array
                        Dim arrNameType As Array = tmpName.Split(",")
                        For j As Integer = 0 To arrNameType.Length - 1
                            oneApptypeQty = arrNameType(j).Split("+")
                            If importType = oneApptypeQty(1).ToString Then
                                myType.APP_TypeName = oneApptypeQty(0).ToString
                                lstappType.Add(myType)
                                EnableAppType(oneApptypeQty(0).ToString, True)
                                bFoundLicense = True
                                Exit For
                            End If
                        Next
                    End If

                End If

            End If
        Catch ex As Exception
            ' Any failure, including unparsable fields, shows this generic message and leaves the
            ' boxes as reset above.
            MsgBox("No License is available! ", MsgBoxStyle.Information, "License Validation")
        End Try
    End Sub

    ''' <summary>
    ''' When Borrow is checked, the day picker is editable only if Skyline_Globals.daysLeft is below
    ''' zero. Example: "-1" enables it and lets Regular be picked again; "5" disables both.
    ''' Non-numeric text throws and is reported only in debug builds.
    ''' </summary>
    Private Sub cbTemporary_CheckedChanged(sender As Object, e As EventArgs) Handles cbTemporary.CheckedChanged
        Try
            If cbTemporary.Checked Then
                GrpDays.BringToFront()
                If CDbl(Skyline_Globals.daysLeft) >= 0 Then
                    GrpDays.Enabled = False
                Else
                    GrpDays.Enabled = True
                End If

                GrpDays.Visible = True
                cbPermanent.Checked = False
                cbPermanent.Enabled = False
                cbRegular.Checked = False
                If CDbl(Skyline_Globals.daysLeft) >= 0 Then
                    cbRegular.Enabled = False
                Else
                    cbRegular.Enabled = True
                End If

            End If
        Catch ex As Exception
#If DEBUG Then
            MsgBox(ex.ToString)
#End If
        End Try
    End Sub

    ''' <summary>
    ''' Permanent excludes Borrow; setting tbDays to 0 runs tbDays_EditValueChanged when the value
    ''' changes, resetting borrowDays and daysLeft.
    ''' </summary>
    Private Sub cbPermanent_CheckedChanged(sender As Object, e As EventArgs) Handles cbPermanent.CheckedChanged
        Try
            If cbPermanent.Checked Then

                cbTemporary.Enabled = False
                cbTemporary.Checked = False
                cbTemporary.Enabled = False
                cbTemporary.Checked = False
                GrpDays.Enabled = False
                GrpDays.Visible = False
                tbDays.EditValue = 0
                grpExpire.Visible = False
            End If
        Catch ex As Exception
#If DEBUG Then
            MsgBox(ex.ToString)
#End If
        End Try
    End Sub

    ''' <summary>
    ''' Regular clears Permanent but keeps Borrow enabled so the user can still switch to it.
    ''' </summary>
    Private Sub cbRegular_CheckedChanged(sender As Object, e As EventArgs) Handles cbRegular.CheckedChanged
        Try
            If cbRegular.Checked Then

                cbPermanent.Enabled = False
                cbPermanent.Checked = False
                cbTemporary.Enabled = True
                cbTemporary.Checked = False
                GrpDays.Enabled = False
                GrpDays.Visible = False
                tbDays.EditValue = 0
                grpExpire.Visible = False
            End If
        Catch ex As Exception
#If DEBUG Then
            MsgBox(ex.ToString)
#End If
        End Try
    End Sub

    ''' <summary>
    ''' Writes both borrowDays and Skyline_Globals.daysLeft, so picking 7 makes daysLeft "7" and a
    ''' later Borrow toggle finds it non-negative and locks the picker.
    ''' </summary>
    Private Sub tbDays_EditValueChanged(sender As Object, e As EventArgs) Handles tbDays.EditValueChanged
        Try
            borrowDays = CInt(tbDays.EditValue)
            Skyline_Globals.daysLeft = CStr(tbDays.EditValue)
        Catch ex As Exception
#If DEBUG Then
            MsgBox(ex.ToString)
#End If
        End Try
    End Sub


    ''' <summary>
    ''' One handler for all edition boxes; the branch is chosen by the sender's Text alone, so it
    ''' runs the same whether the box was checked or unchecked, including unchecks made by the other
    ''' branches.
    ''' </summary>
    Private Sub cbAppType_CheckedChanged(sender As Object, e As EventArgs) Handles cbEnterprise.CheckedChanged,
        cbStandard.CheckedChanged, cbIntegEnterprise.CheckedChanged, cbIntegStandard.CheckedChanged, cbTelecom.CheckedChanged, cbReports.CheckedChanged
        ' Only the Reports branch can set this back to true.
        Skyline_Globals.licenseReports = False
        If sender.text = cbEnterprise.Text Then
            Skyline_Globals.licenseType = Skyline_Globals.licenseTypes.ENTERPRISE   '1
            appName = cbEnterprise.Text
            cbStandard.Checked = False
            cbIntegEnterprise.Checked = False
            cbIntegStandard.Checked = False
            cbTelecom.Checked = False
        ElseIf sender.text = cbStandard.Text Then
            Skyline_Globals.licenseType = Skyline_Globals.licenseTypes.STANDARD   '0
            appName = cbStandard.Text
            cbEnterprise.Checked = False
            cbIntegEnterprise.Checked = False
            cbIntegStandard.Checked = False
            cbTelecom.Checked = False
        ElseIf sender.text = cbIntegEnterprise.Text Then
            Skyline_Globals.licenseType = Skyline_Globals.licenseTypes.INTEGRITY_ENTERPRISE   '3
            appName = cbIntegEnterprise.Text
            cbEnterprise.Checked = False
            cbStandard.Checked = False
            cbIntegStandard.Checked = False
            cbTelecom.Checked = False
        ElseIf sender.text = "Integrity" Then
            Skyline_Globals.licenseType = Skyline_Globals.licenseTypes.INTEGRITY  '2
            appName = "Integrity Standard"
            cbEnterprise.Checked = False
            cbStandard.Checked = False
            cbIntegEnterprise.Checked = False
            cbTelecom.Checked = False
        ElseIf sender.text = "Civil P && P" Then
            Skyline_Globals.licenseType = Skyline_Globals.licenseTypes.TELECOM '4
            appName = "Civil"
            cbEnterprise.Checked = False
            cbStandard.Checked = False
            cbIntegEnterprise.Checked = False
            cbIntegStandard.Checked = False
        ElseIf sender.text = "Reports Extension" Then
            Skyline_Globals.licenseReports = cbReports.Checked
            If Skyline_Globals.licenseType = Skyline_Globals.licenseTypes.ENTERPRISE Then
                cbStandard.Checked = False
                cbIntegEnterprise.Checked = False
                cbIntegStandard.Checked = False
                cbTelecom.Checked = False
            ElseIf Skyline_Globals.licenseType = Skyline_Globals.licenseTypes.STANDARD Then
                cbEnterprise.Checked = False
                cbIntegEnterprise.Checked = False
                cbIntegStandard.Checked = False
                cbTelecom.Checked = False
            ElseIf Skyline_Globals.licenseType = Skyline_Globals.licenseTypes.INTEGRITY_ENTERPRISE Then
                cbEnterprise.Checked = False
                cbStandard.Checked = False
                cbIntegStandard.Checked = False
                cbTelecom.Checked = False
            ElseIf Skyline_Globals.licenseType = Skyline_Globals.licenseTypes.INTEGRITY Then
                cbEnterprise.Checked = False
                cbStandard.Checked = False
                cbIntegEnterprise.Checked = False
                cbTelecom.Checked = False
            ElseIf Skyline_Globals.licenseType = Skyline_Globals.licenseTypes.TELECOM Then
                cbEnterprise.Checked = False
                cbStandard.Checked = False
                cbIntegEnterprise.Checked = False
                cbIntegStandard.Checked = False
            End If
        End If

        ' Runs after every branch, including when no caption matched, using the current appName.
        EnableLicenseType(lstappType, strExpDate, Skyline_Globals.daysLeft, appName)
    End Sub

    ''' <summary>
    ''' Maps an edition name to its checkbox; with bOneType the box is also checked, which fires
    ''' cbAppType_CheckedChanged. Reports is only ever enabled, and an unknown name shows
    ''' lblAuthLic.
    ''' </summary>
    Private Sub EnableAppType(AppType As String, Optional bOneType As Boolean = False)
        Try
            Select Case AppType
                Case "Enterprise"
                    cbEnterprise.Enabled = True
                    If bOneType Then cbEnterprise.Checked = True

                Case "Standard"
                    cbStandard.Enabled = True
                    If bOneType Then cbStandard.Checked = True

                Case "Integrity Enterprise"
                    cbIntegEnterprise.Enabled = True
                    If bOneType Then cbIntegEnterprise.Checked = True

                Case "Integrity Standard"
                    cbIntegStandard.Enabled = True
                    If bOneType Then cbIntegStandard.Checked = True

                Case "Civil"
                    cbTelecom.Enabled = True
                    If bOneType Then cbTelecom.Checked = True

                Case "Reports Extension"
                    cbReports.Enabled = True
                Case Else
                    lblAuthLic.Visible = True
            End Select
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Uses only the first entry equal to appType; with no match bValid stays false and lblAvaLic
    ''' is shown. The loaded licType applies only to the edition equal to Skyline_Globals.appType;
    ''' any other licensed edition is offered as Regular.
    ''' </summary>
    Private Sub EnableLicenseType(lstType As List(Of appType), strBorrExpDate As String, daysLeft As String, appType As String)
        Dim licenseType As String
        Dim bValid As Boolean = False
        Dim bEnableCheckout As Boolean = False
        Try
            For i As Integer = 0 To lstType.Count - 1
                If appType = lstType(i).APP_TypeName Then
                    strAppType = appType
                    If strAppType = Skyline_Globals.appType Then
                        licenseType = Skyline_Globals.licType
                    Else
                        licenseType = "Regular"
                    End If

                    Select Case licenseType

                        Case "Permanent"
                            ' Permanent is shown only with a positive license id and expiry text
                            ' "null"; otherwise nothing changes and bValid stays false.
                            If Skyline_Globals.licenseId > 0 And strExpDate = "null" Then
                                cbPermanent.Enabled = False
                                cbPermanent.Checked = True

                                cbRegular.Enabled = False
                                cbRegular.Checked = False

                                cbTemporary.Enabled = False
                                cbTemporary.Checked = False

                                GrpDays.Enabled = False
                                GrpDays.Visible = False
                                tbDays.EditValue = 0

                                grpExpire.Visible = False
                                lblNumDays.Text = "0"
                                bValid = True
                            End If
                        Case "Regular"

                            cbPermanent.Enabled = False
                            cbPermanent.Checked = False
                            ' An existing checkout of this same edition locks the mode to Regular;
                            ' otherwise Borrow remains selectable.
                            If bCheckedouFound And strAppType = Skyline_Globals.appType Then
                                cbRegular.Enabled = False
                                cbRegular.Checked = True
                                cbTemporary.Enabled = False
                                cbTemporary.Checked = False
                            Else
                                cbRegular.Enabled = True
                                cbRegular.Checked = True
                                cbTemporary.Enabled = True
                                cbTemporary.Checked = False
                            End If

                            GrpDays.Enabled = False
                            GrpDays.Visible = False
                            tbDays.EditValue = 0

                            grpExpire.Visible = False
                            lblNumDays.Text = "0"
                            bValid = True
                        Case "Borrow"
                            ' No expiry with negative days leaves bValid false. A value of -99
                            ' closes the form unlicensed. Otherwise Borrow is locked on and the
                            ' remaining days shown, e.g. "3" sets lblNumDays to "3" and borrowDays
                            ' to 3.
                            If (strBorrExpDate = "null") And (daysLeft < 0) Then
                            Else
                                If CInt(daysLeft) = -99 Then
                                    MsgBox("Invalid Check out!", MsgBoxStyle.Information, "Validate License")
                                    Skyline_Globals._isLicensed = False
                                    Me.Close()
                                Else
                                    cbPermanent.Checked = False
                                    cbPermanent.Enabled = False

                                    cbRegular.Checked = False
                                    cbRegular.Enabled = False

                                    cbTemporary.Enabled = False
                                    cbTemporary.Checked = True

                                    GrpDays.Enabled = False
                                    GrpDays.Visible = False
                                    grpExpire.BringToFront()
                                    grpExpire.Visible = True
                                    lblNumDays.Text = Skyline_Globals.daysLeft
                                    borrowDays = CInt(Skyline_Globals.daysLeft)
                                    bValid = True
                                End If

                            End If
                        Case Else
                            bValid = False
                    End Select
                    Exit For
                End If
            Next
            ' This method only enables cmdSubmit; it never disables it.
            If bValid Then
                bEnableCheckout = True
            Else
                lblAvaLic.Visible = True
            End If
            If bEnableCheckout = True Then cmdSubmit.Enabled = True
        Catch ex As Exception

        End Try
    End Sub


    ''' <summary>
    ''' Holds one licensed edition name, compared with appName in EnableLicenseType.
    ''' </summary>
    Private Class appType
        Public Property APP_TypeName As String
    End Class

End Class
