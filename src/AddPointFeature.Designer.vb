Partial Class AddPointFeature
    Inherits DevExpress.XtraEditors.XtraForm

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.btnAdd = New DevExpress.XtraEditors.SimpleButton()
        Me.tbAttribute15 = New DevExpress.XtraEditors.TextEdit()
        Me.lblAttribute15 = New DevExpress.XtraEditors.LabelControl()
        Me.tbAttribute14 = New DevExpress.XtraEditors.TextEdit()
        Me.lblAttribute14 = New DevExpress.XtraEditors.LabelControl()
        Me.tbAttribute13 = New DevExpress.XtraEditors.TextEdit()
        Me.lblAttribute13 = New DevExpress.XtraEditors.LabelControl()
        Me.tbAttribute12 = New DevExpress.XtraEditors.TextEdit()
        Me.lblAttribute12 = New DevExpress.XtraEditors.LabelControl()
        Me.tbAttribute11 = New DevExpress.XtraEditors.TextEdit()
        Me.lblAttribute11 = New DevExpress.XtraEditors.LabelControl()
        Me.tbAttribute10 = New DevExpress.XtraEditors.TextEdit()
        Me.lblAttribute10 = New DevExpress.XtraEditors.LabelControl()
        Me.tbAttribute9 = New DevExpress.XtraEditors.TextEdit()
        Me.lblAttribute9 = New DevExpress.XtraEditors.LabelControl()
        Me.tbAttribute8 = New DevExpress.XtraEditors.TextEdit()
        Me.lblAttribute8 = New DevExpress.XtraEditors.LabelControl()
        Me.tbEndSta = New DevExpress.XtraEditors.TextEdit()
        Me.tbAttribute7 = New DevExpress.XtraEditors.TextEdit()
        Me.lblEndSta = New DevExpress.XtraEditors.LabelControl()
        Me.lblAttribute7 = New DevExpress.XtraEditors.LabelControl()
        Me.tbAttribute5 = New DevExpress.XtraEditors.TextEdit()
        Me.tbBegSta = New DevExpress.XtraEditors.TextEdit()
        Me.tbAttribute1 = New DevExpress.XtraEditors.TextEdit()
        Me.lblAttribute6 = New DevExpress.XtraEditors.LabelControl()
        Me.lblBegSta = New DevExpress.XtraEditors.LabelControl()
        Me.lblAttribute1 = New DevExpress.XtraEditors.LabelControl()
        Me.tbAttribute6 = New DevExpress.XtraEditors.TextEdit()
        Me.tbAttribute3 = New DevExpress.XtraEditors.TextEdit()
        Me.tbBegMea = New DevExpress.XtraEditors.TextEdit()
        Me.tbEndMea = New DevExpress.XtraEditors.TextEdit()
        Me.lblAttribute5 = New DevExpress.XtraEditors.LabelControl()
        Me.tbAttribute2 = New DevExpress.XtraEditors.TextEdit()
        Me.lblAttribute3 = New DevExpress.XtraEditors.LabelControl()
        Me.lblBegMea = New DevExpress.XtraEditors.LabelControl()
        Me.lblAttribute2 = New DevExpress.XtraEditors.LabelControl()
        Me.lblEndMea = New DevExpress.XtraEditors.LabelControl()
        Me.PanelControl1 = New DevExpress.XtraEditors.PanelControl()
        Me.lblAID = New DevExpress.XtraEditors.LabelControl()
        Me.tbAID = New DevExpress.XtraEditors.TextEdit()
        Me.PanelControl2 = New DevExpress.XtraEditors.PanelControl()
        Me.cboAttribute6 = New DevExpress.XtraEditors.ComboBoxEdit()
        Me.cboAttribute5 = New DevExpress.XtraEditors.ComboBoxEdit()
        Me.cboAttribute16 = New DevExpress.XtraEditors.ComboBoxEdit()
        Me.cboAttribute17 = New DevExpress.XtraEditors.ComboBoxEdit()
        Me.cboAttribute18 = New DevExpress.XtraEditors.ComboBoxEdit()
        Me.cboAttribute19 = New DevExpress.XtraEditors.ComboBoxEdit()
        Me.cboAttribute2 = New DevExpress.XtraEditors.ComboBoxEdit()
        Me.cboAttribute3 = New DevExpress.XtraEditors.ComboBoxEdit()
        Me.cboAttribute4 = New DevExpress.XtraEditors.ComboBoxEdit()
        Me.cboAttribute7 = New DevExpress.XtraEditors.ComboBoxEdit()
        Me.cboAttribute8 = New DevExpress.XtraEditors.ComboBoxEdit()
        Me.cboAttribute9 = New DevExpress.XtraEditors.ComboBoxEdit()
        Me.cboAttribute10 = New DevExpress.XtraEditors.ComboBoxEdit()
        Me.cboAttribute11 = New DevExpress.XtraEditors.ComboBoxEdit()
        Me.cboAttribute12 = New DevExpress.XtraEditors.ComboBoxEdit()
        Me.cboAttribute13 = New DevExpress.XtraEditors.ComboBoxEdit()
        Me.cboAttribute14 = New DevExpress.XtraEditors.ComboBoxEdit()
        Me.cboAttribute15 = New DevExpress.XtraEditors.ComboBoxEdit()
        Me.cboAttribute1 = New DevExpress.XtraEditors.ComboBoxEdit()
        Me.cboAttribute0 = New DevExpress.XtraEditors.ComboBoxEdit()
        Me.tbAttribute19 = New DevExpress.XtraEditors.TextEdit()
        Me.lblAttribute19 = New DevExpress.XtraEditors.LabelControl()
        Me.tbAttribute18 = New DevExpress.XtraEditors.TextEdit()
        Me.lblAttribute18 = New DevExpress.XtraEditors.LabelControl()
        Me.tbAttribute17 = New DevExpress.XtraEditors.TextEdit()
        Me.lblAttribute17 = New DevExpress.XtraEditors.LabelControl()
        Me.tbAttribute16 = New DevExpress.XtraEditors.TextEdit()
        Me.lblAttribute16 = New DevExpress.XtraEditors.LabelControl()
        Me.tbAttribute4 = New DevExpress.XtraEditors.TextEdit()
        Me.tbAttribute0 = New DevExpress.XtraEditors.TextEdit()
        Me.lblAttribute4 = New DevExpress.XtraEditors.LabelControl()
        Me.lblAttribute0 = New DevExpress.XtraEditors.LabelControl()
        Me.lblCat = New DevExpress.XtraEditors.LabelControl()
        Me.lblCategory = New DevExpress.XtraEditors.LabelControl()
        Me.lblTableName = New DevExpress.XtraEditors.LabelControl()
        Me.lblTabName = New DevExpress.XtraEditors.LabelControl()
        Me.lblAcceptsNumOnly = New DevExpress.XtraEditors.LabelControl()
        Me.lblNotReqText = New DevExpress.XtraEditors.LabelControl()
        Me.lblReqText = New DevExpress.XtraEditors.LabelControl()
        Me.lblReqColor = New DevExpress.XtraEditors.LabelControl()
        Me.lblNotReqColor = New DevExpress.XtraEditors.LabelControl()
        CType(Me.tbAttribute15.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.tbAttribute14.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.tbAttribute13.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.tbAttribute12.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.tbAttribute11.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.tbAttribute10.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.tbAttribute9.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.tbAttribute8.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.tbEndSta.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.tbAttribute7.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.tbAttribute5.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.tbBegSta.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.tbAttribute1.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.tbAttribute6.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.tbAttribute3.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.tbBegMea.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.tbEndMea.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.tbAttribute2.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PanelControl1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.PanelControl1.SuspendLayout()
        CType(Me.tbAID.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PanelControl2, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.PanelControl2.SuspendLayout()
        CType(Me.cboAttribute6.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cboAttribute5.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cboAttribute16.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cboAttribute17.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cboAttribute18.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cboAttribute19.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cboAttribute2.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cboAttribute3.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cboAttribute4.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cboAttribute7.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cboAttribute8.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cboAttribute9.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cboAttribute10.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cboAttribute11.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cboAttribute12.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cboAttribute13.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cboAttribute14.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cboAttribute15.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cboAttribute1.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cboAttribute0.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.tbAttribute19.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.tbAttribute18.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.tbAttribute17.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.tbAttribute16.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.tbAttribute4.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.tbAttribute0.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'btnAdd
        '
        Me.btnAdd.Location = New System.Drawing.Point(333, 270)
        Me.btnAdd.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.btnAdd.Name = "btnAdd"
        Me.btnAdd.Size = New System.Drawing.Size(303, 19)
        Me.btnAdd.TabIndex = 0
        Me.btnAdd.Text = "Add New Record"
        '
        'tbAttribute15
        '
        Me.tbAttribute15.Location = New System.Drawing.Point(482, 141)
        Me.tbAttribute15.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.tbAttribute15.Name = "tbAttribute15"
        Me.tbAttribute15.Size = New System.Drawing.Size(146, 20)
        Me.tbAttribute15.TabIndex = 20
        Me.tbAttribute15.Visible = False
        '
        'lblAttribute15
        '
        Me.lblAttribute15.Location = New System.Drawing.Point(483, 128)
        Me.lblAttribute15.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.lblAttribute15.Name = "lblAttribute15"
        Me.lblAttribute15.Size = New System.Drawing.Size(0, 13)
        Me.lblAttribute15.TabIndex = 89
        Me.lblAttribute15.Visible = False
        '
        'tbAttribute14
        '
        Me.tbAttribute14.Location = New System.Drawing.Point(325, 141)
        Me.tbAttribute14.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.tbAttribute14.Name = "tbAttribute14"
        Me.tbAttribute14.Size = New System.Drawing.Size(146, 20)
        Me.tbAttribute14.TabIndex = 19
        Me.tbAttribute14.Visible = False
        '
        'lblAttribute14
        '
        Me.lblAttribute14.Location = New System.Drawing.Point(325, 128)
        Me.lblAttribute14.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.lblAttribute14.Name = "lblAttribute14"
        Me.lblAttribute14.Size = New System.Drawing.Size(0, 13)
        Me.lblAttribute14.TabIndex = 88
        Me.lblAttribute14.Visible = False
        '
        'tbAttribute13
        '
        Me.tbAttribute13.Location = New System.Drawing.Point(168, 141)
        Me.tbAttribute13.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.tbAttribute13.Name = "tbAttribute13"
        Me.tbAttribute13.Size = New System.Drawing.Size(146, 20)
        Me.tbAttribute13.TabIndex = 18
        Me.tbAttribute13.Visible = False
        '
        'lblAttribute13
        '
        Me.lblAttribute13.Location = New System.Drawing.Point(169, 128)
        Me.lblAttribute13.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.lblAttribute13.Name = "lblAttribute13"
        Me.lblAttribute13.Size = New System.Drawing.Size(0, 13)
        Me.lblAttribute13.TabIndex = 87
        Me.lblAttribute13.Visible = False
        '
        'tbAttribute12
        '
        Me.tbAttribute12.Location = New System.Drawing.Point(11, 141)
        Me.tbAttribute12.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.tbAttribute12.Name = "tbAttribute12"
        Me.tbAttribute12.Size = New System.Drawing.Size(146, 20)
        Me.tbAttribute12.TabIndex = 17
        Me.tbAttribute12.Visible = False
        '
        'lblAttribute12
        '
        Me.lblAttribute12.Location = New System.Drawing.Point(11, 128)
        Me.lblAttribute12.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.lblAttribute12.Name = "lblAttribute12"
        Me.lblAttribute12.Size = New System.Drawing.Size(0, 13)
        Me.lblAttribute12.TabIndex = 86
        Me.lblAttribute12.Visible = False
        '
        'tbAttribute11
        '
        Me.tbAttribute11.Location = New System.Drawing.Point(482, 101)
        Me.tbAttribute11.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.tbAttribute11.Name = "tbAttribute11"
        Me.tbAttribute11.Size = New System.Drawing.Size(146, 20)
        Me.tbAttribute11.TabIndex = 16
        Me.tbAttribute11.Visible = False
        '
        'lblAttribute11
        '
        Me.lblAttribute11.Location = New System.Drawing.Point(483, 88)
        Me.lblAttribute11.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.lblAttribute11.Name = "lblAttribute11"
        Me.lblAttribute11.Size = New System.Drawing.Size(0, 13)
        Me.lblAttribute11.TabIndex = 84
        Me.lblAttribute11.Visible = False
        '
        'tbAttribute10
        '
        Me.tbAttribute10.Location = New System.Drawing.Point(325, 101)
        Me.tbAttribute10.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.tbAttribute10.Name = "tbAttribute10"
        Me.tbAttribute10.Size = New System.Drawing.Size(146, 20)
        Me.tbAttribute10.TabIndex = 15
        Me.tbAttribute10.Visible = False
        '
        'lblAttribute10
        '
        Me.lblAttribute10.Location = New System.Drawing.Point(325, 88)
        Me.lblAttribute10.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.lblAttribute10.Name = "lblAttribute10"
        Me.lblAttribute10.Size = New System.Drawing.Size(0, 13)
        Me.lblAttribute10.TabIndex = 83
        Me.lblAttribute10.Visible = False
        '
        'tbAttribute9
        '
        Me.tbAttribute9.Location = New System.Drawing.Point(168, 101)
        Me.tbAttribute9.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.tbAttribute9.Name = "tbAttribute9"
        Me.tbAttribute9.Size = New System.Drawing.Size(146, 20)
        Me.tbAttribute9.TabIndex = 14
        Me.tbAttribute9.Visible = False
        '
        'lblAttribute9
        '
        Me.lblAttribute9.Location = New System.Drawing.Point(169, 88)
        Me.lblAttribute9.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.lblAttribute9.Name = "lblAttribute9"
        Me.lblAttribute9.Size = New System.Drawing.Size(0, 13)
        Me.lblAttribute9.TabIndex = 82
        Me.lblAttribute9.Visible = False
        '
        'tbAttribute8
        '
        Me.tbAttribute8.Location = New System.Drawing.Point(11, 101)
        Me.tbAttribute8.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.tbAttribute8.Name = "tbAttribute8"
        Me.tbAttribute8.Size = New System.Drawing.Size(146, 20)
        Me.tbAttribute8.TabIndex = 13
        Me.tbAttribute8.Visible = False
        '
        'lblAttribute8
        '
        Me.lblAttribute8.Location = New System.Drawing.Point(11, 88)
        Me.lblAttribute8.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.lblAttribute8.Name = "lblAttribute8"
        Me.lblAttribute8.Size = New System.Drawing.Size(0, 13)
        Me.lblAttribute8.TabIndex = 81
        Me.lblAttribute8.Visible = False
        '
        'tbEndSta
        '
        Me.tbEndSta.Location = New System.Drawing.Point(15, 99)
        Me.tbEndSta.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.tbEndSta.Name = "tbEndSta"
        Me.tbEndSta.Properties.Mask.MaskType = DevExpress.XtraEditors.Mask.MaskType.Numeric
        Me.tbEndSta.Size = New System.Drawing.Size(113, 20)
        Me.tbEndSta.TabIndex = 2
        Me.tbEndSta.Tag = ""
        '
        'tbAttribute7
        '
        Me.tbAttribute7.Location = New System.Drawing.Point(482, 60)
        Me.tbAttribute7.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.tbAttribute7.Name = "tbAttribute7"
        Me.tbAttribute7.Size = New System.Drawing.Size(146, 20)
        Me.tbAttribute7.TabIndex = 12
        Me.tbAttribute7.Visible = False
        '
        'lblEndSta
        '
        Me.lblEndSta.Location = New System.Drawing.Point(16, 86)
        Me.lblEndSta.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.lblEndSta.Name = "lblEndSta"
        Me.lblEndSta.Size = New System.Drawing.Size(61, 13)
        Me.lblEndSta.TabIndex = 80
        Me.lblEndSta.Text = "End Station*"
        '
        'lblAttribute7
        '
        Me.lblAttribute7.Location = New System.Drawing.Point(483, 47)
        Me.lblAttribute7.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.lblAttribute7.Name = "lblAttribute7"
        Me.lblAttribute7.Size = New System.Drawing.Size(0, 13)
        Me.lblAttribute7.TabIndex = 79
        Me.lblAttribute7.Visible = False
        '
        'tbAttribute5
        '
        Me.tbAttribute5.Location = New System.Drawing.Point(168, 60)
        Me.tbAttribute5.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.tbAttribute5.Name = "tbAttribute5"
        Me.tbAttribute5.Size = New System.Drawing.Size(146, 20)
        Me.tbAttribute5.TabIndex = 11
        Me.tbAttribute5.Visible = False
        '
        'tbBegSta
        '
        Me.tbBegSta.Location = New System.Drawing.Point(15, 59)
        Me.tbBegSta.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.tbBegSta.Name = "tbBegSta"
        Me.tbBegSta.Properties.Mask.MaskType = DevExpress.XtraEditors.Mask.MaskType.Numeric
        Me.tbBegSta.Size = New System.Drawing.Size(113, 20)
        Me.tbBegSta.TabIndex = 1
        Me.tbBegSta.Tag = ""
        '
        'tbAttribute1
        '
        Me.tbAttribute1.Location = New System.Drawing.Point(168, 20)
        Me.tbAttribute1.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.tbAttribute1.Name = "tbAttribute1"
        Me.tbAttribute1.Size = New System.Drawing.Size(146, 20)
        Me.tbAttribute1.TabIndex = 6
        Me.tbAttribute1.Visible = False
        '
        'lblAttribute6
        '
        Me.lblAttribute6.Location = New System.Drawing.Point(325, 47)
        Me.lblAttribute6.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.lblAttribute6.Name = "lblAttribute6"
        Me.lblAttribute6.Size = New System.Drawing.Size(0, 13)
        Me.lblAttribute6.TabIndex = 78
        Me.lblAttribute6.Visible = False
        '
        'lblBegSta
        '
        Me.lblBegSta.Location = New System.Drawing.Point(16, 46)
        Me.lblBegSta.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.lblBegSta.Name = "lblBegSta"
        Me.lblBegSta.Size = New System.Drawing.Size(69, 13)
        Me.lblBegSta.TabIndex = 77
        Me.lblBegSta.Text = "Begin Station*"
        '
        'lblAttribute1
        '
        Me.lblAttribute1.Location = New System.Drawing.Point(168, 6)
        Me.lblAttribute1.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.lblAttribute1.Name = "lblAttribute1"
        Me.lblAttribute1.Size = New System.Drawing.Size(0, 13)
        Me.lblAttribute1.TabIndex = 76
        Me.lblAttribute1.Visible = False
        '
        'tbAttribute6
        '
        Me.tbAttribute6.Location = New System.Drawing.Point(325, 59)
        Me.tbAttribute6.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.tbAttribute6.Name = "tbAttribute6"
        Me.tbAttribute6.Size = New System.Drawing.Size(146, 20)
        Me.tbAttribute6.TabIndex = 10
        Me.tbAttribute6.Visible = False
        '
        'tbAttribute3
        '
        Me.tbAttribute3.Location = New System.Drawing.Point(482, 20)
        Me.tbAttribute3.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.tbAttribute3.Name = "tbAttribute3"
        Me.tbAttribute3.Size = New System.Drawing.Size(146, 20)
        Me.tbAttribute3.TabIndex = 8
        Me.tbAttribute3.Visible = False
        '
        'tbBegMea
        '
        Me.tbBegMea.Location = New System.Drawing.Point(16, 141)
        Me.tbBegMea.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.tbBegMea.Name = "tbBegMea"
        Me.tbBegMea.Properties.Mask.MaskType = DevExpress.XtraEditors.Mask.MaskType.Numeric
        Me.tbBegMea.Size = New System.Drawing.Size(112, 20)
        Me.tbBegMea.TabIndex = 3
        Me.tbBegMea.Tag = ""
        '
        'tbEndMea
        '
        Me.tbEndMea.Location = New System.Drawing.Point(16, 180)
        Me.tbEndMea.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.tbEndMea.Name = "tbEndMea"
        Me.tbEndMea.Properties.Mask.MaskType = DevExpress.XtraEditors.Mask.MaskType.Numeric
        Me.tbEndMea.Size = New System.Drawing.Size(112, 20)
        Me.tbEndMea.TabIndex = 4
        Me.tbEndMea.Tag = ""
        '
        'lblAttribute5
        '
        Me.lblAttribute5.Location = New System.Drawing.Point(168, 47)
        Me.lblAttribute5.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.lblAttribute5.Name = "lblAttribute5"
        Me.lblAttribute5.Size = New System.Drawing.Size(0, 13)
        Me.lblAttribute5.TabIndex = 68
        Me.lblAttribute5.Visible = False
        '
        'tbAttribute2
        '
        Me.tbAttribute2.Location = New System.Drawing.Point(325, 20)
        Me.tbAttribute2.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.tbAttribute2.Name = "tbAttribute2"
        Me.tbAttribute2.Size = New System.Drawing.Size(146, 20)
        Me.tbAttribute2.TabIndex = 7
        Me.tbAttribute2.Visible = False
        '
        'lblAttribute3
        '
        Me.lblAttribute3.Location = New System.Drawing.Point(482, 6)
        Me.lblAttribute3.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.lblAttribute3.Name = "lblAttribute3"
        Me.lblAttribute3.Size = New System.Drawing.Size(0, 13)
        Me.lblAttribute3.TabIndex = 66
        Me.lblAttribute3.Visible = False
        '
        'lblBegMea
        '
        Me.lblBegMea.Location = New System.Drawing.Point(16, 128)
        Me.lblBegMea.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.lblBegMea.Name = "lblBegMea"
        Me.lblBegMea.Size = New System.Drawing.Size(76, 13)
        Me.lblBegMea.TabIndex = 63
        Me.lblBegMea.Text = "Begin Measure*"
        '
        'lblAttribute2
        '
        Me.lblAttribute2.Location = New System.Drawing.Point(325, 6)
        Me.lblAttribute2.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.lblAttribute2.Name = "lblAttribute2"
        Me.lblAttribute2.Size = New System.Drawing.Size(0, 13)
        Me.lblAttribute2.TabIndex = 59
        Me.lblAttribute2.Visible = False
        '
        'lblEndMea
        '
        Me.lblEndMea.Location = New System.Drawing.Point(16, 167)
        Me.lblEndMea.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.lblEndMea.Name = "lblEndMea"
        Me.lblEndMea.Size = New System.Drawing.Size(68, 13)
        Me.lblEndMea.TabIndex = 60
        Me.lblEndMea.Text = "End Measure*"
        '
        'PanelControl1
        '
        Me.PanelControl1.Controls.Add(Me.lblAID)
        Me.PanelControl1.Controls.Add(Me.lblEndMea)
        Me.PanelControl1.Controls.Add(Me.tbAID)
        Me.PanelControl1.Controls.Add(Me.lblBegMea)
        Me.PanelControl1.Controls.Add(Me.tbEndMea)
        Me.PanelControl1.Controls.Add(Me.tbBegMea)
        Me.PanelControl1.Controls.Add(Me.lblBegSta)
        Me.PanelControl1.Controls.Add(Me.tbBegSta)
        Me.PanelControl1.Controls.Add(Me.lblEndSta)
        Me.PanelControl1.Controls.Add(Me.tbEndSta)
        Me.PanelControl1.Location = New System.Drawing.Point(10, 46)
        Me.PanelControl1.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.PanelControl1.Name = "PanelControl1"
        Me.PanelControl1.Size = New System.Drawing.Size(150, 216)
        Me.PanelControl1.TabIndex = 90
        '
        'lblAID
        '
        Me.lblAID.Location = New System.Drawing.Point(15, 6)
        Me.lblAID.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.lblAID.Name = "lblAID"
        Me.lblAID.Size = New System.Drawing.Size(18, 13)
        Me.lblAID.TabIndex = 55
        Me.lblAID.Text = "AID"
        '
        'tbAID
        '
        Me.tbAID.Enabled = False
        Me.tbAID.Location = New System.Drawing.Point(15, 20)
        Me.tbAID.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.tbAID.Name = "tbAID"
        Me.tbAID.Size = New System.Drawing.Size(113, 20)
        Me.tbAID.TabIndex = 50
        Me.tbAID.Tag = ""
        '
        'PanelControl2
        '
        Me.PanelControl2.Controls.Add(Me.cboAttribute6)
        Me.PanelControl2.Controls.Add(Me.cboAttribute5)
        Me.PanelControl2.Controls.Add(Me.cboAttribute16)
        Me.PanelControl2.Controls.Add(Me.cboAttribute17)
        Me.PanelControl2.Controls.Add(Me.cboAttribute18)
        Me.PanelControl2.Controls.Add(Me.cboAttribute19)
        Me.PanelControl2.Controls.Add(Me.cboAttribute2)
        Me.PanelControl2.Controls.Add(Me.cboAttribute3)
        Me.PanelControl2.Controls.Add(Me.cboAttribute4)
        Me.PanelControl2.Controls.Add(Me.cboAttribute7)
        Me.PanelControl2.Controls.Add(Me.cboAttribute8)
        Me.PanelControl2.Controls.Add(Me.cboAttribute9)
        Me.PanelControl2.Controls.Add(Me.cboAttribute10)
        Me.PanelControl2.Controls.Add(Me.cboAttribute11)
        Me.PanelControl2.Controls.Add(Me.cboAttribute12)
        Me.PanelControl2.Controls.Add(Me.cboAttribute13)
        Me.PanelControl2.Controls.Add(Me.cboAttribute14)
        Me.PanelControl2.Controls.Add(Me.cboAttribute15)
        Me.PanelControl2.Controls.Add(Me.cboAttribute1)
        Me.PanelControl2.Controls.Add(Me.cboAttribute0)
        Me.PanelControl2.Controls.Add(Me.tbAttribute19)
        Me.PanelControl2.Controls.Add(Me.lblAttribute19)
        Me.PanelControl2.Controls.Add(Me.tbAttribute18)
        Me.PanelControl2.Controls.Add(Me.lblAttribute18)
        Me.PanelControl2.Controls.Add(Me.tbAttribute17)
        Me.PanelControl2.Controls.Add(Me.lblAttribute17)
        Me.PanelControl2.Controls.Add(Me.tbAttribute16)
        Me.PanelControl2.Controls.Add(Me.lblAttribute16)
        Me.PanelControl2.Controls.Add(Me.tbAttribute4)
        Me.PanelControl2.Controls.Add(Me.tbAttribute0)
        Me.PanelControl2.Controls.Add(Me.lblAttribute4)
        Me.PanelControl2.Controls.Add(Me.lblAttribute2)
        Me.PanelControl2.Controls.Add(Me.lblAttribute3)
        Me.PanelControl2.Controls.Add(Me.lblAttribute0)
        Me.PanelControl2.Controls.Add(Me.tbAttribute2)
        Me.PanelControl2.Controls.Add(Me.lblAttribute5)
        Me.PanelControl2.Controls.Add(Me.tbAttribute3)
        Me.PanelControl2.Controls.Add(Me.tbAttribute15)
        Me.PanelControl2.Controls.Add(Me.tbAttribute6)
        Me.PanelControl2.Controls.Add(Me.lblAttribute15)
        Me.PanelControl2.Controls.Add(Me.lblAttribute1)
        Me.PanelControl2.Controls.Add(Me.tbAttribute14)
        Me.PanelControl2.Controls.Add(Me.lblAttribute6)
        Me.PanelControl2.Controls.Add(Me.lblAttribute14)
        Me.PanelControl2.Controls.Add(Me.tbAttribute1)
        Me.PanelControl2.Controls.Add(Me.tbAttribute13)
        Me.PanelControl2.Controls.Add(Me.tbAttribute5)
        Me.PanelControl2.Controls.Add(Me.lblAttribute13)
        Me.PanelControl2.Controls.Add(Me.lblAttribute7)
        Me.PanelControl2.Controls.Add(Me.tbAttribute12)
        Me.PanelControl2.Controls.Add(Me.tbAttribute7)
        Me.PanelControl2.Controls.Add(Me.lblAttribute12)
        Me.PanelControl2.Controls.Add(Me.lblAttribute8)
        Me.PanelControl2.Controls.Add(Me.tbAttribute11)
        Me.PanelControl2.Controls.Add(Me.tbAttribute8)
        Me.PanelControl2.Controls.Add(Me.lblAttribute11)
        Me.PanelControl2.Controls.Add(Me.lblAttribute9)
        Me.PanelControl2.Controls.Add(Me.tbAttribute10)
        Me.PanelControl2.Controls.Add(Me.tbAttribute9)
        Me.PanelControl2.Controls.Add(Me.lblAttribute10)
        Me.PanelControl2.Location = New System.Drawing.Point(165, 46)
        Me.PanelControl2.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.PanelControl2.Name = "PanelControl2"
        Me.PanelControl2.Size = New System.Drawing.Size(639, 216)
        Me.PanelControl2.TabIndex = 91
        '
        'cboAttribute6
        '
        Me.cboAttribute6.Location = New System.Drawing.Point(325, 59)
        Me.cboAttribute6.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.cboAttribute6.Name = "cboAttribute6"
        Me.cboAttribute6.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.cboAttribute6.Properties.TextEditStyle = DevExpress.XtraEditors.Controls.TextEditStyles.DisableTextEditor
        Me.cboAttribute6.Size = New System.Drawing.Size(146, 20)
        Me.cboAttribute6.TabIndex = 114
        Me.cboAttribute6.Visible = False
        '
        'cboAttribute5
        '
        Me.cboAttribute5.Location = New System.Drawing.Point(168, 60)
        Me.cboAttribute5.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.cboAttribute5.Name = "cboAttribute5"
        Me.cboAttribute5.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.cboAttribute5.Properties.TextEditStyle = DevExpress.XtraEditors.Controls.TextEditStyles.DisableTextEditor
        Me.cboAttribute5.Size = New System.Drawing.Size(146, 20)
        Me.cboAttribute5.TabIndex = 115
        Me.cboAttribute5.Visible = False
        '
        'cboAttribute16
        '
        Me.cboAttribute16.Location = New System.Drawing.Point(11, 178)
        Me.cboAttribute16.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.cboAttribute16.Name = "cboAttribute16"
        Me.cboAttribute16.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.cboAttribute16.Properties.TextEditStyle = DevExpress.XtraEditors.Controls.TextEditStyles.DisableTextEditor
        Me.cboAttribute16.Size = New System.Drawing.Size(146, 20)
        Me.cboAttribute16.TabIndex = 122
        Me.cboAttribute16.Visible = False
        '
        'cboAttribute17
        '
        Me.cboAttribute17.Location = New System.Drawing.Point(168, 178)
        Me.cboAttribute17.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.cboAttribute17.Name = "cboAttribute17"
        Me.cboAttribute17.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.cboAttribute17.Properties.TextEditStyle = DevExpress.XtraEditors.Controls.TextEditStyles.DisableTextEditor
        Me.cboAttribute17.Size = New System.Drawing.Size(146, 20)
        Me.cboAttribute17.TabIndex = 121
        Me.cboAttribute17.Visible = False
        '
        'cboAttribute18
        '
        Me.cboAttribute18.Location = New System.Drawing.Point(325, 178)
        Me.cboAttribute18.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.cboAttribute18.Name = "cboAttribute18"
        Me.cboAttribute18.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.cboAttribute18.Properties.TextEditStyle = DevExpress.XtraEditors.Controls.TextEditStyles.DisableTextEditor
        Me.cboAttribute18.Size = New System.Drawing.Size(146, 20)
        Me.cboAttribute18.TabIndex = 120
        Me.cboAttribute18.Visible = False
        '
        'cboAttribute19
        '
        Me.cboAttribute19.Location = New System.Drawing.Point(482, 178)
        Me.cboAttribute19.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.cboAttribute19.Name = "cboAttribute19"
        Me.cboAttribute19.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.cboAttribute19.Properties.TextEditStyle = DevExpress.XtraEditors.Controls.TextEditStyles.DisableTextEditor
        Me.cboAttribute19.Size = New System.Drawing.Size(146, 20)
        Me.cboAttribute19.TabIndex = 119
        Me.cboAttribute19.Visible = False
        '
        'cboAttribute2
        '
        Me.cboAttribute2.Location = New System.Drawing.Point(325, 20)
        Me.cboAttribute2.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.cboAttribute2.Name = "cboAttribute2"
        Me.cboAttribute2.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.cboAttribute2.Properties.TextEditStyle = DevExpress.XtraEditors.Controls.TextEditStyles.DisableTextEditor
        Me.cboAttribute2.Size = New System.Drawing.Size(146, 20)
        Me.cboAttribute2.TabIndex = 118
        Me.cboAttribute2.Visible = False
        '
        'cboAttribute3
        '
        Me.cboAttribute3.Location = New System.Drawing.Point(482, 20)
        Me.cboAttribute3.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.cboAttribute3.Name = "cboAttribute3"
        Me.cboAttribute3.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.cboAttribute3.Properties.TextEditStyle = DevExpress.XtraEditors.Controls.TextEditStyles.DisableTextEditor
        Me.cboAttribute3.Size = New System.Drawing.Size(146, 20)
        Me.cboAttribute3.TabIndex = 117
        Me.cboAttribute3.Visible = False
        '
        'cboAttribute4
        '
        Me.cboAttribute4.Location = New System.Drawing.Point(12, 60)
        Me.cboAttribute4.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.cboAttribute4.Name = "cboAttribute4"
        Me.cboAttribute4.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.cboAttribute4.Properties.TextEditStyle = DevExpress.XtraEditors.Controls.TextEditStyles.DisableTextEditor
        Me.cboAttribute4.Size = New System.Drawing.Size(146, 20)
        Me.cboAttribute4.TabIndex = 116
        Me.cboAttribute4.Visible = False
        '
        'cboAttribute7
        '
        Me.cboAttribute7.Location = New System.Drawing.Point(482, 59)
        Me.cboAttribute7.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.cboAttribute7.Name = "cboAttribute7"
        Me.cboAttribute7.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.cboAttribute7.Properties.TextEditStyle = DevExpress.XtraEditors.Controls.TextEditStyles.DisableTextEditor
        Me.cboAttribute7.Size = New System.Drawing.Size(146, 20)
        Me.cboAttribute7.TabIndex = 113
        Me.cboAttribute7.Visible = False
        '
        'cboAttribute8
        '
        Me.cboAttribute8.Location = New System.Drawing.Point(11, 101)
        Me.cboAttribute8.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.cboAttribute8.Name = "cboAttribute8"
        Me.cboAttribute8.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.cboAttribute8.Properties.TextEditStyle = DevExpress.XtraEditors.Controls.TextEditStyles.DisableTextEditor
        Me.cboAttribute8.Size = New System.Drawing.Size(146, 20)
        Me.cboAttribute8.TabIndex = 112
        Me.cboAttribute8.Visible = False
        '
        'cboAttribute9
        '
        Me.cboAttribute9.Location = New System.Drawing.Point(168, 101)
        Me.cboAttribute9.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.cboAttribute9.Name = "cboAttribute9"
        Me.cboAttribute9.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.cboAttribute9.Properties.TextEditStyle = DevExpress.XtraEditors.Controls.TextEditStyles.DisableTextEditor
        Me.cboAttribute9.Size = New System.Drawing.Size(146, 20)
        Me.cboAttribute9.TabIndex = 111
        Me.cboAttribute9.Visible = False
        '
        'cboAttribute10
        '
        Me.cboAttribute10.Location = New System.Drawing.Point(325, 101)
        Me.cboAttribute10.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.cboAttribute10.Name = "cboAttribute10"
        Me.cboAttribute10.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.cboAttribute10.Properties.TextEditStyle = DevExpress.XtraEditors.Controls.TextEditStyles.DisableTextEditor
        Me.cboAttribute10.Size = New System.Drawing.Size(146, 20)
        Me.cboAttribute10.TabIndex = 110
        Me.cboAttribute10.Visible = False
        '
        'cboAttribute11
        '
        Me.cboAttribute11.Location = New System.Drawing.Point(482, 101)
        Me.cboAttribute11.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.cboAttribute11.Name = "cboAttribute11"
        Me.cboAttribute11.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.cboAttribute11.Properties.TextEditStyle = DevExpress.XtraEditors.Controls.TextEditStyles.DisableTextEditor
        Me.cboAttribute11.Size = New System.Drawing.Size(146, 20)
        Me.cboAttribute11.TabIndex = 109
        Me.cboAttribute11.Visible = False
        '
        'cboAttribute12
        '
        Me.cboAttribute12.Location = New System.Drawing.Point(11, 141)
        Me.cboAttribute12.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.cboAttribute12.Name = "cboAttribute12"
        Me.cboAttribute12.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.cboAttribute12.Properties.TextEditStyle = DevExpress.XtraEditors.Controls.TextEditStyles.DisableTextEditor
        Me.cboAttribute12.Size = New System.Drawing.Size(146, 20)
        Me.cboAttribute12.TabIndex = 108
        Me.cboAttribute12.Visible = False
        '
        'cboAttribute13
        '
        Me.cboAttribute13.Location = New System.Drawing.Point(168, 141)
        Me.cboAttribute13.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.cboAttribute13.Name = "cboAttribute13"
        Me.cboAttribute13.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.cboAttribute13.Properties.TextEditStyle = DevExpress.XtraEditors.Controls.TextEditStyles.DisableTextEditor
        Me.cboAttribute13.Size = New System.Drawing.Size(146, 20)
        Me.cboAttribute13.TabIndex = 107
        Me.cboAttribute13.Visible = False
        '
        'cboAttribute14
        '
        Me.cboAttribute14.Location = New System.Drawing.Point(325, 141)
        Me.cboAttribute14.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.cboAttribute14.Name = "cboAttribute14"
        Me.cboAttribute14.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.cboAttribute14.Properties.TextEditStyle = DevExpress.XtraEditors.Controls.TextEditStyles.DisableTextEditor
        Me.cboAttribute14.Size = New System.Drawing.Size(146, 20)
        Me.cboAttribute14.TabIndex = 106
        Me.cboAttribute14.Visible = False
        '
        'cboAttribute15
        '
        Me.cboAttribute15.Location = New System.Drawing.Point(482, 141)
        Me.cboAttribute15.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.cboAttribute15.Name = "cboAttribute15"
        Me.cboAttribute15.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.cboAttribute15.Properties.TextEditStyle = DevExpress.XtraEditors.Controls.TextEditStyles.DisableTextEditor
        Me.cboAttribute15.Size = New System.Drawing.Size(146, 20)
        Me.cboAttribute15.TabIndex = 105
        Me.cboAttribute15.Visible = False
        '
        'cboAttribute1
        '
        Me.cboAttribute1.Location = New System.Drawing.Point(168, 20)
        Me.cboAttribute1.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.cboAttribute1.Name = "cboAttribute1"
        Me.cboAttribute1.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.cboAttribute1.Properties.TextEditStyle = DevExpress.XtraEditors.Controls.TextEditStyles.DisableTextEditor
        Me.cboAttribute1.Size = New System.Drawing.Size(146, 20)
        Me.cboAttribute1.TabIndex = 104
        Me.cboAttribute1.Visible = False
        '
        'cboAttribute0
        '
        Me.cboAttribute0.Location = New System.Drawing.Point(11, 20)
        Me.cboAttribute0.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.cboAttribute0.Name = "cboAttribute0"
        Me.cboAttribute0.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.cboAttribute0.Properties.TextEditStyle = DevExpress.XtraEditors.Controls.TextEditStyles.DisableTextEditor
        Me.cboAttribute0.Size = New System.Drawing.Size(146, 20)
        Me.cboAttribute0.TabIndex = 101
        Me.cboAttribute0.Visible = False
        '
        'tbAttribute19
        '
        Me.tbAttribute19.Location = New System.Drawing.Point(482, 178)
        Me.tbAttribute19.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.tbAttribute19.Name = "tbAttribute19"
        Me.tbAttribute19.Size = New System.Drawing.Size(146, 20)
        Me.tbAttribute19.TabIndex = 24
        Me.tbAttribute19.Visible = False
        '
        'lblAttribute19
        '
        Me.lblAttribute19.Location = New System.Drawing.Point(483, 165)
        Me.lblAttribute19.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.lblAttribute19.Name = "lblAttribute19"
        Me.lblAttribute19.Size = New System.Drawing.Size(0, 13)
        Me.lblAttribute19.TabIndex = 103
        Me.lblAttribute19.Visible = False
        '
        'tbAttribute18
        '
        Me.tbAttribute18.Location = New System.Drawing.Point(325, 178)
        Me.tbAttribute18.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.tbAttribute18.Name = "tbAttribute18"
        Me.tbAttribute18.Size = New System.Drawing.Size(146, 20)
        Me.tbAttribute18.TabIndex = 23
        Me.tbAttribute18.Visible = False
        '
        'lblAttribute18
        '
        Me.lblAttribute18.Location = New System.Drawing.Point(325, 165)
        Me.lblAttribute18.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.lblAttribute18.Name = "lblAttribute18"
        Me.lblAttribute18.Size = New System.Drawing.Size(0, 13)
        Me.lblAttribute18.TabIndex = 102
        Me.lblAttribute18.Visible = False
        '
        'tbAttribute17
        '
        Me.tbAttribute17.Location = New System.Drawing.Point(168, 178)
        Me.tbAttribute17.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.tbAttribute17.Name = "tbAttribute17"
        Me.tbAttribute17.Size = New System.Drawing.Size(146, 20)
        Me.tbAttribute17.TabIndex = 22
        Me.tbAttribute17.Visible = False
        '
        'lblAttribute17
        '
        Me.lblAttribute17.Location = New System.Drawing.Point(169, 165)
        Me.lblAttribute17.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.lblAttribute17.Name = "lblAttribute17"
        Me.lblAttribute17.Size = New System.Drawing.Size(0, 13)
        Me.lblAttribute17.TabIndex = 101
        Me.lblAttribute17.Visible = False
        '
        'tbAttribute16
        '
        Me.tbAttribute16.Location = New System.Drawing.Point(11, 178)
        Me.tbAttribute16.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.tbAttribute16.Name = "tbAttribute16"
        Me.tbAttribute16.Size = New System.Drawing.Size(146, 20)
        Me.tbAttribute16.TabIndex = 21
        Me.tbAttribute16.Visible = False
        '
        'lblAttribute16
        '
        Me.lblAttribute16.Location = New System.Drawing.Point(11, 165)
        Me.lblAttribute16.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.lblAttribute16.Name = "lblAttribute16"
        Me.lblAttribute16.Size = New System.Drawing.Size(0, 13)
        Me.lblAttribute16.TabIndex = 100
        Me.lblAttribute16.Visible = False
        '
        'tbAttribute4
        '
        Me.tbAttribute4.Location = New System.Drawing.Point(11, 60)
        Me.tbAttribute4.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.tbAttribute4.Name = "tbAttribute4"
        Me.tbAttribute4.Size = New System.Drawing.Size(146, 20)
        Me.tbAttribute4.TabIndex = 9
        Me.tbAttribute4.Visible = False
        '
        'tbAttribute0
        '
        Me.tbAttribute0.Location = New System.Drawing.Point(11, 20)
        Me.tbAttribute0.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.tbAttribute0.Name = "tbAttribute0"
        Me.tbAttribute0.Size = New System.Drawing.Size(146, 20)
        Me.tbAttribute0.TabIndex = 5
        Me.tbAttribute0.Visible = False
        '
        'lblAttribute4
        '
        Me.lblAttribute4.Location = New System.Drawing.Point(11, 47)
        Me.lblAttribute4.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.lblAttribute4.Name = "lblAttribute4"
        Me.lblAttribute4.Size = New System.Drawing.Size(0, 13)
        Me.lblAttribute4.TabIndex = 95
        Me.lblAttribute4.Visible = False
        '
        'lblAttribute0
        '
        Me.lblAttribute0.Location = New System.Drawing.Point(11, 6)
        Me.lblAttribute0.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.lblAttribute0.Name = "lblAttribute0"
        Me.lblAttribute0.Size = New System.Drawing.Size(0, 13)
        Me.lblAttribute0.TabIndex = 94
        Me.lblAttribute0.Visible = False
        '
        'lblCat
        '
        Me.lblCat.Location = New System.Drawing.Point(177, 20)
        Me.lblCat.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.lblCat.Name = "lblCat"
        Me.lblCat.Size = New System.Drawing.Size(49, 13)
        Me.lblCat.TabIndex = 92
        Me.lblCat.Text = "Category:"
        '
        'lblCategory
        '
        Me.lblCategory.Appearance.Font = New System.Drawing.Font("Tahoma", 7.8!, System.Drawing.FontStyle.Bold)
        Me.lblCategory.AutoSizeMode = DevExpress.XtraEditors.LabelAutoSizeMode.None
        Me.lblCategory.Location = New System.Drawing.Point(229, 20)
        Me.lblCategory.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.lblCategory.Name = "lblCategory"
        Me.lblCategory.Size = New System.Drawing.Size(250, 13)
        Me.lblCategory.TabIndex = 93
        '
        'lblTableName
        '
        Me.lblTableName.Appearance.Font = New System.Drawing.Font("Tahoma", 7.8!, System.Drawing.FontStyle.Bold)
        Me.lblTableName.AutoSizeMode = DevExpress.XtraEditors.LabelAutoSizeMode.None
        Me.lblTableName.Location = New System.Drawing.Point(560, 20)
        Me.lblTableName.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.lblTableName.Name = "lblTableName"
        Me.lblTableName.Size = New System.Drawing.Size(233, 13)
        Me.lblTableName.TabIndex = 95
        '
        'lblTabName
        '
        Me.lblTabName.Location = New System.Drawing.Point(493, 20)
        Me.lblTabName.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.lblTabName.Name = "lblTabName"
        Me.lblTabName.Size = New System.Drawing.Size(60, 13)
        Me.lblTabName.TabIndex = 94
        Me.lblTabName.Text = "Table Name:"
        '
        'lblAcceptsNumOnly
        '
        Me.lblAcceptsNumOnly.AutoSizeMode = DevExpress.XtraEditors.LabelAutoSizeMode.None
        Me.lblAcceptsNumOnly.Location = New System.Drawing.Point(651, 262)
        Me.lblAcceptsNumOnly.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.lblAcceptsNumOnly.Name = "lblAcceptsNumOnly"
        Me.lblAcceptsNumOnly.Size = New System.Drawing.Size(127, 13)
        Me.lblAcceptsNumOnly.TabIndex = 96
        Me.lblAcceptsNumOnly.Text = "* Accepts Numbers Only"
        '
        'lblNotReqText
        '
        Me.lblNotReqText.Location = New System.Drawing.Point(729, 279)
        Me.lblNotReqText.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.lblNotReqText.Name = "lblNotReqText"
        Me.lblNotReqText.Size = New System.Drawing.Size(63, 13)
        Me.lblNotReqText.TabIndex = 100
        Me.lblNotReqText.Text = "Not Required"
        Me.lblNotReqText.Visible = False
        '
        'lblReqText
        '
        Me.lblReqText.Location = New System.Drawing.Point(664, 279)
        Me.lblReqText.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.lblReqText.Name = "lblReqText"
        Me.lblReqText.Size = New System.Drawing.Size(43, 13)
        Me.lblReqText.TabIndex = 99
        Me.lblReqText.Text = "Required"
        Me.lblReqText.Visible = False
        '
        'lblReqColor
        '
        Me.lblReqColor.Appearance.BackColor = System.Drawing.Color.LightSalmon
        Me.lblReqColor.AutoSizeMode = DevExpress.XtraEditors.LabelAutoSizeMode.None
        Me.lblReqColor.Location = New System.Drawing.Point(650, 279)
        Me.lblReqColor.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.lblReqColor.Name = "lblReqColor"
        Me.lblReqColor.Size = New System.Drawing.Size(14, 13)
        Me.lblReqColor.TabIndex = 98
        Me.lblReqColor.Visible = False
        '
        'lblNotReqColor
        '
        Me.lblNotReqColor.Appearance.BackColor = System.Drawing.Color.LightGreen
        Me.lblNotReqColor.AutoSizeMode = DevExpress.XtraEditors.LabelAutoSizeMode.None
        Me.lblNotReqColor.Location = New System.Drawing.Point(715, 279)
        Me.lblNotReqColor.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.lblNotReqColor.Name = "lblNotReqColor"
        Me.lblNotReqColor.Size = New System.Drawing.Size(14, 13)
        Me.lblNotReqColor.TabIndex = 97
        Me.lblNotReqColor.Visible = False
        '
        'AddPointFeature
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(807, 296)
        Me.Controls.Add(Me.lblNotReqText)
        Me.Controls.Add(Me.lblReqText)
        Me.Controls.Add(Me.lblReqColor)
        Me.Controls.Add(Me.lblNotReqColor)
        Me.Controls.Add(Me.lblAcceptsNumOnly)
        Me.Controls.Add(Me.lblTableName)
        Me.Controls.Add(Me.lblTabName)
        Me.Controls.Add(Me.lblCategory)
        Me.Controls.Add(Me.lblCat)
        Me.Controls.Add(Me.PanelControl2)
        Me.Controls.Add(Me.PanelControl1)
        Me.Controls.Add(Me.btnAdd)
        Me.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.Name = "AddPointFeature"
        Me.Text = "Add New Feature Row"
        CType(Me.tbAttribute15.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.tbAttribute14.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.tbAttribute13.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.tbAttribute12.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.tbAttribute11.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.tbAttribute10.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.tbAttribute9.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.tbAttribute8.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.tbEndSta.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.tbAttribute7.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.tbAttribute5.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.tbBegSta.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.tbAttribute1.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.tbAttribute6.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.tbAttribute3.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.tbBegMea.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.tbEndMea.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.tbAttribute2.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PanelControl1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.PanelControl1.ResumeLayout(False)
        Me.PanelControl1.PerformLayout()
        CType(Me.tbAID.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PanelControl2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.PanelControl2.ResumeLayout(False)
        Me.PanelControl2.PerformLayout()
        CType(Me.cboAttribute6.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cboAttribute5.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cboAttribute16.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cboAttribute17.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cboAttribute18.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cboAttribute19.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cboAttribute2.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cboAttribute3.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cboAttribute4.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cboAttribute7.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cboAttribute8.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cboAttribute9.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cboAttribute10.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cboAttribute11.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cboAttribute12.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cboAttribute13.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cboAttribute14.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cboAttribute15.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cboAttribute1.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cboAttribute0.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.tbAttribute19.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.tbAttribute18.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.tbAttribute17.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.tbAttribute16.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.tbAttribute4.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.tbAttribute0.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
