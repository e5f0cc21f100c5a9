''' <summary>
''' Saves the adjustment number to the Defaults table whenever it changes and lets the button close
''' the form.
''' </summary>
Public Class frmPopUpMove

    Private Sub numadj_ValueChanged(sender As Object, e As EventArgs) Handles numadj.ValueChanged
        ' Skips changes made before the window handle exists, such as initial setup, so they are
        ' not written to the database.
        If Not Me.IsHandleCreated Then Exit Sub
        ' Deletes the existing row first so the insert below replaces the stored value instead of
        ' adding another.
        Dim sSQL As String = "DELETE from {0}[Defaults] WHERE Category = '{1}' and Setting = '{2}' and Name = 'SkylinePlat'"
        clsMain.ExecuteQuery((String.Format(sSQL, platSchemaName, "Sheets", "Adjustment")), False)
        Dim dbUpdate As New clsDataBaseDefaultsUpdate
        dbUpdate.InsertDefault("Sheets", "Adjustment", CStr(numadj.Value), "SkylinePlat", Environment.UserName, "TEXT", False)
    End Sub

    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        Me.Close()
    End Sub
End Class
