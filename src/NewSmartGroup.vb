' Declares the controls and working fields of a DevExpress XtraForm partial class, together with
' its constructor and disposal. The editors, lookups, grid and buttons are Friend WithEvents
' fields, so event handlers elsewhere in the class can bind to them. The form also keeps
' per-instance state: untyped scratch values, AutoCAD polyline references, a list of polylines and
' midpoint coordinates. The constructor must run InitializeComponent before any control field is
' used. Dispose releases the component container and then defers to the base form.
Imports System.Math
Imports Autodesk.AutoCAD.Geometry
Imports ManagedMapApi
Imports DevExpress.Utils
Imports DevExpress.XtraGrid.Views.Grid
Imports DevExpress.XtraLayout.Customization
Imports System.Data.SqlClient
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Interop.Common
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.EditorInput

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Public Class NewSmartGroup
    Inherits DevExpress.XtraEditors.XtraForm

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' WithEvents lets Handles clauses attach to these controls. Assigning a different instance to
    ''' one of these fields moves the handlers to the new control.
    ''' </summary>
    Friend WithEvents PanelControl1 As DevExpress.XtraEditors.PanelControl
    Friend WithEvents btnBorderRefresh As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents tbDWGNo As DevExpress.XtraEditors.TextEdit
    Friend WithEvents grpmatchlines As DevExpress.XtraEditors.GroupControl
    Friend WithEvents tbOverlap As DevExpress.XtraEditors.SpinEdit
    Friend WithEvents cbToEdge As DevExpress.XtraEditors.CheckEdit
    Friend WithEvents obOverlap As DevExpress.XtraEditors.CheckEdit
    Friend WithEvents cbMLPerp As DevExpress.XtraEditors.CheckEdit
    Friend WithEvents GrpStationType As DevExpress.XtraEditors.GroupControl
    Friend WithEvents obHorizontal As DevExpress.XtraEditors.CheckEdit
    Friend WithEvents obSlope As DevExpress.XtraEditors.CheckEdit
    Friend WithEvents tbDir As DevExpress.XtraEditors.ButtonEdit
    Friend WithEvents tbDwgNoIncr As DevExpress.XtraEditors.SpinEdit
    Friend WithEvents tbDWGNo_old As DevExpress.XtraEditors.SpinEdit
    Friend WithEvents tbEndDis As DevExpress.XtraEditors.SpinEdit
    Friend WithEvents tbBegDis As DevExpress.XtraEditors.SpinEdit
    Friend WithEvents tbScale As DevExpress.XtraEditors.SpinEdit
    Friend WithEvents Tblf As DevExpress.XtraEditors.SpinEdit
    Friend WithEvents tbinches As DevExpress.XtraEditors.SpinEdit
    Friend WithEvents GroupControl1 As DevExpress.XtraEditors.GroupControl
    Friend WithEvents lblTotLFSS As DevExpress.XtraEditors.TextEdit
    Friend WithEvents lblNoShts As DevExpress.XtraEditors.TextEdit
    Friend WithEvents lblTotLF As DevExpress.XtraEditors.TextEdit
    Friend WithEvents lblEsta As DevExpress.XtraEditors.TextEdit
    Friend WithEvents lblBsta As DevExpress.XtraEditors.TextEdit
    Friend WithEvents LabelControl17 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents LabelControl16 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents LabelControl15 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents LabelControl14 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents LabelControl13 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents tbDwgNoPrefix As DevExpress.XtraEditors.TextEdit
    Friend WithEvents tbPrefix As DevExpress.XtraEditors.TextEdit
    Friend WithEvents DdBorder As DevExpress.XtraEditors.LookUpEdit
    Friend WithEvents tbName As DevExpress.XtraEditors.TextEdit
    Friend WithEvents LabelControl6 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents LabelControl8 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents LabelControl7 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents LabelControl12 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents LabelControl11 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents LabelControl10 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents LabelControl9 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents LabelControl5 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents LabelControl4 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents LabelControl3 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents LabelControl2 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents tbDesc As DevExpress.XtraEditors.TextEdit
    Friend WithEvents LabelControl1 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents cmdShowTemp As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents cmdDeleteGroup As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents dbGroup As DevExpress.XtraEditors.LookUpEdit
    Friend WithEvents LabelControl18 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents cmdGenerateTemp As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupGrid As DevExpress.XtraGrid.GridControl
    Friend WithEvents GroupGridView As DevExpress.XtraGrid.Views.Grid.GridView
    Friend WithEvents LabelControl21 As DevExpress.XtraEditors.LabelControl

    ''' <summary>
    ''' With no As clause this field is Object, so any member access on it is late-bound and
    ''' resolved only at run time.
    ''' </summary>
    Public Mainform
    ''' <summary>
    ''' Each NewSmartGroup creates its own TemplateStatus when it is constructed, before the
    ''' constructor body runs.
    ''' </summary>
    Public FrmStatus As New TemplateStatus

    ''' <summary>
    ''' These field initializers run inside the constructor ahead of InitializeComponent, so the
    ''' utility, binding source, dataset and settings objects already exist when the controls are
    ''' built.
    ''' </summary>
    Dim glbU As New glbUtils
    Dim BorderBS As New BindingSource
    Dim BorderDS As New DataSet
    Dim US As New BSD_Settings

    ''' <summary>
    ''' Fields declared without a type are Object, so values stored here are boxed and late-bound.
    ''' </summary>
    Dim tmpInches, tmpScale, tmpBorder
    Dim tmpText As String
    Dim tmpEsta, tmpBsta, tmpTotLF
    Dim tmpNoShts As String
    Dim tmpLayBorder, tmpLayCalls
    Dim tmpPrefix
    Dim tmpDwgNo As String
    ''' <summary>
    ''' In this declaration totLF also takes the Object type from dNos, while ips is a Double that
    ''' starts at 0.
    ''' </summary>
    Dim totLF, dNos As Object, ips As Double
    Public iNos As Integer
    Dim strgroup As String
    ''' <summary>
    ''' This is a custom .NET numeric format with at least three integer digits and exactly two
    ''' decimals. For example, 5.1 becomes "005.10", and 12345.678 rounds to "12345.68".
    ''' </summary>
    Dim StaFormat As String = "##000.00"
    ''' <summary>
    ''' The list starts empty for each form instance, so items added to it persist only for that
    ''' form's lifetime.
    ''' </summary>
    Dim acpolys As New List(Of AcadLWPolyline)
    Dim pPolyline As AcadLWPolyline
    Dim p3DPolyline As Acad3DPolyline
    Dim pline2d As Polyline2d
    Dim pline3d As Polyline3d
    ''' <summary>
    ''' The midpoint coordinates start at 0 until code assigns them.
    ''' </summary>
    Dim MidLeftPtX As Double
    Dim MidLeftPtY As Double
    Dim MidRightPtX As Double
    Dim MidRightPtY As Double
    'to check if there is any changes to the group
    Private bModified As Boolean
    ''' <summary>
    ''' This value defaults to 0. Any division by it before it is assigned would produce an infinite
    ''' or NaN result.
    ''' </summary>
    Dim linearPerSheet As Double

    ''' <summary>
    ''' InitializeComponent has to run first so the WithEvents control fields are populated before
    ''' anything touches them.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' The debugger steps over this method instead of breaking inside it.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The container can be Nothing if the form holds no designer components. When disposing is
        ' False (the finalizer path), the managed components are deliberately left alone.
        If disposing AndAlso components IsNot Nothing Then components.Dispose()
        ' The base call is made on both paths, so the form's own handle and child controls are
        ' still released.
        MyBase.Dispose(disposing)
    End Sub
End Class
