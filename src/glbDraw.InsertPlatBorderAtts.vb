' Writes values from key/value pairs into the matching attributes of an AutoCAD block reference,
' then redraws the block.
Partial Public Class glbDraw

    Public Function InsertPlatBorderAtts(ByVal blk As Autodesk.AutoCAD.Interop.Common.AcadBlockReference, ByVal listAtt As List(Of KeyValuePair(Of String, String))) As Object



        Dim att() As Object

        att = blk.GetAttributes

         On Error GoTo 0

        For Each prop In listAtt
            For i = LBound(att) To UBound(att)
                ' Only the part of the key before its first "+" is compared with the tag, and keys
                ' without "+" are skipped. For example, "TITLE+2" sets only the first attribute
                ' tagged "TITLE".
                If prop.Key.IndexOf("+") >= 0 AndAlso prop.Key.Substring(0, prop.Key.IndexOf("+")) = att(i).TagString.ToString Then
                    att(i).TextString = prop.Value
                    Exit For
                End If
            Next
        Next

        blk.Update()
        blk = Nothing

    End Function
End Class
