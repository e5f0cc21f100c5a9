' When the graph view form closes, each layout, grid, station-label, datum and range input is
' passed to a settings call under one section, and then the shared database connection is closed
' if its state equals 1.
Imports System.Net.Mail
Imports System.Runtime.InteropServices.JavaScript.JSType
Imports System.Windows.Forms.VisualStyles.VisualStyleElement.Button
Imports System.Windows.Forms.VisualStyles.VisualStyleElement.ToolBar
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.Colors
Imports Autodesk.AutoCAD.Geometry
Imports DevExpress.XtraCharts.Native
Imports Microsoft.VisualBasic.ApplicationServices

Partial Public Class frmGraphView
    Inherits DevExpress.XtraEditors.XtraForm

    ''' <summary>
    ''' Runs once per close of this form and reads every value straight from the controls, so a new
    ''' input is kept across sessions only if a matching call is added below.
    ''' </summary>
    Private Sub frmGraphView_FormClosed(sender As Object, e As FormClosedEventArgs) Handles Me.FormClosed
        ' Every call shares the "AlignmentDB" and "GraphExtract" arguments and differs only in its
        ' key, so renaming a key here changes which entry any code reading this section must use.
        US.SaveSettings("AlignmentDB", "GraphExtract", "ObjLayer", Me.cboObjLayer.Text)
        US.SaveSettings("AlignmentDB", "GraphExtract", "ObjType", Me.cboObjType.Text)
        US.SaveSettings("AlignmentDB", "GraphExtract", "ObjSize", Me.tbObjSize.Text)
        US.SaveSettings("AlignmentDB", "GraphExtract", "MinorGrid", Me.cbMinorGrid.Text)
        US.SaveSettings("AlignmentDB", "GraphExtract", "MajorGrid", Me.cbMajorGrid.Text)
        US.SaveSettings("AlignmentDB", "GraphExtract", "VerScale", Me.tbVerScale.Text)
        US.SaveSettings("AlignmentDB", "GraphExtract", "GridStaLayer", Me.cbGridStaLayer.Text)
        US.SaveSettings("AlignmentDB", "GraphExtract", "GridStaTxtHt", Me.tbGridStaTxtHt.Text)
        US.SaveSettings("AlignmentDB", "GraphExtract", "GridStaTxtAng", Me.tbGridStaTxtAng.Text)
        US.SaveSettings("AlignmentDB", "GraphExtract", "GridStaFont", Me.tbGridStaFont.Text)
        ' Check boxes pass their Boolean Checked state, while text boxes and combo boxes pass
        ' their Text unparsed.
        US.SaveSettings("AlignmentDB", "GraphExtract", "DrawGrid", Me.cbDrawGrid.Checked)
        US.SaveSettings("AlignmentDB", "GraphExtract", "MinorGridLN", Me.tbMinorGridLn.Text)
        US.SaveSettings("AlignmentDB", "GraphExtract", "MLProfText", Me.tbMLProfText.Text)
        US.SaveSettings("AlignmentDB", "GraphExtract", "VSpace", Me.tbVSpace.Text)
        US.SaveSettings("AlignmentDB", "GraphExtract", "HSpace", Me.tbHSpace.Text)
        US.SaveSettings("AlignmentDB", "GraphExtract", "RangeMin", Me.tbMin.Text)
        US.SaveSettings("AlignmentDB", "GraphExtract", "RangeMax", Me.tbMax.Text)
        US.SaveSettings("AlignmentDB", "GraphExtract", "ShowStations", Me.cbShowStations.Checked)
        US.SaveSettings("AlignmentDB", "GraphExtract", "ShowStationsAbove", Me.cbStaLocation.Checked)
        ' From here on, most keys are spelled like the control names rather than like the
        ' descriptive keys above.
        US.SaveSettings("AlignmentDB", "GraphExtract", "cbUserDatum", Me.cbUserDatum.Checked)
        US.SaveSettings("AlignmentDB", "GraphExtract", "cbInvertY", Me.cbInvertY.Checked)
        US.SaveSettings("AlignmentDB", "GraphExtract", "tbUserDatum", Me.tbUserDatum.Text)
        US.SaveSettings("AlignmentDB", "GraphExtract", "tbActualMax", Me.tbActualMax.Text)
        US.SaveSettings("AlignmentDB", "GraphExtract", "tbActualMin", Me.tbActualMin.Text)
        US.SaveSettings("AlignmentDB", "GraphExtract", "cboYAxis", Me.cboYAxis.Text)
        ' This is the last step, so an exception from any settings call above ends the handler
        ' before the connection is closed.
        If globalDbs.State = 1 Then globalDbs.Close()
    End Sub

End Class
