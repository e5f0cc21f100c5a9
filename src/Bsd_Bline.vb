' Plain data holders with no behavior: BSD_Symbol carries the fields of one symbol record, and
' BSD_TextStyle carries one text style, whose settings are kept as strings apart from Wrap,
' Oblique and the AutoCAD text style id.
Imports AcadDB = Autodesk.AutoCAD.DatabaseServices
Public Class BSD_Symbol
    Public Property SYMID As Integer
    Public Property SYM_Name As String
    Public Property Sym_Desc As String
    Public Property SYM_Type As String
    Public Property SYM_Layer As String
    Public Property Sym_Path As String
    Public Property Sym_Color As Integer
    Public Property Sym_Text As String
    Public Property Sym_TextLay As String
    Public Property Sym_Len As Double
    Public Property Sym_Blob As String
    Public Property SYM_Library As String
    Public Property Sym_TSYMID As Integer
    Public Property Projid As Integer
End Class
Public Class BSD_TextStyle
    ''' <summary>
    ''' String settings start as empty strings rather than Nothing, so callers can concatenate or
    ''' compare them without null checks.
    ''' </summary>
    Public Property [Name] As String = ""
    Public Property Layer As String = ""
    Public Property Color As String = ""
    Public Property Width As String = ""
    Public Property Angle As String = ""
    Public Property Height As String = ""
    Public Property Font As String = ""
    Public Property Just As String = ""
    Public Property Offset As String = ""
    Public Property Chars As String = ""
    Public Property Style As String = ""
    Public Property Wrap As Boolean = False
    Public Property Oblique As Double = 0
    ''' <summary>
    ''' Starts as a default ObjectId, which is ObjectId.Null, until a style in the drawing is
    ''' assigned.
    ''' </summary>
    Public Property AcadTextStyleID As AcadDB.ObjectId = New AcadDB.ObjectId()

End Class
