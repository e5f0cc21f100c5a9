' Replaces DevExpress: DevExpress.XtraGrid.Views (Base, Grid, BandedGrid): row handles, focus, selection and cells over the bound list.
Imports System.ComponentModel
Imports DevExpress.XtraGrid.Columns
Imports DevExpress.XtraEditors.Repository

Namespace DevExpress.XtraGrid.Views.Base

    Public Class FocusedRowChangedEventArgs
        Inherits EventArgs
        Public Sub New(prevFocusedRowHandle As Integer, focusedRowHandle As Integer)
            Me.PrevFocusedRowHandle = prevFocusedRowHandle : Me.FocusedRowHandle = focusedRowHandle
        End Sub
        Public ReadOnly Property PrevFocusedRowHandle As Integer
        Public ReadOnly Property FocusedRowHandle As Integer
    End Class
    Public Delegate Sub FocusedRowChangedEventHandler(sender As Object, e As FocusedRowChangedEventArgs)

    Public Class CellValueChangedEventArgs
        Inherits EventArgs
        Public Sub New(rowHandle As Integer, column As GridColumn, value As Object)
            Me.RowHandle = rowHandle : Me.Column = column : Me.Value = value
        End Sub
        Public ReadOnly Property RowHandle As Integer
        Public ReadOnly Property Column As GridColumn
        Public ReadOnly Property Value As Object
    End Class
    Public Delegate Sub CellValueChangedEventHandler(sender As Object, e As CellValueChangedEventArgs)

    Public Enum ShowButtonModeEnum
        [Default] = 0
        ShowAlways
        ShowForFocusedRow
        ShowForFocusedCell
        ShowOnlyInEditor
    End Enum

    Public MustInherit Class BaseView
        Inherits Component
        Implements ISupportInitialize

        Private _grid As GridControl
        Protected UpdateCount As Integer

        Public Property Name As String = ""
        Public Property DetailHeight As Integer = 350
        Public Property Tag As Object

        Public Property GridControl As GridControl
            Get
                Return _grid
            End Get
            Set(value As GridControl)
                If value Is _grid Then Return
                _grid = value
                If value IsNot Nothing AndAlso value.MainView Is Me AndAlso Not value.IsInitializing Then
                    TryCast(Me, ColumnView)?.BindData()
                End If
            End Set
        End Property

        Public Event KeyDown As KeyEventHandler
        Public Event MouseDown As MouseEventHandler

        Friend Sub RaiseKeyDown(e As KeyEventArgs)
            RaiseEvent KeyDown(Me, e)
        End Sub
        Friend Sub RaiseMouseDown(e As MouseEventArgs)
            RaiseEvent MouseDown(Me, e)
        End Sub

        Public Overridable Sub PopulateColumns()
        End Sub
        Public Overridable Sub RefreshData()
        End Sub
        Public Overridable Sub ExportToXls(filePath As String)
        End Sub
        Public Overridable Sub ExportToPdf(filePath As String)
        End Sub

        Public Overridable Sub BeginUpdate()
            UpdateCount += 1
        End Sub
        Public Overridable Sub EndUpdate()
            If UpdateCount > 0 Then UpdateCount -= 1
        End Sub
        Public Sub BeginDataUpdate()
            BeginUpdate()
        End Sub
        Public Sub EndDataUpdate()
            EndUpdate()
        End Sub

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub
        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub

        ''' <summary>True while this view is the one its grid shows.</summary>
        Protected ReadOnly Property IsShown As Boolean
            Get
                Return _grid IsNot Nothing AndAlso _grid.MainView Is Me
            End Get
        End Property
    End Class

    Public Class ColumnView
        Inherits BaseView

        Private Const InvalidHandle As Integer = Integer.MinValue
        Private _list As IList
        Private _props As PropertyDescriptorCollection
        Private _bindingList As IBindingList
        Private _focused As Integer = InvalidHandle
        ' The row AddNewRow added: focused under NewItemRowHandle until another row is focused.
        Private _newRow As Object
        Private ReadOnly _selected As New SortedSet(Of Integer)
        Private ReadOnly _columns As GridColumnCollection
        Private _suppress As Integer
        Private _displayDirty As Boolean
        Private _activeFilterEnabled As Boolean = True

        Public Sub New()
            _columns = New GridColumnCollection(Me)
        End Sub

        Public Event FocusedRowChanged As FocusedRowChangedEventHandler
        Public Event CellValueChanged As CellValueChangedEventHandler
        Public Event ShowingEditor As CancelEventHandler

        Public ReadOnly Property Columns As GridColumnCollection
            Get
                Return _columns
            End Get
        End Property

        Friend Overridable ReadOnly Property MultiSelectEnabled As Boolean
            Get
                Return False
            End Get
        End Property

        Friend Overridable ReadOnly Property EditableView As Boolean
            Get
                Return True
            End Get
        End Property

        Friend Overridable ReadOnly Property AutoWidth As Boolean
            Get
                Return True
            End Get
        End Property

        Private ReadOnly Property Dgv As DataGridView
            Get
                Return If(IsShown, GridControl.Grid, Nothing)
            End Get
        End Property

#Region "Data"
        Friend Shared Function ResolveList(source As Object, member As String) As IList
            If source Is Nothing Then Return Nothing
            If TypeOf source Is DataTable AndAlso String.IsNullOrEmpty(member) Then
                Return New DataView(DirectCast(source, DataTable))
            End If
            Try
                Return TryCast(ListBindingHelper.GetList(source, member), IList)
            Catch
                Return Nothing
            End Try
        End Function

        Friend Sub BindData()
            If _bindingList IsNot Nothing Then RemoveHandler _bindingList.ListChanged, AddressOf OnListChanged
            _list = If(GridControl Is Nothing, Nothing, ResolveList(GridControl.DataSource, GridControl.DataMember))
            _props = Nothing
            If _list IsNot Nothing Then
                Try
                    _props = ListBindingHelper.GetListItemProperties(_list)
                Catch
                End Try
            End If
            _bindingList = TryCast(_list, IBindingList)
            If _bindingList IsNot Nothing Then AddHandler _bindingList.ListChanged, AddressOf OnListChanged
            If _list IsNot Nothing AndAlso _columns.Count = 0 Then PopulateCore()
            ApplyFilter(False)
            RebuildDisplay()
            Dim prev = _focused
            _selected.Clear()
            _focused = If(RowCount > 0, 0, InvalidHandle)
            If _focused >= 0 Then _selected.Add(_focused)
            SyncDisplay()
            If prev <> _focused OrElse _focused >= 0 Then RaiseEvent FocusedRowChanged(Me, New FocusedRowChangedEventArgs(prev, _focused))
        End Sub

        Private Sub OnListChanged(sender As Object, e As ListChangedEventArgs)
            If e.ListChangedType = ListChangedType.PropertyDescriptorChanged OrElse
               e.ListChangedType = ListChangedType.PropertyDescriptorAdded OrElse
               e.ListChangedType = ListChangedType.PropertyDescriptorDeleted Then
                _props = ListBindingHelper.GetListItemProperties(_list)
            End If
            Dim n = RowCount
            _selected.RemoveWhere(Function(h) h >= n)
            If _focused >= n Then
                Dim prev = _focused
                _focused = If(n > 0, n - 1, InvalidHandle)
                If _focused >= 0 AndAlso Not MultiSelectEnabled Then _selected.Add(_focused)
                RaiseEvent FocusedRowChanged(Me, New FocusedRowChangedEventArgs(prev, _focused))
            End If
        End Sub

        Public ReadOnly Property RowCount As Integer
            Get
                Return If(_list Is Nothing, 0, _list.Count)
            End Get
        End Property

        ''' <summary>
        ''' In DevExpress, RowCount also counts group rows while DataRowCount counts only data rows.
        ''' This view has no group rows, so both give the bound list's count.
        ''' </summary>
        Public ReadOnly Property DataRowCount As Integer
            Get
                Return RowCount
            End Get
        End Property

        Public ReadOnly Property DataSource As Object
            Get
                Return _list
            End Get
        End Property

        Public Function IsValidRowHandle(rowHandle As Integer) As Boolean
            Return rowHandle >= 0 AndAlso rowHandle < RowCount
        End Function

        Public Function GetRow(rowHandle As Integer) As Object
            If rowHandle = DevExpress.XtraGrid.GridControl.NewItemRowHandle Then Return _newRow
            Return If(IsValidRowHandle(rowHandle), _list(rowHandle), Nothing)
        End Function

        Public Function GetDataRow(rowHandle As Integer) As DataRow
            Return TryCast(GetRow(rowHandle), DataRowView)?.Row
        End Function

        Public Function GetFocusedDataRow() As DataRow
            Return GetDataRow(_focused)
        End Function

        Public Function GetFocusedRow() As Object
            Return GetRow(_focused)
        End Function

        Private Function FindProperty(fieldName As String) As PropertyDescriptor
            If _props Is Nothing OrElse fieldName Is Nothing Then Return Nothing
            Return If(_props.Find(fieldName, False), _props.Find(fieldName, True))
        End Function

        Friend Function FieldType(fieldName As String) As Type
            Return FindProperty(fieldName)?.PropertyType
        End Function

        Public Function GetRowCellValue(rowHandle As Integer, fieldName As String) As Object
            Dim item = GetRow(rowHandle)
            Dim pd = FindProperty(fieldName)
            If item Is Nothing OrElse pd Is Nothing Then Return Nothing
            Return pd.GetValue(item)
        End Function

        Public Function GetRowCellValue(rowHandle As Integer, column As GridColumn) As Object
            Return If(column Is Nothing, Nothing, GetRowCellValue(rowHandle, column.FieldName))
        End Function

        Public Function GetFocusedRowCellValue(fieldName As String) As Object
            Return GetRowCellValue(_focused, fieldName)
        End Function

        Public Sub SetRowCellValue(rowHandle As Integer, fieldName As String, value As Object)
            Dim item = GetRow(rowHandle)
            Dim pd = FindProperty(fieldName)
            If item Is Nothing OrElse pd Is Nothing Then Return
            pd.SetValue(item, If(value, DBNull.Value))
            If _bindingList Is Nothing Then Dgv?.InvalidateRow(rowHandle)
            RaiseEvent CellValueChanged(Me, New CellValueChangedEventArgs(rowHandle, _columns(fieldName), value))
        End Sub

        Public Sub SetRowCellValue(rowHandle As Integer, column As GridColumn, value As Object)
            If column IsNot Nothing Then SetRowCellValue(rowHandle, column.FieldName, value)
        End Sub

        Public Function GetRowCellDisplayText(rowHandle As Integer, fieldName As String) As String
            Return DisplayText(GetRowCellValue(rowHandle, fieldName), _columns(fieldName), FieldType(fieldName))
        End Function

        Public Function GetRowCellDisplayText(rowHandle As Integer, column As GridColumn) As String
            If column Is Nothing Then Return ""
            Return GetRowCellDisplayText(rowHandle, column.FieldName)
        End Function

        Friend Shared Function IsCheckColumn(column As GridColumn, type As Type) As Boolean
            If column IsNot Nothing AndAlso TypeOf column.ColumnEdit Is RepositoryItemCheckEdit Then Return True
            Return column?.ColumnEdit Is Nothing AndAlso type Is GetType(Boolean)
        End Function

        Friend Shared Function IsTrue(value As Object) As Boolean
            If value Is Nothing OrElse TypeOf value Is DBNull Then Return False
            Try
                Return CBool(value)
            Catch
                Return False
            End Try
        End Function

        Friend Shared Function DisplayText(value As Object, column As GridColumn, type As Type) As String
            If IsCheckColumn(column, type) Then Return If(IsTrue(value), "Checked", "Unchecked")
            If value Is Nothing OrElse TypeOf value Is DBNull Then Return ""
            If TypeOf value Is Date Then Return CDate(value).ToString("d")
            Return Convert.ToString(value)
        End Function

        Private Shared Function ValuesEqual(a As Object, b As Object) As Boolean
            Dim aNull = a Is Nothing OrElse TypeOf a Is DBNull, bNull = b Is Nothing OrElse TypeOf b Is DBNull
            If aNull OrElse bNull Then Return aNull = bNull
            If a.Equals(b) Then Return True
            If IsNumeric(a) AndAlso IsNumeric(b) AndAlso Not TypeOf a Is String AndAlso Not TypeOf b Is String Then
                Return CDec(a) = CDec(b)
            End If
            Return String.Equals(Convert.ToString(a), Convert.ToString(b))
        End Function

        Public Function LocateByValue(startRowHandle As Integer, column As GridColumn, value As Object) As Integer
            If column Is Nothing Then Return InvalidHandle
            For i = Math.Max(0, startRowHandle) To RowCount - 1
                If ValuesEqual(GetRowCellValue(i, column.FieldName), value) Then Return i
            Next
            Return InvalidHandle
        End Function

        Public Function LocateByValue(fieldName As String, value As Object) As Integer
            For i = 0 To RowCount - 1
                If ValuesEqual(GetRowCellValue(i, fieldName), value) Then Return i
            Next
            Return InvalidHandle
        End Function

        Public Sub AddNewRow()
            Dim bl = TryCast(_list, IBindingList)
            Dim item As Object = Nothing
            If bl IsNot Nothing AndAlso bl.AllowNew Then
                item = bl.AddNew()
                ' The new item is committed to the list at once through EndEdit and EndNew, so it
                ' stays even if left blank. DevExpress keeps a new row pending until it is updated
                ' or cancelled.
                TryCast(item, IEditableObject)?.EndEdit()
                TryCast(_list, ICancelAddNew)?.EndNew(_list.Count - 1)
            ElseIf _list IsNot Nothing AndAlso Not _list.IsFixedSize AndAlso Not _list.IsReadOnly AndAlso _props IsNot Nothing Then
                Dim t = ListBindingHelper.GetListItemType(_list)
                If t Is Nothing OrElse t.GetConstructor(Type.EmptyTypes) Is Nothing Then Return
                item = Activator.CreateInstance(t)
                _list.Add(item)
                RebuildDisplay()
            End If
            If item Is Nothing Then Return
            Dim prev = _focused
            _newRow = item : _focused = DevExpress.XtraGrid.GridControl.NewItemRowHandle
            _selected.Clear()
            SyncDisplay()
            RaiseEvent FocusedRowChanged(Me, New FocusedRowChangedEventArgs(prev, _focused))
        End Sub

        Public Sub DeleteSelectedRows()
            Dim rows = GetSelectedRows()
            If rows.Length = 0 OrElse _list Is Nothing Then Return
            Dim prev = _focused
            For Each h In rows.OrderByDescending(Function(x) x)
                If Not IsValidRowHandle(h) Then Continue For
                Dim drv = TryCast(_list(h), DataRowView)
                If drv IsNot Nothing Then
                    drv.Delete()
                ElseIf Not _list.IsFixedSize AndAlso Not _list.IsReadOnly Then
                    _list.RemoveAt(h)
                End If
            Next
            If _bindingList Is Nothing Then RebuildDisplay()
            _selected.Clear()
            Dim n = RowCount
            _focused = If(n = 0, InvalidHandle, Math.Min(Math.Max(prev, 0), n - 1))
            If _focused >= 0 Then _selected.Add(_focused)
            SyncDisplay()
            RaiseEvent FocusedRowChanged(Me, New FocusedRowChangedEventArgs(prev, _focused))
        End Sub

        Public Overrides Sub RefreshData()
            If _list Is Nothing Then Return
            If _bindingList Is Nothing Then RebuildDisplay() Else Dgv?.Invalidate()
            OnListChanged(_list, New ListChangedEventArgs(ListChangedType.Reset, -1))
            SyncDisplay()
        End Sub
#End Region

#Region "Columns"
        Public Overrides Sub PopulateColumns()
            If _list Is Nothing AndAlso GridControl IsNot Nothing Then
                Dim l = ResolveList(GridControl.DataSource, GridControl.DataMember)
                If l IsNot Nothing Then _props = ListBindingHelper.GetListItemProperties(l)
            End If
            _suppress += 1
            Try
                _columns.Clear()
                PopulateCore()
            Finally
                _suppress -= 1
            End Try
            RebuildDisplay()
            SyncDisplay()
        End Sub

        Private Sub PopulateCore()
            If _props Is Nothing Then Return
            _suppress += 1
            Try
                Dim i = 0
                For Each pd As PropertyDescriptor In _props
                    If GetType(IList).IsAssignableFrom(pd.PropertyType) Then Continue For
                    Dim c As New GridColumn() With {.FieldName = pd.Name, .Caption = pd.DisplayName, .Name = "col" & pd.Name}
                    _columns.Add(c)
                    c.VisibleIndex = i : c.Visible = True
                    i += 1
                Next
            Finally
                _suppress -= 1
            End Try
        End Sub

        Friend Sub OnColumnsChanged()
            If _suppress = 0 Then RebuildDisplay() : SyncDisplay()
        End Sub

        Friend Sub OnColumnChanged(column As GridColumn)
            Dim d = Dgv
            If d Is Nothing OrElse _suppress > 0 Then Return
            For Each dc As DataGridViewColumn In d.Columns
                If dc.Tag Is column Then column.ApplyTo(dc, Me) : Return
            Next
        End Sub

        Public Property FocusedColumn As GridColumn
            Get
                Dim d = Dgv
                If d Is Nothing OrElse d.CurrentCell Is Nothing Then Return Nothing
                Return TryCast(d.Columns(d.CurrentCell.ColumnIndex).Tag, GridColumn)
            End Get
            Set(value As GridColumn)
                Dim d = Dgv
                If d Is Nothing OrElse value Is Nothing OrElse Not IsValidRowHandle(_focused) Then Return
                For Each dc As DataGridViewColumn In d.Columns
                    If dc.Tag Is value AndAlso dc.Visible AndAlso _focused < d.Rows.Count Then
                        _suppress += 1
                        Try
                            d.CurrentCell = d.Rows(_focused).Cells(dc.Index)
                        Catch
                        Finally
                            _suppress -= 1
                        End Try
                    End If
                Next
            End Set
        End Property

        Public Property ActiveFilterEnabled As Boolean
            Get
                Return _activeFilterEnabled
            End Get
            Set(value As Boolean)
                _activeFilterEnabled = value
                ApplyFilter(True)
            End Set
        End Property

        ''' <summary>
        ''' Column filters take effect only when the bound list is a DataView or a BindingSource
        ''' that supports filtering; any other list is shown unfiltered, unlike DevExpress, which
        ''' filters any data source itself. Each filter compares the field's text to the value's
        ''' text, so a value 5 keeps only rows whose field converts to "5". An expression the list
        ''' rejects is dropped silently.
        ''' </summary>
        Friend Sub ApplyFilter(resync As Boolean)
            Dim parts As New List(Of String)
            For Each c As GridColumn In _columns
                If c.FilterInfo IsNot Nothing AndAlso c.FilterInfo.Value IsNot Nothing AndAlso Not TypeOf c.FilterInfo.Value Is DBNull AndAlso Not String.IsNullOrEmpty(c.FieldName) Then
                    parts.Add("Convert([" & c.FieldName.Replace("]", "\]") & "], 'System.String') = '" & Convert.ToString(c.FilterInfo.Value).Replace("'", "''") & "'")
                End If
            Next
            Dim expr = If(_activeFilterEnabled, String.Join(" AND ", parts), "")
            Try
                If TypeOf _list Is DataView Then
                    DirectCast(_list, DataView).RowFilter = expr
                ElseIf TypeOf _list Is BindingSource AndAlso DirectCast(_list, BindingSource).SupportsFiltering Then
                    DirectCast(_list, BindingSource).Filter = expr
                End If
            Catch
            End Try
            If resync Then OnListChanged(_list, New ListChangedEventArgs(ListChangedType.Reset, -1)) : SyncDisplay()
        End Sub
#End Region

#Region "Focus and selection"
        Public Property FocusedRowHandle As Integer
            Get
                Return _focused
            End Get
            Set(value As Integer)
                If value < 0 Then
                    value = InvalidHandle
                ElseIf value >= RowCount Then
                    value = If(RowCount > 0, RowCount - 1, InvalidHandle)
                End If
                Dim prev = _focused
                _focused = value : _newRow = Nothing
                _selected.Clear()
                If value >= 0 Then _selected.Add(value)
                SyncDisplay()
                If prev <> value Then RaiseEvent FocusedRowChanged(Me, New FocusedRowChangedEventArgs(prev, value))
            End Set
        End Property

        Public Sub MoveFirst()
            If RowCount > 0 Then FocusedRowHandle = 0
        End Sub

        Public Sub MoveLast()
            If RowCount > 0 Then FocusedRowHandle = RowCount - 1
        End Sub

        Public Function GetSelectedRows() As Integer()
            If MultiSelectEnabled Then Return _selected.Where(Function(h) h < RowCount).ToArray()
            Return If(IsValidRowHandle(_focused), {_focused}, New Integer() {})
        End Function

        Public ReadOnly Property SelectedRowsCount As Integer
            Get
                Return GetSelectedRows().Length
            End Get
        End Property

        Public Function IsRowSelected(rowHandle As Integer) As Boolean
            Return GetSelectedRows().Contains(rowHandle)
        End Function

        Public Sub SelectRow(rowHandle As Integer)
            If Not IsValidRowHandle(rowHandle) Then Return
            If MultiSelectEnabled Then _selected.Add(rowHandle) : SyncDisplay() Else FocusedRowHandle = rowHandle
        End Sub

        Public Sub UnselectRow(rowHandle As Integer)
            If _selected.Remove(rowHandle) Then SyncDisplay()
        End Sub

        Public Sub SelectAll()
            If Not MultiSelectEnabled Then Return
            For i = 0 To RowCount - 1
                _selected.Add(i)
            Next
            SyncDisplay()
        End Sub

        Public Sub ClearSelection()
            _selected.Clear()
            SyncDisplay()
        End Sub
#End Region

#Region "Display"
        Public Overrides Sub EndUpdate()
            MyBase.EndUpdate()
            If UpdateCount = 0 AndAlso _displayDirty Then RebuildDisplay() : SyncDisplay()
        End Sub

        ''' <summary>Recreates the DataGridView columns from Columns and binds it to the list.</summary>
        Friend Sub RebuildDisplay()
            Dim d = Dgv
            If d Is Nothing Then Return
            If UpdateCount > 0 Then _displayDirty = True : Return
            _displayDirty = False
            _suppress += 1
            Try
                d.DataSource = Nothing
                d.Columns.Clear()
                ApplyViewOptions(d)
                For Each c In _columns.OrderBy(Function(x) If(x.Visible, x.VisibleIndex, Integer.MaxValue))
                    Dim dc As DataGridViewColumn = If(IsCheckColumn(c, FieldType(c.FieldName)), New DataGridViewCheckBoxColumn() With {.CellTemplate = New CheckCell()}, New DataGridViewTextBoxColumn())
                    dc.DataPropertyName = c.FieldName
                    c.ApplyTo(dc, Me)
                    d.Columns.Add(dc)
                Next
                If _list IsNot Nothing AndAlso d.Columns.Count > 0 Then d.DataSource = _list
                FitColumns()
            Catch
            Finally
                _suppress -= 1
            End Try
        End Sub

        Friend Overridable Sub ApplyViewOptions(d As DataGridView)
        End Sub

        Friend Sub ApplyOptions()
            Dim d = Dgv
            If d Is Nothing Then Return
            ApplyViewOptions(d)
            For Each dc As DataGridViewColumn In d.Columns
                TryCast(dc.Tag, GridColumn)?.ApplyTo(dc, Me)
            Next
            FitColumns()
            SyncDisplay()
        End Sub

        ''' <summary>With ColumnAutoWidth the visible columns share the grid's width in proportion to their Width.</summary>
        Friend Sub FitColumns()
            Dim d = Dgv
            If d Is Nothing OrElse Not AutoWidth Then Return
            Dim cols = d.Columns.Cast(Of DataGridViewColumn).Where(Function(c) c.Visible AndAlso TypeOf c.Tag Is GridColumn).ToList()
            If cols.Count = 0 Then Return
            Dim avail = d.ClientSize.Width - If(d.RowHeadersVisible, d.RowHeadersWidth, 0) - 2
            If d.Rows.Count > 0 AndAlso d.Rows.Count * d.RowTemplate.Height + d.ColumnHeadersHeight > d.ClientSize.Height Then avail -= SystemInformation.VerticalScrollBarWidth
            Dim total = cols.Sum(Function(c) Math.Max(1, DirectCast(c.Tag, GridColumn).Width))
            If avail < cols.Count * 20 Then Return
            For Each c In cols
                c.Width = Math.Max(20, CInt(Math.Floor(avail * Math.Max(1, DirectCast(c.Tag, GridColumn).Width) / total)))
            Next
        End Sub

        ''' <summary>A click on a check cell toggles the bound value, as the grid's check editor does.</summary>
        Friend Sub OnDisplayCellClick(rowIndex As Integer, columnIndex As Integer)
            Dim d = Dgv
            If d Is Nothing OrElse rowIndex < 0 OrElse columnIndex < 0 OrElse Not TypeOf d.Columns(columnIndex) Is DataGridViewCheckBoxColumn Then Return
            Dim c = TryCast(d.Columns(columnIndex).Tag, GridColumn)
            If c Is Nothing OrElse Not EditableView OrElse Not c.OptionsColumn.AllowEdit OrElse c.OptionsColumn.ReadOnly Then Return
            Dim a As New CancelEventArgs()
            RaiseEvent ShowingEditor(Me, a)
            If a.Cancel Then Return
            Dim b = Not IsTrue(GetRowCellValue(rowIndex, c.FieldName))
            Dim t = FieldType(c.FieldName)
            Dim v As Object = b
            If t Is GetType(String) Then
                v = If(b, "True", "False")
            ElseIf t IsNot Nothing AndAlso t IsNot GetType(Boolean) AndAlso t IsNot GetType(Object) Then
                Try
                    v = Convert.ChangeType(If(b, -1, 0), t)
                Catch
                    v = Convert.ChangeType(If(b, 1, 0), t)
                End Try
            End If
            SetRowCellValue(rowIndex, c.FieldName, v)
            d.InvalidateCell(columnIndex, rowIndex)
        End Sub

        ''' <summary>Shows this view's focused row and selection in the DataGridView.</summary>
        Friend Sub SyncDisplay()
            Dim d = Dgv
            If d Is Nothing OrElse _suppress > 0 Then Return
            _suppress += 1
            Try
                If IsValidRowHandle(_focused) AndAlso _focused < d.Rows.Count Then
                    Dim cur = d.CurrentCell
                    Dim colIndex = If(cur IsNot Nothing AndAlso d.Columns(cur.ColumnIndex).Visible, cur.ColumnIndex, -1)
                    If colIndex < 0 Then
                        For Each dc As DataGridViewColumn In d.Columns
                            If dc.Visible Then colIndex = dc.Index : Exit For
                        Next
                    End If
                    If colIndex >= 0 AndAlso (cur Is Nothing OrElse cur.RowIndex <> _focused) Then d.CurrentCell = d.Rows(_focused).Cells(colIndex)
                End If
                d.ClearSelection()
                For Each h In GetSelectedRows()
                    If h < d.Rows.Count Then d.Rows(h).Selected = True
                Next
            Catch
            Finally
                _suppress -= 1
            End Try
        End Sub

        Friend Sub OnDisplayFocusChanged()
            Dim d = Dgv
            If d Is Nothing OrElse _suppress > 0 OrElse d.CurrentCell Is Nothing Then Return
            Dim h = d.CurrentCell.RowIndex
            If h = _focused OrElse Not IsValidRowHandle(h) Then Return
            Dim prev = _focused
            _focused = h
            If Not MultiSelectEnabled Then _selected.Clear() : _selected.Add(h)
            RaiseEvent FocusedRowChanged(Me, New FocusedRowChangedEventArgs(prev, h))
        End Sub

        Friend Sub OnDisplaySelectionChanged()
            Dim d = Dgv
            If d Is Nothing OrElse _suppress > 0 OrElse Not MultiSelectEnabled Then Return
            _selected.Clear()
            For Each r As DataGridViewRow In d.SelectedRows
                If r.Index >= 0 Then _selected.Add(r.Index)
            Next
        End Sub

        Friend Overridable Sub OnDisplayCellFormatting(e As DataGridViewCellFormattingEventArgs)
            If e.ColumnIndex < 0 OrElse e.RowIndex < 0 Then Return
            Dim d = Dgv
            If d Is Nothing Then Return
            Dim dc = d.Columns(e.ColumnIndex)
            If TypeOf e.Value Is Date AndAlso Not TypeOf dc Is DataGridViewCheckBoxColumn Then
                e.Value = CDate(e.Value).ToString("d") : e.FormattingApplied = True
            End If
        End Sub

        Friend Sub OnDisplayBeginEdit(e As DataGridViewCellCancelEventArgs)
            If _suppress > 0 Then Return
            Dim a As New CancelEventArgs()
            RaiseEvent ShowingEditor(Me, a)
            e.Cancel = a.Cancel
        End Sub

        Friend Sub OnDisplayValueChanged(e As DataGridViewCellEventArgs)
            Dim d = Dgv
            If d Is Nothing OrElse _suppress > 0 OrElse e.RowIndex < 0 OrElse e.ColumnIndex < 0 Then Return
            Dim c = TryCast(d.Columns(e.ColumnIndex).Tag, GridColumn)
            If c Is Nothing Then Return
            RaiseEvent CellValueChanged(Me, New CellValueChangedEventArgs(e.RowIndex, c, GetRowCellValue(e.RowIndex, c.FieldName)))
        End Sub
#End Region

#Region "Export"
        Private Function ExportColumns() As List(Of GridColumn)
            Return _columns.Where(Function(c) c.Visible).OrderBy(Function(c) c.VisibleIndex).ToList()
        End Function

        ''' <summary>Writes the visible columns and rows as an Excel XML Spreadsheet.</summary>
        Public Overrides Sub ExportToXls(filePath As String)
            Dim cols = ExportColumns()
            Const ns As String = "urn:schemas-microsoft-com:office:spreadsheet"
            Using w = Xml.XmlWriter.Create(filePath, New Xml.XmlWriterSettings With {.Indent = True})
                w.WriteStartDocument()
                w.WriteProcessingInstruction("mso-application", "progid=""Excel.Sheet""")
                w.WriteStartElement("Workbook", ns)
                w.WriteAttributeString("xmlns", "ss", Nothing, ns)
                w.WriteStartElement("Worksheet", ns)
                w.WriteAttributeString("Name", ns, If(String.IsNullOrEmpty(Name), "Sheet1", Name))
                w.WriteStartElement("Table", ns)
                w.WriteStartElement("Row", ns)
                For Each c In cols
                    WriteCell(w, ns, "String", c.GetCaption())
                Next
                w.WriteEndElement()
                For r = 0 To RowCount - 1
                    w.WriteStartElement("Row", ns)
                    For Each c In cols
                        Dim v = GetRowCellValue(r, c.FieldName)
                        If IsCheckColumn(c, FieldType(c.FieldName)) Then
                            WriteCell(w, ns, "Boolean", If(IsTrue(v), "1", "0"))
                        ElseIf v IsNot Nothing AndAlso Not TypeOf v Is String AndAlso Not TypeOf v Is Boolean AndAlso IsNumeric(v) Then
                            WriteCell(w, ns, "Number", Convert.ToString(v, Globalization.CultureInfo.InvariantCulture))
                        Else
                            WriteCell(w, ns, "String", DisplayText(v, c, FieldType(c.FieldName)))
                        End If
                    Next
                    w.WriteEndElement()
                Next
                w.WriteEndElement() : w.WriteEndElement() : w.WriteEndElement()
                w.WriteEndDocument()
            End Using
        End Sub

        Private Shared Sub WriteCell(w As Xml.XmlWriter, ns As String, type As String, text As String)
            w.WriteStartElement("Cell", ns)
            w.WriteStartElement("Data", ns)
            w.WriteAttributeString("Type", ns, type)
            w.WriteString(text)
            w.WriteEndElement() : w.WriteEndElement()
        End Sub

        ''' <summary>Writes the visible columns and rows as a plain PDF table (Courier, landscape pages).</summary>
        Public Overrides Sub ExportToPdf(filePath As String)
            Dim cols = ExportColumns()
            Dim table As New List(Of String())
            table.Add(cols.Select(Function(c) c.GetCaption()).ToArray())
            For r = 0 To RowCount - 1
                Dim rr = r
                table.Add(cols.Select(Function(c) GetRowCellDisplayText(rr, c)).ToArray())
            Next
            Dim widths = Enumerable.Range(0, cols.Count).Select(Function(i) Math.Min(40, table.Max(Function(t) t(i).Length))).ToArray()
            Dim lines = table.Select(Function(t) String.Join(" | ", t.Select(Function(s, i) If(s.Length > widths(i), s.Substring(0, widths(i)), s.PadRight(widths(i)))))).ToList()
            lines.Insert(1, New String("-"c, If(lines.Count > 0, lines(0).Length, 0)))
            PdfText.Write(filePath, lines)
        End Sub
#End Region
    End Class

    ''' <summary>A check box cell over any field: True and non-zero numbers show checked.</summary>
    Friend Class CheckCell
        Inherits DataGridViewCheckBoxCell
        Protected Overrides Function GetFormattedValue(value As Object, rowIndex As Integer, ByRef cellStyle As DataGridViewCellStyle, valueTypeConverter As TypeConverter, formattedValueTypeConverter As TypeConverter, context As DataGridViewDataErrorContexts) As Object
            Return ColumnView.IsTrue(value)
        End Function
        Protected Overrides Function GetValue(rowIndex As Integer) As Object
            Return ColumnView.IsTrue(MyBase.GetValue(rowIndex))
        End Function
    End Class

    Friend Module PdfText
        Public Sub Write(filePath As String, lines As List(Of String))
            Const perPage As Integer = 58
            Dim pages = Math.Max(1, CInt(Math.Ceiling(lines.Count / perPage)))
            Dim longest = If(lines.Count = 0, 1, lines.Max(Function(l) l.Length))
            Dim size = Math.Max(4.0, Math.Min(9.0, 760.0 / (Math.Max(1, longest) * 0.6)))
            Dim objs As New List(Of String) From {"<< /Type /Catalog /Pages 2 0 R >>", Nothing, "<< /Type /Font /Subtype /Type1 /BaseFont /Courier >>"}
            Dim kids As New List(Of String)
            For p = 0 To pages - 1
                Dim sb As New Text.StringBuilder()
                sb.Append("BT /F1 ").Append(size.ToString("0.##", Globalization.CultureInfo.InvariantCulture)).Append(" Tf 16 575 Td ")
                sb.Append((size * 1.1).ToString("0.##", Globalization.CultureInfo.InvariantCulture)).Append(" TL" & vbLf)
                For Each l In lines.Skip(p * perPage).Take(perPage)
                    Dim esc = New String(l.Select(Function(ch) If(AscW(ch) < 32 OrElse AscW(ch) > 126, "?"c, ch)).ToArray()).Replace("\", "\\").Replace("(", "\(").Replace(")", "\)")
                    sb.Append("(").Append(esc).Append(") Tj T*" & vbLf)
                Next
                sb.Append("ET")
                Dim content = sb.ToString()
                objs.Add("<< /Length " & content.Length & " >>" & vbLf & "stream" & vbLf & content & vbLf & "endstream")
                objs.Add("<< /Type /Page /Parent 2 0 R /MediaBox [0 0 792 612] /Resources << /Font << /F1 3 0 R >> >> /Contents " & objs.Count & " 0 R >>")
                kids.Add(objs.Count & " 0 R")
            Next
            objs(1) = "<< /Type /Pages /Kids [" & String.Join(" ", kids) & "] /Count " & pages & " >>"
            Dim output As New Text.StringBuilder("%PDF-1.4" & vbLf)
            Dim offsets As New List(Of Integer)
            For i = 0 To objs.Count - 1
                offsets.Add(output.Length)
                output.Append(i + 1).Append(" 0 obj" & vbLf).Append(objs(i)).Append(vbLf & "endobj" & vbLf)
            Next
            Dim xref = output.Length
            output.Append("xref" & vbLf & "0 " & (objs.Count + 1) & vbLf & "0000000000 65535 f " & vbLf)
            For Each o In offsets
                output.Append(o.ToString("0000000000")).Append(" 00000 n " & vbLf)
            Next
            output.Append("trailer" & vbLf & "<< /Size " & (objs.Count + 1) & " /Root 1 0 R >>" & vbLf & "startxref" & vbLf & xref & vbLf & "%%EOF" & vbLf)
            IO.File.WriteAllText(filePath, output.ToString(), Text.Encoding.ASCII)
        End Sub
    End Module
End Namespace

Namespace DevExpress.XtraGrid.Views.Grid

    Public Enum GridMultiSelectMode
        RowSelect = 0
        CellSelect
        CheckBoxRowSelect
    End Enum

    Public Class RowStyleEventArgs
        Inherits EventArgs
        Public Sub New(rowHandle As Integer, appearance As Utils.AppearanceObject)
            Me.RowHandle = rowHandle : Me.Appearance = appearance
        End Sub
        Public ReadOnly Property RowHandle As Integer
        Public ReadOnly Property Appearance As Utils.AppearanceObject
        Public Property HighPriority As Boolean
    End Class
    Public Delegate Sub RowStyleEventHandler(sender As Object, e As RowStyleEventArgs)

    ''' <summary>Options whose changes the owning view shows at once.</summary>
    Public MustInherit Class GridOptionsBase
        Friend Owner As GridView
        Protected Sub Changed()
            Owner?.ApplyOptions()
        End Sub
    End Class

    Public Class GridOptionsBehavior
        Inherits GridOptionsBase
        Private _editable As Boolean = True, _readOnly As Boolean
        Public Property Editable As Boolean
            Get
                Return _editable
            End Get
            Set(value As Boolean)
                _editable = value : Changed()
            End Set
        End Property
        Public Property [ReadOnly] As Boolean
            Get
                Return _readOnly
            End Get
            Set(value As Boolean)
                _readOnly = value : Changed()
            End Set
        End Property
        ''' <summary>
        ''' AllowAddRows, AllowDeleteRows and EditorShowMode are only stored and change nothing
        ''' here. DevExpress uses them to govern adding rows, deleting rows and when a cell editor
        ''' opens.
        ''' </summary>
        Public Property AllowAddRows As Utils.DefaultBoolean = Utils.DefaultBoolean.Default
        Public Property AllowDeleteRows As Utils.DefaultBoolean = Utils.DefaultBoolean.Default
        Public Property EditorShowMode As Utils.EditorShowMode
        ''' <summary>
        ''' This is only stored. BindData fills Columns from the list's properties whenever Columns
        ''' is empty, even when this is False; DevExpress then creates no columns.
        ''' </summary>
        Public Property AutoPopulateColumns As Boolean = True
    End Class

    Public Class GridOptionsView
        Inherits GridOptionsBase
        Private _autoWidth As Boolean = True, _indicator As Boolean = True, _headers As Boolean = True
        ''' <summary>
        ''' These four are only stored, so no group panel, auto-filter row, footer or editor buttons
        ''' ever show. In DevExpress, ShowGroupPanel's default of True puts a group panel above the
        ''' grid.
        ''' </summary>
        Public Property ShowGroupPanel As Boolean = True
        Public Property ShowAutoFilterRow As Boolean
        Public Property ShowButtonMode As Base.ShowButtonModeEnum
        Public Property ShowFooter As Boolean
        Public Property ColumnAutoWidth As Boolean
            Get
                Return _autoWidth
            End Get
            Set(value As Boolean)
                _autoWidth = value : Changed()
            End Set
        End Property
        Public Property ShowIndicator As Boolean
            Get
                Return _indicator
            End Get
            Set(value As Boolean)
                _indicator = value : Changed()
            End Set
        End Property
        Public Property ShowColumnHeaders As Boolean
            Get
                Return _headers
            End Get
            Set(value As Boolean)
                _headers = value : Changed()
            End Set
        End Property
    End Class

    Public Class GridOptionsSelection
        Inherits GridOptionsBase
        Private _multi As Boolean
        Public Property MultiSelect As Boolean
            Get
                Return _multi
            End Get
            Set(value As Boolean)
                _multi = value : Changed()
            End Set
        End Property
        ''' <summary>
        ''' Only MultiSelect is acted on. The grid stays in full-row selection, so CellSelect and
        ''' CheckBoxRowSelect still select whole rows with no check-box column, and InvertSelection
        ''' and the focused-appearance flags change nothing, unlike DevExpress.
        ''' </summary>
        Public Property MultiSelectMode As GridMultiSelectMode
        Public Property InvertSelection As Boolean
        Public Property EnableAppearanceFocusedCell As Boolean = True
        Public Property EnableAppearanceFocusedRow As Boolean = True
    End Class

    Public Class GridOptionsCustomization
        Inherits GridOptionsBase
        Private _sort As Boolean = True
        ''' <summary>
        ''' AllowGroup, AllowFilter, AllowColumnMoving and AllowColumnResizing are only stored; only
        ''' AllowSort reaches the display, through each column's sort mode. In DevExpress they
        ''' enable grouping, filter menus, column dragging and resizing.
        ''' </summary>
        Public Property AllowGroup As Boolean = True
        Public Property AllowFilter As Boolean = True
        Public Property AllowColumnMoving As Boolean = True
        Public Property AllowColumnResizing As Boolean = True
        Public Property AllowSort As Boolean
            Get
                Return _sort
            End Get
            Set(value As Boolean)
                _sort = value : Changed()
            End Set
        End Property
    End Class

    Public Class GridOptionsMenu
        Public Property EnableColumnMenu As Boolean = True
        Public Property EnableFooterMenu As Boolean = True
        Public Property EnableGroupPanelMenu As Boolean = True
    End Class

    Public Class GridOptionsEditForm
        Public Property PopupEditFormWidth As Integer = 500
    End Class

    Public Class GridOptionsFilter
        Public Property AllowFilterEditor As Boolean = True
    End Class

    Public Class GridView
        Inherits Base.ColumnView

        Private ReadOnly _behavior As New GridOptionsBehavior() With {.Owner = Me}
        Private ReadOnly _view As New GridOptionsView() With {.Owner = Me}
        Private ReadOnly _selection As New GridOptionsSelection() With {.Owner = Me}
        Private ReadOnly _custom As New GridOptionsCustomization() With {.Owner = Me}

        Public Sub New()
        End Sub
        Public Sub New(ownerGrid As GridControl)
            GridControl = ownerGrid
        End Sub

        Public ReadOnly Property OptionsBehavior As GridOptionsBehavior
            Get
                Return _behavior
            End Get
        End Property
        Public ReadOnly Property OptionsView As GridOptionsView
            Get
                Return _view
            End Get
        End Property
        Public ReadOnly Property OptionsSelection As GridOptionsSelection
            Get
                Return _selection
            End Get
        End Property
        Public ReadOnly Property OptionsCustomization As GridOptionsCustomization
            Get
                Return _custom
            End Get
        End Property
        Public ReadOnly Property OptionsMenu As New GridOptionsMenu()
        Public ReadOnly Property OptionsEditForm As New GridOptionsEditForm()
        Public ReadOnly Property OptionsFilter As New GridOptionsFilter()

        Public Event RowStyle As RowStyleEventHandler

        Friend Overrides ReadOnly Property MultiSelectEnabled As Boolean
            Get
                Return _selection.MultiSelect
            End Get
        End Property

        Friend Overrides ReadOnly Property EditableView As Boolean
            Get
                Return _behavior.Editable AndAlso Not _behavior.ReadOnly
            End Get
        End Property

        Friend Overrides ReadOnly Property AutoWidth As Boolean
            Get
                Return _view.ColumnAutoWidth
            End Get
        End Property

        Public Sub BestFitColumns()
            If IsShown Then GridControl.Grid.AutoResizeColumns(DataGridViewAutoSizeColumnsMode.AllCells)
        End Sub

        Friend Overrides Sub ApplyViewOptions(d As DataGridView)
            d.ReadOnly = Not EditableView
            d.MultiSelect = _selection.MultiSelect
            d.RowHeadersVisible = _view.ShowIndicator
            d.ColumnHeadersVisible = _view.ShowColumnHeaders
        End Sub

        ''' <summary>
        ''' Only the back and fore colours of the RowStyle appearance are used, and other appearance
        ''' settings made in a handler are ignored. DevExpress paints the row with the whole
        ''' appearance.
        ''' </summary>
        Friend Overrides Sub OnDisplayCellFormatting(e As DataGridViewCellFormattingEventArgs)
            MyBase.OnDisplayCellFormatting(e)
            If RowStyleEvent Is Nothing OrElse e.RowIndex < 0 Then Return
            Dim a As New RowStyleEventArgs(e.RowIndex, New Utils.AppearanceObject())
            RaiseEvent RowStyle(Me, a)
            If a.Appearance.BackColor <> Color.Empty Then
                e.CellStyle.BackColor = a.Appearance.BackColor
                If a.HighPriority Then e.CellStyle.SelectionBackColor = a.Appearance.BackColor
            End If
            If a.Appearance.ForeColor <> Color.Empty Then
                e.CellStyle.ForeColor = a.Appearance.ForeColor
                If a.HighPriority Then e.CellStyle.SelectionForeColor = a.Appearance.ForeColor
            End If
        End Sub

        Friend ReadOnly Property AllowSort As Boolean
            Get
                Return _custom.AllowSort
            End Get
        End Property
    End Class
End Namespace

Namespace DevExpress.XtraGrid.Views.BandedGrid
    ''' <summary>
    ''' There are no bands: this view behaves just as GridView, unlike DevExpress, where
    ''' BandedGridView arranges columns under band headers.
    ''' </summary>
    Public Class BandedGridView
        Inherits Grid.GridView
    End Class
End Namespace
