''' <summary>
''' Shows a progress bar with a percent caption and shares the glbExit flag, which load resets to 0
''' and cmdcancel_Click sets to 1 before closing. IncreaseProgress advances the bar, adds to
''' pgvalue, scales it to percent of maximum and pumps messages so the form repaints.
''' </summary>
Public Class frmStatus
  Public pgvalue As Double

  Private Sub cmdcancel_Click(eventSender As System.Object, eventArgs As System.EventArgs)
    glbExit = 1
    Me.Close()
  End Sub

  Public Sub IncreaseProgress(Optional ByRef Increase As Double = 1, Optional ByRef maximum As Double = 100)
    BringToFront()
    If Increase = 0 Then Text = Math.Round(pgvalue, 0) & "%"
    PBC.Properties.Maximum = maximum
    Dim scalar As Double
    scalar = 100 / maximum
    PBC.Increment(Increase)
    Me.PBC.Refresh()
    pgvalue += Increase
    ' For example, maximum 50 and pgvalue 20 give scalar 2 and caption 40%; results over 100 show
    ' 100%.
    Text = Math.Round(pgvalue * scalar, 0)
    If CInt(Text) > 100 Then Text = "100%" Else Text = CStr(Text) & "%"
    Me.Refresh()
    Application.DoEvents()
    Me.BringToFront()
  End Sub

  Private Sub UserForm_Deactivate()
    Me.Close()
  End Sub

  Public Sub MPBViz(ByVal Vis As Boolean)
    Me.MPB.Visible = Vis
  End Sub

  Private Sub UserForm_Initialize()
    glbExit = 0
    Application.DoEvents()
  End Sub

  Private Sub frmStatus_HandleCreated(sender As Object, e As EventArgs) Handles Me.HandleCreated
    Me.BringToFront()
  End Sub

  Private Sub frmStatus_Load(sender As Object, e As EventArgs) Handles MyBase.Load
    SetFormTransparentcy(Me)
    glbExit = 0
  End Sub

  Private Sub HyperlinkLabelControl1_HyperlinkClick(sender As Object, e As DevExpress.Utils.HyperlinkClickEventArgs) Handles HyperlinkLabelControl1.HyperlinkClick
    HyperlinkLabelControl1.LinkVisited = True
    ' Opens the clicked link's target with the shell's default handler.
    Process.Start(New ProcessStartInfo(e.Link) With {.UseShellExecute = True})
  End Sub
End Class
