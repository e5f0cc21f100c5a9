' Replaces DevExpress: DevExpress.XtraGrid.Columns (GridColumn, its collection, options and filter).
Imports System.ComponentModel
Imports DevExpress.XtraEditors.Repository
Imports DevExpress.XtraGrid.Views.Base

Namespace DevExpress.XtraGrid.Columns

    Public Class OptionsColumn
        Friend Owner As GridColumn
        Private _allowEdit As Boolean = True, _readOnly As Boolean
        Public Property AllowEdit As Boolean
            Get
                Return _allowEdit
            End Get
            Set(value As Boolean)
                _allowEdit = value : Owner?.Changed()
            End Set
        End Property
        Public Property [ReadOnly] As Boolean
            Get
                Return _readOnly
            End Get
            Set(value As Boolean)
                _readOnly = value : Owner?.Changed()
            End Set
        End Property
        ''' <summary>
        ''' AllowSort, AllowFocus and ShowCaption are only stored. Sorting follows the view's
        ''' AllowSort instead, every column can take focus, and the header text always shows. In
        ''' DevExpress these options act on each column separately.
        ''' </summary>
        Public Property AllowSort As Utils.DefaultBoolean = Utils.DefaultBoolean.Default
        Public Property AllowFocus As Boolean = True
        Public Property ShowCaption As Boolean = True
    End Class

    Public Class ColumnFilterInfo
        Public Sub New()
        End Sub
        Public Sub New(value As Object)
            Me.Value = value
        End Sub
        ''' <summary>
        ''' The column argument is ignored and only the value is kept. In DevExpress this
        ''' constructor builds a filter condition for that column, while here ApplyFilter turns the
        ''' value into an equality test on its text.
        ''' </summary>
        Public Sub New(column As GridColumn, value As Object)
            Me.Value = value
        End Sub
        Public Sub New(column As GridColumn, value As Object, displayText As String)
            Me.Value = value : Me.DisplayText = displayText
        End Sub
        Public ReadOnly Property Value As Object
        Public ReadOnly Property DisplayText As String = ""
    End Class

    Public Class GridColumn
        Inherits Component

        Private _fieldName As String = "", _caption As String = "", _name As String = ""
        Private _visible As Boolean, _visibleIndex As Integer = -1, _width As Integer = 75
        Private _edit As RepositoryItem
        Private _filter As ColumnFilterInfo
        Private ReadOnly _options As New OptionsColumn() With {.Owner = Me}
        Friend View As ColumnView

        Public Property Name As String
            Get
                Return _name
            End Get
            Set(value As String)
                _name = If(value, "") : Changed()
            End Set
        End Property

        Public Property FieldName As String
            Get
                Return _fieldName
            End Get
            Set(value As String)
                _fieldName = If(value, "") : View?.OnColumnsChanged()
            End Set
        End Property

        Public Property Caption As String
            Get
                Return _caption
            End Get
            Set(value As String)
                _caption = If(value, "") : Changed()
            End Set
        End Property

        Public Property Visible As Boolean
            Get
                Return _visible
            End Get
            Set(value As Boolean)
                If value = _visible Then Return
                _visible = value
                If value AndAlso _visibleIndex < 0 Then
                    _visibleIndex = If(View Is Nothing, 0, View.Columns.Where(Function(c) c.Visible AndAlso c IsNot Me).Select(Function(c) c.VisibleIndex + 1).DefaultIfEmpty(0).Max())
                ElseIf Not value Then
                    _visibleIndex = -1
                End If
                Changed()
            End Set
        End Property

        Public Property VisibleIndex As Integer
            Get
                Return _visibleIndex
            End Get
            Set(value As Integer)
                _visibleIndex = value
                _visible = value >= 0
                View?.OnColumnsChanged()
            End Set
        End Property

        Public Property Width As Integer
            Get
                Return _width
            End Get
            Set(value As Integer)
                _width = value : Changed()
            End Set
        End Property

        Public Property ColumnEdit As RepositoryItem
            Get
                Return _edit
            End Get
            Set(value As RepositoryItem)
                _edit = value : View?.OnColumnsChanged()
            End Set
        End Property

        Public Property FilterInfo As ColumnFilterInfo
            Get
                Return _filter
            End Get
            Set(value As ColumnFilterInfo)
                _filter = value : View?.ApplyFilter(True)
            End Set
        End Property

        Public ReadOnly Property OptionsColumn As OptionsColumn
            Get
                Return _options
            End Get
        End Property

        ''' <summary>
        ''' The header and cell appearances are kept but never applied to the display, unlike
        ''' DevExpress, which paints headers and cells with them.
        ''' </summary>
        Public ReadOnly Property AppearanceHeader As New Utils.AppearanceObject()
        Public ReadOnly Property AppearanceCell As New Utils.AppearanceObject()
        Public Property Tag As Object

        Public ReadOnly Property AbsoluteIndex As Integer
            Get
                Return If(View Is Nothing, -1, View.Columns.IndexOf(Me))
            End Get
        End Property

        Friend Function GetCaption() As String
            Return If(_caption <> "", _caption, _fieldName)
        End Function

        Friend Sub Changed()
            View?.OnColumnChanged(Me)
        End Sub

        ''' <summary>Copies caption, visibility, width and editability to the DataGridView column that shows this one.</summary>
        Friend Sub ApplyTo(dc As DataGridViewColumn, owner As ColumnView)
            dc.Tag = Me
            dc.Name = If(_name <> "", _name, "col" & _fieldName)
            dc.HeaderText = GetCaption()
            dc.Visible = _visible
            ' Check cells are toggled by the view itself (ColumnView.OnDisplayCellClick).
            dc.ReadOnly = TypeOf dc Is DataGridViewCheckBoxColumn OrElse Not (owner.EditableView AndAlso _options.AllowEdit AndAlso Not _options.ReadOnly)
            Dim gv = TryCast(owner, Views.Grid.GridView)
            dc.SortMode = If(gv Is Nothing OrElse gv.AllowSort, DataGridViewColumnSortMode.Automatic, DataGridViewColumnSortMode.NotSortable)
            If _width > 0 Then
                dc.FillWeight = _width
                dc.Width = _width
            End If
        End Sub

        Public Overrides Function ToString() As String
            Return GetCaption()
        End Function
    End Class

    Public Class GridColumnCollection
        Inherits ObjectModel.Collection(Of GridColumn)
        Private ReadOnly _view As ColumnView

        Friend Sub New(view As ColumnView)
            _view = view
        End Sub

        Default Public Overloads ReadOnly Property Item(fieldName As String) As GridColumn
            Get
                Return ColumnByFieldName(fieldName)
            End Get
        End Property

        Public Function ColumnByFieldName(fieldName As String) As GridColumn
            If fieldName Is Nothing Then Return Nothing
            Return If(Me.FirstOrDefault(Function(c) c.FieldName = fieldName),
                      Me.FirstOrDefault(Function(c) String.Equals(c.FieldName, fieldName, StringComparison.OrdinalIgnoreCase)))
        End Function

        Public Function ColumnByName(name As String) As GridColumn
            Return Me.FirstOrDefault(Function(c) c.Name = name)
        End Function

        Public Sub AddRange(columns As GridColumn())
            For Each c In columns
                Add(c)
            Next
        End Sub

        Public Function AddField(fieldName As String) As GridColumn
            Dim c As New GridColumn() With {.FieldName = fieldName, .Caption = fieldName, .Name = "col" & fieldName}
            Add(c)
            Return c
        End Function

        Public Function AddVisible(fieldName As String) As GridColumn
            Dim c = AddField(fieldName)
            c.Visible = True
            Return c
        End Function

        Protected Overrides Sub InsertItem(index As Integer, item As GridColumn)
            item.View = _view
            MyBase.InsertItem(index, item)
            _view.OnColumnsChanged()
        End Sub

        Protected Overrides Sub RemoveItem(index As Integer)
            Me(index).View = Nothing
            MyBase.RemoveItem(index)
            _view.OnColumnsChanged()
        End Sub

        Protected Overrides Sub ClearItems()
            For Each c In Me
                c.View = Nothing
            Next
            MyBase.ClearItems()
            _view.OnColumnsChanged()
        End Sub

        Protected Overrides Sub SetItem(index As Integer, item As GridColumn)
            Me(index).View = Nothing
            item.View = _view
            MyBase.SetItem(index, item)
            _view.OnColumnsChanged()
        End Sub
    End Class
End Namespace
