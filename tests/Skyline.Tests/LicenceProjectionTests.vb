Imports System.Reflection

' The sign-in gate (LoginForm over the licence stand-in) and the project's projection (glbUtils.calc_LL/calc_XY).
Public Class LicenceProjectionTests

    Private Shared ReadOnly SkylineAsm As Assembly = GetType(Skyline.LoginForm).Assembly
    Private Const AlabamaEastUsFt As String = "+proj=tmerc +lat_0=30 +lon_0=-87.5 +k=0.999960 +x_0=200000 +y_0=0 +ellps=GRS80 +datum=NAD83 +units=us-ft +no_defs"

    ' Skyline_Globals is a Friend module, so the test reads and writes its fields by reflection.
    Private Shared Property Globals(name As String) As Object
        Get
            Return SkylineAsm.GetType("Skyline.Skyline_Globals", True).GetField(name).GetValue(Nothing)
        End Get
        Set(value As Object)
            SkylineAsm.GetType("Skyline.Skyline_Globals", True).GetField(name).SetValue(Nothing, value)
        End Set
    End Property

    ' Closes each message box shown while it runs (Mono's MessageBoxForm) and records the text of those captioned "Log In".
    Private NotInheritable Class MessageBoxCloser
        Implements IDisposable
        Public ReadOnly Messages As New List(Of String)
        Private ReadOnly _timer As New Timer With {.Interval = 100}
        Public Sub New()
            AddHandler _timer.Tick, AddressOf Tick
            _timer.Start()
        End Sub
        Private Sub Tick(sender As Object, e As EventArgs)
            For Each f In Application.OpenForms.Cast(Of Form)().Where(Function(x) x.GetType().Name.Contains("MessageBox")).ToList()
                Dim texts = f.GetType().GetFields(BindingFlags.Instance Or BindingFlags.NonPublic).
                    Where(Function(fi) fi.FieldType Is GetType(String)).Select(Function(fi) CStr(fi.GetValue(f)))
                If f.Text = "Log In" Then Messages.Add(String.Join("|", texts))
                f.Close()
            Next
        End Sub
        Public Sub Dispose() Implements IDisposable.Dispose
            _timer.Dispose()
        End Sub
    End Class

    Private Shared Function Find(f As Form, name As String) As Control
        Return f.Controls.Find(name, True).Single()
    End Function

    <Fact>
    Public Sub NewUserSignInIsRefusedAndSwitchboardStaysLocked()
        ' A new user: nothing remembered from an earlier sign-in.
        Dim settings = SkylineAsm.GetType("Skyline.My.MySettings", True).GetProperty("Default", BindingFlags.Static Or BindingFlags.Public Or BindingFlags.NonPublic).GetValue(Nothing)
        settings.Item("MyId") = ""
        settings.Item("MyPwd") = ""
        Globals("_isLicensed") = False
        ' As SkylineMain's Load does: the sign-in form with the switchboard as its MainForm.
        Dim main As New Skyline.SkylineMain()
        Dim login As New Skyline.LoginForm With {.MainForm = main}
        Using closer As New MessageBoxCloser()
            login.Show()
            Application.DoEvents()
            Dim submit = Find(login, "cmdSubmit")
            Find(login, "txtUsername").Text = "new.user@example.com"
            Assert.False(submit.Enabled)                ' Submit waits for both fields
            Find(login, "txtPassword").Text = "any-password"
            Assert.True(submit.Enabled)
            CType(submit, IButtonControl).PerformClick()
            Application.DoEvents()
            ' Offline the local check-out table is missing ("Cannot log in!"); online the user pool refuses.
            Assert.Single(closer.Messages)
            Assert.True(closer.Messages(0).Contains("Cannot log in!") OrElse closer.Messages(0).Contains("Invalid Email or Password"), closer.Messages(0))
        End Using
        Assert.False(CBool(Globals("_isLicensed")))
        Assert.Empty(Application.OpenForms.OfType(Of Skyline.ValidateLicense)())
        Assert.False(main.CboProj.Enabled)
        login.Dispose()
        main.Dispose()
    End Sub

    <Fact>
    Public Sub ProjectPointConvertsToLatLongAndBack()
        Globals("ProjectionParam") = AlabamaEastUsFt
        Dim glbU As New Skyline.glbUtils
        ' Reference values from PROJ for this state-plane zone (US survey feet, false easting 200000 m).
        Dim xy = glbU.calc_XY(-87.3, 31.2)
        Assert.Equal(718699.7669, xy.X, 3)
        Assert.Equal(436505.2753, xy.y, 3)
        Dim ll = glbU.calc_LL(xy.X, xy.y)
        Assert.Equal(-87.3, ll.Longitude, 8)
        Assert.Equal(31.2, ll.latitude, 8)
    End Sub

    <Fact>
    Public Sub ProjectWithoutProjectionGivesZeroLatLong()
        ' NewProject stores "Unknown" when no projection was chosen; the component refuses it and calc_LL answers 0, 0.
        Globals("ProjectionParam") = "Unknown"
        Dim ll = New Skyline.glbUtils().calc_LL(718699.7669, 436505.2753)
        Assert.Equal(0.0, ll.Longitude)
        Assert.Equal(0.0, ll.latitude)
    End Sub
End Class
