' Replaces DevExpress: DevExpress.XtraEditors editors (BaseControl, BaseEdit and the editors built on it) over System.Windows.Forms controls.
Imports System.Drawing
Imports System.ComponentModel
Imports DevExpress.Utils
Imports DevExpress.LookAndFeel
Imports DevExpress.XtraEditors.Controls
Imports DevExpress.XtraEditors.Repository
Imports DevExpress.XtraEditors.Mask

Namespace DevExpress.XtraEditors

    Public Enum ImageLocation
        [Default] = 0
        TopLeft
        TopCenter
        TopRight
        MiddleLeft
        MiddleCenter
        MiddleRight
        BottomLeft
        BottomCenter
        BottomRight
    End Enum
    Public Enum LabelAutoSizeMode
        [Default] = 0
        None
        Horizontal
        Vertical
    End Enum
    Public Enum LineLocation
        [Default] = 0
        Top
        Bottom
        Left
        Right
        Center
    End Enum
    Public Enum LineOrientation
        [Default] = 0
        Horizontal
        Vertical
    End Enum
    Public Enum SplitFixedPanel
        None = 0
        Panel1
        Panel2
    End Enum
    Public Enum SplitPanelVisibility
        Both = 0
        Panel1
        Panel2
    End Enum

    Friend NotInheritable Class DxShared
        Friend Shared ReadOnly Tips As New ToolTip()
        Friend Shared ReadOnly Errors As New ErrorProvider() With {.BlinkStyle = ErrorBlinkStyle.NeverBlink}
        Friend Shared Function ToIcon(t As ToolTipIconType) As ToolTipIcon
            Select Case t
                Case ToolTipIconType.Information, ToolTipIconType.Asterisk : Return ToolTipIcon.Info
                Case ToolTipIconType.Warning, ToolTipIconType.Exclamation : Return ToolTipIcon.Warning
                Case ToolTipIconType.Error, ToolTipIconType.Hand : Return ToolTipIcon.Error
                Case Else : Return ToolTipIcon.None
            End Select
        End Function
    End Class

    Public Interface IStyleController
        ReadOnly Property Appearance As AppearanceObject
    End Interface

    ''' <summary>Base of the DevExpress controls: tooltips, look and feel, menu manager.</summary>
    Public Class BaseControl
        Inherits Control
        Implements ISupportInitialize
        Private _tip As String = "", _tipTitle As String = "", _superTip As SuperToolTip
        Private _init As Integer
        Public Sub New()
            SetStyle(ControlStyles.SupportsTransparentBackColor Or ControlStyles.ResizeRedraw Or ControlStyles.OptimizedDoubleBuffer, True)
        End Sub
        Public Property ToolTip As String
            Get
                Return _tip
            End Get
            Set(v As String)
                _tip = If(v, "") : ApplyToolTip()
            End Set
        End Property
        Public Property ToolTipTitle As String
            Get
                Return _tipTitle
            End Get
            Set(v As String)
                _tipTitle = If(v, "") : ApplyToolTip()
            End Set
        End Property
        Public Property ToolTipIconType As ToolTipIconType
        Public Property SuperTip As SuperToolTip
            Get
                Return _superTip
            End Get
            Set(v As SuperToolTip)
                _superTip = v : ApplyToolTip()
            End Set
        End Property
        Public Property ToolTipAnchor As ToolTipAnchor
        Public Property AllowHtmlTextInToolTip As DefaultBoolean
        Public Property ToolTipController As ToolTipController
        Public Property MenuManager As Object
        ''' <summary>
        ''' Nothing in these editors reads this UserLookAndFeel, so skins and paint styles have no
        ''' effect here, unlike DevExpress, where LookAndFeel decides how the control is painted.
        ''' </summary>
        Public ReadOnly Property LookAndFeel As New UserLookAndFeel()
        ''' <summary>
        ''' Only stored: in DevExpress an assigned StyleController supplies the editor's appearance
        ''' and border settings, which this stub never applies.
        ''' </summary>
        Public Property StyleController As Object
        ''' <summary>The tooltip text shown (ToolTip, else the super tooltip's text).</summary>
        Public Function GetToolTipText() As String
            If _tip <> "" Then Return _tip
            If _superTip IsNot Nothing Then Return _superTip.GetBody()
            Return ""
        End Function
        ''' <summary>
        ''' Only the text from GetToolTipText reaches the shared WinForms ToolTip, so ToolTipTitle,
        ''' ToolTipIconType, ToolTipAnchor, AllowHtmlTextInToolTip and ToolTipController change
        ''' nothing on screen in this stub, whereas DevExpress shows the title and icon and can
        ''' render HTML tooltips.
        ''' </summary>
        Protected Sub ApplyToolTip()
            Dim t = GetToolTipText()
            DxShared.Tips.SetToolTip(Me, t)
            For Each c As Control In Controls
                DxShared.Tips.SetToolTip(c, t)
            Next
        End Sub
        Protected Overrides Sub OnControlAdded(e As ControlEventArgs)
            MyBase.OnControlAdded(e)
            If GetToolTipText() <> "" Then DxShared.Tips.SetToolTip(e.Control, GetToolTipText())
        End Sub
        Public Overridable Sub BeginInit() Implements ISupportInitialize.BeginInit
            _init += 1
        End Sub
        Public Overridable Sub EndInit() Implements ISupportInitialize.EndInit
            If _init > 0 Then _init -= 1
        End Sub
        Protected ReadOnly Property IsInitializing As Boolean
            Get
                Return _init > 0
            End Get
        End Property
    End Class

    ''' <summary>A BaseControl with an Appearance applied to its colours and font.</summary>
    Public Class BaseStyleControl
        Inherits BaseControl
        Private _border As BorderStyles
        Public Sub New()
            AddHandler Appearance.Changed, AddressOf OnAppearanceChanged
        End Sub
        Public ReadOnly Property Appearance As New AppearanceObject()
        Public Property BorderStyle As BorderStyles
            Get
                Return _border
            End Get
            Set(v As BorderStyles)
                _border = v : Invalidate()
            End Set
        End Property
        Protected Overridable Sub OnAppearanceChanged(sender As Object, e As EventArgs)
            Appearance.ApplyTo(Me)
            Invalidate()
        End Sub
    End Class

    ''' <summary>Base of the editors: EditValue with EditValueChanging/EditValueChanged, hosting one WinForms control.</summary>
    Public Class BaseEdit
        Inherits BaseControl
        Public Event EditValueChanged As EventHandler
        Public Event EditValueChanging As ChangingEventHandler
        Public Event Modified As EventHandler
        Public Event CustomDisplayText As CustomDisplayTextEventHandler
        Private _props As RepositoryItem
        Private _value As Object, _old As Object
        Private _inner As Control
        Private _sync As Integer
        Private _errorText As String = ""
        Private _tabStop As Boolean = True

        Public Sub New()
            _props = CreateRepositoryItem()
            _props.OwnerEdit = Me
            AddHandler _props.PropertiesChanged, AddressOf OnPropertiesChangedHandler
            SetStyle(ControlStyles.Selectable, False)
            MyBase.TabStop = False
            Size = New Size(100, 20)
        End Sub
        Protected Overridable Function CreateRepositoryItem() As RepositoryItem
            Return New RepositoryItem()
        End Function
        <Browsable(False)>
        Public ReadOnly Property Properties As RepositoryItem
            Get
                Return _props
            End Get
        End Property
        Public Overridable ReadOnly Property EditorTypeName As String
            Get
                Return _props.EditorTypeName
            End Get
        End Property
        Private Sub OnPropertiesChangedHandler(sender As Object, e As EventArgs)
            OnPropertiesChanged()
        End Sub
        ''' <summary>Called when a repository setting changes: refresh the hosted control.</summary>
        Protected Overridable Sub OnPropertiesChanged()
            If _inner IsNot Nothing Then
                _inner.Enabled = _props.Enabled
                If _props.ReadOnly Then
                    _props.AppearanceReadOnly.ApplyTo(_inner)
                End If
                _props.Appearance.ApplyTo(_inner)
            End If
            RefreshDisplay()
        End Sub
        Public Overrides Sub EndInit()
            MyBase.EndInit()
            OnPropertiesChanged()
        End Sub

        ' ---- hosted control ----
        Protected ReadOnly Property InnerControl As Control
            Get
                Return _inner
            End Get
        End Property
        Protected Sub SetInnerControl(c As Control)
            If _inner IsNot Nothing Then
                UnhookInner(_inner)
                Controls.Remove(_inner)
            End If
            _inner = c
            If c Is Nothing Then Return
            c.Dock = DockStyle.Fill
            c.TabStop = _tabStop
            c.Font = Font
            HookInner(c)
            Controls.Add(c)
            c.BringToFront()
            ApplyToolTip()
        End Sub
        Protected Sub HookInner(c As Control)
            AddHandler c.KeyDown, AddressOf Inner_KeyDown
            AddHandler c.KeyUp, AddressOf Inner_KeyUp
            AddHandler c.KeyPress, AddressOf Inner_KeyPress
            AddHandler c.Click, AddressOf Inner_Click
            AddHandler c.DoubleClick, AddressOf Inner_DoubleClick
            AddHandler c.MouseDown, AddressOf Inner_MouseDown
            AddHandler c.MouseUp, AddressOf Inner_MouseUp
            AddHandler c.MouseEnter, AddressOf Inner_MouseEnter
            AddHandler c.MouseLeave, AddressOf Inner_MouseLeave
            AddHandler c.GotFocus, AddressOf Inner_GotFocus
            AddHandler c.LostFocus, AddressOf Inner_LostFocus
        End Sub
        Protected Sub UnhookInner(c As Control)
            RemoveHandler c.KeyDown, AddressOf Inner_KeyDown
            RemoveHandler c.KeyUp, AddressOf Inner_KeyUp
            RemoveHandler c.KeyPress, AddressOf Inner_KeyPress
            RemoveHandler c.Click, AddressOf Inner_Click
            RemoveHandler c.DoubleClick, AddressOf Inner_DoubleClick
            RemoveHandler c.MouseDown, AddressOf Inner_MouseDown
            RemoveHandler c.MouseUp, AddressOf Inner_MouseUp
            RemoveHandler c.MouseEnter, AddressOf Inner_MouseEnter
            RemoveHandler c.MouseLeave, AddressOf Inner_MouseLeave
            RemoveHandler c.GotFocus, AddressOf Inner_GotFocus
            RemoveHandler c.LostFocus, AddressOf Inner_LostFocus
        End Sub
        Private Sub Inner_KeyDown(sender As Object, e As KeyEventArgs)
            OnKeyDown(e)
            If Not e.Handled AndAlso e.KeyCode = Keys.Enter AndAlso EnterMoveNextControl AndAlso Not e.Alt AndAlso Not e.Control Then
                If Parent IsNot Nothing Then Parent.SelectNextControl(Me, Not e.Shift, True, True, True)
                e.Handled = True
            End If
        End Sub
        Private Sub Inner_KeyUp(sender As Object, e As KeyEventArgs)
            OnKeyUp(e)
        End Sub
        Private Sub Inner_KeyPress(sender As Object, e As KeyPressEventArgs)
            OnKeyPress(e)
        End Sub
        Private Sub Inner_Click(sender As Object, e As EventArgs)
            OnClick(e)
            _props.RaiseClick(Me, e)
        End Sub
        Private Sub Inner_DoubleClick(sender As Object, e As EventArgs)
            OnDoubleClick(e)
        End Sub
        Private Sub Inner_MouseDown(sender As Object, e As MouseEventArgs)
            OnMouseDown(TranslateMouse(sender, e))
        End Sub
        Private Sub Inner_MouseUp(sender As Object, e As MouseEventArgs)
            OnMouseUp(TranslateMouse(sender, e))
        End Sub
        Private Sub Inner_MouseEnter(sender As Object, e As EventArgs)
            OnMouseEnter(e)
        End Sub
        Private Sub Inner_MouseLeave(sender As Object, e As EventArgs)
            OnMouseLeave(e)
        End Sub
        Private Sub Inner_GotFocus(sender As Object, e As EventArgs)
            OnGotFocus(e)
        End Sub
        Private Sub Inner_LostFocus(sender As Object, e As EventArgs)
            OnLostFocus(e)
        End Sub
        Private Function TranslateMouse(sender As Object, e As MouseEventArgs) As MouseEventArgs
            Dim c = TryCast(sender, Control)
            If c Is Nothing OrElse c Is Me Then Return e
            Dim p = PointToClient(c.PointToScreen(e.Location))
            Return New MouseEventArgs(e.Button, e.Clicks, p.X, p.Y, e.Delta)
        End Function
        Protected Overrides Sub OnGotFocus(e As EventArgs)
            MyBase.OnGotFocus(e)
            If _inner IsNot Nothing AndAlso Not _inner.ContainsFocus AndAlso _inner.CanFocus Then _inner.Focus()
        End Sub
        Public Overrides ReadOnly Property Focused As Boolean
            Get
                Return ContainsFocus
            End Get
        End Property
        Public Shadows Function Focus() As Boolean
            If _inner IsNot Nothing AndAlso _inner.CanFocus Then Return _inner.Focus()
            Return MyBase.Focus()
        End Function
        Public Shadows Sub [Select]()
            If _inner IsNot Nothing Then _inner.Select() Else MyBase.Select()
        End Sub
        Public Shadows Property TabStop As Boolean
            Get
                Return _tabStop
            End Get
            Set(v As Boolean)
                _tabStop = v
                If _inner IsNot Nothing Then _inner.TabStop = v
            End Set
        End Property
        Protected Overrides Sub OnFontChanged(e As EventArgs)
            MyBase.OnFontChanged(e)
            If _inner IsNot Nothing Then _inner.Font = Font
        End Sub
        Protected Overrides Sub OnEnabledChanged(e As EventArgs)
            MyBase.OnEnabledChanged(e)
            Invalidate()
        End Sub
        Protected Overrides Sub OnBackColorChanged(e As EventArgs)
            MyBase.OnBackColorChanged(e)
            If _inner IsNot Nothing Then
                Try
                    _inner.BackColor = BackColor
                Catch ex As ArgumentException
                End Try
            End If
        End Sub
        Protected Overrides Sub OnForeColorChanged(e As EventArgs)
            MyBase.OnForeColorChanged(e)
            If _inner IsNot Nothing Then _inner.ForeColor = ForeColor
        End Sub

        ' ---- value ----
        Protected ReadOnly Property IsSyncing As Boolean
            Get
                Return _sync > 0
            End Get
        End Property
        ''' <summary>Runs an update of the hosted control without it feeding back into EditValue.</summary>
        Protected Sub Sync(a As Action)
            _sync += 1
            Try
                a()
            Finally
                _sync -= 1
            End Try
        End Sub
        <Bindable(True)>
        Public Overridable Property EditValue As Object
            Get
                Return _value
            End Get
            Set(v As Object)
                SetEditValue(v)
            End Set
        End Property
        Public ReadOnly Property OldEditValue As Object
            Get
                Return _old
            End Get
        End Property
        ''' <summary>Converts a value given to EditValue to the editor's own form (e.g. SpinEdit: Decimal).</summary>
        Protected Overridable Function NormalizeEditValue(v As Object) As Object
            Return v
        End Function
        Protected Overridable Function EditValuesEqual(a As Object, b As Object) As Boolean
            If a Is Nothing Then Return b Is Nothing
            If b Is Nothing Then Return False
            Return a.Equals(b)
        End Function
        ''' <summary>Sets the value; raises EditValueChanging (may cancel) and EditValueChanged when it changes.</summary>
        Protected Function SetEditValue(v As Object) As Boolean
            v = NormalizeEditValue(v)
            If EditValuesEqual(_value, v) Then
                If Not (_value Is Nothing AndAlso v Is Nothing) Then _value = v
                RefreshDisplay()
                Return False
            End If
            Dim quiet = _props.IsLoading OrElse IsInitializing
            If Not quiet Then
                Dim ce As New ChangingEventArgs(_value, v)
                OnEditValueChanging(ce)
                If ce.Cancel Then
                    RefreshDisplay()
                    Return False
                End If
                v = ce.NewValue
            End If
            _old = _value
            _value = v
            OnEditValueChangedCore()
            RefreshDisplay()
            If Not quiet Then
                OnEditValueChanged()
                MyBase.OnTextChanged(EventArgs.Empty)
            End If
            Return True
        End Function
        Protected Overridable Sub OnEditValueChanging(e As ChangingEventArgs)
            RaiseEvent EditValueChanging(Me, e)
            _props.RaiseEditValueChanging(Me, e)
        End Sub
        ''' <summary>Editor-specific work right after the value changed, before EditValueChanged is raised.</summary>
        Protected Overridable Sub OnEditValueChangedCore()
        End Sub
        Protected Overridable Sub OnEditValueChanged()
            IsModified = True
            RaiseEvent EditValueChanged(Me, EventArgs.Empty)
            _props.RaiseEditValueChanged(Me, EventArgs.Empty)
        End Sub
        ''' <summary>Shows the current value in the hosted control.</summary>
        Protected Overridable Sub RefreshDisplay()
        End Sub
        Public Overridable Function GetDisplayText() As String
            Dim t = _props.GetDisplayText(_value)
            Dim e As New CustomDisplayTextEventArgs(_value, t)
            RaiseEvent CustomDisplayText(Me, e)
            Return e.DisplayText
        End Function
        Public Overrides Property Text As String
            Get
                Return GetDisplayText()
            End Get
            Set(v As String)
                EditValue = v
            End Set
        End Property
        Public Property IsModified As Boolean
        Public Property EnterMoveNextControl As Boolean
        Public Property AutoSizeInLayoutControl As Boolean
        Public Property InplaceType As Integer
        Public Property [ReadOnly] As Boolean
            Get
                Return _props.ReadOnly
            End Get
            Set(v As Boolean)
                _props.ReadOnly = v
            End Set
        End Property
        ''' <summary>
        ''' The error goes to one shared WinForms ErrorProvider, which places a non-blinking icon
        ''' beside the control, whereas DevExpress draws the error icon inside the editor's own box.
        ''' </summary>
        Public Property ErrorText As String
            Get
                Return _errorText
            End Get
            Set(v As String)
                _errorText = If(v, "")
                DxShared.Errors.SetIconAlignment(Me, ErrorIconAlignment)
                DxShared.Errors.SetError(Me, _errorText)
            End Set
        End Property
        Public Property ErrorIconAlignment As ErrorIconAlignment = ErrorIconAlignment.MiddleRight
        ''' <summary>
        ''' Only stored: the ErrorProvider keeps its default icon, whereas in DevExpress the image
        ''' set here replaces the standard error icon.
        ''' </summary>
        Public Property ErrorIcon As Image
        Public Function DoValidate() As Boolean
            Dim e As New CancelEventArgs()
            OnValidating(e)
            If Not e.Cancel Then OnValidated(EventArgs.Empty)
            Return Not e.Cancel
        End Function
        Public Overridable Sub Reset()
            EditValue = Nothing
        End Sub
        ''' <summary>
        ''' Only raises this editor's KeyDown handlers and never delivers the key to the hosted
        ''' control, so no character is typed, unlike DevExpress, where SendKey makes the editor
        ''' process the key as if it were pressed.
        ''' </summary>
        Public Sub SendKey(e As KeyEventArgs)
            OnKeyDown(e)
        End Sub
        Public Overridable Sub SelectAll()
        End Sub
        Public ReadOnly Property IsEditorActive As Boolean
            Get
                Return ContainsFocus
            End Get
        End Property
        Public Sub ForceInitialize()
            _props.ForceInitialize()
            RefreshDisplay()
        End Sub
        Public Sub RefreshEditValue()
            RefreshDisplay()
        End Sub
        Protected Overrides Sub Dispose(disposing As Boolean)
            If disposing Then RemoveHandler _props.PropertiesChanged, AddressOf OnPropertiesChangedHandler
            MyBase.Dispose(disposing)
        End Sub
    End Class

    ''' <summary>Single-line text editor over a TextBox (or, for drop-down editors, a ComboBox).</summary>
    Public Class TextEdit
        Inherits BaseEdit
        Public Sub New()
            SetInnerControl(CreateTextControl())
            HookText()
            RefreshDisplay()
        End Sub
        Protected Overrides Function CreateRepositoryItem() As RepositoryItem
            Return New RepositoryItemTextEdit()
        End Function
        Public Shadows ReadOnly Property Properties As RepositoryItemTextEdit
            Get
                Return CType(MyBase.Properties, RepositoryItemTextEdit)
            End Get
        End Property
        Protected Overridable Function CreateTextControl() As Control
            Return New TextBox() With {.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle}
        End Function
        ''' <summary>The control that holds the text.</summary>
        Public ReadOnly Property MaskBox As Control
            Get
                ' This is the hosted control as it stands: a ComboBox for drop-down editors and a
                ' read-only TextBox for popup container editors, whereas DevExpress MaskBox is
                ' always a TextBox-derived mask box.
                Return TextHost
            End Get
        End Property
        Protected Overridable ReadOnly Property TextHost As Control
            Get
                Return InnerControl
            End Get
        End Property
        Private Sub HookText()
            Dim c = TextHost
            If c Is Nothing Then Return
            AddHandler c.TextChanged, AddressOf Host_TextChanged
            AddHandler c.KeyPress, AddressOf Host_KeyPress
            AddHandler c.Leave, AddressOf Host_Leave
        End Sub
        Private Sub Host_TextChanged(sender As Object, e As EventArgs)
            If IsSyncing Then Return
            OnUserTextChanged(TextHost.Text)
        End Sub
        ''' <summary>The user typed: by default the text becomes the value.</summary>
        Protected Overridable Sub OnUserTextChanged(text As String)
            If Properties.ReadOnly Then Return
            Sync(Sub() SetEditValue(text))
        End Sub
        Private Sub Host_KeyPress(sender As Object, e As KeyPressEventArgs)
            If e.Handled Then Return
            If Properties.ReadOnly OrElse Properties.TextEditStyle = TextEditStyles.DisableTextEditor Then
                If Not Char.IsControl(e.KeyChar) OrElse e.KeyChar = ChrW(8) Then e.Handled = True
                Return
            End If
            If Not Properties.Mask.AcceptsChar(e.KeyChar) Then e.Handled = True
        End Sub
        Private Sub Host_Leave(sender As Object, e As EventArgs)
            OnEditorLeave()
        End Sub
        Protected Overridable Sub OnEditorLeave()
            RefreshDisplay()
        End Sub
        Protected Overrides Sub RefreshDisplay()
            Dim c = TextHost
            If c Is Nothing Then Return
            Dim t = GetDisplayText()
            If c.Text <> t AndAlso Not (IsSyncing AndAlso c.ContainsFocus) Then
                Sync(Sub() c.Text = t)
            End If
        End Sub
        Protected Overrides Sub OnPropertiesChanged()
            Dim tb = TryCast(TextHost, TextBox)
            If tb IsNot Nothing Then
                Dim p = Properties
                tb.MaxLength = If(p.MaxLength > 0, p.MaxLength, 32767)
                tb.UseSystemPasswordChar = p.UseSystemPasswordChar
                tb.PasswordChar = p.PasswordChar
                tb.ReadOnly = p.ReadOnly OrElse p.TextEditStyle = TextEditStyles.DisableTextEditor
                tb.CharacterCasing = p.CharacterCasing
                tb.TextAlign = p.Appearance.TextOptions.ToHorizontalAlignment()
                tb.Visible = p.TextEditStyle <> TextEditStyles.HideTextEditor
                If tb.ReadOnly AndAlso p.ReadOnly Then tb.BackColor = SystemColors.Control Else If Not p.Appearance.Options.UseBackColor Then tb.BackColor = SystemColors.Window
            End If
            MyBase.OnPropertiesChanged()
        End Sub
        Public Overrides Property Text As String
            Get
                Dim c = TextHost
                Return If(c Is Nothing, GetDisplayText(), c.Text)
            End Get
            Set(v As String)
                EditValue = v
            End Set
        End Property
        Private ReadOnly Property Box As TextBoxBase
            Get
                Return TryCast(TextHost, TextBoxBase)
            End Get
        End Property
        Private ReadOnly Property Combo As ComboBox
            Get
                Return TryCast(TextHost, ComboBox)
            End Get
        End Property
        Public Property SelectedText As String
            Get
                If Box IsNot Nothing Then Return Box.SelectedText
                If Combo IsNot Nothing Then Return Combo.SelectedText
                Return ""
            End Get
            Set(v As String)
                If Box IsNot Nothing Then Box.SelectedText = v
                If Combo IsNot Nothing Then Combo.SelectedText = v
            End Set
        End Property
        Public Property SelectionStart As Integer
            Get
                If Box IsNot Nothing Then Return Box.SelectionStart
                If Combo IsNot Nothing Then Return Combo.SelectionStart
                Return 0
            End Get
            Set(v As Integer)
                If Box IsNot Nothing Then Box.SelectionStart = v
                If Combo IsNot Nothing Then Combo.SelectionStart = v
            End Set
        End Property
        Public Property SelectionLength As Integer
            Get
                If Box IsNot Nothing Then Return Box.SelectionLength
                If Combo IsNot Nothing Then Return Combo.SelectionLength
                Return 0
            End Get
            Set(v As Integer)
                If Box IsNot Nothing Then Box.SelectionLength = v
                If Combo IsNot Nothing Then Combo.SelectionLength = v
            End Set
        End Property
        Public Overrides Sub SelectAll()
            If Box IsNot Nothing Then Box.SelectAll()
            If Combo IsNot Nothing Then Combo.SelectAll()
        End Sub
        Public Sub DeselectAll()
            If Box IsNot Nothing Then Box.DeselectAll()
            If Combo IsNot Nothing Then Combo.SelectionLength = 0
        End Sub
        Public Overloads Sub [Select](start As Integer, length As Integer)
            If Box IsNot Nothing Then Box.Select(start, length)
            If Combo IsNot Nothing Then Combo.Select(start, length)
        End Sub
        ''' <summary>
        ''' ScrollToCaret, Copy, Cut, Paste, Undo and CanUndo act only when the host is a
        ''' TextBoxBase, so on the ComboBox-hosted drop-down editors they do nothing and CanUndo is
        ''' False, whereas DevExpress supports them on every text editor.
        ''' </summary>
        Public Sub ScrollToCaret()
            If Box IsNot Nothing Then Box.ScrollToCaret()
        End Sub
        Public Sub Copy()
            If Box IsNot Nothing Then Box.Copy()
        End Sub
        Public Sub Cut()
            If Box IsNot Nothing Then Box.Cut()
        End Sub
        Public Sub Paste()
            If Box IsNot Nothing Then Box.Paste()
        End Sub
        Public Sub Undo()
            If Box IsNot Nothing Then Box.Undo()
        End Sub
        Public ReadOnly Property CanUndo As Boolean
            Get
                Return Box IsNot Nothing AndAlso Box.CanUndo
            End Get
        End Property
    End Class

    Public Class MemoEdit
        Inherits TextEdit
        Public Sub New()
            Size = New Size(100, 96)
        End Sub
        Protected Overrides Function CreateRepositoryItem() As RepositoryItem
            Return New RepositoryItemMemoEdit()
        End Function
        Public Shadows ReadOnly Property Properties As RepositoryItemMemoEdit
            Get
                Return CType(MyBase.Properties, RepositoryItemMemoEdit)
            End Get
        End Property
        Protected Overrides Function CreateTextControl() As Control
            Return New TextBox() With {.Multiline = True, .AcceptsReturn = True, .ScrollBars = ScrollBars.Vertical, .BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle}
        End Function
        Protected Overrides Sub OnPropertiesChanged()
            Dim tb = TryCast(TextHost, TextBox)
            If tb IsNot Nothing Then
                tb.ScrollBars = Properties.ScrollBars : tb.WordWrap = Properties.WordWrap
                tb.AcceptsReturn = Properties.AcceptsReturn : tb.AcceptsTab = Properties.AcceptsTab
            End If
            MyBase.OnPropertiesChanged()
        End Sub
        Public Property Lines As String()
            Get
                Return Text.Replace(vbCrLf, vbLf).Split(ControlChars.Lf)
            End Get
            Set(v As String())
                EditValue = String.Join(vbCrLf, If(v, New String() {}))
            End Set
        End Property
    End Class

    ''' <summary>A text editor with buttons (Properties.Buttons); clicking one raises ButtonPressed and ButtonClick.</summary>
    Public Class ButtonEdit
        Inherits TextEdit
        Public Event ButtonClick As ButtonPressedEventHandler
        Public Event ButtonPressed As ButtonPressedEventHandler
        Private ReadOnly _strip As New Panel() With {.Dock = DockStyle.Right, .Width = 0}
        Public Sub New()
            Controls.Add(_strip)
            _strip.SendToBack()
            BuildButtons()
        End Sub
        Protected Overrides Function CreateRepositoryItem() As RepositoryItem
            Return New RepositoryItemButtonEdit()
        End Function
        Public Shadows ReadOnly Property Properties As RepositoryItemButtonEdit
            Get
                Return CType(MyBase.Properties, RepositoryItemButtonEdit)
            End Get
        End Property
        ''' <summary>Buttons this editor shows in its strip (drop-down editors leave out the arrow their list draws).</summary>
        Protected Overridable Function GetStripButtons() As List(Of EditorButton)
            Return Properties.GetShownButtons()
        End Function
        Protected Overridable Sub BuildButtons()
            If _strip Is Nothing Then Return
            _strip.SuspendLayout()
            For Each c As Control In _strip.Controls.Cast(Of Control).ToList()
                c.Dispose()
            Next
            _strip.Controls.Clear()
            Dim w = 0
            For Each eb In GetStripButtons()
                ' Each editor button becomes a system-styled WinForms Button docked right in a
                ' strip, not a button drawn inside the editor as in DevExpress; its width comes
                ' from EditorButton.Width, else the caption width plus 8, else 18 pixels.
                Dim b As New Button() With {.Text = eb.GetDisplayCaption(), .Image = eb.Image, .Enabled = eb.Enabled, .TabStop = False,
                    .Width = If(eb.Width > 0, eb.Width, If(eb.Caption <> "", TextRenderer.MeasureText(eb.Caption, Font).Width + 8, 18)),
                    .Dock = DockStyle.Right, .Tag = eb, .FlatStyle = FlatStyle.System, .Margin = Padding.Empty, .Padding = Padding.Empty}
                If eb.ToolTip <> "" Then DxShared.Tips.SetToolTip(b, eb.ToolTip)
                AddHandler b.MouseDown, AddressOf StripButton_MouseDown
                AddHandler b.Click, AddressOf StripButton_Click
                _strip.Controls.Add(b)
                w += b.Width
            Next
            _strip.Width = w
            _strip.ResumeLayout()
        End Sub
        Private Sub StripButton_MouseDown(sender As Object, e As MouseEventArgs)
            If e.Button = MouseButtons.Left Then OnButtonPressed(CType(CType(sender, Control).Tag, EditorButton))
        End Sub
        Private Sub StripButton_Click(sender As Object, e As EventArgs)
            OnClickButton(CType(CType(sender, Control).Tag, EditorButton))
        End Sub
        Protected Overridable Sub OnButtonPressed(b As EditorButton)
            Dim e As New ButtonPressedEventArgs(b)
            RaiseEvent ButtonPressed(Me, e)
            Properties.RaiseButtonPressed(Me, e)
        End Sub
        Protected Overridable Sub OnClickButton(b As EditorButton)
            Dim e As New ButtonPressedEventArgs(b)
            RaiseEvent ButtonClick(Me, e)
            Properties.RaiseButtonClick(Me, e)
        End Sub
        ''' <summary>Acts as if the user clicked the button.</summary>
        Public Sub PerformClick(button As EditorButton)
            If button Is Nothing Then Return
            OnButtonPressed(button)
            OnClickButton(button)
        End Sub
        Protected Overrides Sub OnPropertiesChanged()
            BuildButtons()
            MyBase.OnPropertiesChanged()
        End Sub
    End Class

    Public Class BaseSpinEdit
        Inherits ButtonEdit
        Protected Overrides Function CreateRepositoryItem() As RepositoryItem
            Return New RepositoryItemBaseSpinEdit()
        End Function
        Public Shadows ReadOnly Property Properties As RepositoryItemBaseSpinEdit
            Get
                Return CType(MyBase.Properties, RepositoryItemBaseSpinEdit)
            End Get
        End Property
        Protected Overrides Function GetStripButtons() As List(Of EditorButton)
            Return New List(Of EditorButton) From {New EditorButton(ButtonPredefines.SpinDown) With {.Width = 16}, New EditorButton(ButtonPredefines.SpinUp) With {.Width = 16}}
        End Function
        Protected Overrides Sub OnClickButton(b As EditorButton)
            If Properties.ReadOnly Then Return
            DoSpin(b.Kind = ButtonPredefines.SpinUp)
        End Sub
        ''' <summary>
        ''' Left empty, so a spin button steps only once per click, whereas a DevExpress spin button
        ''' keeps stepping while it is held down.
        ''' </summary>
        Protected Overrides Sub OnButtonPressed(b As EditorButton)
        End Sub
        Protected Overridable Sub DoSpin(up As Boolean)
        End Sub
        Protected Overrides Sub OnKeyDown(e As KeyEventArgs)
            MyBase.OnKeyDown(e)
            If e.Handled OrElse Properties.ReadOnly Then Return
            If e.KeyCode = Keys.Up Then DoSpin(True) : e.Handled = True
            If e.KeyCode = Keys.Down Then DoSpin(False) : e.Handled = True
        End Sub
        Protected Overrides Sub OnMouseWheel(e As MouseEventArgs)
            MyBase.OnMouseWheel(e)
            If Properties.AllowMouseWheel AndAlso Not Properties.ReadOnly AndAlso e.Delta <> 0 Then DoSpin(e.Delta > 0)
        End Sub
    End Class

    ''' <summary>Numeric editor: EditValue and Value are Decimal, kept within MinValue..MaxValue, stepped by Increment.</summary>
    Public Class SpinEdit
        Inherits BaseSpinEdit
        Public Sub New()
            MyBase.EditValue = 0D
        End Sub
        Protected Overrides Function CreateRepositoryItem() As RepositoryItem
            Return New RepositoryItemSpinEdit()
        End Function
        Public Shadows ReadOnly Property Properties As RepositoryItemSpinEdit
            Get
                Return CType(MyBase.Properties, RepositoryItemSpinEdit)
            End Get
        End Property
        Protected Overrides Function NormalizeEditValue(v As Object) As Object
            If v Is Nothing OrElse IsDBNull(v) Then Return If(Properties.AllowNullInput = DefaultBoolean.True, Nothing, CObj(Properties.CheckValue(0D)))
            Dim d As Decimal
            If TypeOf v Is String Then
                If Not Decimal.TryParse(CStr(v), Globalization.NumberStyles.Any, Globalization.CultureInfo.CurrentCulture, d) AndAlso
                   Not Decimal.TryParse(CStr(v), Globalization.NumberStyles.Any, Globalization.CultureInfo.InvariantCulture, d) Then
                    Return If(MyBase.EditValue, 0D)
                End If
            Else
                Try
                    d = Convert.ToDecimal(v)
                Catch ex As Exception
                    Return If(MyBase.EditValue, 0D)
                End Try
            End If
            If IsSyncing Then Return d
            Return Properties.CheckValue(d)
        End Function
        Public Property Value As Decimal
            Get
                Dim v = EditValue
                If v Is Nothing OrElse IsDBNull(v) Then Return 0D
                Return Convert.ToDecimal(v)
            End Get
            Set(v As Decimal)
                EditValue = v
            End Set
        End Property
        Protected Overrides Sub OnUserTextChanged(text As String)
            If Properties.ReadOnly Then Return
            Dim d As Decimal
            If Decimal.TryParse(text, d) Then Sync(Sub() SetEditValue(d))
        End Sub
        Protected Overrides Sub OnEditorLeave()
            Dim v = Properties.CheckValue(Value)
            If v <> Value Then EditValue = v
            MyBase.OnEditorLeave()
        End Sub
        Protected Overrides Sub DoSpin(up As Boolean)
            Dim inc = If(Properties.Increment = 0D, 1D, Properties.Increment)
            Value = Properties.CheckValue(Value + If(up, inc, -inc))
        End Sub
        Protected Overrides Sub OnPropertiesChanged()
            If EditValue IsNot Nothing AndAlso Not IsInitializing AndAlso Not Properties.IsLoading Then
                Dim v = Properties.CheckValue(Value)
                If v <> Value Then EditValue = v
            End If
            MyBase.OnPropertiesChanged()
        End Sub
        Public Overrides Function GetDisplayText() As String
            Dim v = EditValue
            If v Is Nothing Then Return ""
            If Properties.DisplayFormat.FormatString <> "" Then Return Properties.DisplayFormat.GetDisplayText(v)
            If Properties.Mask.EditMask <> "" AndAlso Properties.Mask.EditMask <> "d" Then
                Try
                    Return Convert.ToDecimal(v).ToString(Properties.Mask.EditMask)
                Catch ex As FormatException
                End Try
            End If
            Return Convert.ToDecimal(v).ToString("0.############")
        End Function
    End Class

    ''' <summary>Base of the drop-down editors: their text part is a ComboBox whose list is the popup.</summary>
    Public Class PopupBaseEdit
        Inherits ButtonEdit
        Public Event QueryPopUp As CancelEventHandler
        Public Event Popup As EventHandler
        Public Event CloseUp As CloseUpEventHandler
        Public Event Closed As EventHandler
        Protected Overrides Function CreateRepositoryItem() As RepositoryItem
            Return New RepositoryItemPopupBase()
        End Function
        Public Shadows ReadOnly Property Properties As RepositoryItemPopupBase
            Get
                Return CType(MyBase.Properties, RepositoryItemPopupBase)
            End Get
        End Property
        Protected Overrides Function CreateTextControl() As Control
            Dim cb As New ComboBox() With {.DropDownStyle = ComboBoxStyle.DropDown, .IntegralHeight = False, .FlatStyle = FlatStyle.Standard}
            AddHandler cb.DropDown, AddressOf Combo_DropDown
            AddHandler cb.DropDownClosed, AddressOf Combo_DropDownClosed
            AddHandler cb.SelectionChangeCommitted, AddressOf Combo_Committed
            Return cb
        End Function
        Protected ReadOnly Property ListBox As ComboBox
            Get
                Return TryCast(TextHost, ComboBox)
            End Get
        End Property
        Protected Overrides Function GetStripButtons() As List(Of EditorButton)
            Return Properties.GetShownButtons().Where(Function(b) b.Kind <> ButtonPredefines.Combo AndAlso b.Kind <> ButtonPredefines.DropDown AndAlso b.Kind <> ButtonPredefines.Down).ToList()
        End Function
        Private Sub Combo_DropDown(sender As Object, e As EventArgs)
            Dim ce As New CancelEventArgs()
            RaiseEvent QueryPopUp(Me, ce)
            If ce.Cancel Then
                ListBox.DroppedDown = False
                Return
            End If
            RaiseEvent Popup(Me, EventArgs.Empty)
            Properties.RaisePopup(Me)
        End Sub
        Private Sub Combo_DropDownClosed(sender As Object, e As EventArgs)
            ' The CloseUpEventArgs is dropped once the event returns, so a handler that changes
            ' e.Value or clears e.AcceptValue has no effect here, unlike DevExpress, where the
            ' value accepted in CloseUp becomes the EditValue.
            RaiseEvent CloseUp(Me, New CloseUpEventArgs(EditValue, True))
            RaiseEvent Closed(Me, EventArgs.Empty)
            Properties.RaiseClosed(Me)
        End Sub
        Private Sub Combo_Committed(sender As Object, e As EventArgs)
            If IsSyncing OrElse Properties.ReadOnly Then Return
            OnListIndexChosen(ListBox.SelectedIndex)
        End Sub
        ''' <summary>The user picked the list entry at that index.</summary>
        Protected Overridable Sub OnListIndexChosen(index As Integer)
        End Sub
        Public Sub ShowPopup()
            If ListBox IsNot Nothing AndAlso ListBox.IsHandleCreated Then ListBox.DroppedDown = True
        End Sub
        Public Sub ClosePopup()
            If ListBox IsNot Nothing AndAlso ListBox.IsHandleCreated Then ListBox.DroppedDown = False
        End Sub
        Public Sub CancelPopup()
            ClosePopup()
        End Sub
        Public ReadOnly Property IsPopupOpen As Boolean
            Get
                Return ListBox IsNot Nothing AndAlso ListBox.IsHandleCreated AndAlso ListBox.DroppedDown
            End Get
        End Property
        Protected Overrides Sub OnPropertiesChanged()
            Dim cb = ListBox
            If cb IsNot Nothing Then
                cb.Enabled = Properties.Enabled AndAlso Not Properties.ReadOnly
                cb.MaxDropDownItems = Math.Max(1, Math.Min(100, DropDownRowsOf()))
            End If
            MyBase.OnPropertiesChanged()
        End Sub
        Protected Overridable Function DropDownRowsOf() As Integer
            Return 7
        End Function
        ''' <summary>Puts these texts in the drop-down list and selects one.</summary>
        Protected Sub FillList(texts As IEnumerable(Of String), selected As Integer)
            Dim cb = ListBox
            If cb Is Nothing Then Return
            Sync(Sub()
                     Dim arr = texts.Select(Function(t) CObj(If(t, ""))).ToArray()
                     Dim same = arr.Length = cb.Items.Count
                     If same Then
                         For i = 0 To arr.Length - 1
                             If CStr(cb.Items(i)) <> CStr(arr(i)) Then same = False : Exit For
                         Next
                     End If
                     If Not same Then
                         cb.BeginUpdate()
                         cb.Items.Clear()
                         cb.Items.AddRange(arr)
                         cb.EndUpdate()
                     End If
                 End Sub)
        End Sub
    End Class

    Public Class PopupBaseAutoSearchEdit
        Inherits PopupBaseEdit
        Protected Overrides Function CreateRepositoryItem() As RepositoryItem
            Return New RepositoryItemPopupBaseAutoSearchEdit()
        End Function
        Public Shadows ReadOnly Property Properties As RepositoryItemPopupBaseAutoSearchEdit
            Get
                Return CType(MyBase.Properties, RepositoryItemPopupBaseAutoSearchEdit)
            End Get
        End Property
        Protected Overrides Function DropDownRowsOf() As Integer
            Return Properties.DropDownRows
        End Function
    End Class

    ''' <summary>Editor with a list of items (Properties.Items); EditValue is the chosen item or the typed text.</summary>
    Public Class ComboBoxEdit
        Inherits PopupBaseAutoSearchEdit
        Public Event SelectedIndexChanged As EventHandler
        Public Event SelectedValueChanged As EventHandler
        Private _lastIndex As Integer = -1
        Protected Overrides Function CreateRepositoryItem() As RepositoryItem
            Return New RepositoryItemComboBox()
        End Function
        Public Shadows ReadOnly Property Properties As RepositoryItemComboBox
            Get
                Return CType(MyBase.Properties, RepositoryItemComboBox)
            End Get
        End Property
        Public Property SelectedIndex As Integer
            Get
                Return IndexOfValue(EditValue)
            End Get
            Set(v As Integer)
                If v < 0 OrElse v >= Properties.Items.Count Then
                    EditValue = Nothing
                Else
                    EditValue = Properties.Items(v)
                End If
            End Set
        End Property
        Public Property SelectedItem As Object
            Get
                Dim i = SelectedIndex
                Return If(i >= 0, Properties.Items(i), EditValue)
            End Get
            Set(v As Object)
                EditValue = v
            End Set
        End Property
        Private Function IndexOfValue(v As Object) As Integer
            If v Is Nothing Then Return -1
            Dim items = Properties.Items
            For i = 0 To items.Count - 1
                If Object.Equals(items(i), v) Then Return i
            Next
            If TypeOf v Is String Then
                For i = 0 To items.Count - 1
                    If items(i) IsNot Nothing AndAlso TypeOf items(i) IsNot String AndAlso items(i).ToString() = CStr(v) Then Return i
                Next
            End If
            Return -1
        End Function
        Protected Overrides Sub OnListIndexChosen(index As Integer)
            If index >= 0 AndAlso index < Properties.Items.Count Then Sync(Sub() SetEditValue(Properties.Items(index)))
        End Sub
        Protected Overrides Sub OnUserTextChanged(text As String)
            If Properties.ReadOnly OrElse Properties.TextEditStyle <> TextEditStyles.Standard Then Return
            Dim cb = ListBox
            If cb IsNot Nothing AndAlso cb.SelectedIndex >= 0 AndAlso cb.SelectedIndex < Properties.Items.Count AndAlso
               CStr(cb.Items(cb.SelectedIndex)) = text Then
                Dim ix = cb.SelectedIndex
                Sync(Sub() SetEditValue(Properties.Items(ix)))
                Return
            End If
            Sync(Sub() SetEditValue(text))
        End Sub
        Protected Overrides Sub OnEditValueChangedCore()
            ' Text already shows the new item when SelectedIndexChanged runs, as in DevExpress.
            RefreshDisplay()
            CheckIndexChanged()
        End Sub
        Private Sub CheckIndexChanged()
            Dim i = SelectedIndex
            If i <> _lastIndex Then
                _lastIndex = i
                If Not Properties.IsLoading AndAlso Not IsInitializing Then
                    RaiseEvent SelectedIndexChanged(Me, EventArgs.Empty)
                    RaiseEvent SelectedValueChanged(Me, EventArgs.Empty)
                    Properties.RaiseSelectedIndexChanged(Me, EventArgs.Empty)
                End If
            End If
        End Sub
        Protected Overrides Sub OnPropertiesChanged()
            FillList(Properties.Items.Cast(Of Object).Select(Function(o) Convert.ToString(o)), -1)
            Dim cb = ListBox
            If cb IsNot Nothing Then cb.Sorted = False
            MyBase.OnPropertiesChanged()
            CheckIndexChanged()
        End Sub
        Protected Overrides Sub RefreshDisplay()
            Dim cb = ListBox
            If cb Is Nothing Then Return
            Dim i = SelectedIndex
            Dim t = GetDisplayText()
            Dim typing = IsSyncing AndAlso cb.Focused
            Sync(Sub()
                     If cb.Items.Count <> Properties.Items.Count Then
                         cb.Items.Clear()
                         cb.Items.AddRange(Properties.Items.Cast(Of Object).Select(Function(o) CObj(Convert.ToString(o))).ToArray())
                     End If
                     If cb.SelectedIndex <> i Then cb.SelectedIndex = i
                     If cb.Text <> t AndAlso (Not typing OrElse i >= 0) Then cb.Text = t
                 End Sub)
        End Sub
    End Class

    ''' <summary>
    ''' Adds nothing to ComboBoxEdit, so no item images are drawn and EditValue is the chosen item
    ''' itself, whereas DevExpress ImageComboBoxEdit draws item images and sets EditValue to the
    ''' chosen ImageComboBoxItem's Value.
    ''' </summary>
    Public Class ImageComboBoxEdit
        Inherits ComboBoxEdit
    End Class

    Public Class LookUpEditBase
        Inherits PopupBaseAutoSearchEdit
        Protected Overrides Function CreateRepositoryItem() As RepositoryItem
            Return New RepositoryItemLookUpEditBase()
        End Function
        Public Shadows ReadOnly Property Properties As RepositoryItemLookUpEditBase
            Get
                Return CType(MyBase.Properties, RepositoryItemLookUpEditBase)
            End Get
        End Property
    End Class

    ''' <summary>Lookup over Properties.DataSource: EditValue is the ValueMember key, the text the DisplayMember of that row.</summary>
    Public Class LookUpEdit
        Inherits LookUpEditBase
        ''' <summary>
        ''' Never raised in this stub: typed text that matches no row's display text leaves
        ''' EditValue unchanged, whereas DevExpress raises ProcessNewValue for such text so a
        ''' handler can add the new value.
        ''' </summary>
        Public Event ProcessNewValue As ProcessNewValueEventHandler
        Private _rowsShown As IList = New ArrayList()
        Protected Overrides Function CreateRepositoryItem() As RepositoryItem
            Return New RepositoryItemLookUpEdit()
        End Function
        Public Shadows ReadOnly Property Properties As RepositoryItemLookUpEdit
            Get
                Return CType(MyBase.Properties, RepositoryItemLookUpEdit)
            End Get
        End Property
        ''' <summary>The data-source row of the current key (a DataRowView for tables), or Nothing.</summary>
        Public Function GetSelectedDataRow() As Object
            Return Properties.GetDataSourceRowByKeyValue(EditValue)
        End Function
        Public Function GetColumnValue(fieldName As String) As Object
            Return RepositoryItemLookUpEditBase.GetRowValue(GetSelectedDataRow(), fieldName)
        End Function
        Public Function GetColumnValue(column As LookUpColumnInfo) As Object
            Return GetColumnValue(column.FieldName)
        End Function
        Public Property ItemIndex As Integer
            Get
                Return Properties.FindRowIndexByKey(EditValue)
            End Get
            Set(v As Integer)
                Dim l = Properties.GetList()
                If v < 0 OrElse v >= l.Count Then
                    EditValue = Nothing
                Else
                    EditValue = RepositoryItemLookUpEditBase.GetRowValue(l(v), Properties.ValueMember)
                End If
            End Set
        End Property
        Public Overrides Property Text As String
            Get
                Return GetDisplayText()
            End Get
            Set(v As String)
                EditValue = Properties.GetKeyValueByDisplayValue(v)
            End Set
        End Property
        Protected Overrides Sub OnListIndexChosen(index As Integer)
            If index < 0 OrElse index >= _rowsShown.Count Then Return
            Dim key = RepositoryItemLookUpEditBase.GetRowValue(_rowsShown(index), Properties.ValueMember)
            Sync(Sub() SetEditValue(key))
        End Sub
        Protected Overrides Sub OnUserTextChanged(text As String)
            If Properties.ReadOnly Then Return
            Dim cb = ListBox
            If cb IsNot Nothing AndAlso cb.SelectedIndex >= 0 AndAlso cb.SelectedIndex < _rowsShown.Count AndAlso CStr(cb.Items(cb.SelectedIndex)) = text Then
                OnListIndexChosen(cb.SelectedIndex)
                Return
            End If
            If text = "" Then
                Sync(Sub() SetEditValue(Nothing))
                Return
            End If
            For i = 0 To _rowsShown.Count - 1
                If String.Equals(Convert.ToString(RepositoryItemLookUpEditBase.GetRowValue(_rowsShown(i), Properties.DisplayMember)), text, StringComparison.OrdinalIgnoreCase) Then
                    OnListIndexChosen(i)
                    Return
                End If
            Next
        End Sub
        Protected Overrides Sub OnEditorLeave()
            RefreshDisplay()
        End Sub
        ''' <summary>
        ''' The drop-down is a single-column ComboBox list holding each row's display text, whereas
        ''' DevExpress LookUpEdit opens a popup grid that shows the lookup columns with a header.
        ''' </summary>
        Protected Overrides Sub OnPropertiesChanged()
            _rowsShown = Properties.GetList()
            Dim dm = Properties.DisplayMember
            Dim texts As New List(Of String)
            For Each r In _rowsShown
                texts.Add(Properties.GetDisplayTextOfRow(r))
            Next
            FillList(texts, -1)
            MyBase.OnPropertiesChanged()
        End Sub
        Protected Overrides Sub RefreshDisplay()
            Dim cb = ListBox
            If cb Is Nothing Then Return
            Dim i = ItemIndex
            Dim t = GetDisplayText()
            Dim v = EditValue
            If t = "" AndAlso (v Is Nothing OrElse IsDBNull(v)) AndAlso Not cb.Focused Then t = Properties.NullText
            Sync(Sub()
                     If i < cb.Items.Count AndAlso cb.SelectedIndex <> i Then cb.SelectedIndex = i
                     If cb.Text <> t Then cb.Text = t
                 End Sub)
        End Sub
    End Class

    ''' <summary>Editor whose popup is a checked list; EditValue holds the checked values joined by the separator.</summary>
    Public Class PopupContainerEdit
        Inherits PopupBaseEdit
        Protected Overrides Function CreateRepositoryItem() As RepositoryItem
            Return New RepositoryItemPopupContainerEdit()
        End Function
        Public Shadows ReadOnly Property Properties As RepositoryItemPopupContainerEdit
            Get
                Return CType(MyBase.Properties, RepositoryItemPopupContainerEdit)
            End Get
        End Property
        ''' <summary>
        ''' The text box is read-only and no popup control is ever shown, because a button click
        ''' only raises ButtonPressed and ButtonClick; DevExpress PopupContainerEdit instead opens
        ''' the PopupContainerControl assigned to its properties.
        ''' </summary>
        Protected Overrides Function CreateTextControl() As Control
            Return New TextBox() With {.ReadOnly = True, .BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle, .BackColor = SystemColors.Window}
        End Function
        Protected Overrides Function GetStripButtons() As List(Of EditorButton)
            Return Properties.GetShownButtons()
        End Function
    End Class

    Public Class CheckedComboBoxEdit
        Inherits PopupContainerEdit
        Private _drop As ToolStripDropDown
        Protected Overrides Function CreateRepositoryItem() As RepositoryItem
            Return New RepositoryItemCheckedComboBoxEdit()
        End Function
        Public Shadows ReadOnly Property Properties As RepositoryItemCheckedComboBoxEdit
            Get
                Return CType(MyBase.Properties, RepositoryItemCheckedComboBoxEdit)
            End Get
        End Property
        Private ReadOnly Property Sep As String
            Get
                Return Properties.SeparatorChar & " "
            End Get
        End Property
        ''' <summary>Checks the items whose values the edit value lists.</summary>
        Protected Overrides Sub OnEditValueChangedCore()
            Dim parts = Convert.ToString(EditValue).Split(Properties.SeparatorChar).Select(Function(s) s.Trim()).ToList()
            Properties.Items.BeginUpdate()
            For Each it In Properties.Items
                it.CheckState = If(parts.Contains(Convert.ToString(it.Value).Trim()), CheckState.Checked, CheckState.Unchecked)
            Next
            Properties.Items.EndUpdate()
        End Sub
        Private Sub UpdateValueFromItems()
            Dim v = String.Join(Sep, Properties.Items.Where(Function(i) i.CheckState = CheckState.Checked).Select(Function(i) Convert.ToString(i.Value)))
            SetEditValue(If(v = "", Nothing, CObj(v)))
        End Sub
        Public Sub CheckAll()
            For Each it In Properties.Items
                it.CheckState = CheckState.Checked
            Next
            UpdateValueFromItems()
        End Sub
        Public Sub UnCheckAll()
            For Each it In Properties.Items
                it.CheckState = CheckState.Unchecked
            Next
            UpdateValueFromItems()
        End Sub
        Protected Overrides Sub OnClickButton(b As EditorButton)
            If Properties.ReadOnly Then Return
            If _drop IsNot Nothing Then _drop.Close() : _drop.Dispose()
            Dim lb As New CheckedListBox() With {.CheckOnClick = True, .IntegralHeight = False, .Width = Math.Max(Width, 120),
                                                 .Height = Math.Min(Properties.Items.Count, Properties.DropDownRows) * 18 + 6}
            For Each it In Properties.Items
                lb.Items.Add(it.ToString(), it.CheckState = CheckState.Checked)
            Next
            ' Each check is written to the item at once and then, through BeginInvoke, to
            ' EditValue, and the list has no select-all entry and no OK or Cancel buttons; the
            ' DevExpress popup offers those and applies the checks when it is closed with OK.
            AddHandler lb.ItemCheck, Sub(s, e)
                                         Properties.Items(e.Index).CheckState = e.NewValue
                                         Properties.RaiseItemCheck(Me, New Controls.ItemCheckEventArgs(e.Index, e.NewValue))
                                         BeginInvoke(New Action(AddressOf UpdateValueFromItems))
                                     End Sub
            _drop = New ToolStripDropDown() With {.AutoClose = True}
            _drop.Items.Add(New ToolStripControlHost(lb) With {.AutoSize = False, .Size = lb.Size})
            _drop.Show(Me, New Point(0, Height))
            MyBase.OnClickButton(b)
        End Sub
        Public Overrides Function GetDisplayText() As String
            Return Properties.GetDisplayText(EditValue)
        End Function
    End Class

    Public Class BaseCheckEdit
        Inherits BaseEdit
        Public Event CheckedChanged As EventHandler
        Public Event CheckStateChanged As EventHandler
        Private _lastState As CheckState = CheckState.Unchecked
        Protected Overrides Function CreateRepositoryItem() As RepositoryItem
            Return New RepositoryItemCheckEdit()
        End Function
        Public Shadows ReadOnly Property Properties As RepositoryItemCheckEdit
            Get
                Return CType(MyBase.Properties, RepositoryItemCheckEdit)
            End Get
        End Property
        Protected Overrides Sub OnEditValueChangedCore()
            Dim st = Properties.GetCheckState(EditValue)
            If st = _lastState Then Return
            _lastState = st
            If st = CheckState.Checked Then UncheckGroupSiblings()
            If Not Properties.IsLoading AndAlso Not IsInitializing Then
                RaiseEvent CheckedChanged(Me, EventArgs.Empty)
                RaiseEvent CheckStateChanged(Me, EventArgs.Empty)
                Properties.RaiseCheckedChanged(Me, EventArgs.Empty)
            End If
        End Sub
        ''' <summary>In a radio group (RadioGroupIndex >= 0), checking one edit unchecks the others of the same container.</summary>
        Private Sub UncheckGroupSiblings()
            Dim g = Properties.RadioGroupIndex
            If g < 0 OrElse Parent Is Nothing Then Return
            For Each c As Control In Parent.Controls
                Dim other = TryCast(c, BaseCheckEdit)
                If other IsNot Nothing AndAlso other IsNot Me AndAlso other.Properties.RadioGroupIndex = g AndAlso other.CheckState = CheckState.Checked Then
                    other.CheckState = CheckState.Unchecked
                End If
            Next
        End Sub
        Protected Overrides Sub OnParentChanged(e As EventArgs)
            MyBase.OnParentChanged(e)
            If CheckState = CheckState.Checked Then UncheckGroupSiblings()
        End Sub
        Public Property CheckState As CheckState
            Get
                Return Properties.GetCheckState(EditValue)
            End Get
            Set(v As CheckState)
                EditValue = Properties.GetValueByState(v)
            End Set
        End Property
        Public Property Checked As Boolean
            Get
                Return CheckState = CheckState.Checked
            End Get
            Set(v As Boolean)
                CheckState = If(v, CheckState.Checked, CheckState.Unchecked)
            End Set
        End Property
        ''' <summary>A click: toggles, except that a checked radio-group edit stays checked.</summary>
        Public Sub Toggle()
            If Properties.ReadOnly OrElse Not Enabled Then Return
            If Properties.RadioGroupIndex >= 0 OrElse IsRadioStyle Then
                If Not Checked Then Checked = True
                Return
            End If
            Select Case CheckState
                Case CheckState.Unchecked : CheckState = CheckState.Checked
                Case CheckState.Checked : CheckState = If(Properties.AllowGrayed, CheckState.Indeterminate, CheckState.Unchecked)
                Case Else : CheckState = CheckState.Unchecked
            End Select
        End Sub
        Protected ReadOnly Property IsRadioStyle As Boolean
            Get
                Dim s = Properties.CheckStyle
                Return s = CheckStyles.Radio OrElse s >= CheckStyles.Radio01
            End Get
        End Property
        Public Overrides Property Text As String
            Get
                Return Properties.Caption
            End Get
            Set(v As String)
                Properties.Caption = v
            End Set
        End Property
    End Class

    ''' <summary>Check box over a CheckBox (a RadioButton for the radio styles).</summary>
    Public Class CheckEdit
        Inherits BaseCheckEdit
        Public Sub New()
            MyBase.EditValue = False
            Size = New Size(75, 19)
            BuildInner()
        End Sub
        Private Sub BuildInner()
            Dim wantRadio = IsRadioStyle
            Dim cur = InnerControl
            If cur IsNot Nothing AndAlso (TypeOf cur Is RadioButton) = wantRadio Then Return
            Dim c As ButtonBase
            If wantRadio Then
                c = New RadioButton() With {.AutoCheck = False}
            Else
                c = New CheckBox() With {.AutoCheck = False, .ThreeState = True}
            End If
            c.TextAlign = ContentAlignment.MiddleLeft
            AddHandler c.Click, Sub(s, e) Toggle()
            SetInnerControl(c)
            If cur IsNot Nothing Then cur.Dispose()
            RefreshDisplay()
        End Sub
        Protected Overrides Sub OnPropertiesChanged()
            BuildInner()
            Dim c = TryCast(InnerControl, ButtonBase)
            If c IsNot Nothing Then
                c.Text = Properties.Caption
                c.Enabled = Properties.Enabled
                If Properties.Appearance.Options.UseTextOptions Then c.TextAlign = Properties.Appearance.TextOptions.ToContentAlignment()
            End If
            MyBase.OnPropertiesChanged()
        End Sub
        Protected Overrides Sub RefreshDisplay()
            Dim st = CheckState
            Sync(Sub()
                     Dim cb = TryCast(InnerControl, CheckBox)
                     If cb IsNot Nothing AndAlso cb.CheckState <> st Then cb.CheckState = st
                     Dim rb = TryCast(InnerControl, RadioButton)
                     If rb IsNot Nothing AndAlso rb.Checked <> (st = CheckState.Checked) Then rb.Checked = (st = CheckState.Checked)
                     If InnerControl IsNot Nothing AndAlso InnerControl.Text <> Properties.Caption Then InnerControl.Text = Properties.Caption
                 End Sub)
        End Sub
    End Class

    ''' <summary>Radio buttons for Properties.Items; EditValue is the value of the chosen item.</summary>
    Public Class RadioGroup
        Inherits BaseEdit
        Public Event SelectedIndexChanged As EventHandler
        Private _index As Integer = -1
        Private ReadOnly _panel As New Panel()
        Public Sub New()
            Size = New Size(100, 96)
            SetInnerControl(_panel)
        End Sub
        Protected Overrides Function CreateRepositoryItem() As RepositoryItem
            Return New RepositoryItemRadioGroup()
        End Function
        Public Shadows ReadOnly Property Properties As RepositoryItemRadioGroup
            Get
                Return CType(MyBase.Properties, RepositoryItemRadioGroup)
            End Get
        End Property
        Public Property SelectedIndex As Integer
            Get
                Return _index
            End Get
            Set(v As Integer)
                If v < -1 OrElse v >= Properties.Items.Count Then v = -1
                If v = _index Then Return
                Dim old = _index
                _index = v
                If Not SetEditValue(If(v < 0, Nothing, Properties.Items(v).Value)) Then
                    RefreshDisplay()
                    RaiseIndexChanged()
                End If
            End Set
        End Property
        Private _lastRaised As Integer = -1
        Private Sub RaiseIndexChanged()
            If _lastRaised = _index Then Return
            _lastRaised = _index
            If Properties.IsLoading OrElse IsInitializing Then Return
            RaiseEvent SelectedIndexChanged(Me, EventArgs.Empty)
            Properties.RaiseSelectedIndexChanged(Me, EventArgs.Empty)
        End Sub
        Protected Overrides Sub OnEditValueChangedCore()
            Dim items = Properties.Items
            If Not (_index >= 0 AndAlso _index < items.Count AndAlso Object.Equals(items(_index).Value, EditValue)) Then
                _index = items.GetItemIndexByValue(EditValue)
            End If
            RaiseIndexChanged()
        End Sub
        Protected Overrides Sub OnPropertiesChanged()
            BuildButtons()
            MyBase.OnPropertiesChanged()
        End Sub
        Private Sub BuildButtons()
            If _panel Is Nothing Then Return
            _panel.SuspendLayout()
            For Each c As Control In _panel.Controls.Cast(Of Control).ToList()
                c.Dispose()
            Next
            _panel.Controls.Clear()
            For i = 0 To Properties.Items.Count - 1
                Dim it = Properties.Items(i)
                Dim ix = i
                Dim rb As New RadioButton() With {.Text = it.Description, .AutoCheck = False, .Enabled = it.Enabled, .Tag = ix}
                AddHandler rb.Click, Sub(s, e)
                                         If Not Properties.ReadOnly Then SelectedIndex = ix
                                     End Sub
                AddHandler rb.KeyDown, Sub(s, e) OnKeyDown(e)
                _panel.Controls.Add(rb)
            Next
            _panel.ResumeLayout()
            LayoutButtons()
            RefreshDisplay()
        End Sub
        Private Sub LayoutButtons()
            If _panel Is Nothing Then Return
            Dim n = _panel.Controls.Count
            If n = 0 Then Return
            Dim cols = Properties.Columns
            If cols <= 0 Then cols = If(_panel.Width >= _panel.Height * 2 AndAlso n <= 4, n, 1)
            Dim rows = CInt(Math.Ceiling(n / cols))
            Dim w = Math.Max(1, _panel.ClientSize.Width \ cols), h = Math.Max(18, _panel.ClientSize.Height \ Math.Max(rows, 1))
            For i = 0 To n - 1
                Dim c = _panel.Controls(i)
                c.SetBounds((i Mod cols) * w + 2, (i \ cols) * h, w - 4, Math.Min(h, 24))
            Next
        End Sub
        Protected Overrides Sub OnResize(e As EventArgs)
            MyBase.OnResize(e)
            LayoutButtons()
        End Sub
        Protected Overrides Sub RefreshDisplay()
            If _panel Is Nothing Then Return
            For Each c As Control In _panel.Controls
                Dim rb = TryCast(c, RadioButton)
                If rb IsNot Nothing Then rb.Checked = (CInt(rb.Tag) = _index)
            Next
        End Sub
        Public Overrides Function GetDisplayText() As String
            Return If(_index >= 0 AndAlso _index < Properties.Items.Count, Properties.Items(_index).Description, "")
        End Function
    End Class

    Public Class PictureEdit
        Inherits BaseEdit
        Private ReadOnly _box As New PictureBox() With {.SizeMode = PictureBoxSizeMode.Zoom}
        Public Sub New()
            Size = New Size(100, 96)
            SetInnerControl(_box)
        End Sub
        Protected Overrides Function CreateRepositoryItem() As RepositoryItem
            Return New RepositoryItemPictureEdit()
        End Function
        Public Shadows ReadOnly Property Properties As RepositoryItemPictureEdit
            Get
                Return CType(MyBase.Properties, RepositoryItemPictureEdit)
            End Get
        End Property
        Public Property Image As Image
            Get
                Return _box.Image
            End Get
            Set(v As Image)
                EditValue = v
            End Set
        End Property
        Protected Overrides Sub RefreshDisplay()
            If _box Is Nothing Then Return
            Dim v = EditValue
            If TypeOf v Is Image Then
                _box.Image = CType(v, Image)
            ElseIf TypeOf v Is Byte() Then
                Try
                    _box.Image = Image.FromStream(New IO.MemoryStream(CType(v, Byte())))
                Catch ex As Exception
                    _box.Image = Nothing
                End Try
            Else
                _box.Image = Nothing
            End If
        End Sub
        Protected Overrides Sub OnPropertiesChanged()
            If _box Is Nothing Then Return
            Select Case Properties.SizeMode
                Case PictureSizeMode.Stretch, PictureSizeMode.StretchHorizontal, PictureSizeMode.StretchVertical : _box.SizeMode = PictureBoxSizeMode.StretchImage
                Case PictureSizeMode.Clip : _box.SizeMode = PictureBoxSizeMode.Normal
                Case Else : _box.SizeMode = PictureBoxSizeMode.Zoom
            End Select
            MyBase.OnPropertiesChanged()
        End Sub
        Public Overrides Function GetDisplayText() As String
            Return ""
        End Function
    End Class

    Public Class BaseProgressBarControl
        Inherits BaseEdit
        Protected ReadOnly Bar As New ProgressBar()
        Public Sub New()
            Size = New Size(100, 18)
            SetInnerControl(Bar)
        End Sub
        Protected Overrides Function CreateRepositoryItem() As RepositoryItem
            Return New RepositoryItemBaseProgressBar()
        End Function
        Public Shadows ReadOnly Property Properties As RepositoryItemBaseProgressBar
            Get
                Return CType(MyBase.Properties, RepositoryItemBaseProgressBar)
            End Get
        End Property
    End Class

    ''' <summary>Progress bar: Position (the EditValue) within Properties.Minimum..Maximum.</summary>
    Public Class ProgressBarControl
        Inherits BaseProgressBarControl
        Public Event PositionChanged As EventHandler
        Public Sub New()
            MyBase.EditValue = 0
        End Sub
        Protected Overrides Function CreateRepositoryItem() As RepositoryItem
            Return New RepositoryItemProgressBar()
        End Function
        Public Shadows ReadOnly Property Properties As RepositoryItemProgressBar
            Get
                Return CType(MyBase.Properties, RepositoryItemProgressBar)
            End Get
        End Property
        Protected Overrides Function NormalizeEditValue(v As Object) As Object
            Dim p As Integer
            Try
                p = If(v Is Nothing OrElse IsDBNull(v), 0, Convert.ToInt32(v))
            Catch ex As Exception
                p = 0
            End Try
            Return Math.Max(Properties.Minimum, Math.Min(Properties.Maximum, p))
        End Function
        Public Property Position As Integer
            Get
                Return CInt(If(EditValue, 0))
            End Get
            Set(v As Integer)
                EditValue = v
            End Set
        End Property
        Protected Overrides Sub OnEditValueChangedCore()
            RaiseEvent PositionChanged(Me, EventArgs.Empty)
        End Sub
        Public Sub Increment(value As Integer)
            Position += value
        End Sub
        Public Sub PerformStep()
            Position += Properties.Step
        End Sub
        Public Sub Decrement(value As Integer)
            Position -= value
        End Sub
        Public Sub ResetProgress()
            Position = Properties.Minimum
        End Sub
        Protected Overrides Sub OnPropertiesChanged()
            If Bar Is Nothing Then Return
            Bar.Minimum = Math.Min(Properties.Minimum, Properties.Maximum)
            Bar.Maximum = Math.Max(Properties.Minimum, Properties.Maximum)
            If Not IsInitializing AndAlso Not Properties.IsLoading Then EditValue = EditValue
            MyBase.OnPropertiesChanged()
        End Sub
        Protected Overrides Sub RefreshDisplay()
            If Bar Is Nothing Then Return
            ' The WinForms ProgressBar draws no text, so the percent or position text from
            ' GetDisplayText never appears on the bar, unlike DevExpress, which draws it when
            ' ShowTitle is set.
            Bar.Value = Math.Max(Bar.Minimum, Math.Min(Bar.Maximum, Position))
            Bar.Refresh()
        End Sub
        Public Overrides Function GetDisplayText() As String
            Dim span = Properties.Maximum - Properties.Minimum
            If Properties.PercentView AndAlso span > 0 Then Return CInt((Position - Properties.Minimum) * 100 / span) & "%"
            Return CStr(Position)
        End Function
    End Class

    Public Class MarqueeProgressBarControl
        Inherits BaseProgressBarControl
        Public Sub New()
            Bar.Style = ProgressBarStyle.Marquee
            Bar.MarqueeAnimationSpeed = 100
        End Sub
        Protected Overrides Function CreateRepositoryItem() As RepositoryItem
            Return New RepositoryItemMarqueeProgressBar()
        End Function
        Public Shadows ReadOnly Property Properties As RepositoryItemMarqueeProgressBar
            Get
                Return CType(MyBase.Properties, RepositoryItemMarqueeProgressBar)
            End Get
        End Property
        Protected Overrides Sub OnPropertiesChanged()
            If Bar Is Nothing Then Return
            Bar.MarqueeAnimationSpeed = If(Properties.Stopped, 0, Math.Max(1, Properties.MarqueeAnimationSpeed))
            MyBase.OnPropertiesChanged()
        End Sub
        Public Overrides Property Text As String
            Get
                Return Convert.ToString(EditValue)
            End Get
            Set(v As String)
                EditValue = v
            End Set
        End Property
    End Class

End Namespace
