' Replaces DevExpress: DevExpress.XtraEditors.Repository (the repository items behind each editor's Properties).
Imports System.Drawing
Imports System.ComponentModel
Imports DevExpress.Utils
Imports DevExpress.XtraEditors.Controls
Imports DevExpress.XtraEditors.Mask
Imports DevExpress.LookAndFeel

Namespace DevExpress.XtraEditors.Repository

    ''' <summary>Settings of one editor (or of a grid column's editor); the owning editor follows its changes.</summary>
    Public Class RepositoryItem
        Inherits Component
        Implements ISupportInitialize
        Friend Event PropertiesChanged As EventHandler
        Public Event EditValueChanged As EventHandler
        Public Event EditValueChanging As ChangingEventHandler
        Public Event CustomDisplayText As CustomDisplayTextEventHandler
        Public Event Click As EventHandler
        Private _init, _update As Integer
        Private _readOnly As Boolean, _enabled As Boolean = True, _nullText As String = ""
        Private _border As BorderStyles

        Public Sub New()
            AddHandler Appearance.Changed, AddressOf OnPartChanged
            AddHandler AppearanceReadOnly.Changed, AddressOf OnPartChanged
            AddHandler AppearanceDisabled.Changed, AddressOf OnPartChanged
        End Sub
        Protected Sub OnPartChanged(sender As Object, e As EventArgs)
            OnPropertiesChanged()
        End Sub
        Protected Sub OnPartChanged(sender As Object, e As CollectionChangeEventArgs)
            OnPropertiesChanged()
        End Sub
        Protected Overridable Sub OnPropertiesChanged()
            If _init = 0 AndAlso _update = 0 Then RaiseEvent PropertiesChanged(Me, EventArgs.Empty)
        End Sub
        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
            _init += 1
        End Sub
        Public Sub EndInit() Implements ISupportInitialize.EndInit
            If _init > 0 Then _init -= 1
            OnPropertiesChanged()
        End Sub
        Public Sub BeginUpdate()
            _update += 1
        End Sub
        Public Sub EndUpdate()
            If _update > 0 Then _update -= 1
            OnPropertiesChanged()
        End Sub
        Public ReadOnly Property IsLoading As Boolean
            Get
                Return _init > 0
            End Get
        End Property
        Public Property Name As String = ""
        Public Property Tag As Object
        Public Overridable ReadOnly Property EditorTypeName As String
            Get
                Return "BaseEdit"
            End Get
        End Property
        Public Property OwnerEdit As BaseEdit
        Public Property [ReadOnly] As Boolean
            Get
                Return _readOnly
            End Get
            Set(v As Boolean)
                _readOnly = v : OnPropertiesChanged()
            End Set
        End Property
        Public Property Enabled As Boolean
            Get
                Return _enabled
            End Get
            Set(v As Boolean)
                _enabled = v : OnPropertiesChanged()
            End Set
        End Property
        Public Property NullText As String
            Get
                Return _nullText
            End Get
            Set(v As String)
                _nullText = If(v, "") : OnPropertiesChanged()
            End Set
        End Property
        Public Property BorderStyle As BorderStyles
            Get
                Return _border
            End Get
            Set(v As BorderStyles)
                _border = v : OnPropertiesChanged()
            End Set
        End Property
        Public Property AutoHeight As Boolean = True
        Public Property AllowFocused As Boolean = True
        Public Property AllowMouseWheel As Boolean = True
        Public Property AllowHtmlDraw As DefaultBoolean
        Public Property EditValueChangedFiringMode As EditValueChangedFiringMode
        Public Property EditValueChangedDelay As Integer = 0
        Public Property ExportMode As Integer
        Public ReadOnly Property Appearance As New AppearanceObject()
        Public ReadOnly Property AppearanceReadOnly As New AppearanceObject()
        Public ReadOnly Property AppearanceDisabled As New AppearanceObject()
        Public ReadOnly Property AppearanceFocused As New AppearanceObject()
        Public ReadOnly Property LookAndFeel As New UserLookAndFeel()
        Public ReadOnly Property DisplayFormat As New FormatInfo()
        Public ReadOnly Property EditFormat As New FormatInfo()

        ''' <summary>The text shown for a value.</summary>
        Public Overridable Function GetDisplayText(editValue As Object) As String
            Dim t = If(editValue Is Nothing OrElse IsDBNull(editValue), "", DisplayFormat.GetDisplayText(editValue))
            Dim e As New CustomDisplayTextEventArgs(editValue, t)
            RaiseEvent CustomDisplayText(Me, e)
            Return e.DisplayText
        End Function
        Public Function GetDisplayText(format As FormatInfo, editValue As Object) As String
            If format Is Nothing Then Return GetDisplayText(editValue)
            Return format.GetDisplayText(editValue)
        End Function
        ''' <summary>A new editor of the matching kind with these settings.</summary>
        Public Overridable Function CreateEditor() As BaseEdit
            Return New TextEdit()
        End Function
        ''' <summary>
        ''' Copies only the read-only, enabled, null-text, border, AutoHeight, AllowFocused,
        ''' Appearance, AppearanceReadOnly and DisplayFormat settings, plus what subclasses add.
        ''' AppearanceDisabled, AppearanceFocused, EditFormat and AllowMouseWheel keep their own
        ''' values, whereas DevExpress Assign copies those as well, so a Clone made here can differ
        ''' from its source in them.
        ''' </summary>
        Public Overridable Sub Assign(item As RepositoryItem)
            If item Is Nothing Then Return
            BeginUpdate()
            _readOnly = item._readOnly : _enabled = item._enabled : _nullText = item._nullText : _border = item._border
            AutoHeight = item.AutoHeight : AllowFocused = item.AllowFocused
            Appearance.Assign(item.Appearance) : AppearanceReadOnly.Assign(item.AppearanceReadOnly)
            DisplayFormat.FormatType = item.DisplayFormat.FormatType : DisplayFormat.FormatString = item.DisplayFormat.FormatString
            EndUpdate()
        End Sub
        Public Overridable Function CreateInstance() As RepositoryItem
            Return CType(Activator.CreateInstance(Me.GetType()), RepositoryItem)
        End Function
        Public Function Clone() As Object
            Dim r = CreateInstance()
            r.Assign(Me)
            Return r
        End Function
        Friend Sub RaiseEditValueChanged(sender As Object, e As EventArgs)
            RaiseEvent EditValueChanged(sender, e)
        End Sub
        Friend Sub RaiseEditValueChanging(sender As Object, e As ChangingEventArgs)
            RaiseEvent EditValueChanging(sender, e)
        End Sub
        Friend Sub RaiseClick(sender As Object, e As EventArgs)
            RaiseEvent Click(sender, e)
        End Sub
        Public Sub ForceInitialize()
            OnForceInitialize()
        End Sub
        Protected Overridable Sub OnForceInitialize()
        End Sub
    End Class

    Public Class RepositoryItemCollection
        Inherits Collections.ObjectModel.Collection(Of RepositoryItem)
        Public Sub AddRange(items As RepositoryItem())
            For Each i In items
                Add(i)
            Next
        End Sub
        Public Overloads Function Add(editorTypeName As String) As RepositoryItem
            ' The type name is built by removing every "Edit" from the name and then appending
            ' one. "SpinEdit" becomes RepositoryItemSpinEdit and is found. "ComboBoxEdit" becomes
            ' RepositoryItemComboBoxEdit, which is not defined, so a RepositoryItemTextEdit is
            ' added where DevExpress adds a RepositoryItemComboBox.
            Dim t = GetType(RepositoryItem).Assembly.GetType("DevExpress.XtraEditors.Repository.RepositoryItem" & editorTypeName.Replace("Edit", "") & "Edit")
            Dim r As RepositoryItem = If(t Is Nothing, New RepositoryItemTextEdit(), CType(Activator.CreateInstance(t), RepositoryItem))
            MyBase.Add(r)
            Return r
        End Function
        Default Public Overloads ReadOnly Property Item(name As String) As RepositoryItem
            Get
                Return Me.FirstOrDefault(Function(r) r.Name = name)
            End Get
        End Property
        Default Public Overloads ReadOnly Property Item(index As Integer) As RepositoryItem
            Get
                Return MyBase.Item(index)
            End Get
        End Property
    End Class

    Public Class PersistentRepository
        Inherits Component
        Public Sub New()
        End Sub
        Public Sub New(container As IContainer)
            If container IsNot Nothing Then container.Add(Me)
        End Sub
        Public ReadOnly Property Items As New RepositoryItemCollection()
    End Class

    Public Class RepositoryItemTextEdit
        Inherits RepositoryItem
        Private _maxLen As Integer, _pwd As Boolean, _pwdChar As Char = ChrW(0), _prompt As String = "", _promptEmpty As Boolean
        Private _casing As CharacterCasing, _style As TextEditStyles
        Public Sub New()
            AddHandler Mask.Changed, AddressOf OnPartChanged
        End Sub
        Public Overrides ReadOnly Property EditorTypeName As String
            Get
                Return "TextEdit"
            End Get
        End Property
        Public Overrides Function CreateEditor() As BaseEdit
            Return New TextEdit()
        End Function
        Public ReadOnly Property Mask As New MaskProperties()
        Public Property MaxLength As Integer
            Get
                Return _maxLen
            End Get
            Set(v As Integer)
                _maxLen = v : OnPropertiesChanged()
            End Set
        End Property
        Public Property UseSystemPasswordChar As Boolean
            Get
                Return _pwd
            End Get
            Set(v As Boolean)
                _pwd = v : OnPropertiesChanged()
            End Set
        End Property
        Public Property PasswordChar As Char
            Get
                Return _pwdChar
            End Get
            Set(v As Char)
                _pwdChar = v : OnPropertiesChanged()
            End Set
        End Property
        Public Property NullValuePrompt As String
            Get
                Return _prompt
            End Get
            Set(v As String)
                _prompt = If(v, "") : OnPropertiesChanged()
            End Set
        End Property
        Public Property NullValuePromptShowForEmptyValue As Boolean
            Get
                Return _promptEmpty
            End Get
            Set(v As Boolean)
                _promptEmpty = v : OnPropertiesChanged()
            End Set
        End Property
        Public Property CharacterCasing As CharacterCasing
            Get
                Return _casing
            End Get
            Set(v As CharacterCasing)
                _casing = v : OnPropertiesChanged()
            End Set
        End Property
        Public Property TextEditStyle As TextEditStyles
            Get
                Return _style
            End Get
            Set(v As TextEditStyles)
                _style = v : OnPropertiesChanged()
            End Set
        End Property
        Public Property HideSelection As Boolean = True
        Public Property ValidateOnEnterKey As Boolean
        Public Property AllowNullInput As DefaultBoolean
        Public Property ShowNullValuePromptWhenFocused As Boolean
        Public Overrides Sub Assign(item As RepositoryItem)
            MyBase.Assign(item)
            Dim t = TryCast(item, RepositoryItemTextEdit)
            If t Is Nothing Then Return
            _maxLen = t._maxLen : _pwd = t._pwd : _pwdChar = t._pwdChar : _prompt = t._prompt : _promptEmpty = t._promptEmpty
            _casing = t._casing : _style = t._style
            Mask.MaskType = t.Mask.MaskType : Mask.EditMask = t.Mask.EditMask
        End Sub
    End Class

    Public Class RepositoryItemMemoEdit
        Inherits RepositoryItemTextEdit
        Public Overrides ReadOnly Property EditorTypeName As String
            Get
                Return "MemoEdit"
            End Get
        End Property
        Public Overrides Function CreateEditor() As BaseEdit
            Return New MemoEdit()
        End Function
        Public Property ScrollBars As ScrollBars = ScrollBars.Vertical
        Public Property WordWrap As Boolean = True
        Public Property AcceptsReturn As Boolean = True
        Public Property AcceptsTab As Boolean
        Public Property LinesCount As Integer
    End Class

    Public Class RepositoryItemButtonEdit
        Inherits RepositoryItemTextEdit
        Public Event ButtonClick As ButtonPressedEventHandler
        Public Event ButtonPressed As ButtonPressedEventHandler
        Public Sub New()
            AddHandler Buttons.CollectionChanged, AddressOf OnPartChanged
        End Sub
        Private _defaultButton As EditorButton
        Protected Overridable ReadOnly Property DefaultButtonKind As ButtonPredefines
            Get
                Return ButtonPredefines.Ellipsis
            End Get
        End Property
        ''' <summary>The buttons to show: those in Buttons, or the kind's default button when Buttons is empty.</summary>
        Public Function GetShownButtons() As List(Of EditorButton)
            If HideButtons Then Return New List(Of EditorButton)
            If Buttons.Count = 0 Then
                If _defaultButton Is Nothing Then _defaultButton = New EditorButton(DefaultButtonKind)
                Return New List(Of EditorButton) From {_defaultButton}
            End If
            Return Buttons.Where(Function(b) b.Visible).ToList()
        End Function
        Public Overrides ReadOnly Property EditorTypeName As String
            Get
                Return "ButtonEdit"
            End Get
        End Property
        Public Overrides Function CreateEditor() As BaseEdit
            Return New ButtonEdit()
        End Function
        Public ReadOnly Property Buttons As New EditorButtonCollection()
        Public Property ButtonsStyle As BorderStyles
        Public Property HideButtons As Boolean
        Friend Sub RaiseButtonClick(sender As Object, e As ButtonPressedEventArgs)
            RaiseEvent ButtonClick(sender, e)
        End Sub
        Friend Sub RaiseButtonPressed(sender As Object, e As ButtonPressedEventArgs)
            RaiseEvent ButtonPressed(sender, e)
        End Sub
        Public Overrides Sub Assign(item As RepositoryItem)
            MyBase.Assign(item)
            Dim b = TryCast(item, RepositoryItemButtonEdit)
            If b IsNot Nothing Then Buttons.Assign(b.Buttons)
        End Sub
    End Class

    Public Class RepositoryItemPopupBase
        Inherits RepositoryItemButtonEdit
        Public Event QueryPopUp As CancelEventHandler
        Public Event Popup As EventHandler
        Public Event CloseUp As CloseUpEventHandler
        Public Event Closed As EventHandler
        Protected Overrides ReadOnly Property DefaultButtonKind As ButtonPredefines
            Get
                Return ButtonPredefines.Combo
            End Get
        End Property
        Public Property PopupFormMinSize As Size
        Public Property PopupFormSize As Size
        Public Property CloseOnOuterMouseClick As Boolean = True
        Public Property ShowDropDown As ShowDropDown
        Public Property PopupSizeable As Boolean = True
        Public Property PopupBorderStyle As PopupBorderStyles
        Public Property ShowPopupShadow As Boolean = True
        Public Property ImmediatePopup As Boolean
        Public Property CloseUpKey As New KeyShortcut(Keys.F4)
        Friend Sub RaisePopup(sender As Object)
            RaiseEvent Popup(sender, EventArgs.Empty)
        End Sub
        Friend Sub RaiseClosed(sender As Object)
            RaiseEvent Closed(sender, EventArgs.Empty)
        End Sub
    End Class

    Public Class RepositoryItemPopupBaseAutoSearchEdit
        Inherits RepositoryItemPopupBase
        Private _rows As Integer = 7
        Public Property DropDownRows As Integer
            Get
                Return _rows
            End Get
            Set(v As Integer)
                _rows = v : OnPropertiesChanged()
            End Set
        End Property
        Public Property ImmediatePopupDelay As Integer
    End Class

    Public Class RepositoryItemComboBox
        Inherits RepositoryItemPopupBaseAutoSearchEdit
        Public Event SelectedIndexChanged As EventHandler
        Public Event SelectedValueChanged As EventHandler
        Public Sub New()
            AddHandler Items.CollectionChanged, AddressOf OnPartChanged
        End Sub
        Public Overrides ReadOnly Property EditorTypeName As String
            Get
                Return "ComboBoxEdit"
            End Get
        End Property
        Public Overrides Function CreateEditor() As BaseEdit
            Return New ComboBoxEdit()
        End Function
        Public ReadOnly Property Items As New ComboBoxItemCollection()
        Public Property Sorted As Boolean
        Public Property CycleOnDblClick As Boolean = True
        Public Property UseCtrlScroll As Boolean
        Public Property AutoComplete As Boolean = True
        Public Property CaseSensitiveSearch As Boolean
        Friend Sub RaiseSelectedIndexChanged(sender As Object, e As EventArgs)
            RaiseEvent SelectedIndexChanged(sender, e)
            RaiseEvent SelectedValueChanged(sender, e)
        End Sub
        Public Overrides Sub Assign(item As RepositoryItem)
            MyBase.Assign(item)
            Dim c = TryCast(item, RepositoryItemComboBox)
            If c IsNot Nothing Then Items.Assign(c.Items)
        End Sub
    End Class

    ''' <summary>
    ''' Everything here comes from RepositoryItemComboBox, so this item reports "ComboBoxEdit",
    ''' creates a ComboBoxEdit and holds plain combo-box items. DevExpress
    ''' RepositoryItemImageComboBox reports "ImageComboBoxEdit" and holds items that carry a value,
    ''' a description and an image index.
    ''' </summary>
    Public Class RepositoryItemImageComboBox
        Inherits RepositoryItemComboBox
    End Class

    ''' <summary>Lookup settings: DataSource, ValueMember (the key kept as EditValue) and DisplayMember (the text shown).</summary>
    Public Class RepositoryItemLookUpEditBase
        Inherits RepositoryItemPopupBaseAutoSearchEdit
        Public Event ProcessNewValue As ProcessNewValueEventHandler
        Private _ds As Object, _display As String = "", _value As String = ""
        Public Overrides ReadOnly Property EditorTypeName As String
            Get
                Return "LookUpEditBase"
            End Get
        End Property
        Public Property DataSource As Object
            Get
                Return _ds
            End Get
            Set(v As Object)
                If _ds IsNot Nothing Then UnhookList()
                _ds = v
                HookList()
                OnDataSourceChanged()
            End Set
        End Property
        Public Property DisplayMember As String
            Get
                Return _display
            End Get
            Set(v As String)
                _display = If(v, "") : OnPropertiesChanged()
            End Set
        End Property
        Public Property ValueMember As String
            Get
                Return _value
            End Get
            Set(v As String)
                _value = If(v, "") : OnPropertiesChanged()
            End Set
        End Property
        Public Property TextEditStyleLookUp As TextEditStyles
        Public Property ThrowExceptionOnInvalidLookUpEditValueType As Boolean
        Public Property AcceptEditorTextAsNewValue As DefaultBoolean

        Private _hooked As IBindingList
        Private Sub HookList()
            _hooked = TryCast(GetList(), IBindingList)
            If _hooked IsNot Nothing Then AddHandler _hooked.ListChanged, AddressOf OnListChanged
        End Sub
        Private Sub UnhookList()
            If _hooked IsNot Nothing Then RemoveHandler _hooked.ListChanged, AddressOf OnListChanged
            _hooked = Nothing
        End Sub
        Private Sub OnListChanged(sender As Object, e As ListChangedEventArgs)
            OnPropertiesChanged()
        End Sub
        Protected Overridable Sub OnDataSourceChanged()
            OnPropertiesChanged()
        End Sub

        ''' <summary>The rows of the data source (DataTable, DataView, BindingSource, DataSet, IList...).</summary>
        Public Function GetList() As IList
            If _ds Is Nothing Then Return New ArrayList()
            Try
                Dim l = TryCast(ListBindingHelper.GetList(_ds, ""), IList)
                If l Is Nothing AndAlso TypeOf _ds Is IEnumerable Then
                    Dim a As New ArrayList()
                    For Each o In CType(_ds, IEnumerable)
                        a.Add(o)
                    Next
                    Return a
                End If
                Return If(l, New ArrayList())
            Catch ex As Exception
                Return New ArrayList()
            End Try
        End Function
        ''' <summary>Field names of the data source.</summary>
        Public Function GetFieldNames() As List(Of String)
            Dim res As New List(Of String)
            Try
                For Each pd As PropertyDescriptor In ListBindingHelper.GetListItemProperties(_ds)
                    res.Add(pd.Name)
                Next
            Catch ex As Exception
            End Try
            Return res
        End Function
        ''' <summary>A field of one data-source row; Nothing when the field is not there.</summary>
        Public Shared Function GetRowValue(row As Object, field As String) As Object
            If row Is Nothing Then Return Nothing
            If String.IsNullOrEmpty(field) Then Return row
            Dim drv = TryCast(row, DataRowView)
            If drv IsNot Nothing Then
                Dim ix = drv.Row.Table.Columns.IndexOf(field)
                Return If(ix < 0, Nothing, drv(ix))
            End If
            Dim dr = TryCast(row, DataRow)
            If dr IsNot Nothing Then
                Dim ix = dr.Table.Columns.IndexOf(field)
                Return If(ix < 0, Nothing, dr(ix))
            End If
            Dim pd = TypeDescriptor.GetProperties(row).Find(field, True)
            Return If(pd Is Nothing, Nothing, pd.GetValue(row))
        End Function
        ''' <summary>Key comparison that tolerates Integer/Long/Double/String forms of the same key.</summary>
        Public Shared Function KeysEqual(a As Object, b As Object) As Boolean
            If a Is Nothing OrElse IsDBNull(a) Then Return b Is Nothing OrElse IsDBNull(b)
            If b Is Nothing OrElse IsDBNull(b) Then Return False
            If a.Equals(b) Then Return True
            If IsNumericValue(a) AndAlso IsNumericValue(b) Then
                Try
                    Return Convert.ToDecimal(a) = Convert.ToDecimal(b)
                Catch ex As Exception
                    Return False
                End Try
            End If
            If TypeOf a Is String OrElse TypeOf b Is String Then
                Return String.Equals(Convert.ToString(a, Globalization.CultureInfo.InvariantCulture).Trim(), Convert.ToString(b, Globalization.CultureInfo.InvariantCulture).Trim(), StringComparison.OrdinalIgnoreCase)
            End If
            Return False
        End Function
        Private Shared Function IsNumericValue(o As Object) As Boolean
            Select Case Type.GetTypeCode(o.GetType())
                Case TypeCode.Byte, TypeCode.SByte, TypeCode.Int16, TypeCode.Int32, TypeCode.Int64, TypeCode.UInt16, TypeCode.UInt32, TypeCode.UInt64, TypeCode.Decimal, TypeCode.Double, TypeCode.Single, TypeCode.Boolean
                    Return True
            End Select
            Return False
        End Function
        ''' <summary>Index of the row whose ValueMember equals the key, or -1.</summary>
        Public Function FindRowIndexByKey(key As Object) As Integer
            If key Is Nothing OrElse IsDBNull(key) Then Return -1
            Dim l = GetList()
            For i = 0 To l.Count - 1
                If KeysEqual(GetRowValue(l(i), ValueMember), key) Then Return i
            Next
            Return -1
        End Function
        Public Function GetDataSourceRowByKeyValue(keyValue As Object) As Object
            Dim i = FindRowIndexByKey(keyValue)
            Return If(i < 0, Nothing, GetList()(i))
        End Function
        Public Function GetDataSourceRowIndexByKeyValue(keyValue As Object) As Integer
            Return FindRowIndexByKey(keyValue)
        End Function
        Public Function GetDataSourceRowByDisplayValue(displayValue As Object) As Object
            Dim l = GetList()
            For Each r In l
                If KeysEqual(GetRowValue(r, DisplayMember), displayValue) Then Return r
            Next
            Return Nothing
        End Function
        Public Function GetDataSourceValue(fieldName As String, rowIndex As Integer) As Object
            Dim l = GetList()
            If rowIndex < 0 OrElse rowIndex >= l.Count Then Return Nothing
            Return GetRowValue(l(rowIndex), fieldName)
        End Function
        Public Function GetDisplayValueByKeyValue(keyValue As Object) As Object
            Dim r = GetDataSourceRowByKeyValue(keyValue)
            Return If(r Is Nothing, Nothing, GetRowValue(r, DisplayMember))
        End Function
        Public Function GetKeyValueByDisplayValue(displayValue As Object) As Object
            Dim r = GetDataSourceRowByDisplayValue(displayValue)
            Return If(r Is Nothing, Nothing, GetRowValue(r, ValueMember))
        End Function
        Public Function GetKeyValueByDisplayText(displayText As String) As Object
            Return GetKeyValueByDisplayValue(displayText)
        End Function
        Public Function GetDisplayTextOfRow(row As Object) As String
            Return MyBase.GetDisplayText(GetRowValue(row, DisplayMember))
        End Function
        Public Overrides Function GetDisplayText(editValue As Object) As String
            If editValue Is Nothing OrElse IsDBNull(editValue) Then Return ""
            Dim r = GetDataSourceRowByKeyValue(editValue)
            If r Is Nothing Then Return ""
            Return MyBase.GetDisplayText(GetRowValue(r, DisplayMember))
        End Function
        Public Overrides Sub Assign(item As RepositoryItem)
            MyBase.Assign(item)
            Dim l = TryCast(item, RepositoryItemLookUpEditBase)
            If l Is Nothing Then Return
            _display = l._display : _value = l._value : DataSource = l.DataSource
        End Sub
    End Class

    Public Class RepositoryItemLookUpEdit
        Inherits RepositoryItemLookUpEditBase
        Public Sub New()
            AddHandler Columns.CollectionChanged, AddressOf OnPartChanged
        End Sub
        Public Overrides ReadOnly Property EditorTypeName As String
            Get
                Return "LookUpEdit"
            End Get
        End Property
        Public Overrides Function CreateEditor() As BaseEdit
            Return New LookUpEdit()
        End Function
        Public ReadOnly Property Columns As New LookUpColumnInfoCollection()
        Public Property BestFitMode As BestFitMode
        Public Property SearchMode As SearchMode = SearchMode.AutoComplete
        Public Property AutoSearchColumnIndex As Integer
        Public Property BestFitRowCount As Integer
        Public Property SortColumnIndex As Integer
        Public Property HeaderClickMode As HeaderClickMode
        Public Property ShowHeader As Boolean = True
        Public Property ShowFooter As Boolean = True
        Public Property ShowLines As Boolean = True
        Public Property CaseSensitiveSearch As Boolean
        Public Property PopupWidth As Integer
        Public Property AppearanceDropDown As New AppearanceObject()
        Public Property AppearanceDropDownHeader As New AppearanceObject()
        ''' <summary>One column per field of the data source (replaces the current columns).</summary>
        Public Sub PopulateColumns()
            Columns.BeginUpdate()
            Columns.Clear()
            For Each f In GetFieldNames()
                Columns.Add(New LookUpColumnInfo(f))
            Next
            Columns.EndUpdate()
        End Sub
        Public Overrides Sub Assign(item As RepositoryItem)
            MyBase.Assign(item)
            Dim l = TryCast(item, RepositoryItemLookUpEdit)
            If l Is Nothing Then Return
            Columns.BeginUpdate()
            Columns.Clear()
            For Each c In l.Columns
                Columns.Add(New LookUpColumnInfo(c.FieldName, c.Caption, c.Width) With {.Visible = c.Visible})
            Next
            Columns.EndUpdate()
        End Sub
    End Class

    ''' <summary>
    ''' This item reports "LookUpEditBase", creates a ButtonEdit through the inherited CreateEditor
    ''' and has no grid view for its popup. DevExpress RepositoryItemGridLookUpEdit reports
    ''' "GridLookUpEdit", creates a GridLookUpEdit and shows its rows in a GridView.
    ''' </summary>
    Public Class RepositoryItemGridLookUpEdit
        Inherits RepositoryItemLookUpEditBase
    End Class

    Public Class RepositoryItemBaseSpinEdit
        Inherits RepositoryItemButtonEdit
        Public Property SpinStyle As SpinStyles
        Protected Overrides ReadOnly Property DefaultButtonKind As ButtonPredefines
            Get
                Return ButtonPredefines.SpinUp
            End Get
        End Property
    End Class

    Public Class RepositoryItemSpinEdit
        Inherits RepositoryItemBaseSpinEdit
        Private _min, _max As Decimal, _inc As Decimal = 1D, _float As Boolean = True
        Public Overrides ReadOnly Property EditorTypeName As String
            Get
                Return "SpinEdit"
            End Get
        End Property
        Public Overrides Function CreateEditor() As BaseEdit
            Return New SpinEdit()
        End Function
        Public Property MinValue As Decimal
            Get
                Return _min
            End Get
            Set(v As Decimal)
                _min = v : OnPropertiesChanged()
            End Set
        End Property
        Public Property MaxValue As Decimal
            Get
                Return _max
            End Get
            Set(v As Decimal)
                _max = v : OnPropertiesChanged()
            End Set
        End Property
        Public Property Increment As Decimal
            Get
                Return _inc
            End Get
            Set(v As Decimal)
                _inc = v : OnPropertiesChanged()
            End Set
        End Property
        Public Property IsFloatValue As Boolean
            Get
                Return _float
            End Get
            Set(v As Boolean)
                _float = v : OnPropertiesChanged()
            End Set
        End Property
        Public Property AllowMouseWheel2 As Boolean
        ''' <summary>The value brought within MinValue..MaxValue (when they differ) and to a whole number unless IsFloatValue.</summary>
        Public Function CheckValue(v As Decimal) As Decimal
            If Not _float Then v = Math.Round(v, MidpointRounding.AwayFromZero)
            If _min < _max Then
                If v < _min Then v = _min
                If v > _max Then v = _max
            End If
            Return v
        End Function
        Public Overrides Sub Assign(item As RepositoryItem)
            MyBase.Assign(item)
            Dim s = TryCast(item, RepositoryItemSpinEdit)
            If s Is Nothing Then Return
            _min = s._min : _max = s._max : _inc = s._inc : _float = s._float
        End Sub
    End Class

    ''' <summary>
    ''' This item reports "ButtonEdit" and creates a ButtonEdit through the inherited members,
    ''' whereas DevExpress creates a PopupContainerEdit that drops down PopupControl.
    ''' </summary>
    Public Class RepositoryItemPopupContainerEdit
        Inherits RepositoryItemPopupBase
        Public Property PopupControl As Control
    End Class

    Public Class RepositoryItemCheckedComboBoxEdit
        Inherits RepositoryItemPopupContainerEdit
        Public Event ItemCheck As ItemCheckEventHandler
        Private _ds As Object
        Public Sub New()
            AddHandler Items.CollectionChanged, AddressOf OnPartChanged
        End Sub
        Public Overrides ReadOnly Property EditorTypeName As String
            Get
                Return "CheckedComboBoxEdit"
            End Get
        End Property
        Public Overrides Function CreateEditor() As BaseEdit
            Return New CheckedComboBoxEdit()
        End Function
        Public ReadOnly Property Items As New CheckedListBoxItemCollection()
        Public Property SeparatorChar As Char = ","c
        Public Property SelectAllItemVisible As Boolean = True
        Public Property SelectAllItemCaption As String = "(Select All)"
        Public Property DisplayMember As String = ""
        Public Property ValueMember As String = ""
        Public Property DropDownRows As Integer = 7
        Public Property AllowMultiSelect As Boolean
        ''' <summary>Setting a data source fills Items from it (ValueMember as value, DisplayMember as text).</summary>
        Public Property DataSource As Object
            Get
                Return _ds
            End Get
            Set(v As Object)
                _ds = v
                Items.BeginUpdate()
                Items.Clear()
                If v IsNot Nothing Then
                    Dim l = TryCast(ListBindingHelper.GetList(v, ""), IList)
                    If l IsNot Nothing Then
                        For Each r In l
                            Dim val = RepositoryItemLookUpEditBase.GetRowValue(r, ValueMember)
                            Dim txt = Convert.ToString(RepositoryItemLookUpEditBase.GetRowValue(r, DisplayMember))
                            Items.Add(New CheckedListBoxItem(val, txt))
                        Next
                    End If
                End If
                Items.EndUpdate()
            End Set
        End Property
        Friend Sub RaiseItemCheck(sender As Object, e As ItemCheckEventArgs)
            RaiseEvent ItemCheck(sender, e)
        End Sub
        Public Overrides Function GetDisplayText(editValue As Object) As String
            If editValue Is Nothing OrElse IsDBNull(editValue) Then Return ""
            Dim parts = Convert.ToString(editValue).Split(SeparatorChar).Select(Function(s) s.Trim()).Where(Function(s) s <> "")
            Return String.Join(SeparatorChar & " ", parts.Select(Function(p)
                                                                      Dim it = Items.FirstOrDefault(Function(i) Convert.ToString(i.Value) = p)
                                                                      Return If(it Is Nothing, p, it.ToString())
                                                                  End Function))
        End Function
    End Class

    Public Class RepositoryItemCheckEdit
        Inherits RepositoryItem
        Public Event CheckedChanged As EventHandler
        Public Event CheckStateChanged As EventHandler
        Private _caption As String = "Check", _style As CheckStyles, _group As Integer = -1
        Public Overrides ReadOnly Property EditorTypeName As String
            Get
                Return "CheckEdit"
            End Get
        End Property
        Public Overrides Function CreateEditor() As BaseEdit
            Return New CheckEdit()
        End Function
        Public Property Caption As String
            Get
                Return _caption
            End Get
            Set(v As String)
                _caption = If(v, "") : OnPropertiesChanged()
            End Set
        End Property
        Public Property CheckStyle As CheckStyles
            Get
                Return _style
            End Get
            Set(v As CheckStyles)
                _style = v : OnPropertiesChanged()
            End Set
        End Property
        ''' <summary>CheckEdits of one container with the same index (>= 0) act as radio buttons.</summary>
        Public Property RadioGroupIndex As Integer
            Get
                Return _group
            End Get
            Set(v As Integer)
                _group = v : OnPropertiesChanged()
            End Set
        End Property
        Public Property AllowGrayed As Boolean
        Public Property ValueChecked As Object = True
        Public Property ValueUnchecked As Object = False
        Public Property ValueGrayed As Object
        Public Property GlyphAlignment As HorzAlignment
        Public Property NullStyle As Integer
        Public Property FullFocusRect As Boolean
        ''' <summary>The check state that an edit value stands for.</summary>
        Public Function GetCheckState(value As Object) As CheckState
            If RepositoryItemLookUpEditBase.KeysEqual(value, ValueChecked) Then Return CheckState.Checked
            If RepositoryItemLookUpEditBase.KeysEqual(value, ValueUnchecked) Then Return CheckState.Unchecked
            If value Is Nothing OrElse IsDBNull(value) Then Return If(AllowGrayed, CheckState.Indeterminate, CheckState.Unchecked)
            If TypeOf value Is Boolean Then Return If(CBool(value), CheckState.Checked, CheckState.Unchecked)
            Try
                Return If(CBool(value), CheckState.Checked, CheckState.Unchecked)
            Catch ex As Exception
                Return CheckState.Indeterminate
            End Try
        End Function
        Public Function GetValueByState(state As CheckState) As Object
            Select Case state
                Case CheckState.Checked : Return ValueChecked
                Case CheckState.Unchecked : Return ValueUnchecked
                Case Else : Return ValueGrayed
            End Select
        End Function
        Public Overrides Function GetDisplayText(editValue As Object) As String
            Select Case GetCheckState(editValue)
                Case CheckState.Checked : Return "Checked"
                Case CheckState.Unchecked : Return "Unchecked"
                Case Else : Return "Indeterminate"
            End Select
        End Function
        Friend Sub RaiseCheckedChanged(sender As Object, e As EventArgs)
            RaiseEvent CheckedChanged(sender, e)
            RaiseEvent CheckStateChanged(sender, e)
        End Sub
        Public Overrides Sub Assign(item As RepositoryItem)
            MyBase.Assign(item)
            Dim c = TryCast(item, RepositoryItemCheckEdit)
            If c Is Nothing Then Return
            _caption = c._caption : _style = c._style : _group = c._group
            ValueChecked = c.ValueChecked : ValueUnchecked = c.ValueUnchecked : ValueGrayed = c.ValueGrayed : AllowGrayed = c.AllowGrayed
        End Sub
    End Class

    Public Class RepositoryItemRadioGroup
        Inherits RepositoryItem
        Public Event SelectedIndexChanged As EventHandler
        Public Sub New()
            AddHandler Items.CollectionChanged, AddressOf OnPartChanged
        End Sub
        Public Overrides ReadOnly Property EditorTypeName As String
            Get
                Return "RadioGroup"
            End Get
        End Property
        Public Overrides Function CreateEditor() As BaseEdit
            Return New RadioGroup()
        End Function
        Public ReadOnly Property Items As New RadioGroupItemCollection()
        Public Property Columns As Integer
        Public Property ItemsLayout As Integer
        Public Property GlyphAlignment As HorzAlignment
        Public Property EnableFocusRect As Boolean
        Friend Sub RaiseSelectedIndexChanged(sender As Object, e As EventArgs)
            RaiseEvent SelectedIndexChanged(sender, e)
        End Sub
        Public Overrides Function GetDisplayText(editValue As Object) As String
            Dim i = Items.GetItemIndexByValue(editValue)
            Return If(i < 0, "", Items(i).Description)
        End Function
    End Class

    Public Class RepositoryItemPictureEdit
        Inherits RepositoryItem
        Private _mode As PictureSizeMode
        Public Overrides ReadOnly Property EditorTypeName As String
            Get
                Return "PictureEdit"
            End Get
        End Property
        Public Overrides Function CreateEditor() As BaseEdit
            Return New PictureEdit()
        End Function
        Public Property SizeMode As PictureSizeMode
            Get
                Return _mode
            End Get
            Set(v As PictureSizeMode)
                _mode = v : OnPropertiesChanged()
            End Set
        End Property
        Public Property ShowMenu As Boolean = True
        Public Property ShowCameraMenuItem As Integer
        Public Property PictureAlignment As ContentAlignment = ContentAlignment.MiddleCenter
        Public Property PictureStoreMode As Integer
        Public Property ShowZoomSubMenu As DefaultBoolean
    End Class

    Public Class RepositoryItemBaseProgressBar
        Inherits RepositoryItem
        Public Property ShowTitle As Boolean
        Public Property PercentView As Boolean = True
        Public Property ProgressViewStyle As Integer
        Public Property EndColor As Color
        Public Property StartColor As Color
        Public Property FlowAnimationEnabled As Boolean
    End Class

    Public Class RepositoryItemProgressBar
        Inherits RepositoryItemBaseProgressBar
        Private _min As Integer, _max As Integer = 100, _step As Integer = 10
        Public Overrides ReadOnly Property EditorTypeName As String
            Get
                Return "ProgressBarControl"
            End Get
        End Property
        Public Overrides Function CreateEditor() As BaseEdit
            Return New ProgressBarControl()
        End Function
        Public Property Minimum As Integer
            Get
                Return _min
            End Get
            Set(v As Integer)
                _min = v : OnPropertiesChanged()
            End Set
        End Property
        Public Property Maximum As Integer
            Get
                Return _max
            End Get
            Set(v As Integer)
                _max = v : OnPropertiesChanged()
            End Set
        End Property
        Public Property [Step] As Integer
            Get
                Return _step
            End Get
            Set(v As Integer)
                _step = v
            End Set
        End Property
        Public Property PercentFormat As String
    End Class

    Public Class RepositoryItemMarqueeProgressBar
        Inherits RepositoryItemBaseProgressBar
        Private _speed As Integer = 100, _stopped As Boolean
        Public Overrides ReadOnly Property EditorTypeName As String
            Get
                Return "MarqueeProgressBarControl"
            End Get
        End Property
        Public Overrides Function CreateEditor() As BaseEdit
            Return New MarqueeProgressBarControl()
        End Function
        Public Property MarqueeAnimationSpeed As Integer
            Get
                Return _speed
            End Get
            Set(v As Integer)
                _speed = v : OnPropertiesChanged()
            End Set
        End Property
        Public Property Stopped As Boolean
            Get
                Return _stopped
            End Get
            Set(v As Boolean)
                _stopped = v : OnPropertiesChanged()
            End Set
        End Property
        Public Property MarqueeWidth As Integer
    End Class

    ''' <summary>
    ''' This item reports "ButtonEdit" and creates a ButtonEdit through the inherited members.
    ''' DevExpress RepositoryItemHyperLinkEdit reports "HyperLinkEdit", and its editor opens the
    ''' value as a link when clicked.
    ''' </summary>
    Public Class RepositoryItemHyperLinkEdit
        Inherits RepositoryItemButtonEdit
    End Class

    ''' <summary>
    ''' This item inherits EditorTypeName "ButtonEdit" and a ButtonEdit from CreateEditor, while
    ''' DevExpress RepositoryItemDateEdit reports "DateEdit" and creates a DateEdit.
    ''' </summary>
    Public Class RepositoryItemDateEdit
        Inherits RepositoryItemPopupBase
        Public Property MinValue As Date
        Public Property MaxValue As Date
    End Class

End Namespace
