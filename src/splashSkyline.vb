Imports DevExpress.XtraSplashScreen

Public Class splashSkyline

    Public Sub New()
        '
        ' Required for Windows Form Designer support
        '
        InitializeComponent()

    End Sub

    ' The enumeration is used to pass commands from the main thread to a splash screen.
    Public Enum SplashScreenCommand
        SomeCommandId
    End Enum

    ''' <summary>
    ''' Only the base handling runs, so no SplashScreenCommand value has any effect yet.
    ''' </summary>
    Public Overrides Sub ProcessCommand(cmd As [Enum], arg As Object)
        MyBase.ProcessCommand(cmd, arg)
    End Sub

End Class
