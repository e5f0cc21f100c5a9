' Replaces DevExpress: DevExpress.XtraGrid.GridControl, shown as a DataGridView over the bound list.
Imports System.ComponentModel
Imports DevExpress.XtraEditors.Repository
Imports DevExpress.XtraGrid.Views.Base

Namespace DevExpress.XtraGrid

    Public Class GridControl
        Inherits UserControl
        Implements ISupportInitialize

        Public Const InvalidRowHandle As Integer = Integer.MinValue
        Public Const NewItemRowHandle As Integer = Integer.MinValue + 1
        Public Const AutoFilterRowHandle As Integer = Integer.MinValue + 2

        Friend ReadOnly Grid As DataGridView
        Private _dataSource As Object
        Private _dataMember As String = ""
        Private _mainView As BaseView
        Private _initializing As Boolean
        Private ReadOnly _views As GridControlViewCollection
        Private ReadOnly _repository As New RepositoryItemCollection()
        Private ReadOnly _navigator As New GridControlNavigator()
        Private ReadOnly _lookAndFeel As New Global.DevExpress.LookAndFeel.UserLookAndFeel()

        Public Sub New()
            _views = New GridControlViewCollection(Me)
            Grid = New DataGridView() With {
                .Dock = DockStyle.Fill, .AutoGenerateColumns = False, .AllowUserToAddRows = False,
                .AllowUserToDeleteRows = False, .AllowUserToResizeRows = False,
                .SelectionMode = DataGridViewSelectionMode.FullRowSelect, .MultiSelect = False,
                .RowHeadersWidth = 24, .BackgroundColor = SystemColors.Window}
            Controls.Add(Grid)
            AddHandler Grid.MouseDown, Sub(s, e) OnGridMouseDown(e)
            AddHandler Grid.Click, Sub(s, e) OnClick(e)
            AddHandler Grid.DoubleClick, Sub(s, e) OnDoubleClick(e)
            AddHandler Grid.KeyDown, AddressOf OnGridKeyDown
            AddHandler Grid.CurrentCellChanged, Sub(s, e) ActiveView?.OnDisplayFocusChanged()
            AddHandler Grid.SelectionChanged, Sub(s, e) ActiveView?.OnDisplaySelectionChanged()
            AddHandler Grid.CellFormatting, Sub(s, e) ActiveView?.OnDisplayCellFormatting(e)
            AddHandler Grid.CellBeginEdit, Sub(s, e) ActiveView?.OnDisplayBeginEdit(e)
            AddHandler Grid.CellValueChanged, Sub(s, e) ActiveView?.OnDisplayValueChanged(e)
            AddHandler Grid.CellClick, Sub(s, e) ActiveView?.OnDisplayCellClick(e.RowIndex, e.ColumnIndex)
            AddHandler Grid.Resize, Sub(s, e) ActiveView?.FitColumns()
            AddHandler Grid.DataError, Sub(s, e) e.ThrowException = False
        End Sub

        Private ReadOnly Property ActiveView As ColumnView
            Get
                Return TryCast(_mainView, ColumnView)
            End Get
        End Property

        Private Sub OnGridMouseDown(e As MouseEventArgs)
            OnMouseDown(e)
            _mainView?.RaiseMouseDown(e)
        End Sub

        Private Sub OnGridKeyDown(sender As Object, e As KeyEventArgs)
            _mainView?.RaiseKeyDown(e)
            If Not e.Handled AndAlso e.KeyCode = Keys.Space AndAlso Grid.CurrentCell IsNot Nothing Then
                ActiveView?.OnDisplayCellClick(Grid.CurrentCell.RowIndex, Grid.CurrentCell.ColumnIndex)
            End If
        End Sub

        Protected Overrides Sub OnContextMenuStripChanged(e As EventArgs)
            MyBase.OnContextMenuStripChanged(e)
            Grid.ContextMenuStrip = ContextMenuStrip
        End Sub

        <DefaultValue(CType(Nothing, Object))>
        Public Property DataSource As Object
            Get
                Return _dataSource
            End Get
            Set(value As Object)
                _dataSource = value
                If Not _initializing Then ActiveView?.BindData()
            End Set
        End Property

        Public Property DataMember As String
            Get
                Return _dataMember
            End Get
            Set(value As String)
                _dataMember = If(value, "")
                If Not _initializing Then ActiveView?.BindData()
            End Set
        End Property

        Public Property MainView As BaseView
            Get
                Return _mainView
            End Get
            Set(value As BaseView)
                If value Is _mainView Then Return
                _mainView = value
                If value IsNot Nothing Then
                    If value.GridControl Is Nothing Then value.GridControl = Me
                    If Not _views.Contains(value) Then _views.Add(value)
                End If
                Grid.DataSource = Nothing
                Grid.Columns.Clear()
                If Not _initializing Then ActiveView?.BindData()
            End Set
        End Property

        Public ReadOnly Property ViewCollection As GridControlViewCollection
            Get
                Return _views
            End Get
        End Property

        Public ReadOnly Property DefaultView As BaseView
            Get
                Return _mainView
            End Get
        End Property

        Public ReadOnly Property RepositoryItems As RepositoryItemCollection
            Get
                Return _repository
            End Get
        End Property

        Public ReadOnly Property EmbeddedNavigator As GridControlNavigator
            Get
                Return _navigator
            End Get
        End Property

        ''' <summary>
        ''' The look-and-feel object is kept but never applied, so the grid keeps the DataGridView's
        ''' own styling where DevExpress would use a skin.
        ''' </summary>
        Public ReadOnly Property LookAndFeel As Global.DevExpress.LookAndFeel.UserLookAndFeel
            Get
                Return _lookAndFeel
            End Get
        End Property

        ''' <summary>
        ''' MenuManager and UseEmbeddedNavigator are only stored. No record navigator is ever shown
        ''' under the grid, unlike DevExpress, where setting UseEmbeddedNavigator to True shows it.
        ''' </summary>
        Public Property MenuManager As Object
        Public Property UseEmbeddedNavigator As Boolean

        Public Sub RefreshDataSource()
            ActiveView?.RefreshData()
        End Sub

        Public Sub ExportToXls(filePath As String)
            _mainView?.ExportToXls(filePath)
        End Sub

        Public Sub ExportToPdf(filePath As String)
            _mainView?.ExportToPdf(filePath)
        End Sub

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
            _initializing = True
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
            _initializing = False
            ActiveView?.BindData()
        End Sub

        Friend ReadOnly Property IsInitializing As Boolean
            Get
                Return _initializing
            End Get
        End Property
    End Class

    ''' <summary>The record navigator under the grid; the designers only set its margin.</summary>
    Public Class GridControlNavigator
        Public Property Margin As Padding
        Public Property Visible As Boolean
        Public Property Enabled As Boolean = True
    End Class

    Public Class GridControlViewCollection
        Inherits ObjectModel.Collection(Of BaseView)
        Private ReadOnly _owner As GridControl
        Friend Sub New(owner As GridControl)
            _owner = owner
        End Sub
        Public Sub AddRange(views As BaseView())
            For Each v In views
                If Not Contains(v) Then Add(v)
            Next
        End Sub
        Protected Overrides Sub InsertItem(index As Integer, item As BaseView)
            MyBase.InsertItem(index, item)
            If item IsNot Nothing AndAlso item.GridControl Is Nothing Then item.GridControl = _owner
        End Sub
    End Class
End Namespace
