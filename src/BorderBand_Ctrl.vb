''' <summary>
''' A group-box control whose caption is the band name. It shows the band's Y position and height in
''' two numeric editors and re-raises its select button's click as ButtonClicked. It also stores a
''' selection prompt and the field names linked to Y and height for callers to read.
''' </summary>
Public Class BorderBand_Ctrl

    'Raise this event when the button is clicked.
    Public Event ButtonClicked As EventHandler
    Dim _selectionPrompt As String = ""
    Dim _fieldName_Height As String
    Dim _FieldName_Y As String
    Public Enum Lbl_Location
        Right = 0
        Left = -1
    End Enum

    Public Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

    Public Property SelectionPrompt() As String
        Get
            Return _selectionPrompt
        End Get
        Set(ByVal value As String)
            _selectionPrompt = value
        End Set
    End Property

    Public Property BandName() As String
        Get
            Return GrpCtrl.Text
        End Get
        Set(ByVal Value As String)
            GrpCtrl.Text = Value
        End Set
    End Property

    Public Property Band_Y() As Double
        Get
            Return seDraw_Y.Value
        End Get
        Set(ByVal Value As Double)
            ' The value is rounded to six decimals through a formatted string before it is
            ' assigned, so 1.23456789 becomes "1.234568". The same rounding applies to
            ' Band_Height.
            seDraw_Y.Value = Format(Value, "#0.000000")
        End Set
    End Property

    Public Property Band_Height() As Double
        Get
            Return seDraw_H.Value
        End Get
        Set(ByVal Value As Double)
            seDraw_H.Value = Format(Value, "#0.000000")
        End Set
    End Property

    Public Property Band_FieldName_Height() As String
        Get
            Return _fieldName_Height
        End Get
        Set(ByVal Value As String)
            _fieldName_Height = Value
        End Set
    End Property

    Public Property Band_FieldName_Y() As String
        Get
            Return _FieldName_Y
        End Get
        Set(ByVal Value As String)
            _FieldName_Y = Value
        End Set
    End Property

    Private Sub TORRAVIO_BorderBandCtrlX_Resize(sender As Object, e As EventArgs) Handles Me.Resize

    End Sub

    ''' <summary>
    ''' The sender passed on is this control, not the inner button.
    ''' </summary>
    Private Sub cmdSelect_Click(sender As Object, e As EventArgs) Handles cmdSelect.Click
        RaiseEvent ButtonClicked(Me, e) ' Raise the event with the appropriate arguments.
    End Sub
End Class
