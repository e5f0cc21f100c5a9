' Replaces DevExpress: DevExpress.Utils (appearance, tooltips, shared enums), DevExpress.LookAndFeel and DevExpress.Skins on System.Windows.Forms.
Imports System.Drawing
Imports System.ComponentModel

Namespace DevExpress.Utils

    Public Enum DefaultBoolean
        [True] = 0
        [False] = 1
        [Default] = 2
    End Enum
    Public Enum HorzAlignment
        [Default] = 0
        Near = 1
        Center = 2
        Far = 3
    End Enum
    Public Enum VertAlignment
        [Default] = 0
        Top = 1
        Center = 2
        Bottom = 3
    End Enum
    Public Enum WordWrap
        [Default] = 0
        Wrap = 1
        NoWrap = 2
    End Enum
    Public Enum Trimming
        [Default] = 0
        None = 1
        Character = 2
        Word = 3
        EllipsisCharacter = 4
        EllipsisWord = 5
        EllipsisPath = 6
    End Enum
    Public Enum ToolTipIconType
        None = 0
        Application
        Asterisk
        [Error]
        Exclamation
        Hand
        Information
        Question
        Warning
        WindLogo
    End Enum
    Public Enum ToolTipAnchor
        [Default] = 0
        Cursor
        [Object]
    End Enum
    Public Enum ToolTipIconSize
        Small = 0
        Large = 1
    End Enum
    Public Enum ToolTipType
        [Default] = 0
        Standard
        SuperTip
        Flyout
    End Enum
    Public Enum ToolTipLocation
        [Default] = 0
        BottomLeft
        BottomCenter
        BottomRight
        TopLeft
        TopCenter
        TopRight
    End Enum
    Public Enum FormatType
        None = 0
        Numeric
        DateTime
        Custom
    End Enum
    Public Enum EditorShowMode
        [Default] = 0
        MouseDown
        MouseUp
        Click
        MouseDownFocused
        DoubleClick
    End Enum

    Public Class AppearanceOptions
        Friend Event Changed As EventHandler
        Private _f, _fc, _bc, _bdc, _to, _img As Boolean
        Private Sub Touch()
            RaiseEvent Changed(Me, EventArgs.Empty)
        End Sub
        Public Property UseFont As Boolean
            Get
                Return _f
            End Get
            Set(v As Boolean)
                _f = v : Touch()
            End Set
        End Property
        Public Property UseForeColor As Boolean
            Get
                Return _fc
            End Get
            Set(v As Boolean)
                _fc = v : Touch()
            End Set
        End Property
        Public Property UseBackColor As Boolean
            Get
                Return _bc
            End Get
            Set(v As Boolean)
                _bc = v : Touch()
            End Set
        End Property
        Public Property UseBorderColor As Boolean
            Get
                Return _bdc
            End Get
            Set(v As Boolean)
                _bdc = v : Touch()
            End Set
        End Property
        Public Property UseTextOptions As Boolean
            Get
                Return _to
            End Get
            Set(v As Boolean)
                _to = v : Touch()
            End Set
        End Property
        Public Property UseImage As Boolean
            Get
                Return _img
            End Get
            Set(v As Boolean)
                _img = v : Touch()
            End Set
        End Property
        Public Sub Assign(src As AppearanceOptions)
            _f = src._f : _fc = src._fc : _bc = src._bc : _bdc = src._bdc : _to = src._to : _img = src._img
            Touch()
        End Sub
    End Class

    Public Class TextOptions
        Friend Event Changed As EventHandler
        Private _h As HorzAlignment, _v As VertAlignment, _w As WordWrap, _t As Trimming
        Public Property HAlignment As HorzAlignment
            Get
                Return _h
            End Get
            Set(v As HorzAlignment)
                _h = v : RaiseEvent Changed(Me, EventArgs.Empty)
            End Set
        End Property
        Public Property VAlignment As VertAlignment
            Get
                Return _v
            End Get
            Set(v As VertAlignment)
                _v = v : RaiseEvent Changed(Me, EventArgs.Empty)
            End Set
        End Property
        Public Property WordWrap As WordWrap
            Get
                Return _w
            End Get
            Set(v As WordWrap)
                _w = v : RaiseEvent Changed(Me, EventArgs.Empty)
            End Set
        End Property
        Public Property Trimming As Trimming
            Get
                Return _t
            End Get
            Set(v As Trimming)
                _t = v : RaiseEvent Changed(Me, EventArgs.Empty)
            End Set
        End Property
        Public Sub Assign(src As TextOptions)
            _h = src._h : _v = src._v : _w = src._w : _t = src._t
            RaiseEvent Changed(Me, EventArgs.Empty)
        End Sub
        ''' <summary>ContentAlignment for the given alignments (Default counts as Near/Center).</summary>
        Public Function ToContentAlignment() As ContentAlignment
            Dim h = If(_h = HorzAlignment.Default, HorzAlignment.Near, _h)
            Dim v = If(_v = VertAlignment.Default, VertAlignment.Center, _v)
            Dim row As Integer = If(v = VertAlignment.Top, 0, If(v = VertAlignment.Center, 1, 2))
            Dim col As Integer = If(h = HorzAlignment.Near, 0, If(h = HorzAlignment.Center, 1, 2))
            Return CType(1 << (row * 4 + col), ContentAlignment)
        End Function
        Public Function ToHorizontalAlignment() As HorizontalAlignment
            Select Case _h
                Case HorzAlignment.Center : Return HorizontalAlignment.Center
                Case HorzAlignment.Far : Return HorizontalAlignment.Right
                Case Else : Return HorizontalAlignment.Left
            End Select
        End Function
    End Class

    ''' <summary>Colours, font, image and text options of a control part; setting a value turns its Use* option on.</summary>
    Public Class AppearanceObject
        Implements IDisposable
        Public Event Changed As EventHandler
        Private _back, _back2, _fore, _border As Color
        Private _font As Font
        Private _image As Image
        Private ReadOnly _options As New AppearanceOptions()
        Private ReadOnly _text As New TextOptions()
        Private _lock As Integer

        Public Sub New()
            AddHandler _options.Changed, AddressOf OnPartChanged
            AddHandler _text.Changed, AddressOf OnPartChanged
        End Sub
        Private Sub OnPartChanged(sender As Object, e As EventArgs)
            RaiseChanged()
        End Sub
        Protected Sub RaiseChanged()
            If _lock = 0 Then RaiseEvent Changed(Me, EventArgs.Empty)
        End Sub
        Public ReadOnly Property Options As AppearanceOptions
            Get
                Return _options
            End Get
        End Property
        Public ReadOnly Property TextOptions As TextOptions
            Get
                Return _text
            End Get
        End Property
        Public Property BackColor As Color
            Get
                Return _back
            End Get
            Set(v As Color)
                _back = v : _lock += 1 : _options.UseBackColor = Not v.IsEmpty : _lock -= 1 : RaiseChanged()
            End Set
        End Property
        Public Property BackColor2 As Color
            Get
                Return _back2
            End Get
            Set(v As Color)
                _back2 = v : RaiseChanged()
            End Set
        End Property
        Public Property ForeColor As Color
            Get
                Return _fore
            End Get
            Set(v As Color)
                _fore = v : _lock += 1 : _options.UseForeColor = Not v.IsEmpty : _lock -= 1 : RaiseChanged()
            End Set
        End Property
        Public Property BorderColor As Color
            Get
                Return _border
            End Get
            Set(v As Color)
                _border = v : _lock += 1 : _options.UseBorderColor = Not v.IsEmpty : _lock -= 1 : RaiseChanged()
            End Set
        End Property
        Public Property Font As Font
            Get
                Return If(_font, Control.DefaultFont)
            End Get
            Set(v As Font)
                _font = v : _lock += 1 : _options.UseFont = v IsNot Nothing : _lock -= 1 : RaiseChanged()
            End Set
        End Property
        Public Property Image As Image
            Get
                Return _image
            End Get
            Set(v As Image)
                _image = v : _lock += 1 : _options.UseImage = v IsNot Nothing : _lock -= 1 : RaiseChanged()
            End Set
        End Property
        Public Property GradientMode As Drawing2D.LinearGradientMode
        Public ReadOnly Property HasFont As Boolean
            Get
                Return _font IsNot Nothing AndAlso _options.UseFont
            End Get
        End Property
        Public Sub Assign(src As AppearanceObject)
            If src Is Nothing Then Return
            _lock += 1
            _back = src._back : _back2 = src._back2 : _fore = src._fore : _border = src._border
            _font = src._font : _image = src._image
            _options.Assign(src._options) : _text.Assign(src._text)
            _lock -= 1
            RaiseChanged()
        End Sub
        Public Sub Reset()
            _lock += 1
            _back = Color.Empty : _back2 = Color.Empty : _fore = Color.Empty : _border = Color.Empty
            _font = Nothing : _image = Nothing
            _options.Assign(New AppearanceOptions()) : _text.Assign(New TextOptions())
            _lock -= 1
            RaiseChanged()
        End Sub
        Public Function Clone() As Object
            Dim a As New AppearanceObject()
            a.Assign(Me)
            Return a
        End Function
        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub
        ''' <summary>Copies the set values onto a WinForms control.</summary>
        Public Sub ApplyTo(c As Control, Optional backColor As Boolean = True)
            If c Is Nothing Then Return
            If _options.UseForeColor AndAlso Not _fore.IsEmpty Then c.ForeColor = _fore
            If backColor AndAlso _options.UseBackColor AndAlso Not _back.IsEmpty Then
                Try
                    c.BackColor = _back
                Catch ex As ArgumentException
                End Try
            End If
            If _options.UseFont AndAlso _font IsNot Nothing Then c.Font = _font
        End Sub
    End Class

    Public Class SerializableAppearanceObject
        Inherits AppearanceObject
    End Class

    Public Class AppearanceDefault
        Public Property ForeColor As Color
        Public Property BackColor As Color
    End Class

    Public Class FormatInfo
        Public Property FormatType As FormatType
        Public Property FormatString As String = ""
        Public Property Format As IFormatProvider
        Public Function GetDisplayText(val As Object) As String
            If val Is Nothing OrElse IsDBNull(val) Then Return ""
            If FormatString <> "" AndAlso TypeOf val Is IFormattable Then
                Try
                    If FormatString.Contains("{") Then Return String.Format(FormatString, val)
                    Return CType(val, IFormattable).ToString(FormatString, Format)
                Catch ex As FormatException
                End Try
            End If
            Return Convert.ToString(val)
        End Function
    End Class

    Public Class KeyShortcut
        Public Sub New()
            Me.Key = Keys.None
        End Sub
        Public Sub New(key As Keys)
            Me.Key = key
        End Sub
        Public ReadOnly Property Key As Keys
        Public ReadOnly Property IsExist As Boolean
            Get
                Return Key <> Keys.None
            End Get
        End Property
        Public Shared ReadOnly Property Empty As New KeyShortcut(Keys.None)
        Public Overrides Function ToString() As String
            Return If(IsExist, Key.ToString(), "(none)")
        End Function
    End Class

    Public Class ImageCollection
        Inherits Component
        Implements ISupportInitialize
        Private ReadOnly _list As New List(Of Image)
        Public Sub New()
        End Sub
        Public Sub New(container As IContainer)
            If container IsNot Nothing Then container.Add(Me)
        End Sub
        Public Property ImageSize As Size = New Size(16, 16)
        ''' <summary>
        ''' The value is only stored and is never read into Images. DevExpress loads the serialized
        ''' images held in this stream into the collection.
        ''' </summary>
        Public Property ImageStream As Object
        Public ReadOnly Property Images As List(Of Image)
            Get
                Return _list
            End Get
        End Property
        Public Sub AddImage(img As Image)
            _list.Add(img)
        End Sub
        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub
        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub
    End Class

    Public Class ToolTipItemBase
        Public Property Text As String = ""
        Public Property Image As Image
        Public Property LeftIndent As Integer
        Public Property AllowHtmlText As DefaultBoolean = DefaultBoolean.Default
        Public Property Appearance As New AppearanceObject()
    End Class
    Public Class ToolTipItem
        Inherits ToolTipItemBase
    End Class
    Public Class ToolTipTitleItem
        Inherits ToolTipItemBase
    End Class
    Public Class ToolTipSeparatorItem
        Inherits ToolTipItemBase
    End Class
    Public Class ToolTipItemCollection
        Inherits Collections.ObjectModel.Collection(Of ToolTipItemBase)
        Public Overloads Function Add(text As String) As ToolTipItem
            Dim i As New ToolTipItem With {.Text = text}
            MyBase.Add(i)
            Return i
        End Function
        Public Function AddSeparator() As ToolTipSeparatorItem
            Dim s As New ToolTipSeparatorItem()
            MyBase.Add(s)
            Return s
        End Function
    End Class
    Public Class SuperToolTip
        Public ReadOnly Property Items As New ToolTipItemCollection()
        Public Property AllowHtmlText As DefaultBoolean = DefaultBoolean.Default
        Public Property MaxWidth As Integer
        Public ReadOnly Property IsEmpty As Boolean
            Get
                Return Items.Count = 0
            End Get
        End Property
        ''' <summary>Title line (first title item) and body lines, as plain text.</summary>
        Public Function GetTitle() As String
            For Each i In Items
                If TypeOf i Is ToolTipTitleItem Then Return i.Text
            Next
            Return ""
        End Function
        Public Function GetBody() As String
            Return String.Join(Environment.NewLine, Items.Where(Function(i) TypeOf i Is ToolTipItem).Select(Function(i) i.Text))
        End Function
        Public Overrides Function ToString() As String
            Return String.Join(Environment.NewLine, Items.Select(Function(i) i.Text))
        End Function
    End Class

    Public Class HyperlinkClickEventArgs
        Inherits EventArgs
        Public Sub New()
        End Sub
        Public Sub New(link As String, text As String, mouseArgs As MouseEventArgs)
            Me.Link = link : Me.Text = text : Me.MouseArgs = mouseArgs
        End Sub
        Public Property Link As String = ""
        Public Property Text As String = ""
        Public Property MouseArgs As MouseEventArgs
    End Class
    Public Delegate Sub HyperlinkClickEventHandler(sender As Object, e As HyperlinkClickEventArgs)

    ''' <summary>Tooltips shown over WinForms controls through one System.Windows.Forms.ToolTip.</summary>
    Public Class ToolTipController
        Inherits Component
        Private ReadOnly _tip As New ToolTip()
        Private Shared _default As ToolTipController
        Public Sub New()
        End Sub
        Public Sub New(container As IContainer)
            If container IsNot Nothing Then container.Add(Me)
        End Sub
        Public Shared ReadOnly Property DefaultController As ToolTipController
            Get
                If _default Is Nothing Then _default = New ToolTipController()
                Return _default
            End Get
        End Property
        Public Property AllowHtmlText As Boolean
        Public Property AutoPopDelay As Integer
            Get
                Return _tip.AutoPopDelay
            End Get
            Set(v As Integer)
                _tip.AutoPopDelay = v
            End Set
        End Property
        Public Property InitialDelay As Integer
            Get
                Return _tip.InitialDelay
            End Get
            Set(v As Integer)
                _tip.InitialDelay = v
            End Set
        End Property
        Public Property ReshowDelay As Integer
            Get
                Return _tip.ReshowDelay
            End Get
            Set(v As Integer)
                _tip.ReshowDelay = v
            End Set
        End Property
        Public Property Active As Boolean
            Get
                Return _tip.Active
            End Get
            Set(v As Boolean)
                _tip.Active = v
            End Set
        End Property
        ''' <summary>
        ''' These settings, AllowHtmlText, Appearance and AppearanceTitle are only stored. Nothing
        ''' passes them to the WinForms ToolTip, so unlike DevExpress they do not change how tips
        ''' look or where they appear.
        ''' </summary>
        Public Property IconSize As ToolTipIconSize
        Public Property IconType As ToolTipIconType
        Public Property RoundRadius As Integer
        Public Property Rounded As Boolean
        Public Property ShowBeak As Boolean
        Public Property ToolTipType As ToolTipType
        Public Property ToolTipLocation As ToolTipLocation
        Public Property ToolTipAnchor As ToolTipAnchor
        Public Property KeepWhileHovered As Boolean
        Public ReadOnly Property Appearance As New AppearanceObject()
        Public ReadOnly Property AppearanceTitle As New AppearanceObject()
        Public Sub SetToolTip(c As Control, text As String)
            If c IsNot Nothing Then _tip.SetToolTip(c, text)
        End Sub
        Public Function GetToolTip(c As Control) As String
            Return If(c Is Nothing, "", _tip.GetToolTip(c))
        End Function
        Public Sub SetTitle(c As Control, title As String)
            ' The title goes onto the one shared WinForms ToolTip, so it shows on the tips of
            ' every control of this controller. The control argument only decides whether the call
            ' does anything, whereas DevExpress keeps a separate title for each control.
            If c IsNot Nothing Then _tip.ToolTipTitle = title
        End Sub
        ''' <summary>
        ''' The body is empty, so the icon type is dropped; DevExpress shows the chosen icon in that
        ''' control's tooltip.
        ''' </summary>
        Public Sub SetToolTipIconType(c As Control, t As ToolTipIconType)
        End Sub
        Public Sub SetSuperTip(c As Control, tip As SuperToolTip)
            ' The super tip is flattened to plain text through its ToString, with one item per
            ' line, and a separator becomes an empty line. Images, title styling and separator
            ' lines are not drawn as they are in DevExpress.
            If c IsNot Nothing AndAlso tip IsNot Nothing Then _tip.SetToolTip(c, tip.ToString())
        End Sub
        ''' <summary>
        ''' The body is empty; DevExpress uses this to turn HTML formatting on or off for that
        ''' control's tooltip.
        ''' </summary>
        Public Sub SetAllowHtmlText(c As Control, value As DefaultBoolean)
        End Sub
        Public Sub ShowHint(text As String)
            ShowHint(text, Cursor.Position)
        End Sub
        Public Sub ShowHint(text As String, location As Point)
            Dim f = Form.ActiveForm
            ' Without an active form nothing is shown, and the tip is placed relative to that form
            ' for at least 1000 ms. DevExpress shows the hint at the given screen point.
            If f IsNot Nothing Then _tip.Show(text, f, f.PointToClient(location), Math.Max(_tip.AutoPopDelay, 1000))
        End Sub
        Public Sub HideHint()
            Dim f = Form.ActiveForm
            If f IsNot Nothing Then _tip.Hide(f)
        End Sub
        Protected Overrides Sub Dispose(disposing As Boolean)
            If disposing Then _tip.Dispose()
            MyBase.Dispose(disposing)
        End Sub
    End Class

    Public Class DefaultToolTipController
        Inherits Component
        Public Sub New()
        End Sub
        Public Sub New(container As IContainer)
            If container IsNot Nothing Then container.Add(Me)
        End Sub
        Public ReadOnly Property DefaultController As ToolTipController
            Get
                Return ToolTipController.DefaultController
            End Get
        End Property
        Public Sub SetAllowHtmlText(c As Control, value As DefaultBoolean)
        End Sub
        Public Sub SetToolTip(c As Control, text As String)
            DefaultController.SetToolTip(c, text)
        End Sub
        Public Sub SetTitle(c As Control, title As String)
            DefaultController.SetTitle(c, title)
        End Sub
        Public Sub SetSuperTip(c As Control, tip As SuperToolTip)
            DefaultController.SetSuperTip(c, tip)
        End Sub
        Public Sub SetToolTipIconType(c As Control, t As ToolTipIconType)
        End Sub
    End Class

End Namespace

Namespace DevExpress.LookAndFeel
    Public Enum LookAndFeelStyle
        Flat = 0
        UltraFlat
        Style3D
        Office2003
        Skin
    End Enum
    Public Class UserLookAndFeel
        Public Event StyleChanged As EventHandler
        Private Shared ReadOnly _default As New UserLookAndFeel()
        Private _skin As String = "DevExpress Style"
        Public Shared ReadOnly Property [Default] As UserLookAndFeel
            Get
                Return _default
            End Get
        End Property
        Public Property SkinName As String
            Get
                Return _skin
            End Get
            Set(v As String)
                _skin = v : RaiseEvent StyleChanged(Me, EventArgs.Empty)
            End Set
        End Property
        Public ReadOnly Property ActiveSkinName As String
            Get
                Return _skin
            End Get
        End Property
        Public Property Style As LookAndFeelStyle = LookAndFeelStyle.Skin
        Public Property UseDefaultLookAndFeel As Boolean = True
        Public Property UseWindowsXPTheme As Boolean
        Public Sub SetSkinStyle(skinName As String)
            Me.SkinName = skinName
        End Sub
        Public Sub SetSkinStyle(skinName As String, paletteName As String)
            ' The palette name is ignored and only the skin name changes; DevExpress also applies
            ' the named palette of that skin.
            Me.SkinName = skinName
        End Sub
        Public Sub Assign(src As UserLookAndFeel)
            If src IsNot Nothing Then _skin = src._skin : Style = src.Style
        End Sub
        Public Sub Reset()
            _skin = "DevExpress Style"
        End Sub
    End Class
    Public Class LookAndFeelHelper
        Public Shared Sub ForceDefaultLookAndFeelChanged()
            UserLookAndFeel.Default.SkinName = UserLookAndFeel.Default.SkinName
        End Sub
    End Class
    Public Class DefaultLookAndFeel
        Inherits Component
        Public Sub New()
        End Sub
        Public Sub New(container As IContainer)
            If container IsNot Nothing Then container.Add(Me)
        End Sub
        Public ReadOnly Property LookAndFeel As UserLookAndFeel
            Get
                Return UserLookAndFeel.Default
            End Get
        End Property
    End Class
End Namespace

Namespace DevExpress.Skins
    Public Class SkinManager
        ''' <summary>
        ''' The body is empty, so calling this changes nothing here; in DevExpress it turns on skin
        ''' painting of form title bars and borders.
        ''' </summary>
        Public Shared Sub EnableFormSkins()
        End Sub
        ''' <summary>
        ''' Also empty, so MDI forms are left as WinForms draws them; in DevExpress this enables
        ''' skinning of MDI child forms.
        ''' </summary>
        Public Shared Sub EnableMdiFormSkins()
        End Sub
    End Class
End Namespace
