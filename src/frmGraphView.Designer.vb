Partial Class frmGraphView
    Inherits DevExpress.XtraEditors.XtraForm

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmGraphView))
        Me.cboValues1 = New DevExpress.XtraEditors.LookUpEdit()
        Me.cmdClose = New DevExpress.XtraEditors.SimpleButton()
        Me.lblID = New DevExpress.XtraEditors.TextEdit()
        Me.GroupControl8 = New DevExpress.XtraEditors.GroupControl()
        Me.cmdCalc = New DevExpress.XtraEditors.SimpleButton()
        Me.TGBlock = New DevExpress.XtraEditors.CheckButton()
        Me.tbActualMax = New DevExpress.XtraEditors.TextEdit()
        Me.LabelControl23 = New DevExpress.XtraEditors.LabelControl()
        Me.tbActualMin = New DevExpress.XtraEditors.TextEdit()
        Me.LabelControl22 = New DevExpress.XtraEditors.LabelControl()
        Me.cmdUpdate = New DevExpress.XtraEditors.SimpleButton()
        Me.GroupControl7 = New DevExpress.XtraEditors.GroupControl()
        Me.tbMax = New DevExpress.XtraEditors.TextEdit()
        Me.LabelControl21 = New DevExpress.XtraEditors.LabelControl()
        Me.tbMin = New DevExpress.XtraEditors.TextEdit()
        Me.LabelControl20 = New DevExpress.XtraEditors.LabelControl()
        Me.cmdDelete = New DevExpress.XtraEditors.SimpleButton()
        Me.GroupControl6 = New DevExpress.XtraEditors.GroupControl()
        Me.cboValues = New DevExpress.XtraEditors.ComboBoxEdit()
        Me.cboFilter = New DevExpress.XtraEditors.ComboBoxEdit()
        Me.cboFeature = New DevExpress.XtraEditors.LookUpEdit()
        Me.LabelControl19 = New DevExpress.XtraEditors.LabelControl()
        Me.cboData = New DevExpress.XtraEditors.LookUpEdit()
        Me.LabelControl18 = New DevExpress.XtraEditors.LabelControl()
        Me.cboStation = New DevExpress.XtraEditors.LookUpEdit()
        Me.LabelControl17 = New DevExpress.XtraEditors.LabelControl()
        Me.LabelControl16 = New DevExpress.XtraEditors.LabelControl()
        Me.LabelControl15 = New DevExpress.XtraEditors.LabelControl()
        Me.cmdAdd = New DevExpress.XtraEditors.SimpleButton()
        Me.GroupControl5 = New DevExpress.XtraEditors.GroupControl()
        Me.cboObjLayer = New Layer_Ctrl()
        Me.LabelControl14 = New DevExpress.XtraEditors.LabelControl()
        Me.cboObjType = New DevExpress.XtraEditors.ComboBoxEdit()
        Me.LabelControl13 = New DevExpress.XtraEditors.LabelControl()
        Me.tbObjSize = New DevExpress.XtraEditors.TextEdit()
        Me.LabelControl12 = New DevExpress.XtraEditors.LabelControl()
        Me.GroupControl2 = New DevExpress.XtraEditors.GroupControl()
        Me.TbMaxDist = New DevExpress.XtraEditors.TextEdit()
        Me.LbMax = New DevExpress.XtraEditors.LabelControl()
        Me.optStepGraph = New DevExpress.XtraEditors.CheckEdit()
        Me.opttpoint = New DevExpress.XtraEditors.CheckEdit()
        Me.optLog = New DevExpress.XtraEditors.CheckEdit()
        Me.optPoint = New DevExpress.XtraEditors.CheckEdit()
        Me.optBar = New DevExpress.XtraEditors.CheckEdit()
        Me.optLine = New DevExpress.XtraEditors.CheckEdit()
        Me.tbName = New DevExpress.XtraEditors.TextEdit()
        Me.LabelControl1 = New DevExpress.XtraEditors.LabelControl()
        Me.GroupControl1 = New DevExpress.XtraEditors.GroupControl()
        Me.lstGV = New DevExpress.XtraGrid.GridControl()
        Me.lstGView = New DevExpress.XtraGrid.Views.Grid.GridView()
        Me.CBShowAllGraphs = New DevExpress.XtraEditors.CheckEdit()
        Me.cbDrawGrid = New DevExpress.XtraEditors.CheckEdit()
        Me.GroupControl4 = New DevExpress.XtraEditors.GroupControl()
        Me.cbGridStaLayer = New Layer_Ctrl()
        Me.cbMinorGrid = New Layer_Ctrl()
        Me.cbMajorGrid = New Layer_Ctrl()
        Me.tbVerScale = New DevExpress.XtraEditors.SpinEdit()
        Me.tbGridStaTxtAng = New DevExpress.XtraEditors.TextEdit()
        Me.LabelControl3 = New DevExpress.XtraEditors.LabelControl()
        Me.cbAutoScale = New DevExpress.XtraEditors.CheckEdit()
        Me.LabelControl25 = New DevExpress.XtraEditors.LabelControl()
        Me.tbGridStaTxtHt = New DevExpress.XtraEditors.TextEdit()
        Me.LabelControl24 = New DevExpress.XtraEditors.LabelControl()
        Me.tbGridStaFont = New DevExpress.XtraEditors.TextEdit()
        Me.LabelControl2 = New DevExpress.XtraEditors.LabelControl()
        Me.CMmdSpacing = New DevExpress.XtraEditors.SimpleButton()
        Me.cboYAxis = New DevExpress.XtraEditors.ComboBoxEdit()
        Me.LabelControl11 = New DevExpress.XtraEditors.LabelControl()
        Me.cmdDatums = New DevExpress.XtraEditors.SimpleButton()
        Me.cbShowStations = New DevExpress.XtraEditors.CheckEdit()
        Me.tbMLProfText = New DevExpress.XtraEditors.TextEdit()
        Me.tbUserDatum = New DevExpress.XtraEditors.TextEdit()
        Me.LabelControl4 = New DevExpress.XtraEditors.LabelControl()
        Me.cbUserDatum = New DevExpress.XtraEditors.CheckEdit()
        Me.cbInvertY = New DevExpress.XtraEditors.CheckEdit()
        Me.tbHSpace = New DevExpress.XtraEditors.TextEdit()
        Me.LabelControl9 = New DevExpress.XtraEditors.LabelControl()
        Me.tbVSpace = New DevExpress.XtraEditors.TextEdit()
        Me.LabelControl6 = New DevExpress.XtraEditors.LabelControl()
        Me.LabelControl10 = New DevExpress.XtraEditors.LabelControl()
        Me.LabelControl8 = New DevExpress.XtraEditors.LabelControl()
        Me.LabelControl7 = New DevExpress.XtraEditors.LabelControl()
        Me.tbMinorGridLn = New DevExpress.XtraEditors.SpinEdit()
        Me.LabelControl5 = New DevExpress.XtraEditors.LabelControl()
        Me.cboFilter1 = New DevExpress.XtraEditors.LookUpEdit()
        Me.cbStaLocation = New DevExpress.XtraEditors.CheckEdit()
        CType(Me.cboValues1.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.lblID.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.GroupControl8, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupControl8.SuspendLayout()
        CType(Me.tbActualMax.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.tbActualMin.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.GroupControl7, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupControl7.SuspendLayout()
        CType(Me.tbMax.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.tbMin.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.GroupControl6, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupControl6.SuspendLayout()
        CType(Me.cboValues.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cboFilter.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cboFeature.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cboData.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cboStation.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.GroupControl5, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupControl5.SuspendLayout()
        CType(Me.cboObjType.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.tbObjSize.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.GroupControl2, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupControl2.SuspendLayout()
        CType(Me.TbMaxDist.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.optStepGraph.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.opttpoint.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.optLog.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.optPoint.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.optBar.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.optLine.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.tbName.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.GroupControl1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupControl1.SuspendLayout()
        CType(Me.lstGV, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.lstGView, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.CBShowAllGraphs.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cbDrawGrid.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.GroupControl4, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupControl4.SuspendLayout()
        CType(Me.tbVerScale.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.tbGridStaTxtAng.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cbAutoScale.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.tbGridStaTxtHt.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.tbGridStaFont.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cboYAxis.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cbShowStations.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.tbMLProfText.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.tbUserDatum.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cbUserDatum.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cbInvertY.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.tbHSpace.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.tbVSpace.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.tbMinorGridLn.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cboFilter1.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cbStaLocation.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'cboValues1
        '
        Me.cboValues1.Location = New System.Drawing.Point(512, 536)
        Me.cboValues1.Name = "cboValues1"
        Me.cboValues1.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.cboValues1.Properties.NullText = " "
        Me.cboValues1.Properties.SearchMode = DevExpress.XtraEditors.Controls.SearchMode.AutoComplete
        Me.cboValues1.Size = New System.Drawing.Size(118, 20)
        Me.cboValues1.TabIndex = 37
        Me.cboValues1.Visible = False
        '
        'cmdClose
        '
        Me.cmdClose.Location = New System.Drawing.Point(635, 533)
        Me.cmdClose.Name = "cmdClose"
        Me.cmdClose.Size = New System.Drawing.Size(60, 23)
        Me.cmdClose.TabIndex = 35
        Me.cmdClose.Text = "OK"
        '
        'lblID
        '
        Me.lblID.EditValue = "0"
        Me.lblID.Location = New System.Drawing.Point(16, 530)
        Me.lblID.Name = "lblID"
        Me.lblID.Properties.Appearance.BackColor = System.Drawing.SystemColors.Info
        Me.lblID.Properties.Appearance.Options.UseBackColor = True
        Me.lblID.RightToLeft = System.Windows.Forms.RightToLeft.Yes
        Me.lblID.Size = New System.Drawing.Size(82, 20)
        Me.lblID.TabIndex = 29
        Me.lblID.Visible = False
        '
        'GroupControl8
        '
        Me.GroupControl8.Controls.Add(Me.cmdCalc)
        Me.GroupControl8.Controls.Add(Me.TGBlock)
        Me.GroupControl8.Controls.Add(Me.tbActualMax)
        Me.GroupControl8.Controls.Add(Me.LabelControl23)
        Me.GroupControl8.Controls.Add(Me.tbActualMin)
        Me.GroupControl8.Controls.Add(Me.LabelControl22)
        Me.GroupControl8.Location = New System.Drawing.Point(255, 379)
        Me.GroupControl8.Name = "GroupControl8"
        Me.GroupControl8.Size = New System.Drawing.Size(200, 135)
        Me.GroupControl8.TabIndex = 34
        Me.GroupControl8.Text = "Actual data Range:"
        '
        'cmdCalc
        '
        Me.cmdCalc.Location = New System.Drawing.Point(5, 48)
        Me.cmdCalc.Name = "cmdCalc"
        Me.cmdCalc.Size = New System.Drawing.Size(56, 20)
        Me.cmdCalc.TabIndex = 55
        Me.cmdCalc.Text = "Calculate"
        '
        'TGBlock
        '
        Me.TGBlock.Location = New System.Drawing.Point(46, 97)
        Me.TGBlock.Name = "TGBlock"
        Me.TGBlock.Size = New System.Drawing.Size(121, 23)
        Me.TGBlock.TabIndex = 18
        Me.TGBlock.Text = "Lock Data"
        '
        'tbActualMax
        '
        Me.tbActualMax.EditValue = "0.0"
        Me.tbActualMax.Location = New System.Drawing.Point(92, 66)
        Me.tbActualMax.Name = "tbActualMax"
        Me.tbActualMax.Properties.Appearance.BackColor = System.Drawing.SystemColors.Info
        Me.tbActualMax.Properties.Appearance.Options.UseBackColor = True
        Me.tbActualMax.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.tbActualMax.Size = New System.Drawing.Size(93, 20)
        Me.tbActualMax.TabIndex = 53
        '
        'LabelControl23
        '
        Me.LabelControl23.Location = New System.Drawing.Point(64, 69)
        Me.LabelControl23.Name = "LabelControl23"
        Me.LabelControl23.Size = New System.Drawing.Size(27, 13)
        Me.LabelControl23.TabIndex = 52
        Me.LabelControl23.Text = "Max: "
        '
        'tbActualMin
        '
        Me.tbActualMin.EditValue = "0.0"
        Me.tbActualMin.Location = New System.Drawing.Point(92, 35)
        Me.tbActualMin.Name = "tbActualMin"
        Me.tbActualMin.Properties.Appearance.BackColor = System.Drawing.SystemColors.Info
        Me.tbActualMin.Properties.Appearance.Options.UseBackColor = True
        Me.tbActualMin.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.tbActualMin.Size = New System.Drawing.Size(93, 20)
        Me.tbActualMin.TabIndex = 51
        '
        'LabelControl22
        '
        Me.LabelControl22.Location = New System.Drawing.Point(68, 38)
        Me.LabelControl22.Name = "LabelControl22"
        Me.LabelControl22.Size = New System.Drawing.Size(23, 13)
        Me.LabelControl22.TabIndex = 50
        Me.LabelControl22.Text = "Min: "
        '
        'cmdUpdate
        '
        Me.cmdUpdate.Location = New System.Drawing.Point(434, 533)
        Me.cmdUpdate.Name = "cmdUpdate"
        Me.cmdUpdate.Size = New System.Drawing.Size(58, 23)
        Me.cmdUpdate.TabIndex = 27
        Me.cmdUpdate.Text = "Update"
        '
        'GroupControl7
        '
        Me.GroupControl7.Controls.Add(Me.tbMax)
        Me.GroupControl7.Controls.Add(Me.LabelControl21)
        Me.GroupControl7.Controls.Add(Me.tbMin)
        Me.GroupControl7.Controls.Add(Me.LabelControl20)
        Me.GroupControl7.Location = New System.Drawing.Point(255, 288)
        Me.GroupControl7.Name = "GroupControl7"
        Me.GroupControl7.Size = New System.Drawing.Size(200, 80)
        Me.GroupControl7.TabIndex = 33
        Me.GroupControl7.Text = "Filtered Data Range:"
        '
        'tbMax
        '
        Me.tbMax.EditValue = "1000.0"
        Me.tbMax.Location = New System.Drawing.Point(121, 41)
        Me.tbMax.Name = "tbMax"
        Me.tbMax.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.tbMax.Size = New System.Drawing.Size(61, 20)
        Me.tbMax.TabIndex = 51
        '
        'LabelControl21
        '
        Me.LabelControl21.Location = New System.Drawing.Point(93, 44)
        Me.LabelControl21.Name = "LabelControl21"
        Me.LabelControl21.Size = New System.Drawing.Size(27, 13)
        Me.LabelControl21.TabIndex = 50
        Me.LabelControl21.Text = "Max: "
        '
        'tbMin
        '
        Me.tbMin.EditValue = "0.0"
        Me.tbMin.Location = New System.Drawing.Point(37, 41)
        Me.tbMin.Name = "tbMin"
        Me.tbMin.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.tbMin.Size = New System.Drawing.Size(47, 20)
        Me.tbMin.TabIndex = 49
        '
        'LabelControl20
        '
        Me.LabelControl20.Location = New System.Drawing.Point(13, 44)
        Me.LabelControl20.Name = "LabelControl20"
        Me.LabelControl20.Size = New System.Drawing.Size(23, 13)
        Me.LabelControl20.TabIndex = 48
        Me.LabelControl20.Text = "Min: "
        '
        'cmdDelete
        '
        Me.cmdDelete.Location = New System.Drawing.Point(323, 533)
        Me.cmdDelete.Name = "cmdDelete"
        Me.cmdDelete.Size = New System.Drawing.Size(58, 23)
        Me.cmdDelete.TabIndex = 25
        Me.cmdDelete.Text = "Delete"
        '
        'GroupControl6
        '
        Me.GroupControl6.Controls.Add(Me.cboValues)
        Me.GroupControl6.Controls.Add(Me.cboFilter)
        Me.GroupControl6.Controls.Add(Me.cboFeature)
        Me.GroupControl6.Controls.Add(Me.LabelControl19)
        Me.GroupControl6.Controls.Add(Me.cboData)
        Me.GroupControl6.Controls.Add(Me.LabelControl18)
        Me.GroupControl6.Controls.Add(Me.cboStation)
        Me.GroupControl6.Controls.Add(Me.LabelControl17)
        Me.GroupControl6.Controls.Add(Me.LabelControl16)
        Me.GroupControl6.Controls.Add(Me.LabelControl15)
        Me.GroupControl6.Location = New System.Drawing.Point(255, 53)
        Me.GroupControl6.Name = "GroupControl6"
        Me.GroupControl6.Size = New System.Drawing.Size(200, 220)
        Me.GroupControl6.TabIndex = 32
        Me.GroupControl6.Text = "Column Settings:"
        '
        'cboValues
        '
        Me.cboValues.Location = New System.Drawing.Point(64, 181)
        Me.cboValues.Name = "cboValues"
        Me.cboValues.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.cboValues.Size = New System.Drawing.Size(118, 20)
        Me.cboValues.TabIndex = 57
        '
        'cboFilter
        '
        Me.cboFilter.Location = New System.Drawing.Point(64, 147)
        Me.cboFilter.Name = "cboFilter"
        Me.cboFilter.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.cboFilter.Size = New System.Drawing.Size(118, 20)
        Me.cboFilter.TabIndex = 56
        '
        'cboFeature
        '
        Me.cboFeature.Location = New System.Drawing.Point(64, 36)
        Me.cboFeature.Name = "cboFeature"
        Me.cboFeature.Properties.Appearance.BackColor = System.Drawing.SystemColors.Info
        Me.cboFeature.Properties.Appearance.Options.UseBackColor = True
        Me.cboFeature.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.cboFeature.Properties.NullText = ""
        Me.cboFeature.Properties.SearchMode = DevExpress.XtraEditors.Controls.SearchMode.OnlyInPopup
        Me.cboFeature.Size = New System.Drawing.Size(118, 20)
        Me.cboFeature.TabIndex = 18
        '
        'LabelControl19
        '
        Me.LabelControl19.Enabled = False
        Me.LabelControl19.Location = New System.Drawing.Point(28, 184)
        Me.LabelControl19.Name = "LabelControl19"
        Me.LabelControl19.Size = New System.Drawing.Size(30, 13)
        Me.LabelControl19.TabIndex = 55
        Me.LabelControl19.Text = "Value:"
        '
        'cboData
        '
        Me.cboData.Location = New System.Drawing.Point(64, 111)
        Me.cboData.Name = "cboData"
        Me.cboData.Properties.Appearance.BackColor = System.Drawing.SystemColors.Info
        Me.cboData.Properties.Appearance.Options.UseBackColor = True
        Me.cboData.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.cboData.Properties.NullText = ""
        Me.cboData.Properties.SearchMode = DevExpress.XtraEditors.Controls.SearchMode.OnlyInPopup
        Me.cboData.Size = New System.Drawing.Size(118, 20)
        Me.cboData.TabIndex = 19
        '
        'LabelControl18
        '
        Me.LabelControl18.Enabled = False
        Me.LabelControl18.Location = New System.Drawing.Point(27, 150)
        Me.LabelControl18.Name = "LabelControl18"
        Me.LabelControl18.Size = New System.Drawing.Size(31, 13)
        Me.LabelControl18.TabIndex = 53
        Me.LabelControl18.Text = "Filter: "
        '
        'cboStation
        '
        Me.cboStation.Location = New System.Drawing.Point(64, 74)
        Me.cboStation.Name = "cboStation"
        Me.cboStation.Properties.Appearance.BackColor = System.Drawing.SystemColors.Info
        Me.cboStation.Properties.Appearance.Options.UseBackColor = True
        Me.cboStation.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.cboStation.Properties.NullText = ""
        Me.cboStation.Properties.SearchMode = DevExpress.XtraEditors.Controls.SearchMode.OnlyInPopup
        Me.cboStation.Size = New System.Drawing.Size(118, 20)
        Me.cboStation.TabIndex = 18
        '
        'LabelControl17
        '
        Me.LabelControl17.Enabled = False
        Me.LabelControl17.Location = New System.Drawing.Point(28, 115)
        Me.LabelControl17.Name = "LabelControl17"
        Me.LabelControl17.Size = New System.Drawing.Size(30, 13)
        Me.LabelControl17.TabIndex = 51
        Me.LabelControl17.Text = "Data: "
        '
        'LabelControl16
        '
        Me.LabelControl16.Enabled = False
        Me.LabelControl16.Location = New System.Drawing.Point(17, 77)
        Me.LabelControl16.Name = "LabelControl16"
        Me.LabelControl16.Size = New System.Drawing.Size(41, 13)
        Me.LabelControl16.TabIndex = 49
        Me.LabelControl16.Text = "Station: "
        '
        'LabelControl15
        '
        Me.LabelControl15.Location = New System.Drawing.Point(13, 39)
        Me.LabelControl15.Name = "LabelControl15"
        Me.LabelControl15.Size = New System.Drawing.Size(45, 13)
        Me.LabelControl15.TabIndex = 47
        Me.LabelControl15.Text = "Feature: "
        '
        'cmdAdd
        '
        Me.cmdAdd.Location = New System.Drawing.Point(214, 533)
        Me.cmdAdd.Name = "cmdAdd"
        Me.cmdAdd.Size = New System.Drawing.Size(58, 23)
        Me.cmdAdd.TabIndex = 23
        Me.cmdAdd.Text = "Add"
        '
        'GroupControl5
        '
        Me.GroupControl5.Controls.Add(Me.cboObjLayer)
        Me.GroupControl5.Controls.Add(Me.LabelControl14)
        Me.GroupControl5.Controls.Add(Me.cboObjType)
        Me.GroupControl5.Controls.Add(Me.LabelControl13)
        Me.GroupControl5.Controls.Add(Me.tbObjSize)
        Me.GroupControl5.Controls.Add(Me.LabelControl12)
        Me.GroupControl5.Location = New System.Drawing.Point(16, 379)
        Me.GroupControl5.Name = "GroupControl5"
        Me.GroupControl5.Size = New System.Drawing.Size(226, 135)
        Me.GroupControl5.TabIndex = 31
        Me.GroupControl5.Text = "Object Settings:"
        '
        'cboObjLayer
        '
        Me.cboObjLayer.DefaultLayerName = ""
        Me.cboObjLayer.Location = New System.Drawing.Point(53, 96)
        Me.cboObjLayer.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.cboObjLayer.Name = "cboObjLayer"
        Me.cboObjLayer.Size = New System.Drawing.Size(151, 21)
        Me.cboObjLayer.TabIndex = 55
        '
        'LabelControl14
        '
        Me.LabelControl14.Location = New System.Drawing.Point(13, 100)
        Me.LabelControl14.Name = "LabelControl14"
        Me.LabelControl14.Size = New System.Drawing.Size(34, 13)
        Me.LabelControl14.TabIndex = 47
        Me.LabelControl14.Text = "Layer: "
        '
        'cboObjType
        '
        Me.cboObjType.Location = New System.Drawing.Point(53, 67)
        Me.cboObjType.Name = "cboObjType"
        Me.cboObjType.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.cboObjType.Size = New System.Drawing.Size(100, 20)
        Me.cboObjType.TabIndex = 46
        '
        'LabelControl13
        '
        Me.LabelControl13.Location = New System.Drawing.Point(16, 70)
        Me.LabelControl13.Name = "LabelControl13"
        Me.LabelControl13.Size = New System.Drawing.Size(31, 13)
        Me.LabelControl13.TabIndex = 13
        Me.LabelControl13.Text = "Type: "
        '
        'tbObjSize
        '
        Me.tbObjSize.EditValue = "0.01"
        Me.tbObjSize.Location = New System.Drawing.Point(53, 38)
        Me.tbObjSize.Name = "tbObjSize"
        Me.tbObjSize.Size = New System.Drawing.Size(76, 20)
        Me.tbObjSize.TabIndex = 12
        '
        'LabelControl12
        '
        Me.LabelControl12.Location = New System.Drawing.Point(21, 41)
        Me.LabelControl12.Name = "LabelControl12"
        Me.LabelControl12.Size = New System.Drawing.Size(26, 13)
        Me.LabelControl12.TabIndex = 2
        Me.LabelControl12.Text = "Size: "
        '
        'GroupControl2
        '
        Me.GroupControl2.Controls.Add(Me.TbMaxDist)
        Me.GroupControl2.Controls.Add(Me.LbMax)
        Me.GroupControl2.Controls.Add(Me.optStepGraph)
        Me.GroupControl2.Controls.Add(Me.opttpoint)
        Me.GroupControl2.Controls.Add(Me.optLog)
        Me.GroupControl2.Controls.Add(Me.optPoint)
        Me.GroupControl2.Controls.Add(Me.optBar)
        Me.GroupControl2.Controls.Add(Me.optLine)
        Me.GroupControl2.Location = New System.Drawing.Point(16, 224)
        Me.GroupControl2.Name = "GroupControl2"
        Me.GroupControl2.Size = New System.Drawing.Size(226, 144)
        Me.GroupControl2.TabIndex = 28
        Me.GroupControl2.Text = "Graph Type:"
        '
        'TbMaxDist
        '
        Me.TbMaxDist.EditValue = "0"
        Me.TbMaxDist.Enabled = False
        Me.TbMaxDist.Location = New System.Drawing.Point(141, 105)
        Me.TbMaxDist.Name = "TbMaxDist"
        Me.TbMaxDist.Size = New System.Drawing.Size(76, 20)
        Me.TbMaxDist.TabIndex = 11
        '
        'LbMax
        '
        Me.LbMax.Enabled = False
        Me.LbMax.Location = New System.Drawing.Point(12, 108)
        Me.LbMax.Name = "LbMax"
        Me.LbMax.Size = New System.Drawing.Size(122, 13)
        Me.LbMax.TabIndex = 10
        Me.LbMax.Text = "Line Graph max Distance:"
        '
        'optStepGraph
        '
        Me.optStepGraph.Location = New System.Drawing.Point(23, 70)
        Me.optStepGraph.Name = "optStepGraph"
        Me.optStepGraph.Properties.Caption = "Ste&p"
        Me.optStepGraph.Properties.CheckStyle = DevExpress.XtraEditors.Controls.CheckStyles.Radio
        Me.optStepGraph.Properties.RadioGroupIndex = 0
        Me.optStepGraph.Size = New System.Drawing.Size(45, 19)
        Me.optStepGraph.TabIndex = 9
        Me.optStepGraph.TabStop = False
        '
        'opttpoint
        '
        Me.opttpoint.Location = New System.Drawing.Point(141, 35)
        Me.opttpoint.Name = "opttpoint"
        Me.opttpoint.Properties.Caption = "&Point"
        Me.opttpoint.Properties.CheckStyle = DevExpress.XtraEditors.Controls.CheckStyles.Radio
        Me.opttpoint.Properties.RadioGroupIndex = 0
        Me.opttpoint.Size = New System.Drawing.Size(52, 19)
        Me.opttpoint.TabIndex = 8
        Me.opttpoint.TabStop = False
        '
        'optLog
        '
        Me.optLog.Location = New System.Drawing.Point(86, 70)
        Me.optLog.Name = "optLog"
        Me.optLog.Properties.Caption = "Lo&g"
        Me.optLog.Properties.CheckStyle = DevExpress.XtraEditors.Controls.CheckStyles.Radio
        Me.optLog.Properties.RadioGroupIndex = 0
        Me.optLog.Size = New System.Drawing.Size(41, 19)
        Me.optLog.TabIndex = 7
        Me.optLog.TabStop = False
        '
        'optPoint
        '
        Me.optPoint.Location = New System.Drawing.Point(141, 70)
        Me.optPoint.Name = "optPoint"
        Me.optPoint.Properties.Caption = "Clock"
        Me.optPoint.Properties.CheckStyle = DevExpress.XtraEditors.Controls.CheckStyles.Radio
        Me.optPoint.Properties.RadioGroupIndex = 0
        Me.optPoint.Size = New System.Drawing.Size(50, 19)
        Me.optPoint.TabIndex = 6
        Me.optPoint.TabStop = False
        '
        'optBar
        '
        Me.optBar.Location = New System.Drawing.Point(86, 35)
        Me.optBar.Name = "optBar"
        Me.optBar.Properties.Caption = "&Bar"
        Me.optBar.Properties.CheckStyle = DevExpress.XtraEditors.Controls.CheckStyles.Radio
        Me.optBar.Properties.RadioGroupIndex = 0
        Me.optBar.Size = New System.Drawing.Size(41, 19)
        Me.optBar.TabIndex = 5
        Me.optBar.TabStop = False
        '
        'optLine
        '
        Me.optLine.EditValue = True
        Me.optLine.Location = New System.Drawing.Point(23, 35)
        Me.optLine.Name = "optLine"
        Me.optLine.Properties.Caption = "&Line"
        Me.optLine.Properties.CheckStyle = DevExpress.XtraEditors.Controls.CheckStyles.Radio
        Me.optLine.Properties.RadioGroupIndex = 0
        Me.optLine.Size = New System.Drawing.Size(46, 19)
        Me.optLine.TabIndex = 4
        '
        'tbName
        '
        Me.tbName.Location = New System.Drawing.Point(295, 19)
        Me.tbName.Name = "tbName"
        Me.tbName.Properties.Appearance.BackColor = System.Drawing.SystemColors.Info
        Me.tbName.Properties.Appearance.Options.UseBackColor = True
        Me.tbName.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.tbName.Size = New System.Drawing.Size(160, 20)
        Me.tbName.TabIndex = 26
        '
        'LabelControl1
        '
        Me.LabelControl1.Location = New System.Drawing.Point(255, 22)
        Me.LabelControl1.Name = "LabelControl1"
        Me.LabelControl1.Size = New System.Drawing.Size(34, 13)
        Me.LabelControl1.TabIndex = 24
        Me.LabelControl1.Text = "Name: "
        '
        'GroupControl1
        '
        Me.GroupControl1.Controls.Add(Me.lstGV)
        Me.GroupControl1.Controls.Add(Me.CBShowAllGraphs)
        Me.GroupControl1.Controls.Add(Me.cbDrawGrid)
        Me.GroupControl1.Location = New System.Drawing.Point(16, 14)
        Me.GroupControl1.Name = "GroupControl1"
        Me.GroupControl1.Size = New System.Drawing.Size(226, 199)
        Me.GroupControl1.TabIndex = 22
        Me.GroupControl1.Text = "Graph View List"
        '
        'lstGV
        '
        Me.lstGV.Location = New System.Drawing.Point(7, 26)
        Me.lstGV.MainView = Me.lstGView
        Me.lstGV.Name = "lstGV"
        Me.lstGV.Size = New System.Drawing.Size(211, 122)
        Me.lstGV.TabIndex = 1
        Me.lstGV.ViewCollection.AddRange(New DevExpress.XtraGrid.Views.Base.BaseView() {Me.lstGView})
        '
        'lstGView
        '
        Me.lstGView.GridControl = Me.lstGV
        Me.lstGView.Name = "lstGView"
        Me.lstGView.OptionsView.ShowGroupPanel = False
        '
        'CBShowAllGraphs
        '
        Me.CBShowAllGraphs.Location = New System.Drawing.Point(25, 152)
        Me.CBShowAllGraphs.Name = "CBShowAllGraphs"
        Me.CBShowAllGraphs.Properties.Caption = "Show Only Used GraphViews"
        Me.CBShowAllGraphs.Size = New System.Drawing.Size(179, 19)
        Me.CBShowAllGraphs.TabIndex = 1
        '
        'cbDrawGrid
        '
        Me.cbDrawGrid.EditValue = True
        Me.cbDrawGrid.Location = New System.Drawing.Point(25, 177)
        Me.cbDrawGrid.Name = "cbDrawGrid"
        Me.cbDrawGrid.Properties.Caption = "Draw Grid"
        Me.cbDrawGrid.Size = New System.Drawing.Size(76, 19)
        Me.cbDrawGrid.TabIndex = 9
        '
        'GroupControl4
        '
        Me.GroupControl4.Controls.Add(Me.cbStaLocation)
        Me.GroupControl4.Controls.Add(Me.cbGridStaLayer)
        Me.GroupControl4.Controls.Add(Me.cbMinorGrid)
        Me.GroupControl4.Controls.Add(Me.cbMajorGrid)
        Me.GroupControl4.Controls.Add(Me.tbVerScale)
        Me.GroupControl4.Controls.Add(Me.tbGridStaTxtAng)
        Me.GroupControl4.Controls.Add(Me.LabelControl3)
        Me.GroupControl4.Controls.Add(Me.cbAutoScale)
        Me.GroupControl4.Controls.Add(Me.LabelControl25)
        Me.GroupControl4.Controls.Add(Me.tbGridStaTxtHt)
        Me.GroupControl4.Controls.Add(Me.LabelControl24)
        Me.GroupControl4.Controls.Add(Me.tbGridStaFont)
        Me.GroupControl4.Controls.Add(Me.LabelControl2)
        Me.GroupControl4.Controls.Add(Me.CMmdSpacing)
        Me.GroupControl4.Controls.Add(Me.cboYAxis)
        Me.GroupControl4.Controls.Add(Me.LabelControl11)
        Me.GroupControl4.Controls.Add(Me.cmdDatums)
        Me.GroupControl4.Controls.Add(Me.cbShowStations)
        Me.GroupControl4.Controls.Add(Me.tbMLProfText)
        Me.GroupControl4.Controls.Add(Me.tbUserDatum)
        Me.GroupControl4.Controls.Add(Me.LabelControl4)
        Me.GroupControl4.Controls.Add(Me.cbUserDatum)
        Me.GroupControl4.Controls.Add(Me.cbInvertY)
        Me.GroupControl4.Controls.Add(Me.tbHSpace)
        Me.GroupControl4.Controls.Add(Me.LabelControl9)
        Me.GroupControl4.Controls.Add(Me.tbVSpace)
        Me.GroupControl4.Controls.Add(Me.LabelControl6)
        Me.GroupControl4.Controls.Add(Me.LabelControl10)
        Me.GroupControl4.Controls.Add(Me.LabelControl8)
        Me.GroupControl4.Controls.Add(Me.LabelControl7)
        Me.GroupControl4.Controls.Add(Me.tbMinorGridLn)
        Me.GroupControl4.Controls.Add(Me.LabelControl5)
        Me.GroupControl4.Location = New System.Drawing.Point(467, 11)
        Me.GroupControl4.Name = "GroupControl4"
        Me.GroupControl4.Size = New System.Drawing.Size(228, 503)
        Me.GroupControl4.TabIndex = 30
        Me.GroupControl4.Text = "Grid Settings:"
        '
        'cbGridStaLayer
        '
        Me.cbGridStaLayer.DefaultLayerName = ""
        Me.cbGridStaLayer.Location = New System.Drawing.Point(11, 178)
        Me.cbGridStaLayer.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.cbGridStaLayer.Name = "cbGridStaLayer"
        Me.cbGridStaLayer.Size = New System.Drawing.Size(207, 21)
        Me.cbGridStaLayer.TabIndex = 56
        '
        'cbMinorGrid
        '
        Me.cbMinorGrid.DefaultLayerName = ""
        Me.cbMinorGrid.Location = New System.Drawing.Point(11, 132)
        Me.cbMinorGrid.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.cbMinorGrid.Name = "cbMinorGrid"
        Me.cbMinorGrid.Size = New System.Drawing.Size(207, 21)
        Me.cbMinorGrid.TabIndex = 55
        '
        'cbMajorGrid
        '
        Me.cbMajorGrid.DefaultLayerName = ""
        Me.cbMajorGrid.Location = New System.Drawing.Point(11, 89)
        Me.cbMajorGrid.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.cbMajorGrid.Name = "cbMajorGrid"
        Me.cbMajorGrid.Size = New System.Drawing.Size(207, 21)
        Me.cbMajorGrid.TabIndex = 54
        '
        'tbVerScale
        '
        Me.tbVerScale.EditValue = New Decimal(New Integer() {1, 0, 0, 0})
        Me.tbVerScale.Location = New System.Drawing.Point(158, 214)
        Me.tbVerScale.Name = "tbVerScale"
        Me.tbVerScale.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton()})
        Me.tbVerScale.Properties.MaxValue = New Decimal(New Integer() {250000, 0, 0, 0})
        Me.tbVerScale.Properties.MinValue = New Decimal(New Integer() {1, 0, 0, 65536})
        Me.tbVerScale.Size = New System.Drawing.Size(60, 20)
        Me.tbVerScale.TabIndex = 4
        Me.tbVerScale.Tag = "VerScale"
        '
        'tbGridStaTxtAng
        '
        Me.tbGridStaTxtAng.EditValue = "0"
        Me.tbGridStaTxtAng.Location = New System.Drawing.Point(158, 294)
        Me.tbGridStaTxtAng.Name = "tbGridStaTxtAng"
        Me.tbGridStaTxtAng.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.tbGridStaTxtAng.Size = New System.Drawing.Size(60, 20)
        Me.tbGridStaTxtAng.TabIndex = 53
        '
        'LabelControl3
        '
        Me.LabelControl3.Location = New System.Drawing.Point(85, 218)
        Me.LabelControl3.Name = "LabelControl3"
        Me.LabelControl3.Size = New System.Drawing.Size(67, 13)
        Me.LabelControl3.TabIndex = 3
        Me.LabelControl3.Text = "Vertical Scale:"
        '
        'cbAutoScale
        '
        Me.cbAutoScale.Location = New System.Drawing.Point(22, 215)
        Me.cbAutoScale.Name = "cbAutoScale"
        Me.cbAutoScale.Properties.Caption = "Auto"
        Me.cbAutoScale.Size = New System.Drawing.Size(49, 19)
        Me.cbAutoScale.TabIndex = 2
        '
        'LabelControl25
        '
        Me.LabelControl25.Location = New System.Drawing.Point(62, 297)
        Me.LabelControl25.Name = "LabelControl25"
        Me.LabelControl25.Size = New System.Drawing.Size(90, 13)
        Me.LabelControl25.TabIndex = 52
        Me.LabelControl25.Text = "Grid Station Angle:"
        '
        'tbGridStaTxtHt
        '
        Me.tbGridStaTxtHt.EditValue = "0.08"
        Me.tbGridStaTxtHt.Location = New System.Drawing.Point(158, 269)
        Me.tbGridStaTxtHt.Name = "tbGridStaTxtHt"
        Me.tbGridStaTxtHt.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.tbGridStaTxtHt.Size = New System.Drawing.Size(60, 20)
        Me.tbGridStaTxtHt.TabIndex = 51
        '
        'LabelControl24
        '
        Me.LabelControl24.Location = New System.Drawing.Point(45, 272)
        Me.LabelControl24.Name = "LabelControl24"
        Me.LabelControl24.Size = New System.Drawing.Size(107, 13)
        Me.LabelControl24.TabIndex = 50
        Me.LabelControl24.Text = "Gird Station Text Size:"
        '
        'tbGridStaFont
        '
        Me.tbGridStaFont.EditValue = "romans"
        Me.tbGridStaFont.Location = New System.Drawing.Point(158, 242)
        Me.tbGridStaFont.Name = "tbGridStaFont"
        Me.tbGridStaFont.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.tbGridStaFont.Size = New System.Drawing.Size(60, 20)
        Me.tbGridStaFont.TabIndex = 49
        '
        'LabelControl2
        '
        Me.LabelControl2.Location = New System.Drawing.Point(67, 243)
        Me.LabelControl2.Name = "LabelControl2"
        Me.LabelControl2.Size = New System.Drawing.Size(85, 13)
        Me.LabelControl2.TabIndex = 48
        Me.LabelControl2.Text = "Grid Station Font:"
        '
        'CMmdSpacing
        '
        Me.CMmdSpacing.Location = New System.Drawing.Point(5, 348)
        Me.CMmdSpacing.Name = "CMmdSpacing"
        Me.CMmdSpacing.Size = New System.Drawing.Size(20, 23)
        Me.CMmdSpacing.TabIndex = 47
        Me.CMmdSpacing.Text = "*"
        Me.CMmdSpacing.Visible = False
        '
        'cboYAxis
        '
        Me.cboYAxis.Location = New System.Drawing.Point(118, 474)
        Me.cboYAxis.Name = "cboYAxis"
        Me.cboYAxis.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.cboYAxis.Size = New System.Drawing.Size(100, 20)
        Me.cboYAxis.TabIndex = 45
        '
        'LabelControl11
        '
        Me.LabelControl11.Location = New System.Drawing.Point(45, 477)
        Me.LabelControl11.Name = "LabelControl11"
        Me.LabelControl11.Size = New System.Drawing.Size(67, 13)
        Me.LabelControl11.TabIndex = 44
        Me.LabelControl11.Text = "Y-Axis Labels:"
        '
        'cmdDatums
        '
        Me.cmdDatums.Location = New System.Drawing.Point(24, 424)
        Me.cmdDatums.Name = "cmdDatums"
        Me.cmdDatums.Size = New System.Drawing.Size(58, 20)
        Me.cmdDatums.TabIndex = 43
        Me.cmdDatums.Text = "Datums"
        '
        'cbShowStations
        '
        Me.cbShowStations.EditValue = True
        Me.cbShowStations.Location = New System.Drawing.Point(11, 25)
        Me.cbShowStations.Name = "cbShowStations"
        Me.cbShowStations.Properties.Caption = "Show Stations"
        Me.cbShowStations.Size = New System.Drawing.Size(94, 19)
        Me.cbShowStations.TabIndex = 5
        '
        'tbMLProfText
        '
        Me.tbMLProfText.Location = New System.Drawing.Point(158, 374)
        Me.tbMLProfText.Name = "tbMLProfText"
        Me.tbMLProfText.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.tbMLProfText.Size = New System.Drawing.Size(60, 20)
        Me.tbMLProfText.TabIndex = 8
        '
        'tbUserDatum
        '
        Me.tbUserDatum.EditValue = "0.0"
        Me.tbUserDatum.Location = New System.Drawing.Point(158, 401)
        Me.tbUserDatum.Name = "tbUserDatum"
        Me.tbUserDatum.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.tbUserDatum.Size = New System.Drawing.Size(60, 20)
        Me.tbUserDatum.TabIndex = 42
        '
        'LabelControl4
        '
        Me.LabelControl4.Location = New System.Drawing.Point(53, 378)
        Me.LabelControl4.Name = "LabelControl4"
        Me.LabelControl4.Size = New System.Drawing.Size(99, 13)
        Me.LabelControl4.TabIndex = 7
        Me.LabelControl4.Text = "MatchLine Text Size:"
        '
        'cbUserDatum
        '
        Me.cbUserDatum.Location = New System.Drawing.Point(27, 401)
        Me.cbUserDatum.Name = "cbUserDatum"
        Me.cbUserDatum.Properties.Caption = "User Datum Elevation:"
        Me.cbUserDatum.Size = New System.Drawing.Size(130, 19)
        Me.cbUserDatum.TabIndex = 41
        '
        'cbInvertY
        '
        Me.cbInvertY.Location = New System.Drawing.Point(22, 451)
        Me.cbInvertY.Name = "cbInvertY"
        Me.cbInvertY.Properties.Caption = "Invert Y Values"
        Me.cbInvertY.Size = New System.Drawing.Size(179, 19)
        Me.cbInvertY.TabIndex = 6
        '
        'tbHSpace
        '
        Me.tbHSpace.EditValue = "50"
        Me.tbHSpace.Location = New System.Drawing.Point(158, 348)
        Me.tbHSpace.Name = "tbHSpace"
        Me.tbHSpace.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.tbHSpace.Size = New System.Drawing.Size(60, 20)
        Me.tbHSpace.TabIndex = 40
        '
        'LabelControl9
        '
        Me.LabelControl9.Location = New System.Drawing.Point(36, 351)
        Me.LabelControl9.Name = "LabelControl9"
        Me.LabelControl9.Size = New System.Drawing.Size(116, 13)
        Me.LabelControl9.TabIndex = 39
        Me.LabelControl9.Text = "Minor Grid Hor. Spacing:"
        '
        'tbVSpace
        '
        Me.tbVSpace.EditValue = "10"
        Me.tbVSpace.Location = New System.Drawing.Point(158, 321)
        Me.tbVSpace.Name = "tbVSpace"
        Me.tbVSpace.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.tbVSpace.Size = New System.Drawing.Size(60, 20)
        Me.tbVSpace.TabIndex = 38
        '
        'LabelControl6
        '
        Me.LabelControl6.Location = New System.Drawing.Point(32, 324)
        Me.LabelControl6.Name = "LabelControl6"
        Me.LabelControl6.Size = New System.Drawing.Size(120, 13)
        Me.LabelControl6.TabIndex = 37
        Me.LabelControl6.Text = "Major Grid Vert. Spacing:"
        '
        'LabelControl10
        '
        Me.LabelControl10.Location = New System.Drawing.Point(15, 163)
        Me.LabelControl10.Name = "LabelControl10"
        Me.LabelControl10.Size = New System.Drawing.Size(90, 13)
        Me.LabelControl10.TabIndex = 19
        Me.LabelControl10.Text = "Grid Station Layer:"
        '
        'LabelControl8
        '
        Me.LabelControl8.Location = New System.Drawing.Point(15, 118)
        Me.LabelControl8.Name = "LabelControl8"
        Me.LabelControl8.Size = New System.Drawing.Size(82, 13)
        Me.LabelControl8.TabIndex = 14
        Me.LabelControl8.Text = "Minor Grid Layer:"
        '
        'LabelControl7
        '
        Me.LabelControl7.Location = New System.Drawing.Point(15, 72)
        Me.LabelControl7.Name = "LabelControl7"
        Me.LabelControl7.Size = New System.Drawing.Size(83, 13)
        Me.LabelControl7.TabIndex = 13
        Me.LabelControl7.Text = "Major Grid Layer:"
        '
        'tbMinorGridLn
        '
        Me.tbMinorGridLn.EditValue = New Decimal(New Integer() {1, 0, 0, 0})
        Me.tbMinorGridLn.Location = New System.Drawing.Point(101, 48)
        Me.tbMinorGridLn.Name = "tbMinorGridLn"
        Me.tbMinorGridLn.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton()})
        Me.tbMinorGridLn.Properties.MaxValue = New Decimal(New Integer() {9, 0, 0, 0})
        Me.tbMinorGridLn.Properties.MinValue = New Decimal(New Integer() {1, 0, 0, 0})
        Me.tbMinorGridLn.Size = New System.Drawing.Size(72, 20)
        Me.tbMinorGridLn.TabIndex = 9
        Me.tbMinorGridLn.Tag = "VerScale"
        '
        'LabelControl5
        '
        Me.LabelControl5.Location = New System.Drawing.Point(13, 51)
        Me.LabelControl5.Name = "LabelControl5"
        Me.LabelControl5.Size = New System.Drawing.Size(85, 13)
        Me.LabelControl5.TabIndex = 8
        Me.LabelControl5.Text = "# Minor Grid Line:"
        '
        'cboFilter1
        '
        Me.cboFilter1.Location = New System.Drawing.Point(104, 530)
        Me.cboFilter1.Name = "cboFilter1"
        Me.cboFilter1.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.cboFilter1.Properties.NullText = " "
        Me.cboFilter1.Properties.SearchMode = DevExpress.XtraEditors.Controls.SearchMode.OnlyInPopup
        Me.cboFilter1.Size = New System.Drawing.Size(118, 20)
        Me.cboFilter1.TabIndex = 36
        Me.cboFilter1.Visible = False
        '
        'cbStaLocation
        '
        Me.cbStaLocation.Location = New System.Drawing.Point(102, 25)
        Me.cbStaLocation.Name = "cbStaLocation"
        Me.cbStaLocation.Properties.Caption = "Stations Above Grid"
        Me.cbStaLocation.Size = New System.Drawing.Size(122, 19)
        Me.cbStaLocation.TabIndex = 57
        Me.cbStaLocation.Tag = "StaLocation"
        Me.cbStaLocation.ToolTip = "Place Stations on the top of the Profile Grid Exact placement can be changed using the grid station offset. Located on the Grid Text Tab."
        Me.cbStaLocation.ToolTipIconType = DevExpress.Utils.ToolTipIconType.Information
        Me.cbStaLocation.ToolTipTitle = "Grid Stations"
        '
        'frmGraphView
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(711, 566)
        Me.Controls.Add(Me.cboValues1)
        Me.Controls.Add(Me.cmdClose)
        Me.Controls.Add(Me.lblID)
        Me.Controls.Add(Me.GroupControl8)
        Me.Controls.Add(Me.cmdUpdate)
        Me.Controls.Add(Me.GroupControl7)
        Me.Controls.Add(Me.cmdDelete)
        Me.Controls.Add(Me.GroupControl6)
        Me.Controls.Add(Me.cmdAdd)
        Me.Controls.Add(Me.GroupControl5)
        Me.Controls.Add(Me.GroupControl2)
        Me.Controls.Add(Me.tbName)
        Me.Controls.Add(Me.LabelControl1)
        Me.Controls.Add(Me.GroupControl1)
        Me.Controls.Add(Me.GroupControl4)
        Me.Controls.Add(Me.cboFilter1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "frmGraphView"
        Me.Text = "Graph View Settings"
        CType(Me.cboValues1.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.lblID.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.GroupControl8, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupControl8.ResumeLayout(False)
        Me.GroupControl8.PerformLayout()
        CType(Me.tbActualMax.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.tbActualMin.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.GroupControl7, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupControl7.ResumeLayout(False)
        Me.GroupControl7.PerformLayout()
        CType(Me.tbMax.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.tbMin.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.GroupControl6, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupControl6.ResumeLayout(False)
        Me.GroupControl6.PerformLayout()
        CType(Me.cboValues.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cboFilter.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cboFeature.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cboData.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cboStation.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.GroupControl5, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupControl5.ResumeLayout(False)
        Me.GroupControl5.PerformLayout()
        CType(Me.cboObjType.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.tbObjSize.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.GroupControl2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupControl2.ResumeLayout(False)
        Me.GroupControl2.PerformLayout()
        CType(Me.TbMaxDist.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.optStepGraph.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.opttpoint.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.optLog.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.optPoint.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.optBar.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.optLine.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.tbName.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.GroupControl1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupControl1.ResumeLayout(False)
        CType(Me.lstGV, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.lstGView, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.CBShowAllGraphs.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cbDrawGrid.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.GroupControl4, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupControl4.ResumeLayout(False)
        Me.GroupControl4.PerformLayout()
        CType(Me.tbVerScale.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.tbGridStaTxtAng.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cbAutoScale.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.tbGridStaTxtHt.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.tbGridStaFont.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cboYAxis.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cbShowStations.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.tbMLProfText.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.tbUserDatum.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cbUserDatum.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cbInvertY.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.tbHSpace.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.tbVSpace.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.tbMinorGridLn.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cboFilter1.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cbStaLocation.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents cboValues1 As DevExpress.XtraEditors.LookUpEdit
    Friend WithEvents cmdClose As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents lblID As DevExpress.XtraEditors.TextEdit
    Friend WithEvents GroupControl8 As DevExpress.XtraEditors.GroupControl
    Friend WithEvents cmdCalc As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents TGBlock As DevExpress.XtraEditors.CheckButton
    Friend WithEvents tbActualMax As DevExpress.XtraEditors.TextEdit
    Friend WithEvents LabelControl23 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents tbActualMin As DevExpress.XtraEditors.TextEdit
    Friend WithEvents LabelControl22 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents cmdUpdate As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents GroupControl7 As DevExpress.XtraEditors.GroupControl
    Friend WithEvents tbMax As DevExpress.XtraEditors.TextEdit
    Friend WithEvents LabelControl21 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents tbMin As DevExpress.XtraEditors.TextEdit
    Friend WithEvents LabelControl20 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents cmdDelete As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents GroupControl6 As DevExpress.XtraEditors.GroupControl
    Friend WithEvents cboValues As DevExpress.XtraEditors.ComboBoxEdit
    Friend WithEvents cboFilter As DevExpress.XtraEditors.ComboBoxEdit
    Friend WithEvents cboFeature As DevExpress.XtraEditors.LookUpEdit
    Friend WithEvents LabelControl19 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents cboData As DevExpress.XtraEditors.LookUpEdit
    Friend WithEvents LabelControl18 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents cboStation As DevExpress.XtraEditors.LookUpEdit
    Friend WithEvents LabelControl17 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents LabelControl16 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents LabelControl15 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents cmdAdd As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents GroupControl5 As DevExpress.XtraEditors.GroupControl
    Friend WithEvents cboObjLayer As Layer_Ctrl
    Friend WithEvents LabelControl14 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents cboObjType As DevExpress.XtraEditors.ComboBoxEdit
    Friend WithEvents LabelControl13 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents tbObjSize As DevExpress.XtraEditors.TextEdit
    Friend WithEvents LabelControl12 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents GroupControl2 As DevExpress.XtraEditors.GroupControl
    Friend WithEvents TbMaxDist As DevExpress.XtraEditors.TextEdit
    Friend WithEvents LbMax As DevExpress.XtraEditors.LabelControl
    Friend WithEvents optStepGraph As DevExpress.XtraEditors.CheckEdit
    Friend WithEvents opttpoint As DevExpress.XtraEditors.CheckEdit
    Friend WithEvents optLog As DevExpress.XtraEditors.CheckEdit
    Friend WithEvents optPoint As DevExpress.XtraEditors.CheckEdit
    Friend WithEvents optBar As DevExpress.XtraEditors.CheckEdit
    Friend WithEvents optLine As DevExpress.XtraEditors.CheckEdit
    Friend WithEvents tbName As DevExpress.XtraEditors.TextEdit
    Friend WithEvents LabelControl1 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents GroupControl1 As DevExpress.XtraEditors.GroupControl
    Friend WithEvents lstGV As DevExpress.XtraGrid.GridControl
    Friend WithEvents lstGView As DevExpress.XtraGrid.Views.Grid.GridView
    Friend WithEvents CBShowAllGraphs As DevExpress.XtraEditors.CheckEdit
    Friend WithEvents cbDrawGrid As DevExpress.XtraEditors.CheckEdit
    Friend WithEvents GroupControl4 As DevExpress.XtraEditors.GroupControl
    Friend WithEvents cbGridStaLayer As Layer_Ctrl
    Friend WithEvents cbMinorGrid As Layer_Ctrl
    Friend WithEvents cbMajorGrid As Layer_Ctrl
    Friend WithEvents tbVerScale As DevExpress.XtraEditors.SpinEdit
    Friend WithEvents tbGridStaTxtAng As DevExpress.XtraEditors.TextEdit
    Friend WithEvents LabelControl3 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents cbAutoScale As DevExpress.XtraEditors.CheckEdit
    Friend WithEvents LabelControl25 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents tbGridStaTxtHt As DevExpress.XtraEditors.TextEdit
    Friend WithEvents LabelControl24 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents tbGridStaFont As DevExpress.XtraEditors.TextEdit
    Friend WithEvents LabelControl2 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents CMmdSpacing As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents cboYAxis As DevExpress.XtraEditors.ComboBoxEdit
    Friend WithEvents LabelControl11 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents cmdDatums As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents cbShowStations As DevExpress.XtraEditors.CheckEdit
    Friend WithEvents tbMLProfText As DevExpress.XtraEditors.TextEdit
    Friend WithEvents tbUserDatum As DevExpress.XtraEditors.TextEdit
    Friend WithEvents LabelControl4 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents cbUserDatum As DevExpress.XtraEditors.CheckEdit
    Friend WithEvents cbInvertY As DevExpress.XtraEditors.CheckEdit
    Friend WithEvents tbHSpace As DevExpress.XtraEditors.TextEdit
    Friend WithEvents LabelControl9 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents tbVSpace As DevExpress.XtraEditors.TextEdit
    Friend WithEvents LabelControl6 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents LabelControl10 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents LabelControl8 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents LabelControl7 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents tbMinorGridLn As DevExpress.XtraEditors.SpinEdit
    Friend WithEvents LabelControl5 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents cboFilter1 As DevExpress.XtraEditors.LookUpEdit
    Friend WithEvents cbStaLocation As DevExpress.XtraEditors.CheckEdit
End Class
