''' <summary>
''' A user control that shows a title through GcrpCtrl and X, Y and height numbers through SeTableX,
''' SeTableY and SeTableH, and stores a table name, three field names and a selection prompt as
''' plain strings. Clicking cmdSelect raises ButtonClicked, and the host handles the selection
''' itself.
''' </summary>
Public Class BorderTable_Ctrl

    ''' <summary>
    ''' Handlers receive this control as sender, not the button, along with the click's own
    ''' EventArgs.
    ''' </summary>
    Public Event ButtonClicked As EventHandler

    ''' <summary>
    ''' Starts as an empty string, while the other string fields stay Nothing until they are set.
    ''' </summary>
    Private _selectionPrompt As String = ""
    Private _TableName As String

    Private _FieldName_Y As String
    Private _FieldName_X As String
    Private _FieldName_H As String

    Public Property SelectionPrompt As String
        Get
            Return _selectionPrompt
        End Get
        Set(value As String)
            _selectionPrompt = value
        End Set
    End Property

    Public Property Title As String
        Get
            Return GcrpCtrl.Text
        End Get
        Set(value As String)
            GcrpCtrl.Text = value
        End Set
    End Property

    Public Property Table_X As Double
        Get
            Return Convert.ToDouble(SeTableX.Value)
        End Get
        Set(value As Double)
            ' Format rounds to six decimals and yields a string before assignment, so 1.23456789
            ' is stored as "1.234568" and Table_X later reads back 1.234568.
            SeTableX.Value = Format(value, "#0.000000")
        End Set
    End Property
    Public Property Table_Y As Double
        Get
            Return Convert.ToDouble(SeTableY.Value)
        End Get
        Set(value As Double)
            SeTableY.Value = Format(value, "#0.000000")
        End Set
    End Property
    Public Property Table_Height As Double
        Get
            Return Convert.ToDouble(SeTableH.Value)
        End Get
        Set(value As Double)
            SeTableH.Value = Format(value, "#0.000000")
        End Set
    End Property

    Public Property Table_FieldName_Y As String
        Get
            Return _FieldName_Y
        End Get
        Set(value As String)
            _FieldName_Y = value
        End Set
    End Property

    Public Property Table_FieldName_X As String
        Get
            Return _FieldName_X
        End Get
        Set(value As String)
            _FieldName_X = value
        End Set
    End Property

    Public Property Table_FieldName_H As String
        Get
            Return _FieldName_H
        End Get
        Set(value As String)
            _FieldName_H = value
        End Set
    End Property

    Public Property TableName As String
        Get
            Return _TableName
        End Get
        Set(value As String)
            _TableName = value
        End Set
    End Property

    Private Sub cmdSelect_Click(sender As Object, e As EventArgs) Handles cmdSelect.Click
        RaiseEvent ButtonClicked(Me, e)
    End Sub
End Class
