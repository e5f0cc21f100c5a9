' Code-behind of frmSymbols ("Create / Update Sheets"): its settings, lookups, buttons and the sheet run.
Imports DevExpress.XtraEditors

Partial Class frmSymbols
    ''' <summary>
    ''' Settings store; every read and write here goes through its "AlignmentDB" scope, with the
    ''' section and key taken from the map.
    ''' </summary>
    Private ReadOnly Us As New BSD_Settings
    ''' <summary>
    ''' Drawing routines for the bands; every call passes the sheet's corner, its length and its
    ''' scale.
    ''' </summary>
    Private ReadOnly Drw As New glbDraw
    ''' <summary>
    ''' Readers and calculators; several of them leave their results in shared globals that this
    ''' form reads next, such as ptCalcX/ptCalcY after calc_ptFromHSta, and ProfMnEl/ProfMxEl after
    ''' the profile reads.
    ''' </summary>
    Private ReadOnly Utl As New glbUtils
    ''' <summary>
    ''' True while LoadSettings fills the controls and while Load sets the group. Their change
    ''' events still fire, and SettingChanged and Cbogroup_EditValueChanged check this flag so they
    ''' neither save nor reload.
    ''' </summary>
    Private Loading As Boolean
    ''' <summary>
    ''' Each bound control with the map entry it was loaded from. Its keys are exactly what SaveAll
    ''' writes. LoadSettings fills it, one entry per control, and keeps the first entry it finds for
    ''' that control.
    ''' </summary>
    Private Bound As New Dictionary(Of Control, String())
    ''' <summary>The sheets of the current group; the Draw column marks the chosen ones.</summary>
    Public Property Sheets As DataTable
    ''' <summary>Bands that failed in the last run, as "sheet band: message".</summary>
    Public ReadOnly Property RunErrors As New List(Of String)

    ' control|section|key|default: the section and key are those the drawing routines read. A "#" default stores the
    ' combo's index. The Draw and Update switches, read only here, sit in SheetDraw and SheetUpdate under their Tags.
    Private Const Map As String = "
tbrev|SheetExtract|Rev|
DdBorder|SheetExtract|Border|
CbLeftToRight|SheetExtract|Direction|True
TbNorthArrow|SheetDraw|NorthArrow|
tbHorScale|SheetExtract|Scale|400
tbVerScale|ProfExtract|VerScale|200
tbVSpace|ProfExtract|VSpace|10
tbHSpace|ProfExtract|HSpace|50
cbShowHorGrid|ProfExtract|ShowHorGrid|False
tbMinorGridLn|ProfExtract|MinorGridLN|0
txtVertRangeMin|ProfExtract|RangeMin|0
txtVertRangeMax|ProfExtract|RangeMax|100
Cbstationsoff|ProfExtract|StaOFF|False
cbStaLocation|ProfExtract|StaLocation|False
cbEq|ProfExtract|EQGrid|False
tbGridStaTxtHt|ProfExtract|GridStaTxtHt|0.08
tbGridStaTxtAng|ProfExtract|GridStaTxtAng|0
tbstaoffset|ProfExtract|StaOffset|0
TbMLProftext|ProfExtract|MLProfText|0.08
cbMlProfile|SheetExtract|CBMLProfile|True
tbGridStaFont|ProfExtract|GridStaFont|Romans
cbEQTextStyle|ProfExtract|EquationTextStyle|-1
cbEQLinearStyle|ProfExtract|EquationLinearStyle|-1
CbElevationTextStyle|ProfExtract|ElevationTextStyle|-1
cbfirstelevations|ProfExtract|ShowFirstElevValues|False
TbElevPrec|ProfExtract|ElevationPrec|0
OpLeft|ProfExtract|ElevationLeft|False
OpRight|ProfExtract|ElevationRight|False
OpBoth|ProfExtract|ElevationBoth|True
tbMinElev|ProfExtract|MinElev|-1000
tbMaxElev|ProfExtract|MaxElev|10000
TbOffset|ProfExtract|Offset|10
cbSmooth|ProfExtract|Smooth|False
cbIncludecl|ProfExtract|IncludeCL|False
cbProgenDB|ProfExtract|ProgenDB|False
chkChainage|ProfExtract|ProfileStationing|False
cbChainageSelection|ProfExtract|ChainageSelect|100
cbChainageTextStyle|ProfExtract|ChainageStationingTextStyle|-1
spinChainagePrec|ProfExtract|ChainStaPrec|0
chkTicPlace|ProfExtract|TicAbove|False
chkCrossing|ProfExtract|CrossingStation|False
chkMaterial|ProfExtract|MaterialStation|False
chkPI|ProfExtract|PIStation|False
chkDesc|ProfExtract|Description|False
chkTopOfPipe|ProfExtract|TopOfPipe|False
cbTOPSurface|ProfExtract|TopOfPipeProgen|-1
cbTOPTextStyle|ProfExtract|TOPTextStyle|-1
spinTOPPrec|ProfExtract|TOPPrec|0
chkNaturalGround|ProfExtract|NaturalGround|False
cbNGSurface|ProfExtract|NaturalGroundProgen|-1
cbNGTextStyle|ProfExtract|NGTextStyle|-1
spinNGPrec|ProfExtract|NGPrec|0
chkDepthOfCover|ProfExtract|DepthOfCover|False
cbDOCTextStyle|ProfExtract|DOCTextStyle|-1
spinDOCPrec|ProfExtract|DOCPrec|0
cbDisplaySta|MatTable1|Stations|False
cbShowDistance|MatTable1|ShowDistance|False
cbIncludeDim|MatTable1|IncludeDim|False
cbautonum|MatTable1|AutoNum|False
Cbbom|MatTable1|includebom|False
cbBestFit|MatTable1|BestFit|False
CbAdjust|MatTable1|DrawBubble|False
cbDescription|MatTable1|ShowDescription|False
cbHalfMatchline|MatTable1|HalfMatchline|False
CbTextStyleStation|SheetExtract|MatStationTextStyle|-1
cbTGMatChangesOnly|MaterialStations|TGMatChangesOnly|False
TbVertgap|MaterialStations|VertGap|0
TbVertGapOther|MaterialStations|VertGapOther|0
CbUseMp|MaterialStations|UseMP|False
tbUseMPPrefix|MaterialStations|UseMPPrefix|
tbUseMPSuffix|MaterialStations|UseMPsuffix|
cbabove|MatTable1|Above|False
cbincsep|MatTable1|IncludeDimSep|False
cbMatchHeight|MatTable1|MatchSeperatorHeight|False
CbTextStyleDimension|SheetExtract|MatDimensionTextStyle|-1
SpArrowScale|MatTable1|ArrowScale|1
SpDistPrec|MatTable1|DisPrec|0
cbodimStyle|MatTable1|DimStyle|Length Above Bubble
SpDimTextgap|MatTable1|DimTextGap|0
CbTextStyleBOM|SheetExtract|MatBOMTextTextStyle|-1
cbtitles|MatTable1|Titles|False
cblines|MatTable1|Lines|False
SpRowHeight|MatTable1|RowHT|0.125
SpNumcols|MatTable1|NumCols|3
cboTitle1|MatTable1|Title1|ITEM
cboTitle2|MatTable1|Title2|DESCRIPTION
cboTitle3|MatTable1|Title3|QTY
tbColWidth1|MatTable1|ColWidth1|0.5
tbColWidth2|MatTable1|ColWidth2|2.0
tbColWidth3|MatTable1|ColWidth3|0.5
cboJust1|MatTable1|Just1|MiddleCenter
cboJust2|MatTable1|Just2|MiddleLeft
cboJust3|MatTable1|Just3|MiddleCenter
cbUOM|MatTable1|UOM|False
cbUOMSpace|MatTable1|SpaceUOM|False
SpBubbleradius|MatTable1|Radius|0.09
SpMaxChar|MatTable1|BubbleMaxChar|3
spBubbleGap|MatTable1|BubbleGap|0
CbTextStyleBubble|SheetExtract|MatBubbleTextTextStyle|-1
CbTextStyleDesc|SheetExtract|MatDescTextStyle|-1
cbStaFormat|SheetExtract|StationFormat|#0
CbAlignProf|SheetExtract|AlignProfile|False
StaPrec|SheetExtract|StaPrec|0
CbUpper|SheetExtract|Upper|False
TbPrefix|SheetExtract|StationPrefix|
CbComma|SheetExtract|Comma|True
SpSpacesAfter|SheetExtract|DescPrefixSpaces|0
CheckEdit4|SheetExtract|UseMP|False
TbDescPrefix|SheetExtract|DescPrefix|
CbHideBegEnd|SheetExtract|HideBegEnd|False
CbCodes|SheetExtract|MatchCode|False
CheckEdit3|SheetExtract|AppendDesc|True
CbSymbols|SheetExtract|Symbols|False
SpMoveStationBand|SheetExtract|VerGap|0.25
CbPI|SheetExtract|IncludePI|False
SpMaxLeft|SheetExtract|MaxOff|10
SpMaxright|SheetExtract|MaxOffR|10
LookUpEdit2|SheetExtract|StationTextStyle|-1
CbUseBlock|SheetExtract|cbUseBlock|False
TbStationBlock|SheetExtract|tbUseBlock|<NONE>
cbOffset|SheetExtract|IncludeOffset|True
tbOffPrec|SheetExtract|OffPrec|0
tbLSuffix|SheetExtract|OffSuffix|LT.
tbRSuffix|SheetExtract|RSuffix|RT.
LookUpEdit1|SheetExtract|PiTextStyle|-1
CheckEdit11|SheetExtract|PIUnderline|False
CheckEdit10|SheetExtract|IncludeDef|False
CheckEdit9|SheetExtract|PIFormat|False
CheckEdit8|SheetExtract|PIFormatDropSS|False
CheckEdit7|SheetExtract|IncludeSpaces|False
CheckEdit5|SheetExtract|PIShowStations|True
CheckEdit6|SheetExtract|CBLeader|False
TextEdit3|SheetExtract|PISymbol|<
TextEdit2|SheetExtract|PILSuffix|LT.
TextEdit1|SheetExtract|PIRSuffix|RT.
SpinEdit1|SheetExtract|PIStaPrec|0
TbNoLines|PropertyBand|NoLines|0
tbMaxChars|PropertyBand|MaxChars|30
tbRodPrec|PropertyBand|RoddagePrec|2
cbDogleg|PropertyBand|DogLeg|False
chkWrapOwnerName|PropertyBand|WrapOwnerName|False
cbOwnerDisplaySta|PropertyBand|DisplaySta|True
CbTable|PropertyBand|OwnershipTable|False
TbStaPrec|PropertyBand|StationPrec|0
CheckEdit13|PropertyBand|Upper|False
LookUpEdit3|PropertyStations|OwnershipStationTextStyle|-1
TbOwnStationTextGap|PropertyStations|VerticalGap|0
cbOwnerStations|PropertyStations|Stations|False
TbOwnUsePost|PropertyStations|UseMP|False
TbOwnPostPrefix|PropertyStations|UseMPPrefix|MP
TbOwnPostSuffix|PropertyStations|UseMPSuffix|
spOwnGapDist|PropTable1|Gap|0.0
CheckEdit17|PropTable1|Titles|True
CheckEdit18|PropTable1|Lines|True
SpinEdit10|PropTable1|RowHT|0.125
CbTableTextStyle|PropTable1|OwnershipTableTextStyle|-1
SpinEdit6|PropTable1|NumCols|0
ComboBoxEdit6|PropTable1|Title1|ParcelNo
ComboBoxEdit4|PropTable1|Title2|OwnerName
ComboBoxEdit2|PropTable1|Title3|County
cboTitle4|PropTable1|Title4|City,State
cboTitle5|PropTable1|Title5|Roddage
cboTitle6|PropTable1|Title6|LinearFeet
SpinEdit9|PropTable1|ColWidth1|0.5
SpinEdit8|PropTable1|ColWidth2|2.0
SpinEdit7|PropTable1|ColWidth3|0.5
tbColWidth4|PropTable1|ColWidth4|0.75
tbColWidth5|PropTable1|ColWidth5|0.75
tbColWidth6|PropTable1|ColWidth6|1.0
ComboBoxEdit5|PropTable1|Just1|MiddleCenter
ComboBoxEdit3|PropTable1|Just2|MiddleCenter
ComboBoxEdit1|PropTable1|Just3|MiddleCenter
cboJust4|PropTable1|Just4|MiddleCenter
cboJust5|PropTable1|Just5|MiddleCenter
cboJust6|PropTable1|Just6|MiddleCenter
CbTextStylePI|PIBand|PITextStyle|-1
cbUnderlinepi|PIBand|PIUnderline|False
cbIncludeDefpi|PIBand|IncludeDef|False
chkShowPrefix|PIBand|PIShowPrefix|False
cbFormatPI|PIBand|PIFormat|False
tbPISymbolPI|PIBand|PISymbol|PI
CbPIDropSSpi|PIBand|PIFormatDropSS|False
tbOffSuffixPI|PIBand|PILSuffix|LT.
cbSpacespi|PIBand|IncludeSpaces|False
tbrsuffixPI|PIBand|PIRSuffix|RT.
cbleaderpi|PIBand|CBLeader_pi|False
cbShowStationspi|PIBand|PIShowStations|True
tbStaPrecPI|PIBand|PIStaPrec|0
cbInsertPITablepi|PIBand|InsertTable|False
cbpitableonlypi|PIBand|TableOnly|False
SpinEdit4|EnvBand|NoLines|0
tbMinLength|EnvBand|MinLength|0
CheckEdit15|EnvBand|DisplaySta|False
SpinEdit5|EnvBand|MaxChars|30
CheckEdit16|EnvBand|Upper|False
SpinEdit3|EnvBand|StationPrec|0
CheckEdit14|EnvBand|PlanView|False
CbLinearStyle|SheetExtract|MatchlineStyle|-1
CBFullML|SheetExtract|FullMatchline|True
tblength|SheetExtract|MLlength|2.0
Cbline1|SheetExtract|CBMLLine1|True
cbPlusStations|SheetExtract|CBPlusStations|True
CbTextStyle|SheetExtract|MatchlineTextStyle|-1
tbMLPrefix|SheetExtract|MLPrefix|STA. 
cbLine2|SheetExtract|CBMLLine2|True
cbappend|SheetExtract|MLAppend|False
tbML2Prefix|SheetExtract|ML2Prefix|SHT. 
cbMilePost|SheetExtract|CBMilePost|False
tbMPSymbol|SheetExtract|MPSymbol|-1
tbMPPrec|SheetExtract|MPPrecision|0
ObRR|SheetExtract|obRR|True
CbSCTables|WeldBand|SCTable|SC_WELD
CbtextStyleWeldStation|WeldBand|StationTextStyle|-1
SpinEdit2|WeldBand|StaPrec|0
chkUseSlopeStation|WeldBand|UseSlopeStation|False
cbAppendDOC|WeldBand|AppendDOC|False
chkAppendHeatToJoint|WeldBand|AppendHeat|False
CbtextStyleWeldJointHeat|WeldBand|JointHeatTextStyle|-1
radVPZoom|KeyPlan|ZoomExtents|False
cboScales|KeyPlan|VPScale|
SpTempWidth|KeyPlan|TempWidth|0
chkTemplate|KeyPlan|AllTemplates|False
cbKeyPlanCurrTempColor|KeyPlan|CurrTempColor|
cbKeyPlanTempColor|KeyPlan|TempColor|"

    ''' <summary>
    ''' The hosted data rows get their Tags here, and each band's Draw switch is wired to show or
    ''' hide its settings page.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
        ' The hosted rows save under their Tag: row digit plus "Owner" for the ownership band, the row for the others.
        Dim owners() As Control = {OwnerShipDataRow_Ctrl1, OwnershipDataRow_Ctrl2, OwnershipDataRow_Ctrl3, OwnershipDataRow_Ctrl4,
                                   OwnershipDataRow_Ctrl5, OwnershipDataRow_Ctrl6, OwnershipDataRow_Ctrl7}
        ' The Tag follows the row's position: the first row gets "1Owner" and the seventh gets
        ' "7Owner".
        For r = 0 To owners.Length - 1 : owners(r).Tag = (r + 1) & "Owner" : Next
        EnvirDataRow_Ctrl1.Tag = "1Env"
        ' Weld rows carry only their digit, so "1", "2" and "3" are the keys they save under.
        WeldDataRow_Ctrl1.Tag = "1" : WeldDataRow_Ctrl2.Tag = "2" : WeldDataRow_Ctrl3.Tag = "3"
        ' A band's settings page is on the tab strip, and enabled, while its Draw switch is on.
        For Each kv In BandPages()
            ' Copied into locals that belong to this pass, so each handler captures its own switch
            ' and page rather than the last pair in the loop.
            Dim sw = kv.Key, pg = kv.Value
            ' The page follows the switch on every change. LoadSettings repeats the sync once at
            ' the end, for switches whose loaded value raised no change.
            AddHandler sw.CheckedChanged, Sub()
                                              pg.PageVisible = sw.Checked
                                              pg.PageEnabled = sw.Checked
                                          End Sub
        Next
    End Sub

    ''' <summary>
    ''' Built afresh on each call. There are eleven pairs, each a band's Draw switch with the page
    ''' that holds its settings. The constructor and LoadSettings both walk it.
    ''' </summary>
    Private Function BandPages() As Dictionary(Of CheckEdit, DevExpress.XtraTab.XtraTabPage)
        Return New Dictionary(Of CheckEdit, DevExpress.XtraTab.XtraTabPage) From {
            {CbProfileDraw, pageProfile}, {chkSurfacesDraw, pageSurfaceDef}, {CbEventFeaturesDraw, pageEventFeatures},
            {CBStationingDraw, pageStationing}, {CbOwnerShipDraw, pageOwnership}, {CbPIBandDraw, pagePI},
            {CbEnvironmentalDraw, pageEnvironmental}, {CbMatchLinesDraw, pageMatchlines}, {CbUserBandsDraw, pageUserDefined},
            {CbWeldBandsDraw, pageWeld}, {CbKeyPlanDraw, pageKeyPlan}}
    End Function

#Region "Settings"
    ''' <summary>
    ''' Each entry is {control name, section, key, default}. The map's lines come first. After them
    ''' come entries made on the fly for the tagged switches on the Draw and Update tabs.
    ''' </summary>
    Private Iterator Function MapEntries() As IEnumerable(Of String())
        ' Splitting on both CRLF and LF works whichever line ending the literal carries, and the
        ' empty first line after the opening quote is dropped. Whitespace is not trimmed, so "STA.
        ' " keeps its trailing space as a default. The last line ends at the closing quote, which
        ' makes cbKeyPlanTempColor's default "".
        For Each line In Map.Split({vbCrLf, vbLf}, StringSplitOptions.RemoveEmptyEntries)
            ' For example, "tbHorScale|SheetExtract|Scale|400" yields {"tbHorScale",
            ' "SheetExtract", "Scale", "400"}.
            Yield line.Split("|"c)
        Next
        ' Only the direct children of the two tab pages are looked at. A switch nested inside a
        ' panel there gets no entry.
        For Each pg In {DrawTab, UpdateTab}
            For Each c As Control In pg.Controls
                ' A CheckEdit qualifies only if its Tag is a non-empty string. The Tag becomes the
                ' key, so two switches with the same Tag on one page share a setting.
                If TypeOf c Is CheckEdit AndAlso TypeOf c.Tag Is String AndAlso CStr(c.Tag) <> "" Then
                    ' Generated switches default to off, under SheetDraw for the Draw tab and
                    ' SheetUpdate for the Update tab.
                    Yield {c.Name, If(pg Is DrawTab, "SheetDraw", "SheetUpdate"), CStr(c.Tag), "False"}
                End If
            Next
        Next
    End Function

    ''' <summary>
    ''' Only the exact texts "True" and "False" become Booleans. Every other default, such as "400",
    ''' "-1" or "Romans", is passed on as a string.
    ''' </summary>
    Private Shared Function Typed(def As String) As Object
        If def = "True" OrElse def = "False" Then Return CBool(def)
        Return def
    End Function

    ' By field, not by the control tree: the band pages stay off the tab strip until their band is switched on.
    Private Function Find(name As String) As Control
        ' Finds the control by its name as an instance member, public or not, in this form's
        ' class. The designer's WithEvents controls are reached as properties in VB. A name with
        ' no such property gives Nothing, and LoadSettings then skips the entry.
        Dim p = GetType(frmSymbols).GetProperty(name, Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Public)
        ' A member that exists but is not a Control also gives Nothing.
        Return If(p Is Nothing, Nothing, TryCast(p.GetValue(Me), Control))
    End Function

    ''' <summary>Sets every mapped control from the project's settings and hooks its change to a save.</summary>
    Public Sub LoadSettings()
        ' Set before any control is touched, so the change events SetValue raises below are
        ' ignored rather than written straight back.
        Loading = True
        Try
            For Each m In MapEntries()
                Dim c = Find(m(0))
                ' An entry whose control is not on the form is skipped without notice.
                If c Is Nothing Then Continue For
                ' A default starting with "#" is stripped before use: "#2" is passed as "2", and
                ' the result is applied and saved as the combo's SelectedIndex.
                Dim byIndex = m(3).StartsWith("#")
                ' The stored value for section m(1) and key m(2) is read, with the default typed,
                ' so an unstored check box falls back to a real Boolean.
                Dim v = Us.GetSettings("AlignmentDB", m(1), m(2), Typed(If(byIndex, m(3).Substring(1), m(3))), "<DEFAULT>", "<NA>")
                SetValue(c, v, byIndex)
                ' The guard keeps a second LoadSettings call from adding a second handler, which
                ' would otherwise save every change twice.
                If Not Bound.ContainsKey(c) Then
                    Bound(c) = m
                    ' CheckEdit is tested before BaseEdit because a DevExpress CheckEdit is also a
                    ' BaseEdit. Testing it first makes its CheckedChanged, not EditValueChanged,
                    ' trigger the save.
                    If TypeOf c Is CheckEdit Then
                        AddHandler CType(c, CheckEdit).CheckedChanged, AddressOf SettingChanged
                    ElseIf TypeOf c Is BaseEdit Then
                        AddHandler CType(c, BaseEdit).EditValueChanged, AddressOf SettingChanged
                    ElseIf TypeOf c Is CheckBox Then
                        AddHandler CType(c, CheckBox).CheckedChanged, AddressOf SettingChanged
                    ElseIf TypeOf c Is RadioButton Then
                        AddHandler CType(c, RadioButton).CheckedChanged, AddressOf SettingChanged
                    End If
                End If
            Next
        Finally
            ' Finally clears the flag even when a conversion in SetValue throws, so later edits
            ' still save.
            Loading = False
        End Try
        ' ObHwy is not in the map. Only ObRR's state is stored, and ObHwy is set to its opposite.
        ObHwy.Checked = Not ObRR.Checked
        ' Syncs the band pages once more. A switch whose loaded value equals its designer value
        ' raises no CheckedChanged, so the constructor's handler would not have run for it.
        For Each kv In BandPages() : kv.Value.PageVisible = kv.Key.Checked : kv.Value.PageEnabled = kv.Key.Checked : Next
    End Sub

    ''' <summary>
    ''' The order of the tests matters. Check boxes and radio buttons take CBool of the stored
    ''' value, and index combos are handled before the SpinEdit and LookUpEdit cases.
    ''' </summary>
    Private Shared Sub SetValue(c As Control, v As Object, byIndex As Boolean)
        If TypeOf c Is CheckEdit Then
            CType(c, CheckEdit).Checked = CBool(v)
        ElseIf TypeOf c Is CheckBox Then
            CType(c, CheckBox).Checked = CBool(v)
        ElseIf TypeOf c Is RadioButton Then
            CType(c, RadioButton).Checked = CBool(v)
        ElseIf byIndex Then
            ' Val reads the leading number, so "2" selects the third item, and text that is not a
            ' number selects index 0.
            CType(c, ComboBoxEdit).SelectedIndex = CInt(Val(v))
        ElseIf TypeOf c Is SpinEdit Then
            ' For example, "0.125" becomes 0.125D, and an empty value becomes 0.
            CType(c, SpinEdit).EditValue = CDec(Val(v))
        ElseIf TypeOf c Is LookUpEdit Then
            ' Numeric text is turned into a Long so it can match the lookup's integer key column;
            ' "-1" becomes -1L. Other values are set unchanged.
            CType(c, LookUpEdit).EditValue = If(IsNumeric(v), CObj(CLng(v)), v)
        Else
            ' Every remaining editor gets the value as text.
            CType(c, BaseEdit).EditValue = CStr(v)
        End If
    End Sub

    ''' <summary>
    ''' Mirrors SetValue: check boxes and radio buttons give Booleans, index combos give their
    ''' SelectedIndex, and other editors give text.
    ''' </summary>
    Private Shared Function GetValue(c As Control, byIndex As Boolean) As Object
        If TypeOf c Is CheckEdit Then Return CType(c, CheckEdit).Checked
        If TypeOf c Is CheckBox Then Return CType(c, CheckBox).Checked
        If TypeOf c Is RadioButton Then Return CType(c, RadioButton).Checked
        If byIndex Then Return CType(c, ComboBoxEdit).SelectedIndex
        Dim v = CType(c, BaseEdit).EditValue
        ' An empty lookup is saved as "-1", the same text the map uses as the lookup default. Any
        ' other empty editor is saved as "".
        If v Is Nothing OrElse IsDBNull(v) Then Return If(TypeOf c Is LookUpEdit, "-1", "")
        Return CStr(v)
    End Function

    Private Sub SettingChanged(sender As Object, e As EventArgs)
        ' Nothing is saved while loading or when no drawing database is open.
        If Loading OrElse DwgDB = "" Then Return
        SaveSetting(CType(sender, Control))
    End Sub

    Private Sub SaveSetting(c As Control)
        ' Only controls that LoadSettings bound raise this, so the lookup always finds the entry.
        ' Whether to save by index is worked out again from the entry's default.
        Dim m = Bound(c)
        Us.SaveSettings("AlignmentDB", m(1), m(2), GetValue(c, m(3).StartsWith("#")))
    End Sub

    ''' <summary>Writes every mapped control back; the hosted rows save on their own Leave.</summary>
    Public Sub SaveAll()
        ' With no drawing database, nothing is written.
        If DwgDB = "" Then Return
        ' Taking focus away makes the focused editor commit its pending edit, and makes a focused
        ' hosted row leave. Without it, the last value typed could be missing from the save.
        ActiveControl = Nothing
        ' Every bound control is written, changed or not, so the settings match the form exactly
        ' when the drawing routines read them.
        For Each c In Bound.Keys : SaveSetting(c) : Next
    End Sub

    Private Sub frmSymbols_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        SaveAll()
    End Sub
#End Region

#Region "Lookups"
    ' The values go to the "?" markers in order.
    Private Shared Function Query(sql As String, ParamArray values() As Object) As DataTable
        ' Each call opens its own connection to AlignDB, and the Using block closes it.
        Dim dt As New DataTable
        ' Any failure, such as a missing table, bad SQL or no connection, leaves the table empty
        ' or partly filled. Callers then carry on with no rows instead of stopping.
        Try
            Using cn As New OleDb.OleDbConnection(AlignDB), da As New OleDb.OleDbDataAdapter(sql, cn)
                ' OleDb parameters are positional, so the "?" name is ignored and only the order
                ' of values counts.
                For Each v In values : da.SelectCommand.Parameters.AddWithValue("?", v) : Next
                da.Fill(dt)
            End Using
        Catch ex As Exception
        End Try
        Return dt
    End Function

    Private Shared Sub Bind(lu As LookUpEdit, dt As DataTable, key As String, display As String)
        ' The current value is kept across the swap of data source and put back, so a refresh
        ' keeps the chosen item as long as its key is still in the new rows.
        Dim v = lu.EditValue
        lu.Properties.DataSource = dt
        lu.Properties.ValueMember = key
        lu.Properties.DisplayMember = display
        lu.EditValue = v
    End Sub

    Private Function TextStyleLookups() As LookUpEdit()
        ' Twenty lookups share one text-style table. Every refresh button therefore refills all of
        ' them together.
        Return {CbTextStyle, CbTextStylePI, LookUpEdit1, LookUpEdit2, LookUpEdit3, CbElevationTextStyle, cbEQTextStyle, cbTOPTextStyle,
                cbNGTextStyle, cbDOCTextStyle, cbChainageTextStyle, CbTextStyleStation, CbTextStyleDimension, CbTextStyleBOM,
                CbTextStyleDesc, CbTextStyleBubble, CbTableTextStyle, cboTextStyles, CbtextStyleWeldStation, CbtextStyleWeldJointHeat}
    End Function

    Public Sub LoadTextStyles()
        ' Takes the project's own styles plus the shared ones (ProjID 0 or NULL), and only those
        ' of Class 0 or NULL, sorted by name.
        Dim dt = Query("SELECT TSYMID, Name FROM [TSYMTable] WHERE ([ProjID] = ? OR [ProjID] = 0 OR [ProjID] IS NULL) AND ([Class] = 0 OR [Class] IS NULL) ORDER BY Name", ProjectID)
        For Each lu In TextStyleLookups() : Bind(lu, dt, "TSYMID", "Name") : Next
    End Sub

    Public Sub LoadLinearStyles()
        ' Linear styles are not filtered by project.
        Dim dt = Query("SELECT LSYMID, Name FROM [LSYMTable] ORDER BY Name")
        For Each lu In {CbLinearStyle, cbEQLinearStyle} : Bind(lu, dt, "LSYMID", "Name") : Next
    End Sub

    Public Sub LoadSurfaces()
        ' Only the surfaces of the current alignment.
        Dim dt = Query("SELECT SID, Name FROM [Surface] WHERE AID = ? ORDER BY Name", alignID)
        Bind(cbTOPSurface, dt, "SID", "Name")
        ' The second lookup and the grid get copies of the table, so row edits in the grid do not
        ' change the rows the lookups use.
        Bind(cbNGSurface, dt.Copy, "SID", "Name")
        GridControl1.DataSource = dt.Copy
    End Sub

    Private Sub LoadLookups()
        ' Load calls this before LoadSettings, so the lookups already have their rows when
        ' LoadSettings gives them their stored keys.
        LoadTextStyles()
        LoadLinearStyles()
        LoadSurfaces()
        Bind(DdBorder, Query("SELECT BID, BorderName FROM [Border] WHERE ProjID = ? OR ProjID = 0 OR ProjID IS NULL ORDER BY BorderName", ProjectID), "BID", "BorderName")
        Bind(Cbogroup, Query("SELECT GroupID, Gr_name FROM [Group] WHERE AID = ? ORDER BY Gr_name", alignID), "GroupID", "Gr_name")
        Dim layers = Query("SELECT LayerName FROM [Layer] WHERE ProjID = ? OR ProjID = 0 OR ProjID IS NULL ORDER BY LayerName", ProjectID)
        ' Cleared first, so a repeated load does not list every layer twice.
        cbLayer.Properties.Items.Clear()
        For Each r As DataRow In layers.Rows : cbLayer.Properties.Items.Add(r(0)) : Next
        CbSCTables.Properties.Items.Clear()
        ' Table names come from the database's own catalog and fill the weld band's table picker,
        ' whose map default is SC_WELD. If the query fails, the list is left empty.
        For Each t In Query("SELECT name FROM sqlite_master WHERE type = 'table' AND name LIKE 'SC[_]%' ESCAPE '\' ORDER BY name").Rows.Cast(Of DataRow)
            CbSCTables.Properties.Items.Add(t(0))
        Next
        lstmatcat1.Items.Clear()
        ' The material categories are listed once each.
        For Each r As DataRow In Query("SELECT DISTINCT MatCategory FROM [MatCategory] ORDER BY MatCategory").Rows : lstmatcat1.Items.Add(r(0)) : Next
        ' Val of an empty border value is 0, so with no border chosen the query asks for BID 0.
        GridUserbands.DataSource = Query("SELECT UDBID, BName, Used, Title, Height FROM [UserDefBand] WHERE BID = ?", Val(DdBorder.EditValue & ""))
    End Sub

    ''' <summary>The sheets of GroupID with their group's scale and neighbours, all chosen.</summary>
    Public Sub LoadSheets()
        ' The join brings in the group's scale as GrScale, and the sheets come back in SheetNo
        ' order. Later, their row index is used as the sheet index that every drawn item is tagged
        ' with.
        Dim dt = Query("SELECT s.*, g.[scale] AS GrScale FROM [sheet] s INNER JOIN [Group] g ON s.GroupID = g.GroupID WHERE s.GroupID = ? ORDER BY s.SheetNo", GroupID)
        ' Draw is moved to the first column so it shows first in the sheet list.
        dt.Columns.Add("Draw", GetType(Boolean)).SetOrdinal(0)
        dt.Columns.Add("Scale", GetType(Double))
        dt.Columns.Add("Prevsheet", GetType(String))
        dt.Columns.Add("Nextsheet", GetType(String))
        For i = 0 To dt.Rows.Count - 1
            Dim r = dt.Rows(i)
            r("Draw") = True
            ' The group's scale is used if it is positive, then GroupScale if that is positive,
            ' then 1. For example, with GrScale NULL and GroupScale 50, Scale is 50.
            r("Scale") = If(Val(r("GrScale") & "") > 0, Val(r("GrScale") & ""), If(GroupScale > 0, GroupScale, 1))
            ' The neighbour names come from the rows before and after. With sheets A, B and C, B
            ' gets Prevsheet A and Nextsheet C, A gets an empty Prevsheet, and C gets an empty
            ' Nextsheet.
            r("Prevsheet") = If(i > 0, dt.Rows(i - 1)("DWGName") & "", "")
            r("Nextsheet") = If(i < dt.Rows.Count - 1, dt.Rows(i + 1)("DWGName") & "", "")
        Next
        ' The table is replaced outright, so each reload marks every sheet as chosen again.
        Sheets = dt
        lstsheets.DataSource = dt
    End Sub

    Private Sub frmSymbols_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' Without a drawing database the form stays empty and nothing is loaded.
        If DwgDB = "" Then Return
        LoadLookups()
        LoadSettings()
        ' Setting the group under the Loading flag keeps Cbogroup_EditValueChanged from reloading
        ' the sheets. LoadSheets then runs once, explicitly.
        Loading = True
        Cbogroup.EditValue = GroupID
        Loading = False
        LoadSheets()
    End Sub

    Private Sub Cbogroup_EditValueChanged(sender As Object, e As EventArgs) Handles Cbogroup.EditValueChanged
        ' A cleared group value is ignored, so GroupID keeps its last value.
        If Loading OrElse Cbogroup.EditValue Is Nothing OrElse IsDBNull(Cbogroup.EditValue) Then Return
        ' The shared GroupID changes before the reload, because LoadSheets queries by it.
        GroupID = CLng(Cbogroup.EditValue)
        LoadSheets()
    End Sub

    ''' <summary>
    ''' One handler serves both buttons. CmdSelectAll1 marks every sheet True, and the other button
    ''' marks every sheet False.
    ''' </summary>
    Private Sub SelectAll(sender As Object, e As EventArgs) Handles CmdSelectAll1.Click, CmeUnSelectall1.Click
        If Sheets Is Nothing Then Return
        For Each r As DataRow In Sheets.Rows : r("Draw") = (sender Is CmdSelectAll1) : Next
    End Sub
#End Region

#Region "Buttons"
    Private Sub RefreshTextStyles(sender As Object, e As EventArgs) Handles btnRefreshText.Click, btnRefreshPI.Click, SimpleButton2.Click,
            btnRefresh.Click, btnRefreshTextOwnerSta.Click, btnRefreshElevation.Click, btnRefreshEQTextStyle.Click, btnRefreshTOPTextStyle.Click,
            btnRefreshNGTextStyles.Click, btnRefreshDOCTextStyles.Click, btnRefreshChainageTextStyle.Click, btnRefreshTextStation.Click,
            btnRefreshTextDimension.Click, btnRefreshTextBOM.Click, btnRefreshTextDesc.Click, btnRefreshTextBubble.Click,
            btnRefreshTableText.Click, btnRefreshTextStyles.Click, SimpleButton5.Click
        ' Reloads the one shared style table into all twenty text-style lookups, whichever button
        ' was pressed. Each lookup keeps its current choice.
        LoadTextStyles()
    End Sub

    Private Sub RefreshLinearStyles(sender As Object, e As EventArgs) Handles btnRefreshLinear.Click, btnRefreshEQLinearStyle.Click
        ' Refreshes both linear-style lookups from one table.
        LoadLinearStyles()
    End Sub

    Private Sub RefreshSurfaces(sender As Object, e As EventArgs) Handles btnRefreshTOPSurfaces.Click, btnRefreshNGSurfaces.Click
        ' Refreshes both surface lookups and the surface grid.
        LoadSurfaces()
    End Sub

    ' The style editors live on the switchboard's Text Styles page (as PI_table_Form's button reaches it).
    Private Sub ShowStylePage(sender As Object, e As EventArgs) Handles CmdTextStyle.Click, cmdtsymPI.Click, SimpleButton3.Click,
            SimpleButton4.Click, CmdTextStyleStationOwner.Click, CmdTextStyle1.Click, btnEQTextStyle.Click, btnTextStyle.Click,
            CmdTextStyleStation.Click, CmdTextStyleDimension.Click, CmdTextStyleBOM.Click, CmdTextStyleDesc.Click, CmdTextStyleBubble.Click,
            CmdTableTextStyle.Click, btnTextStyles.Click, SimpleButton6.Click, CmdLinearStyle.Click, btnEQLinearStyle.Click, CmdBorderEdit.Click
        ' Acts only when this form's owner is the main switchboard. Otherwise the click does
        ' nothing.
        Dim sm = TryCast(Owner, SkylineMain)
        If sm Is Nothing Then Return
        sm.Show()
        sm.navMain.SelectedPageIndex = 1
        ' The border button also copies the current border choice into the switchboard's border
        ' picker and selects a different project page, index 4.
        If sender Is CmdBorderEdit Then
            sm.cboBorder.EditValue = DdBorder.EditValue
            sm.navProject.SelectedPageIndex = 4
        Else
            sm.navProject.SelectedPageIndex = 3
        End If
        sm.BringToFront()
    End Sub

    ' Symbol and block pickers: a list of the project's symbols, or a drawing file for a block.
    Private Sub cmdMPSymbol_Click(sender As Object, e As EventArgs) Handles cmdMPSymbol.Click
        ' The menu is built afresh on every click. id is declared inside the loop, so each item's
        ' handler keeps its own symbol id.
        Dim menu As New ContextMenuStrip
        For Each r As DataRow In Query("SELECT SymID, SYM_Name FROM [Symbol] ORDER BY SYM_Name").Rows
            Dim id = r("SymID")
            menu.Items.Add(r("SYM_Name") & "", Nothing, Sub() tbMPSymbol.EditValue = CStr(id))
        Next
        ' The menu opens directly below the button.
        menu.Show(cmdMPSymbol, New Point(0, cmdMPSymbol.Height))
    End Sub

    Private Sub PickBlock(sender As Object, e As EventArgs) Handles CmdSelectNorthArrow.Click, CmdUseblock.Click
        ' One dialog serves both pickers. The sender decides which field gets the file path.
        Using dlg As New OpenFileDialog With {.Filter = "Drawing (*.dwg)|*.dwg|All files|*.*"}
            If dlg.ShowDialog(Me) <> DialogResult.OK Then Return
            ' In this single-line If, both statements after Then belong to the block branch:
            ' picking a block also switches CbUseBlock on. Only the north-arrow path is under
            ' Else.
            If sender Is CmdUseblock Then TbStationBlock.EditValue = dlg.FileName : CbUseBlock.Checked = True Else TbNorthArrow.EditValue = dlg.FileName
        End Using
    End Sub

    Private Sub btnSetBOMOrder_Click(sender As Object, e As EventArgs) Handles btnSetBOMOrder.Click
        ' Opened modeless, with this form as its owner.
        Call New frmBOMOrder().Show(Me)
    End Sub

    Private Sub cmdGraphView_Click(sender As Object, e As EventArgs) Handles cmdGraphView.Click
        Call New frmGraphView().Show(Me)
    End Sub

    Private Sub CmdStationFilters_Click(sender As Object, e As EventArgs) Handles CmdStationFilters.Click
        ' This form is hidden, and the filter form is handed a reference to it through Mainform.
        Hide()
        Call New FormFilters With {.Mainform = Me}.Show()
    End Sub

    Private Sub CmdInsertTablepi_Click(sender As Object, e As EventArgs) Handles CmdInsertTablepi.Click, SimpleButton1.Click
        ' Passes the current project, the alignment and the drawing database connection to the PI
        ' table form.
        Call New PI_table_Form With {.ProjectID = ProjectID, .AlignID = alignID, .ConnectionString = DwgDB}.Show(Me)
    End Sub

    Private Sub btnCalcDOC_Click(sender As Object, e As EventArgs) Handles btnCalcDOC.Click
        ' An empty surface choice becomes id 0 through Val.
        Utl.calcDOC(CLng(Val(cbTOPSurface.EditValue & "")), CLng(Val(cbNGSurface.EditValue & "")))
        ' The timestamp uses the short general date and time format.
        meditDOC.EditValue = "Depth of cover calculated " & Now.ToString("g")
    End Sub

    ''' <summary>The grid's vertical range from the centerline's profile, or the chosen Progen surface.</summary>
    Public Sub CalculateRange()
        ' Both globals are zeroed first, so a read that finds nothing leaves a range of 0 to 0.
        ProfMnEl = 0 : ProfMxEl = 0
        ' The Progen surface is used only when its switch is on and a surface with a positive id
        ' is chosen.
        If cbProgenDB.Checked AndAlso Val(cbTOPSurface.EditValue & "") > 0 Then
            Utl.readProgenDBProfile(CInt(Val(cbTOPSurface.EditValue & "")))
        Else
            ' The offset and the elevation limits come from the form. The last argument is the
            ' inverse of "include centerline".
            Utl.readProfile(CInt(alignID), CDbl(TbOffset.EditValue), CDbl(tbMinElev.EditValue), CDbl(tbMaxElev.EditValue), Not cbIncludecl.Checked)
        End If
        ' The range is widened to whole numbers. For example, ProfMnEl 97.3 and ProfMxEl 142.1
        ' give 97 and 143, and lblRange shows 46.
        txtVertRangeMin.EditValue = CStr(Math.Floor(ProfMnEl))
        txtVertRangeMax.EditValue = CStr(Math.Ceiling(ProfMxEl))
        lblRange.Text = (Math.Ceiling(ProfMxEl) - Math.Floor(ProfMnEl)).ToString
    End Sub

    Private Sub cmdCalRange_Click(sender As Object, e As EventArgs) Handles cmdCalRange.Click, CmdProgen.Click
        ' Both buttons run the same calculation, and which path it takes depends on cbProgenDB.
        CalculateRange()
    End Sub
#End Region

#Region "Create / Update Sheets"
    Private Sub CmdExecute_Click(sender As Object, e As EventArgs) Handles CmdExecute.Click
        ' Saving first makes the settings that the drawing routines read match the form.
        SaveAll()
        DrawSheets()
    End Sub

    Private Updating As Boolean

    ''' <summary>
    ''' In update mode each band follows its switch on the Update tab, and otherwise its switch on
    ''' the Draw tab.
    ''' </summary>
    Private Function Band(draw As CheckEdit, update As CheckEdit) As Boolean
        Return If(Updating, update.Checked, draw.Checked)
    End Function

    ''' <summary>
    ''' A band that throws is recorded and skipped, and the run goes on with the next band and
    ''' sheet. For example, an entry reads "C-101 stations: message".
    ''' </summary>
    Private Sub Run(sheet As Object, name As String, job As Action)
        Try
            job()
        Catch ex As Exception
            RunErrors.Add(sheet & " " & name & ": " & ex.Message)
        End Try
    End Sub

    ''' <summary>The entities DrawSheets or a band drew on sheet i of this centerline, by their tag (app, DwgDB, alignID, sheet index).</summary>
    Private Function Tagged(app As String, i As Integer) As DatabaseServices.ObjectId()
        ' Finds every entity carrying extended data under the prefix plus app, such as the prefix
        ' plus "PI". No match, or a status other than OK, gives an empty array.
        Dim res = ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Editor.SelectAll(New EditorInput.SelectionFilter({New DatabaseServices.TypedValue(DatabaseServices.DxfCode.ExtendedDataRegAppName, "AD_SHT032404" & app)}))
        If res.Status <> EditorInput.PromptStatus.OK Then Return {}
        ' The transaction is opened on the first id's database, and every id from this selection
        ' is read through it.
        Using tr = res.Value.GetObjectIds()(0).Database.TransactionManager.StartTransaction()
            Return res.Value.GetObjectIds().Where(Function(id)
                                                      ' BSD_DRAW's texts repeat the application name before each value; without it the values read DwgDB, alignID, sheet index.
                                                      Dim a = tr.GetObject(id, DatabaseServices.OpenMode.ForRead).GetXDataForApplication("AD_SHT032404" & app).AsArray()
                                                      ' Drops each value equal to the first one, which is
                                                      ' the application name. For example, {app, DwgDB,
                                                      ' "12", "3"} and {app, DwgDB, app, "12", app, "3"}
                                                      ' both become {DwgDB, "12", "3"}.
                                                      Dim v = a.Select(Function(x) CStr(x.Value)).Where(Function(x) x <> CStr(a(0).Value)).ToArray()
                                                      ' Only the alignment (v(1)) and the sheet index
                                                      ' (v(2)) are compared. Anything with fewer than
                                                      ' three values left is not counted.
                                                      Return v.Length > 2 AndAlso v(1) = CStr(alignID) AndAlso v(2) = CStr(i)
                                                  End Function).ToArray()
        End Using
    End Function

    ' DrawSheets tags what it draws itself as the bands tag theirs, so Update replaces it too.
    Private Function Tag(Of T)(e As T, app As String, i As Integer) As T
        ' Writes group code 1001 for the application name, then three 1000 strings: DwgDB, alignID
        ' and the sheet index. This is the layout Tagged filters on. The call is late-bound
        ' through CObj, so e must be a COM entity with SetXData. Returning e lets a caller tag an
        ' entity as it adds it.
        CObj(e).SetXData(New Short() {1001, 1000, 1000, 1000}, New Object() {"AD_SHT032404" & app, DwgDB, CStr(alignID), CStr(i)})
        Return e
    End Function

    ' On Update, erases what these bands drew on sheet i before they draw it again.
    Private Sub Clear(i As Integer, ParamArray apps() As String)
        ' In draw mode nothing is erased, so a second run draws over the first.
        If Not Updating Then Return
        ' Collects every tagged id from all the named bands for this sheet index.
        For Each id In apps.SelectMany(Function(a) Tagged(a, i))
            ' Each entity is reached through its COM object by handle and deleted.
            ThisDrawing.HandleToObject(id.Handle.ToString()).Delete()
        Next
    End Sub

    ''' <summary>The sheet's viewport over the drawing area: centred on the sheet's middle station, turned so the centerline runs across.</summary>
    Private Sub PlanView(pt() As Double, beg As Double, [end] As Double, SF As Double, i As Integer)
        ' k multiplies the border's sizes. When bViewportScale is set, paper space is laid out at
        ' the sheet scale. For example, at SF 400 a drawing area 30 units wide becomes 12000.
        Dim k = If(bViewportScale, SF, 1)
        Dim mid As Autodesk.AutoCAD.Geometry.Point3d
        ' ViewAngle also fills mid, the viewport's target point.
        Dim ang = ViewAngle(beg, [end], mid)
        ' The viewport is centred on the drawing area: half its width plus its X offset from the
        ' corner, and its Y offset plus half its height. It is turned by -ang so the centerline
        ' lies across it.
        Dim id = AcadUtil.CreateViewport(New Autodesk.AutoCAD.Geometry.Point3d(pt(0) + (ActiveBorder.BdrDrwL * 0.5 + ActiveBorder.BdrDrwXD) * k, pt(1) + (ActiveBorder.BdrDrwYD + ActiveBorder.BdrDrwH * 0.5) * k, 0),
                                ActiveBorder.BdrDrwL * k, ActiveBorder.BdrDrwH * k, -ang, "VIEWPORT", SF, mid)
        ' Tagged PLANVIEW so ActivatePlanView and a later update can find it.
        If Not id.IsNull Then Tag(ThisDrawing.HandleToObject(id.Handle.ToString()), "PLANVIEW", i)
    End Sub

    ' The bands that look through the plan view use sheet i's viewport: it is made the active one.
    Private Sub ActivatePlanView(i As Integer)
        ' With no tagged viewport nothing changes. With several, the last one becomes current.
        For Each id In Tagged("PLANVIEW", i)
            ThisDrawing.ActiveSpace = Autodesk.AutoCAD.Interop.Common.AcActiveSpace.acPaperSpace
            ThisDrawing.MSpace = False
            Using tr = id.Database.TransactionManager.StartTransaction()
                ' CVPORT is set to this viewport's number, which makes it the current viewport.
                Autodesk.AutoCAD.ApplicationServices.Core.Application.SetSystemVariable("CVPORT", CType(tr.GetObject(id, Autodesk.AutoCAD.DatabaseServices.OpenMode.ForRead), Autodesk.AutoCAD.DatabaseServices.Viewport).Number)
            End Using
        Next
    End Sub

    ' The centerline's direction over the sheet, which the sheet's view turns to run across; mid is the middle of that chord.
    Private Function ViewAngle(beg As Double, [end] As Double, Optional ByRef mid As Autodesk.AutoCAD.Geometry.Point3d = Nothing) As Double
        ' calc_ptFromHSta leaves its point in ptCalcX/ptCalcY, so the start point is copied before
        ' the second call overwrites it.
        Utl.calc_ptFromHSta(beg)
        Dim bx = ptCalcX, by = ptCalcY
        Utl.calc_ptFromHSta([end])
        mid = New Autodesk.AutoCAD.Geometry.Point3d((bx + ptCalcX) / 2, (by + ptCalcY) / 2, 0)
        ' For example, a start at (0,0) and an end at (100,100) give π/4. When the layout does not
        ' run left to right, π is added so the view turns the other way round.
        Return Math.Atan2(ptCalcY - by, ptCalcX - bx) + If(CbLeftToRight.Checked, 0, Math.PI)
    End Function

    ''' <summary>The sheet's PIs as a table at the border's PI-table place, with PI_table_Form's settings (PITable1).</summary>
    Private Sub PITable(X As Double, Y As Double, SF As Double, beg As Double, [end] As Double, i As Integer)
        ' Every value is read from the PITable1 section, with the defaults shown here used when it
        ' is not stored.
        Dim k = If(bViewportScale, SF, 1)
        Dim S = Function(key As String, def As Object) Us.GetSettings("AlignmentDB", "PITable1", key, def, "<DEFAULT>", "<NA>")
        Dim cols = CInt(Val(S("NumCols", "3"))), rt = Val(S("RowHT", "0.125")) * k, lyr = CStr(S("Layer", "PITABLE")), lines = CBool(S("Lines", True))
        ' Column c's default title is defs(c - 1). For example, column 2 defaults to LONGITUDE.
        Dim defs = {"NUMBER", "LONGITUDE", "LATITUDE", "NORTHING", "EASTING", "STATION"}
        Dim heads = Enumerable.Range(1, cols).Select(Function(c) CStr(S("Title" & c, defs(c - 1)))).ToArray
        Dim w = Enumerable.Range(1, cols).Select(Function(c) Val(S("ColWidth" & c, "0.50")) * k).ToArray
        ' An unstored style id passes -1 to GetTextStyle.
        Dim ts = Drw.GetTextStyle(CLng(Val(S("TextStyleID", -1))))
        ' Registers the style, with its font, and the layer that the texts and lines below use.
        ThisDrawing.TextStyles.Add(ts.Name).fontFile = ts.Font
        ThisDrawing.Layers.Add(lyr)
        Dim lst As Object = Nothing
        ' lst is a 2-D array: the first index is the field and the second is the PI. Only PIs
        ' between the sheet's stations are read, and the stations are passed as text.
        Utl.readPILoc(lst, CStr(beg), CStr([end]), CBool(S("DisplayedOnly", True)))
        Dim rows As New List(Of String())
        ' When titles are on, a title row goes first, upper-cased.
        If CBool(S("Titles", True)) Then rows.Add(heads.Select(Function(t) UCase(t)).ToArray)
        ' prec(0) is used for latitude and longitude, and prec(1) for the other numeric fields.
        Dim prec = {CInt(Val(S("PrecLL", 2))), CInt(Val(S("PrecNE", 2)))}, commas = If(CBool(S("Commas", True)), TriState.True, TriState.False)
        For r = 0 To UBound(lst, 2)
            ' rr is copied so the lambda keeps this row's index.
            Dim rr = r
            rows.Add(heads.Select(Function(t) PICell(t, lst, rr, prec, commas)).ToArray)
        Next
        ' The table's top-left corner is the border's PI-table offset from the sheet corner,
        ' scaled by k.
        Dim x0 = X + ActiveBorder.BdrPITableXDis * k, y0 = Y + ActiveBorder.BdrPITableYDis * k
        ' Every line drawn is tagged PITABLE for this sheet and put on the table's layer.
        Dim L = Sub(a() As Double, b() As Double) Tag(ThisDrawing.PaperSpace.AddLine(a, b), "PITABLE", i).Layer = lyr
        For r = 0 To rows.Count - 1
            For c = 0 To cols - 1
                ' The cell's centre is the sum of the earlier widths plus half its own width, and
                ' half a row below the row's top. For example, with widths {0.5, 2, 0.5}, column 1
                ' is at x0 + 1.5.
                Dim p = New Double() {x0 + w.Take(c).Sum + w(c) / 2, y0 - (r + 0.5) * rt, 0}
                ' An empty cell gets no text, but the grid lines are still drawn around it.
                If rows(r)(c) = "" Then Continue For
                Dim t = Tag(ThisDrawing.PaperSpace.AddText(rows(r)(c), p, CDbl(ts.Height) * k), "PITABLE", i)
                t.Alignment = Autodesk.AutoCAD.Interop.Common.AcAlignment.acAlignmentMiddleCenter
                ' The point is set again after the alignment changes, so the middle-centre point
                ' is the cell's centre.
                t.TextAlignmentPoint = p
                t.StyleName = ts.Name
                t.Layer = lyr
            Next
            ' Each row gets a line along its top edge.
            If lines Then L({x0, y0 - r * rt, 0}, {x0 + w.Sum, y0 - r * rt, 0})
        Next
        If Not lines Then Return
        ' Closes the table with a bottom line below the last row.
        L({x0, y0 - rows.Count * rt, 0}, {x0 + w.Sum, y0 - rows.Count * rt, 0})
        ' cols + 1 verticals run from the top down: for three columns, at 0, w1, w1 + w2 and the
        ' full width.
        For c = 0 To cols
            L({x0 + w.Take(c).Sum, y0, 0}, {x0 + w.Take(c).Sum, y0 - rows.Count * rt, 0})
        Next
    End Sub

    ' A PI's value under a PI table column title, from readPILoc's fields.
    Private Function PICell(title As String, lst As Object, r As Integer, prec() As Integer, commas As TriState) As String
        ' The title's position in this list is the field index in lst, and the Nothing slots match
        ' no title. For example, "STATION" gives 11, and an unknown title gives -1, which makes
        ' the cell empty.
        Dim f = Array.IndexOf({"LATITUDE", "LONGITUDE", "EASTING", "NORTHING", Nothing, "DEFLECTION", "BULGE", "NUMBER", "DESCRIPTION", "ELEVATION", Nothing, "STATION", Nothing, "OFFSET"}, UCase(title))
        If f < 0 OrElse IsDBNull(lst(f, r)) Then Return ""
        Select Case f
            ' Stations use the station format with staprecision, which DrawSheets sets before any
            ' band draws.
            Case 11 : Return Format(CDbl(lst(f, r)), Utl.SetStaformat(False, staprecision))
            ' Latitude and longitude use prec(0), with or without thousands separators.
            Case 0, 1 : Return FormatNumber(CDbl(lst(f, r)), prec(0), , , commas)
            ' Easting, northing, elevation and offset use prec(1).
            Case 2, 3, 9, 13 : Return FormatNumber(CDbl(lst(f, r)), prec(1), , , commas)
        End Select
        ' Deflection, bulge, number and description are shown as stored.
        Return CStr(lst(f, r))
    End Function

    ''' <summary>A viewport in the border's key-plan area that looks at the whole centerline.</summary>
    Private Sub KeyPlan(X As Double, Y As Double, SF As Double, i As Integer)
        Dim k = If(bViewportScale, SF, 1), b = ActiveBorder
        ' alignPTs holds X in row 0 and Y in row 1, one column per point.
        Dim xs = Enumerable.Range(0, alignPTs.GetLength(1)).Select(Function(p) alignPTs(0, p)).ToList
        Dim ys = Enumerable.Range(0, alignPTs.GetLength(1)).Select(Function(p) alignPTs(1, p)).ToList
        ' Centred on the key-plan area and on the middle of the centerline's extents. The scale is
        ' the larger ratio of extent to area, so the whole line fits. For example, extents of 5000
        ' by 1000 in a 4 by 2 area give max(1250, 500) = 1250.
        Dim id = AcadUtil.CreateViewport(New Autodesk.AutoCAD.Geometry.Point3d(X + (b.BdrKPlanXD + b.BdrKPlanL / 2) * k, Y + (b.BdrKPlanYD + b.BdrKPlanH / 2) * k, 0),
                                b.BdrKPlanL * k, b.BdrKPlanH * k, 0, "VIEWPORT", Math.Max((xs.Max - xs.Min) / (b.BdrKPlanL * k), (ys.Max - ys.Min) / (b.BdrKPlanH * k)),
                                New Autodesk.AutoCAD.Geometry.Point3d((xs.Max + xs.Min) / 2, (ys.Max + ys.Min) / 2, 0))
        If Not id.IsNull Then Tag(ThisDrawing.HandleToObject(id.Handle.ToString()), "KEYPLAN", i)
        ThisDrawing.ActiveSpace = Autodesk.AutoCAD.Interop.Common.AcActiveSpace.acPaperSpace
        ' Leaves the drawing in paper space, not inside the new viewport.
        ThisDrawing.MSpace = False
    End Sub

    ''' <summary>
    ''' Graph view gvid in user band k of sheet i, with the sheet's datum (the stored one, else the view's user datum, else
    ''' the grid's). The graph routines lay a sheet out at its scale (a station a drawing unit), so on sheets drawn at 1:1
    ''' what they drew is scaled down by the sheet scale about the sheet's corner.
    ''' </summary>
    Private Sub GraphView(gvid As Integer, k As Integer, X As Double, Y As Double, i As Integer, SF As Double, beg As Double, [end] As Double, sht As DataRow)
        ' n counts the paper-space entities before drawing, so that only the entities added
        ' afterwards are scaled down at the end.
        Dim gv As Object = Nothing, sid = CInt(sht("SID")), n = ThisDrawing.PaperSpace.Count
        ' Returns without drawing when either the view's definition or its profile cannot be read.
        If Utl.ReadGVDef(gvid, gv) = 0 OrElse Utl.readGVProfile(gv(3, 0), gv(4, 0), gv(5, 0), gv(6, 0), gv(7, 0), Val(gv(14, 0)), Val(gv(8, 0)), Val(gv(9, 0))) = 0 Then Return
        Utl.calc_shtProf(beg, [end])
        shtProfWidth = [end] - beg ' the sheet's length, from which the graph routines lay out right-to-left sheets
        ' -10000 is the "no datum" value. Without a stored datum, the view's user datum is used
        ' when its flag gv(26) is set.
        Dim datm = Utl.GetDatum(sid, gvid, "GVTable"), grid As Object = -10000.0
        If datm = -10000 AndAlso CBool(gv(26, 0)) Then datm = Val(gv(28, 0))
        ' The band's Y offset and height come from rows 3 and 4 of AllUserBandsLoc for band k.
        Dim by = CDbl(AllUserBandsLoc(3, k)), ht = CDbl(AllUserBandsLoc(4, k)), lyr = gv(11, 0) & "", type = CInt(gv(2, 0))
        ' The grid is drawn only when gv(15) is set. A clock grid returns nothing, while the other
        ' grids may return the datum they settled on.
        If CBool(gv(15, 0)) Then
            Select Case type
                Case 2 : Drw.DrawGVGridClock(X, Y, [end] - beg, i, SF, gv, by, ht, gv(29, 0))
                Case 3 : grid = Drw.DrawGVGridLog(X, Y, [end] - beg, i, SF, gv, by, ht, gv(29, 0), datm)
                Case Else : grid = Drw.DrawGVGrid(X, Y, [end] - beg, i, SF, gv, by, ht, gv(29, 0), datm, CBool(gv(27, 0)), CBool(AllUserBandsLoc(8, k)), CBool(AllUserBandsLoc(9, k)),
                                                  AllUserBandsLoc(10, k), CBool(AllUserBandsLoc(7, k)), AllUserBandsLoc(11, k), AllUserBandsLoc(5, k))
            End Select
        End If
        ' If there is still no datum, the one the grid returned is used.
        If datm = -10000 AndAlso TypeOf grid Is Double Then datm = grid
        ' Types 1 and 5 share the bar drawer, with 5 drawn as a step graph. A type outside 0 to 5
        ' draws no graph.
        Select Case type
            Case 0 : Drw.DrawGVLine(lyr, beg, i, gv, SF, by, ht, datm)
            ' The bar baseline is passed in group-scale units: (Y + band offset × SF) /
            ' GroupScale.
            Case 1, 5 : Drw.DrawGVBar(lyr, beg, i, gv, datm, ht, (Y + by * SF) / GroupScale, stepgraph:=type = 5, titletext:=gv(1, 0))
            Case 2 : Drw.DrawGVPT(lyr, beg, i, gv, by, ht)
            Case 3 : Drw.DrawGVLog(lyr, beg, i, gv, grid, ht)
            Case 4 : Drw.DrawGVTruePT(lyr, beg, i, gv, datm, ht, by, gv(1, 0))
        End Select
        ' On 1:1 sheets, everything this view added is shrunk by 1/SF about the sheet's corner.
        ' For example, at SF 400 a graph 4000 units wide becomes 10.
        If Not bViewportScale Then
            For e = n To ThisDrawing.PaperSpace.Count - 1
                ThisDrawing.PaperSpace.Item(e).ScaleEntity(New Double() {X, Y, 0}, 1 / SF)
            Next
        End If
        ' The datum is written back, so the next run of this view on this sheet starts from it.
        Utl.WriteDatum(sid, gvid, "GVTable", datm)
    End Sub

    ''' <summary>Draws the chosen bands of each chosen sheet into paper space; returns the number of sheets done.</summary>
    Public Function DrawSheets() As Integer
        ' Errors are per run: the list is emptied before any sheet is drawn.
        RunErrors.Clear()
        ' Update mode is chosen by which tab is showing. It decides both which switches Band reads
        ' and whether Clear erases anything.
        Updating = XtraTabControl2.SelectedTabPage Is UpdateTab
        If Sheets Is Nothing Then LoadSheets()
        ' The shared ADO connection is opened on the drawing database if it is closed.
        If globalDbs.State = ADODB.ObjectStateEnum.adStateClosed Then globalDbs.Open(DwgDB)
        ThisDrawing = Autodesk.AutoCAD.ApplicationServices.DocumentExtension.GetAcadDocument(
            Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument)
        ' The sheets are laid out in paper space.
        ThisDrawing.ActiveSpace = Autodesk.AutoCAD.Interop.Common.AcActiveSpace.acPaperSpace
        ' The form's border is used if one is chosen, and otherwise the global BorderID.
        Dim bid = If(Val(DdBorder.EditValue & "") > 0, CInt(Val(DdBorder.EditValue & "")), BorderID)
        Utl.readBorder(bid)
        Dim bdr = Query("SELECT BorderName, Path FROM [Border] WHERE BID = ?", bid)
        ' The border's template drawing is Path & BorderName & ".dwg", as its other readers (frmBearingTableOptions) join it.
        Dim bdrName = If(bdr.Rows.Count = 0, "", bdr.Rows(0)("Path") & bdr.Rows(0)("BorderName") & ".dwg")
        Utl.readAlign(CInt(alignID))
        Dim n As Integer
        Utl.calc_shtStas(n, 0, 0)
        Utl.readCodes(AllCodes)
        ' Set once per run, because PICell and the station readers use it.
        staprecision = CInt(Val(StaPrec.EditValue & ""))
        Dim maxL = CDbl(SpMaxLeft.EditValue), maxR = CDbl(SpMaxright.EditValue)
        Dim profile = Band(CbProfileDraw, CbProfile)
        ' The profile is read once for the whole centerline, not once per sheet.
        If profile Then Utl.readProfile(CInt(alignID), CDbl(TbOffset.EditValue), CDbl(tbMinElev.EditValue), CDbl(tbMaxElev.EditValue), Not cbIncludecl.Checked)
        ' User bands are drawn only when their switch is on and the border has at least one band
        ' marked used.
        Dim userBands = Band(CbUserBandsDraw, CbUserBands) AndAlso Query("SELECT UDBID FROM [UserDefBand] WHERE Used <> 0 AND BID = ?", bid).Rows.Count > 0
        If userBands Then Utl.readUserBandsLocByBdr(bid)

        Dim status As New frmStatus
        status.Show()
        ' Cleared before the loop, which stops at the next sheet once glbExit becomes 1.
        glbExit = 0
        Dim done = 0
        ' A NULL Draw cell counts as not chosen.
        Dim chosen = Sheets.Rows.Cast(Of DataRow).Where(Function(r) r("Draw") IsNot DBNull.Value AndAlso CBool(r("Draw"))).ToList
        For Each sht In chosen
            If glbExit = 1 Then Exit For
            ' i is the row's place in the whole table, not among the chosen rows. A sheet
            ' therefore keeps the same position and tag index whichever other sheets are chosen:
            ' choosing only the fourth sheet still gives i = 3.
            Dim i = Sheets.Rows.IndexOf(sht)
            Dim name = sht("DWGName") & ""
            Dim beg = CDbl(sht("Beg_Sta")), [end] = CDbl(sht("End_Sta"))
            Dim SF = CDbl(sht("Scale"))
            ' The sheet's length in layout units. For example, 1000 stations at SF 400 give 2.5 on
            ' a 1:1 layout, or 1000 when bViewportScale is set.
            Dim dist = If(bViewportScale, [end] - beg, ([end] - beg) / SF)
            ' Sheets are placed side by side: each sheet takes the drawing area plus both side
            ' margins plus 2 units. For example, BdrDrwL 30 and BdrDrwXD 1 put the corners 34
            ' units apart.
            Dim pitch = (ActiveBorder.BdrDrwL + 2 * ActiveBorder.BdrDrwXD + 2) * If(bViewportScale, SF, 1)
            Dim X = ActiveBorder.BdrX + i * pitch, Y = ActiveBorder.BdrY
            Dim pt() As Double = {X, Y, 0}
            status.txtStatus.Text = "Sheet " & name
            If Band(CbBorderDraw, cbborder) AndAlso bdrName <> "" Then
                ' The border is cleared by SheetNo − 1, so sheet number 4 clears index 3, not by
                ' the row index i.
                Clear(CInt(sht("SheetNo")) - 1, "BORDER")
                Run(name, "border", Sub()
                                        Dim hgt = SF, blk As Autodesk.AutoCAD.Interop.Common.AcadBlockReference = Nothing
                                        Drw.InsertPSBorder(bdrName, pt, hgt, CStr(alignID), ActiveBorder.bdrlayer, CInt(sht("SheetNo")), CInt(sht("SID")), ActiveBorder, sht, blk)
                                    End Sub)
            End If
            ' In this single-line If, both Clear and Run belong to the If.
            If Band(CbPlanViewDraw, cbPLanView) Then Clear(i, "PLANVIEW") : Run(name, "plan view", Sub() PlanView(pt, beg, [end], SF, i))
            ' Runs whether or not the plan-view band is drawn, so an existing viewport from an
            ' earlier run is made current for the bands that follow.
            Run(name, "plan view", Sub() ActivatePlanView(i))
            If Band(CbNorthArrowDraw, cbnorth) Then
                Dim k = If(bViewportScale, SF, 1)
                Clear(i, "NORTHARROW")
                ' The arrow is inserted at the border's north-arrow offset, scaled by k, and
                ' turned by the same angle as the plan view.
                Run(name, "north arrow", Sub() Tag(ThisDrawing.PaperSpace.InsertBlock(New Double() {X + ActiveBorder.BdrNAXDis * k, Y + ActiveBorder.BdrNAYDis * k, 0}, TbNorthArrow.EditValue & "", k, k, k, -ViewAngle(beg, [end])), "NORTHARROW", i))
            End If
            ' Passing (i) in parentheses hands over a copy, so a ByRef parameter in the drawing
            ' routine cannot change this sheet's index.
            If Band(CbMatchLinesDraw, CbUpMatchlines) Then Clear(i, "MATCHLINE") : Run(name, "matchlines", Sub() Drw.DrawPSMLines(X, Y, dist, dist, (i), SF, 0, sht))
            If Band(CBStationingDraw, CbStation) Then
                Clear(i, "STATION")
                Run(name, "stations", Sub()
                                          ' Reads the stations within the sheet's range and offset
                                          ' limits, ready for the station drawer.
                                          Utl.readAllStas(CInt(alignID), maxL, maxR, 1, staprecision, True, beg, [end])
                                          Drw.DrawPSStations(pt, SF, (i), dist, dist, ActiveBorder, sht, AllDesc, AllCodes, status)
                                      End Sub)
            End If
            If Band(CbPIBandDraw, CbPIband) Then
                Clear(i, "PI")
                Run(name, "PIs", Sub()
                                     ' DrawPSPIs takes the centerline's whole PI list and keeps the sheet's own PIs itself.
                                     Utl.readAllStas(CInt(alignID), maxL, maxR, 3, staprecision)
                                     ' Uses a text height of 0.08, and the PI layer from
                                     ' SheetExtract, defaulting to TEXT_PI.
                                     Drw.DrawPSPIs(pt, 0.08, Us.GetSettings("AlignmentDB", "SheetExtract", "PILayer", "TEXT_PI", "<DEFAULT>", "<NA>"), SF, (i), dist, sht)
                                 End Sub)
                ' The PI table is drawn only inside the PI band, and it is cleared and tagged on
                ' its own under PITABLE.
                If cbInsertPITablepi.Checked Then Clear(i, "PITABLE") : Run(name, "PI table", Sub() PITable(X, Y, SF, beg, [end], i))
            End If
            If Band(CbDefBandsDraw, CbDefAngle) Then Clear(i, "DeflectionAngleBAND") : Run(name, "deflection angles", Sub() Drw.DrawPSDefAngleBand(pt, dist, (i), SF, sht))
            If Band(CbOwnerShipDraw, CbOwnership) Then
                Clear(i, "OWNERBAND")
                Run(name, "ownership plan", Sub() Drw.DrawPSOwnerPlan(X, Y, dist, (i), SF))
                ' The ownership table is cleared together with the plan, under OWNERBAND.
                If CbTable.Checked Then Run(name, "ownership table", Sub() Drw.DrawPSOwnTable(X, Y, dist, (i), SF, sht))
            End If
            If Band(CbEventFeaturesDraw, CbEfeatures) Then
                Clear(i, "MATBAND")
                Run(name, "material band", Sub() Drw.DrawPSMaterial(X, Y, dist, (i), SF))
                ' The material table and the BOM are cleared with the band, under MATBAND.
                Run(name, "material table", Sub() Drw.DrawPSMatTable(X, Y, dist, (i), SF, True, sht))
                If Cbbom.Checked Then Run(name, "BOM", Sub() Drw.DrawBOMTable(X, Y, dist, (i), SF, True, sht))
            End If
            If Band(CbEnvironmentalDraw, CbEnvironment) Then Clear(i, "ENVBAND") : Run(name, "environmental", Sub() Drw.DrawPSEnvironmental(X, Y, dist, (i), SF, sht))
            If Band(CbWeldBandsDraw, CbWeldBands) Then
                ' Both weld tags are cleared before the weld band and the weld table are redrawn.
                Clear(i, "WELDSCHEMATICBAND", "WELDTABLE")
                Run(name, "weld band", Sub() Drw.DrawPSWeldBand(X, Y, dist, (i), SF, sht))
                Run(name, "weld table", Sub() Drw.DrawWeldTable(X, Y, dist, (i), SF, True, sht))
            End If
            If Band(chkSurfacesDraw, chkSurfaces) Then
                ' Each profile sub-band has its own switch and its own tag, so turning one off
                ' leaves what it drew earlier in place.
                If chkChainage.Checked Then Clear(i, "PROFSTATION") : Run(name, "chainage", Sub() Drw.DrawProfileStationing(dist, beg, [end], (i), sht))
                If chkTopOfPipe.Checked Then Clear(i, "PROFTOP") : Run(name, "top of pipe", Sub() Drw.DrawProgenTopOfPipe(dist, beg, [end], (i), sht))
                If chkNaturalGround.Checked Then Clear(i, "PROFNG") : Run(name, "natural ground", Sub() Drw.DrawProgenNaturalGround(dist, beg, [end], (i), sht))
                If chkDepthOfCover.Checked Then Clear(i, "PROFDOC") : Run(name, "depth of cover", Sub() Drw.DrawProgenDepthOfCover(dist, beg, [end], (i), sht))
            End If
            If userBands Then
                ' A single Clear covers every user band of the sheet before any of them is drawn
                ' again.
                Clear(i, "USERBAND")
                For k = 0 To AllUserBandsLoc.GetUpperBound(1)
                    Dim kk = k
                    ' Each band runs separately, so one failing band does not stop the others.
                    Run(name, "user band " & AllUserBandsLoc(2, k), Sub()
                                                                       ' readUserBands returns 1 once it has read the band's rows into AllUserBands.
                                                                       Dim cnt = Utl.readUserBands(AllUserBandsLoc(2, kk))
                                                                       ' A return other than 1 makes the range 0 to -1, so
                                                                       ' the band draws nothing.
                                                                       For b = 0 To If(cnt = 1, AllUserBands.GetUpperBound(1), -1)
                                                                           ' A row with a graph-view id greater than zero in
                                                                           ' field 11 is drawn as that graph. Any other row is
                                                                           ' drawn as a point row.
                                                                           If Val(AllUserBands(11, b)) > 0 Then GraphView(CInt(AllUserBands(11, b)), kk, X, Y, i, SF, beg, [end], sht) Else Drw.DrawUserBandPT(X, Y, dist, (i), SF, AllUserBands(2, b), kk, b, sht)
                                                                       Next
                                                                   End Sub)
                Next
            End If
            If profile Then
                Clear(i, "PROFBAND")
                ' The grid is drawn before the profile, and both are cleared under PROFBAND.
                Run(name, "grid", Sub() Drw.DrawPSGrid(X, Y, dist, (i), SF, sht, 0))
                Run(name, "profile", Sub()
                                         ' Cuts the sheet's part out of the profile read earlier
                                         ' into shtProfPts, which the drawer then uses.
                                         Utl.calc_shtProf(beg, [end])
                                         Drw.DrawShtProfile("PROFILE", beg, [end], (i), shtProfPts, dist, sht)
                                     End Sub)
            End If
            If Band(CbKeyPlanDraw, CbKeyPlan) Then Clear(i, "KEYPLAN") : Run(name, "key plan", Sub() KeyPlan(X, Y, SF, i))
            ' Counts every sheet the loop reached, including sheets where some bands failed; those
            ' failures are in RunErrors.
            done += 1
            status.IncreaseProgress(1, chosen.Count)
        Next
        status.Close()
        ' The count can be lower than the number of chosen sheets when glbExit stops the loop
        ' early.
        Return done
    End Function
#End Region
End Class
