<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FormFilters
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
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FormFilters))
        Me.SplitContainerControl1 = New DevExpress.XtraEditors.SplitContainerControl
        Me.PanelControl1 = New DevExpress.XtraEditors.PanelControl
        Me.GridControl1 = New DevExpress.XtraGrid.GridControl
        Me.ContextMenuStrip1 = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.DisplayOnToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.DiplayOffToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.SelectALLToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.DeselectALLToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.GridView1 = New DevExpress.XtraGrid.Views.Grid.GridView
        Me.PanelControl2 = New DevExpress.XtraEditors.PanelControl
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.cmdDeffilter = New DevExpress.XtraEditors.SimpleButton
        Me.LabelControl4 = New DevExpress.XtraEditors.LabelControl
        Me.LabelControl3 = New DevExpress.XtraEditors.LabelControl
        Me.LabelControl2 = New DevExpress.XtraEditors.LabelControl
        Me.LabelControl1 = New DevExpress.XtraEditors.LabelControl
        Me.TeDef1 = New DevExpress.XtraEditors.SpinEdit
        Me.TeDef2 = New DevExpress.XtraEditors.SpinEdit
        Me.cmdDone = New DevExpress.XtraEditors.SimpleButton
        Me.PopupMenu1 = New DevExpress.XtraBars.PopupMenu(Me.components)
        Me.ToolTipController1 = New DevExpress.Utils.ToolTipController(Me.components)
        CType(Me.SplitContainerControl1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitContainerControl1.SuspendLayout()
        CType(Me.PanelControl1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.PanelControl1.SuspendLayout()
        CType(Me.GridControl1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.ContextMenuStrip1.SuspendLayout()
        CType(Me.GridView1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PanelControl2, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.PanelControl2.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        CType(Me.TeDef1.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.TeDef2.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PopupMenu1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'SplitContainerControl1
        '
        Me.SplitContainerControl1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainerControl1.FixedPanel = DevExpress.XtraEditors.SplitFixedPanel.Panel2
        Me.SplitContainerControl1.Horizontal = False
        Me.SplitContainerControl1.Location = New System.Drawing.Point(0, 0)
        Me.SplitContainerControl1.Name = "SplitContainerControl1"
        Me.SplitContainerControl1.Panel1.Controls.Add(Me.PanelControl1)
        Me.SplitContainerControl1.Panel1.Text = "Panel1"
        Me.SplitContainerControl1.Panel2.Controls.Add(Me.PanelControl2)
        Me.SplitContainerControl1.Panel2.Text = "Panel2"
        Me.SplitContainerControl1.Size = New System.Drawing.Size(797, 535)
        Me.SplitContainerControl1.SplitterPosition = 108
        Me.SplitContainerControl1.TabIndex = 7
        Me.SplitContainerControl1.Text = "SplitContainerControl1"
        '
        'PanelControl1
        '
        Me.PanelControl1.Controls.Add(Me.GridControl1)
        Me.PanelControl1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PanelControl1.Location = New System.Drawing.Point(0, 0)
        Me.PanelControl1.Name = "PanelControl1"
        Me.PanelControl1.Size = New System.Drawing.Size(797, 422)
        Me.PanelControl1.TabIndex = 4
        '
        'GridControl1
        '
        Me.GridControl1.ContextMenuStrip = Me.ContextMenuStrip1
        Me.GridControl1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.GridControl1.Location = New System.Drawing.Point(2, 2)
        Me.GridControl1.MainView = Me.GridView1
        Me.GridControl1.Name = "GridControl1"
        Me.GridControl1.Size = New System.Drawing.Size(793, 418)
        Me.GridControl1.TabIndex = 2
        Me.GridControl1.ViewCollection.AddRange(New DevExpress.XtraGrid.Views.Base.BaseView() {Me.GridView1})
        '
        'ContextMenuStrip1
        '
        Me.ContextMenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.DisplayOnToolStripMenuItem, Me.DiplayOffToolStripMenuItem, Me.SelectALLToolStripMenuItem, Me.DeselectALLToolStripMenuItem})
        Me.ContextMenuStrip1.Name = "ContextMenuStrip1"
        Me.ContextMenuStrip1.Size = New System.Drawing.Size(142, 92)
        '
        'DisplayOnToolStripMenuItem
        '
        Me.DisplayOnToolStripMenuItem.Name = "DisplayOnToolStripMenuItem"
        Me.DisplayOnToolStripMenuItem.Size = New System.Drawing.Size(141, 22)
        Me.DisplayOnToolStripMenuItem.Text = "Display On"
        '
        'DiplayOffToolStripMenuItem
        '
        Me.DiplayOffToolStripMenuItem.Name = "DiplayOffToolStripMenuItem"
        Me.DiplayOffToolStripMenuItem.Size = New System.Drawing.Size(141, 22)
        Me.DiplayOffToolStripMenuItem.Text = "Diplay Off"
        '
        'SelectALLToolStripMenuItem
        '
        Me.SelectALLToolStripMenuItem.Name = "SelectALLToolStripMenuItem"
        Me.SelectALLToolStripMenuItem.Size = New System.Drawing.Size(141, 22)
        Me.SelectALLToolStripMenuItem.Text = "Select ALL"
        '
        'DeselectALLToolStripMenuItem
        '
        Me.DeselectALLToolStripMenuItem.Name = "DeselectALLToolStripMenuItem"
        Me.DeselectALLToolStripMenuItem.Size = New System.Drawing.Size(141, 22)
        Me.DeselectALLToolStripMenuItem.Text = "Deselect ALL"
        '
        'GridView1
        '
        Me.GridView1.GridControl = Me.GridControl1
        Me.GridView1.Name = "GridView1"
        Me.GridView1.OptionsBehavior.Editable = False
        Me.GridView1.OptionsSelection.MultiSelect = True
        Me.GridView1.OptionsView.ShowAutoFilterRow = True
        Me.GridView1.OptionsView.ShowGroupPanel = False
        '
        'PanelControl2
        '
        Me.PanelControl2.Controls.Add(Me.GroupBox1)
        Me.PanelControl2.Controls.Add(Me.cmdDone)
        Me.PanelControl2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PanelControl2.Location = New System.Drawing.Point(0, 0)
        Me.PanelControl2.Name = "PanelControl2"
        Me.PanelControl2.Size = New System.Drawing.Size(797, 108)
        Me.PanelControl2.TabIndex = 5
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.cmdDeffilter)
        Me.GroupBox1.Controls.Add(Me.LabelControl4)
        Me.GroupBox1.Controls.Add(Me.LabelControl3)
        Me.GroupBox1.Controls.Add(Me.LabelControl2)
        Me.GroupBox1.Controls.Add(Me.LabelControl1)
        Me.GroupBox1.Controls.Add(Me.TeDef1)
        Me.GroupBox1.Controls.Add(Me.TeDef2)
        Me.GroupBox1.Location = New System.Drawing.Point(17, 6)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(320, 97)
        Me.GroupBox1.TabIndex = 3
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "PI Deflection Filter"
        '
        'cmdDeffilter
        '
        Me.cmdDeffilter.Location = New System.Drawing.Point(218, 52)
        Me.cmdDeffilter.Name = "cmdDeffilter"
        Me.cmdDeffilter.Size = New System.Drawing.Size(96, 23)
        Me.cmdDeffilter.TabIndex = 6
        Me.cmdDeffilter.Text = "Apply Filter"
        '
        'LabelControl4
        '
        Me.LabelControl4.Location = New System.Drawing.Point(136, 52)
        Me.LabelControl4.Name = "LabelControl4"
        Me.LabelControl4.Size = New System.Drawing.Size(8, 13)
        Me.LabelControl4.TabIndex = 3
        Me.LabelControl4.Text = ">"
        '
        'LabelControl3
        '
        Me.LabelControl3.Location = New System.Drawing.Point(136, 31)
        Me.LabelControl3.Name = "LabelControl3"
        Me.LabelControl3.Size = New System.Drawing.Size(64, 13)
        Me.LabelControl3.TabIndex = 2
        Me.LabelControl3.Text = "Greater Than"
        '
        'LabelControl2
        '
        Me.LabelControl2.Location = New System.Drawing.Point(16, 54)
        Me.LabelControl2.Name = "LabelControl2"
        Me.LabelControl2.Size = New System.Drawing.Size(8, 13)
        Me.LabelControl2.TabIndex = 1
        Me.LabelControl2.Text = "<"
        '
        'LabelControl1
        '
        Me.LabelControl1.Location = New System.Drawing.Point(16, 31)
        Me.LabelControl1.Name = "LabelControl1"
        Me.LabelControl1.Size = New System.Drawing.Size(48, 13)
        Me.LabelControl1.TabIndex = 0
        Me.LabelControl1.Text = "Less Than"
        '
        'TeDef1
        '
        Me.TeDef1.EditValue = New Decimal(New Integer() {1, 0, 0, 0})
        Me.TeDef1.Location = New System.Drawing.Point(31, 52)
        Me.TeDef1.Name = "TeDef1"
        Me.TeDef1.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton()})
        Me.TeDef1.Properties.EditValueChangedFiringMode = DevExpress.XtraEditors.Controls.EditValueChangedFiringMode.Default
        Me.TeDef1.Properties.Mask.MaskType = DevExpress.XtraEditors.Mask.MaskType.None
        Me.TeDef1.Size = New System.Drawing.Size(50, 20)
        Me.TeDef1.TabIndex = 4
        '
        'TeDef2
        '
        Me.TeDef2.EditValue = New Decimal(New Integer() {1, 0, 0, -2147483648})
        Me.TeDef2.Location = New System.Drawing.Point(150, 51)
        Me.TeDef2.Name = "TeDef2"
        Me.TeDef2.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton()})
        Me.TeDef2.Properties.EditValueChangedFiringMode = DevExpress.XtraEditors.Controls.EditValueChangedFiringMode.Default
        Me.TeDef2.Properties.Mask.MaskType = DevExpress.XtraEditors.Mask.MaskType.None
        Me.TeDef2.Size = New System.Drawing.Size(50, 20)
        Me.TeDef2.TabIndex = 5
        '
        'cmdDone
        '
        Me.cmdDone.Location = New System.Drawing.Point(609, 58)
        Me.cmdDone.Name = "cmdDone"
        Me.cmdDone.Size = New System.Drawing.Size(75, 23)
        Me.cmdDone.TabIndex = 1
        Me.cmdDone.Text = "Done"
        '
        'PopupMenu1
        '
        Me.PopupMenu1.Name = "PopupMenu1"
        '
        'FormFilters
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(797, 535)
        Me.Controls.Add(Me.SplitContainerControl1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "FormFilters"
        Me.Text = "Stationing Filters"
        CType(Me.SplitContainerControl1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainerControl1.ResumeLayout(False)
        CType(Me.PanelControl1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.PanelControl1.ResumeLayout(False)
        CType(Me.GridControl1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ContextMenuStrip1.ResumeLayout(False)
        CType(Me.GridView1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PanelControl2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.PanelControl2.ResumeLayout(False)
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        CType(Me.TeDef1.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.TeDef2.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PopupMenu1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents SplitContainerControl1 As DevExpress.XtraEditors.SplitContainerControl
    Friend WithEvents PanelControl1 As DevExpress.XtraEditors.PanelControl
    Friend WithEvents GridControl1 As DevExpress.XtraGrid.GridControl
    Friend WithEvents GridView1 As DevExpress.XtraGrid.Views.Grid.GridView
    Friend WithEvents PanelControl2 As DevExpress.XtraEditors.PanelControl
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents cmdDeffilter As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents LabelControl4 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents LabelControl3 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents LabelControl2 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents LabelControl1 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents TeDef1 As DevExpress.XtraEditors.SpinEdit
    Friend WithEvents TeDef2 As DevExpress.XtraEditors.SpinEdit
    Friend WithEvents cmdDone As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents PopupMenu1 As DevExpress.XtraBars.PopupMenu
    Friend WithEvents ContextMenuStrip1 As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents DisplayOnToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents DiplayOffToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SelectALLToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents DeselectALLToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolTipController1 As DevExpress.Utils.ToolTipController

End Class
