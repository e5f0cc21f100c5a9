' Replaces DevExpress: DevExpress.XtraEditors forms, labels, buttons, panels, split container, list boxes, StyleController,
' DXErrorProvider and DevExpress.XtraSplashScreen over System.Windows.Forms.
Imports System.Drawing
Imports System.ComponentModel
Imports System.Text.RegularExpressions
Imports DevExpress.Utils
Imports DevExpress.LookAndFeel
Imports DevExpress.XtraEditors.Controls

Namespace DevExpress.XtraEditors

    Public Class FormIconOptions
        Private ReadOnly _owner As Form
        Private _icon As Icon, _image As Image
        Friend Sub New(owner As Form)
            _owner = owner
        End Sub
        Public Property Icon As Icon
            Get
                Return _icon
            End Get
            Set(v As Icon)
                _icon = v
                If v IsNot Nothing Then _owner.Icon = v
            End Set
        End Property
        Public Property Image As Image
            Get
                Return _image
            End Get
            Set(v As Image)
                _image = v
                Dim bmp = TryCast(v, Bitmap)
                If bmp IsNot Nothing AndAlso _icon Is Nothing Then
                    Try
                        _owner.Icon = Icon.FromHandle(bmp.GetHicon())
                    Catch ex As Exception
                    End Try
                End If
            End Set
        End Property
        Public Property ShowIcon As Boolean
            Get
                Return _owner.ShowIcon
            End Get
            Set(v As Boolean)
                _owner.ShowIcon = v
            End Set
        End Property
        ''' <summary>
        ''' SvgImage, SvgImageSize and LargeImage are only stored and nothing puts them on the form,
        ''' whereas DevExpress uses SvgImage as the form's icon.
        ''' </summary>
        Public Property SvgImage As Object
        Public Property SvgImageSize As Size
        Public Property LargeImage As Image
    End Class

    Public Class XtraForm
        Inherits Form
        Public Sub New()
            IconOptions = New FormIconOptions(Me)
            AddHandler Appearance.Changed, Sub(s, e) Appearance.ApplyTo(Me)
        End Sub
        Public ReadOnly Property IconOptions As FormIconOptions
        ''' <summary>
        ''' LookAndFeel, AllowFormSkin and FormBorderEffect are kept but never read, so the form
        ''' keeps the plain WinForms look instead of a DevExpress skin.
        ''' </summary>
        Public ReadOnly Property LookAndFeel As New UserLookAndFeel()
        Public ReadOnly Property Appearance As New AppearanceObject()
        Public Property AllowFormSkin As Boolean = True
        Public Property FormBorderEffect As Integer
        Public Property ShowMdiChildCaptionInParentTitle As Boolean
        ''' <summary>
        ''' Tags are stripped and the rest becomes the plain caption, so "&lt;b&gt;Open&lt;/b&gt;
        ''' file" gives "Open file", and the getter returns that stripped text; DevExpress renders
        ''' such tags as formatting in the title bar.
        ''' </summary>
        Public Property HtmlText As String
            Get
                Return Text
            End Get
            Set(v As String)
                Text = Regex.Replace(If(v, ""), "<[^>]+>", "")
            End Set
        End Property
    End Class

    Public Class XtraUserControl
        Inherits UserControl
        Public Sub New()
            AddHandler Appearance.Changed, Sub(s, e) Appearance.ApplyTo(Me)
        End Sub
        Public ReadOnly Property LookAndFeel As New UserLookAndFeel()
        Public ReadOnly Property Appearance As New AppearanceObject()
    End Class

    Public Class XtraScrollableControl
        Inherits ScrollableControl
        Implements ISupportInitialize
        Public Sub New()
            AutoScroll = True
            AddHandler Appearance.Changed, Sub(s, e) Appearance.ApplyTo(Me)
        End Sub
        Public ReadOnly Property LookAndFeel As New UserLookAndFeel()
        Public ReadOnly Property Appearance As New AppearanceObject()
        Public Property FireScrollEventOnMouseWheel As Boolean
        Public Property AlwaysScrollActiveControlIntoView As Boolean = True
        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub
        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub
    End Class

    Public Class StyleController
        Inherits Component
        Implements ISupportInitialize, IStyleController
        Public Sub New()
        End Sub
        Public Sub New(container As IContainer)
            If container IsNot Nothing Then container.Add(Me)
        End Sub
        Public ReadOnly Property Appearance As New AppearanceObject() Implements IStyleController.Appearance
        Public ReadOnly Property AppearanceReadOnly As New AppearanceObject()
        Public ReadOnly Property AppearanceFocused As New AppearanceObject()
        Public ReadOnly Property AppearanceDisabled As New AppearanceObject()
        Public ReadOnly Property AppearanceDropDown As New AppearanceObject()
        Public ReadOnly Property AppearanceDropDownHeader As New AppearanceObject()
        Public ReadOnly Property LookAndFeel As New UserLookAndFeel()
        Public Property BorderStyle As BorderStyles
        Public Property ButtonsStyle As BorderStyles
        Public Property PopupBorderStyle As PopupBorderStyles
        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub
        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub
    End Class

    ''' <summary>Text label: paints its text with the Appearance alignment; sizes itself per AutoSizeMode.</summary>
    Public Class LabelControl
        Inherits BaseStyleControl
        Private _mode As LabelAutoSizeMode
        Private _html As Boolean
        Public Sub New()
            SetStyle(ControlStyles.Selectable, False)
            SetStyle(ControlStyles.UserPaint Or ControlStyles.AllPaintingInWmPaint, True)
            TabStop = False
            BackColor = Color.Transparent
        End Sub
        Public Property AutoSizeMode As LabelAutoSizeMode
            Get
                Return _mode
            End Get
            Set(v As LabelAutoSizeMode)
                _mode = v : FitSize()
            End Set
        End Property
        ''' <summary>
        ''' With AllowHtmlString set, tags are removed and the text is drawn plain, whereas
        ''' DevExpress renders tags such as bold or colour as formatting.
        ''' </summary>
        Public Property AllowHtmlString As Boolean
            Get
                Return _html
            End Get
            Set(v As Boolean)
                _html = v : FitSize() : Invalidate()
            End Set
        End Property
        ''' <summary>
        ''' LineOrientation, LineStyle and ShowLineShadow are not read when painting: a visible line
        ''' is always solid and horizontal, either at the top or halfway down, whereas DevExpress
        ''' honours the orientation and the dash style.
        ''' </summary>
        Public Property LineVisible As Boolean
        Public Property LineLocation As LineLocation
        Public Property LineOrientation As LineOrientation
        Public Property LineStyle As Drawing2D.DashStyle
        ''' <summary>
        ''' ImageAlignToText and IndentBetweenImageAndText are not read either: OnPaint always puts
        ''' an image at the left edge, vertically centred, with a 2-pixel gap before the text, while
        ''' DevExpress places it by these settings.
        ''' </summary>
        Public Property ImageAlignToText As Integer
        Public Property UseMnemonic As Boolean = True
        Public Property AutoEllipsis As Boolean
        Public Property ShowLineShadow As Boolean = True
        Public Property IndentBetweenImageAndText As Integer
        Public ReadOnly Property ImageOptions As New SimpleButtonImageOptions()
        ''' <summary>The text as shown (HTML tags removed when AllowHtmlString).</summary>
        Public Overridable Function GetShownText() As String
            Dim t = If(Text, "")
            If _html Then t = Regex.Replace(t, "<[^>]*>", "")
            Return t
        End Function
        Protected Function GetTextFlags() As TextFormatFlags
            Dim f = TextFormatFlags.NoPadding
            Dim to_ = Appearance.TextOptions
            Select Case to_.HAlignment
                Case HorzAlignment.Center : f = f Or TextFormatFlags.HorizontalCenter
                Case HorzAlignment.Far : f = f Or TextFormatFlags.Right
                Case Else : f = f Or TextFormatFlags.Left
            End Select
            Select Case to_.VAlignment
                Case VertAlignment.Center : f = f Or TextFormatFlags.VerticalCenter
                Case VertAlignment.Bottom : f = f Or TextFormatFlags.Bottom
                Case Else : f = f Or TextFormatFlags.Top
            End Select
            If to_.WordWrap = WordWrap.Wrap OrElse _mode = LabelAutoSizeMode.Vertical Then f = f Or TextFormatFlags.WordBreak
            If Not UseMnemonic Then f = f Or TextFormatFlags.NoPrefix
            If AutoEllipsis OrElse to_.Trimming = Trimming.EllipsisCharacter Then f = f Or TextFormatFlags.EndEllipsis
            Return f
        End Function
        Protected Overridable Function TextColor() As Color
            Return If(Enabled, ForeColor, SystemColors.GrayText)
        End Function
        Protected Overrides Sub OnPaint(e As PaintEventArgs)
            MyBase.OnPaint(e)
            Dim r = ClientRectangle
            Dim img = If(Appearance.Image, ImageOptions.Image)
            If img IsNot Nothing Then
                e.Graphics.DrawImage(img, 0, Math.Max(0, (r.Height - img.Height) \ 2), img.Width, img.Height)
                r = New Rectangle(r.X + img.Width + 2, r.Y, Math.Max(0, r.Width - img.Width - 2), r.Height)
            End If
            TextRenderer.DrawText(e.Graphics, GetShownText(), Font, r, TextColor(), GetTextFlags())
            If BorderStyle <> BorderStyles.NoBorder AndAlso BorderStyle <> BorderStyles.Default Then
                ControlPaint.DrawBorder(e.Graphics, ClientRectangle, SystemColors.ControlDark, ButtonBorderStyle.Solid)
            End If
            If LineVisible Then
                Dim y = If(LineLocation = LineLocation.Top, 0, r.Height \ 2)
                Dim tw = TextRenderer.MeasureText(GetShownText(), Font).Width
                e.Graphics.DrawLine(SystemPens.ControlDark, Math.Min(tw + 4, r.Width), y, r.Width, y)
            End If
        End Sub
        Protected Sub FitSize()
            If _mode = LabelAutoSizeMode.None OrElse Not IsHandleCreated AndAlso Parent Is Nothing Then
                Invalidate()
                Return
            End If
            Dim t = GetShownText()
            If _mode = LabelAutoSizeMode.Vertical Then
                Dim s = TextRenderer.MeasureText(If(t = "", " ", t), Font, New Size(Math.Max(1, Width), Integer.MaxValue), GetTextFlags())
                Height = s.Height + Padding.Vertical
            Else
                Dim s = TextRenderer.MeasureText(If(t = "", " ", t), Font, New Size(Integer.MaxValue, Integer.MaxValue), TextFormatFlags.NoPadding)
                Dim img = If(Appearance.Image, ImageOptions.Image)
                Dim w = s.Width + Padding.Horizontal + If(img Is Nothing, 0, img.Width + 2)
                If t = "" Then w = Padding.Horizontal
                Size = New Size(w, Math.Max(s.Height, If(img Is Nothing, 0, img.Height)) + Padding.Vertical)
            End If
            Invalidate()
        End Sub
        Protected Overrides Sub OnTextChanged(e As EventArgs)
            MyBase.OnTextChanged(e)
            FitSize()
        End Sub
        Protected Overrides Sub OnFontChanged(e As EventArgs)
            MyBase.OnFontChanged(e)
            FitSize()
        End Sub
        Protected Overrides Sub OnParentChanged(e As EventArgs)
            MyBase.OnParentChanged(e)
            FitSize()
        End Sub
        Protected Overrides Sub OnAppearanceChanged(sender As Object, e As EventArgs)
            MyBase.OnAppearanceChanged(sender, e)
            FitSize()
        End Sub
        Public Overrides Function GetPreferredSize(proposedSize As Size) As Size
            Return TextRenderer.MeasureText(GetShownText(), Font)
        End Function
    End Class

    ''' <summary>A label whose text may hold &lt;href=link&gt;text&lt;/href&gt;; a click raises HyperlinkClick.</summary>
    Public Class HyperlinkLabelControl
        Inherits LabelControl
        Public Event HyperlinkClick As HyperlinkClickEventHandler
        Private _visited As Boolean
        Public Sub New()
            Cursor = Cursors.Hand
            AllowHtmlString = True
        End Sub
        Public Property LinkVisited As Boolean
            Get
                Return _visited
            End Get
            Set(v As Boolean)
                _visited = v : Invalidate()
            End Set
        End Property
        Public ReadOnly Property LinkAppearance As New AppearanceObject()
        ''' <summary>The href of the text, or the text itself when it has none.</summary>
        Public Function GetLink() As String
            Dim m = Regex.Match(If(Text, ""), "<href\s*=\s*""?([^"">]*)""?\s*>", RegexOptions.IgnoreCase)
            Return If(m.Success, m.Groups(1).Value, GetShownText())
        End Function
        Public Overrides Function GetShownText() As String
            Return Regex.Replace(If(Text, ""), "<[^>]*>", "")
        End Function
        ''' <summary>
        ''' LinkAppearance is not read: the whole text is blue, or purple once LinkVisited is set,
        ''' whereas DevExpress colours only the link part of the text and styles it by
        ''' LinkAppearance.
        ''' </summary>
        Protected Overrides Function TextColor() As Color
            If Not Enabled Then Return SystemColors.GrayText
            Return If(_visited, Color.Purple, Color.Blue)
        End Function
        ''' <summary>
        ''' A click anywhere on the label raises HyperlinkClick with the first href found, while
        ''' DevExpress raises it only for a click on the link text itself.
        ''' </summary>
        Protected Overrides Sub OnClick(e As EventArgs)
            MyBase.OnClick(e)
            RaiseEvent HyperlinkClick(Me, New HyperlinkClickEventArgs(GetLink(), GetShownText(), Nothing))
        End Sub
    End Class

    Public Class SimpleButtonImageOptions
        Friend Event Changed As EventHandler
        Private _image As Image, _loc As ImageLocation, _index As Integer = -1, _list As Object
        Public Property Image As Image
            Get
                Return _image
            End Get
            Set(v As Image)
                _image = v : RaiseEvent Changed(Me, EventArgs.Empty)
            End Set
        End Property
        Public Property Location As ImageLocation
            Get
                Return _loc
            End Get
            Set(v As ImageLocation)
                _loc = v : RaiseEvent Changed(Me, EventArgs.Empty)
            End Set
        End Property
        Public Property ImageIndex As Integer
            Get
                Return _index
            End Get
            Set(v As Integer)
                _index = v : RaiseEvent Changed(Me, EventArgs.Empty)
            End Set
        End Property
        Public Property ImageList As Object
            Get
                Return _list
            End Get
            Set(v As Object)
                _list = v : RaiseEvent Changed(Me, EventArgs.Empty)
            End Set
        End Property
        Public Property Images As Object
            Get
                Return ImageList
            End Get
            Set(v As Object)
                ImageList = v
            End Set
        End Property
        Public Property ImageToTextAlignment As Integer
        Public Property ImageToTextIndent As Integer = -1
        ''' <summary>
        ''' GetImage never consults SvgImage, so a button given only an SVG image shows none, unlike
        ''' DevExpress, which renders it; AllowGlyphSkinning is only stored as well.
        ''' </summary>
        Public Property SvgImage As Object
        Public Property SvgImageSize As Size
        Public Property AllowGlyphSkinning As DefaultBoolean
        ''' <summary>The image to show: Image, else ImageList(ImageIndex).</summary>
        Public Function GetImage() As Image
            If _image IsNot Nothing Then Return _image
            If _index >= 0 Then
                Dim il = TryCast(_list, ImageList)
                If il IsNot Nothing AndAlso _index < il.Images.Count Then Return il.Images(_index)
                Dim ic = TryCast(_list, ImageCollection)
                If ic IsNot Nothing AndAlso _index < ic.Images.Count Then Return ic.Images(_index)
            End If
            Return Nothing
        End Function
    End Class

    ''' <summary>Push button over a WinForms button; a click sets the form's DialogResult first, as WinForms buttons do.</summary>
    Public Class BaseButton
        Inherits BaseStyleControl
        Implements IButtonControl
        Private _result As DialogResult
        Private ReadOnly _btn As ButtonBase
        Public Sub New()
            SetStyle(ControlStyles.Selectable, False)
            MyBase.TabStop = False
            _btn = CreateButton()
            _btn.Dock = DockStyle.Fill
            _btn.UseVisualStyleBackColor = True
            AddHandler _btn.Click, Sub(s, e) OnInnerClick()
            AddHandler _btn.KeyDown, Sub(s, e) OnKeyDown(e)
            AddHandler _btn.KeyPress, Sub(s, e) OnKeyPress(e)
            AddHandler _btn.MouseDown, Sub(s, e) OnMouseDown(e)
            AddHandler _btn.MouseUp, Sub(s, e) OnMouseUp(e)
            AddHandler _btn.LostFocus, Sub(s, e) OnLostFocus(e)
            AddHandler _btn.GotFocus, Sub(s, e) OnGotFocus(e)
            AddHandler _btn.Paint, AddressOf PaintCaption
            AddHandler ImageOptions.Changed, Sub(s, e) UpdateImage()
            Controls.Add(_btn)
            Size = New Size(75, 23)
        End Sub
        Protected Overridable Function CreateButton() As ButtonBase
            Return New Button()
        End Function
        Protected ReadOnly Property InnerButton As ButtonBase
            Get
                Return _btn
            End Get
        End Property
        Protected Overridable Sub OnInnerClick()
            OnClick(EventArgs.Empty)
        End Sub
        Protected Overrides Sub OnClick(e As EventArgs)
            If _result <> DialogResult.None Then
                Dim f = FindForm()
                If f IsNot Nothing Then f.DialogResult = _result
            End If
            MyBase.OnClick(e)
        End Sub
        Public Property DialogResult As DialogResult Implements IButtonControl.DialogResult
            Get
                Return _result
            End Get
            Set(v As DialogResult)
                _result = v
            End Set
        End Property
        Public Sub NotifyDefault(value As Boolean) Implements IButtonControl.NotifyDefault
            Dim b = TryCast(_btn, Button)
            If b IsNot Nothing Then b.NotifyDefault(value)
        End Sub
        Public Sub PerformClick() Implements IButtonControl.PerformClick
            If CanSelect OrElse (Enabled AndAlso Visible) Then OnClick(EventArgs.Empty)
        End Sub
        Public Overrides Property Text As String
            Get
                Return MyBase.Text
            End Get
            Set(v As String)
                MyBase.Text = v
                UpdateImage()
            End Set
        End Property
        ''' <summary>
        ''' ButtonStyle and PaintStyle are only stored, so the inner WinForms button never turns
        ''' flat or borderless as a DevExpress button with such styles does.
        ''' </summary>
        Public Property ButtonStyle As BorderStyles
        Public Property PaintStyle As Integer
        Public Property AllowFocus As Boolean
            Get
                Return _btn.TabStop
            End Get
            Set(v As Boolean)
                _btn.TabStop = v
            End Set
        End Property
        Public Shadows Property TabStop As Boolean
            Get
                Return _btn.TabStop
            End Get
            Set(v As Boolean)
                _btn.TabStop = v
            End Set
        End Property
        Public Property AutoWidthInLayoutControl As Boolean
        Public Property AllowGlyphSkinning As DefaultBoolean
        Public Property ShowFocusRectangle As DefaultBoolean
        Public ReadOnly Property ImageOptions As New SimpleButtonImageOptions()
        Public Property Image As Image
            Get
                Return ImageOptions.Image
            End Get
            Set(v As Image)
                ImageOptions.Image = v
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
        Public Property ImageIndex As Integer
            Get
                Return ImageOptions.ImageIndex
            End Get
            Set(v As Integer)
                ImageOptions.ImageIndex = v
            End Set
        End Property
        Public Property ImageList As Object
            Get
                Return ImageOptions.ImageList
            End Get
            Set(v As Object)
                ImageOptions.ImageList = v
            End Set
        End Property
        Private Sub UpdateImage()
            If _btn Is Nothing Then Return
            Dim img = ImageOptions.GetImage()
            _btn.Image = img
            Dim t = MyBase.Text
            If img Is Nothing Then
                _btn.TextImageRelation = TextImageRelation.Overlay
                _btn.Text = ""
                _btn.Invalidate()
                Return
            End If
            Select Case ImageOptions.Location
                Case ImageLocation.MiddleCenter
                    _btn.ImageAlign = ContentAlignment.MiddleCenter : _btn.TextImageRelation = TextImageRelation.Overlay : t = ""
                ' The left and right variants of the top and bottom locations are all centred
                ' here, whereas DevExpress places the image at the named corner.
                Case ImageLocation.TopCenter, ImageLocation.TopLeft, ImageLocation.TopRight
                    _btn.ImageAlign = ContentAlignment.TopCenter : _btn.TextImageRelation = TextImageRelation.ImageAboveText
                Case ImageLocation.BottomCenter, ImageLocation.BottomLeft, ImageLocation.BottomRight
                    _btn.ImageAlign = ContentAlignment.BottomCenter : _btn.TextImageRelation = TextImageRelation.TextAboveImage
                Case ImageLocation.MiddleRight
                    _btn.ImageAlign = ContentAlignment.MiddleRight : _btn.TextImageRelation = TextImageRelation.TextBeforeImage
                Case Else
                    _btn.ImageAlign = ContentAlignment.MiddleLeft : _btn.TextImageRelation = TextImageRelation.ImageBeforeText
            End Select
            _btn.Text = t
        End Sub
        ' Mono's Button leaves out a caption taller than its face less 8 pixels (none on a 20-pixel button); DevExpress
        ' draws it clipped, so a button without an image has its caption drawn here.
        Private Sub PaintCaption(sender As Object, e As PaintEventArgs)
            If _btn.Image IsNot Nothing OrElse Text = "" Then Return
            Dim a = _btn.TextAlign.ToString()
            Dim f = TextFormatFlags.SingleLine Or TextFormatFlags.NoPadding Or
                If(a.StartsWith("Top"), TextFormatFlags.Top, If(a.StartsWith("Bottom"), TextFormatFlags.Bottom, TextFormatFlags.VerticalCenter)) Or
                If(a.EndsWith("Left"), TextFormatFlags.Left, If(a.EndsWith("Right"), TextFormatFlags.Right, TextFormatFlags.HorizontalCenter))
            TextRenderer.DrawText(e.Graphics, Text, _btn.Font, _btn.ClientRectangle, If(_btn.Enabled, _btn.ForeColor, SystemColors.GrayText), f)
        End Sub
        Protected Overrides Sub OnAppearanceChanged(sender As Object, e As EventArgs)
            MyBase.OnAppearanceChanged(sender, e)
            If _btn Is Nothing Then Return
            Appearance.ApplyTo(_btn)
            If Appearance.Options.UseTextOptions Then _btn.TextAlign = Appearance.TextOptions.ToContentAlignment()
        End Sub
        Protected Overrides Sub OnFontChanged(e As EventArgs)
            MyBase.OnFontChanged(e)
            If _btn IsNot Nothing Then _btn.Font = Font
        End Sub
        Protected Overrides Sub OnGotFocus(e As EventArgs)
            MyBase.OnGotFocus(e)
            If Not _btn.Focused AndAlso _btn.CanFocus Then _btn.Focus()
        End Sub
        Public Shadows Function Focus() As Boolean
            Return _btn.Focus()
        End Function
        Public Overrides ReadOnly Property Focused As Boolean
            Get
                Return _btn.Focused
            End Get
        End Property
    End Class

    Public Class SimpleButton
        Inherits BaseButton
    End Class

    ''' <summary>A button with an arrow that shows DropDownControl (a PopupMenu or a ContextMenuStrip).</summary>
    Public Class DropDownButton
        Inherits SimpleButton
        Public Event ArrowButtonClick As EventHandler
        Public Event ShowDropDownControl As EventHandler
        Private ReadOnly _arrow As New Button() With {.Text = "v", .Width = 16, .Dock = DockStyle.Right, .TabStop = False}
        Public Sub New()
            AddHandler _arrow.Click, Sub(s, e)
                                         RaiseEvent ArrowButtonClick(Me, EventArgs.Empty)
                                         ShowDropDown()
                                     End Sub
            Controls.Add(_arrow)
            _arrow.SendToBack()
        End Sub
        Public Property DropDownControl As Object
        Public Property ActAsDropDown As Boolean
        ''' <summary>
        ''' DropDownArrowStyle is only stored: the arrow button is always shown, whereas DevExpress
        ''' can hide it or draw a split button.
        ''' </summary>
        Public Property DropDownArrowStyle As Integer
        Protected Overrides Sub OnInnerClick()
            If ActAsDropDown Then ShowDropDown() Else MyBase.OnInnerClick()
        End Sub
        Public Sub ShowDropDown()
            RaiseEvent ShowDropDownControl(Me, EventArgs.Empty)
            Dim p = PointToScreen(New Point(0, Height))
            Dim cms = TryCast(DropDownControl, ContextMenuStrip)
            If cms IsNot Nothing Then
                cms.Show(p)
            ElseIf DropDownControl IsNot Nothing Then
                Try
                    CallByName(DropDownControl, "ShowPopup", CallType.Method, p)
                Catch ex As Exception
                End Try
            End If
        End Sub
        ''' <summary>
        ''' Only a ContextMenuStrip is closed here, and a drop-down opened through ShowPopup stays
        ''' open, whereas DevExpress hides whatever DropDownControl is showing.
        ''' </summary>
        Public Sub HideDropDown()
            Dim cms = TryCast(DropDownControl, ContextMenuStrip)
            If cms IsNot Nothing Then cms.Close()
        End Sub
    End Class

    ''' <summary>A toggle button; buttons of one container with the same GroupIndex (>= 0) are exclusive.</summary>
    Public Class CheckButton
        Inherits SimpleButton
        Public Event CheckedChanged As EventHandler
        Private _checked As Boolean
        Public Sub New()
            CType(InnerButton, CheckBox).AutoCheck = False
        End Sub
        Protected Overrides Function CreateButton() As ButtonBase
            Return New CheckBox() With {.Appearance = System.Windows.Forms.Appearance.Button, .TextAlign = ContentAlignment.MiddleCenter}
        End Function
        Public Property GroupIndex As Integer = -1
        Public Property AllowAllUnchecked As Boolean = True
        Public Property Checked As Boolean
            Get
                Return _checked
            End Get
            Set(v As Boolean)
                If v = _checked Then Return
                _checked = v
                CType(InnerButton, CheckBox).Checked = v
                If v AndAlso GroupIndex >= 0 AndAlso Parent IsNot Nothing Then
                    For Each c As Control In Parent.Controls
                        Dim o = TryCast(c, CheckButton)
                        If o IsNot Nothing AndAlso o IsNot Me AndAlso o.GroupIndex = GroupIndex Then o.Checked = False
                    Next
                End If
                RaiseEvent CheckedChanged(Me, EventArgs.Empty)
            End Set
        End Property
        Protected Overrides Sub OnInnerClick()
            If Checked AndAlso GroupIndex >= 0 AndAlso Not AllowAllUnchecked Then
                MyBase.OnInnerClick()
                Return
            End If
            Checked = Not Checked
            MyBase.OnInnerClick()
        End Sub
        Public Sub Toggle()
            Checked = Not Checked
        End Sub
    End Class

    ''' <summary>A Panel with a DevExpress border style and appearance.</summary>
    Public Class PanelControl
        Inherits Panel
        Implements ISupportInitialize
        Private _border As BorderStyles
        Public Sub New()
            SetStyle(ControlStyles.ResizeRedraw, True)
            AddHandler Appearance.Changed, Sub(s, e)
                                               Appearance.ApplyTo(Me)
                                               Invalidate()
                                           End Sub
        End Sub
        Public ReadOnly Property Appearance As New AppearanceObject()
        Public ReadOnly Property LookAndFeel As New UserLookAndFeel()
        Public Property ContentImage As Image
        ''' <summary>
        ''' ContentImageAlignment is not read: OnPaint always centres ContentImage in the panel,
        ''' whereas DevExpress places it by this alignment.
        ''' </summary>
        Public Property ContentImageAlignment As ContentAlignment = ContentAlignment.MiddleCenter
        Public Property AllowTouchScroll As Boolean
        Public Property ToolTip As String = ""
        Public Shadows Property BorderStyle As BorderStyles
            Get
                Return _border
            End Get
            Set(v As BorderStyles)
                _border = v : Invalidate()
            End Set
        End Property
        Protected ReadOnly Property HasBorder As Boolean
            Get
                Return _border <> BorderStyles.NoBorder
            End Get
        End Property
        Public Overrides ReadOnly Property DisplayRectangle As Rectangle
            Get
                Dim r = MyBase.DisplayRectangle
                Dim b = If(HasBorder, 2, 0)
                Dim top = b + CaptionHeight()
                Return New Rectangle(r.X + b, r.Y + top, Math.Max(0, r.Width - 2 * b), Math.Max(0, r.Height - top - b))
            End Get
        End Property
        Protected Overridable Function CaptionHeight() As Integer
            Return 0
        End Function
        Protected Overrides Sub OnPaint(e As PaintEventArgs)
            MyBase.OnPaint(e)
            If ContentImage IsNot Nothing Then
                e.Graphics.DrawImage(ContentImage, (Width - ContentImage.Width) \ 2, (Height - ContentImage.Height) \ 2)
            End If
            If HasBorder Then
                Dim c = If(Appearance.Options.UseBorderColor AndAlso Not Appearance.BorderColor.IsEmpty, Appearance.BorderColor, SystemColors.ControlDark)
                ControlPaint.DrawBorder(e.Graphics, ClientRectangle, c, ButtonBorderStyle.Solid)
            End If
        End Sub
        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub
        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub
    End Class

    Public Enum GroupElementLocation
        [Default] = 0
        BeforeText
        AfterText
    End Enum

    ''' <summary>A panel with a caption bar showing Text; children lay out below the caption.</summary>
    Public Class GroupControl
        Inherits PanelControl
        Private _show As Boolean = True
        Public Sub New()
            AddHandler AppearanceCaption.Changed, Sub(s, e)
                                                      PerformLayout()
                                                      Invalidate()
                                                  End Sub
        End Sub
        Public ReadOnly Property AppearanceCaption As New AppearanceObject()
        Public Property ShowCaption As Boolean
            Get
                Return _show
            End Get
            Set(v As Boolean)
                _show = v : PerformLayout() : Invalidate()
            End Set
        End Property
        ''' <summary>
        ''' CaptionLocation, GroupStyle, CaptionImage and CustomHeaderButtons are only stored: the
        ''' caption is always a text-only bar across the top, whereas DevExpress can put it on any
        ''' side and show the image and the header buttons.
        ''' </summary>
        Public Property CaptionLocation As Locations
        Public Property GroupStyle As Integer
        Public Property CaptionImage As Image
        Public ReadOnly Property CustomHeaderButtons As New List(Of Object)
        Private ReadOnly Property CaptionFont As Font
            Get
                Return If(AppearanceCaption.HasFont, AppearanceCaption.Font, Font)
            End Get
        End Property
        Protected Overrides Function CaptionHeight() As Integer
            Return If(_show, CaptionFont.Height + 6, 0)
        End Function
        Protected Overrides Sub OnPaint(e As PaintEventArgs)
            MyBase.OnPaint(e)
            If Not _show Then Return
            Dim h = CaptionHeight()
            Dim r As New Rectangle(0, 0, Width, h)
            Using br As New SolidBrush(If(AppearanceCaption.Options.UseBackColor AndAlso Not AppearanceCaption.BackColor.IsEmpty, AppearanceCaption.BackColor, SystemColors.ControlLight))
                e.Graphics.FillRectangle(br, r)
            End Using
            Dim f = TextFormatFlags.VerticalCenter Or TextFormatFlags.EndEllipsis
            Select Case AppearanceCaption.TextOptions.HAlignment
                Case HorzAlignment.Center : f = f Or TextFormatFlags.HorizontalCenter
                Case HorzAlignment.Far : f = f Or TextFormatFlags.Right
            End Select
            Dim fc = If(AppearanceCaption.Options.UseForeColor AndAlso Not AppearanceCaption.ForeColor.IsEmpty, AppearanceCaption.ForeColor, ForeColor)
            TextRenderer.DrawText(e.Graphics, Text, CaptionFont, New Rectangle(4, 0, Width - 8, h), fc, f)
            ControlPaint.DrawBorder(e.Graphics, ClientRectangle, SystemColors.ControlDark, ButtonBorderStyle.Solid)
        End Sub
        Protected Overrides Sub OnTextChanged(e As EventArgs)
            MyBase.OnTextChanged(e)
            Invalidate()
        End Sub
    End Class

    Public Enum Locations
        [Default] = 0
        Top
        Bottom
        Left
        Right
    End Enum

    Public Class SplitGroupPanel
        Inherits GroupControl
        Public Sub New()
            ShowCaption = False
            BorderStyle = BorderStyles.NoBorder
        End Sub
    End Class

    ''' <summary>Two panels with a draggable splitter. Horizontal = side by side; SplitterPosition is the fixed panel's size.</summary>
    Public Class SplitContainerControl
        Inherits BaseStyleControl
        Public Event SplitterPositionChanged As EventHandler
        Public Event SplitterMoved As EventHandler
        Private _horizontal As Boolean = True, _pos As Integer = 100, _fixed As SplitFixedPanel = SplitFixedPanel.Panel1
        Private _vis As SplitPanelVisibility = SplitPanelVisibility.Both
        Private ReadOnly _bar As New Control() With {.Cursor = Cursors.VSplit}
        Private _dragging As Boolean
        Private Const BarSize As Integer = 6
        Public Sub New()
            Panel1 = New SplitGroupPanel() With {.Name = "Panel1", .Text = "Panel1"}
            Panel2 = New SplitGroupPanel() With {.Name = "Panel2", .Text = "Panel2"}
            Controls.Add(Panel1)
            Controls.Add(_bar)
            Controls.Add(Panel2)
            AddHandler _bar.MouseDown, Sub(s, e) _dragging = (e.Button = MouseButtons.Left)
            AddHandler _bar.MouseUp, Sub(s, e)
                                         If _dragging Then RaiseEvent SplitterMoved(Me, EventArgs.Empty)
                                         _dragging = False
                                     End Sub
            AddHandler _bar.MouseMove, AddressOf Bar_MouseMove
            Size = New Size(400, 200)
        End Sub
        Public ReadOnly Property Panel1 As SplitGroupPanel
        Public ReadOnly Property Panel2 As SplitGroupPanel
        Public Property Horizontal As Boolean
            Get
                Return _horizontal
            End Get
            Set(v As Boolean)
                _horizontal = v : _bar.Cursor = If(v, Cursors.VSplit, Cursors.HSplit) : PerformLayout()
            End Set
        End Property
        Public Property FixedPanel As SplitFixedPanel
            Get
                Return _fixed
            End Get
            Set(v As SplitFixedPanel)
                _fixed = v : PerformLayout()
            End Set
        End Property
        Public Property SplitterPosition As Integer
            Get
                Return _pos
            End Get
            Set(v As Integer)
                If v = _pos Then Return
                _pos = Math.Max(0, v) : PerformLayout()
                RaiseEvent SplitterPositionChanged(Me, EventArgs.Empty)
            End Set
        End Property
        Public Property PanelVisibility As SplitPanelVisibility
            Get
                Return _vis
            End Get
            Set(v As SplitPanelVisibility)
                _vis = v : PerformLayout()
            End Set
        End Property
        Public Property IsSplitterFixed As Boolean
        ''' <summary>
        ''' CollapsePanel, Collapsed and ShowCaption are only stored, so no panel ever collapses,
        ''' whereas DevExpress collapses the chosen panel when Collapsed is set.
        ''' </summary>
        Public Property CollapsePanel As SplitCollapsePanel
        Public Property Collapsed As Boolean
        Public Property ShowCaption As Boolean
        Public ReadOnly Property SplitterBounds As Rectangle
            Get
                Return _bar.Bounds
            End Get
        End Property
        Private Sub Bar_MouseMove(sender As Object, e As MouseEventArgs)
            If Not _dragging OrElse IsSplitterFixed Then Return
            Dim p = PointToClient(_bar.PointToScreen(e.Location))
            Dim total = If(_horizontal, Width, Height)
            Dim at = If(_horizontal, p.X, p.Y)
            SplitterPosition = If(_fixed = SplitFixedPanel.Panel2, total - at - BarSize \ 2, at - BarSize \ 2)
        End Sub
        Protected Overrides Sub OnLayout(e As LayoutEventArgs)
            MyBase.OnLayout(e)
            If Panel1 Is Nothing Then Return
            Dim r = ClientRectangle
            Panel1.Visible = _vis <> SplitPanelVisibility.Panel2
            Panel2.Visible = _vis <> SplitPanelVisibility.Panel1
            _bar.Visible = _vis = SplitPanelVisibility.Both
            If _vis = SplitPanelVisibility.Panel1 Then Panel1.Bounds = r : Return
            If _vis = SplitPanelVisibility.Panel2 Then Panel2.Bounds = r : Return
            Dim total = If(_horizontal, r.Width, r.Height)
            Dim first = If(_fixed = SplitFixedPanel.Panel2, total - _pos - BarSize, _pos)
            first = Math.Max(0, Math.Min(first, Math.Max(0, total - BarSize)))
            Dim second = Math.Max(0, total - first - BarSize)
            If _horizontal Then
                Panel1.SetBounds(0, 0, first, r.Height)
                _bar.SetBounds(first, 0, BarSize, r.Height)
                Panel2.SetBounds(first + BarSize, 0, second, r.Height)
            Else
                Panel1.SetBounds(0, 0, r.Width, first)
                _bar.SetBounds(0, first, r.Width, BarSize)
                Panel2.SetBounds(0, first + BarSize, r.Width, second)
            End If
        End Sub
        Public Function GetPanel(index As Integer) As SplitGroupPanel
            Return If(index = 1, Panel2, Panel1)
        End Function
    End Class

    Public Enum SplitCollapsePanel
        None = 0
        Panel1
        Panel2
    End Enum

    ''' <summary>Base of the list boxes: a WinForms list kept in step with Items or DataSource.</summary>
    Public Class BaseListBoxControl
        Inherits BaseStyleControl
        Public Event SelectedIndexChanged As EventHandler
        Public Event SelectedValueChanged As EventHandler
        ''' <summary>
        ''' DrawItem is never raised here, so handlers that draw items themselves never run and
        ''' items show as plain text, whereas DevExpress raises it for each item it paints.
        ''' </summary>
        Public Event DrawItem As DrawItemEventHandler
        Private ReadOnly _list As ListBox
        Private _sync As Integer
        Public Sub New()
            SetStyle(ControlStyles.Selectable, False)
            MyBase.TabStop = False
            _list = CreateList()
            _list.Dock = DockStyle.Fill
            _list.IntegralHeight = False
            AddHandler _list.SelectedIndexChanged, Sub(s, e)
                                                       If _sync = 0 Then
                                                           RaiseEvent SelectedIndexChanged(Me, EventArgs.Empty)
                                                           RaiseEvent SelectedValueChanged(Me, EventArgs.Empty)
                                                           OnTextChanged(EventArgs.Empty)
                                                       End If
                                                   End Sub
            AddHandler _list.Click, Sub(s, e) OnClick(e)
            AddHandler _list.DoubleClick, Sub(s, e) OnDoubleClick(e)
            AddHandler _list.KeyDown, Sub(s, e) OnKeyDown(e)
            AddHandler _list.KeyPress, Sub(s, e) OnKeyPress(e)
            AddHandler _list.MouseDown, Sub(s, e) OnMouseDown(e)
            AddHandler _list.MouseUp, Sub(s, e) OnMouseUp(e)
            AddHandler _list.LostFocus, Sub(s, e) OnLostFocus(e)
            Controls.Add(_list)
            Size = New Size(120, 95)
        End Sub
        Protected Overridable Function CreateList() As ListBox
            Return New ListBox()
        End Function
        Protected ReadOnly Property InnerList As ListBox
            Get
                Return _list
            End Get
        End Property
        Protected Sub Sync(a As Action)
            _sync += 1
            Try
                a()
            Finally
                _sync -= 1
            End Try
        End Sub
        ''' <summary>Puts these objects in the WinForms list, keeping the selected index where it can.</summary>
        Protected Sub MirrorItems(items As IEnumerable)
            If _list.DataSource IsNot Nothing Then Return
            Dim sel = _list.SelectedIndex
            Dim arr = items.Cast(Of Object).Select(Function(o) If(o, "")).ToArray()
            Sync(Sub()
                     _list.BeginUpdate()
                     _list.Items.Clear()
                     _list.Items.AddRange(arr)
                     _list.EndUpdate()
                 End Sub)
            If sel >= arr.Length Then sel = arr.Length - 1
            If sel >= 0 Then
                Sync(Sub() _list.SelectedIndex = sel)
            ElseIf sel <> _list.SelectedIndex Then
                RaiseEvent SelectedIndexChanged(Me, EventArgs.Empty)
            End If
        End Sub
        Public Property DataSource As Object
            Get
                Return _list.DataSource
            End Get
            Set(v As Object)
                _list.DataSource = v
                If v Is Nothing Then OnItemsReset()
            End Set
        End Property
        Protected Overridable Sub OnItemsReset()
        End Sub
        Public Property DisplayMember As String
            Get
                Return _list.DisplayMember
            End Get
            Set(v As String)
                _list.DisplayMember = v
            End Set
        End Property
        Public Property ValueMember As String
            Get
                Return _list.ValueMember
            End Get
            Set(v As String)
                _list.ValueMember = v
            End Set
        End Property
        Public ReadOnly Property ItemCount As Integer
            Get
                Return _list.Items.Count
            End Get
        End Property
        Public Property SelectedIndex As Integer
            Get
                Return _list.SelectedIndex
            End Get
            Set(v As Integer)
                If v >= _list.Items.Count Then v = -1
                _list.SelectedIndex = v
            End Set
        End Property
        Public Property SelectedItem As Object
            Get
                Return _list.SelectedItem
            End Get
            Set(v As Object)
                _list.SelectedItem = v
            End Set
        End Property
        Public Property SelectedValue As Object
            Get
                If _list.DataSource IsNot Nothing AndAlso _list.ValueMember <> "" Then Return _list.SelectedValue
                Return GetItemValue(_list.SelectedIndex)
            End Get
            Set(v As Object)
                If _list.DataSource IsNot Nothing AndAlso _list.ValueMember <> "" Then
                    _list.SelectedValue = v
                Else
                    For i = 0 To _list.Items.Count - 1
                        If Object.Equals(GetItemValue(i), v) Then _list.SelectedIndex = i : Return
                    Next
                    _list.SelectedIndex = -1
                End If
            End Set
        End Property
        Public ReadOnly Property SelectedItems As IList
            Get
                Return _list.SelectedItems.Cast(Of Object).ToList()
            End Get
        End Property
        Public ReadOnly Property SelectedIndices As IList(Of Integer)
            Get
                Return _list.SelectedIndices.Cast(Of Integer).ToList()
            End Get
        End Property
        Private _selMode As SelectionMode = SelectionMode.One
        ''' <summary>Kept as given; a checked list shows single selection, as WinForms' CheckedListBox allows no other.</summary>
        Public Property SelectionMode As SelectionMode
            Get
                Return _selMode
            End Get
            Set(v As SelectionMode)
                _selMode = v
                If TypeOf _list Is CheckedListBox AndAlso (v = SelectionMode.MultiExtended OrElse v = SelectionMode.MultiSimple) Then v = SelectionMode.One
                _list.SelectionMode = v
            End Set
        End Property
        Public Property MultiColumn As Boolean
            Get
                Return _list.MultiColumn
            End Get
            Set(v As Boolean)
                _list.MultiColumn = v
            End Set
        End Property
        Public Property ItemHeight As Integer
            Get
                Return _list.ItemHeight
            End Get
            Set(v As Integer)
                _list.ItemHeight = v
            End Set
        End Property
        Public Property TopIndex As Integer
            Get
                Return _list.TopIndex
            End Get
            Set(v As Integer)
                _list.TopIndex = v
            End Set
        End Property
        Public Property HorizontalScrollbar As Boolean
            Get
                Return _list.HorizontalScrollbar
            End Get
            Set(v As Boolean)
                _list.HorizontalScrollbar = v
            End Set
        End Property
        ''' <summary>
        ''' SortOrder, HotTrackItems, HighlightedItemStyle, ShowFocusRect and IncrementalSearch are
        ''' only stored, so items keep the order they were added in, whereas DevExpress sorts them
        ''' by SortOrder.
        ''' </summary>
        Public Property SortOrder As SortOrder
        Public Property HotTrackItems As Boolean
        Public Property HighlightedItemStyle As Integer
        Public Property ShowFocusRect As Boolean = True
        Public Property IncrementalSearch As Boolean
        Public ReadOnly Property ItemAppearance As New AppearanceObject()
        ''' <summary>The selected item's text.</summary>
        Public Overrides Property Text As String
            Get
                Return If(_list.SelectedIndex < 0, "", GetItemText(_list.SelectedIndex))
            End Get
            Set(v As String)
                Dim i = FindStringExact(v)
                If i >= 0 Then _list.SelectedIndex = i
            End Set
        End Property
        Public Function GetItem(index As Integer) As Object
            If index < 0 OrElse index >= _list.Items.Count Then Return Nothing
            Return _list.Items(index)
        End Function
        Public Overridable Function GetItemText(index As Integer) As String
            If index < 0 OrElse index >= _list.Items.Count Then Return ""
            Return _list.GetItemText(_list.Items(index))
        End Function
        Public Overridable Function GetItemValue(index As Integer) As Object
            If index < 0 OrElse index >= _list.Items.Count Then Return Nothing
            Dim it = _list.Items(index)
            If _list.DataSource IsNot Nothing AndAlso _list.ValueMember <> "" Then Return Repository.RepositoryItemLookUpEditBase.GetRowValue(it, _list.ValueMember)
            Dim cli = TryCast(it, CheckedListBoxItem)
            If cli IsNot Nothing Then Return cli.Value
            Dim li = TryCast(it, ListBoxItem)
            If li IsNot Nothing Then Return li.Value
            Return it
        End Function
        Public Function FindString(s As String) As Integer
            Return _list.FindString(s)
        End Function
        ''' <summary>
        ''' The upDown argument is not read: the search always runs forward from startIndex, as
        ''' WinForms' ListBox.FindString does, whereas DevExpress can also search upward.
        ''' </summary>
        Public Function FindString(s As String, startIndex As Integer, upDown As Boolean) As Integer
            Return _list.FindString(s, startIndex)
        End Function
        Public Function FindStringExact(s As String) As Integer
            Return _list.FindStringExact(s)
        End Function
        Public Function FindItem(value As Object) As Integer
            For i = 0 To _list.Items.Count - 1
                If Object.Equals(GetItemValue(i), value) Then Return i
            Next
            Return -1
        End Function
        Public Sub SetSelected(index As Integer, value As Boolean)
            _list.SetSelected(index, value)
        End Sub
        Public Function GetSelected(index As Integer) As Boolean
            Return _list.GetSelected(index)
        End Function
        Public Sub SelectAll()
            For i = 0 To _list.Items.Count - 1
                _list.SetSelected(i, True)
            Next
        End Sub
        Public Sub UnSelectAll()
            _list.ClearSelected()
        End Sub
        Public Sub ClearSelected()
            _list.ClearSelected()
        End Sub
        Public Sub BeginUpdate()
            _list.BeginUpdate()
        End Sub
        Public Sub EndUpdate()
            _list.EndUpdate()
        End Sub
        Public Function IndexFromPoint(p As Point) As Integer
            Return _list.IndexFromPoint(_list.PointToClient(PointToScreen(p)))
        End Function
        Public Function GetItemRectangle(index As Integer) As Rectangle
            Return _list.GetItemRectangle(index)
        End Function
        Protected Overrides Sub OnFontChanged(e As EventArgs)
            MyBase.OnFontChanged(e)
            If _list IsNot Nothing Then _list.Font = Font
        End Sub
        Protected Overrides Sub OnAppearanceChanged(sender As Object, e As EventArgs)
            MyBase.OnAppearanceChanged(sender, e)
            If _list IsNot Nothing Then Appearance.ApplyTo(_list)
        End Sub
        Protected Overrides Sub OnGotFocus(e As EventArgs)
            MyBase.OnGotFocus(e)
            If Not _list.Focused AndAlso _list.CanFocus Then _list.Focus()
        End Sub
        Public Shadows Property TabStop As Boolean
            Get
                Return _list.TabStop
            End Get
            Set(v As Boolean)
                _list.TabStop = v
            End Set
        End Property
    End Class

    Public Class ListBoxControl
        Inherits BaseListBoxControl
        Public Sub New()
            AddHandler Items.CollectionChanged, Sub(s, e) MirrorItems(Items)
        End Sub
        Public ReadOnly Property Items As New ListBoxItemCollection()
        Protected Overrides Sub OnItemsReset()
            MirrorItems(Items)
        End Sub
    End Class

    Public Class BaseCheckedListBoxControl
        Inherits BaseListBoxControl
        Public Event ItemCheck As Controls.ItemCheckEventHandler
        Public Event ItemChecking As ItemCheckingEventHandler
        Public Sub New()
            AddHandler Items.CollectionChanged, AddressOf OnItemsChanged
            AddHandler Box.ItemCheck, AddressOf Box_ItemCheck
        End Sub
        Protected Overrides Function CreateList() As ListBox
            Return New CheckedListBox() With {.CheckOnClick = False}
        End Function
        Private ReadOnly Property Box As CheckedListBox
            Get
                Return CType(InnerList, CheckedListBox)
            End Get
        End Property
        Public ReadOnly Property Items As New CheckedListBoxItemCollection()
        Private _syncChecks As Integer
        Private Sub OnItemsChanged(sender As Object, e As CollectionChangeEventArgs)
            If _syncChecks > 0 Then Return
            If e.Action = CollectionChangeAction.Refresh AndAlso TypeOf e.Element Is CheckedListBoxItem AndAlso Box.Items.Count = Items.Count Then
                Dim i = Items.IndexOf(CType(e.Element, CheckedListBoxItem))
                If i >= 0 Then ApplyCheck(i)
                Return
            End If
            MirrorItems(Items)
            For i = 0 To Items.Count - 1
                ApplyCheck(i)
            Next
        End Sub
        Private Sub ApplyCheck(i As Integer)
            If i >= Box.Items.Count OrElse Box.DataSource IsNot Nothing Then Return
            _syncChecks += 1
            Try
                If Box.GetItemCheckState(i) <> Items(i).CheckState Then Box.SetItemCheckState(i, Items(i).CheckState)
            Finally
                _syncChecks -= 1
            End Try
        End Sub
        Private Sub Box_ItemCheck(sender As Object, e As System.Windows.Forms.ItemCheckEventArgs)
            If _syncChecks > 0 Then Return
            Dim ce As New ItemCheckingEventArgs(e.Index, e.NewValue, e.CurrentValue)
            RaiseEvent ItemChecking(Me, ce)
            If ce.Cancel Then e.NewValue = e.CurrentValue : Return
            e.NewValue = ce.NewValue
            If Box.DataSource Is Nothing AndAlso e.Index < Items.Count Then
                _syncChecks += 1
                Try
                    Items(e.Index).CheckState = e.NewValue
                Finally
                    _syncChecks -= 1
                End Try
            End If
            RaiseEvent ItemCheck(Me, New Controls.ItemCheckEventArgs(e.Index, e.NewValue))
        End Sub
        Public Property CheckOnClick As Boolean
            Get
                Return Box.CheckOnClick
            End Get
            Set(v As Boolean)
                Box.CheckOnClick = v
            End Set
        End Property
        ''' <summary>
        ''' CheckMember is only stored: with a DataSource, check states live only in the inner
        ''' CheckedListBox and are never read from or written to that field, whereas DevExpress
        ''' binds each item's check to it.
        ''' </summary>
        Public Property CheckMember As String
        Public Function GetItemChecked(index As Integer) As Boolean
            Return GetItemCheckState(index) = CheckState.Checked
        End Function
        Public Function GetItemCheckState(index As Integer) As CheckState
            If Box.DataSource Is Nothing AndAlso index >= 0 AndAlso index < Items.Count Then Return Items(index).CheckState
            Return Box.GetItemCheckState(index)
        End Function
        Public Sub SetItemChecked(index As Integer, value As Boolean)
            SetItemCheckState(index, If(value, CheckState.Checked, CheckState.Unchecked))
        End Sub
        Public Sub SetItemCheckState(index As Integer, state As CheckState)
            Box.SetItemCheckState(index, state)
        End Sub
        Public Sub CheckAll()
            For i = 0 To Box.Items.Count - 1
                SetItemChecked(i, True)
            Next
        End Sub
        Public Sub UnCheckAll()
            For i = 0 To Box.Items.Count - 1
                SetItemChecked(i, False)
            Next
        End Sub
        Public Sub InvertCheckState()
            For i = 0 To Box.Items.Count - 1
                SetItemChecked(i, Not GetItemChecked(i))
            Next
        End Sub
        ''' <summary>Values of the checked items.</summary>
        Public ReadOnly Property CheckedItems As IList
            Get
                Dim l As New ArrayList()
                For i = 0 To Box.Items.Count - 1
                    If GetItemChecked(i) Then l.Add(GetItemValue(i))
                Next
                Return l
            End Get
        End Property
        Public ReadOnly Property CheckedIndices As IList(Of Integer)
            Get
                Dim l As New List(Of Integer)
                For i = 0 To Box.Items.Count - 1
                    If GetItemChecked(i) Then l.Add(i)
                Next
                Return l
            End Get
        End Property
        Public ReadOnly Property CheckedItemsCount As Integer
            Get
                Return CheckedIndices.Count
            End Get
        End Property
        Protected Overrides Sub OnItemsReset()
            OnItemsChanged(Items, New CollectionChangeEventArgs(CollectionChangeAction.Refresh, Nothing))
        End Sub
    End Class

    Public Class CheckedListBoxControl
        Inherits BaseCheckedListBoxControl
    End Class

End Namespace

Namespace DevExpress.XtraEditors.DXErrorProvider
    Public Enum ErrorType
        None = 0
        [Default]
        Information
        Warning
        Critical
        User1
        User2
        User3
        User4
        User5
        User6
        User7
        User8
        User9
    End Enum

    ''' <summary>Keeps an error text and type per control and shows them through a WinForms ErrorProvider.</summary>
    Public Class DXErrorProvider
        Inherits Component
        Implements ISupportInitialize
        Private ReadOnly _shown As New ErrorProvider() With {.BlinkStyle = ErrorBlinkStyle.NeverBlink}
        Private ReadOnly _errors As New Dictionary(Of Control, KeyValuePair(Of String, ErrorType))
        Public Sub New()
        End Sub
        Public Sub New(container As IContainer)
            If container IsNot Nothing Then container.Add(Me)
        End Sub
        Public Sub New(parentControl As ContainerControl)
            ContainerControl = parentControl
        End Sub
        Public Property ContainerControl As ContainerControl
            Get
                Return _shown.ContainerControl
            End Get
            Set(v As ContainerControl)
                _shown.ContainerControl = v
            End Set
        End Property
        ''' <summary>
        ''' DataSource and DataMember are only stored and UpdateBinding does nothing, so no errors
        ''' are taken from bound data, whereas DevExpress collects them from a data source that
        ''' reports its own errors.
        ''' </summary>
        Public Property DataSource As Object
        Public Property DataMember As String
        Public Sub SetError(control As Control, errorText As String)
            SetError(control, errorText, If(_errors.ContainsKey(control), _errors(control).Value, ErrorType.Default))
        End Sub
        Public Sub SetError(control As Control, errorText As String, errorType As ErrorType)
            If control Is Nothing Then Return
            If String.IsNullOrEmpty(errorText) Then
                _errors.Remove(control)
            Else
                _errors(control) = New KeyValuePair(Of String, ErrorType)(errorText, errorType)
            End If
            ' Only the text reaches the WinForms ErrorProvider, so every ErrorType shows the same
            ' icon, whereas DevExpress shows a different icon for Information, Warning or
            ' Critical.
            _shown.SetError(control, If(errorText, ""))
        End Sub
        Public Sub SetErrorType(control As Control, errorType As ErrorType)
            If control Is Nothing Then Return
            Dim txt = If(_errors.ContainsKey(control), _errors(control).Key, "")
            If txt <> "" Then _errors(control) = New KeyValuePair(Of String, ErrorType)(txt, errorType)
        End Sub
        Public Function GetError(control As Control) As String
            Return If(control IsNot Nothing AndAlso _errors.ContainsKey(control), _errors(control).Key, "")
        End Function
        Public Function GetErrorType(control As Control) As ErrorType
            Return If(control IsNot Nothing AndAlso _errors.ContainsKey(control), _errors(control).Value, ErrorType.None)
        End Function
        Public Sub SetIconAlignment(control As Control, alignment As ErrorIconAlignment)
            _shown.SetIconAlignment(control, alignment)
        End Sub
        Public Sub ClearErrors()
            For Each c In _errors.Keys.ToList()
                _shown.SetError(c, "")
            Next
            _errors.Clear()
        End Sub
        Public ReadOnly Property HasErrors As Boolean
            Get
                Return _errors.Count > 0
            End Get
        End Property
        Public ReadOnly Property HasErrorsOfType(errorType As ErrorType) As Boolean
            Get
                Return _errors.Values.Any(Function(v) v.Value = errorType)
            End Get
        End Property
        Public Function GetControlsWithError() As IList(Of Control)
            Return _errors.Keys.ToList()
        End Function
        Public Function GetControlsWithError(errorType As ErrorType) As IList(Of Control)
            Return _errors.Where(Function(kv) kv.Value.Value = errorType).Select(Function(kv) kv.Key).ToList()
        End Function
        Public Sub UpdateBinding()
        End Sub
        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub
        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub
        Protected Overrides Sub Dispose(disposing As Boolean)
            If disposing Then _shown.Dispose()
            MyBase.Dispose(disposing)
        End Sub
    End Class
End Namespace

Namespace DevExpress.XtraSplashScreen
    ''' <summary>A splash form; ProcessCommand receives commands sent to it.</summary>
    Public Class SplashScreen
        Inherits DevExpress.XtraEditors.XtraForm
        Public Sub New()
            FormBorderStyle = FormBorderStyle.None
            StartPosition = FormStartPosition.CenterScreen
            ShowInTaskbar = False
        End Sub
        Public Overridable Sub ProcessCommand(cmd As [Enum], arg As Object)
        End Sub
        Public Property ShowMode As Integer
    End Class

    Public Class SplashScreenManager
        Inherits Component
        Private Shared _form As SplashScreen
        Public Shared ReadOnly Property [Default] As SplashScreenManager
            Get
                Return If(_form Is Nothing, Nothing, New SplashScreenManager())
            End Get
        End Property
        ''' <summary>
        ''' The splash form is created and shown on the calling thread, so it does not repaint while
        ''' that thread is busy, whereas DevExpress runs the splash screen on a thread of its own.
        ''' </summary>
        Public Shared Sub ShowForm(type As Type)
            CloseForm()
            _form = TryCast(Activator.CreateInstance(type), SplashScreen)
            If _form IsNot Nothing Then _form.Show()
        End Sub
        Public Shared Sub ShowForm(parent As Form, type As Type)
            ShowForm(type)
        End Sub
        Public Shared Sub CloseForm()
            CloseForm(False)
        End Sub
        ''' <summary>
        ''' throwException is not read: closing when no splash is shown is always silent, whereas
        ''' DevExpress throws in that case when it is True.
        ''' </summary>
        Public Shared Sub CloseForm(throwException As Boolean)
            If _form IsNot Nothing Then _form.Close() : _form.Dispose()
            _form = Nothing
        End Sub
        Public Sub SendCommand(cmd As [Enum], arg As Object)
            If _form IsNot Nothing Then _form.ProcessCommand(cmd, arg)
        End Sub
        Public Shared ReadOnly Property IsSplashFormVisible As Boolean
            Get
                Return _form IsNot Nothing AndAlso _form.Visible
            End Get
        End Property
    End Class
End Namespace
