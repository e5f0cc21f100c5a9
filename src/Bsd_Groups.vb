''' <summary>
''' Wraps a public List(Of BSD_Group) field, which stays Nothing until assigned.
''' </summary>
Public Class Bsd_Groups
    Public Groups As List(Of BSD_Group)
End Class
