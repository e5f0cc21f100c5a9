' Stand-in for AutoCAD itself: the host program (acad.exe) that loads a plug-in as NETLOAD does and runs its commands from a command line.
Imports System.Reflection
Imports System.Windows.Forms
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.Runtime

Namespace AcadHost

    ''' <summary>The host's state and its command line, usable without a window (tests drive it directly).</summary>
    Public NotInheritable Class HostSession
        Private Shared ReadOnly _history As New List(Of String)
        Private Shared ReadOnly _answers As New LinkedList(Of String)
        Private Shared ReadOnly _commands As New Dictionary(Of String, MethodInfo)(StringComparer.OrdinalIgnoreCase)
        Private Shared ReadOnly _instances As New Dictionary(Of Type, Object)
        Private Shared ReadOnly _posted As New Queue(Of String)
        Private Shared ReadOnly _loaded As New List(Of Assembly)
        Private Shared _waiting As Boolean
        Private Shared _quit As Boolean

        ''' <summary>Raised for every line written to the history.</summary>
        Public Shared Event LineWritten(line As String)
        ''' <summary>The host window when there is one; prompts then wait for typed input.</summary>
        Public Shared Property MainForm As Form
        ''' <summary>How far (drawing units) a point entered may be from an object to pick it.</summary>
        Public Shared Property PickTolerance As Double = 1.0
        Public Shared Property EchoToConsole As Boolean = True
        Public Shared ReadOnly Property CommandRunning As Boolean
        Public Shared ReadOnly Property LastException As System.Exception
        Public Shared ReadOnly Property LastToolTip As String = ""
        Public Shared ReadOnly Property QuitRequested As Boolean
            Get
                Return _quit
            End Get
        End Property
        Public Shared ReadOnly Property WaitingForAnswer As Boolean
            Get
                Return _waiting
            End Get
        End Property
        Public Shared ReadOnly Property History As IReadOnlyList(Of String)
            Get
                Return _history.ToList()
            End Get
        End Property
        Public Shared ReadOnly Property CommandNames As IEnumerable(Of String)
            Get
                Return _commands.Keys.ToList()
            End Get
        End Property
        Friend Shared ReadOnly Property MainWindowHandle As IntPtr
            Get
                Return If(MainForm Is Nothing OrElse MainForm.IsDisposed, IntPtr.Zero, MainForm.Handle)
            End Get
        End Property

        '--- history and echo
        Public Shared Sub EchoLine(line As String)
            _history.Add(line)
            If EchoToConsole Then Console.WriteLine(line)
            RaiseEvent LineWritten(line)
        End Sub
        ''' <summary>Writes editor text: each line of it (AutoCAD messages start with a newline) goes to the history.</summary>
        Friend Shared Sub Write(message As String)
            If message Is Nothing Then Return
            For Each l In message.Replace(vbCrLf, vbLf).Split(ChrW(10))
                If l.Trim() <> "" Then EchoLine(l.TrimEnd())
            Next
        End Sub
        Friend Shared Sub Alert(message As String)
            Write("** " & message)
        End Sub
        Public Shared Sub ClearHistory()
            _history.Clear()
        End Sub

        '--- answers to prompts
        Public Shared Sub QueueAnswers(ParamArray lines As String())
            For Each l In lines
                _answers.AddLast(If(l, ""))
            Next
        End Sub
        Public Shared Sub ClearAnswers()
            _answers.Clear()
        End Sub
        ''' <summary>Takes the next answer line. With a window and nothing queued, waits for the user to type one.</summary>
        Friend Shared Function NextAnswer(prompt As String, ByRef answer As String) As Boolean
            Write(prompt)
            If _answers.Count = 0 AndAlso MainForm IsNot Nothing AndAlso Not MainForm.IsDisposed AndAlso MainForm.Visible Then
                _waiting = True
                Try
                    While _answers.Count = 0 AndAlso Not MainForm.IsDisposed AndAlso MainForm.Visible
                        Global.System.Windows.Forms.Application.DoEvents()
                        Threading.Thread.Sleep(15)
                    End While
                Finally
                    _waiting = False
                End Try
            End If
            ' With nothing queued and no visible window, the prompt is cancelled at once and the
            ' command gets an empty answer with False. AutoCAD would instead wait for the user to
            ' type.
            If _answers.Count = 0 Then
                answer = ""
                Write("*Cancel*")
                Return False
            End If
            answer = _answers.First.Value
            _answers.RemoveFirst()
            EchoLine("> " & answer)
            Return True
        End Function

        '--- plug-ins and commands
        ''' <summary>Loads a plug-in assembly as NETLOAD does: registers its commands and initialises its extension application.</summary>
        Public Shared Function LoadPlugin(path As String) As Assembly
            Dim full = IO.Path.GetFullPath(path)
            If Not IO.File.Exists(full) Then Throw New IO.FileNotFoundException("plug-in not found", full)
            Return LoadPlugin(Assembly.LoadFrom(full))
        End Function
        Public Shared Function LoadPlugin(asm As Assembly) As Assembly
            If _loaded.Contains(asm) Then Return asm
            _loaded.Add(asm)
            Dim types As Type()
            Try
                types = asm.GetTypes()
            Catch ex As ReflectionTypeLoadException
                types = ex.Types.Where(Function(t) t IsNot Nothing).ToArray()
                For Each le In ex.LoaderExceptions.Take(5)
                    EchoLine("; load warning: " & le.Message)
                Next
            End Try
            Dim n = 0
            For Each t In types
                Dim methods As MethodInfo()
                Try
                    methods = t.GetMethods(BindingFlags.Public Or BindingFlags.NonPublic Or BindingFlags.Instance Or BindingFlags.Static Or BindingFlags.DeclaredOnly)
                Catch
                    Continue For
                End Try
                For Each m In methods
                    Dim attrs As Object()
                    Try
                        attrs = m.GetCustomAttributes(GetType(CommandMethodAttribute), False)
                    Catch
                        Continue For
                    End Try
                    For Each a As CommandMethodAttribute In attrs
                        _commands(a.GlobalName) = m : n += 1
                    Next
                Next
            Next
            For Each t In types
                Try
                    If Not GetType(IExtensionApplication).IsAssignableFrom(t) OrElse t.IsAbstract OrElse t.IsInterface Then Continue For
                    CType(Activator.CreateInstance(t), IExtensionApplication).Initialize()
                Catch ex As System.Exception
                    EchoLine("; error initialising " & t.Name & ": " & ex.Message)
                End Try
            Next
            EchoLine("Loaded " & asm.GetName().Name & ": " & n & " command(s)")
            Return asm
        End Function
        Public Shared Function HasCommand(name As String) As Boolean
            Return _commands.ContainsKey(name)
        End Function
        ''' <summary>Runs a registered command; an exception it lets out is reported as AutoCAD reports one and kept in LastException.</summary>
        Public Shared Function RunCommand(name As String) As Boolean
            Dim m As MethodInfo = Nothing
            If Not _commands.TryGetValue(name, m) Then
                EchoLine("Unknown command """ & name.ToUpperInvariant() & """.")
                Return False
            End If
            _LastException = Nothing
            Dim doc = Core.Application.DocumentManager.MdiActiveDocument
            _CommandRunning = True
            doc.OnCommand(name, True)
            Try
                Dim target As Object = Nothing
                If Not m.IsStatic Then
                    ' One instance per declaring type is kept for the whole session and shared by
                    ' every drawing. AutoCAD creates a separate instance of the class for each
                    ' document that runs an instance command method.
                    If Not _instances.TryGetValue(m.DeclaringType, target) Then
                        target = Activator.CreateInstance(m.DeclaringType, True)
                        _instances(m.DeclaringType) = target
                    End If
                End If
                m.Invoke(target, Nothing)
                Return True
            Catch ex As TargetInvocationException
                _LastException = If(ex.InnerException, ex)
                EchoLine("; error: " & _LastException.GetType().FullName & ": " & _LastException.Message)
                Return False
            Finally
                _CommandRunning = False
                doc.OnCommand(name, False)
            End Try
        End Function
        ''' <summary>Runs one command line: a command name, or a point (x,y[,z]) that the point monitors see as the cursor position.</summary>
        Public Shared Function RunLine(line As String) As Boolean
            line = If(line, "").Trim()
            If line = "" Then Return True
            EchoLine("Command: " & line)
            Dim p As Autodesk.AutoCAD.Geometry.Point3d
            If Autodesk.AutoCAD.EditorInput.Editor.ParsePoint(line, p) Then
                Dim tip = Core.Application.DocumentManager.MdiActiveDocument.Editor.MonitorPoint(p)
                _LastToolTip = tip
                If tip <> "" Then Write("[tooltip] " & tip)
                Return True
            End If
            ' A leading underscore or dot is simply stripped, and the rest is looked up like any
            ' other name. In AutoCAD the dot also reaches a built-in command that has been
            ' undefined.
            Dim ok = RunCommand(line.TrimStart("_"c, "."c))
            RunPosted()
            Return ok
        End Function
        Friend Shared Sub Post(commandLine As String)
            _posted.Enqueue(commandLine.TrimEnd(ChrW(10), ChrW(13), " "c))
        End Sub
        Private Shared Sub RunPosted()
            If CommandRunning Then Return
            While _posted.Count > 0
                Dim parts = _posted.Dequeue().Split({" "c}, 2)
                If parts.Length > 1 Then QueueAnswersFirst(parts(1).Split(" "c))
                RunLine(parts(0))
            End While
        End Sub
        Private Shared Sub QueueAnswersFirst(lines As String())
            For i = lines.Length - 1 To 0 Step -1
                _answers.AddFirst(lines(i))
            Next
        End Sub
        ''' <summary>A line typed in the window: the answer to a waiting prompt, else a command line.</summary>
        Public Shared Sub Submit(line As String)
            If _waiting Then
                _answers.AddLast(line)
            ElseIf line.Trim().Equals("quit", StringComparison.OrdinalIgnoreCase) Then
                Quit()
            Else
                RunLine(line)
            End If
        End Sub
        ''' <summary>Runs script lines in order; lines a command's prompts take are its answers. "quit" ends the host.</summary>
        Public Shared Sub RunScript(lines As IEnumerable(Of String))
            QueueAnswersFirst(lines.ToArray())
            While _answers.Count > 0 AndAlso Not _quit
                Dim l = _answers.First.Value
                _answers.RemoveFirst()
                If l.Trim().Equals("quit", StringComparison.OrdinalIgnoreCase) Then
                    Quit()
                Else
                    RunLine(l)
                End If
            End While
        End Sub
        ''' <summary>
        ''' Quitting only sets the flag and closes the window. Drawings are not offered for saving,
        ''' and no extension application's Terminate is called here, unlike AutoCAD's QUIT, which
        ''' does both.
        ''' </summary>
        Public Shared Sub Quit()
            _quit = True
            EchoLine("Command: quit")
            If MainForm IsNot Nothing AndAlso Not MainForm.IsDisposed Then MainForm.Close()
        End Sub
        ''' <summary>Closes all drawings and opens a fresh one; history and queued answers are cleared.</summary>
        Public Shared Sub NewSession()
            Core.Application.DocumentManager.Reset()
            SystemVariables.Reset()
            _answers.Clear() : _posted.Clear() : _history.Clear()
            _LastException = Nothing : _LastToolTip = "" : _quit = False
            EnsureProductKey()
        End Sub

        '--- dialogs
        ' Mono's ShowDialog disables every open form, the dialog too when it was shown before (hidden since);
        ' as on .NET, the dialog itself is enabled once it shows.
        Friend Shared Function ShowFormModal(f As Form) As DialogResult
            Dim enable As EventHandler = Sub(s, e) If f.Visible Then f.Enabled = True
            AddHandler f.VisibleChanged, enable
            Try
                If MainForm IsNot Nothing AndAlso Not MainForm.IsDisposed Then Return f.ShowDialog(MainForm)
                Return f.ShowDialog()
            Finally
                RemoveHandler f.VisibleChanged, enable
            End Try
        End Function
        Friend Shared Sub ShowFormModeless(f As Form)
            If MainForm IsNot Nothing AndAlso Not MainForm.IsDisposed Then f.Show(MainForm) Else f.Show()
        End Sub

        ''' <summary>Creates HKCU\product key\Applications, as AutoCAD's installer does, so demand-load registration has its parent.</summary>
        Public Shared Sub EnsureProductKey()
            Try
                Using k = Microsoft.Win32.Registry.CurrentUser.CreateSubKey(Autodesk.AutoCAD.DatabaseServices.HostApplicationServices.Current.UserRegistryProductRootKey & "\Applications")
                End Using
            Catch ex As System.Exception
                EchoLine("; registry: " & ex.Message)
            End Try
        End Sub

        Friend Shared Function ResolveAssembly(sender As Object, e As ResolveEventArgs) As Assembly
            Dim name = New AssemblyName(e.Name).Name
            For Each a In AppDomain.CurrentDomain.GetAssemblies()
                If String.Equals(a.GetName().Name, name, StringComparison.OrdinalIgnoreCase) Then Return a
            Next
            For Each l In _loaded.ToList()
                Dim dir = IO.Path.GetDirectoryName(l.Location)
                For Each ext In {".dll", ".exe"}
                    Dim p = IO.Path.Combine(dir, name & ext)
                    If IO.File.Exists(p) Then Return Assembly.LoadFrom(p)
                Next
            Next
            Return Nothing
        End Function
    End Class

    ''' <summary>The plain host window: the text history above, the command line below.</summary>
    Public Class HostForm
        Inherits Form
        Private ReadOnly _history As New TextBox() With {.Multiline = True, .ReadOnly = True, .ScrollBars = ScrollBars.Vertical, .Dock = DockStyle.Fill, .Font = New Drawing.Font(Drawing.FontFamily.GenericMonospace, 9)}
        Private ReadOnly _command As New TextBox() With {.Dock = DockStyle.Bottom}
        Private ReadOnly _onLine As HostSession.LineWrittenEventHandler = AddressOf Append
        Public Sub New()
            Text = "AutoCAD (stand-in) - " & Core.Application.DocumentManager.MdiActiveDocument.Name
            Width = 900 : Height = 600
            Controls.Add(_history) : Controls.Add(_command)
            AddHandler HostSession.LineWritten, _onLine
            For Each l In HostSession.History
                Append(l)
            Next
            AddHandler _command.KeyDown, AddressOf CommandKeyDown
        End Sub
        Private Sub Append(line As String)
            If IsDisposed Then Return
            _history.AppendText(line & Environment.NewLine)
        End Sub
        Private Sub CommandKeyDown(sender As Object, e As KeyEventArgs)
            If e.KeyCode <> Keys.Enter Then Return
            e.SuppressKeyPress = True
            Dim line = _command.Text
            _command.Clear()
            HostSession.Submit(line)
        End Sub
        Protected Overrides Sub OnShown(e As EventArgs)
            MyBase.OnShown(e)
            _command.Focus()
        End Sub
        Protected Overrides Sub OnFormClosed(e As FormClosedEventArgs)
            RemoveHandler HostSession.LineWritten, _onLine
            MyBase.OnFormClosed(e)
        End Sub
    End Class

    Public Module Program
        ''' <summary>acad.exe /ld &lt;plug-in.dll&gt; [/b &lt;script&gt;] [/nogui]</summary>
        <STAThread>
        Public Function Main(args As String()) As Integer
            AddHandler AppDomain.CurrentDomain.AssemblyResolve, AddressOf HostSession.ResolveAssembly
            Dim plugins As New List(Of String), script As String = Nothing, noGui = False
            Dim i = 0
            While i < args.Length
                Select Case args(i).ToLowerInvariant()
                    Case "/ld", "-ld" : i += 1 : If i < args.Length Then plugins.Add(args(i))
                    Case "/b", "-b" : i += 1 : If i < args.Length Then script = args(i)
                    Case "/nogui", "-nogui" : noGui = True
                End Select
                i += 1
            End While
            HostSession.EnsureProductKey()
            Dim doc = Core.Application.DocumentManager.MdiActiveDocument
            Dim form As HostForm = Nothing
            If Not noGui Then
                Global.System.Windows.Forms.Application.EnableVisualStyles()
                form = New HostForm()
                HostSession.MainForm = form
            End If
            For Each p In plugins
                Try
                    HostSession.LoadPlugin(p)
                Catch ex As System.Exception
                    HostSession.EchoLine("; error loading " & p & ": " & ex.Message)
                End Try
            Next
            Dim lines As String() = If(script Is Nothing, New String() {}, IO.File.ReadAllLines(script))
            If noGui Then
                HostSession.RunScript(lines)
                Return If(HostSession.LastException Is Nothing, 0, 1)
            End If
            AddHandler form.Shown, Sub()
                                       If lines.Length > 0 Then
                                           form.BeginInvoke(New Action(Sub() HostSession.RunScript(lines)))
                                       End If
                                   End Sub
            Global.System.Windows.Forms.Application.Run(form)
            Return 0
        End Function
    End Module

End Namespace
