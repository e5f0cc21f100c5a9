' Replaces DevExpress: DevExpress.XtraBars.Navigation (NavigationFrame, NavigationPane and their pages) on panels.
Imports System.ComponentModel
Imports System.Collections.ObjectModel

Namespace DevExpress.XtraBars.Navigation

    Public Class NavigationPageBase
        Inherits Panel
        Private _caption As String = ""
        Friend Owner As NavigationFrame

        Public Property Caption As String
            Get
                Return _caption
            End Get
            Set(value As String)
                _caption = If(value, "")
                Owner?.OnPagesChanged()
            End Set
        End Property

        Public Property PageText As String = ""
        ''' <summary>
        ''' ImageOptions is only stored, and the stub's page buttons show no image, whereas
        ''' DevExpress shows a page's image on its navigation button.
        ''' </summary>
        Public Property ImageOptions As Object

        ' Showing a page selects it in its frame, and the frame's own page in turn.
        Public Shadows Sub Show()
            If Owner Is Nothing Then Return
            Owner.SelectedPage = Me
            TryCast(Owner.Parent, NavigationPageBase)?.Show()
        End Sub
    End Class

    Public Class NavigationPage
        Inherits NavigationPageBase
    End Class

    Public Class SelectedPageChangedEventArgs
        Inherits EventArgs
        Public Sub New(oldPage As NavigationPageBase, page As NavigationPageBase)
            Me.OldPage = oldPage : Me.Page = page
        End Sub
        Public ReadOnly Property OldPage As NavigationPageBase
        Public ReadOnly Property Page As NavigationPageBase
    End Class
    Public Delegate Sub SelectedPageChangedEventHandler(sender As Object, e As SelectedPageChangedEventArgs)

    Public Class NavigationPageCollection
        Inherits Collection(Of NavigationPageBase)
        Private ReadOnly _owner As NavigationFrame
        Friend Sub New(owner As NavigationFrame)
            _owner = owner
        End Sub
        Public Sub AddRange(pages As NavigationPageBase())
            For Each p In pages
                If Not Contains(p) Then Add(p)
            Next
        End Sub
        Protected Overrides Sub InsertItem(index As Integer, item As NavigationPageBase)
            MyBase.InsertItem(index, item)
            _owner.OnPageAdded(item)
        End Sub
        Protected Overrides Sub RemoveItem(index As Integer)
            Dim p = Me(index)
            MyBase.RemoveItem(index)
            _owner.OnPageRemoved(p)
        End Sub
    End Class

    ''' <summary>Shows one page at a time; the selected page fills the frame.</summary>
    Public Class NavigationFrame
        Inherits Panel
        Implements ISupportInitialize

        Private ReadOnly _pages As NavigationPageCollection
        Private _selected As NavigationPageBase
        Private _initializing As Boolean

        Public Sub New()
            _pages = New NavigationPageCollection(Me)
        End Sub

        Public ReadOnly Property Pages As NavigationPageCollection
            Get
                Return _pages
            End Get
        End Property

        Public Event SelectedPageChanged As SelectedPageChangedEventHandler

        ''' <summary>
        ''' Selecting a page here switches to it at once, while DevExpress NavigationFrame animates
        ''' the change by default.
        ''' </summary>
        Public Property SelectedPage As NavigationPageBase
            Get
                Return _selected
            End Get
            Set(value As NavigationPageBase)
                If value Is _selected Then Return
                If value IsNot Nothing AndAlso Not _pages.Contains(value) Then _pages.Add(value)
                Dim old = _selected
                _selected = value
                ShowSelected()
                If Not _initializing Then RaiseEvent SelectedPageChanged(Me, New SelectedPageChangedEventArgs(old, value))
            End Set
        End Property

        Public Property SelectedPageIndex As Integer
            Get
                Return If(_selected Is Nothing, -1, _pages.IndexOf(_selected))
            End Get
            Set(value As Integer)
                If value >= 0 AndAlso value < _pages.Count Then SelectedPage = _pages(value)
            End Set
        End Property

        Friend Sub OnPageAdded(p As NavigationPageBase)
            p.Owner = Me
            p.Dock = DockStyle.Fill
            If Not Controls.Contains(p) Then Controls.Add(p)
            If _selected Is Nothing Then _selected = p
            OnPagesChanged()
        End Sub

        Friend Sub OnPageRemoved(p As NavigationPageBase)
            p.Owner = Nothing
            If p Is _selected Then _selected = If(_pages.Count > 0, _pages(0), Nothing)
            OnPagesChanged()
        End Sub

        Protected Overrides Sub OnControlAdded(e As ControlEventArgs)
            MyBase.OnControlAdded(e)
            Dim p = TryCast(e.Control, NavigationPageBase)
            If p IsNot Nothing AndAlso Not _pages.Contains(p) Then _pages.Add(p)
        End Sub

        Friend Overridable Sub OnPagesChanged()
            ShowSelected()
        End Sub

        Protected Overridable Sub ShowSelected()
            For Each p In _pages
                p.Visible = p Is _selected
            Next
            _selected?.BringToFront()
        End Sub

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
            _initializing = True
        End Sub
        Public Sub EndInit() Implements ISupportInitialize.EndInit
            _initializing = False
            ShowSelected()
        End Sub
    End Class

    ''' <summary>A frame with a strip of page buttons at its left; a button selects its page.</summary>
    Public Class NavigationPane
        Inherits NavigationFrame
        Private ReadOnly _strip As FlowLayoutPanel

        Public Sub New()
            _strip = New FlowLayoutPanel() With {.Dock = DockStyle.Left, .Width = 140, .FlowDirection = FlowDirection.TopDown,
                                                 .WrapContents = False, .BackColor = SystemColors.ControlDark, .Padding = New Padding(2)}
            Controls.Add(_strip)
        End Sub

        ''' <summary>
        ''' RegularSize and ShowToolTips are only stored: the strip stays 140 pixels wide and its
        ''' buttons get no tool tips, while DevExpress sizes the expanded pane from RegularSize.
        ''' </summary>
        Public Property RegularSize As Size
        Public Property ShowToolTips As Utils.DefaultBoolean = Utils.DefaultBoolean.Default

        Friend Overrides Sub OnPagesChanged()
            If _strip Is Nothing Then Return
            _strip.SuspendLayout()
            For Each c As Control In _strip.Controls.Cast(Of Control).ToArray()
                c.Dispose()
            Next
            For Each p In Pages
                Dim page = p
                Dim b As New Button() With {.Text = If(p.Caption <> "", p.Caption, p.Name), .Width = _strip.Width - 8, .Height = 44,
                                            .FlatStyle = FlatStyle.Flat, .Tag = p, .TextAlign = ContentAlignment.MiddleLeft}
                AddHandler b.Click, Sub(s, e) SelectedPage = page
                _strip.Controls.Add(b)
            Next
            _strip.ResumeLayout()
            ShowSelected()
        End Sub

        Protected Overrides Sub ShowSelected()
            MyBase.ShowSelected()
            If _strip Is Nothing Then Return
            For Each b As Control In _strip.Controls
                Dim sel = b.Tag Is SelectedPage
                b.BackColor = If(sel, SystemColors.Window, SystemColors.Control)
                b.Font = New Font(b.Font, If(sel, FontStyle.Bold, FontStyle.Regular))
            Next
        End Sub
    End Class
End Namespace
