<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class NewProject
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
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(NewProject))
        Dim SerializableAppearanceObject1 As DevExpress.Utils.SerializableAppearanceObject = New DevExpress.Utils.SerializableAppearanceObject()
        Dim SerializableAppearanceObject2 As DevExpress.Utils.SerializableAppearanceObject = New DevExpress.Utils.SerializableAppearanceObject()
        Me.PanelControl1 = New DevExpress.XtraEditors.PanelControl()
        Me.LabelControl1 = New DevExpress.XtraEditors.LabelControl()
        Me.CmdProjectLocation = New DevExpress.XtraEditors.SimpleButton()
        Me.cmdCancel = New DevExpress.XtraEditors.SimpleButton()
        Me.LabelControl2 = New DevExpress.XtraEditors.LabelControl()
        Me.tbProjFileName = New DevExpress.XtraEditors.TextEdit()
        Me.LabelControl3 = New DevExpress.XtraEditors.LabelControl()
        Me.cmdOK = New DevExpress.XtraEditors.SimpleButton()
        Me.LabelControl4 = New DevExpress.XtraEditors.LabelControl()
        Me.Frame2 = New DevExpress.XtraEditors.GroupControl()
        Me.CbExtentedDirs = New DevExpress.XtraEditors.CheckEdit()
        Me.Frame1 = New DevExpress.XtraEditors.GroupControl()
        Me.obPipeline = New DevExpress.XtraEditors.CheckEdit()
        Me.tbName = New DevExpress.XtraEditors.TextEdit()
        Me.frmUnits = New DevExpress.XtraEditors.GroupControl()
        Me.cmdDefaultType = New DevExpress.XtraEditors.SimpleButton()
        Me.obMils = New DevExpress.XtraEditors.CheckEdit()
        Me.obMetric = New DevExpress.XtraEditors.CheckEdit()
        Me.obInches = New DevExpress.XtraEditors.CheckEdit()
        Me.obBoth = New DevExpress.XtraEditors.CheckEdit()
        Me.obEnglish = New DevExpress.XtraEditors.CheckEdit()
        Me.tbDesc = New DevExpress.XtraEditors.TextEdit()
        Me.Projection = New DevExpress.XtraEditors.GroupControl()
        Me.tbparam = New DevExpress.XtraEditors.MemoEdit()
        Me.tbProjNo = New DevExpress.XtraEditors.TextEdit()
        Me.cbProjections = New DevExpress.XtraEditors.LookUpEdit()
        Me.cmdDefault = New DevExpress.XtraEditors.SimpleButton()
        Me.LabelControl7 = New DevExpress.XtraEditors.LabelControl()
        Me.LabelControl9 = New DevExpress.XtraEditors.LabelControl()
        Me.LabelControl5 = New DevExpress.XtraEditors.LabelControl()
        Me.cbunits = New DevExpress.XtraEditors.ComboBoxEdit()
        Me.LuFile = New DevExpress.XtraEditors.LookUpEdit()
        Me.LabelControl6 = New DevExpress.XtraEditors.LabelControl()
        Me.LabelControl8 = New DevExpress.XtraEditors.LabelControl()
        Me.LuDatum = New DevExpress.XtraEditors.LookUpEdit()
        Me.ProjNo = New DevExpress.XtraEditors.LabelControl()
        Me.tbBy = New DevExpress.XtraEditors.TextEdit()
        Me.tbPath = New DevExpress.XtraEditors.TextEdit()
        Me.tbDate = New DevExpress.XtraEditors.TextEdit()
        Me.FBD = New System.Windows.Forms.FolderBrowserDialog()
        Me.StyleController1 = New DevExpress.XtraEditors.StyleController(Me.components)
        Me.DxErrorProvider1 = New DevExpress.XtraEditors.DXErrorProvider.DXErrorProvider(Me.components)
        Me.ToolTipController1 = New DevExpress.Utils.ToolTipController(Me.components)
        CType(Me.PanelControl1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.PanelControl1.SuspendLayout()
        CType(Me.tbProjFileName.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Frame2, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Frame2.SuspendLayout()
        CType(Me.CbExtentedDirs.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Frame1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Frame1.SuspendLayout()
        CType(Me.obPipeline.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.tbName.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.frmUnits, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.frmUnits.SuspendLayout()
        CType(Me.obMils.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.obMetric.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.obInches.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.obBoth.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.obEnglish.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.tbDesc.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Projection, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Projection.SuspendLayout()
        CType(Me.tbparam.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.tbProjNo.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cbProjections.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cbunits.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LuFile.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LuDatum.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.tbBy.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.tbPath.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.tbDate.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.StyleController1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.DxErrorProvider1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'PanelControl1
        '
        Me.PanelControl1.Controls.Add(Me.LabelControl1)
        Me.PanelControl1.Controls.Add(Me.CmdProjectLocation)
        Me.PanelControl1.Controls.Add(Me.cmdCancel)
        Me.PanelControl1.Controls.Add(Me.LabelControl2)
        Me.PanelControl1.Controls.Add(Me.tbProjFileName)
        Me.PanelControl1.Controls.Add(Me.LabelControl3)
        Me.PanelControl1.Controls.Add(Me.cmdOK)
        Me.PanelControl1.Controls.Add(Me.LabelControl4)
        Me.PanelControl1.Controls.Add(Me.Frame2)
        Me.PanelControl1.Controls.Add(Me.Frame1)
        Me.PanelControl1.Controls.Add(Me.tbName)
        Me.PanelControl1.Controls.Add(Me.frmUnits)
        Me.PanelControl1.Controls.Add(Me.tbDesc)
        Me.PanelControl1.Controls.Add(Me.Projection)
        Me.PanelControl1.Controls.Add(Me.tbBy)
        Me.PanelControl1.Controls.Add(Me.tbPath)
        Me.PanelControl1.Controls.Add(Me.tbDate)
        Me.PanelControl1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PanelControl1.Location = New System.Drawing.Point(0, 0)
        Me.PanelControl1.Name = "PanelControl1"
        Me.PanelControl1.Size = New System.Drawing.Size(610, 524)
        Me.PanelControl1.TabIndex = 9
        '
        'LabelControl1
        '
        Me.LabelControl1.Location = New System.Drawing.Point(45, 13)
        Me.LabelControl1.Name = "LabelControl1"
        Me.LabelControl1.Size = New System.Drawing.Size(27, 13)
        Me.LabelControl1.TabIndex = 0
        Me.LabelControl1.Text = "Name"
        '
        'CmdProjectLocation
        '
        Me.CmdProjectLocation.Location = New System.Drawing.Point(14, 139)
        Me.CmdProjectLocation.Name = "CmdProjectLocation"
        Me.CmdProjectLocation.Size = New System.Drawing.Size(58, 24)
        Me.CmdProjectLocation.TabIndex = 7
        Me.CmdProjectLocation.Text = "Path"
        Me.CmdProjectLocation.ToolTip = "Use to Select Custom Project Placement."
        Me.CmdProjectLocation.ToolTipIconType = DevExpress.Utils.ToolTipIconType.Hand
        Me.CmdProjectLocation.ToolTipTitle = "Project"
        '
        'cmdCancel
        '
        Me.cmdCancel.Location = New System.Drawing.Point(313, 487)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.Size = New System.Drawing.Size(86, 24)
        Me.cmdCancel.TabIndex = 7
        Me.cmdCancel.Text = "&Cancel"
        '
        'LabelControl2
        '
        Me.LabelControl2.Location = New System.Drawing.Point(14, 45)
        Me.LabelControl2.Name = "LabelControl2"
        Me.LabelControl2.Size = New System.Drawing.Size(53, 13)
        Me.LabelControl2.TabIndex = 0
        Me.LabelControl2.Text = "Description"
        '
        'tbProjFileName
        '
        Me.tbProjFileName.Location = New System.Drawing.Point(35, 505)
        Me.tbProjFileName.Name = "tbProjFileName"
        Me.tbProjFileName.Size = New System.Drawing.Size(90, 20)
        Me.tbProjFileName.TabIndex = 7
        Me.tbProjFileName.Visible = False
        '
        'LabelControl3
        '
        Me.LabelControl3.Location = New System.Drawing.Point(14, 77)
        Me.LabelControl3.Name = "LabelControl3"
        Me.LabelControl3.Size = New System.Drawing.Size(54, 13)
        Me.LabelControl3.TabIndex = 0
        Me.LabelControl3.Text = "Created By"
        '
        'cmdOK
        '
        Me.cmdOK.Enabled = False
        Me.cmdOK.Location = New System.Drawing.Point(201, 487)
        Me.cmdOK.Name = "cmdOK"
        Me.cmdOK.Size = New System.Drawing.Size(86, 24)
        Me.cmdOK.TabIndex = 6
        Me.cmdOK.Text = "&OK"
        '
        'LabelControl4
        '
        Me.LabelControl4.Location = New System.Drawing.Point(45, 110)
        Me.LabelControl4.Name = "LabelControl4"
        Me.LabelControl4.Size = New System.Drawing.Size(23, 13)
        Me.LabelControl4.TabIndex = 0
        Me.LabelControl4.Text = "Date"
        '
        'Frame2
        '
        Me.Frame2.Controls.Add(Me.CbExtentedDirs)
        Me.Frame2.Location = New System.Drawing.Point(14, 170)
        Me.Frame2.Name = "Frame2"
        Me.Frame2.Size = New System.Drawing.Size(576, 46)
        Me.Frame2.TabIndex = 5
        Me.Frame2.Text = "Extended Directories"
        '
        'CbExtentedDirs
        '
        Me.CbExtentedDirs.Location = New System.Drawing.Point(6, 27)
        Me.CbExtentedDirs.Name = "CbExtentedDirs"
        Me.CbExtentedDirs.Properties.Caption = "Create Extended Directories"
        Me.CbExtentedDirs.Size = New System.Drawing.Size(182, 19)
        Me.CbExtentedDirs.TabIndex = 0
        '
        'Frame1
        '
        Me.Frame1.Controls.Add(Me.obPipeline)
        Me.Frame1.Location = New System.Drawing.Point(597, 118)
        Me.Frame1.Name = "Frame1"
        Me.Frame1.Size = New System.Drawing.Size(285, 46)
        Me.Frame1.TabIndex = 4
        Me.Frame1.Text = "Project Type:"
        Me.Frame1.Visible = False
        '
        'obPipeline
        '
        Me.obPipeline.EditValue = True
        Me.obPipeline.Location = New System.Drawing.Point(6, 27)
        Me.obPipeline.Name = "obPipeline"
        Me.obPipeline.Properties.Caption = "Pipeline/Offshore Pipeline"
        Me.obPipeline.Properties.ReadOnly = True
        Me.obPipeline.Size = New System.Drawing.Size(165, 19)
        Me.obPipeline.TabIndex = 0
        '
        'tbName
        '
        Me.tbName.Location = New System.Drawing.Point(79, 10)
        Me.tbName.Name = "tbName"
        Me.tbName.Properties.NullValuePrompt = "Project Name"
        Me.tbName.Properties.NullValuePromptShowForEmptyValue = True
        Me.tbName.Size = New System.Drawing.Size(311, 20)
        Me.tbName.TabIndex = 0
        Me.tbName.ToolTipIconType = DevExpress.Utils.ToolTipIconType.Hand
        Me.tbName.ToolTipTitle = "Project"
        '
        'frmUnits
        '
        Me.frmUnits.Controls.Add(Me.cmdDefaultType)
        Me.frmUnits.Controls.Add(Me.obMils)
        Me.frmUnits.Controls.Add(Me.obMetric)
        Me.frmUnits.Controls.Add(Me.obInches)
        Me.frmUnits.Controls.Add(Me.obBoth)
        Me.frmUnits.Controls.Add(Me.obEnglish)
        Me.frmUnits.Location = New System.Drawing.Point(397, 6)
        Me.frmUnits.Name = "frmUnits"
        Me.frmUnits.Size = New System.Drawing.Size(193, 134)
        Me.frmUnits.TabIndex = 3
        Me.frmUnits.Text = "Project Units:"
        '
        'cmdDefaultType
        '
        Me.cmdDefaultType.Location = New System.Drawing.Point(9, 105)
        Me.cmdDefaultType.Name = "cmdDefaultType"
        Me.cmdDefaultType.Size = New System.Drawing.Size(147, 24)
        Me.cmdDefaultType.TabIndex = 5
        Me.cmdDefaultType.Text = "Set as Project Default"
        Me.cmdDefaultType.Visible = False
        '
        'obMils
        '
        Me.obMils.Location = New System.Drawing.Point(7, 80)
        Me.obMils.Name = "obMils"
        Me.obMils.Properties.Caption = "Metric M-MS/Mil-PS"
        Me.obMils.Properties.RadioGroupIndex = 0
        Me.obMils.Size = New System.Drawing.Size(150, 19)
        Me.obMils.TabIndex = 4
        Me.obMils.TabStop = False
        Me.obMils.Visible = False
        '
        'obMetric
        '
        Me.obMetric.Location = New System.Drawing.Point(7, 54)
        Me.obMetric.Name = "obMetric"
        Me.obMetric.Properties.Caption = "&Metric M-MS/M-PS"
        Me.obMetric.Properties.RadioGroupIndex = 0
        Me.obMetric.Size = New System.Drawing.Size(150, 19)
        Me.obMetric.TabIndex = 3
        Me.obMetric.TabStop = False
        '
        'obInches
        '
        Me.obInches.Location = New System.Drawing.Point(164, 54)
        Me.obInches.Name = "obInches"
        Me.obInches.Properties.Caption = "English (Feet && Inches)"
        Me.obInches.Properties.RadioGroupIndex = 0
        Me.obInches.Size = New System.Drawing.Size(153, 19)
        Me.obInches.TabIndex = 1
        Me.obInches.TabStop = False
        Me.obInches.Visible = False
        '
        'obBoth
        '
        Me.obBoth.Location = New System.Drawing.Point(164, 80)
        Me.obBoth.Name = "obBoth"
        Me.obBoth.Properties.Caption = "English / [Metric]"
        Me.obBoth.Properties.RadioGroupIndex = 0
        Me.obBoth.Size = New System.Drawing.Size(150, 19)
        Me.obBoth.TabIndex = 2
        Me.obBoth.TabStop = False
        Me.obBoth.Visible = False
        '
        'obEnglish
        '
        Me.obEnglish.EditValue = True
        Me.obEnglish.Location = New System.Drawing.Point(6, 27)
        Me.obEnglish.Name = "obEnglish"
        Me.obEnglish.Properties.Caption = "&English (Decimal Feet)"
        Me.obEnglish.Properties.RadioGroupIndex = 0
        Me.obEnglish.Size = New System.Drawing.Size(150, 19)
        Me.obEnglish.TabIndex = 0
        '
        'tbDesc
        '
        Me.tbDesc.Location = New System.Drawing.Point(79, 41)
        Me.tbDesc.Name = "tbDesc"
        Me.tbDesc.Properties.NullValuePrompt = "Project Description"
        Me.tbDesc.Properties.NullValuePromptShowForEmptyValue = True
        Me.tbDesc.Size = New System.Drawing.Size(311, 20)
        Me.tbDesc.TabIndex = 1
        Me.tbDesc.ToolTipIconType = DevExpress.Utils.ToolTipIconType.Hand
        Me.tbDesc.ToolTipTitle = "Project"
        '
        'Projection
        '
        Me.Projection.Controls.Add(Me.tbparam)
        Me.Projection.Controls.Add(Me.tbProjNo)
        Me.Projection.Controls.Add(Me.cbProjections)
        Me.Projection.Controls.Add(Me.cmdDefault)
        Me.Projection.Controls.Add(Me.LabelControl7)
        Me.Projection.Controls.Add(Me.LabelControl9)
        Me.Projection.Controls.Add(Me.LabelControl5)
        Me.Projection.Controls.Add(Me.cbunits)
        Me.Projection.Controls.Add(Me.LuFile)
        Me.Projection.Controls.Add(Me.LabelControl6)
        Me.Projection.Controls.Add(Me.LabelControl8)
        Me.Projection.Controls.Add(Me.LuDatum)
        Me.Projection.Controls.Add(Me.ProjNo)
        Me.Projection.Location = New System.Drawing.Point(14, 232)
        Me.Projection.Name = "Projection"
        Me.Projection.Size = New System.Drawing.Size(576, 249)
        Me.Projection.TabIndex = 2
        Me.Projection.Text = "Coordinate System"
        '
        'tbparam
        '
        Me.tbparam.Location = New System.Drawing.Point(21, 142)
        Me.tbparam.Name = "tbparam"
        Me.tbparam.Size = New System.Drawing.Size(538, 58)
        Me.tbparam.TabIndex = 10
        '
        'tbProjNo
        '
        Me.tbProjNo.Location = New System.Drawing.Point(21, 94)
        Me.tbProjNo.Name = "tbProjNo"
        Me.tbProjNo.Size = New System.Drawing.Size(114, 20)
        Me.tbProjNo.TabIndex = 11
        '
        'cbProjections
        '
        Me.cbProjections.Location = New System.Drawing.Point(21, 47)
        Me.cbProjections.Name = "cbProjections"
        Me.cbProjections.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.cbProjections.Properties.NullText = ""
        Me.cbProjections.Properties.NullValuePrompt = "Select Projection"
        Me.cbProjections.Properties.NullValuePromptShowForEmptyValue = True
        Me.cbProjections.Properties.PopupFormMinSize = New System.Drawing.Size(350, 0)
        Me.cbProjections.Size = New System.Drawing.Size(363, 20)
        Me.cbProjections.TabIndex = 8
        '
        'cmdDefault
        '
        Me.cmdDefault.Location = New System.Drawing.Point(21, 207)
        Me.cmdDefault.Name = "cmdDefault"
        Me.cmdDefault.Size = New System.Drawing.Size(178, 24)
        Me.cmdDefault.TabIndex = 8
        Me.cmdDefault.Text = "Set as Project Default"
        Me.cmdDefault.Visible = False
        '
        'LabelControl7
        '
        Me.LabelControl7.Location = New System.Drawing.Point(21, 122)
        Me.LabelControl7.Name = "LabelControl7"
        Me.LabelControl7.Size = New System.Drawing.Size(59, 13)
        Me.LabelControl7.TabIndex = 6
        Me.LabelControl7.Text = "Parameters:"
        '
        'LabelControl9
        '
        Me.LabelControl9.Location = New System.Drawing.Point(417, 27)
        Me.LabelControl9.Name = "LabelControl9"
        Me.LabelControl9.Size = New System.Drawing.Size(71, 13)
        Me.LabelControl9.TabIndex = 3
        Me.LabelControl9.Text = "Projection File:"
        '
        'LabelControl5
        '
        Me.LabelControl5.Location = New System.Drawing.Point(417, 75)
        Me.LabelControl5.Name = "LabelControl5"
        Me.LabelControl5.Size = New System.Drawing.Size(79, 13)
        Me.LabelControl5.TabIndex = 3
        Me.LabelControl5.Text = "Projection Units:"
        '
        'cbunits
        '
        Me.cbunits.EditValue = ""
        Me.cbunits.Location = New System.Drawing.Point(417, 94)
        Me.cbunits.Name = "cbunits"
        Me.cbunits.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.cbunits.Properties.Items.AddRange(New Object() {"<Default>", "cm", "dm", "m", "km", "kmi", "in", "ft", "yd", "mi", "fath", "ch", "link", "us-in", "us-ft", "us-yd", "us-ch", "us-mi"})
        Me.cbunits.Size = New System.Drawing.Size(143, 20)
        Me.cbunits.TabIndex = 9
        '
        'LuFile
        '
        Me.LuFile.Location = New System.Drawing.Point(417, 47)
        Me.LuFile.Name = "LuFile"
        Me.LuFile.Properties.AutoHeight = False
        Me.LuFile.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Glyph, "", -1, True, True, False, DevExpress.XtraEditors.ImageLocation.MiddleCenter, CType(resources.GetObject("LuFile.Properties.Buttons"), System.Drawing.Image), New DevExpress.Utils.KeyShortcut(System.Windows.Forms.Keys.None), SerializableAppearanceObject1, "", Nothing, Nothing, True)})
        Me.LuFile.Properties.NullText = ""
        Me.LuFile.Size = New System.Drawing.Size(143, 26)
        Me.LuFile.TabIndex = 14
        '
        'LabelControl6
        '
        Me.LabelControl6.Location = New System.Drawing.Point(188, 75)
        Me.LabelControl6.Name = "LabelControl6"
        Me.LabelControl6.Size = New System.Drawing.Size(86, 13)
        Me.LabelControl6.TabIndex = 3
        Me.LabelControl6.Text = "Projection Datum:"
        '
        'LabelControl8
        '
        Me.LabelControl8.Location = New System.Drawing.Point(21, 27)
        Me.LabelControl8.Name = "LabelControl8"
        Me.LabelControl8.Size = New System.Drawing.Size(82, 13)
        Me.LabelControl8.TabIndex = 0
        Me.LabelControl8.Text = "Projection Name:"
        '
        'LuDatum
        '
        Me.LuDatum.Location = New System.Drawing.Point(188, 94)
        Me.LuDatum.Name = "LuDatum"
        Me.LuDatum.Properties.AutoHeight = False
        Me.LuDatum.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Glyph, "", -1, True, True, False, DevExpress.XtraEditors.ImageLocation.MiddleCenter, CType(resources.GetObject("LuDatum.Properties.Buttons"), System.Drawing.Image), New DevExpress.Utils.KeyShortcut(System.Windows.Forms.Keys.None), SerializableAppearanceObject2, "", Nothing, Nothing, True)})
        Me.LuDatum.Properties.NullText = ""
        Me.LuDatum.Size = New System.Drawing.Size(198, 26)
        Me.LuDatum.TabIndex = 13
        '
        'ProjNo
        '
        Me.ProjNo.Location = New System.Drawing.Point(21, 75)
        Me.ProjNo.Name = "ProjNo"
        Me.ProjNo.Size = New System.Drawing.Size(92, 13)
        Me.ProjNo.TabIndex = 0
        Me.ProjNo.Text = "Projection Number:"
        '
        'tbBy
        '
        Me.tbBy.Location = New System.Drawing.Point(79, 75)
        Me.tbBy.Name = "tbBy"
        Me.tbBy.Properties.AppearanceReadOnly.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Italic)
        Me.tbBy.Properties.AppearanceReadOnly.Options.UseFont = True
        Me.tbBy.Properties.ReadOnly = True
        Me.tbBy.Size = New System.Drawing.Size(311, 20)
        Me.tbBy.TabIndex = 2
        Me.tbBy.ToolTipIconType = DevExpress.Utils.ToolTipIconType.Hand
        Me.tbBy.ToolTipTitle = "Project"
        '
        'tbPath
        '
        Me.tbPath.Location = New System.Drawing.Point(79, 142)
        Me.tbPath.Name = "tbPath"
        Me.tbPath.Properties.AppearanceReadOnly.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Italic)
        Me.tbPath.Properties.AppearanceReadOnly.Options.UseFont = True
        Me.tbPath.Properties.ReadOnly = True
        Me.tbPath.Size = New System.Drawing.Size(511, 20)
        Me.tbPath.TabIndex = 4
        Me.tbPath.ToolTipIconType = DevExpress.Utils.ToolTipIconType.Hand
        Me.tbPath.ToolTipTitle = "Project"
        '
        'tbDate
        '
        Me.tbDate.Location = New System.Drawing.Point(79, 106)
        Me.tbDate.Name = "tbDate"
        Me.tbDate.Properties.AppearanceReadOnly.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Italic)
        Me.tbDate.Properties.AppearanceReadOnly.Options.UseFont = True
        Me.tbDate.Properties.ReadOnly = True
        Me.tbDate.Size = New System.Drawing.Size(311, 20)
        Me.tbDate.TabIndex = 3
        Me.tbDate.ToolTipIconType = DevExpress.Utils.ToolTipIconType.Hand
        Me.tbDate.ToolTipTitle = "Project"
        '
        'FBD
        '
        Me.FBD.Description = "Select Custom Project Location"
        Me.FBD.RootFolder = System.Environment.SpecialFolder.MyComputer
        '
        'StyleController1
        '
        Me.StyleController1.AppearanceReadOnly.Options.UseBackColor = True
        Me.StyleController1.AppearanceReadOnly.Options.UseBorderColor = True
        '
        'DxErrorProvider1
        '
        Me.DxErrorProvider1.ContainerControl = Me
        '
        'NewProject
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(610, 524)
        Me.Controls.Add(Me.PanelControl1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "NewProject"
        Me.Text = "New Project"
        CType(Me.PanelControl1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.PanelControl1.ResumeLayout(False)
        Me.PanelControl1.PerformLayout()
        CType(Me.tbProjFileName.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Frame2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Frame2.ResumeLayout(False)
        CType(Me.CbExtentedDirs.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Frame1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Frame1.ResumeLayout(False)
        CType(Me.obPipeline.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.tbName.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.frmUnits, System.ComponentModel.ISupportInitialize).EndInit()
        Me.frmUnits.ResumeLayout(False)
        CType(Me.obMils.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.obMetric.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.obInches.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.obBoth.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.obEnglish.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.tbDesc.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Projection, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Projection.ResumeLayout(False)
        Me.Projection.PerformLayout()
        CType(Me.tbparam.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.tbProjNo.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cbProjections.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cbunits.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LuFile.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LuDatum.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.tbBy.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.tbPath.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.tbDate.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.StyleController1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.DxErrorProvider1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents PanelControl1 As DevExpress.XtraEditors.PanelControl
    Friend WithEvents LabelControl1 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents CmdProjectLocation As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents cmdCancel As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents LabelControl2 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents tbProjFileName As DevExpress.XtraEditors.TextEdit
    Friend WithEvents LabelControl3 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents cmdOK As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents LabelControl4 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents Frame2 As DevExpress.XtraEditors.GroupControl
    Friend WithEvents CbExtentedDirs As DevExpress.XtraEditors.CheckEdit
    Friend WithEvents Frame1 As DevExpress.XtraEditors.GroupControl
    Friend WithEvents obPipeline As DevExpress.XtraEditors.CheckEdit
    Friend WithEvents tbName As DevExpress.XtraEditors.TextEdit
    Friend WithEvents frmUnits As DevExpress.XtraEditors.GroupControl
    Friend WithEvents cmdDefaultType As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents obMils As DevExpress.XtraEditors.CheckEdit
    Friend WithEvents obMetric As DevExpress.XtraEditors.CheckEdit
    Friend WithEvents obInches As DevExpress.XtraEditors.CheckEdit
    Friend WithEvents obBoth As DevExpress.XtraEditors.CheckEdit
    Friend WithEvents obEnglish As DevExpress.XtraEditors.CheckEdit
    Friend WithEvents tbDesc As DevExpress.XtraEditors.TextEdit
    Friend WithEvents Projection As DevExpress.XtraEditors.GroupControl
    Friend WithEvents tbparam As DevExpress.XtraEditors.MemoEdit
    Friend WithEvents tbProjNo As DevExpress.XtraEditors.TextEdit
    Friend WithEvents cbProjections As DevExpress.XtraEditors.LookUpEdit
    Friend WithEvents cmdDefault As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents LabelControl7 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents LabelControl9 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents LabelControl5 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents cbunits As DevExpress.XtraEditors.ComboBoxEdit
    Friend WithEvents LuFile As DevExpress.XtraEditors.LookUpEdit
    Friend WithEvents LabelControl6 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents LabelControl8 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents LuDatum As DevExpress.XtraEditors.LookUpEdit
    Friend WithEvents ProjNo As DevExpress.XtraEditors.LabelControl
    Friend WithEvents tbBy As DevExpress.XtraEditors.TextEdit
    Friend WithEvents tbPath As DevExpress.XtraEditors.TextEdit
    Friend WithEvents tbDate As DevExpress.XtraEditors.TextEdit
    Friend WithEvents FBD As System.Windows.Forms.FolderBrowserDialog
    Friend WithEvents StyleController1 As DevExpress.XtraEditors.StyleController
    Friend WithEvents DxErrorProvider1 As DevExpress.XtraEditors.DXErrorProvider.DXErrorProvider
    Friend WithEvents ToolTipController1 As DevExpress.Utils.ToolTipController

End Class
