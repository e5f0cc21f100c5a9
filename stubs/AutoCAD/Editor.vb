' Stand-in for AutoCAD's managed API: Autodesk.AutoCAD.EditorInput (prompts answered from the host's command line, selection with DXF filters).
Imports System.Text.RegularExpressions
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports AcadHost

Namespace Autodesk.AutoCAD.EditorInput

    Public Enum PromptStatus
        None = 5000
        Modeless = 5027
        Other = -5006
        Keyword = -5005
        Cancel = -5002
        [Error] = -5001
        OK = 5100
    End Enum

    Public Class Keyword
        Public Property GlobalName As String
        Public Property LocalName As String
        Public Property DisplayName As String
    End Class

    Public Class KeywordCollection
        Inherits Collections.ObjectModel.Collection(Of Keyword)
        Public Property [Default] As String
        Public Overloads Sub Add(globalAndLocalName As String)
            Add(New Keyword() With {.GlobalName = globalAndLocalName, .LocalName = globalAndLocalName, .DisplayName = globalAndLocalName})
        End Sub
        Public Overloads Sub Add(globalName As String, localName As String)
            Add(New Keyword() With {.GlobalName = globalName, .LocalName = localName, .DisplayName = localName})
        End Sub
        Public Overloads Sub Add(globalName As String, localName As String, displayName As String)
            Add(New Keyword() With {.GlobalName = globalName, .LocalName = localName, .DisplayName = displayName})
        End Sub
        Friend Function Match(text As String) As String
            For Each k In Me
                If k.LocalName.StartsWith(text, StringComparison.OrdinalIgnoreCase) OrElse k.GlobalName.StartsWith(text, StringComparison.OrdinalIgnoreCase) Then Return k.GlobalName
            Next
            Return Nothing
        End Function
    End Class

    Public MustInherit Class PromptOptions
        Public Property Message As String = ""
        Public Property AllowNone As Boolean
        Public Property AppendKeywordsToMessage As Boolean = True
        Public ReadOnly Property Keywords As New KeywordCollection()
        Protected Sub New(message As String)
            Me.Message = If(message, "")
        End Sub
        Public Sub SetMessageAndKeywords(messageAndKeywords As String, globalKeywords As String)
            Message = messageAndKeywords
            For Each k In globalKeywords.Split(" "c)
                If k <> "" Then Keywords.Add(k)
            Next
        End Sub
    End Class

    Public Class PromptPointOptions
        Inherits PromptOptions
        Public Property BasePoint As Point3d
        Public Property UseBasePoint As Boolean
        Public Property UseDashedLine As Boolean
        Public Property AllowArbitraryInput As Boolean
        Public Sub New(message As String)
            MyBase.New(message)
        End Sub
        Public Sub New(messageAndKeywords As String, globalKeywords As String)
            MyBase.New("")
            SetMessageAndKeywords(messageAndKeywords, globalKeywords)
        End Sub
    End Class

    Public Class PromptCornerOptions
        Inherits PromptPointOptions
        Public Sub New(message As String, basePoint As Point3d)
            MyBase.New(message)
            Me.BasePoint = basePoint
        End Sub
    End Class

    Public Class PromptDistanceOptions
        Inherits PromptPointOptions
        Public Property AllowNegative As Boolean
        Public Property AllowZero As Boolean = True
        Public Property DefaultValue As Double
        Public Property UseDefaultValue As Boolean
        Public Property Only2d As Boolean
        Public Sub New(message As String)
            MyBase.New(message)
        End Sub
    End Class

    Public Class PromptAngleOptions
        Inherits PromptPointOptions
        Public Property DefaultValue As Double
        Public Property UseDefaultValue As Boolean
        Public Sub New(message As String)
            MyBase.New(message)
        End Sub
    End Class

    Public Class PromptDoubleOptions
        Inherits PromptOptions
        Public Property AllowNegative As Boolean = True
        Public Property AllowZero As Boolean = True
        Public Property DefaultValue As Double
        Public Property UseDefaultValue As Boolean
        Public Sub New(message As String)
            MyBase.New(message)
        End Sub
    End Class

    Public Class PromptIntegerOptions
        Inherits PromptOptions
        Public Property AllowNegative As Boolean = True
        Public Property AllowZero As Boolean = True
        Public Property DefaultValue As Integer
        Public Property UseDefaultValue As Boolean
        Public Property LowerLimit As Integer = Integer.MinValue
        Public Property UpperLimit As Integer = Integer.MaxValue
        Public Sub New(message As String)
            MyBase.New(message)
        End Sub
    End Class

    Public Class PromptStringOptions
        Inherits PromptOptions
        Public Property AllowSpaces As Boolean
        Public Property DefaultValue As String = ""
        Public Property UseDefaultValue As Boolean
        Public Sub New(message As String)
            MyBase.New(message)
        End Sub
    End Class

    Public Class PromptKeywordOptions
        Inherits PromptOptions
        Public Sub New(message As String)
            MyBase.New(message)
        End Sub
        Public Sub New(messageAndKeywords As String, globalKeywords As String)
            MyBase.New("")
            SetMessageAndKeywords(messageAndKeywords, globalKeywords)
        End Sub
    End Class

    Public Class PromptEntityOptions
        Inherits PromptOptions
        Friend ReadOnly Allowed As New List(Of Tuple(Of Type, Boolean))
        Friend RejectMessage As String = "Object of the wrong type."
        Public Property AllowObjectOnLockedLayer As Boolean
        Public Sub New(message As String)
            MyBase.New(message)
        End Sub
        Public Sub AddAllowedClass(type As Type, exactMatch As Boolean)
            Allowed.Add(Tuple.Create(type, exactMatch))
        End Sub
        Public Sub RemoveAllowedClass(type As Type)
            Allowed.RemoveAll(Function(t) t.Item1 Is type)
        End Sub
        Public Sub SetRejectMessage(message As String)
            RejectMessage = message
        End Sub
        Friend Function IsAllowed(o As DBObject) As Boolean
            If Allowed.Count = 0 Then Return True
            Return Allowed.Any(Function(a) If(a.Item2, o.GetType() Is a.Item1, a.Item1.IsInstanceOfType(o)))
        End Function
    End Class

    Public Class PromptNestedEntityOptions
        Inherits PromptEntityOptions
        Public Sub New(message As String)
            MyBase.New(message)
        End Sub
    End Class

    Public Class PromptSelectionOptions
        Public Property MessageForAdding As String = "Select objects:"
        Public Property MessageForRemoval As String = "Remove objects:"
        Public Property SingleOnly As Boolean
        Public Property SinglePickInSpace As Boolean
        Public Property AllowDuplicates As Boolean
        Public Property RejectObjectsOnLockedLayers As Boolean
        Public Property RejectObjectsFromNonCurrentSpace As Boolean
        Public Property AllowSubSelections As Boolean
        Public ReadOnly Property Keywords As New KeywordCollection()
    End Class

    Public Class PromptResult
        Public ReadOnly Property Status As PromptStatus
        Public ReadOnly Property StringResult As String
        Friend Sub New(status As PromptStatus, s As String)
            Me.Status = status : StringResult = s
        End Sub
    End Class

    Public Class PromptPointResult
        Inherits PromptResult
        Public ReadOnly Property Value As Point3d
        Friend Sub New(status As PromptStatus, s As String, p As Point3d)
            MyBase.New(status, s)
            Value = p
        End Sub
    End Class

    Public Class PromptDoubleResult
        Inherits PromptResult
        Public ReadOnly Property Value As Double
        Friend Sub New(status As PromptStatus, s As String, v As Double)
            MyBase.New(status, s)
            Value = v
        End Sub
    End Class

    Public Class PromptIntegerResult
        Inherits PromptResult
        Public ReadOnly Property Value As Integer
        Friend Sub New(status As PromptStatus, s As String, v As Integer)
            MyBase.New(status, s)
            Value = v
        End Sub
    End Class

    Public Class PromptEntityResult
        Inherits PromptResult
        Public ReadOnly Property ObjectId As ObjectId
        Public ReadOnly Property PickedPoint As Point3d
        Friend Sub New(status As PromptStatus, s As String, id As ObjectId, p As Point3d)
            MyBase.New(status, s)
            ObjectId = id : PickedPoint = p
        End Sub
    End Class

    Public Class PromptSelectionResult
        Public ReadOnly Property Status As PromptStatus
        Public ReadOnly Property Value As SelectionSet
        Friend Sub New(status As PromptStatus, v As SelectionSet)
            Me.Status = status : Value = v
        End Sub
    End Class

    Public Enum SelectionMethod
        NonGraphical = 0
        PickPoint = 1
        Window = 2
        Crossing = 3
        Fence = 4
        SubEntity = 5
    End Enum

    Public Class SelectedObject
        Public ReadOnly Property ObjectId As ObjectId
        Public ReadOnly Property SelectionMethod As SelectionMethod
        ''' <summary>
        ''' The gsMarker argument is dropped here, so this stub has no graphics-system marker to
        ''' report; AutoCAD's SelectedObject keeps it and exposes it as GraphicsSystemMarker.
        ''' </summary>
        Public Sub New(id As ObjectId, method As SelectionMethod, gsMarker As IntPtr)
            ObjectId = id : SelectionMethod = method
        End Sub
    End Class

    Public Class SelectionSet
        Implements IEnumerable
        Private ReadOnly _ids As List(Of ObjectId)
        Friend Sub New(ids As IEnumerable(Of ObjectId))
            _ids = ids.Distinct().ToList()
        End Sub
        Public Shared Function FromObjectIds(ids As ObjectId()) As SelectionSet
            Return New SelectionSet(ids)
        End Function
        Public ReadOnly Property Count As Integer
            Get
                Return _ids.Count
            End Get
        End Property
        Default Public ReadOnly Property Item(index As Integer) As SelectedObject
            Get
                ' Every item is reported as NonGraphical in this stub, whatever way the object was
                ' picked; AutoCAD's selection sets record the real selection method, such as
                ' PickPoint or Window, for each object.
                Return New SelectedObject(_ids(index), SelectionMethod.NonGraphical, IntPtr.Zero)
            End Get
        End Property
        Public Function GetObjectIds() As ObjectId()
            Return _ids.ToArray()
        End Function
        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return _ids.Select(Function(i) New SelectedObject(i, SelectionMethod.NonGraphical, IntPtr.Zero)).ToList().GetEnumerator()
        End Function
    End Class

    Public Class SelectionFilter
        Private ReadOnly _values As TypedValue()
        Public Sub New(value As TypedValue())
            _values = If(value, New TypedValue() {})
        End Sub
        Public Function GetFilter() As TypedValue()
            Return _values
        End Function
        ''' <summary>Whether an entity passes: codes 0, 8, 100, 410, 1001, 1000 (and 1, 2, 5, 6, 7, 62), with -4 &lt;AND/&lt;OR/&lt;NOT/&lt;XOR groups.</summary>
        Friend Function Matches(e As Entity) As Boolean
            Dim i = 0
            Return EvalList(e, i, "AND", Nothing)
        End Function
        Private Function EvalList(e As Entity, ByRef i As Integer, op As String, closer As String) As Boolean
            Dim results As New List(Of Boolean)
            While i < _values.Length
                Dim tv = _values(i)
                i += 1
                If tv.TypeCode = -4 Then
                    Dim s = CStr(tv.Value).Trim().ToUpperInvariant()
                    If s.StartsWith("<") AndAlso s.Length > 1 AndAlso Char.IsLetter(s(1)) Then
                        Dim inner = s.Substring(1)
                        results.Add(EvalList(e, i, inner, inner & ">"))
                        Continue While
                    End If
                    If closer IsNot Nothing AndAlso s = closer Then Exit While
                    Continue While
                End If
                results.Add(MatchOne(e, tv))
            End While
            Select Case op
                Case "OR" : Return results.Any(Function(r) r)
                Case "NOT" : Return Not results.All(Function(r) r)
                Case "XOR" : Return results.Where(Function(r) r).Count() = 1
                Case Else : Return results.All(Function(r) r)
            End Select
        End Function
        Private Shared Function MatchOne(e As Entity, tv As TypedValue) As Boolean
            Dim v = If(tv.Value Is Nothing, "", Convert.ToString(tv.Value, Globalization.CultureInfo.InvariantCulture))
            Select Case tv.TypeCode
                Case 0 : Return WildMatch(e.DxfName, v)
                Case 8 : Return WildMatch(e.Layer, v)
                Case 100 : Return e.SubclassMarkers.Any(Function(m) WildMatch(m, v))
                Case 410 : Return WildMatch(If(e.Database Is Nothing, "", e.Database.LayoutNameOf(e)), v)
                Case 1001 : Return e.XDataApps().Any(Function(a) WildMatch(a, v))
                Case 1000 : Return e._xdata.Any(Function(x) x.TypeCode = 1000 AndAlso WildMatch(CStr(x.Value), v))
                Case 1
                    If TypeOf e Is DBText Then Return WildMatch(CType(e, DBText).TextString, v)
                    If TypeOf e Is MText Then Return WildMatch(CType(e, MText).Contents, v)
                    Return False
                Case 2 : Return TypeOf e Is BlockReference AndAlso WildMatch(CType(e, BlockReference).Name, v)
                Case 5 : Return String.Equals(e.Handle.ToString(), v, StringComparison.OrdinalIgnoreCase)
                Case 6 : Return WildMatch(e.Linetype, v)
                Case 7
                    If TypeOf e Is DBText Then Return WildMatch(CType(e, DBText).TextStyleName, v)
                    Return False
                Case 62 : Return e.ColorIndex = Convert.ToInt32(tv.Value)
                Case Else : Return True
            End Select
        End Function
        ''' <summary>AutoCAD wildcards: , * ? # @ . [..] ~ and ` escape, case-insensitive.</summary>
        Friend Shared Function WildMatch(s As String, pattern As String) As Boolean
            s = If(s, "")
            For Each p In SplitPattern(pattern)
                Dim neg = p.StartsWith("~")
                Dim body = If(neg, p.Substring(1), p)
                Dim ok = Regex.IsMatch(s, "^" & ToRegex(body) & "$", RegexOptions.IgnoreCase Or RegexOptions.Singleline)
                If ok <> neg Then Return True
            Next
            Return False
        End Function
        Private Shared Function SplitPattern(p As String) As List(Of String)
            Dim l As New List(Of String), sb As New Global.System.Text.StringBuilder()
            Dim i = 0
            While i < p.Length
                Dim c = p(i)
                If c = "`"c AndAlso i + 1 < p.Length Then
                    sb.Append(c).Append(p(i + 1)) : i += 2 : Continue While
                End If
                If c = ","c Then l.Add(sb.ToString()) : sb.Clear() Else sb.Append(c)
                i += 1
            End While
            l.Add(sb.ToString())
            Return l
        End Function
        Private Shared Function ToRegex(p As String) As String
            Dim sb As New Global.System.Text.StringBuilder()
            Dim i = 0
            While i < p.Length
                Dim c = p(i)
                Select Case c
                    Case "`"c
                        If i + 1 < p.Length Then sb.Append(Regex.Escape(p(i + 1).ToString())) : i += 1
                    Case "*"c : sb.Append(".*")
                    Case "?"c : sb.Append(".")
                    Case "#"c : sb.Append("[0-9]")
                    Case "@"c : sb.Append("[A-Za-z]")
                    Case "."c : sb.Append("[^A-Za-z0-9]")
                    Case "["c
                        Dim j = p.IndexOf("]"c, i + 1)
                        If j < 0 Then
                            sb.Append("\[")
                        Else
                            Dim cls = p.Substring(i + 1, j - i - 1)
                            If cls.StartsWith("~") Then cls = "^" & cls.Substring(1)
                            sb.Append("[" & cls.Replace("\", "\\") & "]")
                            i = j
                        End If
                    Case Else : sb.Append(Regex.Escape(c.ToString()))
                End Select
                i += 1
            End While
            Return sb.ToString()
        End Function
    End Class

    Public Delegate Sub PointMonitorEventHandler(sender As Object, e As PointMonitorEventArgs)

    Public Class InputPointContext
        Private ReadOnly _paths As FullSubentityPath()
        Public ReadOnly Property ComputedPoint As Point3d
        Public ReadOnly Property RawPoint As Point3d
        Friend Sub New(p As Point3d, paths As FullSubentityPath())
            ' ComputedPoint is the same as RawPoint in this stub, and both getters below return
            ' the same picked paths; in AutoCAD the computed point can differ from the raw cursor
            ' point after object snap and other input adjustments, and the key-point entities are
            ' the ones that took part in the snap.
            ComputedPoint = p : RawPoint = p : _paths = paths
        End Sub
        Public Function GetPickedEntities() As FullSubentityPath()
            Return _paths
        End Function
        Public Function GetKeyPointEntities() As FullSubentityPath()
            Return _paths
        End Function
    End Class

    Public Class PointMonitorEventArgs
        Inherits EventArgs
        Public ReadOnly Property Context As InputPointContext
        Friend ReadOnly ToolTip As New Global.System.Text.StringBuilder()
        Friend Sub New(ctx As InputPointContext)
            Context = ctx
        End Sub
        Public Sub AppendToolTipText(value As String)
            ToolTip.Append(value)
        End Sub
    End Class

    Public Class Editor
        Private ReadOnly _doc As ApplicationServices.Document
        Private _view As ViewTableRecord
        Private _monitors As PointMonitorEventHandler
        Friend Sub New(doc As ApplicationServices.Document)
            _doc = doc
        End Sub
        Public ReadOnly Property Document As ApplicationServices.Document
            Get
                Return _doc
            End Get
        End Property
        Private ReadOnly Property Db As Database
            Get
                Return _doc.Database
            End Get
        End Property
        Public Property CurrentUserCoordinateSystem As Matrix3d = Matrix3d.Identity
        Public ReadOnly Property IsQuiescent As Boolean
            Get
                ' This always answers True in this stub; in AutoCAD it is False while a command or
                ' prompt is still active.
                Return True
            End Get
        End Property
        Public Property ForcedPick As Boolean

        Public Custom Event PointMonitor As PointMonitorEventHandler
            AddHandler(value As PointMonitorEventHandler)
                _monitors = CType([Delegate].Combine(_monitors, value), PointMonitorEventHandler)
            End AddHandler
            RemoveHandler(value As PointMonitorEventHandler)
                _monitors = CType([Delegate].Remove(_monitors, value), PointMonitorEventHandler)
            End RemoveHandler
            RaiseEvent(sender As Object, e As PointMonitorEventArgs)
                If _monitors IsNot Nothing Then _monitors.Invoke(sender, e)
            End RaiseEvent
        End Event
        Friend ReadOnly Property HasPointMonitor As Boolean
            Get
                Return _monitors IsNot Nothing
            End Get
        End Property
        ''' <summary>Fires PointMonitor for a point entered outside a prompt; returns the tooltip the handlers built.</summary>
        Friend Function MonitorPoint(p As Point3d) As String
            Dim picked = PickAll(p).Select(Function(id) New FullSubentityPath({id}, New SubentityId())).ToArray()
            Dim e As New PointMonitorEventArgs(New InputPointContext(p, picked))
            RaiseEvent PointMonitor(Me, e)
            Return e.ToolTip.ToString()
        End Function

        Public Sub WriteMessage(message As String)
            HostSession.Write(message)
        End Sub
        Public Sub WriteMessage(message As String, ParamArray parameter As Object())
            HostSession.Write(If(parameter Is Nothing OrElse parameter.Length = 0, message, String.Format(message, parameter)))
        End Sub
        ''' <summary>
        ''' Regen has an empty body in this stub, so nothing on screen is regenerated; in AutoCAD it
        ''' regenerates the drawing display.
        ''' </summary>
        Public Sub Regen()
        End Sub
        Public Sub UpdateScreen()
        End Sub
        ''' <summary>
        ''' These two methods have empty bodies in this stub; in AutoCAD they copy viewport settings
        ''' between the tiled viewport table records and the active display, in one direction or the
        ''' other.
        ''' </summary>
        Public Sub UpdateTiledViewportsFromDatabase()
        End Sub
        Public Sub UpdateTiledViewportsInDatabase()
        End Sub
        Public Sub TurnForcedPickOn()
            ForcedPick = True
        End Sub
        Public Sub TurnForcedPickOff()
            ForcedPick = False
        End Sub
        Public Sub SwitchToPaperSpace()
            Db.TileMode = False
        End Sub
        Public Sub SwitchToModelSpace()
            Db.TileMode = True
        End Sub
        Public Function GetCurrentView() As ViewTableRecord
            If _view Is Nothing Then
                _view = New ViewTableRecord()
                Dim mn = Db.Extmin, mx = Db.Extmax
                If mn.X <= mx.X Then
                    _view.CenterPoint = New Point2d((mn.X + mx.X) / 2, (mn.Y + mx.Y) / 2)
                    _view.Width = Math.Max(mx.X - mn.X, 1) : _view.Height = Math.Max(mx.Y - mn.Y, 1)
                End If
            End If
            Return CType(_view.Clone(), ViewTableRecord)
        End Function
        Public Sub SetCurrentView(value As ViewTableRecord)
            _view = CType(value.Clone(), ViewTableRecord)
        End Sub
        Public ReadOnly Property CurrentViewportObjectId As ObjectId
            Get
                If Db.TileMode Then Return Db.CurrentViewportTableRecordId
                Dim b = CType(Db.CurrentSpaceId.Lookup(), BlockTableRecord)
                Dim vps = b.Entities.OfType(Of Viewport)().ToList()
                Dim cv = CInt(ApplicationServices.SystemVariables.GetValue("CVPORT"))
                Dim v = vps.FirstOrDefault(Function(x) x.Number = cv)
                If v Is Nothing Then v = vps.OrderBy(Function(x) x.Number).FirstOrDefault()
                Return If(v Is Nothing, ObjectId.Null, v.ObjectId)
            End Get
        End Property

        '--- prompts: each takes the next answer line
        Private Function Ask(message As String, ByRef answer As String) As PromptStatus
            If Not HostSession.NextAnswer(message, answer) Then Return PromptStatus.Cancel
            If answer.Trim().Equals("*cancel*", StringComparison.OrdinalIgnoreCase) Then Return PromptStatus.Cancel
            If answer.Trim() = "" Then Return PromptStatus.None
            Return PromptStatus.OK
        End Function
        Friend Shared Function ParsePoint(s As String, ByRef p As Point3d) As Boolean
            Dim parts = s.Trim().Split(","c)
            If parts.Length < 2 OrElse parts.Length > 3 Then Return False
            Dim v(2) As Double
            For i = 0 To parts.Length - 1
                If Not Double.TryParse(parts(i).Trim(), Globalization.NumberStyles.Float, Globalization.CultureInfo.InvariantCulture, v(i)) Then Return False
            Next
            p = New Point3d(v(0), v(1), v(2))
            Return True
        End Function
        Private Shared Function ParseNumber(s As String, ByRef d As Double) As Boolean
            Return Double.TryParse(s.Trim(), Globalization.NumberStyles.Float, Globalization.CultureInfo.InvariantCulture, d)
        End Function
        Private Function KeywordOrNothing(o As PromptOptions, a As String) As String
            If o Is Nothing OrElse o.Keywords.Count = 0 Then Return Nothing
            Return o.Keywords.Match(a.Trim())
        End Function

        Public Function GetPoint(options As PromptPointOptions) As PromptPointResult
            Do
                Dim a As String = Nothing
                Dim st = Ask(options.Message, a)
                If st = PromptStatus.None AndAlso Not options.AllowNone Then Continue Do
                If st <> PromptStatus.OK Then Return New PromptPointResult(st, "", Point3d.Origin)
                Dim p As Point3d
                If ParsePoint(a, p) Then Return New PromptPointResult(PromptStatus.OK, "", p)
                Dim k = KeywordOrNothing(options, a)
                If k IsNot Nothing Then Return New PromptPointResult(PromptStatus.Keyword, k, Point3d.Origin)
                If options.AllowArbitraryInput Then Return New PromptPointResult(PromptStatus.Keyword, a, Point3d.Origin)
                HostSession.Write("Invalid point.")
            Loop
        End Function
        Public Function GetPoint(message As String) As PromptPointResult
            Return GetPoint(New PromptPointOptions(message))
        End Function
        Public Function GetCorner(options As PromptCornerOptions) As PromptPointResult
            Return GetPoint(options)
        End Function
        Public Function GetCorner(message As String, basePoint As Point3d) As PromptPointResult
            Return GetPoint(New PromptCornerOptions(message, basePoint))
        End Function
        ''' <summary>A number, or a point measured from the base point.</summary>
        Public Function GetDistance(options As PromptDistanceOptions) As PromptDoubleResult
            Do
                Dim a As String = Nothing
                Dim st = Ask(options.Message, a)
                If st = PromptStatus.None AndAlso options.UseDefaultValue Then Return New PromptDoubleResult(PromptStatus.OK, "", options.DefaultValue)
                If st = PromptStatus.None AndAlso Not options.AllowNone Then Continue Do
                If st <> PromptStatus.OK Then Return New PromptDoubleResult(st, "", 0)
                Dim d As Double, p As Point3d
                If ParseNumber(a, d) Then
                ElseIf ParsePoint(a, p) AndAlso options.UseBasePoint Then
                    ' This uses the full 3D distance even when Only2d is set; in AutoCAD, Only2d
                    ' makes the distance ignore the Z coordinate.
                    d = options.BasePoint.DistanceTo(p)
                Else
                    Dim k = KeywordOrNothing(options, a)
                    If k IsNot Nothing Then Return New PromptDoubleResult(PromptStatus.Keyword, k, 0)
                    HostSession.Write("Requires numeric distance or two points.") : Continue Do
                End If
                If (d < 0 AndAlso Not options.AllowNegative) OrElse (d = 0 AndAlso Not options.AllowZero) Then HostSession.Write("Value out of range.") : Continue Do
                Return New PromptDoubleResult(PromptStatus.OK, "", d)
            Loop
        End Function
        Public Function GetDistance(message As String) As PromptDoubleResult
            Return GetDistance(New PromptDistanceOptions(message))
        End Function
        Public Function GetAngle(options As PromptAngleOptions) As PromptDoubleResult
            Dim a As String = Nothing
            Dim st = Ask(options.Message, a)
            ' In this stub an empty answer returns its status together with DefaultValue, and
            ' UseDefaultValue is never consulted; in AutoCAD, pressing Enter with UseDefaultValue
            ' set returns OK with the default value.
            If st <> PromptStatus.OK Then Return New PromptDoubleResult(st, "", options.DefaultValue)
            Dim d As Double
            ' In this stub, input that is not a number ends the prompt with Error, and keywords
            ' are never matched; AutoCAD prompts again after invalid input and returns Keyword
            ' status for a keyword it recognises.
            If Not ParseNumber(a, d) Then Return New PromptDoubleResult(PromptStatus.Error, a, 0)
            ' The answer is always read as degrees here and converted to radians, for example 90
            ' becomes about 1.5708; AutoCAD also returns radians.
            Return New PromptDoubleResult(PromptStatus.OK, "", d * Math.PI / 180)
        End Function
        Public Function GetAngle(message As String) As PromptDoubleResult
            Return GetAngle(New PromptAngleOptions(message))
        End Function
        Public Function GetDouble(options As PromptDoubleOptions) As PromptDoubleResult
            Do
                Dim a As String = Nothing
                Dim st = Ask(options.Message, a)
                If st = PromptStatus.None AndAlso options.UseDefaultValue Then Return New PromptDoubleResult(PromptStatus.OK, "", options.DefaultValue)
                If st = PromptStatus.None AndAlso Not options.AllowNone Then Continue Do
                If st <> PromptStatus.OK Then Return New PromptDoubleResult(st, "", 0)
                Dim d As Double
                If ParseNumber(a, d) Then
                    If (d < 0 AndAlso Not options.AllowNegative) OrElse (d = 0 AndAlso Not options.AllowZero) Then HostSession.Write("Value out of range.") : Continue Do
                    Return New PromptDoubleResult(PromptStatus.OK, "", d)
                End If
                Dim k = KeywordOrNothing(options, a)
                If k IsNot Nothing Then Return New PromptDoubleResult(PromptStatus.Keyword, k, 0)
                HostSession.Write("Requires numeric value.")
            Loop
        End Function
        Public Function GetDouble(message As String) As PromptDoubleResult
            Return GetDouble(New PromptDoubleOptions(message))
        End Function
        Public Function GetInteger(options As PromptIntegerOptions) As PromptIntegerResult
            Do
                Dim a As String = Nothing
                Dim st = Ask(options.Message, a)
                If st = PromptStatus.None AndAlso options.UseDefaultValue Then Return New PromptIntegerResult(PromptStatus.OK, "", options.DefaultValue)
                If st = PromptStatus.None AndAlso Not options.AllowNone Then Continue Do
                If st <> PromptStatus.OK Then Return New PromptIntegerResult(st, "", 0)
                Dim n As Integer
                If Integer.TryParse(a.Trim(), n) Then
                    If n < options.LowerLimit OrElse n > options.UpperLimit OrElse (n < 0 AndAlso Not options.AllowNegative) OrElse (n = 0 AndAlso Not options.AllowZero) Then HostSession.Write("Value out of range.") : Continue Do
                    Return New PromptIntegerResult(PromptStatus.OK, "", n)
                End If
                Dim k = KeywordOrNothing(options, a)
                If k IsNot Nothing Then Return New PromptIntegerResult(PromptStatus.Keyword, k, 0)
                HostSession.Write("Requires an integer value.")
            Loop
        End Function
        Public Function GetInteger(message As String) As PromptIntegerResult
            Return GetInteger(New PromptIntegerOptions(message))
        End Function
        Public Function GetString(options As PromptStringOptions) As PromptResult
            Dim a As String = Nothing
            If Not HostSession.NextAnswer(options.Message, a) Then Return New PromptResult(PromptStatus.Cancel, "")
            If a.Trim().Equals("*cancel*", StringComparison.OrdinalIgnoreCase) Then Return New PromptResult(PromptStatus.Cancel, "")
            If a = "" AndAlso options.UseDefaultValue Then a = options.DefaultValue
            If Not options.AllowSpaces AndAlso a.Contains(" ") Then a = a.Substring(0, a.IndexOf(" "c))
            Return New PromptResult(PromptStatus.OK, a)
        End Function
        Public Function GetString(message As String) As PromptResult
            Return GetString(New PromptStringOptions(message))
        End Function
        Public Function GetKeywords(options As PromptKeywordOptions) As PromptResult
            Do
                Dim a As String = Nothing
                Dim st = Ask(options.Message, a)
                If st = PromptStatus.None Then
                    If options.Keywords.Default IsNot Nothing Then Return New PromptResult(PromptStatus.OK, options.Keywords.Default)
                    If options.AllowNone Then Return New PromptResult(PromptStatus.None, "")
                    Continue Do
                End If
                If st <> PromptStatus.OK Then Return New PromptResult(st, "")
                Dim k = options.Keywords.Match(a.Trim())
                If k IsNot Nothing Then Return New PromptResult(PromptStatus.OK, k)
                HostSession.Write("Invalid option keyword.")
            Loop
        End Function
        Public Function GetKeywords(message As String, ParamArray globalKeywords As String()) As PromptResult
            Dim o As New PromptKeywordOptions(message)
            For Each k In globalKeywords
                o.Keywords.Add(k)
            Next
            Return GetKeywords(o)
        End Function

        ''' <summary>The answer is a handle, or a point that picks the nearest object there.</summary>
        Public Function GetEntity(options As PromptEntityOptions) As PromptEntityResult
            Do
                Dim a As String = Nothing
                Dim st = Ask(options.Message, a)
                If st = PromptStatus.None AndAlso Not options.AllowNone Then Continue Do
                If st <> PromptStatus.OK Then Return New PromptEntityResult(st, "", ObjectId.Null, Point3d.Origin)
                Dim k = KeywordOrNothing(options, a)
                If k IsNot Nothing Then Return New PromptEntityResult(PromptStatus.Keyword, k, ObjectId.Null, Point3d.Origin)
                Dim p As Point3d
                Dim id As ObjectId = ObjectId.Null
                If ParsePoint(a, p) Then
                    id = PickAll(p).FirstOrDefault()
                Else
                    id = IdFromHandle(a)
                    Dim c = TryCast(id.Lookup(), Curve)
                    If c IsNot Nothing Then p = c.StartPoint
                End If
                If id.IsNull Then HostSession.Write("Nothing selected.") : Continue Do
                ' AllowObjectOnLockedLayer is never checked in this stub, so objects on locked
                ' layers are accepted; AutoCAD rejects them unless that option is set.
                If Not options.IsAllowed(id.Lookup()) Then HostSession.Write(options.RejectMessage) : Continue Do
                Return New PromptEntityResult(PromptStatus.OK, "", id, p)
            Loop
        End Function
        Public Function GetEntity(message As String) As PromptEntityResult
            Return GetEntity(New PromptEntityOptions(message))
        End Function
        Public Function GetNestedEntity(options As PromptNestedEntityOptions) As PromptEntityResult
            ' This returns only a PromptEntityResult, so no nested data is produced; AutoCAD's
            ' GetNestedEntity returns a PromptNestedEntityResult that also gives the block
            ' transform and the containing references.
            Return GetEntity(options)
        End Function
        Friend Function IdFromHandle(s As String) As ObjectId
            Dim h As Long
            If Not Long.TryParse(s.Trim(), Globalization.NumberStyles.HexNumber, Globalization.CultureInfo.InvariantCulture, h) Then Return ObjectId.Null
            Dim o = Db.Lookup(h)
            If o Is Nothing OrElse o.IsErased OrElse Not TypeOf o Is Entity Then Return ObjectId.Null
            Return o.ObjectId
        End Function
        ''' <summary>Selectable entities: those of every layout not on a frozen layer, less the paper-space overall viewports.</summary>
        Friend Function Selectable() As IEnumerable(Of Entity)
            Dim layers = CType(Db.LayerTableId.Lookup(), SymbolTable)
            Return Db.AllEntities().Where(Function(e)
                                              If TypeOf e Is Viewport AndAlso CType(e, Viewport).Number = 1 Then Return False
                                              Dim l = TryCast(layers.Find(e.Layer), LayerTableRecord)
                                              Return l Is Nothing OrElse Not l.IsFrozen
                                          End Function)
        End Function
        ''' <summary>Entities of the current space within the host's pick tolerance of a point, nearest first.</summary>
        Friend Function PickAll(p As Point3d) As List(Of ObjectId)
            Dim space = CType(Db.CurrentSpaceId.Lookup(), BlockTableRecord)
            Return space.Entities.Select(Function(e) Tuple.Create(e, e.PickDistance(p))).Where(Function(t) t.Item2 <= HostSession.PickTolerance).OrderBy(Function(t) t.Item2).Select(Function(t) t.Item1.ObjectId).ToList()
        End Function
        Private Function Result(ids As IEnumerable(Of ObjectId)) As PromptSelectionResult
            Dim l = ids.ToList()
            If l.Count = 0 Then Return New PromptSelectionResult(PromptStatus.Error, Nothing)
            Return New PromptSelectionResult(PromptStatus.OK, New SelectionSet(l))
        End Function
        Private Function Filtered(ents As IEnumerable(Of Entity), filter As SelectionFilter) As IEnumerable(Of ObjectId)
            Return ents.Where(Function(e) filter Is Nothing OrElse filter.Matches(e)).Select(Function(e) e.ObjectId)
        End Function

        ''' <summary>The answer lists handles and/or points separated by spaces, or "all".</summary>
        Public Function GetSelection(options As PromptSelectionOptions, filter As SelectionFilter) As PromptSelectionResult
            Dim a As String = Nothing
            If Not HostSession.NextAnswer(If(options Is Nothing, "Select objects:", options.MessageForAdding), a) Then Return New PromptSelectionResult(PromptStatus.Cancel, Nothing)
            If a.Trim().Equals("*cancel*", StringComparison.OrdinalIgnoreCase) Then Return New PromptSelectionResult(PromptStatus.Cancel, Nothing)
            If a.Trim() = "" Then Return New PromptSelectionResult(PromptStatus.None, Nothing)
            Dim picked As New List(Of Entity)
            For Each tok In a.Split({" "c, ";"c, ChrW(9)}, StringSplitOptions.RemoveEmptyEntries)
                Dim p As Point3d
                If tok.Equals("all", StringComparison.OrdinalIgnoreCase) Then
                    picked.AddRange(Selectable())
                ElseIf ParsePoint(tok, p) Then
                    picked.AddRange(PickAll(p).Take(1).Select(Function(i) CType(i.Lookup(), Entity)))
                Else
                    Dim id = IdFromHandle(tok)
                    If Not id.IsNull Then picked.Add(CType(id.Lookup(), Entity))
                End If
            Next
            Dim ids = Filtered(picked, filter).ToList()
            If options IsNot Nothing AndAlso options.SingleOnly Then ids = ids.Take(1).ToList()
            Return Result(ids)
        End Function
        Public Function GetSelection(options As PromptSelectionOptions) As PromptSelectionResult
            Return GetSelection(options, Nothing)
        End Function
        Public Function GetSelection(filter As SelectionFilter) As PromptSelectionResult
            Return GetSelection(New PromptSelectionOptions(), filter)
        End Function
        Public Function GetSelection() As PromptSelectionResult
            Return GetSelection(New PromptSelectionOptions(), Nothing)
        End Function
        Public Function SelectAll(filter As SelectionFilter) As PromptSelectionResult
            Return Result(Filtered(Selectable(), filter))
        End Function
        Public Function SelectAll() As PromptSelectionResult
            Return SelectAll(Nothing)
        End Function
        Public Function SelectImplied() As PromptSelectionResult
            ' This always returns Error with no set in this stub; in AutoCAD it returns the
            ' pickfirst (implied) selection when one exists.
            Return New PromptSelectionResult(PromptStatus.Error, Nothing)
        End Function
        ''' <summary>
        ''' This has an empty body in this stub, so the pickfirst selection is never set; in AutoCAD
        ''' it replaces the current implied selection with the given objects.
        ''' </summary>
        Public Sub SetImpliedSelection(selectedObjects As ObjectId())
        End Sub
        Private Function InCurrentSpace() As IEnumerable(Of Entity)
            Return CType(Db.CurrentSpaceId.Lookup(), BlockTableRecord).Entities.Where(Function(e) Not (TypeOf e Is Viewport AndAlso CType(e, Viewport).Number = 1))
        End Function
        Private Shared Function Inside(pts As IList(Of Point3d), x As Double, y As Double) As Boolean
            Dim c = False
            Dim j = pts.Count - 1
            For i = 0 To pts.Count - 1
                If ((pts(i).Y > y) <> (pts(j).Y > y)) AndAlso (x < (pts(j).X - pts(i).X) * (y - pts(i).Y) / (pts(j).Y - pts(i).Y) + pts(i).X) Then c = Not c
                j = i
            Next
            Return c
        End Function
        Private Function PolygonSelect(poly As IList(Of Point3d), crossing As Boolean, filter As SelectionFilter) As PromptSelectionResult
            Dim edge As New Polyline()
            For i = 0 To poly.Count - 1
                edge.AddVertexAt(i, New Point2d(poly(i).X, poly(i).Y), 0, 0, 0)
            Next
            edge.Closed = True
            Dim hits = InCurrentSpace().Where(Function(e)
                                                   Dim pts = e.ExtentPoints().ToList()
                                                   If pts.Count = 0 Then Return False
                                                   Dim allIn = pts.All(Function(p) Inside(poly, p.X, p.Y))
                                                   If allIn OrElse Not crossing Then Return allIn
                                                   If pts.Any(Function(p) Inside(poly, p.X, p.Y)) Then Return True
                                                   Return e.Intersections(edge, Intersect.OnBothOperands).Count > 0
                                               End Function)
            Return Result(Filtered(hits, filter))
        End Function
        Public Function SelectCrossingPolygon(polygon As Point3dCollection) As PromptSelectionResult
            Return PolygonSelect(polygon, True, Nothing)
        End Function
        Public Function SelectCrossingPolygon(polygon As Point3dCollection, filter As SelectionFilter) As PromptSelectionResult
            Return PolygonSelect(polygon, True, filter)
        End Function
        Public Function SelectWindowPolygon(polygon As Point3dCollection) As PromptSelectionResult
            Return PolygonSelect(polygon, False, Nothing)
        End Function
        Public Function SelectWindowPolygon(polygon As Point3dCollection, filter As SelectionFilter) As PromptSelectionResult
            Return PolygonSelect(polygon, False, filter)
        End Function
        Private Shared Function Box(a As Point3d, b As Point3d) As List(Of Point3d)
            Return New List(Of Point3d) From {New Point3d(Math.Min(a.X, b.X), Math.Min(a.Y, b.Y), 0), New Point3d(Math.Max(a.X, b.X), Math.Min(a.Y, b.Y), 0), New Point3d(Math.Max(a.X, b.X), Math.Max(a.Y, b.Y), 0), New Point3d(Math.Min(a.X, b.X), Math.Max(a.Y, b.Y), 0)}
        End Function
        Public Function SelectWindow(pt1 As Point3d, pt2 As Point3d) As PromptSelectionResult
            Return PolygonSelect(Box(pt1, pt2), False, Nothing)
        End Function
        Public Function SelectWindow(pt1 As Point3d, pt2 As Point3d, filter As SelectionFilter) As PromptSelectionResult
            Return PolygonSelect(Box(pt1, pt2), False, filter)
        End Function
        Public Function SelectCrossingWindow(pt1 As Point3d, pt2 As Point3d) As PromptSelectionResult
            Return PolygonSelect(Box(pt1, pt2), True, Nothing)
        End Function
        Public Function SelectCrossingWindow(pt1 As Point3d, pt2 As Point3d, filter As SelectionFilter) As PromptSelectionResult
            Return PolygonSelect(Box(pt1, pt2), True, filter)
        End Function
    End Class

End Namespace
