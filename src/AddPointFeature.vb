' Part of a designer-generated partial form class built on the DevExpress XtraForm. It declares
' combo-box editors, public settings a caller can assign, three string lists and ID fields, and
' supplies the constructor and disposal path.
Imports DevExpress.XtraEditors
Imports ADODB

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class AddPointFeature
    Inherits DevExpress.XtraEditors.XtraForm

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' Declared WithEvents so that handlers marked with Handles can attach to these combo-box
    ''' editors.
    ''' </summary>
    Friend WithEvents cboAttribute8 As DevExpress.XtraEditors.ComboBoxEdit
    Friend WithEvents cboAttribute9 As DevExpress.XtraEditors.ComboBoxEdit
    Friend WithEvents cboAttribute10 As DevExpress.XtraEditors.ComboBoxEdit
    Friend WithEvents cboAttribute11 As DevExpress.XtraEditors.ComboBoxEdit
    Friend WithEvents cboAttribute12 As DevExpress.XtraEditors.ComboBoxEdit
    Friend WithEvents cboAttribute13 As DevExpress.XtraEditors.ComboBoxEdit
    Friend WithEvents cboAttribute14 As DevExpress.XtraEditors.ComboBoxEdit
    Friend WithEvents cboAttribute15 As DevExpress.XtraEditors.ComboBoxEdit

    ''' <summary>
    ''' Typed as Object, so any member access through it is late-bound and checked only at run time.
    ''' </summary>
    Public Mainform As Object 'Form

    Public Property strTableName As String
    Public Property strCategory As String
    Public Property strFTType As String
    Public Property Overlap As Boolean

    ''' <summary>
    ''' These lists start empty and are created per form instance.
    ''' </summary>
    Private AttributesList As New List(Of String)
    Private DictionaryList As New List(Of String)
    Private RequiredList As New List(Of String)

    Public materialExists As Boolean
    Public lastFTMID As Long
    Private ftid As Long

    Public Sub New()
        InitializeComponent()
    End Sub

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Components are released only on an explicit Dispose, not from the finalizer, and only if
        ' the container was ever assigned.
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        ' Always reached, so the base form releases its own resources in both cases.
        MyBase.Dispose(disposing)
    End Sub

End Class
