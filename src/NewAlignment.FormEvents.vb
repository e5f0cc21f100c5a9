' Manages the new-alignment form's state: it enables the select button only when the description,
' name, start station and material are filled in and the active drawing has been saved under a
' file name. The saved-name check runs again when the form regains focus after losing it. On
' close, a positive new alignment ID is passed to the main form for processing, and the main form
' is shown again.
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Interop
Imports Autodesk.AutoCAD.Runtime
Imports System.Drawing.Drawing2D
Imports DevExpress.XtraEditors
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Colors
Imports acadApp = Autodesk.AutoCAD.ApplicationServices.Core.Application

Partial Public Class NewAlignment
    Inherits DevExpress.XtraEditors.XtraForm

  Private Sub CheckEnableSelect()

    ' `NamedFile` comes from `FileNamedSaved`, so the button stays disabled until a saved drawing
    ' has been detected.
    If tbDesc.Text <> "" And tbName.Text <> "" And Tbbstation1.Text <> "" And LUMatdesc.Text <> "" And NamedFile Then
      CmdSelect.Enabled = True

      ' Copies the start station into the second station box only when it parses as a number
      ' greater than zero and the horizontal option is selected.
      If IsNumeric(Tbbstation1.Text) AndAlso CDbl(Tbbstation1.Text) > 0 Then
        If obHorizontal.Checked = True Then
          Tbbsstation1.Text = Tbbstation1.Text
        End If

      End If
      ' A name of exactly 50 characters disables selection and shows a critical error.
      If tbName.Text.Length = 50 Then
        DxErrorProvider1.SetError(tbName, "You have reached maximum length (50 characters) for Centerline name!")
        DxErrorProvider1.SetErrorType(tbName, DevExpress.XtraEditors.DXErrorProvider.ErrorType.Critical)
        tbName.ErrorText = "You have reached maximum length (50 characters) for Centerline name!"
        tbName.ErrorIconAlignment = Windows.Forms.ErrorIconAlignment.BottomLeft
        tbName.DeselectAll()
        CmdSelect.Enabled = False
      Else
        ' This clears every error on the provider, not just the one on the name box.
        DxErrorProvider1.ClearErrors()
      End If
    Else
      CmdSelect.Enabled = False
    End If
  End Sub
  Private Sub NewAlignmentForm_Deactivate(sender As Object, e As EventArgs)
    HasLostFocus = True
  End Sub

  Private Sub NewAlignmentForm_FormClosed(sender As Object, e As Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
    Try
      If Not IsNothing(MainForm) Then
        ' Processing runs only for an ID above zero; the main form is shown either way.
        If NewAlignID > 0 Then
          MainForm.ProcessAlignments(NewAlignID)
        End If

        MainForm.show()

      End If
    Catch ex As Exception
      MsgBox("The new alignment could not be processed: " & ex.Message, MsgBoxStyle.Critical, "New Alignment")
      ' The main form is shown again even when processing fails.
      If Not IsNothing(MainForm) Then MainForm.show()
    End Try
  End Sub
  Private Sub FileNamedSaved()

    Dim acadDoc As AcadDocument = CType(acadApp.DocumentManager.MdiActiveDocument.GetAcadDocument(), AcadDocument)

    Try
      FullName = acadDoc.Application.ActiveDocument.FullName
      ' An empty `FullName` means the drawing has never been saved, so it has no file name.
      If FullName <> "" Then
        NamedFile = True
      Else
        NamedFile = False


      End If
    Catch ex As Exception
      NamedFile = False
    End Try

    If NamedFile = False Then
      lblsavedfile.Visible = True


    Else
      lblsavedfile.Visible = False


    End If
  End Sub

  Private Sub NewAlignmentForm_GotFocus(sender As Object, e As EventArgs)

    ' The saved-file check runs only after the deactivate handler has set the flag.
    If HasLostFocus = True Then
      FileNamedSaved()


    End If
    HasLostFocus = False
  End Sub

  Private Sub Form1_HandleCreated(sender As Object, e As EventArgs) Handles Me.HandleCreated
    ' Only `DBNull` is excluded; `Nothing` or any other value is assigned to the lookup.
    If Not IsDBNull(DefaultMatKey) Then
      LUMatdesc.EditValue = DefaultMatKey

    End If

  End Sub

End Class
