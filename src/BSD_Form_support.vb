''' <summary>
''' Gives a form the shared icon and sets its opacity from a per-user registry flag and percentage.
''' </summary>
Public Class BSD_Form_support


    Public Shared Sub SetFormTransparentcy(ByVal frm As Object)
        System.Windows.Forms.Application.EnableVisualStyles()
        frm.icon = My.Resources.Skyline_Falcon_Form_Icon_new

        If My.Computer.Registry.GetValue("HKEY_CURRENT_USER\Software\VB and VBA Program Settings\SkyLine\Autoload\", "FormTrans", False) = True Then
            ' FormTransValue is a percentage, so 80 gives Opacity 0.8.
            frm.Opacity = My.Computer.Registry.GetValue("HKEY_CURRENT_USER\Software\VB and VBA Program Settings\SkyLine\Autoload\", "FormTransValue", 100) / 100
        Else
            frm.opacity = 100
        End If

    End Sub


End Class
