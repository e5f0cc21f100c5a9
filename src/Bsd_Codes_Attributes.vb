''' <summary>
''' Pairs one Bsd_Codes value with an array of BSD_CodeAttributes.
''' </summary>
Public Class Bsd_Codes_Attributes
    Public Code As Bsd_Codes
    Public Attributes() As BSD_CodeAttributes

End Class
