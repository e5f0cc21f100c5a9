''' <summary>
''' Plain record of one attribute row for a code. DoBuildSubCodeTable fills only Code, Column,
''' Attribute and Dictionary, the last holding the already-translated column type.
''' </summary>
Public Class TORRAVIO_CodeAttributes
    Public Code As String
    Public [Column] As Long
    Public [Attribute] As String
    Public [Dictionary] As String
    Public Entity As String
    Public Display As Long
    Public Suffix As String
    Public Length As Long
    Public DecimalPlaces As Short
    Public MinimumValue As Integer
    Public MaximumValue As Integer
    Public DefaultValue As String
    Public Required As Boolean
    Public Format As String
    Public AutoGen As Boolean
    Public AutoUpdate As Boolean
    Public ProjID As Long
End Class
