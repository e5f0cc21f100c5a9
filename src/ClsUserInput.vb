''' <summary>
''' Carries a dialog's answer and two checkbox states; UserAns equals MsgBoxResult Yes, No, Cancel.
''' </summary>
Class ClsUserInput
    Enum UserAns
        ADB_UsrReplace = 6
        ADB_UsrAppend = 7
        ADB_UsrCancel = 2
    End Enum

    Public RetVal As MsgBoxResult
    Public CheckBoxRetVal As Boolean
    Public CheckBox2RetVal As Boolean
End Class
