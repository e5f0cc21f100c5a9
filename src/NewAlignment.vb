' Defines a DevExpress form and declares all of its editors, labels, group panels, popup menu and
' bar manager as event-bound fields. It also holds per-instance working state: geometry points and
' angles, station values, ID counters and OleDb data-binding objects. All of this state is shared
' by every member of the partial class. The constructor builds the controls before anything else,
' and the Dispose override tears down the designer's component container before handing off to the
' base form.
Imports DevExpress.XtraBars
Imports DevExpress.XtraEditors
Imports DevExpress.XtraEditors.DXErrorProvider
Imports System.Data.OleDb

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class NewAlignment
    Inherits DevExpress.XtraEditors.XtraForm

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' Each control is declared WithEvents, so assigning an instance to the field attaches any
    ''' Handles-clause handlers, and reassigning it moves them to the new instance; Friend makes the
    ''' controls reachable from elsewhere in the assembly.
    ''' </summary>
    Friend WithEvents PanelControl1 As DevExpress.XtraEditors.PanelControl
    Friend WithEvents GroupControl5 As DevExpress.XtraEditors.GroupControl
    Friend WithEvents cbDesignator As DevExpress.XtraEditors.ComboBoxEdit
    Friend WithEvents lblParent As DevExpress.XtraEditors.LabelControl
    Friend WithEvents CboAlignments As DevExpress.XtraEditors.LookUpEdit
    Friend WithEvents chkInterstate As DevExpress.XtraEditors.CheckEdit
    Friend WithEvents cbLineType As DevExpress.XtraEditors.ComboBoxEdit
    Friend WithEvents LabelControl5 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents cbProductType As DevExpress.XtraEditors.ComboBoxEdit
    Friend WithEvents LabelControl3 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents LabelControl2 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents cbRouteType As DevExpress.XtraEditors.ComboBoxEdit
    Friend WithEvents LabelControl9 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents GrpStationType As DevExpress.XtraEditors.GroupControl
    Friend WithEvents obHorizontal As DevExpress.XtraEditors.CheckEdit
    Friend WithEvents obSlope As DevExpress.XtraEditors.CheckEdit
    Friend WithEvents lblsavedfile As DevExpress.XtraEditors.LabelControl
    Friend WithEvents GroupControl4 As DevExpress.XtraEditors.GroupControl
    Friend WithEvents CblessthanDegree As DevExpress.XtraEditors.CheckEdit
    Friend WithEvents SpinEdit1 As DevExpress.XtraEditors.SpinEdit
    Friend WithEvents LabelControl6 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents GroupControl3 As DevExpress.XtraEditors.GroupControl
    Friend WithEvents ddMaterials As DevExpress.XtraEditors.DropDownButton
    Friend WithEvents LUMatdesc As DevExpress.XtraEditors.LookUpEdit
    Friend WithEvents CmdSelect As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents GroupControl2 As DevExpress.XtraEditors.GroupControl
    Friend WithEvents LabelControl1 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents tbDesc As DevExpress.XtraEditors.MemoEdit
    Friend WithEvents tbName As DevExpress.XtraEditors.TextEdit
    Friend WithEvents LabelControl4 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents GroupControl1 As DevExpress.XtraEditors.GroupControl
    Friend WithEvents lblmeasure As DevExpress.XtraEditors.LabelControl
    Friend WithEvents Tbbstation1 As DevExpress.XtraEditors.SpinEdit
    Friend WithEvents TbBegMp As DevExpress.XtraEditors.SpinEdit
    Friend WithEvents LabelControl8 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents LabelControl7 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents TbBstation2 As DevExpress.XtraEditors.TextEdit
    Friend WithEvents DxErrorProvider1 As DevExpress.XtraEditors.DXErrorProvider.DXErrorProvider
    Friend WithEvents ToolTipController1 As DevExpress.Utils.ToolTipController
    Friend WithEvents PopupMenu1 As DevExpress.XtraBars.PopupMenu
    Friend WithEvents BarManager1 As DevExpress.XtraBars.BarManager
    Friend WithEvents barDockControlTop As DevExpress.XtraBars.BarDockControl
    Friend WithEvents barDockControlBottom As DevExpress.XtraBars.BarDockControl
    Friend WithEvents barDockControlLeft As DevExpress.XtraBars.BarDockControl
    Friend WithEvents barDockControlRight As DevExpress.XtraBars.BarDockControl
    Friend WithEvents btnDefault As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents BtnEditMaterials As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents ImageList1 As System.Windows.Forms.ImageList
    ''' <summary>
    ''' These names differ from Tbbstation1 and TbBstation2 above only by an extra letter, so check
    ''' the exact spelling before editing handlers or references.
    ''' </summary>
    Friend WithEvents Tbbsstation1 As DevExpress.XtraEditors.SpinEdit
    Friend WithEvents LabelControl10 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents LabelControl11 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents TbBSstation2 As DevExpress.XtraEditors.TextEdit

    ''' <summary>
    ''' Both flags start False for every new form instance.
    ''' </summary>
    Private NamedFile As Boolean = False
    Private HasLostFocus As Boolean = False
    ''' <summary>
    ''' Field initializers such as this New run when the form is constructed, before the constructor
    ''' body calls InitializeComponent.
    ''' </summary>
    Dim Cmath As New TORRAVIO_Cmath
    Dim pt1 As Autodesk.AutoCAD.Geometry.Point2d
    Dim pt2 As Autodesk.AutoCAD.Geometry.Point2d
    ''' <summary>
    ''' A single Dim declares both doubles, so both start at 0.
    ''' </summary>
    Dim LastBulge, currentBulge As Double
    Dim CurAng, Curverad, curvelen, curverad2, curvelen2 As Double
    Dim deltaang As Double
    Dim deltastr As String
    Dim deltaangV As Double
    Dim deltastrV As String
    Dim endHorSta, endSlopeSta As Double
    Dim stastr As String = ""
    Dim LSta, SlopeDist, TSlopeDist As Double
    Dim LastAng, ThisAng, LastAngV, ThisAngV As Double
    ''' <summary>
    ''' In Visual Basic, a bound of 2 gives each array three elements, indexed 0 through 2.
    ''' </summary>
    Dim insPnt(2), NewPnt(2), NewPntV(2), BackPnt(2), BackPntV(2) As Double
    Dim oldPnt(2), NextPnt(2), NextPntV(2) As Double
    Dim tmpx, tmpy, dx, dy, dz, tmp1, nsta As Double
    ''' <summary>
    ''' These IDs are held as strings and start as the text "0", not as numbers.
    ''' </summary>
    Dim ssid As String = "0"
    Dim lineno As String = "0"
    Dim Max, Min, NoOfIndices As Int64
    Dim iPntID As Long
    Dim lat, lng As Double
    Dim ENTID As Int64 = 0
    Dim ppoints As Object
    ''' <summary>
    ''' The query returns at most one row, with every column, from the table named point; the square
    ''' brackets quote the table name.
    ''' </summary>
    Dim SqlPoint As String = "select top 1 * from [point]"
    Dim BegStaHor As Double = 0
    Dim BegStaSlope As Double = 0
    Dim glbU As New glbUtils
    ''' <summary>
    ''' This is Public and starts at 0, so the code that opens the form can read it after the form
    ''' is done.
    ''' </summary>
    Public NewAlignID As Int64 = 0

    ''' <summary>
    ''' The adapter, binding sources and dataset are created with each form instance and are not
    ''' added to the components container that Dispose clears.
    ''' </summary>
    Dim myDa As New OleDbDataAdapter
    Dim BS As New BindingSource
    Dim DatumBS As New BindingSource
    Dim FileBS As New BindingSource
    Dim Ds As New DataSet
    Dim DefaultMatKey As Integer
    Dim FileFilterString As String = ""
    Dim DatumFilterString As String = ""
    ''' <summary>
    ''' The array holds 26 punctuation characters. Space, period, hyphen and underscore are not
    ''' among them. The entry """" is a single double-quote character, and "\" is a lone backslash,
    ''' because Visual Basic strings have no escape sequences.
    ''' </summary>
    Dim ar() As Char = {CType(",", Char), CType("<", Char), CType(">", Char), CType("?", Char), CType("""", Char), CType("/", Char), CType("{", Char), CType("[", Char), CType("}", Char), CType("]", Char),
            CType("`", Char), CType("~", Char), CType("!", Char), CType("@", Char), CType("#", Char),
            CType("$", Char), CType("%", Char), CType("^", Char), CType("&", Char), CType("*", Char),
            CType("(", Char), CType(")", Char), CType("|", Char), CType("\", Char), CType(":", Char),
            CType("'", Char)}

    ''' <summary>
    ''' InitializeComponent must run first so that the WithEvents control fields are populated
    ''' before any other code touches them.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The container is released only on an explicit Dispose, where disposing is True, not on
        ' finalization. The Nothing check covers a form whose designer never created a container.
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        ' The base call runs on every path, including finalization, so the form's own window
        ' resources are always passed up for release.
        MyBase.Dispose(disposing)
    End Sub
End Class
