Imports System.Windows.Forms

''' <summary>
''' Wraps a raw window handle as an IWin32Window, so it can be passed as the owner when showing
''' forms.
''' </summary>
Public Class ModeLessDialog
    Implements IWin32Window

    Dim hwnd As IntPtr

    Public ReadOnly Property Handle() As IntPtr Implements System.Windows.Forms.IWin32Window.Handle
        Get
            Return hwnd
        End Get
    End Property

    Public Sub New(ByVal handle As IntPtr)
        hwnd = handle
    End Sub

    Public Sub New(ByVal handle As Integer)
        hwnd = handle
    End Sub

End Class
