Partial Class NewAlignment
    Inherits DevExpress.XtraEditors.XtraForm

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim EditorButtonImageOptions1 As DevExpress.XtraEditors.Controls.EditorButtonImageOptions = New DevExpress.XtraEditors.Controls.EditorButtonImageOptions()
        Dim SerializableAppearanceObject1 As DevExpress.Utils.SerializableAppearanceObject = New DevExpress.Utils.SerializableAppearanceObject()
        Dim SerializableAppearanceObject2 As DevExpress.Utils.SerializableAppearanceObject = New DevExpress.Utils.SerializableAppearanceObject()
        Dim SerializableAppearanceObject3 As DevExpress.Utils.SerializableAppearanceObject = New DevExpress.Utils.SerializableAppearanceObject()
        Dim SerializableAppearanceObject4 As DevExpress.Utils.SerializableAppearanceObject = New DevExpress.Utils.SerializableAppearanceObject()
        Dim EditorButtonImageOptions2 As DevExpress.XtraEditors.Controls.EditorButtonImageOptions = New DevExpress.XtraEditors.Controls.EditorButtonImageOptions()
        Dim SerializableAppearanceObject5 As DevExpress.Utils.SerializableAppearanceObject = New DevExpress.Utils.SerializableAppearanceObject()
        Dim SerializableAppearanceObject6 As DevExpress.Utils.SerializableAppearanceObject = New DevExpress.Utils.SerializableAppearanceObject()
        Dim SerializableAppearanceObject7 As DevExpress.Utils.SerializableAppearanceObject = New DevExpress.Utils.SerializableAppearanceObject()
        Dim SerializableAppearanceObject8 As DevExpress.Utils.SerializableAppearanceObject = New DevExpress.Utils.SerializableAppearanceObject()
        Dim EditorButtonImageOptions3 As DevExpress.XtraEditors.Controls.EditorButtonImageOptions = New DevExpress.XtraEditors.Controls.EditorButtonImageOptions()
        Dim SerializableAppearanceObject9 As DevExpress.Utils.SerializableAppearanceObject = New DevExpress.Utils.SerializableAppearanceObject()
        Dim SerializableAppearanceObject10 As DevExpress.Utils.SerializableAppearanceObject = New DevExpress.Utils.SerializableAppearanceObject()
        Dim SerializableAppearanceObject11 As DevExpress.Utils.SerializableAppearanceObject = New DevExpress.Utils.SerializableAppearanceObject()
        Dim SerializableAppearanceObject12 As DevExpress.Utils.SerializableAppearanceObject = New DevExpress.Utils.SerializableAppearanceObject()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(NewAlignment))
        Me.PanelControl1 = New DevExpress.XtraEditors.PanelControl()
        Me.GroupControl5 = New DevExpress.XtraEditors.GroupControl()
        Me.cbDesignator = New DevExpress.XtraEditors.ComboBoxEdit()
        Me.lblParent = New DevExpress.XtraEditors.LabelControl()
        Me.CboAlignments = New DevExpress.XtraEditors.LookUpEdit()
        Me.chkInterstate = New DevExpress.XtraEditors.CheckEdit()
        Me.cbLineType = New DevExpress.XtraEditors.ComboBoxEdit()
        Me.LabelControl5 = New DevExpress.XtraEditors.LabelControl()
        Me.cbProductType = New DevExpress.XtraEditors.ComboBoxEdit()
        Me.LabelControl3 = New DevExpress.XtraEditors.LabelControl()
        Me.LabelControl2 = New DevExpress.XtraEditors.LabelControl()
        Me.cbRouteType = New DevExpress.XtraEditors.ComboBoxEdit()
        Me.LabelControl9 = New DevExpress.XtraEditors.LabelControl()
        Me.GrpStationType = New DevExpress.XtraEditors.GroupControl()
        Me.obHorizontal = New DevExpress.XtraEditors.CheckEdit()
        Me.obSlope = New DevExpress.XtraEditors.CheckEdit()
        Me.lblsavedfile = New DevExpress.XtraEditors.LabelControl()
        Me.GroupControl4 = New DevExpress.XtraEditors.GroupControl()
        Me.CblessthanDegree = New DevExpress.XtraEditors.CheckEdit()
        Me.SpinEdit1 = New DevExpress.XtraEditors.SpinEdit()
        Me.LabelControl6 = New DevExpress.XtraEditors.LabelControl()
        Me.GroupControl3 = New DevExpress.XtraEditors.GroupControl()
        Me.ddMaterials = New DevExpress.XtraEditors.DropDownButton()
        Me.PopupMenu1 = New DevExpress.XtraBars.PopupMenu(Me.components)
        Me.btnDefault = New DevExpress.XtraBars.BarButtonItem()
        Me.BtnEditMaterials = New DevExpress.XtraBars.BarButtonItem()
        Me.BarManager1 = New DevExpress.XtraBars.BarManager(Me.components)
        Me.barDockControlTop = New DevExpress.XtraBars.BarDockControl()
        Me.barDockControlBottom = New DevExpress.XtraBars.BarDockControl()
        Me.barDockControlLeft = New DevExpress.XtraBars.BarDockControl()
        Me.barDockControlRight = New DevExpress.XtraBars.BarDockControl()
        Me.LUMatdesc = New DevExpress.XtraEditors.LookUpEdit()
        Me.CmdSelect = New DevExpress.XtraEditors.SimpleButton()
        Me.GroupControl2 = New DevExpress.XtraEditors.GroupControl()
        Me.LabelControl1 = New DevExpress.XtraEditors.LabelControl()
        Me.tbDesc = New DevExpress.XtraEditors.MemoEdit()
        Me.tbName = New DevExpress.XtraEditors.TextEdit()
        Me.LabelControl4 = New DevExpress.XtraEditors.LabelControl()
        Me.GroupControl1 = New DevExpress.XtraEditors.GroupControl()
        Me.Tbbsstation1 = New DevExpress.XtraEditors.SpinEdit()
        Me.LabelControl10 = New DevExpress.XtraEditors.LabelControl()
        Me.LabelControl11 = New DevExpress.XtraEditors.LabelControl()
        Me.TbBSstation2 = New DevExpress.XtraEditors.TextEdit()
        Me.Tbbstation1 = New DevExpress.XtraEditors.SpinEdit()
        Me.lblmeasure = New DevExpress.XtraEditors.LabelControl()
        Me.TbBegMp = New DevExpress.XtraEditors.SpinEdit()
        Me.LabelControl8 = New DevExpress.XtraEditors.LabelControl()
        Me.LabelControl7 = New DevExpress.XtraEditors.LabelControl()
        Me.TbBstation2 = New DevExpress.XtraEditors.TextEdit()
        Me.DxErrorProvider1 = New DevExpress.XtraEditors.DXErrorProvider.DXErrorProvider(Me.components)
        Me.ToolTipController1 = New DevExpress.Utils.ToolTipController(Me.components)
        Me.ImageList1 = New System.Windows.Forms.ImageList(Me.components)
        CType(Me.PanelControl1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.PanelControl1.SuspendLayout()
        CType(Me.GroupControl5, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupControl5.SuspendLayout()
        CType(Me.cbDesignator.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.CboAlignments.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.chkInterstate.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cbLineType.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cbProductType.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cbRouteType.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.GrpStationType, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GrpStationType.SuspendLayout()
        CType(Me.obHorizontal.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.obSlope.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.GroupControl4, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupControl4.SuspendLayout()
        CType(Me.CblessthanDegree.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.SpinEdit1.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.GroupControl3, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupControl3.SuspendLayout()
        CType(Me.PopupMenu1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.BarManager1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LUMatdesc.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.GroupControl2, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupControl2.SuspendLayout()
        CType(Me.tbDesc.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.tbName.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.GroupControl1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupControl1.SuspendLayout()
        CType(Me.Tbbsstation1.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.TbBSstation2.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Tbbstation1.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.TbBegMp.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.TbBstation2.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.DxErrorProvider1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'PanelControl1
        '
        Me.PanelControl1.Controls.Add(Me.GroupControl5)
        Me.PanelControl1.Controls.Add(Me.GrpStationType)
        Me.PanelControl1.Controls.Add(Me.lblsavedfile)
        Me.PanelControl1.Controls.Add(Me.GroupControl4)
        Me.PanelControl1.Controls.Add(Me.GroupControl3)
        Me.PanelControl1.Controls.Add(Me.CmdSelect)
        Me.PanelControl1.Controls.Add(Me.GroupControl2)
        Me.PanelControl1.Controls.Add(Me.GroupControl1)
        Me.PanelControl1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PanelControl1.Location = New System.Drawing.Point(0, 0)
        Me.PanelControl1.Name = "PanelControl1"
        Me.PanelControl1.Size = New System.Drawing.Size(590, 396)
        Me.PanelControl1.TabIndex = 16
        '
        'GroupControl5
        '
        Me.GroupControl5.Controls.Add(Me.cbDesignator)
        Me.GroupControl5.Controls.Add(Me.lblParent)
        Me.GroupControl5.Controls.Add(Me.CboAlignments)
        Me.GroupControl5.Controls.Add(Me.chkInterstate)
        Me.GroupControl5.Controls.Add(Me.cbLineType)
        Me.GroupControl5.Controls.Add(Me.LabelControl5)
        Me.GroupControl5.Controls.Add(Me.cbProductType)
        Me.GroupControl5.Controls.Add(Me.LabelControl3)
        Me.GroupControl5.Controls.Add(Me.LabelControl2)
        Me.GroupControl5.Controls.Add(Me.cbRouteType)
        Me.GroupControl5.Controls.Add(Me.LabelControl9)
        Me.GroupControl5.Location = New System.Drawing.Point(344, 61)
        Me.GroupControl5.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.GroupControl5.Name = "GroupControl5"
        Me.GroupControl5.Size = New System.Drawing.Size(229, 179)
        Me.GroupControl5.TabIndex = 19
        Me.GroupControl5.Text = "Options"
        '
        'cbDesignator
        '
        Me.cbDesignator.Location = New System.Drawing.Point(83, 50)
        Me.cbDesignator.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.cbDesignator.Name = "cbDesignator"
        Me.cbDesignator.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.cbDesignator.Properties.Items.AddRange(New Object() {"NGL", "Gas", "Liquids"})
        Me.cbDesignator.Properties.NullValuePrompt = "DWGNAME:HANDLE"
        Me.cbDesignator.Size = New System.Drawing.Size(136, 20)
        Me.cbDesignator.TabIndex = 28
        '
        'lblParent
        '
        Me.lblParent.Appearance.Options.UseTextOptions = True
        Me.lblParent.Appearance.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Far
        Me.lblParent.AutoSizeMode = DevExpress.XtraEditors.LabelAutoSizeMode.Horizontal
        Me.lblParent.Location = New System.Drawing.Point(-9, 150)
        Me.lblParent.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.lblParent.Name = "lblParent"
        Me.lblParent.Size = New System.Drawing.Size(50, 13)
        Me.lblParent.TabIndex = 27
        Me.lblParent.Text = "Parent"
        Me.lblParent.Visible = False
        '
        'CboAlignments
        '
        Me.CboAlignments.Location = New System.Drawing.Point(43, 147)
        Me.CboAlignments.Name = "CboAlignments"
        Me.CboAlignments.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.CboAlignments.Properties.NullText = "AID"
        Me.CboAlignments.Properties.NullValuePrompt = "AID"
        Me.CboAlignments.Size = New System.Drawing.Size(176, 20)
        Me.CboAlignments.TabIndex = 26
        Me.CboAlignments.Visible = False
        '
        'chkInterstate
        '
        Me.chkInterstate.Location = New System.Drawing.Point(83, 30)
        Me.chkInterstate.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.chkInterstate.Name = "chkInterstate"
        Me.chkInterstate.Properties.Caption = "Interstate"
        Me.chkInterstate.Size = New System.Drawing.Size(121, 20)
        Me.chkInterstate.TabIndex = 8
        '
        'cbLineType
        '
        Me.cbLineType.Location = New System.Drawing.Point(83, 122)
        Me.cbLineType.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.cbLineType.Name = "cbLineType"
        Me.cbLineType.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.cbLineType.Properties.Items.AddRange(New Object() {"Jurisdiction", "DOT", "Non-Jurisdictional", "Regulated", "Non-Regulated", "Reroute"})
        Me.cbLineType.Properties.NullValuePrompt = "UNKNOWN"
        Me.cbLineType.Size = New System.Drawing.Size(136, 20)
        Me.cbLineType.TabIndex = 5
        '
        'LabelControl5
        '
        Me.LabelControl5.Appearance.Options.UseTextOptions = True
        Me.LabelControl5.Appearance.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Far
        Me.LabelControl5.AutoSizeMode = DevExpress.XtraEditors.LabelAutoSizeMode.Horizontal
        Me.LabelControl5.Location = New System.Drawing.Point(11, 125)
        Me.LabelControl5.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.LabelControl5.Name = "LabelControl5"
        Me.LabelControl5.Size = New System.Drawing.Size(67, 13)
        Me.LabelControl5.TabIndex = 4
        Me.LabelControl5.Text = "Line Type"
        '
        'cbProductType
        '
        Me.cbProductType.Location = New System.Drawing.Point(83, 74)
        Me.cbProductType.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.cbProductType.Name = "cbProductType"
        Me.cbProductType.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.cbProductType.Properties.Items.AddRange(New Object() {"NGL", "Gas", "Liquids"})
        Me.cbProductType.Properties.NullValuePrompt = "UNKNOWN"
        Me.cbProductType.Size = New System.Drawing.Size(136, 20)
        Me.cbProductType.TabIndex = 3
        '
        'LabelControl3
        '
        Me.LabelControl3.Appearance.Options.UseTextOptions = True
        Me.LabelControl3.Appearance.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Far
        Me.LabelControl3.AutoSizeMode = DevExpress.XtraEditors.LabelAutoSizeMode.Horizontal
        Me.LabelControl3.Location = New System.Drawing.Point(11, 77)
        Me.LabelControl3.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.LabelControl3.Name = "LabelControl3"
        Me.LabelControl3.Size = New System.Drawing.Size(67, 13)
        Me.LabelControl3.TabIndex = 2
        Me.LabelControl3.Text = "Product Type"
        '
        'LabelControl2
        '
        Me.LabelControl2.Appearance.Options.UseTextOptions = True
        Me.LabelControl2.Appearance.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Far
        Me.LabelControl2.AutoSizeMode = DevExpress.XtraEditors.LabelAutoSizeMode.Horizontal
        Me.LabelControl2.Location = New System.Drawing.Point(11, 53)
        Me.LabelControl2.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.LabelControl2.Name = "LabelControl2"
        Me.LabelControl2.Size = New System.Drawing.Size(67, 13)
        Me.LabelControl2.TabIndex = 0
        Me.LabelControl2.Text = "Designator"
        '
        'cbRouteType
        '
        Me.cbRouteType.Location = New System.Drawing.Point(83, 98)
        Me.cbRouteType.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.cbRouteType.Name = "cbRouteType"
        Me.cbRouteType.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.cbRouteType.Properties.Items.AddRange(New Object() {"Mainline", "Lateral", "Gathering"})
        Me.cbRouteType.Properties.NullValuePrompt = "UNKNOWN"
        Me.cbRouteType.Size = New System.Drawing.Size(136, 20)
        Me.cbRouteType.TabIndex = 7
        '
        'LabelControl9
        '
        Me.LabelControl9.Appearance.Options.UseTextOptions = True
        Me.LabelControl9.Appearance.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Far
        Me.LabelControl9.AutoSizeMode = DevExpress.XtraEditors.LabelAutoSizeMode.Horizontal
        Me.LabelControl9.Location = New System.Drawing.Point(11, 100)
        Me.LabelControl9.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.LabelControl9.Name = "LabelControl9"
        Me.LabelControl9.Size = New System.Drawing.Size(67, 13)
        Me.LabelControl9.TabIndex = 6
        Me.LabelControl9.Text = "Route Type"
        '
        'GrpStationType
        '
        Me.GrpStationType.Controls.Add(Me.obHorizontal)
        Me.GrpStationType.Controls.Add(Me.obSlope)
        Me.GrpStationType.Location = New System.Drawing.Point(344, 5)
        Me.GrpStationType.Name = "GrpStationType"
        Me.GrpStationType.Size = New System.Drawing.Size(229, 50)
        Me.GrpStationType.TabIndex = 18
        Me.GrpStationType.Text = "Station Type:"
        '
        'obHorizontal
        '
        Me.obHorizontal.EditValue = True
        Me.obHorizontal.Location = New System.Drawing.Point(7, 26)
        Me.obHorizontal.Name = "obHorizontal"
        Me.obHorizontal.Properties.Caption = "Horizontal Stations"
        Me.obHorizontal.Properties.CheckStyle = DevExpress.XtraEditors.Controls.CheckStyles.Radio
        Me.obHorizontal.Properties.RadioGroupIndex = 0
        Me.obHorizontal.Size = New System.Drawing.Size(113, 20)
        Me.obHorizontal.TabIndex = 19
        '
        'obSlope
        '
        Me.obSlope.Location = New System.Drawing.Point(128, 26)
        Me.obSlope.Name = "obSlope"
        Me.obSlope.Properties.Caption = "Slope Stations"
        Me.obSlope.Properties.CheckStyle = DevExpress.XtraEditors.Controls.CheckStyles.Radio
        Me.obSlope.Properties.RadioGroupIndex = 0
        Me.obSlope.Size = New System.Drawing.Size(97, 20)
        Me.obSlope.TabIndex = 10
        Me.obSlope.TabStop = False
        '
        'lblsavedfile
        '
        Me.lblsavedfile.AllowHtmlString = True
        Me.lblsavedfile.Appearance.ForeColor = System.Drawing.Color.Red
        Me.lblsavedfile.Appearance.Options.UseForeColor = True
        Me.lblsavedfile.AutoSizeMode = DevExpress.XtraEditors.LabelAutoSizeMode.Vertical
        Me.lblsavedfile.Location = New System.Drawing.Point(361, 328)
        Me.lblsavedfile.Name = "lblsavedfile"
        Me.lblsavedfile.Size = New System.Drawing.Size(202, 26)
        Me.lblsavedfile.TabIndex = 17
        Me.lblsavedfile.Text = "Drawing File Must Be a" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & " Named and Saved File!"
        Me.lblsavedfile.Visible = False
        '
        'GroupControl4
        '
        Me.GroupControl4.Controls.Add(Me.CblessthanDegree)
        Me.GroupControl4.Controls.Add(Me.SpinEdit1)
        Me.GroupControl4.Controls.Add(Me.LabelControl6)
        Me.GroupControl4.Location = New System.Drawing.Point(346, 245)
        Me.GroupControl4.Name = "GroupControl4"
        Me.GroupControl4.Size = New System.Drawing.Size(229, 81)
        Me.GroupControl4.TabIndex = 16
        Me.GroupControl4.Text = "Deflection Options:"
        '
        'CblessthanDegree
        '
        Me.CblessthanDegree.Location = New System.Drawing.Point(9, 22)
        Me.CblessthanDegree.Name = "CblessthanDegree"
        Me.CblessthanDegree.Properties.Appearance.Options.UseTextOptions = True
        Me.CblessthanDegree.Properties.Appearance.TextOptions.WordWrap = DevExpress.Utils.WordWrap.Wrap
        Me.CblessthanDegree.Properties.AutoHeight = False
        Me.CblessthanDegree.Properties.Caption = "Turn Off PI's Less than 1 Degree and Greater than -1 degree"
        Me.CblessthanDegree.Size = New System.Drawing.Size(216, 35)
        Me.CblessthanDegree.TabIndex = 0
        '
        'SpinEdit1
        '
        Me.SpinEdit1.EditValue = New Decimal(New Integer() {0, 0, 0, 0})
        Me.SpinEdit1.Location = New System.Drawing.Point(15, 59)
        Me.SpinEdit1.Name = "SpinEdit1"
        Me.SpinEdit1.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton()})
        Me.SpinEdit1.Size = New System.Drawing.Size(46, 20)
        Me.SpinEdit1.TabIndex = 11
        Me.SpinEdit1.Visible = False
        '
        'LabelControl6
        '
        Me.LabelControl6.Location = New System.Drawing.Point(67, 63)
        Me.LabelControl6.Name = "LabelControl6"
        Me.LabelControl6.Size = New System.Drawing.Size(35, 13)
        Me.LabelControl6.TabIndex = 1
        Me.LabelControl6.Text = "Degree"
        Me.LabelControl6.Visible = False
        '
        'GroupControl3
        '
        Me.GroupControl3.Controls.Add(Me.ddMaterials)
        Me.GroupControl3.Controls.Add(Me.LUMatdesc)
        Me.GroupControl3.Location = New System.Drawing.Point(5, 307)
        Me.GroupControl3.Name = "GroupControl3"
        Me.GroupControl3.Size = New System.Drawing.Size(330, 75)
        Me.GroupControl3.TabIndex = 15
        Me.GroupControl3.Text = "Base Centerline Material:"
        '
        'ddMaterials
        '
        Me.ddMaterials.DropDownControl = Me.PopupMenu1
        Me.ddMaterials.ImageOptions.ImageIndex = 0
        Me.ddMaterials.Location = New System.Drawing.Point(279, 37)
        Me.ddMaterials.Name = "ddMaterials"
        Me.ddMaterials.Size = New System.Drawing.Size(46, 23)
        Me.ddMaterials.TabIndex = 10
        '
        'PopupMenu1
        '
        Me.PopupMenu1.LinksPersistInfo.AddRange(New DevExpress.XtraBars.LinkPersistInfo() {New DevExpress.XtraBars.LinkPersistInfo(Me.btnDefault), New DevExpress.XtraBars.LinkPersistInfo(Me.BtnEditMaterials)})
        Me.PopupMenu1.Manager = Me.BarManager1
        Me.PopupMenu1.Name = "PopupMenu1"
        '
        'btnDefault
        '
        Me.btnDefault.Caption = "Set as Default Material"
        Me.btnDefault.Id = 0
        Me.btnDefault.ImageOptions.ImageIndex = 0
        Me.btnDefault.Name = "btnDefault"
        '
        'BtnEditMaterials
        '
        Me.BtnEditMaterials.Caption = "Edit Materials"
        Me.BtnEditMaterials.Id = 1
        Me.BtnEditMaterials.ImageOptions.ImageIndex = 1
        Me.BtnEditMaterials.Name = "BtnEditMaterials"
        '
        'BarManager1
        '
        Me.BarManager1.DockControls.Add(Me.barDockControlTop)
        Me.BarManager1.DockControls.Add(Me.barDockControlBottom)
        Me.BarManager1.DockControls.Add(Me.barDockControlLeft)
        Me.BarManager1.DockControls.Add(Me.barDockControlRight)
        Me.BarManager1.Form = Me
        Me.BarManager1.Items.AddRange(New DevExpress.XtraBars.BarItem() {Me.btnDefault, Me.BtnEditMaterials})
        Me.BarManager1.MaxItemId = 3
        '
        'barDockControlTop
        '
        Me.barDockControlTop.CausesValidation = False
        Me.barDockControlTop.Dock = System.Windows.Forms.DockStyle.Top
        Me.barDockControlTop.Location = New System.Drawing.Point(0, 0)
        Me.barDockControlTop.Manager = Me.BarManager1
        Me.barDockControlTop.Size = New System.Drawing.Size(590, 0)
        '
        'barDockControlBottom
        '
        Me.barDockControlBottom.CausesValidation = False
        Me.barDockControlBottom.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.barDockControlBottom.Location = New System.Drawing.Point(0, 396)
        Me.barDockControlBottom.Manager = Me.BarManager1
        Me.barDockControlBottom.Size = New System.Drawing.Size(590, 0)
        '
        'barDockControlLeft
        '
        Me.barDockControlLeft.CausesValidation = False
        Me.barDockControlLeft.Dock = System.Windows.Forms.DockStyle.Left
        Me.barDockControlLeft.Location = New System.Drawing.Point(0, 0)
        Me.barDockControlLeft.Manager = Me.BarManager1
        Me.barDockControlLeft.Size = New System.Drawing.Size(0, 396)
        '
        'barDockControlRight
        '
        Me.barDockControlRight.CausesValidation = False
        Me.barDockControlRight.Dock = System.Windows.Forms.DockStyle.Right
        Me.barDockControlRight.Location = New System.Drawing.Point(590, 0)
        Me.barDockControlRight.Manager = Me.BarManager1
        Me.barDockControlRight.Size = New System.Drawing.Size(0, 396)
        '
        'LUMatdesc
        '
        Me.LUMatdesc.Location = New System.Drawing.Point(16, 38)
        Me.LUMatdesc.Name = "LUMatdesc"
        Me.LUMatdesc.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.LUMatdesc.Properties.NullText = ""
        Me.LUMatdesc.Properties.NullValuePrompt = "Select Base Alignment Material"
        Me.LUMatdesc.Size = New System.Drawing.Size(260, 20)
        Me.LUMatdesc.TabIndex = 0
        '
        'CmdSelect
        '
        Me.CmdSelect.Enabled = False
        Me.CmdSelect.Location = New System.Drawing.Point(355, 359)
        Me.CmdSelect.Name = "CmdSelect"
        Me.CmdSelect.Size = New System.Drawing.Size(208, 23)
        Me.CmdSelect.TabIndex = 0
        Me.CmdSelect.Text = "Select Centerline"
        '
        'GroupControl2
        '
        Me.GroupControl2.Controls.Add(Me.LabelControl1)
        Me.GroupControl2.Controls.Add(Me.tbDesc)
        Me.GroupControl2.Controls.Add(Me.tbName)
        Me.GroupControl2.Controls.Add(Me.LabelControl4)
        Me.GroupControl2.Location = New System.Drawing.Point(5, 5)
        Me.GroupControl2.Name = "GroupControl2"
        Me.GroupControl2.Size = New System.Drawing.Size(330, 177)
        Me.GroupControl2.TabIndex = 14
        Me.GroupControl2.Text = "Centerline:"
        '
        'LabelControl1
        '
        Me.LabelControl1.Location = New System.Drawing.Point(15, 25)
        Me.LabelControl1.Name = "LabelControl1"
        Me.LabelControl1.Size = New System.Drawing.Size(31, 13)
        Me.LabelControl1.TabIndex = 1
        Me.LabelControl1.Text = "Name:"
        '
        'tbDesc
        '
        Me.tbDesc.Location = New System.Drawing.Point(15, 85)
        Me.tbDesc.Name = "tbDesc"
        Me.tbDesc.Properties.NullValuePrompt = "Alignment Description"
        Me.tbDesc.Size = New System.Drawing.Size(280, 74)
        Me.tbDesc.TabIndex = 1
        '
        'tbName
        '
        Me.tbName.Location = New System.Drawing.Point(15, 40)
        Me.tbName.Name = "tbName"
        Me.tbName.Properties.MaxLength = 50
        Me.tbName.Properties.NullValuePrompt = "Alignment Name"
        Me.tbName.Size = New System.Drawing.Size(280, 20)
        Me.tbName.TabIndex = 0
        Me.tbName.ToolTipIconType = DevExpress.Utils.ToolTipIconType.Information
        Me.tbName.ToolTipTitle = "Alignment Name"
        '
        'LabelControl4
        '
        Me.LabelControl4.Location = New System.Drawing.Point(15, 70)
        Me.LabelControl4.Name = "LabelControl4"
        Me.LabelControl4.Size = New System.Drawing.Size(57, 13)
        Me.LabelControl4.TabIndex = 7
        Me.LabelControl4.Text = "Description:"
        '
        'GroupControl1
        '
        Me.GroupControl1.Controls.Add(Me.Tbbsstation1)
        Me.GroupControl1.Controls.Add(Me.LabelControl10)
        Me.GroupControl1.Controls.Add(Me.LabelControl11)
        Me.GroupControl1.Controls.Add(Me.TbBSstation2)
        Me.GroupControl1.Controls.Add(Me.Tbbstation1)
        Me.GroupControl1.Controls.Add(Me.lblmeasure)
        Me.GroupControl1.Controls.Add(Me.TbBegMp)
        Me.GroupControl1.Controls.Add(Me.LabelControl8)
        Me.GroupControl1.Controls.Add(Me.LabelControl7)
        Me.GroupControl1.Controls.Add(Me.TbBstation2)
        Me.GroupControl1.Location = New System.Drawing.Point(5, 188)
        Me.GroupControl1.Name = "GroupControl1"
        Me.GroupControl1.Size = New System.Drawing.Size(330, 113)
        Me.GroupControl1.TabIndex = 13
        Me.GroupControl1.Text = "Begin Stations:"
        '
        'Tbbsstation1
        '
        Me.Tbbsstation1.EditValue = New Decimal(New Integer() {0, 0, 0, 0})
        Me.Tbbsstation1.Location = New System.Drawing.Point(97, 57)
        Me.Tbbsstation1.Name = "Tbbsstation1"
        Me.Tbbsstation1.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Undo, "", -1, True, False, False, EditorButtonImageOptions1, New DevExpress.Utils.KeyShortcut(System.Windows.Forms.Keys.None), SerializableAppearanceObject1, SerializableAppearanceObject2, SerializableAppearanceObject3, SerializableAppearanceObject4, "", Nothing, Nothing, DevExpress.Utils.ToolTipAnchor.Default)})
        Me.Tbbsstation1.Size = New System.Drawing.Size(153, 20)
        Me.Tbbsstation1.TabIndex = 15
        '
        'LabelControl10
        '
        Me.LabelControl10.Location = New System.Drawing.Point(171, 60)
        Me.LabelControl10.Name = "LabelControl10"
        Me.LabelControl10.Size = New System.Drawing.Size(8, 13)
        Me.LabelControl10.TabIndex = 16
        Me.LabelControl10.Text = "+"
        '
        'LabelControl11
        '
        Me.LabelControl11.Location = New System.Drawing.Point(30, 60)
        Me.LabelControl11.Name = "LabelControl11"
        Me.LabelControl11.Size = New System.Drawing.Size(63, 13)
        Me.LabelControl11.TabIndex = 17
        Me.LabelControl11.Text = "Slope Station"
        '
        'TbBSstation2
        '
        Me.TbBSstation2.EditValue = "0"
        Me.TbBSstation2.Location = New System.Drawing.Point(185, 57)
        Me.TbBSstation2.Name = "TbBSstation2"
        Me.TbBSstation2.Size = New System.Drawing.Size(100, 20)
        Me.TbBSstation2.TabIndex = 18
        Me.TbBSstation2.Visible = False
        '
        'Tbbstation1
        '
        Me.Tbbstation1.EditValue = New Decimal(New Integer() {0, 0, 0, 0})
        Me.Tbbstation1.Location = New System.Drawing.Point(97, 32)
        Me.Tbbstation1.Name = "Tbbstation1"
        Me.Tbbstation1.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Undo, "", -1, True, False, False, EditorButtonImageOptions2, New DevExpress.Utils.KeyShortcut(System.Windows.Forms.Keys.None), SerializableAppearanceObject5, SerializableAppearanceObject6, SerializableAppearanceObject7, SerializableAppearanceObject8, "", Nothing, Nothing, DevExpress.Utils.ToolTipAnchor.Default)})
        Me.Tbbstation1.Size = New System.Drawing.Size(153, 20)
        Me.Tbbstation1.TabIndex = 0
        '
        'lblmeasure
        '
        Me.lblmeasure.Appearance.Options.UseTextOptions = True
        Me.lblmeasure.Appearance.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Far
        Me.lblmeasure.AutoSizeMode = DevExpress.XtraEditors.LabelAutoSizeMode.Horizontal
        Me.lblmeasure.Location = New System.Drawing.Point(15, 85)
        Me.lblmeasure.Name = "lblmeasure"
        Me.lblmeasure.Size = New System.Drawing.Size(78, 13)
        Me.lblmeasure.TabIndex = 13
        Me.lblmeasure.Text = "Kilometer Post"
        '
        'TbBegMp
        '
        Me.TbBegMp.EditValue = New Decimal(New Integer() {0, 0, 0, 0})
        Me.TbBegMp.Location = New System.Drawing.Point(97, 81)
        Me.TbBegMp.Name = "TbBegMp"
        Me.TbBegMp.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Undo, "", -1, True, False, False, EditorButtonImageOptions3, New DevExpress.Utils.KeyShortcut(System.Windows.Forms.Keys.None), SerializableAppearanceObject9, SerializableAppearanceObject10, SerializableAppearanceObject11, SerializableAppearanceObject12, "", Nothing, Nothing, DevExpress.Utils.ToolTipAnchor.Default)})
        Me.TbBegMp.Size = New System.Drawing.Size(100, 20)
        Me.TbBegMp.TabIndex = 2
        '
        'LabelControl8
        '
        Me.LabelControl8.Location = New System.Drawing.Point(171, 35)
        Me.LabelControl8.Name = "LabelControl8"
        Me.LabelControl8.Size = New System.Drawing.Size(8, 13)
        Me.LabelControl8.TabIndex = 8
        Me.LabelControl8.Text = "+"
        '
        'LabelControl7
        '
        Me.LabelControl7.Location = New System.Drawing.Point(8, 35)
        Me.LabelControl7.Name = "LabelControl7"
        Me.LabelControl7.Size = New System.Drawing.Size(85, 13)
        Me.LabelControl7.TabIndex = 8
        Me.LabelControl7.Text = "Horizontal Station"
        '
        'TbBstation2
        '
        Me.TbBstation2.EditValue = "0"
        Me.TbBstation2.Location = New System.Drawing.Point(185, 32)
        Me.TbBstation2.Name = "TbBstation2"
        Me.TbBstation2.Size = New System.Drawing.Size(100, 20)
        Me.TbBstation2.TabIndex = 14
        Me.TbBstation2.Visible = False
        '
        'DxErrorProvider1
        '
        Me.DxErrorProvider1.ContainerControl = Me
        '
        'ImageList1
        '
        Me.ImageList1.ImageStream = CType(resources.GetObject("ImageList1.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageList1.TransparentColor = System.Drawing.Color.Transparent
        Me.ImageList1.Images.SetKeyName(0, "1291928658_gtk-save-as.png")
        Me.ImageList1.Images.SetKeyName(1, "1295558932_txt2.png")
        '
        'NewAlignment
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(590, 396)
        Me.Controls.Add(Me.PanelControl1)
        Me.Controls.Add(Me.barDockControlLeft)
        Me.Controls.Add(Me.barDockControlRight)
        Me.Controls.Add(Me.barDockControlBottom)
        Me.Controls.Add(Me.barDockControlTop)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.IconOptions.Icon = CType(resources.GetObject("NewAlignment.IconOptions.Icon"), System.Drawing.Icon)
        Me.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "NewAlignment"
        Me.Text = "New Centerline"
        CType(Me.PanelControl1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.PanelControl1.ResumeLayout(False)
        CType(Me.GroupControl5, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupControl5.ResumeLayout(False)
        CType(Me.cbDesignator.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.CboAlignments.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.chkInterstate.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cbLineType.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cbProductType.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cbRouteType.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.GrpStationType, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GrpStationType.ResumeLayout(False)
        CType(Me.obHorizontal.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.obSlope.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.GroupControl4, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupControl4.ResumeLayout(False)
        Me.GroupControl4.PerformLayout()
        CType(Me.CblessthanDegree.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.SpinEdit1.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.GroupControl3, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupControl3.ResumeLayout(False)
        CType(Me.PopupMenu1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.BarManager1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LUMatdesc.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.GroupControl2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupControl2.ResumeLayout(False)
        Me.GroupControl2.PerformLayout()
        CType(Me.tbDesc.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.tbName.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.GroupControl1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupControl1.ResumeLayout(False)
        Me.GroupControl1.PerformLayout()
        CType(Me.Tbbsstation1.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.TbBSstation2.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Tbbstation1.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.TbBegMp.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.TbBstation2.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.DxErrorProvider1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
End Class
