Partial Class frmSymbols
    Inherits DevExpress.XtraEditors.XtraForm


    <System.Diagnostics.DebuggerStepThrough()> _
   Private Sub InitializeComponentPart2()
        CType(Me.cbTGMatChangesOnly.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pageStationing.SuspendLayout()
        CType(Me.PanelControl9, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.PanelControl9.SuspendLayout()
        Me.XtraScrollableControl3.SuspendLayout()
        CType(Me.GroupControl33, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupControl33.SuspendLayout()
        CType(Me.CheckEdit5.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.CheckEdit6.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.CheckEdit7.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.CheckEdit8.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.CheckEdit9.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.CheckEdit10.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.CheckEdit11.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LookUpEdit1.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.SpinEdit1.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.TextEdit1.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.TextEdit2.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.TextEdit3.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.GroupControl36, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupControl36.SuspendLayout()
        CType(Me.tbRSuffix.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.tbLSuffix.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.tbOffPrec.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cbOffset.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.GroupControl34, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupControl34.SuspendLayout()
        CType(Me.GroupControl35, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupControl35.SuspendLayout()
        CType(Me.LookUpEdit2.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.CbUseBlock.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.TbStationBlock.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.GroupControl32, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupControl32.SuspendLayout()
        CType(Me.SpMaxLeft.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.SpMaxright.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.GroupControl30, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupControl30.SuspendLayout()
        CType(Me.CbCodes.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.CbAlignProf.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cbStaFormat.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.CbHideBegEnd.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.CbPI.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.GroupControl31, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupControl31.SuspendLayout()
        CType(Me.CheckEdit1.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.CheckEdit2.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.GrpMoveStationBand, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GrpMoveStationBand.SuspendLayout()
        CType(Me.SpMoveStationBand.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.CbSymbols.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.CheckEdit3.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.CheckEdit4.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.CbComma.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.CbUpper.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.TbDescPrefix.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.TbPrefix.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.SpSpacesAfter.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.StaPrec.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pageOwnership.SuspendLayout()
        Me.XtraScrollableControl4.SuspendLayout()
        CType(Me.GroupControl38, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupControl38.SuspendLayout()
        CType(Me.GroupControl46, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupControl46.SuspendLayout()
        CType(Me.TbOwnUsePost.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.GroupControl47, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupControl47.SuspendLayout()
        CType(Me.TbOwnPostSuffix.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.TbOwnPostPrefix.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.GroupControl48, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupControl48.SuspendLayout()
        CType(Me.LookUpEdit3.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cbOwnerStations.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.TbOwnStationTextGap.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PanelControl8, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.PanelControl8.SuspendLayout()
        CType(Me.TbStaPrec.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.chkWrapOwnerName.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cbDogleg.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cbOwnerDisplaySta.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.tbRodPrec.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.TbNoLines.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.CbTable.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.CheckEdit13.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.tbMaxChars.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.GroupControl22, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupControl22.SuspendLayout()
        CType(Me.GroupControl40, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupControl40.SuspendLayout()
        CType(Me.SpinEdit6.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.GrpCol6, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GrpCol6.SuspendLayout()
        CType(Me.tbColWidth6.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cboJust6.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cboTitle6.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.GrpCol5, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GrpCol5.SuspendLayout()
        CType(Me.tbColWidth5.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cboJust5.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cboTitle5.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.GrpCol4, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GrpCol4.SuspendLayout()
        CType(Me.tbColWidth4.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cboJust4.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cboTitle4.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.GroupControl41, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupControl41.SuspendLayout()
        CType(Me.SpinEdit7.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ComboBoxEdit1.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ComboBoxEdit2.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.GroupControl42, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupControl42.SuspendLayout()
        CType(Me.SpinEdit8.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ComboBoxEdit3.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ComboBoxEdit4.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.GroupControl43, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupControl43.SuspendLayout()
        CType(Me.SpinEdit9.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ComboBoxEdit5.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ComboBoxEdit6.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.GroupControl44, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupControl44.SuspendLayout()
        CType(Me.GroupControl45, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupControl45.SuspendLayout()
        CType(Me.CbTableTextStyle.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.CheckEdit17.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.spOwnGapDist.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.CheckEdit18.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.SpinEdit10.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pagePI.SuspendLayout()
        Me.XtraScrollableControl5.SuspendLayout()
        CType(Me.grpPITable, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.grpPITable.SuspendLayout()
        CType(Me.GroupControl51, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupControl51.SuspendLayout()
        CType(Me.GroupControl52, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupControl52.SuspendLayout()
        CType(Me.cboTextStyles.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cbDefAngleFormat.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.seCRVPrec.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.seNEPrec.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.seLLPrec.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.GroupControl50, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupControl50.SuspendLayout()
        CType(Me.cbLayer.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.tbPIRowHeight.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.tbPIScale.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.tbPIDistance.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.CheckEdit12.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.CheckEdit19.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ceLines.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ceTitles.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.seColumn.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.GroupControl49, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupControl49.SuspendLayout()
        Me.F1.SuspendLayout()
        CType(Me.seColWidth1.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cbColumn1.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.F2.SuspendLayout()
        CType(Me.seColWidth2.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cbColumn2.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.F6.SuspendLayout()
        CType(Me.seColWidth6.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cbColumn6.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.F5.SuspendLayout()
        CType(Me.seColWidth5.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cbColumn5.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.F4.SuspendLayout()
        CType(Me.seColWidth4.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cbColumn4.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.F3.SuspendLayout()
        CType(Me.seColWidth3.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cbColumn3.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.grpPIBand, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.grpPIBand.SuspendLayout()
        CType(Me.chkShowPrefix.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.tbPISymbolPI.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cbShowStationspi.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.tbOffSuffixPI.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.tbrsuffixPI.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.GroupControl9, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupControl9.SuspendLayout()
        CType(Me.cbInsertPITablepi.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cbpitableonlypi.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.tbStaPrecPI.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cbleaderpi.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.CbTextStylePI.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cbSpacespi.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.CbPIDropSSpi.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cbFormatPI.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cbIncludeDefpi.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cbUnderlinepi.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pageEnvironmental.SuspendLayout()
        CType(Me.PanelControl5, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.PanelControl5.SuspendLayout()
        CType(Me.GroupControl39, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupControl39.SuspendLayout()
        CType(Me.CheckEdit14.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.tbMinLength.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.CheckEdit15.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.SpinEdit3.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.SpinEdit4.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.CheckEdit16.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.SpinEdit5.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pageMatchlines.SuspendLayout()
        CType(Me.PanelControl2, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.PanelControl2.SuspendLayout()
        CType(Me.GroupControl6, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupControl6.SuspendLayout()
        CType(Me.tbMPPrec.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cbMilePost.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.tbMPSymbol.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.GroupControl2, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupControl2.SuspendLayout()
        CType(Me.GroupControl5, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupControl5.SuspendLayout()
        CType(Me.cbappend.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cbLine2.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.tbML2Prefix.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.GroupControl3, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupControl3.SuspendLayout()
        CType(Me.cbPlusStations.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.GrpTextStyle, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GrpTextStyle.SuspendLayout()
        CType(Me.CbTextStyle.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.tbMLPrefix.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Cbline1.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.GroupControl1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupControl1.SuspendLayout()
        CType(Me.tblength.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.CBFullML.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.GroupControl4, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupControl4.SuspendLayout()
        CType(Me.CbLinearStyle.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pageUserDefined.SuspendLayout()
        CType(Me.PanelControl6, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.PanelControl6.SuspendLayout()
        CType(Me.GridUserbands, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.GridUserbandsV, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pageWeld.SuspendLayout()
        CType(Me.PanelControl7, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.PanelControl7.SuspendLayout()
        CType(Me.GroupControl37, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupControl37.SuspendLayout()
        CType(Me.CbtextStyleWeldJointHeat.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.chkAppendHeatToJoint.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cbAppendDOC.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.SpinEdit2.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.CbtextStyleWeldStation.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.CbSCTables.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pageKeyPlan.SuspendLayout()
        CType(Me.PanelControl4, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.PanelControl4.SuspendLayout()
        CType(Me.GroupControl7, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupControl7.SuspendLayout()
        CType(Me.radVPZoom.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtTrueScale.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cboScales.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.chkcboDwgLayerList.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.GroupControl8, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupControl8.SuspendLayout()
        CType(Me.SpTempWidth.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.chkTemplate.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cbKeyPlanCurrTempColor.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cbKeyPlanTempColor.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'PanelControl1
        '
        Me.PanelControl1.Controls.Add(Me.SplitContainerControl1)
        Me.PanelControl1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PanelControl1.Location = New System.Drawing.Point(0, 0)
        Me.PanelControl1.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.PanelControl1.Name = "PanelControl1"
        Me.PanelControl1.Size = New System.Drawing.Size(1010, 809)
        Me.PanelControl1.TabIndex = 3
        '
        'SplitContainerControl1
        '
        Me.SplitContainerControl1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainerControl1.Location = New System.Drawing.Point(2, 2)
        Me.SplitContainerControl1.Name = "SplitContainerControl1"
        '
        'SplitContainerControl1.Panel1
        '
        Me.SplitContainerControl1.Panel1.Controls.Add(Me.XtraTabControl2)
        Me.SplitContainerControl1.Panel1.Text = "Panel1"
        '
        'SplitContainerControl1.Panel2
        '
        Me.SplitContainerControl1.Panel2.Controls.Add(Me.CmeUnSelectall1)
        Me.SplitContainerControl1.Panel2.Controls.Add(Me.CmdSelectAll1)
        Me.SplitContainerControl1.Panel2.Controls.Add(Me.CmdExecute)
        Me.SplitContainerControl1.Panel2.Controls.Add(Me.XtraTabControl1)
        Me.SplitContainerControl1.Panel2.Text = "Panel2"
        Me.SplitContainerControl1.Size = New System.Drawing.Size(1006, 805)
        Me.SplitContainerControl1.SplitterPosition = 260
        Me.SplitContainerControl1.TabIndex = 2
        Me.SplitContainerControl1.Text = "SplitContainerControl1"
        '
        'XtraTabControl2
        '
        Me.XtraTabControl2.Location = New System.Drawing.Point(12, 6)
        Me.XtraTabControl2.Name = "XtraTabControl2"
        Me.XtraTabControl2.SelectedTabPage = Me.DrawTab
        Me.XtraTabControl2.Size = New System.Drawing.Size(249, 796)
        Me.XtraTabControl2.TabIndex = 1
        Me.XtraTabControl2.TabPages.AddRange(New DevExpress.XtraTab.XtraTabPage() {Me.DrawTab, Me.UpdateTab})
        '
        'DrawTab
        '
        Me.DrawTab.Controls.Add(Me.chkAnnotateCrossings)
        Me.DrawTab.Controls.Add(Me.chkSurfacesDraw)
        Me.DrawTab.Controls.Add(Me.DdBorder)
        Me.DrawTab.Controls.Add(Me.lbGroupSelection)
        Me.DrawTab.Controls.Add(Me.Cbogroup)
        Me.DrawTab.Controls.Add(Me.CbDefBandsDraw)
        Me.DrawTab.Controls.Add(Me.CbKeyPlanDraw)
        Me.DrawTab.Controls.Add(Me.CbWblock)
        Me.DrawTab.Controls.Add(Me.cmdTemplate)
        Me.DrawTab.Controls.Add(Me.CbWeldBandsDraw)
        Me.DrawTab.Controls.Add(Me.CmdBorderEdit)
        Me.DrawTab.Controls.Add(Me.CbPIBandDraw)
        Me.DrawTab.Controls.Add(Me.CBStationingDraw)
        Me.DrawTab.Controls.Add(Me.CbOwnerShipDraw)
        Me.DrawTab.Controls.Add(Me.tbrev)
        Me.DrawTab.Controls.Add(Me.CbMatchLinesDraw)
        Me.DrawTab.Controls.Add(Me.CbEnvironmentalDraw)
        Me.DrawTab.Controls.Add(Me.cbrev)
        Me.DrawTab.Controls.Add(Me.CbPlanViewDraw)
        Me.DrawTab.Controls.Add(Me.CbProfileDraw)
        Me.DrawTab.Controls.Add(Me.CbBorderDraw)
        Me.DrawTab.Controls.Add(Me.CbLeftToRight)
        Me.DrawTab.Controls.Add(Me.CbUserBandsDraw)
        Me.DrawTab.Controls.Add(Me.CbEventFeaturesDraw)
        Me.DrawTab.Controls.Add(Me.CbNorthArrowDraw)
        Me.DrawTab.Controls.Add(Me.GrpNorthArrow)
        Me.DrawTab.Name = "DrawTab"
        Me.DrawTab.Size = New System.Drawing.Size(242, 762)
        Me.DrawTab.Text = "Draw"
        '
        'chkAnnotateCrossings
        '
        Me.chkAnnotateCrossings.Enabled = False
        Me.chkAnnotateCrossings.Location = New System.Drawing.Point(28, 168)
        Me.chkAnnotateCrossings.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.chkAnnotateCrossings.Name = "chkAnnotateCrossings"
        Me.chkAnnotateCrossings.Properties.Caption = "Annotate Crossings"
        Me.chkAnnotateCrossings.Size = New System.Drawing.Size(147, 20)
        Me.chkAnnotateCrossings.TabIndex = 61
        Me.chkAnnotateCrossings.Tag = "AnnotateCrossings"
        Me.chkAnnotateCrossings.ToolTip = "Annotate crossings in viewport (paper space)"
        Me.chkAnnotateCrossings.ToolTipIconType = DevExpress.Utils.ToolTipIconType.Information
        Me.chkAnnotateCrossings.ToolTipTitle = "Plan View"
        '
        'chkSurfacesDraw
        '
        Me.chkSurfacesDraw.Location = New System.Drawing.Point(9, 221)
        Me.chkSurfacesDraw.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.chkSurfacesDraw.Name = "chkSurfacesDraw"
        Me.chkSurfacesDraw.Properties.Caption = "Surface Definitions"
        Me.chkSurfacesDraw.Size = New System.Drawing.Size(136, 20)
        Me.chkSurfacesDraw.TabIndex = 60
        Me.chkSurfacesDraw.Tag = "Surfaces"
        '
        'DdBorder
        '
        Me.DdBorder.Location = New System.Drawing.Point(9, 113)
        Me.DdBorder.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.DdBorder.Name = "DdBorder"
        Me.DdBorder.Properties.BestFitMode = DevExpress.XtraEditors.Controls.BestFitMode.BestFitResizePopup
        Me.DdBorder.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.DdBorder.Properties.NullText = "Select Border"
        Me.DdBorder.Properties.NullValuePrompt = "Select Border"
        Me.DdBorder.Properties.NullValuePromptShowForEmptyValue = True
        Me.DdBorder.Size = New System.Drawing.Size(178, 22)
        Me.DdBorder.TabIndex = 59
        '
        'lbGroupSelection
        '
        Me.lbGroupSelection.Appearance.Font = New System.Drawing.Font("Tahoma", 7.8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbGroupSelection.Appearance.ForeColor = System.Drawing.Color.FromArgb(CType(CType(50, Byte), Integer), CType(CType(50, Byte), Integer), CType(CType(50, Byte), Integer))
        Me.lbGroupSelection.Location = New System.Drawing.Point(9, 667)
        Me.lbGroupSelection.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.lbGroupSelection.Name = "lbGroupSelection"
        Me.lbGroupSelection.Size = New System.Drawing.Size(131, 16)
        Me.lbGroupSelection.TabIndex = 58
        Me.lbGroupSelection.Text = "Select Different Group:"
        '
        'Cbogroup
        '
        Me.Cbogroup.Location = New System.Drawing.Point(9, 687)
        Me.Cbogroup.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.Cbogroup.Name = "Cbogroup"
        Me.Cbogroup.Properties.BestFitMode = DevExpress.XtraEditors.Controls.BestFitMode.BestFitResizePopup
        Me.Cbogroup.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.Cbogroup.Properties.NullText = "Select Different Group"
        Me.Cbogroup.Properties.NullValuePrompt = "Select Different Group"
        Me.Cbogroup.Properties.NullValuePromptShowForEmptyValue = True
        Me.Cbogroup.Size = New System.Drawing.Size(214, 22)
        Me.Cbogroup.TabIndex = 57
        '
        'CbDefBandsDraw
        '
        Me.CbDefBandsDraw.Location = New System.Drawing.Point(9, 495)
        Me.CbDefBandsDraw.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.CbDefBandsDraw.Name = "CbDefBandsDraw"
        Me.CbDefBandsDraw.Properties.Caption = "Deflection Angle"
        Me.CbDefBandsDraw.Size = New System.Drawing.Size(120, 20)
        Me.CbDefBandsDraw.TabIndex = 56
        Me.CbDefBandsDraw.Tag = "DefBand"
        Me.CbDefBandsDraw.ToolTipIconType = DevExpress.Utils.ToolTipIconType.Information
        '
        'CbKeyPlanDraw
        '
        Me.CbKeyPlanDraw.Location = New System.Drawing.Point(9, 526)
        Me.CbKeyPlanDraw.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.CbKeyPlanDraw.Name = "CbKeyPlanDraw"
        Me.CbKeyPlanDraw.Properties.Caption = "Key Plan"
        Me.CbKeyPlanDraw.Size = New System.Drawing.Size(120, 20)
        Me.CbKeyPlanDraw.TabIndex = 55
        Me.CbKeyPlanDraw.Tag = "KeyPlan"
        Me.CbKeyPlanDraw.ToolTipIconType = DevExpress.Utils.ToolTipIconType.Information
        '
        'CbWblock
        '
        Me.CbWblock.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None
        Me.CbWblock.Location = New System.Drawing.Point(9, 27)
        Me.CbWblock.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.CbWblock.Name = "CbWblock"
        Me.CbWblock.Properties.Caption = "Individual Drawings"
        Me.CbWblock.Size = New System.Drawing.Size(136, 20)
        Me.CbWblock.TabIndex = 37
        Me.CbWblock.Tag = "SaveDWG"
        '
        'cmdTemplate
        '
        Me.cmdTemplate.Appearance.Font = New System.Drawing.Font("Wingdings", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(2, Byte))
        Me.cmdTemplate.Appearance.Options.UseFont = True
        Me.cmdTemplate.Location = New System.Drawing.Point(145, 25)
        Me.cmdTemplate.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.cmdTemplate.Name = "cmdTemplate"
        Me.cmdTemplate.Size = New System.Drawing.Size(30, 28)
        Me.cmdTemplate.TabIndex = 54
        Me.cmdTemplate.Text = "1"
        '
        'CbWeldBandsDraw
        '
        Me.CbWeldBandsDraw.Location = New System.Drawing.Point(9, 464)
        Me.CbWeldBandsDraw.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.CbWeldBandsDraw.Name = "CbWeldBandsDraw"
        Me.CbWeldBandsDraw.Properties.Caption = "Weld"
        Me.CbWeldBandsDraw.Size = New System.Drawing.Size(120, 20)
        Me.CbWeldBandsDraw.TabIndex = 53
        Me.CbWeldBandsDraw.Tag = "WeldBand"
        Me.CbWeldBandsDraw.ToolTipIconType = DevExpress.Utils.ToolTipIconType.Information
        '
        'CmdBorderEdit
        '
        Me.CmdBorderEdit.Appearance.Font = New System.Drawing.Font("Webdings", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(2, Byte))
        Me.CmdBorderEdit.Appearance.Options.UseFont = True
        Me.CmdBorderEdit.Location = New System.Drawing.Point(187, 113)
        Me.CmdBorderEdit.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.CmdBorderEdit.Name = "CmdBorderEdit"
        Me.CmdBorderEdit.Size = New System.Drawing.Size(30, 22)
        Me.CmdBorderEdit.TabIndex = 52
        Me.CmdBorderEdit.Text = "@"
        '
        'CbPIBandDraw
        '
        Me.CbPIBandDraw.Location = New System.Drawing.Point(9, 341)
        Me.CbPIBandDraw.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.CbPIBandDraw.Name = "CbPIBandDraw"
        Me.CbPIBandDraw.Properties.Caption = "PI's"
        Me.CbPIBandDraw.Size = New System.Drawing.Size(120, 20)
        Me.CbPIBandDraw.TabIndex = 47
        Me.CbPIBandDraw.Tag = "PIBand"
        Me.CbPIBandDraw.ToolTipIconType = DevExpress.Utils.ToolTipIconType.Information
        '
        'CBStationingDraw
        '
        Me.CBStationingDraw.Location = New System.Drawing.Point(9, 279)
        Me.CBStationingDraw.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.CBStationingDraw.Name = "CBStationingDraw"
        Me.CBStationingDraw.Properties.Caption = "Stationing"
        Me.CBStationingDraw.Size = New System.Drawing.Size(87, 20)
        Me.CBStationingDraw.TabIndex = 40
        Me.CBStationingDraw.Tag = "StationBand"
        Me.CBStationingDraw.ToolTipIconType = DevExpress.Utils.ToolTipIconType.Information
        '
        'CbOwnerShipDraw
        '
        Me.CbOwnerShipDraw.Location = New System.Drawing.Point(9, 310)
        Me.CbOwnerShipDraw.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.CbOwnerShipDraw.Name = "CbOwnerShipDraw"
        Me.CbOwnerShipDraw.Properties.Caption = "Ownership"
        Me.CbOwnerShipDraw.Size = New System.Drawing.Size(120, 20)
        Me.CbOwnerShipDraw.TabIndex = 44
        Me.CbOwnerShipDraw.Tag = "OwnerShip"
        Me.CbOwnerShipDraw.ToolTipIconType = DevExpress.Utils.ToolTipIconType.Information
        '
        'tbrev
        '
        Me.tbrev.Location = New System.Drawing.Point(82, 60)
        Me.tbrev.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.tbrev.Name = "tbrev"
        Me.tbrev.Size = New System.Drawing.Size(141, 22)
        Me.tbrev.TabIndex = 50
        Me.tbrev.Tag = "Rev"
        Me.tbrev.ToolTip = "Update the Revision Attribute for Border."
        Me.tbrev.ToolTipIconType = DevExpress.Utils.ToolTipIconType.Information
        Me.tbrev.ToolTipTitle = "Revision"
        '
        'CbMatchLinesDraw
        '
        Me.CbMatchLinesDraw.Location = New System.Drawing.Point(9, 403)
        Me.CbMatchLinesDraw.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.CbMatchLinesDraw.Name = "CbMatchLinesDraw"
        Me.CbMatchLinesDraw.Properties.Caption = "Matchlines"
        Me.CbMatchLinesDraw.Size = New System.Drawing.Size(87, 20)
        Me.CbMatchLinesDraw.TabIndex = 41
        Me.CbMatchLinesDraw.Tag = "MatchLine"
        Me.CbMatchLinesDraw.ToolTipIconType = DevExpress.Utils.ToolTipIconType.Information
        '
        'CbEnvironmentalDraw
        '
        Me.CbEnvironmentalDraw.Location = New System.Drawing.Point(9, 372)
        Me.CbEnvironmentalDraw.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.CbEnvironmentalDraw.Name = "CbEnvironmentalDraw"
        Me.CbEnvironmentalDraw.Properties.Caption = "Environmental"
        Me.CbEnvironmentalDraw.Size = New System.Drawing.Size(120, 20)
        Me.CbEnvironmentalDraw.TabIndex = 42
        Me.CbEnvironmentalDraw.Tag = "EnvironmentalBand"
        Me.CbEnvironmentalDraw.ToolTipIconType = DevExpress.Utils.ToolTipIconType.Information
        '
        'cbrev
        '
        Me.cbrev.Location = New System.Drawing.Point(9, 60)
        Me.cbrev.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.cbrev.Name = "cbrev"
        Me.cbrev.Properties.Caption = "Revision"
        Me.cbrev.Size = New System.Drawing.Size(77, 20)
        Me.cbrev.TabIndex = 49
        Me.cbrev.Tag = "RevToggle"
        Me.cbrev.ToolTipIconType = DevExpress.Utils.ToolTipIconType.Information
        '
        'CbPlanViewDraw
        '
        Me.CbPlanViewDraw.Location = New System.Drawing.Point(9, 144)
        Me.CbPlanViewDraw.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.CbPlanViewDraw.Name = "CbPlanViewDraw"
        Me.CbPlanViewDraw.Properties.Caption = "Plan View"
        Me.CbPlanViewDraw.Size = New System.Drawing.Size(120, 20)
        Me.CbPlanViewDraw.TabIndex = 46
        Me.CbPlanViewDraw.Tag = "PLanView"
        Me.CbPlanViewDraw.ToolTip = "Plan View "" Viewport"""
        Me.CbPlanViewDraw.ToolTipIconType = DevExpress.Utils.ToolTipIconType.Information
        Me.CbPlanViewDraw.ToolTipTitle = "Plan View"
        '
        'CbProfileDraw
        '
        Me.CbProfileDraw.Location = New System.Drawing.Point(9, 193)
        Me.CbProfileDraw.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.CbProfileDraw.Name = "CbProfileDraw"
        Me.CbProfileDraw.Properties.Caption = "Profile"
        Me.CbProfileDraw.Size = New System.Drawing.Size(87, 20)
        Me.CbProfileDraw.TabIndex = 36
        Me.CbProfileDraw.Tag = "Profile"
        Me.CbProfileDraw.ToolTip = "Draw Profile On each Executed Sheet."
        Me.CbProfileDraw.ToolTipIconType = DevExpress.Utils.ToolTipIconType.Information
        Me.CbProfileDraw.ToolTipTitle = "Profile"
        '
        'CbBorderDraw
        '
        Me.CbBorderDraw.Location = New System.Drawing.Point(9, 89)
        Me.CbBorderDraw.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.CbBorderDraw.Name = "CbBorderDraw"
        Me.CbBorderDraw.Properties.Caption = "Border"
        Me.CbBorderDraw.Size = New System.Drawing.Size(120, 20)
        Me.CbBorderDraw.TabIndex = 45
        Me.CbBorderDraw.Tag = "BorderDraw"
        Me.CbBorderDraw.ToolTip = "Title Block ""Border"""
        Me.CbBorderDraw.ToolTipIconType = DevExpress.Utils.ToolTipIconType.Information
        Me.CbBorderDraw.ToolTipTitle = "Border"
        '
        'CbLeftToRight
        '
        Me.CbLeftToRight.Location = New System.Drawing.Point(114, 560)
        Me.CbLeftToRight.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.CbLeftToRight.Name = "CbLeftToRight"
        Me.CbLeftToRight.Properties.Caption = "Left to Right"
        Me.CbLeftToRight.Size = New System.Drawing.Size(120, 20)
        Me.CbLeftToRight.TabIndex = 48
        Me.CbLeftToRight.Tag = "Direction"
        Me.CbLeftToRight.ToolTipIconType = DevExpress.Utils.ToolTipIconType.Information
        '
        'CbUserBandsDraw
        '
        Me.CbUserBandsDraw.Location = New System.Drawing.Point(9, 433)
        Me.CbUserBandsDraw.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.CbUserBandsDraw.Name = "CbUserBandsDraw"
        Me.CbUserBandsDraw.Properties.Caption = "User Defined "
        Me.CbUserBandsDraw.Size = New System.Drawing.Size(120, 20)
        Me.CbUserBandsDraw.TabIndex = 39
        Me.CbUserBandsDraw.Tag = "UserBands"
        Me.CbUserBandsDraw.ToolTipIconType = DevExpress.Utils.ToolTipIconType.Information
        '
        'CbEventFeaturesDraw
        '
        Me.CbEventFeaturesDraw.Location = New System.Drawing.Point(9, 249)
        Me.CbEventFeaturesDraw.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.CbEventFeaturesDraw.Name = "CbEventFeaturesDraw"
        Me.CbEventFeaturesDraw.Properties.Caption = "Event Features"
        Me.CbEventFeaturesDraw.Size = New System.Drawing.Size(120, 20)
        Me.CbEventFeaturesDraw.TabIndex = 38
        Me.CbEventFeaturesDraw.Tag = "Material"
        Me.CbEventFeaturesDraw.ToolTipIconType = DevExpress.Utils.ToolTipIconType.Information
        '
        'CbNorthArrowDraw
        '
        Me.CbNorthArrowDraw.Location = New System.Drawing.Point(9, 560)
        Me.CbNorthArrowDraw.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.CbNorthArrowDraw.Name = "CbNorthArrowDraw"
        Me.CbNorthArrowDraw.Properties.Caption = "North Arrow"
        Me.CbNorthArrowDraw.Size = New System.Drawing.Size(120, 20)
        Me.CbNorthArrowDraw.TabIndex = 43
        Me.CbNorthArrowDraw.Tag = "NorthToggle"
        Me.CbNorthArrowDraw.ToolTip = "Insert North Arrow on Executed Sheets"
        Me.CbNorthArrowDraw.ToolTipIconType = DevExpress.Utils.ToolTipIconType.Information
        Me.CbNorthArrowDraw.ToolTipTitle = "North Arrow"
        '
        'GrpNorthArrow
        '
        Me.GrpNorthArrow.BorderStyle = DevExpress.XtraEditors.Controls.BorderStyles.NoBorder
        Me.GrpNorthArrow.Controls.Add(Me.TbNorthArrow)
        Me.GrpNorthArrow.Controls.Add(Me.CmdSelectNorthArrow)
        Me.GrpNorthArrow.Location = New System.Drawing.Point(9, 598)
        Me.GrpNorthArrow.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.GrpNorthArrow.Name = "GrpNorthArrow"
        Me.GrpNorthArrow.ShowCaption = False
        Me.GrpNorthArrow.Size = New System.Drawing.Size(214, 57)
        Me.GrpNorthArrow.TabIndex = 51
        '
        'TbNorthArrow
        '
        Me.TbNorthArrow.Location = New System.Drawing.Point(3, 30)
        Me.TbNorthArrow.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.TbNorthArrow.Name = "TbNorthArrow"
        Me.TbNorthArrow.Size = New System.Drawing.Size(208, 22)
        Me.TbNorthArrow.TabIndex = 5
        Me.TbNorthArrow.ToolTipIconType = DevExpress.Utils.ToolTipIconType.Information
        '
        'CmdSelectNorthArrow
        '
        Me.CmdSelectNorthArrow.Location = New System.Drawing.Point(3, 4)
        Me.CmdSelectNorthArrow.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.CmdSelectNorthArrow.Name = "CmdSelectNorthArrow"
        Me.CmdSelectNorthArrow.Size = New System.Drawing.Size(87, 23)
        Me.CmdSelectNorthArrow.TabIndex = 6
        Me.CmdSelectNorthArrow.Text = "North Arrow"
        Me.CmdSelectNorthArrow.ToolTip = "Use to select the North Arrow block"
        Me.CmdSelectNorthArrow.ToolTipIconType = DevExpress.Utils.ToolTipIconType.Information
        Me.CmdSelectNorthArrow.ToolTipTitle = "North Arrow Block"
        '
        'UpdateTab
        '
        Me.UpdateTab.Controls.Add(Me.CbRebuild)
        Me.UpdateTab.Controls.Add(Me.chkUpdateAnnotateCrossings)
        Me.UpdateTab.Controls.Add(Me.chkSurfaces)
        Me.UpdateTab.Controls.Add(Me.CbDefAngle)
        Me.UpdateTab.Controls.Add(Me.CbKeyPlan)
        Me.UpdateTab.Controls.Add(Me.CbWeldBands)
        Me.UpdateTab.Controls.Add(Me.cbPLanView)
        Me.UpdateTab.Controls.Add(Me.CbPIband)
        Me.UpdateTab.Controls.Add(Me.CbUserBands)
        Me.UpdateTab.Controls.Add(Me.cbborder)
        Me.UpdateTab.Controls.Add(Me.CbPipeBand)
        Me.UpdateTab.Controls.Add(Me.CbOwnership)
        Me.UpdateTab.Controls.Add(Me.CbEfeatures)
        Me.UpdateTab.Controls.Add(Me.CbStation)
        Me.UpdateTab.Controls.Add(Me.cbnorth)
        Me.UpdateTab.Controls.Add(Me.CbHyperlink)
        Me.UpdateTab.Controls.Add(Me.CbEnvironment)
        Me.UpdateTab.Controls.Add(Me.CbUpMatchlines)
        Me.UpdateTab.Controls.Add(Me.CbProfile)
        Me.UpdateTab.Name = "UpdateTab"
        Me.UpdateTab.Size = New System.Drawing.Size(242, 762)
        Me.UpdateTab.Text = "Update"
        '
        'CbRebuild
        '
        Me.CbRebuild.Location = New System.Drawing.Point(15, 18)
        Me.CbRebuild.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.CbRebuild.Name = "CbRebuild"
        Me.CbRebuild.Properties.Caption = "Rebuild"
        Me.CbRebuild.Size = New System.Drawing.Size(77, 20)
        Me.CbRebuild.TabIndex = 56
        Me.CbRebuild.Tag = "Rebuild"
        '
        'chkUpdateAnnotateCrossings
        '
        Me.chkUpdateAnnotateCrossings.Enabled = False
        Me.chkUpdateAnnotateCrossings.Location = New System.Drawing.Point(31, 84)
        Me.chkUpdateAnnotateCrossings.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.chkUpdateAnnotateCrossings.Name = "chkUpdateAnnotateCrossings"
        Me.chkUpdateAnnotateCrossings.Properties.Caption = "Annotate Crossings"
        Me.chkUpdateAnnotateCrossings.Size = New System.Drawing.Size(147, 20)
        Me.chkUpdateAnnotateCrossings.TabIndex = 55
        Me.chkUpdateAnnotateCrossings.Tag = "AnnotateCrossingsUpdate"
        Me.chkUpdateAnnotateCrossings.ToolTip = "Annotate crossings in viewport (paper space)"
        Me.chkUpdateAnnotateCrossings.ToolTipIconType = DevExpress.Utils.ToolTipIconType.Information
        Me.chkUpdateAnnotateCrossings.ToolTipTitle = "Plan View"
        '
        'chkSurfaces
        '
        Me.chkSurfaces.Location = New System.Drawing.Point(15, 166)
        Me.chkSurfaces.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.chkSurfaces.Name = "chkSurfaces"
        Me.chkSurfaces.Properties.Caption = "Surface Definitions"
        Me.chkSurfaces.Size = New System.Drawing.Size(145, 20)
        Me.chkSurfaces.TabIndex = 54
        Me.chkSurfaces.Tag = "Surfaces"
        '
        'CbDefAngle
        '
        Me.CbDefAngle.Location = New System.Drawing.Point(15, 410)
        Me.CbDefAngle.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.CbDefAngle.Name = "CbDefAngle"
        Me.CbDefAngle.Properties.Caption = "Deflection Angle"
        Me.CbDefAngle.Size = New System.Drawing.Size(120, 20)
        Me.CbDefAngle.TabIndex = 53
        Me.CbDefAngle.Tag = "DefAngle"
        Me.CbDefAngle.ToolTipIconType = DevExpress.Utils.ToolTipIconType.Information
        '
        'CbKeyPlan
        '
        Me.CbKeyPlan.Location = New System.Drawing.Point(15, 437)
        Me.CbKeyPlan.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.CbKeyPlan.Name = "CbKeyPlan"
        Me.CbKeyPlan.Properties.Caption = "Key Plan"
        Me.CbKeyPlan.Size = New System.Drawing.Size(120, 20)
        Me.CbKeyPlan.TabIndex = 52
        Me.CbKeyPlan.Tag = "KeyPlan"
        Me.CbKeyPlan.ToolTipIconType = DevExpress.Utils.ToolTipIconType.Information
        '
        'CbWeldBands
        '
        Me.CbWeldBands.Location = New System.Drawing.Point(15, 383)
        Me.CbWeldBands.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.CbWeldBands.Name = "CbWeldBands"
        Me.CbWeldBands.Properties.Caption = "Weld"
        Me.CbWeldBands.Size = New System.Drawing.Size(146, 20)
        Me.CbWeldBands.TabIndex = 51
        Me.CbWeldBands.Tag = "WeldBands"
        '
        'cbPLanView
        '
        Me.cbPLanView.Location = New System.Drawing.Point(14, 58)
        Me.cbPLanView.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.cbPLanView.Name = "cbPLanView"
        Me.cbPLanView.Properties.Caption = "Plan View"
        Me.cbPLanView.Size = New System.Drawing.Size(146, 20)
        Me.cbPLanView.TabIndex = 49
        Me.cbPLanView.Tag = "ViewPort"
        '
        'CbPIband
        '
        Me.CbPIband.Location = New System.Drawing.Point(15, 274)
        Me.CbPIband.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.CbPIband.Name = "CbPIband"
        Me.CbPIband.Properties.Caption = "PI"
        Me.CbPIband.Size = New System.Drawing.Size(146, 20)
        Me.CbPIband.TabIndex = 48
        Me.CbPIband.Tag = "PI"
        '
        'CbUserBands
        '
        Me.CbUserBands.Location = New System.Drawing.Point(15, 356)
        Me.CbUserBands.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.CbUserBands.Name = "CbUserBands"
        Me.CbUserBands.Properties.Caption = "User Defined"
        Me.CbUserBands.Size = New System.Drawing.Size(146, 20)
        Me.CbUserBands.TabIndex = 47
        Me.CbUserBands.Tag = "UserBands"
        '
        'cbborder
        '
        Me.cbborder.Location = New System.Drawing.Point(15, 112)
        Me.cbborder.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.cbborder.Name = "cbborder"
        Me.cbborder.Properties.Caption = "Border"
        Me.cbborder.Size = New System.Drawing.Size(146, 20)
        Me.cbborder.TabIndex = 38
    End Sub

End Class
