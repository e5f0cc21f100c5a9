' Manages the state of a form for creating a new alignment. The select command is enabled only
' when the name, description and a station field are filled and the active drawing has been saved
' under a name; a label warns when it has not. On load, the form fills in a default name and
' description from the project and today's date. A flag set on deactivation makes the saved-name
' check run again when focus returns. On close, a main form, if set, is told to process the new
' alignment ID when it is positive and is then shown.
Imports Autodesk.AutoCAD.Runtime.Exception
Imports DevExpress.Utils.Internal
Imports System.Net.Http.Json
Imports DevExpress.Utils.Json
Imports DevExpress.XtraEditors.Filtering.Templates
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.Colors
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.GraphicsInterface
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput.Editor
Imports Autodesk.AutoCAD.Interop
Imports System.Security.AccessControl

Partial Public Class NewCenterlineTelecom
   Inherits DevExpress.XtraEditors.XtraForm

   Private Sub CheckEnableSelect()

      ' And evaluates all four operands; NamedFile comes from FileNamedSaved.
      If tbDesc.Text <> "" And tbName.Text <> "" And TbBstation1.Text <> "" And NamedFile = True Then
         CmdSelect.Enabled = True
         ' Only a length of exactly 50 triggers the error, which also disables the select command
         ' again.
         If tbName.Text.Length = 50 Then
            DxErrorProvider1.SetError(tbName, "You have reached maximum length (50 characters) for Centerline name!")
            DxErrorProvider1.SetErrorType(tbName, DevExpress.XtraEditors.DXErrorProvider.ErrorType.Critical)
            tbName.ErrorText = "You have reached maximum length (50 characters) for Centerline name!"
            tbName.ErrorIconAlignment = ErrorIconAlignment.BottomLeft
            tbName.DeselectAll()
            CmdSelect.Enabled = False
         Else
            ' This clears every error on the provider, not just the one on tbName.
            DxErrorProvider1.ClearErrors()
         End If
      Else
         CmdSelect.Enabled = False
      End If


   End Sub

   Private Sub NewAlignmentForm_Deactivate(sender As Object, e As EventArgs)
      HasLostFocus = True


   End Sub


   Private Sub NewAlignmentForm_FormClosed(sender As Object, e As FormClosedEventArgs) Handles Me.FormClosed
      Try

         If Not IsNothing(MainForm) Then
            ' Only a positive ID is processed, but the main form is shown either way.
            If NewAlignID > 0 Then
               MainForm.ProcessAlignments(NewAlignID)
            End If
            MainForm.show()


         End If

      Catch ex As Autodesk.AutoCAD.Runtime.Exception

      End Try
   End Sub
   Private Sub FileNamedSaved()

      Dim ThisDrawing As Autodesk.AutoCAD.Interop.AcadDocument = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.GetAcadDocument

      Try
         FullName = ThisDrawing.Application.ActiveDocument.FullName
         ' An empty full name, or a runtime exception, counts as an unsaved drawing.
         If FullName <> "" Then
            NamedFile = True
         Else
            NamedFile = False
         End If
      Catch ex As Autodesk.AutoCAD.Runtime.Exception
         NamedFile = False
      End Try
      lblsavedfile.Visible = Not NamedFile

   End Sub

   Private Sub NewAlignmentForm_GotFocus(sender As Object, e As EventArgs)
      ' The check runs only after the flag was set by a deactivation, and the flag is reset every
      ' time.
      If HasLostFocus = True Then
         FileNamedSaved()
      End If
      HasLostFocus = False
   End Sub


   Private Sub Form1_HandleCreated(sender As Object, e As EventArgs) Handles Me.HandleCreated

      If Not IsDBNull(DefaultMatKey) Then
         LUMatdesc.EditValue = DefaultMatKey
      End If
   End Sub

   Private Sub Form1_Load(sender As Object, e As EventArgs) Handles MyBase.Load
      Me.Text = DwgDB

      FileNamedSaved()

      SetFormTransparentcy(Me)
      ' This replaces the title set from DwgDB above.
      Me.Text = "New Alignment:" & Project
      ' The name is an asterisk, the project and the date as yyyyMMdd; the description is the same
      ' without the asterisk.
      tbName.Text = "*" & Project & Format(Now(), "yyyyMMdd")
      tbDesc.Text = Project & Format(Now(), "yyyyMMdd")
      GetUnits()

   End Sub
   Private Sub GetUnits()
      ' Units 1 and 4 both show kilometers; any other value leaves the label unchanged.
      If ProjUnits = 0 Then
         lblmeasure.Text = "Mile Post"
      ElseIf ProjUnits = 1 Then
         lblmeasure.Text = "Kilometer Post"
      ElseIf ProjUnits = 4 Then
         lblmeasure.Text = "Kilometer Post"
      End If
   End Sub


End Class
