''' <summary>
''' A composite control that lays out a label, an attribute name field and a select button in a row
''' anchored to its right edge, and re-raises the button's click as ButtonClicked with the control
''' as sender. Text reads and writes the name field directly. SelectionPrompt and Att_FieldName are
''' only stored here for callers to read. ResizeControl sets the row's positions, so the layout
''' stays right-aligned after a resize, a label text change or a new name width.
''' </summary>
Public Class BorderAtts_Ctrl

    'Raise this event when the button is clicked.
    Public Event ButtonClicked As EventHandler
    Dim _selectionPrompt As String = ""
    Dim _FieldName_Att As String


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

    Public Overrides Property Text() As String
        Get
            Return AttributeName.Text
        End Get
        Set(ByVal Value As String)
            AttributeName.Text = Value
        End Set
    End Property
    Public Property AttLabel() As String
        Get
            Return LABEL.Text
        End Get
        Set(ByVal Value As String)
            LABEL.Text = Value
        End Set
    End Property
    Public Property Att_FieldName() As String
        Get
            Return _FieldName_Att
        End Get
        Set(ByVal Value As String)
            _FieldName_Att = Value
        End Set
    End Property

    Public Property ButtonText() As String
        Get
            Return CmdSelectAtt.Text
        End Get
        Set(ByVal Value As String)
            CmdSelectAtt.Text = Value
        End Set
    End Property

    Public Property ButtonFont() As Font
        Get
            Return CmdSelectAtt.Font
        End Get
        Set(ByVal value As Font)
            CmdSelectAtt.Font() = value
        End Set
    End Property

    ''' <summary>
    ''' The setter places the button and name field, but its closing ResizeControl call recomputes
    ''' all three left positions from the right edge, so that is the layout that remains.
    ''' </summary>
    Public Property AttributeNameWidth() As Double
        Get
            Return AttributeName.Width
        End Get
        Set(ByVal Value As Double)
            AttributeName.Width = Value
            CmdSelectAtt.Left = AttributeName.Left + AttributeName.Width
            AttributeName.Left = LABEL.Left + LABEL.Width + 2
            ResizeControl()
        End Set
    End Property

    ''' <summary>
    ''' Each control sits 2 pixels left of the one after it, working leftward from the right edge.
    ''' For example, with a control width of 300, a button width of 30, a name width of 150 and a
    ''' label width of 60, the lefts are 270, 118 and 56.
    ''' </summary>
    Private Sub ResizeControl()
        Try
            CmdSelectAtt.Left = Me.Width - CmdSelectAtt.Width
            AttributeName.Left = CmdSelectAtt.Left - 2 - AttributeName.Width
            LABEL.Left = AttributeName.Left - 2 - LABEL.Width
        Catch ex As Exception
            ' A layout failure is shown to the user in a message box and is not rethrown to the
            ' caller.
            MsgBox(ex.Message)
        End Try

    End Sub

    Private Sub Torravio_BorderAttsCtrlX_Resize(sender As Object, e As EventArgs) Handles Me.Resize
        ResizeControl()
    End Sub

    Private Sub CmdSelectAtt_Click(sender As Object, e As EventArgs) Handles CmdSelectAtt.Click
        RaiseEvent ButtonClicked(Me, e) ' Raise the event with the appropriate arguments.
    End Sub

    Private Sub LABEL_TextChanged(sender As Object, e As EventArgs) Handles LABEL.TextChanged
        ResizeControl()
    End Sub
End Class
