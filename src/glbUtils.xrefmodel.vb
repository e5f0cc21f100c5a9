Partial Public Class glbUtils
    'autocad utility functions

    Public Sub xrefmodel(ByRef files As Collection, ByRef masterfile As String, ByRef BindXref As Boolean, ByRef ThisDrawing As Autodesk.AutoCAD.Interop.AcadDocument)
        Dim i As Short
#Disable Warning BC42016 ' Conversion from 'Integer' to 'Short' may lose precision.
        ' Collection indexes are 1-based, so this loop runs from 1 through Count.
        For i = 1 To files.Count
#Enable Warning BC42016 ' Conversion from 'Integer' to 'Short' may lose precision.
            Dim MF As Autodesk.AutoCAD.Interop.AcadDocument = ThisDrawing.Application.Documents.Open(CStr(files(i)))
            MF.Save()
            ' False closes without saving again, because the drawing was already saved just above.
            MF.Close(False)
        Next
    End Sub
End Class
