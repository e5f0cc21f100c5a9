' Holds the designer-declared controls and the per-instance working state of a DevExpress form
' named NewCenterlineTelecom. The controls cover name, description, material lookup, route,
' product and line type, station type, and beginning station and milepost, plus a popup bar menu.
' The fields keep geometry values such as bulges, angles, radii, lengths, stations, and point
' arrays, along with OleDb data objects over one shared DataSet. The constructor must build the
' controls before any of them is used, and Dispose releases the designer container before handing
' off to the base form.
Imports System.Data.OleDb
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Colors
Imports System.Math

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class NewCenterlineTelecom
    Inherits DevExpress.XtraEditors.XtraForm

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' WithEvents lets methods with Handles clauses bind to these controls; every one is Nothing
    ''' until InitializeComponent assigns it.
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
    Friend WithEvents ImageList1 As ImageList

    ''' <summary>
    ''' Both flags start False for each new form instance, so state never carries over between
    ''' forms.
    ''' </summary>
    Private NamedFile As Boolean = False
    Private HasLostFocus As Boolean = False
    Dim Cmath As New BSD_Cmath

    ''' <summary>
    ''' Point2d is a structure, so pt1 and pt2 read as (0, 0) until they are assigned.
    ''' </summary>
    Dim pt1 As Point2d
    Dim pt2 As Point2d

    Dim LastBulge As Double
    Dim currentBulge As Double
    Dim CurAng As Double
    Dim Curverad As Double
    Dim curvelen As Double
    Dim curverad2 As Double
    Dim curvelen2 As Double
    Dim deltaang As Double
    Dim deltastr As String
    Dim deltaangV As Double
    Dim deltastrV As String
    Dim endHorSta As Double
    Dim endSlopeSta As Double

    Dim stastr As String = ""
    Dim LSta As Double
    Dim SlopeDist As Double
    Dim TSlopeDist As Double
    Dim LastAng As Double
    Dim ThisAng As Double
    Dim LastAngV As Double
    Dim ThisAngV As Double

    ''' <summary>
    ''' Declaring an upper bound of 2 gives each array three elements, with indexes 0 through 2.
    ''' </summary>
    Dim insPnt(2) As Double
    Dim NewPnt(2) As Double
    Dim NewPntV(2) As Double
    Dim BackPnt(2) As Double
    Dim BackPntV(2) As Double
    Dim oldPnt(2) As Double
    Dim NextPnt(2) As Double
    Dim NextPntV(2) As Double
    Dim tmpx As Double
    Dim tmpy As Double
    Dim dx As Double
    Dim dy As Double
    Dim dz As Double
    Dim tmp1 As Double
    Dim nsta As Double
    ''' <summary>
    ''' ssid and lineno are strings that start as "0", not as empty or Nothing.
    ''' </summary>
    Dim ssid As String = "0" 'Front inside suffix
    Dim lineno As String = "0"
    ''' <summary>
    ''' Within this class these fields take precedence over the imported Math.Max and Math.Min, so
    ''' those functions need the Math qualifier here.
    ''' </summary>
    Dim Max As Long, Min As Long, NoOfIndices As Long
    Dim iPntID As Long
    Dim lat As Double
    Dim lng As Double

    Dim ENTID As Long = 0
    ''' <summary>
    ''' TOP 1 limits the query to at most one row, and the square brackets quote the table name for
    ''' the OleDb provider.
    ''' </summary>
    Dim SqlPoint As String = "select top 1 * from [point]"
    Dim BegStaHor As Double = 0.0
    Dim glbU As New glbUtils
    ''' <summary>
    ''' NewAlignID is Public so code outside the form can read it; it stays 0 until something
    ''' assigns it.
    ''' </summary>
    Public NewAlignID As Long = 0
    ''' <summary>
    ''' The adapter, the three BindingSources and the DataSet are created fresh for each form
    ''' instance.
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
    ''' ar holds 26 punctuation characters, each written as CChar of a one-character string, with
    ''' """" giving the double quote. Period, hyphen, underscore, semicolon, plus, equals and space
    ''' are not in the set.
    ''' </summary>
    Dim ar() As Char = {CChar(","), CChar("<"), CChar(">"), CChar("?"), CChar(""""), CChar("/"), CChar("{"), CChar("["), CChar("}"), CChar("]"), CChar("`"), CChar("~"), CChar("!"), CChar("@"), CChar("#"), CChar("$"), CChar("%"), CChar("^"), CChar("&"), CChar("*"), CChar("("), CChar(")"), CChar("|"), CChar("\"), CChar(":"), CChar("'")}

    ''' <summary>
    ''' InitializeComponent has to run first, because it creates every control that the WithEvents
    ''' fields point to.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' DebuggerNonUserCode makes the debugger step over this method by default.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The container is released only when disposing is True, meaning an explicit Dispose call
        ' rather than finalization. It is skipped if the designer never created it.
        If disposing AndAlso components IsNot Nothing Then components.Dispose()
        ' The base call must always run, so the form's own window resources are released on either
        ' path.
        MyBase.Dispose(disposing)
    End Sub

End Class
