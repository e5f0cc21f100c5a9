' Holds the designer-side part of a DevExpress form: the constructor builds its controls through
' InitializeComponent, and Dispose releases the designer's component container before the base
' form cleans up.
Imports DevExpress.XtraEditors.DXErrorProvider
Imports DevExpress.XtraEditors.Repository
Imports System.Linq.Expressions
Imports DevExpress.Utils.CommonDialogs
Imports System.ComponentModel
Imports DevExpress.Xpo.DB.Helpers
Imports DevExpress.XtraPrinting.Native

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class frmGraphView
    Inherits DevExpress.XtraEditors.XtraForm

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Dim glbU As New glbUtils
    Dim NewGv As Boolean
    Dim Dirty As Boolean

    Public Sub New()
        InitializeComponent()
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The container is released only on explicit disposal, not during finalization, and only
        ' when the designer created one.
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub
End Class
