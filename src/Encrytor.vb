''' <summary>
''' Two character-by-character string transforms. Encrypt moves each character code by 100, up when
''' it is below 128 and down when it is above. INorOUT XORs each code with 7, so applying it twice
''' restores ASCII text.
''' </summary>
Module Encrytor

    Public Function Encrypt(ByVal toEncrypt As String) As String
        Dim i As Integer
        Dim shift As String = Nothing
        i = 0
        For i = 1 To toEncrypt.Length
            If Convert.ToInt32(toEncrypt.Chars(i - 1)) < 128 Then
                ' For example, "A" (65) becomes the character with code 165.
                shift = Convert.ToString(Convert.ToInt32(toEncrypt.Chars(i - 1)) + 100)
            ElseIf Convert.ToInt32(toEncrypt.Chars(i - 1)) > 128 Then
                shift = Convert.ToString(Convert.ToInt32(toEncrypt.Chars(i - 1)) - 100)
            End If

            toEncrypt = toEncrypt.Remove(i - 1, 1).Insert(i - 1, ChrW(CInt(shift)))
        Next
        Return toEncrypt
    End Function

    Function INorOUT(txt As String) As String

        Dim i As Integer
        Dim newtxt As String
        newtxt = Space(Len(txt))
        For i = 1 To Len(txt)
            Mid(newtxt, i, 1) = Chr(Asc(Mid(txt, i, 1)) Xor 7)
        Next
        INorOUT = newtxt

    End Function

End Module
