''' <summary>
''' Carries the inputs for one subcode calculation as public fields; ProjectionNum starts at -1 and
''' useCodeDesc at False until a caller sets them.
''' </summary>
Public Class BSD_SubcodeCalcArgs

    Public Code As Bsd_Code
    Public Sql As String
    Public Dbs As ADODB.Connection
    Public PntNum As Short
    Public X As Short
    Public Y As Short
    Public Z As Short
    Public Desc As Short
    Public PointId As Short
    Public Ptype As BSD_DataTypes.Bsd_Scan_Type
    Public AlignEType As String
    Public ProjectionNum As Integer = -1
    Public useCodeDesc As Boolean = False

End Class
