' Removes the characters Windows forbids in file names from a textbox and appends rows to an
' ErrorLog table through ADODB. Write_Error_Log relies on the shared members FullName, globalDbs,
' DwgDB and ProjectID, and opens the connection only if it is closed.
Imports ADODB

''' <summary>
''' Partial class glbUtils
''' </summary>
Partial Public Class glbUtils
    ''' <summary>
    ''' Remove special characters for textbox
    ''' </summary>
    ''' <param name="Tb">TextBox</param>
    ''' <returns>0</returns>
    Public Function RemoveSpecialCharacters(ByRef Tb As System.Windows.Forms.TextBox) As Integer
        ' The return value carries no information, since the function always returns 0.
        RemoveSpecialCharacters = Nothing
        Dim a As Collection
        Dim i As Short
        a = New Collection
        a.Add(Chr(34))
        a.Add("/")
        a.Add("\")
        a.Add("*")
        a.Add("?")
        a.Add("<")
        a.Add(">")
        a.Add("|")
        a.Add(":")
        Dim s As String = Tb.Text
        ' Collection indexes start at 1, and Replace with count -1 removes every occurrence of
        ' each character.
        For i = 1 To a.Count
            s = Replace(s, a.Item(i), "", 1, -1, CompareMethod.Text)
        Next
        Tb.Text = s
        Return 0
    End Function


    ''' <summary>
    ''' Write error log
    ''' </summary>
    ''' <param name="ErrorDesc">Error description</param>
    ''' <param name="X">X coordinate</param>
    ''' <param name="Y">Y coordinate</param>
    ''' <returns>1</returns>
    Public Function Write_Error_Log(ByRef ErrorDesc As String, ByRef X As Double, ByRef Y As Double) As Integer
        Dim rst As New ADODB.Recordset
        Dim sql As String
        Dim ThisDwgName As String
        ' Any failure, such as a missing table or field, is skipped silently, and the function
        ' still returns 1.
        On Error Resume Next
        If FullName <> "" Then
            ThisDwgName = FullName
        Else
            ThisDwgName = "Unnamed"
        End If
        sql = "select * from [ErrorLog]"
        If globalDbs.State = ADODB.ObjectStateEnum.adStateClosed Then globalDbs.Open(DwgDB)
        ' Cursor type 1 (keyset) and lock type 3 (optimistic) make the recordset updatable for
        ' AddNew.
        rst.Open(sql, globalDbs, 1, 3)
        With rst
            .AddNew()
            ' Longer messages are cut, so a 300-character description keeps its first 254
            ' characters.
            .Fields.Item("Error").Value = Left(ErrorDesc, 254)
            .Fields.Item("X").Value = X
            .Fields.Item("Y").Value = Y
            .Fields.Item("CadFile").Value = ThisDwgName
            .Fields.Item("CreatedBy").Value = Environ("Username")
            ' The date is stored as text in the current locale's general date format.
            .Fields.Item("Date_Created").Value = FormatDateTime(Now, DateFormat.GeneralDate)
            .Fields.Item("Projid").Value = ProjectID
            .Update()
        End With
        rst.Close()
        Write_Error_Log = 1
    End Function
End Class
