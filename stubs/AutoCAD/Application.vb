' Stand-in for AutoCAD's managed API: Autodesk.AutoCAD.ApplicationServices (Application, documents, locks, system variables, profile).
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Runtime
Imports AcadHost

Namespace Autodesk.AutoCAD.ApplicationServices

    Public Class TransactionManager
        Inherits DatabaseServices.TransactionManager
        Friend Sub New(db As Database)
            MyBase.New(db)
        End Sub
    End Class

    Public Enum DocumentLockMode
        NotLocked = 0
        AutoWrite = 1
        Write = 4
        ProtectedAutoWrite = 20
        Read = 32
        ExclusiveWrite = 64
    End Enum

    Public Class DocumentLock
        Implements IDisposable
        Private ReadOnly _doc As Document
        Friend Sub New(doc As Document)
            _doc = doc
            _doc._locks += 1
        End Sub
        Public Sub Dispose() Implements IDisposable.Dispose
            If _doc._locks > 0 Then _doc._locks -= 1
        End Sub
    End Class

    Public Class DocumentBeginCloseEventArgs
        Inherits EventArgs
        Friend Vetoed As Boolean
        Public Sub Veto()
            Vetoed = True
        End Sub
    End Class
    Public Delegate Sub DocumentBeginCloseEventHandler(sender As Object, e As DocumentBeginCloseEventArgs)

    Public Class DocumentCollectionEventArgs
        Inherits EventArgs
        Public ReadOnly Property Document As Document
        Friend Sub New(d As Document)
            Document = d
        End Sub
    End Class
    Public Delegate Sub DocumentCollectionEventHandler(sender As Object, e As DocumentCollectionEventArgs)

    Public Class CommandEventArgs
        Inherits EventArgs
        Public ReadOnly Property GlobalCommandName As String
        Friend Sub New(n As String)
            GlobalCommandName = n
        End Sub
    End Class
    Public Delegate Sub CommandEventHandler(sender As Object, e As CommandEventArgs)

    ''' <summary>An open drawing: its database and its editor.</summary>
    Partial Public Class Document
        Private ReadOnly _db As Database
        Private ReadOnly _ed As EditorInput.Editor
        Friend _locks As Integer
        Friend _closed As Boolean
        Public ReadOnly Property Name As String
        Public ReadOnly Property IsReadOnly As Boolean
        Public ReadOnly Property UserData As New Hashtable()
        Public Event BeginDocumentClose As DocumentBeginCloseEventHandler
        Public Event CommandWillStart As CommandEventHandler
        Public Event CommandEnded As CommandEventHandler
        Friend Sub New(name As String, db As Database, isReadOnly As Boolean)
            Me.Name = name : _db = db : Me.IsReadOnly = isReadOnly
            _db.Echo = True
            If String.IsNullOrEmpty(db.Filename) Then db.Filename = name
            _ed = New EditorInput.Editor(Me)
        End Sub
        Public ReadOnly Property Database As Database
            Get
                Return _db
            End Get
        End Property
        Public ReadOnly Property Editor As EditorInput.Editor
            Get
                Return _ed
            End Get
        End Property
        Public ReadOnly Property TransactionManager As TransactionManager
            Get
                Return CType(_db.TransactionManager, TransactionManager)
            End Get
        End Property
        Public ReadOnly Property IsActive As Boolean
            Get
                Return Application.DocumentManager.MdiActiveDocument Is Me
            End Get
        End Property
        Public Function LockDocument() As DocumentLock
            Return New DocumentLock(Me)
        End Function
        ''' <summary>
        ''' The lock mode, command names and prompt flag are ignored: this stub only raises the
        ''' document's lock count, never refuses a lock and never checks for a conflicting one,
        ''' whereas AutoCAD grants the requested mode and can fail when the document is already
        ''' locked in a conflicting way.
        ''' </summary>
        Public Function LockDocument(lockMode As DocumentLockMode, globalCommandName As String, localCommandName As String, promptIfFails As Boolean) As DocumentLock
            Return New DocumentLock(Me)
        End Function
        ''' <summary>
        ''' Only Write or NotLocked can come back here: Write while any lock is held or a host
        ''' command is running, otherwise NotLocked. AutoCAD reports the actual mode held, such as
        ''' Read or ExclusiveWrite.
        ''' </summary>
        Public Function LockMode() As DocumentLockMode
            Return If(_locks > 0 OrElse HostSession.CommandRunning, DocumentLockMode.Write, DocumentLockMode.NotLocked)
        End Function
        ''' <summary>
        ''' The includeMyLocks argument is ignored; the result is the same as the overload without
        ''' it.
        ''' </summary>
        Public Function LockMode(includeMyLocks As Boolean) As DocumentLockMode
            Return LockMode()
        End Function
        ''' <summary>Runs the command line after the current command ends, as AutoCAD does.</summary>
        Public Sub SendStringToExecute(command As String, activate As Boolean, wrapUpInactiveDoc As Boolean, echoCommand As Boolean)
            ' The activate, wrapUpInactiveDoc and echoCommand flags are ignored in this stub; the
            ' command line is only posted to the host session.
            HostSession.Post(command)
        End Sub
        Friend Function RaiseBeginClose() As Boolean
            Dim e As New DocumentBeginCloseEventArgs()
            RaiseEvent BeginDocumentClose(Me, e)
            Return Not e.Vetoed
        End Function
        Friend Sub OnCommand(name As String, started As Boolean)
            If started Then RaiseEvent CommandWillStart(Me, New CommandEventArgs(name)) Else RaiseEvent CommandEnded(Me, New CommandEventArgs(name))
        End Sub
        Friend Sub Close(save As Boolean)
            If save AndAlso Not IsReadOnly Then _db.SaveAs(_db.Filename, DwgVersion.Current)
            Application.DocumentManager.Remove(Me)
        End Sub
    End Class

    Partial Public Module DocumentExtension
        <Global.System.Runtime.CompilerServices.Extension>
        Public Sub CloseAndDiscard(doc As Document)
            If doc.RaiseBeginClose() Then doc.Close(False)
        End Sub
        <Global.System.Runtime.CompilerServices.Extension>
        Public Sub CloseAndSave(doc As Document, fileName As String)
            If doc.RaiseBeginClose() Then
                doc.Database.Filename = fileName
                doc.Close(True)
            End If
        End Sub
    End Module

    Public Class DocumentCollection
        Implements IEnumerable
        Private ReadOnly _docs As New List(Of Document)
        Private _active As Document
        Private _n As Integer
        Public Event DocumentActivated As DocumentCollectionEventHandler
        Public Event DocumentCreated As DocumentCollectionEventHandler
        Public Event DocumentToBeDestroyed As DocumentCollectionEventHandler
        Friend Sub New()
            NewDrawing()
        End Sub
        Friend Function NewDrawing() As Document
            _n += 1
            Dim d As New Document("Drawing" & _n & ".dwg", New Database(True, False), False)
            Add(d)
            Return d
        End Function
        Private Sub Add(d As Document)
            _docs.Add(d)
            RaiseEvent DocumentCreated(Me, New DocumentCollectionEventArgs(d))
            MdiActiveDocument = d
        End Sub
        Friend Sub Remove(d As Document)
            RaiseEvent DocumentToBeDestroyed(Me, New DocumentCollectionEventArgs(d))
            _docs.Remove(d)
            d._closed = True
            If _active Is d Then
                _active = Nothing
                If _docs.Count = 0 Then NewDrawing() Else MdiActiveDocument = _docs(_docs.Count - 1)
            End If
        End Sub
        ''' <summary>Closes every drawing and starts a fresh one (the host's "new session").</summary>
        Friend Sub Reset()
            _docs.Clear() : _active = Nothing : _n = 0
            NewDrawing()
        End Sub
        Public Property MdiActiveDocument As Document
            Get
                Return _active
            End Get
            Set(value As Document)
                If value Is Nothing OrElse Not _docs.Contains(value) Then Return
                _active = value
                HostApplicationServices.WorkingDatabase = value.Database
                RaiseEvent DocumentActivated(Me, New DocumentCollectionEventArgs(value))
            End Set
        End Property
        Public ReadOnly Property CurrentDocument As Document
            Get
                Return _active
            End Get
        End Property
        Public ReadOnly Property Count As Integer
            Get
                Return _docs.Count
            End Get
        End Property
        Default Public ReadOnly Property Item(index As Integer) As Document
            Get
                Return _docs(index)
            End Get
        End Property
        ''' <summary>
        ''' Always False in this stub, unlike AutoCAD, where it is True when code runs in the
        ''' application context rather than in a document's command context.
        ''' </summary>
        Public ReadOnly Property IsApplicationContext As Boolean
            Get
                Return False
            End Get
        End Property
        ''' <summary>Opens a drawing file: a new empty drawing named after the file (there is no DWG reader).</summary>
        Public Function Open(fileName As String, forReadOnly As Boolean) As Document
            If Not IO.File.Exists(fileName) Then Throw New Exception(ErrorStatus.FileNotFound, "file not found: " & fileName)
            Dim db As New Database(True, False) With {.Filename = fileName}
            Dim d As New Document(IO.Path.GetFullPath(fileName), db, forReadOnly)
            Add(d)
            Return d
        End Function
        Public Function Open(fileName As String) As Document
            Return Open(fileName, False)
        End Function
        ''' <summary>
        ''' The template file name is ignored: the stub makes a plain new drawing named from the
        ''' running counter instead of starting from the template as AutoCAD does.
        ''' </summary>
        Public Function Add(templateFileName As String) As Document
            Return NewDrawing()
        End Function
        Public Function GetDocument(db As Database) As Document
            Return _docs.FirstOrDefault(Function(d) d.Database Is db)
        End Function
        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return _docs.ToList().GetEnumerator()
        End Function
    End Class

    ''' <summary>System variables: values kept as set; CLAYER, TILEMODE, TEXTSTYLE follow the active drawing.</summary>
    Friend Module SystemVariables
        Private ReadOnly _vars As New Dictionary(Of String, Object)(StringComparer.OrdinalIgnoreCase) From {
            {"DWGTITLED", CShort(0)}, {"DBMOD", CShort(0)}, {"CVPORT", CShort(2)}, {"WIPEOUTFRAME", CShort(1)},
            {"LTSCALE", 1.0}, {"CMDECHO", CShort(1)}, {"FILEDIA", CShort(1)}, {"OSMODE", CShort(0)}, {"PICKFIRST", CShort(1)},
            {"LUNITS", CShort(2)}, {"LUPREC", CShort(4)}, {"AUNITS", CShort(0)}, {"AUPREC", CShort(0)}, {"ANGBASE", 0.0}, {"ANGDIR", CShort(0)},
            {"TEXTSIZE", 0.2}, {"DIMSCALE", 1.0}, {"PDMODE", CShort(0)}, {"MEASUREMENT", CShort(0)}, {"INSUNITS", CShort(1)},
            {"ACADVER", "24.0s (LMS Tech)"}, {"PSLTSCALE", CShort(1)}, {"MIRRTEXT", CShort(0)}, {"ATTREQ", CShort(1)}, {"ATTDIA", CShort(0)},
            {"SECURELOAD", CShort(0)}, {"NOMUTT", CShort(0)}, {"VIEWCTR", New Geometry.Point3d(6, 4.5, 0)}, {"VIEWSIZE", 9.0},
            {"SCREENSIZE", New Geometry.Point2d(800, 600)}, {"PICKBOX", CShort(3)}, {"EXPERT", CShort(0)}, {"PLINEWID", 0.0}}
        Private Function Db() As Database
            Return HostApplicationServices.WorkingDatabase
        End Function
        Friend Function GetValue(name As String) As Object
            Dim d = Db()
            Select Case name.ToUpperInvariant()
                Case "CLAYER" : Return d.LayerName(d.Clayer)
                Case "TILEMODE" : Return CShort(If(d.TileMode, 1, 0))
                Case "TEXTSTYLE"
                    Dim r = TryCast(d.Textstyle.Lookup(), SymbolTableRecord)
                    Return If(r Is Nothing, "Standard", r.Name)
                Case "CTAB" : Return d._currentLayout
                Case "DWGNAME"
                    Return IO.Path.GetFileName(Application.DocumentManager.MdiActiveDocument.Name)
                Case "DWGPREFIX"
                    Dim dir = IO.Path.GetDirectoryName(Application.DocumentManager.MdiActiveDocument.Name)
                    Return If(String.IsNullOrEmpty(dir), Environment.CurrentDirectory, dir) & IO.Path.DirectorySeparatorChar
                Case "EXTMIN" : Return d.Extmin
                Case "EXTMAX" : Return d.Extmax
                Case "CVPORT" : If d.TileMode Then Return CShort(2)
            End Select
            Dim v As Object = Nothing
            If _vars.TryGetValue(name, v) Then Return v
            Throw New Exception(ErrorStatus.InvalidInput, "unknown system variable " & name)
        End Function
        Friend Sub SetValue(name As String, value As Object)
            Dim d = Db()
            Select Case name.ToUpperInvariant()
                Case "CLAYER"
                    d.Clayer = CType(d.LayerTableId.Lookup(), SymbolTable)(CStr(value)) : Return
                Case "TILEMODE"
                    d.TileMode = Convert.ToInt32(value) <> 0 : Return
                Case "TEXTSTYLE"
                    d.Textstyle = CType(d.TextStyleTableId.Lookup(), SymbolTable)(CStr(value)) : Return
                Case "CTAB"
                    LayoutManager.Current.CurrentLayout = CStr(value) : Return
                Case "DWGNAME", "DWGPREFIX", "DWGTITLED", "EXTMIN", "EXTMAX", "ACADVER"
                    Throw New Exception(ErrorStatus.InvalidInput, "read-only system variable " & name)
            End Select
            Dim old As Object = Nothing
            If _vars.TryGetValue(name, old) AndAlso old IsNot Nothing AndAlso value IsNot Nothing AndAlso TypeOf old Is Short AndAlso Not TypeOf value Is Short Then
                value = Convert.ToInt16(value)
            End If
            ' Any name not handled above is stored as given, even one that is not in the table, so
            ' setting an unknown variable succeeds here and a later read returns the stored value.
            ' AutoCAD rejects unknown system variable names.
            _vars(name) = value
        End Sub
        Friend Sub MarkModified(changed As Database)
            If changed Is HostApplicationServices.CurrentWorking Then _vars("DBMOD") = CShort(1)
        End Sub
        Friend Sub Reset()
            _vars("DBMOD") = CShort(0) : _vars("CVPORT") = CShort(2)
        End Sub
    End Module

    Public Interface IConfigurationSection
        Inherits IDisposable
        Function ContainsSubsection(name As String) As Boolean
        Function OpenSubsection(name As String) As IConfigurationSection
        Function CreateSubsection(name As String) As IConfigurationSection
        Function Contains(name As String) As Boolean
        Function ReadProperty(name As String, defaultValue As Object) As Object
        Sub WriteProperty(name As String, value As Object)
    End Interface

    ''' <summary>The current profile: General\ACAD holds the support path.</summary>
    Friend Class ConfigurationSection
        Implements IConfigurationSection
        Private ReadOnly _subs As New Dictionary(Of String, ConfigurationSection)(StringComparer.OrdinalIgnoreCase)
        Private ReadOnly _props As New Dictionary(Of String, Object)(StringComparer.OrdinalIgnoreCase)
        Friend Shared ReadOnly Profile As ConfigurationSection = MakeProfile()
        Private Shared Function MakeProfile() As ConfigurationSection
            Dim p As New ConfigurationSection()
            p.CreateSubsection("General")
            Return p
        End Function
        Public Function ContainsSubsection(name As String) As Boolean Implements IConfigurationSection.ContainsSubsection
            Return _subs.ContainsKey(name)
        End Function
        Public Function OpenSubsection(name As String) As IConfigurationSection Implements IConfigurationSection.OpenSubsection
            Return _subs(name)
        End Function
        Public Function CreateSubsection(name As String) As IConfigurationSection Implements IConfigurationSection.CreateSubsection
            If Not _subs.ContainsKey(name) Then _subs(name) = New ConfigurationSection()
            Return _subs(name)
        End Function
        Public Function Contains(name As String) As Boolean Implements IConfigurationSection.Contains
            Return _props.ContainsKey(name) OrElse name.Equals("ACAD", StringComparison.OrdinalIgnoreCase)
        End Function
        Public Function ReadProperty(name As String, defaultValue As Object) As Object Implements IConfigurationSection.ReadProperty
            Dim v As Object = Nothing
            If _props.TryGetValue(name, v) Then Return v
            If name.Equals("ACAD", StringComparison.OrdinalIgnoreCase) Then Return String.Join(";", HostApplicationServices.SupportPaths)
            Return defaultValue
        End Function
        Public Sub WriteProperty(name As String, value As Object) Implements IConfigurationSection.WriteProperty
            _props(name) = value
            If name.Equals("ACAD", StringComparison.OrdinalIgnoreCase) Then
                HostApplicationServices.SupportPaths.Clear()
                HostApplicationServices.SupportPaths.AddRange(CStr(value).Split({";"c}, StringSplitOptions.RemoveEmptyEntries))
                _props.Remove(name)
            End If
        End Sub
        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub
    End Class

    Public Class UserConfigurationManager
        Public Shared Function OpenCurrentProfile() As IConfigurationSection
            Return ConfigurationSection.Profile
        End Function
        ''' <summary>
        ''' Returns the same section object as OpenCurrentProfile, so reads and writes through
        ''' either one share the same properties, including the ACAD support path. In AutoCAD the
        ''' global section and the current profile are separate.
        ''' </summary>
        Public Shared Function OpenGlobalSection() As IConfigurationSection
            Return ConfigurationSection.Profile
        End Function
    End Class

    Namespace Core
        ''' <summary>The host application's services; the host program sets up the documents.</summary>
        Partial Public Class Application
            Private Shared _docs As DocumentCollection
            Public Shared ReadOnly Property DocumentManager As DocumentCollection
                Get
                    If _docs Is Nothing Then _docs = New DocumentCollection()
                    Return _docs
                End Get
            End Property
            Public Shared Function GetSystemVariable(name As String) As Object
                Return SystemVariables.GetValue(name)
            End Function
            Public Shared Sub SetSystemVariable(name As String, value As Object)
                SystemVariables.SetValue(name, value)
            End Sub
            ''' <summary>AutoCAD shows a modal message box; the stand-in writes the message to the history and stdout instead.</summary>
            Public Shared Sub ShowAlertDialog(message As String)
                HostSession.Alert(message)
            End Sub
            Public Shared ReadOnly Property MainWindow As Windows.Window
                Get
                    Return New Windows.Window(HostSession.MainWindowHandle)
                End Get
            End Property
            Public Shared ReadOnly Property UserConfigurationManager As UserConfigurationManager
                Get
                    Return New UserConfigurationManager()
                End Get
            End Property
            ''' <summary>
            ''' Fixed at 24.0 in this stub, whatever the host is; AutoCAD reports the version of the
            ''' running product.
            ''' </summary>
            Public Shared ReadOnly Property Version As Version
                Get
                    Return New Version(24, 0)
                End Get
            End Property
            Public Shared ReadOnly Property IsQuiescent As Boolean
                Get
                    Return Not HostSession.CommandRunning
                End Get
            End Property
            ''' <summary>
            ''' Every overload here and below ignores the owner window and the
            ''' persistSizeAndPosition flag, passing only the form to the host session.
            ''' </summary>
            Public Shared Function ShowModalDialog(formToShow As Global.System.Windows.Forms.Form) As Global.System.Windows.Forms.DialogResult
                Return HostSession.ShowFormModal(formToShow)
            End Function
            Public Shared Function ShowModalDialog(owner As Global.System.Windows.Forms.IWin32Window, formToShow As Global.System.Windows.Forms.Form) As Global.System.Windows.Forms.DialogResult
                Return HostSession.ShowFormModal(formToShow)
            End Function
            Public Shared Function ShowModalDialog(owner As Global.System.Windows.Forms.IWin32Window, formToShow As Global.System.Windows.Forms.Form, persistSizeAndPosition As Boolean) As Global.System.Windows.Forms.DialogResult
                Return HostSession.ShowFormModal(formToShow)
            End Function
            Public Shared Sub ShowModelessDialog(formToShow As Global.System.Windows.Forms.Form)
                HostSession.ShowFormModeless(formToShow)
            End Sub
            Public Shared Sub ShowModelessDialog(owner As Global.System.Windows.Forms.IWin32Window, formToShow As Global.System.Windows.Forms.Form)
                HostSession.ShowFormModeless(formToShow)
            End Sub
            Public Shared Sub ShowModelessDialog(owner As IntPtr, formToShow As Global.System.Windows.Forms.Form)
                HostSession.ShowFormModeless(formToShow)
            End Sub
            Public Shared Sub ShowModelessDialog(owner As Global.System.Windows.Forms.IWin32Window, formToShow As Global.System.Windows.Forms.Form, persistSizeAndPosition As Boolean)
                HostSession.ShowFormModeless(formToShow)
            End Sub
        End Class
    End Namespace

    ''' <summary>Same services as Core.Application.</summary>
    Partial Public Class Application
        Public Shared ReadOnly Property DocumentManager As DocumentCollection
            Get
                Return Core.Application.DocumentManager
            End Get
        End Property
        Public Shared Function GetSystemVariable(name As String) As Object
            Return Core.Application.GetSystemVariable(name)
        End Function
        Public Shared Sub SetSystemVariable(name As String, value As Object)
            Core.Application.SetSystemVariable(name, value)
        End Sub
        Public Shared Sub ShowAlertDialog(message As String)
            Core.Application.ShowAlertDialog(message)
        End Sub
        Public Shared ReadOnly Property MainWindow As Windows.Window
            Get
                Return Core.Application.MainWindow
            End Get
        End Property
        Public Shared ReadOnly Property UserConfigurationManager As UserConfigurationManager
            Get
                Return Core.Application.UserConfigurationManager
            End Get
        End Property
        Public Shared ReadOnly Property Version As Version
            Get
                Return Core.Application.Version
            End Get
        End Property
        Public Shared ReadOnly Property IsQuiescent As Boolean
            Get
                Return Core.Application.IsQuiescent
            End Get
        End Property
        Public Shared Function ShowModalDialog(formToShow As Global.System.Windows.Forms.Form) As Global.System.Windows.Forms.DialogResult
            Return HostSession.ShowFormModal(formToShow)
        End Function
        Public Shared Function ShowModalDialog(owner As Global.System.Windows.Forms.IWin32Window, formToShow As Global.System.Windows.Forms.Form) As Global.System.Windows.Forms.DialogResult
            Return HostSession.ShowFormModal(formToShow)
        End Function
        Public Shared Function ShowModalDialog(owner As Global.System.Windows.Forms.IWin32Window, formToShow As Global.System.Windows.Forms.Form, persistSizeAndPosition As Boolean) As Global.System.Windows.Forms.DialogResult
            Return HostSession.ShowFormModal(formToShow)
        End Function
        Public Shared Sub ShowModelessDialog(formToShow As Global.System.Windows.Forms.Form)
            HostSession.ShowFormModeless(formToShow)
        End Sub
        Public Shared Sub ShowModelessDialog(owner As Global.System.Windows.Forms.IWin32Window, formToShow As Global.System.Windows.Forms.Form)
            HostSession.ShowFormModeless(formToShow)
        End Sub
        Public Shared Sub ShowModelessDialog(owner As IntPtr, formToShow As Global.System.Windows.Forms.Form)
            HostSession.ShowFormModeless(formToShow)
        End Sub
        Public Shared Sub ShowModelessDialog(owner As Global.System.Windows.Forms.IWin32Window, formToShow As Global.System.Windows.Forms.Form, persistSizeAndPosition As Boolean)
            HostSession.ShowFormModeless(formToShow)
        End Sub
    End Class

End Namespace
