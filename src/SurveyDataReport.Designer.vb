<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class SurveyDataReport
    Inherits DevExpress.XtraEditors.XtraForm

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(SurveyDataReport))
        Me.sfd = New System.Windows.Forms.SaveFileDialog()
        Me.GridView1 = New DevExpress.XtraGrid.Views.Grid.GridView()
        Me.GridView2 = New DevExpress.XtraGrid.Views.Grid.GridView()
        Me.PanelControl1 = New DevExpress.XtraEditors.PanelControl()
        Me.LabelControl6 = New DevExpress.XtraEditors.LabelControl()
        Me.grdSurveyData = New DevExpress.XtraGrid.GridControl()
        Me.grdViewSurveyData = New DevExpress.XtraGrid.Views.Grid.GridView()
        Me.PanelControl2 = New DevExpress.XtraEditors.PanelControl()
        Me.tbCriteria2 = New DevExpress.XtraEditors.TextEdit()
        Me.lblTo = New DevExpress.XtraEditors.LabelControl()
        Me.tbCriteria1 = New DevExpress.XtraEditors.TextEdit()
        Me.cbCriteria = New DevExpress.XtraEditors.LookUpEdit()
        Me.cbAttribute = New DevExpress.XtraEditors.LookUpEdit()
        Me.LabelControl3 = New DevExpress.XtraEditors.LabelControl()
        Me.cbToStation = New DevExpress.XtraEditors.LookUpEdit()
        Me.LabelControl5 = New DevExpress.XtraEditors.LabelControl()
        Me.cbFromStation = New DevExpress.XtraEditors.LookUpEdit()
        Me.LabelControl4 = New DevExpress.XtraEditors.LabelControl()
        Me.lblProject = New DevExpress.XtraEditors.LabelControl()
        Me.LabelControl2 = New DevExpress.XtraEditors.LabelControl()
        Me.cbSCTable = New DevExpress.XtraEditors.LookUpEdit()
        Me.lblFilter = New DevExpress.XtraEditors.LabelControl()
        Me.LabelControl1 = New DevExpress.XtraEditors.LabelControl()
        Me.cmdExportExcelCodes = New DevExpress.XtraEditors.SimpleButton()
        Me.cmdExportPDFCodes = New DevExpress.XtraEditors.SimpleButton()
        CType(Me.GridView1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.GridView2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PanelControl1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.PanelControl1.SuspendLayout()
        CType(Me.grdSurveyData, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.grdViewSurveyData, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PanelControl2, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.PanelControl2.SuspendLayout()
        CType(Me.tbCriteria2.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.tbCriteria1.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cbCriteria.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cbAttribute.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cbToStation.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cbFromStation.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cbSCTable.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'GridView1
        '
        Me.GridView1.Name = "GridView1"
        '
        'GridView2
        '
        Me.GridView2.Name = "GridView2"
        '
        'PanelControl1
        '
        Me.PanelControl1.Controls.Add(Me.LabelControl6)
        Me.PanelControl1.Controls.Add(Me.grdSurveyData)
        Me.PanelControl1.Location = New System.Drawing.Point(0, 0)
        Me.PanelControl1.Name = "PanelControl1"
        Me.PanelControl1.Size = New System.Drawing.Size(1067, 430)
        Me.PanelControl1.TabIndex = 0
        '
        'LabelControl6
        '
        Me.LabelControl6.Location = New System.Drawing.Point(768, 13)
        Me.LabelControl6.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.LabelControl6.Name = "LabelControl6"
        Me.LabelControl6.Size = New System.Drawing.Size(233, 13)
        Me.LabelControl6.TabIndex = 35
        Me.LabelControl6.Text = "Right click column header to use Column Selector"
        Me.LabelControl6.ToolTip = "Use Column Selector to remove/add existing columns into grid for displaying"
        '
        'grdSurveyData
        '
        Me.grdSurveyData.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.grdSurveyData.Location = New System.Drawing.Point(2, 2)
        Me.grdSurveyData.MainView = Me.grdViewSurveyData
        Me.grdSurveyData.Name = "grdSurveyData"
        Me.grdSurveyData.Size = New System.Drawing.Size(1063, 426)
        Me.grdSurveyData.TabIndex = 1
        Me.grdSurveyData.ViewCollection.AddRange(New DevExpress.XtraGrid.Views.Base.BaseView() {Me.grdViewSurveyData})
        '
        'grdViewSurveyData
        '
        Me.grdViewSurveyData.GridControl = Me.grdSurveyData
        Me.grdViewSurveyData.Name = "grdViewSurveyData"
        Me.grdViewSurveyData.OptionsBehavior.Editable = False
        '
        'PanelControl2
        '
        Me.PanelControl2.Controls.Add(Me.tbCriteria2)
        Me.PanelControl2.Controls.Add(Me.lblTo)
        Me.PanelControl2.Controls.Add(Me.tbCriteria1)
        Me.PanelControl2.Controls.Add(Me.cbCriteria)
        Me.PanelControl2.Controls.Add(Me.cbAttribute)
        Me.PanelControl2.Controls.Add(Me.LabelControl3)
        Me.PanelControl2.Controls.Add(Me.cbToStation)
        Me.PanelControl2.Controls.Add(Me.LabelControl5)
        Me.PanelControl2.Controls.Add(Me.cbFromStation)
        Me.PanelControl2.Controls.Add(Me.LabelControl4)
        Me.PanelControl2.Controls.Add(Me.lblProject)
        Me.PanelControl2.Controls.Add(Me.LabelControl2)
        Me.PanelControl2.Controls.Add(Me.cbSCTable)
        Me.PanelControl2.Controls.Add(Me.lblFilter)
        Me.PanelControl2.Controls.Add(Me.LabelControl1)
        Me.PanelControl2.Controls.Add(Me.cmdExportExcelCodes)
        Me.PanelControl2.Controls.Add(Me.cmdExportPDFCodes)
        Me.PanelControl2.Location = New System.Drawing.Point(0, 434)
        Me.PanelControl2.Name = "PanelControl2"
        Me.PanelControl2.Size = New System.Drawing.Size(1067, 129)
        Me.PanelControl2.TabIndex = 1
        '
        'tbCriteria2
        '
        Me.tbCriteria2.Enabled = False
        Me.tbCriteria2.Location = New System.Drawing.Point(603, 65)
        Me.tbCriteria2.Name = "tbCriteria2"
        Me.tbCriteria2.Size = New System.Drawing.Size(103, 20)
        Me.tbCriteria2.TabIndex = 75
        Me.tbCriteria2.Tag = "GridStaFont"
        Me.tbCriteria2.ToolTip = "Font to use for the Station text."
        Me.tbCriteria2.ToolTipIconType = DevExpress.Utils.ToolTipIconType.Information
        Me.tbCriteria2.ToolTipTitle = "Station Text"
        Me.tbCriteria2.Visible = False
        '
        'lblTo
        '
        Me.lblTo.Location = New System.Drawing.Point(584, 67)
        Me.lblTo.Name = "lblTo"
        Me.lblTo.Size = New System.Drawing.Size(16, 13)
        Me.lblTo.TabIndex = 74
        Me.lblTo.Text = "To:"
        Me.lblTo.Visible = False
        '
        'tbCriteria1
        '
        Me.tbCriteria1.Enabled = False
        Me.tbCriteria1.Location = New System.Drawing.Point(476, 65)
        Me.tbCriteria1.Name = "tbCriteria1"
        Me.tbCriteria1.Size = New System.Drawing.Size(103, 20)
        Me.tbCriteria1.TabIndex = 73
        Me.tbCriteria1.Tag = "GridStaFont"
        Me.tbCriteria1.ToolTip = "Font to use for the Station text."
        Me.tbCriteria1.ToolTipIconType = DevExpress.Utils.ToolTipIconType.Information
        Me.tbCriteria1.ToolTipTitle = "Station Text"
        '
        'cbCriteria
        '
        Me.cbCriteria.EditValue = "-1"
        Me.cbCriteria.Enabled = False
        Me.cbCriteria.Location = New System.Drawing.Point(315, 65)
        Me.cbCriteria.Name = "cbCriteria"
        Me.cbCriteria.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.cbCriteria.Properties.NullText = "Please Select Criteria"
        Me.cbCriteria.Properties.NullValuePrompt = "Please Select Criteria"
        Me.cbCriteria.Size = New System.Drawing.Size(159, 20)
        Me.cbCriteria.TabIndex = 72
        '
        'cbAttribute
        '
        Me.cbAttribute.EditValue = "-1"
        Me.cbAttribute.Enabled = False
        Me.cbAttribute.Location = New System.Drawing.Point(147, 65)
        Me.cbAttribute.Name = "cbAttribute"
        Me.cbAttribute.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.cbAttribute.Properties.NullText = "Please Select Attribute"
        Me.cbAttribute.Properties.NullValuePrompt = "Please Select Attribute"
        Me.cbAttribute.Size = New System.Drawing.Size(165, 20)
        Me.cbAttribute.TabIndex = 70
        '
        'LabelControl3
        '
        Me.LabelControl3.Location = New System.Drawing.Point(84, 68)
        Me.LabelControl3.Name = "LabelControl3"
        Me.LabelControl3.Size = New System.Drawing.Size(47, 13)
        Me.LabelControl3.TabIndex = 71
        Me.LabelControl3.Text = "Attribute:"
        '
        'cbToStation
        '
        Me.cbToStation.EditValue = "-1"
        Me.cbToStation.Enabled = False
        Me.cbToStation.Location = New System.Drawing.Point(337, 94)
        Me.cbToStation.Name = "cbToStation"
        Me.cbToStation.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.cbToStation.Properties.NullText = "To Station"
        Me.cbToStation.Properties.NullValuePrompt = "To Station"
        Me.cbToStation.Size = New System.Drawing.Size(165, 20)
        Me.cbToStation.TabIndex = 68
        '
        'LabelControl5
        '
        Me.LabelControl5.Location = New System.Drawing.Point(318, 97)
        Me.LabelControl5.Name = "LabelControl5"
        Me.LabelControl5.Size = New System.Drawing.Size(16, 13)
        Me.LabelControl5.TabIndex = 69
        Me.LabelControl5.Text = "To:"
        '
        'cbFromStation
        '
        Me.cbFromStation.EditValue = "-1"
        Me.cbFromStation.Enabled = False
        Me.cbFromStation.Location = New System.Drawing.Point(147, 94)
        Me.cbFromStation.Name = "cbFromStation"
        Me.cbFromStation.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.cbFromStation.Properties.NullText = "From Station"
        Me.cbFromStation.Properties.NullValuePrompt = "From Station"
        Me.cbFromStation.Size = New System.Drawing.Size(165, 20)
        Me.cbFromStation.TabIndex = 66
        '
        'LabelControl4
        '
        Me.LabelControl4.Location = New System.Drawing.Point(62, 97)
        Me.LabelControl4.Name = "LabelControl4"
        Me.LabelControl4.Size = New System.Drawing.Size(65, 13)
        Me.LabelControl4.TabIndex = 67
        Me.LabelControl4.Text = "Station From:"
        '
        'lblProject
        '
        Me.lblProject.Location = New System.Drawing.Point(67, 15)
        Me.lblProject.Name = "lblProject"
        Me.lblProject.Size = New System.Drawing.Size(34, 13)
        Me.lblProject.TabIndex = 63
        Me.lblProject.Text = "Project"
        '
        'LabelControl2
        '
        Me.LabelControl2.Location = New System.Drawing.Point(17, 15)
        Me.LabelControl2.Name = "LabelControl2"
        Me.LabelControl2.Size = New System.Drawing.Size(38, 13)
        Me.LabelControl2.TabIndex = 62
        Me.LabelControl2.Text = "Project:"
        '
        'cbSCTable
        '
        Me.cbSCTable.EditValue = "-1"
        Me.cbSCTable.Location = New System.Drawing.Point(147, 38)
        Me.cbSCTable.Name = "cbSCTable"
        Me.cbSCTable.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.cbSCTable.Properties.NullText = "Please Select SC Table"
        Me.cbSCTable.Properties.NullValuePrompt = "Please Select SC Table"
        Me.cbSCTable.Size = New System.Drawing.Size(165, 20)
        Me.cbSCTable.TabIndex = 55
        '
        'lblFilter
        '
        Me.lblFilter.Location = New System.Drawing.Point(17, 41)
        Me.lblFilter.Name = "lblFilter"
        Me.lblFilter.Size = New System.Drawing.Size(43, 13)
        Me.lblFilter.TabIndex = 56
        Me.lblFilter.Text = "Filter By:"
        '
        'LabelControl1
        '
        Me.LabelControl1.Location = New System.Drawing.Point(84, 41)
        Me.LabelControl1.Name = "LabelControl1"
        Me.LabelControl1.Size = New System.Drawing.Size(46, 13)
        Me.LabelControl1.TabIndex = 57
        Me.LabelControl1.Text = "SC Table:"
        '
        'cmdExportExcelCodes
        '
        Me.cmdExportExcelCodes.Location = New System.Drawing.Point(886, 93)
        Me.cmdExportExcelCodes.Name = "cmdExportExcelCodes"
        Me.cmdExportExcelCodes.Size = New System.Drawing.Size(136, 24)
        Me.cmdExportExcelCodes.TabIndex = 53
        Me.cmdExportExcelCodes.Text = "Export to Excel"
        Me.cmdExportExcelCodes.ToolTipIconType = DevExpress.Utils.ToolTipIconType.Information
        '
        'cmdExportPDFCodes
        '
        Me.cmdExportPDFCodes.Location = New System.Drawing.Point(736, 93)
        Me.cmdExportPDFCodes.Name = "cmdExportPDFCodes"
        Me.cmdExportPDFCodes.Size = New System.Drawing.Size(136, 24)
        Me.cmdExportPDFCodes.TabIndex = 52
        Me.cmdExportPDFCodes.Text = "Export to PDF"
        Me.cmdExportPDFCodes.ToolTipIconType = DevExpress.Utils.ToolTipIconType.Information
        '
        'SurveyDataReport
        '
        Me.ClientSize = New System.Drawing.Size(1067, 565)
        Me.Controls.Add(Me.PanelControl2)
        Me.Controls.Add(Me.PanelControl1)
        Me.IconOptions.Image = CType(resources.GetObject("SurveyDataReport.IconOptions.Image"), System.Drawing.Image)
        Me.Name = "SurveyDataReport"
        Me.Text = "Survey Data Report"
        CType(Me.GridView1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.GridView2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PanelControl1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.PanelControl1.ResumeLayout(False)
        Me.PanelControl1.PerformLayout()
        CType(Me.grdSurveyData, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.grdViewSurveyData, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PanelControl2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.PanelControl2.ResumeLayout(False)
        Me.PanelControl2.PerformLayout()
        CType(Me.tbCriteria2.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.tbCriteria1.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cbCriteria.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cbAttribute.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cbToStation.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cbFromStation.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cbSCTable.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents sfd As SaveFileDialog
    Friend WithEvents GridView1 As DevExpress.XtraGrid.Views.Grid.GridView
    Friend WithEvents GridView2 As DevExpress.XtraGrid.Views.Grid.GridView
    Friend WithEvents PanelControl1 As DevExpress.XtraEditors.PanelControl
    Friend WithEvents PanelControl2 As DevExpress.XtraEditors.PanelControl
    Friend WithEvents grdSurveyData As DevExpress.XtraGrid.GridControl
    Friend WithEvents grdViewSurveyData As DevExpress.XtraGrid.Views.Grid.GridView
    Friend WithEvents cmdExportExcelCodes As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents cmdExportPDFCodes As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents cbSCTable As DevExpress.XtraEditors.LookUpEdit
    Friend WithEvents lblFilter As DevExpress.XtraEditors.LabelControl
    Friend WithEvents LabelControl1 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents lblProject As DevExpress.XtraEditors.LabelControl
    Friend WithEvents LabelControl2 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents cbAttribute As DevExpress.XtraEditors.LookUpEdit
    Friend WithEvents LabelControl3 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents cbToStation As DevExpress.XtraEditors.LookUpEdit
    Friend WithEvents LabelControl5 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents cbFromStation As DevExpress.XtraEditors.LookUpEdit
    Friend WithEvents LabelControl4 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents cbCriteria As DevExpress.XtraEditors.LookUpEdit
    Friend WithEvents tbCriteria1 As DevExpress.XtraEditors.TextEdit
    Friend WithEvents tbCriteria2 As DevExpress.XtraEditors.TextEdit
    Friend WithEvents lblTo As DevExpress.XtraEditors.LabelControl
    Friend WithEvents LabelControl6 As DevExpress.XtraEditors.LabelControl
End Class
