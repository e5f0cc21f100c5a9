' Replaces DevExpress: DevExpress.XtraBars (BarManager, bars, items, popup menus) over ToolStrip and ContextMenuStrip.
Imports System.ComponentModel
Imports System.Collections.ObjectModel

Namespace DevExpress.XtraBars

    Public Enum BarDockStyle
        None = 0
        Left
        Top
        Right
        Bottom
        Standalone
    End Enum

    <Flags>
    Public Enum BarCanDockStyle
        None = 0
        Floating = 1
        Left = 2
        Top = 4
        Right = 8
        Bottom = 16
        Standalone = 32
        All = 63
    End Enum

    Public Enum BarAutoPopupMode
        [Default] = 0
        All
        OnlyMenu
        None
    End Enum

    Public Class ItemClickEventArgs
        Inherits EventArgs
        Public Sub New(item As BarItem, link As BarItemLink)
            Me.Item = item : Me.Link = link
        End Sub
        Public ReadOnly Property Item As BarItem
        Public ReadOnly Property Link As BarItemLink
    End Class
    Public Delegate Sub ItemClickEventHandler(sender As Object, e As ItemClickEventArgs)

    Public Class BarItemImageOptions
        Public Property ImageIndex As Integer = -1
        Public Property Image As Image
        Public Property LargeImage As Image
    End Class

    Public Class BarItem
        Inherits Component
        Private _caption As String = "", _enabled As Boolean = True
        Friend ReadOnly UiItems As New List(Of ToolStripItem)

        Public Property Name As String = ""
        Public Property Id As Integer = -1
        Public Property CategoryGuid As Guid
        Public Property ImageIndex As Integer = -1
        Public Property CausesValidation As Boolean
        Public Property Hint As String = ""
        Public Property Tag As Object
        Public ReadOnly Property ImageOptions As New BarItemImageOptions()
        Public Property Manager As BarManager

        Public Property Caption As String
            Get
                Return _caption
            End Get
            Set(value As String)
                _caption = If(value, "")
                For Each t In UiItems
                    t.Text = _caption
                Next
            End Set
        End Property

        Public Property Enabled As Boolean
            Get
                Return _enabled
            End Get
            Set(value As Boolean)
                _enabled = value
                For Each t In UiItems
                    t.Enabled = value
                Next
            End Set
        End Property

        Public Event ItemClick As ItemClickEventHandler

        ''' <summary>Raises ItemClick as a click on one of the item's links does.</summary>
        Public Sub PerformClick()
            OnItemClick(Nothing)
        End Sub

        Friend Overridable Sub OnItemClick(link As BarItemLink)
            If Not _enabled Then Return
            RaiseEvent ItemClick(If(CObj(Manager), Me), New ItemClickEventArgs(Me, If(link, New BarItemLink(Me, False))))
        End Sub

        Protected Overrides Sub Dispose(disposing As Boolean)
            For Each t In UiItems.ToArray()
                t.Dispose()
            Next
            UiItems.Clear()
            MyBase.Dispose(disposing)
        End Sub
    End Class

    Public Class BarButtonItem
        Inherits BarItem
        Public Sub New()
        End Sub
        Public Sub New(manager As BarManager, caption As String)
            Me.Manager = manager : Me.Caption = caption
            manager?.Items.Add(Me)
        End Sub
    End Class

    Public Class BarLinkContainerItem
        Inherits BarItem
        Public ReadOnly Property LinksPersistInfo As New LinksInfo()
        ''' <summary>
        ''' Each read returns a new read-only snapshot built from LinksPersistInfo, unlike
        ''' DevExpress, whose ItemLinks can be added to directly; links added after a bar is built
        ''' never reach its strip.
        ''' </summary>
        Public ReadOnly Property ItemLinks As BarItemLinkCollection
            Get
                Return New BarItemLinkCollection(LinksPersistInfo)
            End Get
        End Property
    End Class

    Public Class BarSubItem
        Inherits BarLinkContainerItem
    End Class

    Public Class BarItemLink
        Friend Sub New(item As BarItem, beginGroup As Boolean)
            Me.Item = item : Me.BeginGroup = beginGroup
        End Sub
        Public ReadOnly Property Item As BarItem
        Public Property BeginGroup As Boolean
        Public ReadOnly Property Caption As String
            Get
                Return Item?.Caption
            End Get
        End Property
    End Class

    Public Class BarItemLinkCollection
        Inherits ReadOnlyCollection(Of BarItemLink)
        Friend Sub New(info As LinksInfo)
            MyBase.New(info.Where(Function(i) i.Item IsNot Nothing).Select(Function(i) New BarItemLink(i.Item, i.BeginGroup)).ToList())
        End Sub
    End Class

    Public Class LinkPersistInfo
        Public Sub New(item As BarItem)
            Me.Item = item
        End Sub
        Public Sub New(item As BarItem, beginGroup As Boolean)
            Me.Item = item : Me.BeginGroup = beginGroup
        End Sub
        Public ReadOnly Property Item As BarItem
        Public Property BeginGroup As Boolean
    End Class

    Public Class LinksInfo
        Inherits Collection(Of LinkPersistInfo)
        Public Sub AddRange(items As LinkPersistInfo())
            For Each i In items
                Add(i)
            Next
        End Sub
    End Class

    Public Class BarOptions
        Public Property AllowQuickCustomization As Boolean = True
        Public Property AutoPopupMode As BarAutoPopupMode
        Public Property DisableClose As Boolean
        Public Property DrawDragBorder As Boolean = True
        Public Property UseWholeRow As Boolean
        Public Property MultiLine As Boolean
    End Class

    Public Class Bar
        Inherits Component
        Private _updating As Integer

        Public Sub New()
        End Sub
        Public Sub New(manager As BarManager, name As String)
            BarName = name : Text = name
            manager?.Bars.Add(Me)
        End Sub

        Public Property BarName As String = ""
        Public Property Text As String = ""
        Public Property CanDockStyle As BarCanDockStyle = BarCanDockStyle.All
        Public Property DockCol As Integer
        Public Property DockRow As Integer
        Public Property DockStyle As BarDockStyle = BarDockStyle.Top
        Public Property FloatSize As Size
        Public Property Visible As Boolean = True
        Public ReadOnly Property OptionsBar As New BarOptions()
        Public ReadOnly Property LinksPersistInfo As New LinksInfo()
        Public Property Manager As BarManager
        Friend Strip As ToolStrip

        Public ReadOnly Property ItemLinks As BarItemLinkCollection
            Get
                Return New BarItemLinkCollection(LinksPersistInfo)
            End Get
        End Property

        Public ReadOnly Property IsLoading As Boolean
            Get
                Return Manager IsNot Nothing AndAlso Manager.IsLoading
            End Get
        End Property

        ''' <summary>
        ''' BeginUpdate and EndUpdate in this stub only count nesting and never hold back layout or
        ''' painting, unlike DevExpress, where they suspend the bar's updates.
        ''' </summary>
        Public Sub BeginUpdate()
            _updating += 1
        End Sub
        Public Sub EndUpdate()
            If _updating > 0 Then _updating -= 1
        End Sub

        Protected Overrides Sub Dispose(disposing As Boolean)
            If disposing Then Manager?.RemoveBar(Me)
            MyBase.Dispose(disposing)
        End Sub
    End Class

    Public Class Bars
        Inherits Collection(Of Bar)
        Private ReadOnly _owner As BarManager
        Friend Sub New(owner As BarManager)
            _owner = owner
        End Sub
        Public Sub AddRange(bars As Bar())
            For Each b In bars
                Add(b)
            Next
        End Sub
        Protected Overrides Sub InsertItem(index As Integer, item As Bar)
            item.Manager = _owner
            MyBase.InsertItem(index, item)
            _owner.BuildBarsIfReady()
        End Sub
    End Class

    Public Class BarItems
        Inherits Collection(Of BarItem)
        Private ReadOnly _owner As BarManager
        Friend Sub New(owner As BarManager)
            _owner = owner
        End Sub
        Public Sub AddRange(items As BarItem())
            For Each i In items
                Add(i)
            Next
        End Sub
        Protected Overrides Sub InsertItem(index As Integer, item As BarItem)
            item.Manager = _owner
            MyBase.InsertItem(index, item)
        End Sub
    End Class

    Public Class BarDockControl
        Inherits Control
        Private _manager As BarManager
        Public Property Manager As BarManager
            Get
                Return _manager
            End Get
            Set(value As BarManager)
                _manager = value
                If value IsNot Nothing AndAlso Not value.DockControls.Contains(Me) Then value.DockControls.Add(Me)
            End Set
        End Property

        ''' <summary>Fits the dock control to the bars it holds, and to nothing when it holds none.</summary>
        Friend Sub FitToBars()
            Dim total = 0
            For Each c As Control In Controls
                total += If(Dock = DockStyle.Left OrElse Dock = DockStyle.Right, c.Width, c.Height)
            Next
            If Dock = DockStyle.Left OrElse Dock = DockStyle.Right Then Width = total Else Height = total
        End Sub
    End Class

    Public Class BarDockControls
        Inherits Collection(Of BarDockControl)
        Private ReadOnly _owner As BarManager
        Friend Sub New(owner As BarManager)
            _owner = owner
        End Sub
        Protected Overrides Sub InsertItem(index As Integer, item As BarDockControl)
            MyBase.InsertItem(index, item)
            If item.Manager IsNot _owner Then item.Manager = _owner
        End Sub
    End Class

    Public Class BarManagerCategory
        Public Sub New()
        End Sub
        Public Sub New(name As String)
            Me.Name = name
        End Sub
        Public Sub New(name As String, guid As Guid)
            Me.Name = name : Me.Guid = guid
        End Sub
        Public Property Name As String = ""
        Public Property Guid As Guid
        Public Property Visible As Boolean = True
    End Class

    Public Class BarManagerCategoryCollection
        Inherits Collection(Of BarManagerCategory)
        Public Sub AddRange(categories As BarManagerCategory())
            For Each c In categories
                Add(c)
            Next
        End Sub
    End Class

    Public Class BarManagerProperties
        Public Property AllowLinkLighting As Boolean = True
    End Class

    Public Class BarAndDockingController
        Inherits Component
        Implements ISupportInitialize
        Public Sub New()
        End Sub
        Public Sub New(container As IContainer)
            container?.Add(Me)
        End Sub
        Public ReadOnly Property PropertiesBar As New BarManagerProperties()
        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub
        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub
    End Class

    Public Class BarManager
        Inherits Component
        Implements ISupportInitialize

        Private _form As Control
        Private _loading As Boolean
        Private ReadOnly _bars As Bars
        Private ReadOnly _items As BarItems
        Private ReadOnly _docks As BarDockControls

        Public Sub New()
            _bars = New Bars(Me) : _items = New BarItems(Me) : _docks = New BarDockControls(Me)
        End Sub
        Public Sub New(container As IContainer)
            Me.New()
            container?.Add(Me)
        End Sub

        Public Property Form As Control
            Get
                Return _form
            End Get
            Set(value As Control)
                _form = value
                BuildBarsIfReady()
            End Set
        End Property

        Public ReadOnly Property Bars As Bars
            Get
                Return _bars
            End Get
        End Property
        Public ReadOnly Property Items As BarItems
            Get
                Return _items
            End Get
        End Property
        Public ReadOnly Property DockControls As BarDockControls
            Get
                Return _docks
            End Get
        End Property
        Public ReadOnly Property Categories As New BarManagerCategoryCollection()
        Public Property Controller As BarAndDockingController
        Public Property MaxItemId As Integer
        ''' <summary>
        ''' This stub never saves or loads the bar layout, so AutoSaveInRegistry and RegistryPath
        ''' have no effect, unlike DevExpress, which stores the layout under that registry path.
        ''' </summary>
        Public Property AutoSaveInRegistry As Boolean
        Public Property HideBarsWhenMerging As Boolean = True
        Public Property RegistryPath As String = ""
        ''' <summary>
        ''' AllowCustomization, Images and Controller are stored but never read here, so
        ''' customization is not offered and no image list is used, unlike DevExpress.
        ''' </summary>
        Public Property AllowCustomization As Boolean = True
        Public Property Images As Object

        Friend ReadOnly Property IsLoading As Boolean
            Get
                Return _loading
            End Get
        End Property

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
            _loading = True
        End Sub
        Public Sub EndInit() Implements ISupportInitialize.EndInit
            _loading = False
            BuildBarsIfReady()
        End Sub

        Friend Sub BuildBarsIfReady()
            If _loading OrElse _form Is Nothing Then Return
            For Each b In _bars
                ' Visible is read only when the strip is first built, so a hidden bar is never
                ' built later, and hiding a built bar leaves its strip shown, unlike DevExpress,
                ' where changing Visible shows or hides the bar.
                If b.Strip Is Nothing AndAlso b.Visible Then BuildBar(b)
            Next
        End Sub

        Private Function DockFor(style As BarDockStyle) As BarDockControl
            ' Standalone and None both fall to the top dock, so this stub has no floating or
            ' standalone bars, unlike DevExpress.
            Dim want = If(style = BarDockStyle.Left, DockStyle.Left, If(style = BarDockStyle.Right, DockStyle.Right, If(style = BarDockStyle.Bottom, DockStyle.Bottom, DockStyle.Top)))
            Return _docks.FirstOrDefault(Function(d) d.Dock = want)
        End Function

        Private Sub BuildBar(b As Bar)
            ' The grip is hidden, so users cannot drag bars to another dock as DevExpress allows.
            Dim strip As New ToolStrip() With {.GripStyle = ToolStripGripStyle.Hidden, .Text = b.Text, .Dock = DockStyle.Top}
            FillItems(strip.Items, b.ItemLinks, False, True)
            b.Strip = strip
            Dim dock = DockFor(b.DockStyle)
            If dock IsNot Nothing Then
                If dock.Dock = DockStyle.Left OrElse dock.Dock = DockStyle.Right Then
                    strip.LayoutStyle = ToolStripLayoutStyle.VerticalStackWithOverflow
                    strip.Dock = DockStyle.Left
                End If
                dock.Controls.Add(strip)
                dock.FitToBars()
            Else
                _form.Controls.Add(strip)
            End If
        End Sub

        Friend Sub RemoveBar(b As Bar)
            If b.Strip Is Nothing Then Return
            Dim dock = TryCast(b.Strip.Parent, BarDockControl)
            Unregister(b.Strip.Items)
            b.Strip.Dispose()
            b.Strip = Nothing
            dock?.FitToBars()
        End Sub

        Private Shared Sub Unregister(items As ToolStripItemCollection)
            For Each t As ToolStripItem In items
                TryCast(t.Tag, BarItem)?.UiItems.Remove(t)
                Dim dd = TryCast(t, ToolStripDropDownItem)
                If dd IsNot Nothing Then Unregister(dd.DropDownItems)
            Next
        End Sub

        ''' <summary>Creates ToolStrip items for the links; a click raises the item's ItemClick.</summary>
        Friend Shared Sub FillItems(target As ToolStripItemCollection, links As IEnumerable(Of BarItemLink), inMenu As Boolean, register As Boolean)
            For Each link In links
                If link.BeginGroup AndAlso target.Count > 0 Then target.Add(New ToolStripSeparator())
                Dim item = link.Item
                Dim t As ToolStripItem
                Dim container = TryCast(item, BarLinkContainerItem)
                If container IsNot Nothing Then
                    Dim dd As ToolStripDropDownItem = If(inMenu, CType(New ToolStripMenuItem(item.Caption), ToolStripDropDownItem), New ToolStripDropDownButton(item.Caption))
                    FillItems(dd.DropDownItems, container.ItemLinks, True, register)
                    t = dd
                Else
                    t = If(inMenu, CType(New ToolStripMenuItem(item.Caption), ToolStripItem), New ToolStripButton(item.Caption))
                    Dim l = link
                    AddHandler t.Click, Sub(s, e) l.Item.OnItemClick(l)
                End If
                ' Items show text only: ImageIndex, ImageOptions and Hint are never applied, so no
                ' glyphs or tooltips appear, unlike DevExpress.
                t.DisplayStyle = ToolStripItemDisplayStyle.Text
                t.Name = item.Name
                t.Enabled = item.Enabled
                t.Tag = item
                If register Then item.UiItems.Add(t)
                target.Add(t)
            Next
        End Sub
    End Class

    Public MustInherit Class PopupMenuBase
        Inherits Component
        Implements ISupportInitialize
        Private _menu As ContextMenuStrip

        Public Property Name As String = ""
        Public Property Manager As BarManager
        Public ReadOnly Property LinksPersistInfo As New LinksInfo()

        Public ReadOnly Property ItemLinks As BarItemLinkCollection
            Get
                Return New BarItemLinkCollection(LinksPersistInfo)
            End Get
        End Property

        Public ReadOnly Property Visible As Boolean
            Get
                Return _menu IsNot Nothing AndAlso _menu.Visible
            End Get
        End Property

        ''' <summary>Shows the links as a context menu at a screen point.</summary>
        Public Sub ShowPopup(p As Point)
            HidePopup()
            _menu = New ContextMenuStrip()
            BarManager.FillItems(_menu.Items, ItemLinks, True, False)
            If _menu.Items.Count > 0 Then _menu.Show(p)
        End Sub

        ''' <summary>
        ''' The manager argument is ignored in this stub, unlike DevExpress, which shows the menu
        ''' through the given BarManager.
        ''' </summary>
        Public Sub ShowPopup(manager As BarManager, p As Point)
            ShowPopup(p)
        End Sub

        Public Sub HidePopup()
            If _menu IsNot Nothing Then
                _menu.Close()
                _menu.Dispose()
                _menu = Nothing
            End If
        End Sub

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub
        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub

        Protected Overrides Sub Dispose(disposing As Boolean)
            If disposing Then HidePopup()
            MyBase.Dispose(disposing)
        End Sub
    End Class

    Public Class PopupMenu
        Inherits PopupMenuBase
        Public Sub New()
        End Sub
        Public Sub New(container As IContainer)
            container?.Add(Me)
        End Sub
        Public Sub New(manager As BarManager)
            Me.Manager = manager
        End Sub
    End Class
End Namespace
