''' <summary>
''' Decodes a per-user setting with INorOUT into an expiry date and a computer name separated by
''' "|". The shared AutoCadExtensions flag is set True only if the date is later than now and the
''' name matches this computer, or is ALL or ANY. An empty or malformed value exits without changing
''' the flag.
''' </summary>
Module Extentions
    Public Function ValidateExtention(Optional ByRef ShowWarning As Boolean = False) As Boolean

        Dim lcount As Long = 0
        Dim sdate As String = ""

        sdate = GetSetting("AlignmentDB", "ExtentionsXref", "Date", "")

        On Error Resume Next
        lcount = Len(sdate)

        If lcount = 0 Then Exit Function

        If (Err.Number <> 0) Then Exit Function

        sdate = INorOUT(sdate)

        Dim strarr() As String

        strarr = Split(sdate, "|", , CompareMethod.Text)

        If UBound(strarr) < 1 Then
            ' The warning is shown only when the caller asks for it.
            If ShowWarning = True Then MsgBox("Nice Try!" & vbLf & "Please Contact Example Software for proper licensing! 555-0100", vbCritical, "Wrong!")
            Exit Function
        End If

        If (Err.Number <> 0) Then Exit Function

        If Not IsDate(strarr(0)) Then Exit Function

        If (Err.Number <> 0) Then Exit Function

        If UCase(strarr(1)) = "ALL" Or UCase(strarr(1)) = "ANY" Then strarr(1) = UCase(Environ("computername"))

        If CDate(strarr(0)) > Now() And UCase(strarr(1)) = UCase(Environ("computername")) Then
            AutoCadExtensions = True
        Else
            AutoCadExtensions = False
        End If

    End Function
End Module
