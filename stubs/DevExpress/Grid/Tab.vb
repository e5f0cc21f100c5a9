' Replaces DevExpress: DevExpress.XtraTab (XtraTabControl, XtraTabPage) on the WinForms TabControl.
Imports System.ComponentModel
Imports System.Collections.ObjectModel

Namespace DevExpress.XtraTab

    <Flags>
    Public Enum TabButtons
        None = 0
        Prev = 1
        [Next] = 2
        Close = 4
        [Default] = 8
    End Enum

    Public Enum TabOrientation
        [Default] = 0
        Horizontal
        Vertical
    End Enum

    Public Class XtraTabPage
        Inherits TabPage
        Private _visible As Boolean = True, _enabled As Boolean = True
        Friend Owner As XtraTabControl

        Public Sub New()
        End Sub
        Public Sub New(text As String)
            MyBase.New(text)
        End Sub

        ''' <summary>A hidden page leaves the tab strip and comes back at its place.</summary>
        Public Property PageVisible As Boolean
            Get
                Return _visible
            End Get
            Set(value As Boolean)
                _visible = value
                Owner?.SyncPages()
            End Set
        End Property

        ''' <summary>
        ''' Setting Enabled on a WinForms TabPage only disables the controls on it, so the tab can
        ''' still be selected; DevExpress does not let a page whose PageEnabled is False be
        ''' selected.
        ''' </summary>
        Public Property PageEnabled As Boolean
            Get
                Return _enabled
            End Get
            Set(value As Boolean)
                _enabled = value
                Enabled = value
            End Set
        End Property
    End Class

    Public Class XtraTabPageCollection
        Inherits Collection(Of XtraTabPage)
        Private ReadOnly _owner As XtraTabControl
        Friend Sub New(owner As XtraTabControl)
            _owner = owner
        End Sub
        Public Sub AddRange(pages As XtraTabPage())
            For Each p In pages
                If Not Contains(p) Then Add(p)
            Next
        End Sub
        Public Overloads Function Add(text As String) As XtraTabPage
            Dim p As New XtraTabPage(text)
            Add(p)
            Return p
        End Function
        Protected Overrides Sub InsertItem(index As Integer, item As XtraTabPage)
            MyBase.InsertItem(index, item)
            item.Owner = _owner
            _owner.SyncPages()
        End Sub
        Protected Overrides Sub RemoveItem(index As Integer)
            Dim p = Me(index)
            MyBase.RemoveItem(index)
            p.Owner = Nothing
            _owner.SyncPages()
        End Sub
    End Class

    Public Class XtraTabControl
        Inherits TabControl
        Implements ISupportInitialize

        Private ReadOnly _pages As XtraTabPageCollection
        Private _pending As XtraTabPage
        Private _syncing As Boolean
        Private _multiLine As Utils.DefaultBoolean = Utils.DefaultBoolean.Default

        Public Sub New()
            _pages = New XtraTabPageCollection(Me)
        End Sub

        Public Shadows ReadOnly Property TabPages As XtraTabPageCollection
            Get
                Return _pages
            End Get
        End Property

        Public Property SelectedTabPage As XtraTabPage
            Get
                Return TryCast(SelectedTab, XtraTabPage)
            End Get
            Set(value As XtraTabPage)
                If value IsNot Nothing AndAlso MyBase.TabPages.Contains(value) Then
                    SelectedTab = value : _pending = Nothing
                Else
                    _pending = value
                End If
            End Set
        End Property

        Public Property SelectedTabPageIndex As Integer
            Get
                Return If(SelectedTabPage Is Nothing, -1, _pages.IndexOf(SelectedTabPage))
            End Get
            Set(value As Integer)
                If value >= 0 AndAlso value < _pages.Count Then SelectedTabPage = _pages(value)
            End Set
        End Property

        ''' <summary>
        ''' HeaderButtons and HeaderOrientation are only stored: the WinForms strip keeps its own
        ''' scroll arrows, has no close button and stays horizontal, while DevExpress shows the
        ''' buttons these flags name and can lay headers out vertically.
        ''' </summary>
        Public Property HeaderButtons As TabButtons = TabButtons.Default
        Public Property HeaderOrientation As TabOrientation

        Public Shadows Property MultiLine As Utils.DefaultBoolean
            Get
                Return _multiLine
            End Get
            Set(value As Utils.DefaultBoolean)
                _multiLine = value
                MyBase.Multiline = value = Utils.DefaultBoolean.True
            End Set
        End Property

        ''' <summary>Puts the visible pages, in collection order, on the tab strip.</summary>
        Friend Sub SyncPages()
            If _syncing Then Return
            _syncing = True
            Try
                Dim sel = If(_pending, SelectedTabPage)
                Dim want = _pages.Where(Function(p) p.PageVisible).Cast(Of TabPage).ToList()
                Dim current = MyBase.TabPages.Cast(Of TabPage).ToList()
                If Not want.SequenceEqual(current) Then
                    SuspendLayout()
                    For Each p In current.Except(want).ToList()
                        MyBase.TabPages.Remove(p)
                    Next
                    For i = 0 To want.Count - 1
                        Dim idx = MyBase.TabPages.IndexOf(want(i))
                        If idx <> i Then
                            If idx >= 0 Then MyBase.TabPages.Remove(want(i))
                            MyBase.TabPages.Insert(i, want(i))
                        End If
                    Next
                    ResumeLayout()
                End If
                If sel IsNot Nothing AndAlso MyBase.TabPages.Contains(sel) Then SelectedTab = sel : _pending = Nothing
            Finally
                _syncing = False
            End Try
        End Sub

        Protected Overrides Sub OnControlAdded(e As ControlEventArgs)
            MyBase.OnControlAdded(e)
            Dim p = TryCast(e.Control, XtraTabPage)
            If p IsNot Nothing AndAlso Not _syncing AndAlso Not _pages.Contains(p) Then _pages.Add(p)
        End Sub

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub
        Public Sub EndInit() Implements ISupportInitialize.EndInit
            SyncPages()
        End Sub
    End Class
End Namespace
