' Stand-in for AutoCAD's managed API: Autodesk.AutoCAD.Runtime, .Colors, .GraphicsInterface, .Windows, .Internal.
Namespace Autodesk.AutoCAD.Runtime

    Public Enum ErrorStatus
        OK = 0
        NotImplementedYet = 3
        NotApplicable = 4
        InvalidInput = 5
        InvalidIndex = 20
        KeyNotFound = 25
        NullObjectId = 36
        UnknownHandle = 34
        NullExtents = 37
        NotOpenForWrite = 69
        WasErased = 87
        NoDatabase = 90
        DuplicateKey = 92
        DuplicateRecordName = 96
        AlreadyInDb = 100
        InvalidSymbolTableName = 108
        UndefinedLineType = 119
        FilerError = 140
        FileNotFound = 145
        RegisteredApplicationIdNotFound = 193
        InvalidResBuf = 208
        NoActiveTransactions = 295
        UserBreak = 370
    End Enum

    ''' <summary>AutoCAD's exception: carries the ErrorStatus; Message is the status name as AutoCAD's is.</summary>
    Public Class Exception
        Inherits System.Exception
        Public ReadOnly Property ErrorStatus As ErrorStatus
        Private ReadOnly _detail As String
        Public Sub New()
            Me.New(ErrorStatus.OK)
        End Sub
        Public Sub New(errorStatus As ErrorStatus)
            MyBase.New("e" & errorStatus.ToString())
            Me.ErrorStatus = errorStatus
        End Sub
        Public Sub New(errorStatus As ErrorStatus, message As String)
            MyBase.New("e" & errorStatus.ToString())
            Me.ErrorStatus = errorStatus : _detail = message
        End Sub
        ''' <summary>What went wrong, in words (the stand-in's own addition).</summary>
        Public ReadOnly Property Detail As String
            Get
                Return _detail
            End Get
        End Property
    End Class

    <Flags>
    Public Enum CommandFlags
        Modal = 0
        Transparent = 1
        UsePickSet = 2
        Redraw = 4
        NoPaperSpace = 64
        NoTileMode = 32
        Session = &H200000
        DocExclusiveLock = &H4000
    End Enum

    <AttributeUsage(AttributeTargets.Method, AllowMultiple:=True)>
    Public Class CommandMethodAttribute
        Inherits Attribute
        Public ReadOnly Property GlobalName As String
        Public ReadOnly Property GroupName As String
        Public ReadOnly Property LocalizedNameId As String
        Public ReadOnly Property Flags As CommandFlags
        Public Sub New(globalName As String)
            Me.GlobalName = globalName
        End Sub
        Public Sub New(globalName As String, flags As CommandFlags)
            Me.GlobalName = globalName : Me.Flags = flags
        End Sub
        Public Sub New(groupName As String, globalName As String, flags As CommandFlags)
            Me.GroupName = groupName : Me.GlobalName = globalName : Me.Flags = flags
        End Sub
        Public Sub New(groupName As String, globalName As String, localizedNameId As String, flags As CommandFlags)
            Me.GroupName = groupName : Me.GlobalName = globalName : Me.LocalizedNameId = localizedNameId : Me.Flags = flags
        End Sub
    End Class

    <AttributeUsage(AttributeTargets.Method)>
    Public Class LispFunctionAttribute
        Inherits Attribute
        Public ReadOnly Property GlobalName As String
        Public Sub New(globalName As String)
            Me.GlobalName = globalName
        End Sub
    End Class

    <AttributeUsage(AttributeTargets.Assembly)>
    Public Class CommandClassAttribute
        Inherits Attribute
        Public ReadOnly Property Type As Type
        Public Sub New(type As Type)
            Me.Type = type
        End Sub
    End Class

    <AttributeUsage(AttributeTargets.Assembly)>
    Public Class ExtensionApplicationAttribute
        Inherits Attribute
        Public ReadOnly Property Type As Type
        Public Sub New(type As Type)
            Me.Type = type
        End Sub
    End Class

    Public Interface IExtensionApplication
        Sub Initialize()
        Sub Terminate()
    End Interface

    Public Enum AngularUnitFormat
        Degrees = 0
        DegreesMinutesSeconds = 1
        Grads = 2
        Radians = 3
        Surveyor = 4
    End Enum

    Public Enum DistanceUnitFormat
        Current = -1
        Scientific = 1
        [Decimal] = 2
        Engineering = 3
        Architectural = 4
        Fractional = 5
    End Enum

    Public NotInheritable Class Converter
        Private Shared ReadOnly Inv As Globalization.CultureInfo = Globalization.CultureInfo.InvariantCulture
        ''' <summary>Formats an angle (radians) as AutoCAD's ANGTOS does, e.g. 45d30'15" for degrees/minutes/seconds.</summary>
        Public Shared Function AngleToString(value As Double, format As AngularUnitFormat, precision As Integer) As String
            Dim deg = value * 180 / Math.PI
            deg = deg Mod 360
            If deg < 0 Then deg += 360
            Select Case format
                Case AngularUnitFormat.Degrees
                    Return Math.Round(deg, precision).ToString("0." & New String("0"c, Math.Max(0, precision)), Inv).TrimEnd("."c)
                Case AngularUnitFormat.Grads
                    Return Math.Round(deg * 400 / 360, precision).ToString("0." & New String("0"c, Math.Max(0, precision)), Inv).TrimEnd("."c) & "g"
                Case AngularUnitFormat.Radians
                    Return Math.Round(deg * Math.PI / 180, precision).ToString("0." & New String("0"c, Math.Max(0, precision)), Inv).TrimEnd("."c) & "r"
                Case AngularUnitFormat.Surveyor
                    If deg = 90 Then Return "E"
                    If deg = 270 Then Return "W"
                    If deg < 90 Then
                        Return "N " & Dms(90 - deg, precision) & " E"
                    ElseIf deg < 180 Then
                        Return "N " & Dms(deg - 90, precision) & " W"
                    ElseIf deg < 270 Then
                        Return "S " & Dms(270 - deg, precision) & " W"
                    Else
                        Return "S " & Dms(deg - 270, precision) & " E"
                    End If
                Case Else
                    Return Dms(deg, precision)
            End Select
        End Function
        Private Shared Function Dms(deg As Double, precision As Integer) As String
            If precision <= 0 Then Return CLng(Math.Round(deg)).ToString(Inv) & "d"
            If precision <= 2 Then
                Dim totalMin = Math.Round(deg * 60)
                Return CLng(Math.Floor(totalMin / 60)).ToString(Inv) & "d" & CLng(totalMin Mod 60).ToString(Inv) & "'"
            End If
            Dim dec = Math.Max(0, precision - 4)
            Dim totalSec = Math.Round(deg * 3600, dec)
            Dim d = Math.Floor(totalSec / 3600 + 0.000000000001)
            Dim m = Math.Floor((totalSec - d * 3600) / 60 + 0.000000000001)
            Dim s = totalSec - d * 3600 - m * 60
            If s < 0 Then s = 0
            Return CLng(d).ToString(Inv) & "d" & CLng(m).ToString(Inv) & "'" & s.ToString("0." & New String("0"c, dec), Inv).TrimEnd("."c) & """"
        End Function
        ''' <summary>
        ''' The format argument is not read here: every distance comes out as fixed-point decimal
        ''' with precision digits, so 1.5 with precision 2 gives "1.50" even for Architectural,
        ''' whereas AutoCAD writes the distance in the chosen unit format.
        ''' </summary>
        Public Shared Function DistanceToString(value As Double, format As DistanceUnitFormat, precision As Integer) As String
            Return value.ToString("F" & precision, Inv)
        End Function
        ''' <summary>
        ''' Only a plain invariant-culture number of degrees is read, so "90" gives π/2, and
        ''' notation such as 45d30' makes Double.Parse throw a FormatException, whereas AutoCAD
        ''' parses angles written in its angular unit formats.
        ''' </summary>
        Public Shared Function StringToAngle(value As String) As Double
            Return Double.Parse(value, Inv) * Math.PI / 180
        End Function
    End Class

End Namespace

Namespace Autodesk.AutoCAD.Colors

    Public Enum ColorMethod
        ByLayer = 192
        ByBlock = 193
        ByColor = 194
        ByAci = 195
        ByPen = 196
        Foreground = 197
        LayerOff = 198
        LayerFrozen = 199
        None = 200
    End Enum

    Public Class Color
        Public ReadOnly Property ColorMethod As ColorMethod
        Private ReadOnly _index As Short
        Private ReadOnly _rgb As Global.System.Drawing.Color
        Private Sub New(m As ColorMethod, index As Short, rgb As Global.System.Drawing.Color)
            ColorMethod = m : _index = index : _rgb = rgb
        End Sub
        ''' <summary>ACI colour; ByColor with an index is kept as that index (as AutoCAD maps it).</summary>
        Public Shared Function FromColorIndex(colorMethod As ColorMethod, colorIndex As Short) As Color
            Select Case colorMethod
                Case ColorMethod.ByLayer : Return New Color(colorMethod, 256, Global.System.Drawing.Color.White)
                Case ColorMethod.ByBlock : Return New Color(colorMethod, 0, Global.System.Drawing.Color.White)
                Case Else : Return New Color(ColorMethod.ByAci, colorIndex, AciToRgb(colorIndex))
            End Select
        End Function
        Public Shared Function FromRgb(red As Byte, green As Byte, blue As Byte) As Color
            Return New Color(ColorMethod.ByColor, NearestAci(red, green, blue), Global.System.Drawing.Color.FromArgb(red, green, blue))
        End Function
        Public Shared Function FromColor(value As Global.System.Drawing.Color) As Color
            Return FromRgb(value.R, value.G, value.B)
        End Function
        Public ReadOnly Property ColorIndex As Short
            Get
                Return _index
            End Get
        End Property
        Public ReadOnly Property ColorValue As Global.System.Drawing.Color
            Get
                Return _rgb
            End Get
        End Property
        Public ReadOnly Property Red As Byte
            Get
                Return _rgb.R
            End Get
        End Property
        Public ReadOnly Property Green As Byte
            Get
                Return _rgb.G
            End Get
        End Property
        Public ReadOnly Property Blue As Byte
            Get
                Return _rgb.B
            End Get
        End Property
        Public ReadOnly Property IsByLayer As Boolean
            Get
                Return ColorMethod = ColorMethod.ByLayer
            End Get
        End Property
        Public ReadOnly Property IsByBlock As Boolean
            Get
                Return ColorMethod = ColorMethod.ByBlock
            End Get
        End Property
        Public ReadOnly Property IsByAci As Boolean
            Get
                Return ColorMethod = ColorMethod.ByAci
            End Get
        End Property
        Public ReadOnly Property ColorNameForDisplay As String
            Get
                Select Case ColorMethod
                    Case ColorMethod.ByLayer : Return "BYLAYER"
                    Case ColorMethod.ByBlock : Return "BYBLOCK"
                End Select
                Dim names = {"", "red", "yellow", "green", "cyan", "blue", "magenta", "white"}
                If _index >= 1 AndAlso _index <= 7 Then Return names(_index)
                Return _index.ToString()
            End Get
        End Property
        Public Overrides Function ToString() As String
            Return ColorNameForDisplay
        End Function
        Public Overrides Function Equals(obj As Object) As Boolean
            Dim c = TryCast(obj, Color)
            Return c IsNot Nothing AndAlso c.ColorMethod = ColorMethod AndAlso c._index = _index
        End Function
        Public Overrides Function GetHashCode() As Integer
            Return _index
        End Function
        ''' <summary>
        ''' Only ACI 1 to 6, 8 and 9 get their own colours here, and 7 and every other index, 10 to
        ''' 255 included, come back white, whereas AutoCAD gives each of its 255 indices its own
        ''' palette colour; FromRgb's nearest index is therefore picked from 1 to 9 only.
        ''' </summary>
        Private Shared Function AciToRgb(i As Short) As Global.System.Drawing.Color
            Select Case i
                Case 1 : Return Global.System.Drawing.Color.FromArgb(255, 0, 0)
                Case 2 : Return Global.System.Drawing.Color.FromArgb(255, 255, 0)
                Case 3 : Return Global.System.Drawing.Color.FromArgb(0, 255, 0)
                Case 4 : Return Global.System.Drawing.Color.FromArgb(0, 255, 255)
                Case 5 : Return Global.System.Drawing.Color.FromArgb(0, 0, 255)
                Case 6 : Return Global.System.Drawing.Color.FromArgb(255, 0, 255)
                Case 8 : Return Global.System.Drawing.Color.FromArgb(128, 128, 128)
                Case 9 : Return Global.System.Drawing.Color.FromArgb(192, 192, 192)
                Case Else : Return Global.System.Drawing.Color.FromArgb(255, 255, 255)
            End Select
        End Function
        Private Shared Function NearestAci(r As Byte, g As Byte, b As Byte) As Short
            Dim best As Short = 7, bd = Integer.MaxValue
            For i As Short = 1 To 9
                Dim c = AciToRgb(i)
                Dim d = (CInt(c.R) - r) ^ 2 + (CInt(c.G) - g) ^ 2 + (CInt(c.B) - b) ^ 2
                If d < bd Then bd = CInt(d) : best = i
            Next
            Return best
        End Function
    End Class

    Public Structure Transparency
        Public ReadOnly Property Alpha As Byte
        Public Sub New(alpha As Byte)
            Me.Alpha = alpha
        End Sub
    End Structure

End Namespace

Namespace Autodesk.AutoCAD.GraphicsInterface

    Public MustInherit Class Drawable
        Inherits DatabaseServices.RXObject
        Public Overridable ReadOnly Property Bounds As DatabaseServices.Extents3d?
            Get
                Return Nothing
            End Get
        End Property
        Public Overridable ReadOnly Property IsPersistent As Boolean
            Get
                Return True
            End Get
        End Property
    End Class

    Public Structure FontDescriptor
        Public Property TypeFace As String
        Public Property Bold As Boolean
        Public Property Italic As Boolean
        Public Property CharacterSet As Integer
        Public Property PitchAndFamily As Integer
        Public Sub New(typeFace As String, bold As Boolean, italic As Boolean, characterSet As Integer, pitchAndFamily As Integer)
            Me.TypeFace = typeFace : Me.Bold = bold : Me.Italic = italic : Me.CharacterSet = characterSet : Me.PitchAndFamily = pitchAndFamily
        End Sub
    End Structure

End Namespace

Namespace Autodesk.AutoCAD.Internal
    Public NotInheritable Class Utils
        ''' <summary>No font previews here: returns a null bitmap handle, which callers treat as no image.</summary>
        Public Shared Function GetFontImage(textStyleId As DatabaseServices.ObjectId) As IntPtr
            Return IntPtr.Zero
        End Function
    End Class
End Namespace

Namespace Autodesk.AutoCAD.Windows

    ''' <summary>Picks a loaded linetype of the active drawing from a list.</summary>
    Public Class LinetypeDialog
        Public Property Linetype As DatabaseServices.ObjectId
        Public Property IncludeByBlockByLayer As Boolean
        Public Function ShowDialog() As Global.System.Windows.Forms.DialogResult
            Dim db = DatabaseServices.HostApplicationServices.WorkingDatabase
            Using f As New Global.System.Windows.Forms.Form() With {.Text = "Select Linetype", .Width = 300, .Height = 300, .StartPosition = Global.System.Windows.Forms.FormStartPosition.CenterParent}
                Dim lb As New Global.System.Windows.Forms.ListBox() With {.Dock = Global.System.Windows.Forms.DockStyle.Fill}
                Dim ok As New Global.System.Windows.Forms.Button() With {.Text = "OK", .Dock = Global.System.Windows.Forms.DockStyle.Bottom, .DialogResult = Global.System.Windows.Forms.DialogResult.OK}
                Dim ids As New List(Of DatabaseServices.ObjectId)
                For Each id As DatabaseServices.ObjectId In CType(db.LinetypeTableId.GetObject(DatabaseServices.OpenMode.ForRead), DatabaseServices.SymbolTable)
                    Dim r = CType(id.GetObject(DatabaseServices.OpenMode.ForRead), DatabaseServices.LinetypeTableRecord)
                    If Not IncludeByBlockByLayer AndAlso (r.Name = "ByBlock" OrElse r.Name = "ByLayer") Then Continue For
                    ids.Add(id) : lb.Items.Add(r.Name)
                Next
                f.Controls.Add(lb) : f.Controls.Add(ok) : f.AcceptButton = ok
                Dim res = AcadHost.HostSession.ShowFormModal(f)
                If res = Global.System.Windows.Forms.DialogResult.OK AndAlso lb.SelectedIndex >= 0 Then Linetype = ids(lb.SelectedIndex) Else res = Global.System.Windows.Forms.DialogResult.Cancel
                Return res
            End Using
        End Function
    End Class

    Public Class Window
        Public ReadOnly Property Handle As IntPtr
        Friend Sub New(h As IntPtr)
            Handle = h
        End Sub
    End Class

End Namespace

Namespace Autodesk.AutoCAD.DatabaseServices.Filters
End Namespace
Namespace Autodesk.AutoCAD.DatabaseServices.DatabaseVariables
End Namespace
Namespace Autodesk.AutoCAD.Windows.Data
End Namespace
Namespace Autodesk.AutoCAD.Publishing
End Namespace
Namespace Autodesk.AutoCAD.BoundaryRepresentation
End Namespace
Namespace Autodesk.AutoCAD.Ribbon
End Namespace
Namespace Autodesk.Windows
End Namespace
Namespace Autodesk.Aec
End Namespace
Namespace ManagedMapApi
End Namespace
