' Replaces DevExpress: DevExpress.XtraEditors.Controls (editor buttons, item collections, event args, enums) and .Mask.
Imports System.Drawing
Imports System.ComponentModel
Imports DevExpress.Utils

Namespace DevExpress.XtraEditors.Controls

    Public Enum ButtonPredefines
        Glyph = 0
        Close
        Right
        Left
        Up
        Down
        OK
        Plus
        Minus
        Redo
        Undo
        Delete
        Search
        Clear
        Separator
        DropDown
        Combo
        Ellipsis
        SpinUp
        SpinDown
        SpinRight
        SpinLeft
    End Enum
    Public Enum BorderStyles
        [Default] = 0
        NoBorder
        Simple
        Flat
        HotFlat
        UltraFlat
        Style3D
        Office2003
    End Enum
    Public Enum TextEditStyles
        Standard = 0
        DisableTextEditor
        HideTextEditor
    End Enum
    Public Enum BestFitMode
        None = 0
        BestFit
        BestFitResizePopup
    End Enum
    Public Enum SearchMode
        OnlyInPopup = 0
        AutoComplete
        AutoFilter
        AutoSearch
    End Enum
    Public Enum CheckStyles
        Standard = 0
        Radio
        UserDefined
        Style1
        Style2
        Style3
        Style4
        Style5
        Style6
        Style7
        Style8
        Style9
        Style10
        Style11
        Style12
        Style13
        Style14
        Style15
        Style16
        Radio01
        Radio02
        Radio03
        Radio04
    End Enum
    Public Enum EditValueChangedFiringMode
        [Default] = 0
        Buffered
    End Enum
    Public Enum HeaderClickMode
        [Default] = 0
        Sorting
        AutoSearch
    End Enum
    Public Enum SpinStyles
        Vertical = 0
        Horizontal
    End Enum
    Public Enum PictureSizeMode
        Clip = 0
        Stretch
        Zoom
        StretchHorizontal
        StretchVertical
        Squeeze
    End Enum
    Public Enum ShowDropDown
        SingleClick = 0
        DoubleClick
        Never
    End Enum
    Public Enum PopupBorderStyles
        [Default] = 0
        Simple
        Flat
        Style3D
        NoBorder
    End Enum
    Public Enum ResizeMode
        [Default] = 0
        FrameResize
        LiveResize
    End Enum

    Public Class EditorButtonImageOptions
        Public Property Image As Image
        Public Property Location As ImageLocation = ImageLocation.MiddleCenter
        Public Property ImageIndex As Integer = -1
        Public Property Images As Object
        Public Property ImageToTextAlignment As Integer
        Public Property SvgImage As Object
        Public Property SvgImageSize As Size
    End Class

    Public Class EditorButton
        Friend Event Changed As EventHandler
        Private _kind As ButtonPredefines, _caption As String = "", _visible As Boolean = True, _enabled As Boolean = True
        Public Sub New()
            Me.New(ButtonPredefines.Ellipsis)
        End Sub
        Public Sub New(kind As ButtonPredefines)
            _kind = kind
        End Sub
        ''' <summary>
        ''' This stub ignores appearanceHovered, appearancePressed and appearanceDisabled and copies
        ''' only the normal appearance, unlike DevExpress, whose EditorButton has matching hovered,
        ''' pressed and disabled appearances for those arguments.
        ''' </summary>
        Public Sub New(kind As ButtonPredefines, caption As String, width As Integer, enabled As Boolean, visible As Boolean, isLeft As Boolean,
                       imageOptions As EditorButtonImageOptions, shortcut As KeyShortcut, appearance As AppearanceObject, appearanceHovered As AppearanceObject,
                       appearancePressed As AppearanceObject, appearanceDisabled As AppearanceObject, toolTip As String, tag As Object, superTip As SuperToolTip, toolTipAnchor As ToolTipAnchor)
            Init(kind, caption, width, enabled, visible, isLeft, shortcut, toolTip, tag, superTip)
            If imageOptions IsNot Nothing Then Me.ImageOptions = imageOptions
            Me.ToolTipAnchor = toolTipAnchor
            If appearance IsNot Nothing Then Me.Appearance.Assign(appearance)
        End Sub
        ''' <summary>
        ''' As above, the hovered, pressed and disabled appearances passed here are dropped. Only
        ''' the normal appearance is copied when it is not Nothing.
        ''' </summary>
        Public Sub New(kind As ButtonPredefines, caption As String, width As Integer, enabled As Boolean, visible As Boolean, isLeft As Boolean,
                       imageLocation As ImageLocation, image As Image, shortcut As KeyShortcut, appearance As AppearanceObject, appearanceHovered As AppearanceObject,
                       appearancePressed As AppearanceObject, appearanceDisabled As AppearanceObject, toolTip As String, tag As Object, superTip As SuperToolTip, toolTipAnchor As ToolTipAnchor)
            Init(kind, caption, width, enabled, visible, isLeft, shortcut, toolTip, tag, superTip)
            ImageOptions.Location = imageLocation : ImageOptions.Image = image
            Me.ToolTipAnchor = toolTipAnchor
            If appearance IsNot Nothing Then Me.Appearance.Assign(appearance)
        End Sub
        Public Sub New(kind As ButtonPredefines, caption As String, width As Integer, enabled As Boolean, visible As Boolean, isLeft As Boolean,
                       imageLocation As ImageLocation, image As Image, shortcut As KeyShortcut, appearance As AppearanceObject, toolTip As String,
                       tag As Object, superTip As SuperToolTip, enableImageTransparency As Boolean)
            Init(kind, caption, width, enabled, visible, isLeft, shortcut, toolTip, tag, superTip)
            ImageOptions.Location = imageLocation : ImageOptions.Image = image
            If appearance IsNot Nothing Then Me.Appearance.Assign(appearance)
        End Sub
        Public Sub New(kind As ButtonPredefines, caption As String, width As Integer, enabled As Boolean, visible As Boolean, isLeft As Boolean,
                       imageLocation As ImageLocation, image As Image)
            Init(kind, caption, width, enabled, visible, isLeft, Nothing, "", Nothing, Nothing)
            ImageOptions.Location = imageLocation : ImageOptions.Image = image
        End Sub
        Public Sub New(kind As ButtonPredefines, caption As String)
            Init(kind, caption, -1, True, True, False, Nothing, "", Nothing, Nothing)
        End Sub
        Private Sub Init(kind As ButtonPredefines, caption As String, width As Integer, enabled As Boolean, visible As Boolean, isLeft As Boolean,
                         shortcut As KeyShortcut, toolTip As String, tag As Object, superTip As SuperToolTip)
            _kind = kind : _caption = If(caption, "") : Me.Width = width : _enabled = enabled : _visible = visible : Me.IsLeft = isLeft
            Me.Shortcut = If(shortcut, New KeyShortcut()) : Me.ToolTip = If(toolTip, "") : Me.Tag = tag : Me.SuperTip = superTip
        End Sub
        Private Sub Touch()
            RaiseEvent Changed(Me, EventArgs.Empty)
        End Sub
        Public Property Kind As ButtonPredefines
            Get
                Return _kind
            End Get
            Set(v As ButtonPredefines)
                _kind = v : Touch()
            End Set
        End Property
        Public Property Caption As String
            Get
                Return _caption
            End Get
            Set(v As String)
                _caption = If(v, "") : Touch()
            End Set
        End Property
        Public Property Visible As Boolean
            Get
                Return _visible
            End Get
            Set(v As Boolean)
                _visible = v : Touch()
            End Set
        End Property
        Public Property Enabled As Boolean
            Get
                Return _enabled
            End Get
            Set(v As Boolean)
                _enabled = v : Touch()
            End Set
        End Property
        Public Property Width As Integer = -1
        Public Property IsLeft As Boolean
        Public Property IsDefaultButton As Boolean
        Public Property ImageOptions As New EditorButtonImageOptions()
        Public Property Image As Image
            Get
                Return ImageOptions.Image
            End Get
            Set(v As Image)
                ImageOptions.Image = v : Touch()
            End Set
        End Property
        Public Property ImageLocation As ImageLocation
            Get
                Return ImageOptions.Location
            End Get
            Set(v As ImageLocation)
                ImageOptions.Location = v
            End Set
        End Property
        Public Property Shortcut As KeyShortcut = New KeyShortcut()
        Public ReadOnly Property Appearance As New SerializableAppearanceObject()
        Public Property ToolTip As String = ""
        Public Property SuperTip As SuperToolTip
        Public Property ToolTipAnchor As ToolTipAnchor
        Public Property Tag As Object
        Public Property Collection As EditorButtonCollection
        Public ReadOnly Property Index As Integer
            Get
                Return If(Collection Is Nothing, -1, Collection.IndexOf(Me))
            End Get
        End Property
        ''' <summary>The text a plain button shows for this kind.</summary>
        Public Function GetDisplayCaption() As String
            ' DevExpress draws predefined kinds as skin glyphs, but this stub returns text. A
            ' non-empty caption always wins. Otherwise each kind maps to a fixed ASCII string: for
            ' example, Combo gives "v". Glyph gives "" only when an image is set. Ellipsis,
            ' Separator and any other unlisted kind give "...".
            If _caption <> "" Then Return _caption
            Select Case _kind
                Case ButtonPredefines.Combo, ButtonPredefines.DropDown, ButtonPredefines.Down, ButtonPredefines.SpinDown : Return "v"
                Case ButtonPredefines.Up, ButtonPredefines.SpinUp : Return "^"
                Case ButtonPredefines.Left, ButtonPredefines.SpinLeft : Return "<"
                Case ButtonPredefines.Right, ButtonPredefines.SpinRight : Return ">"
                Case ButtonPredefines.OK : Return "OK"
                Case ButtonPredefines.Close, ButtonPredefines.Delete, ButtonPredefines.Clear : Return "x"
                Case ButtonPredefines.Plus : Return "+"
                Case ButtonPredefines.Minus : Return "-"
                Case ButtonPredefines.Undo : Return "<-"
                Case ButtonPredefines.Redo : Return "->"
                Case ButtonPredefines.Search : Return "?"
                Case ButtonPredefines.Glyph : Return If(Image Is Nothing, "...", "")
                Case Else : Return "..."
            End Select
        End Function
    End Class

    Public Class EditorButtonCollection
        Inherits Collections.ObjectModel.Collection(Of EditorButton)
        Public Event CollectionChanged As CollectionChangeEventHandler
        Private _update As Integer
        Public Sub AddRange(buttons As EditorButton())
            _update += 1
            For Each b In buttons
                Add(b)
            Next
            _update -= 1
            Touch()
        End Sub
        Public Sub Assign(src As EditorButtonCollection)
            _update += 1
            Clear()
            If src IsNot Nothing Then
                For Each b In src
                    Add(b)
                Next
            End If
            _update -= 1
            Touch()
        End Sub
        Public ReadOnly Property VisibleCount As Integer
            Get
                Return Me.Where(Function(b) b.Visible).Count()
            End Get
        End Property
        Private Sub Touch()
            If _update = 0 Then RaiseEvent CollectionChanged(Me, New CollectionChangeEventArgs(CollectionChangeAction.Refresh, Nothing))
        End Sub
        Private Sub OnButtonChanged(sender As Object, e As EventArgs)
            Touch()
        End Sub
        Protected Overrides Sub InsertItem(index As Integer, item As EditorButton)
            MyBase.InsertItem(index, item)
            item.Collection = Me
            AddHandler item.Changed, AddressOf OnButtonChanged
            Touch()
        End Sub
        Protected Overrides Sub SetItem(index As Integer, item As EditorButton)
            RemoveHandler Me(index).Changed, AddressOf OnButtonChanged
            MyBase.SetItem(index, item)
            item.Collection = Me
            AddHandler item.Changed, AddressOf OnButtonChanged
            Touch()
        End Sub
        Protected Overrides Sub RemoveItem(index As Integer)
            RemoveHandler Me(index).Changed, AddressOf OnButtonChanged
            MyBase.RemoveItem(index)
            Touch()
        End Sub
        Protected Overrides Sub ClearItems()
            For Each b In Me
                RemoveHandler b.Changed, AddressOf OnButtonChanged
            Next
            MyBase.ClearItems()
            Touch()
        End Sub
    End Class

    Public Class ButtonPressedEventArgs
        Inherits EventArgs
        Public Sub New(button As EditorButton)
            Me.Button = button
        End Sub
        Public ReadOnly Property Button As EditorButton
    End Class
    Public Delegate Sub ButtonPressedEventHandler(sender As Object, e As ButtonPressedEventArgs)

    Public Class ChangingEventArgs
        Inherits CancelEventArgs
        Public Sub New(oldValue As Object, newValue As Object)
            Me.OldValue = oldValue : Me.NewValue = newValue
        End Sub
        Public Sub New(oldValue As Object, newValue As Object, cancel As Boolean)
            MyBase.New(cancel)
            Me.OldValue = oldValue : Me.NewValue = newValue
        End Sub
        Public ReadOnly Property OldValue As Object
        Public Property NewValue As Object
    End Class
    Public Delegate Sub ChangingEventHandler(sender As Object, e As ChangingEventArgs)

    Public Class CustomDisplayTextEventArgs
        Inherits EventArgs
        Public Sub New(value As Object, displayText As String)
            Me.Value = value : Me.DisplayText = displayText
        End Sub
        Public ReadOnly Property Value As Object
        Public Property DisplayText As String
    End Class
    Public Delegate Sub CustomDisplayTextEventHandler(sender As Object, e As CustomDisplayTextEventArgs)

    Public Class ConvertEditValueEventArgs
        Inherits EventArgs
        Public Sub New(value As Object)
            Me.Value = value
        End Sub
        Public Property Value As Object
        Public Property Handled As Boolean
    End Class
    Public Delegate Sub ConvertEditValueEventHandler(sender As Object, e As ConvertEditValueEventArgs)

    Public Class ProcessNewValueEventArgs
        Inherits EventArgs
        Public Sub New(displayValue As Object)
            Me.DisplayValue = displayValue
        End Sub
        Public Property DisplayValue As Object
        Public Property Handled As Boolean
    End Class
    Public Delegate Sub ProcessNewValueEventHandler(sender As Object, e As ProcessNewValueEventArgs)

    Public Class CloseUpEventArgs
        Inherits EventArgs
        Public Sub New(value As Object, accept As Boolean)
            Me.Value = value : Me.AcceptValue = accept
        End Sub
        Public Property Value As Object
        Public Property AcceptValue As Boolean
    End Class
    Public Delegate Sub CloseUpEventHandler(sender As Object, e As CloseUpEventArgs)

    Public Class ItemCheckEventArgs
        Inherits EventArgs
        Public Sub New(index As Integer, state As CheckState)
            Me.Index = index : Me.State = state
        End Sub
        Public ReadOnly Property Index As Integer
        Public ReadOnly Property State As CheckState
    End Class
    Public Delegate Sub ItemCheckEventHandler(sender As Object, e As ItemCheckEventArgs)

    Public Class ItemCheckingEventArgs
        Inherits CancelEventArgs
        Public Sub New(index As Integer, newValue As CheckState, oldValue As CheckState)
            Me.Index = index : Me.NewValue = newValue : Me.OldValue = oldValue
        End Sub
        Public ReadOnly Property Index As Integer
        Public Property NewValue As CheckState
        Public ReadOnly Property OldValue As CheckState
    End Class
    Public Delegate Sub ItemCheckingEventHandler(sender As Object, e As ItemCheckingEventArgs)

    ''' <summary>A list that tells its owner when it changes.</summary>
    Public MustInherit Class NotifyingList(Of T)
        Inherits Collections.ObjectModel.Collection(Of T)
        Public Event CollectionChanged As CollectionChangeEventHandler
        Private _update As Integer
        Public Sub BeginUpdate()
            _update += 1
        End Sub
        Public Sub EndUpdate()
            _update -= 1
            If _update <= 0 Then _update = 0 : Touch(CollectionChangeAction.Refresh, Nothing)
        End Sub
        Protected Sub Touch(action As CollectionChangeAction, element As Object)
            If _update = 0 Then RaiseEvent CollectionChanged(Me, New CollectionChangeEventArgs(action, element))
        End Sub
        Protected Overrides Sub InsertItem(index As Integer, item As T)
            MyBase.InsertItem(index, item)
            Touch(CollectionChangeAction.Add, item)
        End Sub
        Protected Overrides Sub SetItem(index As Integer, item As T)
            MyBase.SetItem(index, item)
            Touch(CollectionChangeAction.Refresh, item)
        End Sub
        Protected Overrides Sub RemoveItem(index As Integer)
            Dim it = Me(index)
            MyBase.RemoveItem(index)
            Touch(CollectionChangeAction.Remove, it)
        End Sub
        Protected Overrides Sub ClearItems()
            MyBase.ClearItems()
            Touch(CollectionChangeAction.Refresh, Nothing)
        End Sub
        Public Sub AddRange(items As IEnumerable)
            BeginUpdate()
            Try
                For Each o In items
                    Add(ConvertItem(o))
                Next
            Finally
                EndUpdate()
            End Try
        End Sub
        Protected Overridable Function ConvertItem(o As Object) As T
            Return CType(o, T)
        End Function
    End Class

    Public Class ComboBoxItemCollection
        Inherits NotifyingList(Of Object)
        Public Overloads Function Add(item As Object) As Integer
            MyBase.Add(item)
            Return Count - 1
        End Function
        Public Overloads Sub AddRange(items As Object())
            MyBase.AddRange(items)
        End Sub
        Public Overloads Sub AddRange(items As ICollection)
            MyBase.AddRange(items)
        End Sub
        Public Sub Assign(src As ComboBoxItemCollection)
            BeginUpdate()
            Clear()
            For Each o In src
                MyBase.Add(o)
            Next
            EndUpdate()
        End Sub
    End Class

    Public Class ComboBoxItem
        Public Sub New(value As Object)
            Me.Value = value
        End Sub
        Public Property Value As Object
        Public Overrides Function ToString() As String
            Return Convert.ToString(Value)
        End Function
    End Class

    Public Class LookUpColumnInfo
        Friend Event Changed As EventHandler
        Private _visible As Boolean = True
        Public Sub New()
        End Sub
        Public Sub New(fieldName As String)
            Me.FieldName = fieldName : Me.Caption = fieldName
        End Sub
        Public Sub New(fieldName As String, width As Integer)
            Me.New(fieldName) : Me.Width = width
        End Sub
        Public Sub New(fieldName As String, caption As String)
            Me.New(fieldName) : Me.Caption = caption
        End Sub
        Public Sub New(fieldName As String, caption As String, width As Integer)
            Me.New(fieldName) : Me.Caption = caption : Me.Width = width
        End Sub
        Public Sub New(fieldName As String, caption As String, width As Integer, formatType As FormatType, formatString As String, visible As Boolean, alignment As HorzAlignment)
            Me.New(fieldName) : Me.Caption = caption : Me.Width = width : _visible = visible : Me.Alignment = alignment
            Me.FormatType = formatType : Me.FormatString = formatString
        End Sub
        Public Property FieldName As String = ""
        Public Property Caption As String = ""
        Public Property Width As Integer = 20
        Public Property Visible As Boolean
            Get
                Return _visible
            End Get
            Set(v As Boolean)
                _visible = v : RaiseEvent Changed(Me, EventArgs.Empty)
            End Set
        End Property
        Public Property Alignment As HorzAlignment
        Public Property FormatType As FormatType
        Public Property FormatString As String = ""
        Public Property SortOrder As Data.ColumnSortOrder
        Public Property Tag As Object
        Public Overrides Function ToString() As String
            Return FieldName
        End Function
    End Class

    Public Class LookUpColumnInfoCollection
        Inherits NotifyingList(Of LookUpColumnInfo)
        Default Public Overloads ReadOnly Property Item(index As Integer) As LookUpColumnInfo
            Get
                Return MyBase.Item(index)
            End Get
        End Property
        ''' <summary>The column with that field name (any case), or Nothing.</summary>
        Default Public Overloads ReadOnly Property Item(fieldName As String) As LookUpColumnInfo
            Get
                Return Me.FirstOrDefault(Function(c) String.Equals(c.FieldName, fieldName, StringComparison.OrdinalIgnoreCase))
            End Get
        End Property
        Public Overloads Function Add(col As LookUpColumnInfo) As Integer
            MyBase.Add(col)
            Return Count - 1
        End Function
        Public Overloads Sub AddRange(cols As LookUpColumnInfo())
            MyBase.AddRange(cols)
        End Sub
        Public ReadOnly Property VisibleCount As Integer
            Get
                Return Me.Where(Function(c) c.Visible).Count()
            End Get
        End Property
    End Class

    Public Class RadioGroupItem
        Public Sub New()
        End Sub
        Public Sub New(value As Object, description As String)
            Me.Value = value : Me.Description = description
        End Sub
        Public Sub New(value As Object, description As String, enabled As Boolean)
            Me.New(value, description) : Me.Enabled = enabled
        End Sub
        Public Sub New(value As Object, description As String, enabled As Boolean, tag As Object)
            Me.New(value, description, enabled) : Me.Tag = tag
        End Sub
        Public Property Value As Object
        Public Property Description As String = ""
        Public Property Enabled As Boolean = True
        Public Property Tag As Object
        Public Overrides Function ToString() As String
            Return Description
        End Function
    End Class

    Public Class RadioGroupItemCollection
        Inherits NotifyingList(Of RadioGroupItem)
        Public Overloads Sub AddRange(items As RadioGroupItem())
            MyBase.AddRange(items)
        End Sub
        Public Function GetItemIndexByValue(value As Object) As Integer
            For i = 0 To Count - 1
                If Object.Equals(Me(i).Value, value) Then Return i
            Next
            Return -1
        End Function
    End Class

    Public Class ListBoxItem
        Public Sub New(value As Object)
            Me.Value = value
        End Sub
        Public Property Value As Object
        Public Overrides Function ToString() As String
            Return Convert.ToString(Value)
        End Function
    End Class

    ''' <summary>Items of a ListBoxControl: plain objects.</summary>
    Public Class ListBoxItemCollection
        Inherits NotifyingList(Of Object)
        Public Overloads Function Add(item As Object) As Integer
            MyBase.Add(item)
            Return Count - 1
        End Function
        Public Overloads Sub AddRange(items As Object())
            MyBase.AddRange(items)
        End Sub
    End Class

    Public Class CheckedListBoxItem
        Friend Event Changed As EventHandler
        Private _state As CheckState
        Public Sub New()
        End Sub
        Public Sub New(value As Object)
            Me.Value = value
        End Sub
        Public Sub New(value As Object, isChecked As Boolean)
            Me.Value = value : _state = If(isChecked, CheckState.Checked, CheckState.Unchecked)
        End Sub
        Public Sub New(value As Object, state As CheckState)
            Me.Value = value : _state = state
        End Sub
        Public Sub New(value As Object, description As String)
            Me.Value = value : Me.Description = description
        End Sub
        Public Sub New(value As Object, description As String, state As CheckState)
            Me.Value = value : Me.Description = description : _state = state
        End Sub
        Public Sub New(value As Object, description As String, state As CheckState, enabled As Boolean)
            Me.New(value, description, state) : Me.Enabled = enabled
        End Sub
        Public Property Value As Object
        Public Property Description As String
        Public Property Enabled As Boolean = True
        Public Property Tag As Object
        Public Property CheckState As CheckState
            Get
                Return _state
            End Get
            Set(v As CheckState)
                If _state <> v Then _state = v : RaiseEvent Changed(Me, EventArgs.Empty)
            End Set
        End Property
        Public Overrides Function ToString() As String
            Return If(String.IsNullOrEmpty(Description), Convert.ToString(Value), Description)
        End Function
    End Class

    Public Class CheckedListBoxItemCollection
        Inherits NotifyingList(Of CheckedListBoxItem)
        Private Sub OnItemChanged(sender As Object, e As EventArgs)
            Touch(CollectionChangeAction.Refresh, sender)
        End Sub
        Protected Overrides Function ConvertItem(o As Object) As CheckedListBoxItem
            Return If(TryCast(o, CheckedListBoxItem), New CheckedListBoxItem(o))
        End Function
        Protected Overrides Sub InsertItem(index As Integer, item As CheckedListBoxItem)
            AddHandler item.Changed, AddressOf OnItemChanged
            MyBase.InsertItem(index, item)
        End Sub
        Protected Overrides Sub RemoveItem(index As Integer)
            RemoveHandler Me(index).Changed, AddressOf OnItemChanged
            MyBase.RemoveItem(index)
        End Sub
        Public Overloads Function Add(value As Object) As Integer
            MyBase.Add(ConvertItem(value))
            Return Count - 1
        End Function
        Public Overloads Function Add(value As Object, isChecked As Boolean) As Integer
            MyBase.Add(New CheckedListBoxItem(value, isChecked))
            Return Count - 1
        End Function
        Public Overloads Function Add(value As Object, state As CheckState) As Integer
            MyBase.Add(New CheckedListBoxItem(value, state))
            Return Count - 1
        End Function
        Public Overloads Function Add(value As Object, description As String) As Integer
            MyBase.Add(New CheckedListBoxItem(value, description))
            Return Count - 1
        End Function
        Public Overloads Function Add(value As Object, description As String, state As CheckState, enabled As Boolean) As Integer
            MyBase.Add(New CheckedListBoxItem(value, description, state, enabled))
            Return Count - 1
        End Function
        Public Overloads Sub AddRange(items As CheckedListBoxItem())
            MyBase.AddRange(items)
        End Sub
        Public Overloads Sub AddRange(items As Object())
            MyBase.AddRange(items)
        End Sub
        Public Function GetCheckedValues() As List(Of Object)
            Return Me.Where(Function(i) i.CheckState = CheckState.Checked).Select(Function(i) i.Value).ToList()
        End Function
    End Class

End Namespace

Namespace DevExpress.Data
    Public Enum ColumnSortOrder
        None = 0
        Ascending
        Descending
    End Enum
End Namespace

Namespace DevExpress.XtraEditors.Mask
    Public Enum MaskType
        None = 0
        DateTime
        DateTimeAdvancingCaret
        Numeric
        RegEx
        SimpleMaskManager
        Regular
        Simple
        TimeSpan
        Custom
    End Enum
    Public Enum AutoCompleteType
        [Default] = 0
        None
        Strong
        Optimistic
    End Enum
    Public Class MaskProperties
        Friend Event Changed As EventHandler
        Private _type As MaskType, _mask As String = ""
        Public Property MaskType As MaskType
            Get
                Return _type
            End Get
            Set(v As MaskType)
                _type = v : RaiseEvent Changed(Me, EventArgs.Empty)
            End Set
        End Property
        Public Property EditMask As String
            Get
                Return _mask
            End Get
            Set(v As String)
                _mask = If(v, "") : RaiseEvent Changed(Me, EventArgs.Empty)
            End Set
        End Property
        Public Property UseMaskAsDisplayFormat As Boolean
        Public Property IgnoreMaskBlank As Boolean = True
        Public Property SaveLiteral As Boolean = True
        Public Property ShowPlaceHolders As Boolean = True
        Public Property PlaceHolder As Char = "_"c
        Public Property BeepOnError As Boolean
        Public Property AutoComplete As AutoCompleteType
        Public Property Culture As Globalization.CultureInfo
        ''' <summary>True when a key may enter a numeric mask (digits, sign, separator, control keys).</summary>
        Public Function AcceptsChar(c As Char) As Boolean
            ' In this stub only Numeric masks filter keys, and EditMask is never read, so every
            ' other mask type accepts any character. DevExpress instead enforces the edit mask for
            ' each mask type.
            If _type <> MaskType.Numeric Then Return True
            If Char.IsControl(c) OrElse Char.IsDigit(c) Then Return True
            Dim nf = Globalization.CultureInfo.CurrentCulture.NumberFormat
            Return c = "-"c OrElse nf.NumberDecimalSeparator.Contains(c) OrElse nf.NumberGroupSeparator.Contains(c) OrElse c = "."c
        End Function
    End Class
End Namespace
