' When the form closes, shuts the shared database connection if it is open, then refreshes the
' main form's feature table.
Imports ADODB
Imports DevExpress.Utils.VisualEffects
Imports System.Net.NetworkInformation
Imports DevExpress.XtraEditors
Imports System.Net.WebRequestMethods

Partial Public Class AddPointFeature
    Inherits DevExpress.XtraEditors.XtraForm

    Private Sub AddPointFeature_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed

        Try

            ' 1 is ADODB's open state, so only an open connection is closed.
            If globalDbs.State = 1 Then
                globalDbs.Close()
            End If

            ' Skipped if Close throws, because control jumps straight to the message box.
            Mainform.PopulateViewFeatureTable()

        Catch ex As Exception
            MsgBox(ex.Message)
        End Try

    End Sub

End Class
