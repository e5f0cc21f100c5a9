' Loads code definitions and their attribute rows from a database through one ADODB connection
' into Bsd_Code objects. LoadAllCodes queries the code list and, for each row, calls CodeLoad.
' CodeLoad re-reads that code into a new object and then calls GetAttributes to append its
' attribute rows. All three methods share glbdbs and open it only while it is closed, so the
' nested calls reuse it; only LoadAllCodes closes it afterwards. Results build up in the public
' Codes list, which Bsd_Code can sort and search.
Imports services = Autodesk.AutoCAD.DatabaseServices
Imports geom = Autodesk.AutoCAD.Geometry
Imports ADODB
Imports System.Data.SqlClient
''' <summary>
''' One row of the Code table plus its attribute list; implementing IComparer lets an instance be
''' passed to List.Sort to order codes by their text.
''' </summary>
Public Class Bsd_Code
    Implements IComparer(Of Bsd_Code)
    ' ======================================================
    ' Properties
    ' ======================================================
    Private _Code As String = ""
    Private _Description As String = ""
    Private _Subcode As Boolean = False
    Private _Layer As String = ""
    ''' <summary>
    ''' Held as text though the SymID property exposes a Long; only the initializer and that
    ''' property's setter write it, so it always holds "" or the digits of a Long.
    ''' </summary>
    Private _SymID As String = ""
    Private _Category As String = ""
    Private _EntityType As String
    Private _InclBlank As Boolean '<--- This is if the code will be scanned for or not
    Private _scan As Boolean '<--- This is different from scanning for the code...This
    '                            you can select to scan for the code to put in the db
    '                            with the Scan code table
    Private _scantotbl As Boolean
    Private _cldef As Boolean
    Private _FieldNameForMatChg As String
    Private _prefix As String
    Private _Projid As Long
    ''' <summary>
    ''' Created in the constructor, so it is never Nothing on a new object; GetAttributes appends to
    ''' it without clearing it, so loading attributes twice for one object repeats them.
    ''' </summary>
    Public Attributes As List(Of BSD_CodeAttribute)

    ' ======================================================
    ' Shared Methods
    ' ======================================================
    Public Sub New()
        Attributes = New List(Of BSD_CodeAttribute)
    End Sub
    ''' <summary>
    ''' Orders by Code with String.Compare, which takes case into account, whereas the two
    ''' predicates below ignore case.
    ''' </summary>
    Public Function Compare(x As Bsd_Code, y As Bsd_Code) As Integer Implements IComparer(Of Bsd_Code).Compare
        Return String.Compare(x.Code, y.Code)
    End Function

    ''' <summary>
    ''' Builds a matcher for List.Find or Exists that compares lowercased codes, so "ab1" finds a
    ''' stored "AB1"; both objects need a Code set, since ToLower on Nothing throws.
    ''' </summary>
    Public Shared Function FindPredicate(ByVal Code As Bsd_Code) As Predicate(Of Bsd_Code)
        Return Function(FoundCode As Bsd_Code) Code.Code.ToLower = FoundCode.Code.ToLower
    End Function

    Public Shared Function FindPredicateByCode(ByVal CodeStr As String) As Predicate(Of Bsd_Code)
        Return Function(FoundCode As Bsd_Code) CodeStr.ToLower = FoundCode.Code.ToLower
    End Function
    ' ======================================================
    ' Properties
    ' ======================================================
    Public Property Code() As String
        Get
            Return _Code
        End Get
        Set(ByVal Value As String)
            _Code = Value
        End Set
    End Property
    Public Property Description() As String
        Get
            Return _Description
        End Get
        Set(ByVal Value As String)
            _Description = Value
        End Set
    End Property
    Public Property Subcode() As Boolean
        Get
            Return _Subcode
        End Get
        Set(ByVal Value As Boolean)
            _Subcode = Value
        End Set
    End Property
    Public Property Layer() As String
        Get
            Return _Layer
        End Get
        Set(ByVal Value As String)
            _Layer = Value
        End Set
    End Property
    ''' <summary>
    ''' The getter maps the initial "" to 0 and otherwise converts the stored text back to a number;
    ''' the setter stores the Long as text, so setting 42 stores "42" and reads back 42.
    ''' </summary>
    Public Property SymID() As Long
        Get
            If _SymID = "" Then Return 0
            Return _SymID
        End Get
        Set(ByVal Value As Long)
            _SymID = Value
        End Set
    End Property

    Public Property Category() As String
        Get
            Return _Category
        End Get
        Set(ByVal Value As String)
            _Category = Value
        End Set
    End Property
    Public Property entityType() As String
        Get
            Return _EntityType
        End Get
        Set(ByVal Value As String)
            _EntityType = Value
        End Set
    End Property
    Public Property InclBlank() As Boolean
        Get
            Return _InclBlank
        End Get
        Set(ByVal Value As Boolean)
            _InclBlank = Value
        End Set
    End Property
    Public Property scan() As Boolean
        Get
            Return _scan
        End Get
        Set(ByVal Value As Boolean)
            _scan = Value
        End Set
    End Property

    Public Property scantotbl() As Boolean
        Get
            Return _scantotbl
        End Get
        Set(ByVal Value As Boolean)
            _scantotbl = Value
        End Set
    End Property
    Public Property cldef() As Boolean
        Get
            Return _cldef
        End Get
        Set(ByVal Value As Boolean)
            _cldef = Value
        End Set
    End Property
    Public Property FieldNameForMatChg() As String
        Get
            Return _FieldNameForMatChg
        End Get
        Set(ByVal Value As String)
            _FieldNameForMatChg = Value
        End Set
    End Property

    Public Property prefix() As String
        Get
            Return _prefix
        End Get
        Set(ByVal Value As String)
            _prefix = Value
        End Set
    End Property
    Public Property projid() As Long
        Get
            Return _Projid
        End Get
        Set(ByVal Value As Long)
            _Projid = Value
        End Set
    End Property

End Class

Public Class BSD_CodesAtts
    Public Codes As List(Of Bsd_Code)
    ''' <summary>
    ''' Each load method opens this only when its State is 0 (closed), and only the Finally block in
    ''' LoadAllCodes closes it, so a standalone CodeLoad leaves it open for later calls.
    ''' </summary>
    Private glbdbs As New ADODB.Connection
    Public Sub New()
        Codes = New List(Of Bsd_Code)
    End Sub
    'This procedure loads all the codes with their attributes
    Public Function LoadAllCodes(ByVal DwgDB As String, Optional ByVal frm As frmStatus = Nothing)
        'Define update string
        Dim CodeString As String
        Dim Coderows As ADODB.Recordset = New ADODB.Recordset
        ' Lists every code except those with EntityType FT_Line or FT_Point; the explicit Is Null
        ' test keeps codes with no EntityType, since a <> comparison with NULL is never true in
        ' SQL.
        CodeString = "Select [Code], [Description],[SymID],[SubCode],[Layer], " & _
         "[Category], [EntityType],[InclBlank],[scan],[scantotbl],[cldef],[FieldNameForMatChg], [prefix], [projid] from [Code] " & _
"where ((([Code].[EntityType] <> 'FT_Line') AND ([Code].[EntityType] <> 'FT_Point')) or ([Code].[EntityType] is Null)) Order By [Code];"
        'CodeAtts & attributes
        Try
            ' A failed open returns Nothing and leaves Codes unchanged; the success path never
            ' assigns the return value either, so callers read Codes, which is appended to rather
            ' than cleared on each call.
            If Me.glbdbs.State = 0 Then Me.glbdbs.Open(DwgDB)
        Catch ex As Exception
            LoadAllCodes = Nothing
            Exit Function
        End Try
        Try
        'Open recordset and execute query
        Coderows.Open(CodeString, Me.glbdbs, 1, 3)
        ' The Open above passes cursor type 1 (keyset) and lock type 3 (optimistic); a keyset
        ' cursor reports a real RecordCount, so this test skips an empty result.
        If Coderows.RecordCount > 0 Then
            ' For each listed row, CodeLoad runs its own query and then GetAttributes runs
            ' another, both through the connection opened here, so every code costs two further
            ' queries.
            Coderows.MoveFirst()
            'Loop to pull and add all records
            Do Until Coderows.EOF = True
                'Create new CodeAtt object
                Codes.Add(CodeLoad(Coderows.Fields("code").Value, DwgDB))
                'Display on form
                If Not IsNothing(frm) Then
                    frm.txtStatus.Text = "Loading Code: " & Coderows.Fields("code").Value
                End If
                Coderows.MoveNext()
            Loop
        End If
        Finally
        ' Runs even when the loop throws, closing the recordset and the shared connection so that
        ' the next load opens it again.
        If Coderows.State = ObjectStateEnum.adStateOpen Then Coderows.Close()
        If Me.glbdbs.State = ObjectStateEnum.adStateOpen Then Me.glbdbs.Close()
        End Try
    End Function
    'CodeLoad....Load a single code
    Public Function CodeLoad(ByVal Codestr As String, ByVal DwgDB As String) As Bsd_Code
        'This call creates and fills a CodeAtt object using the
        'code id as the identifier

        Dim Code As Bsd_Code
        Code = New Bsd_Code()
        ' The code text is embedded as a SQL literal with each ' doubled, so A'1 becomes 'A''1' in
        ' the WHERE clause.
        Dim CodeString As String
        'Define recordsets
        Dim Coderows As ADODB.Recordset
        Coderows = New ADODB.Recordset
        'Define update string
        CodeString = "Select [Code], [Description],[SymID],[SubCode],[Layer] , " & _
         "[Category], [EntityType],[InclBlank],[scan],[scantotbl],[cldef],[FieldNameForMatChg], [prefix], [projid] " & _
        "from [Code] where code = '" & Replace(Codestr, "'", "''") & "' Order By [Code];"
        'Open connection
        Try
            ' When called from the LoadAllCodes loop the connection is already open and this is
            ' skipped; a failed open returns Nothing.
            If Me.glbdbs.State = 0 Then Me.glbdbs.Open(DwgDB)
        Catch ex As Exception
            CodeLoad = Nothing
            Exit Function
        End Try
        'Open tables and execute query
        Coderows.Open(CodeString, Me.glbdbs, 1, 3)
        'Set recordset to last entry
        Coderows.MoveLast()
        ' MoveLast then MoveFirst positions over the whole keyset; with no matching row the
        ' recordset is at BOF and EOF, and MoveLast raises an ADO error that is not caught here,
        ' so the code must exist.
        Coderows.MoveFirst()
        'Loop while not the end of each table
        Do Until Coderows.EOF = True
            ' Lets pending window messages run, which also repaints the status text LoadAllCodes
            ' sets between codes.
            System.Windows.Forms.Application.DoEvents()
            'Do code data
            Code.Code = Codestr
            'Set all the parameters
            If IsDBNull(Coderows.Fields("Description").Value) Then
                ' A null description falls back to the code itself, so code X1 with no description
                ' gets "X1".
                Code.Description = Codestr
            Else
                Code.Description = Coderows.Fields("Description").Value
            End If
            If IsDBNull(Coderows.Fields("layer").Value) Then
                Code.Layer = ""
            Else
                Code.Layer = Coderows.Fields("layer").Value
            End If
            If IsDBNull(Coderows.Fields("Symid").Value) Then
                Code.SymID = 0
            Else
                Code.SymID = Coderows.Fields("Symid").Value
            End If
            If IsDBNull(Coderows.Fields("Category").Value) Then
                Code.Category = ""
            Else
                Code.Category = Coderows.Fields("Category").Value
            End If
            If IsDBNull(Coderows.Fields("EntityType").Value) Then
                Code.entityType = ""
            Else
                Code.entityType = Coderows.Fields("EntityType").Value
            End If
            If IsDBNull(Coderows.Fields("FieldNameForMatChg").Value) Then
                Code.FieldNameForMatChg = ""
            Else
                Code.FieldNameForMatChg = Coderows.Fields("FieldNameForMatChg").Value
            End If
            If IsDBNull(Coderows.Fields("Prefix").Value) Then
                Code.prefix = ""
            Else
                Code.prefix = Coderows.Fields("Prefix").Value
            End If
            If IsDBNull(Coderows.Fields("Projid").Value) Then
                Code.projid = 0
            Else
                Code.projid = Coderows.Fields("Projid").Value
            End If
            ' Flag columns become False when null; a non-null value is assigned through VB's
            ' implicit conversion to Boolean.
            If Not IsDBNull(Coderows.Fields("cldef").Value) Then
                Code.cldef = Coderows.Fields("cldef").Value
            Else
                Code.cldef = False
            End If
            If Not IsDBNull(Coderows.Fields("ScantoTbl").Value) Then
                Code.scantotbl = Coderows.Fields("Scantotbl").Value
            Else
                Code.scantotbl = False
            End If
            If Not IsDBNull(Coderows.Fields("SubCode").Value) Then
                Code.Subcode = Coderows.Fields("SubCode").Value
            Else
                Code.Subcode = False
            End If
            If Not IsDBNull(Coderows.Fields("InclBlank").Value) Then
                Code.InclBlank = Coderows.Fields("InclBlank").Value
            Else
                Code.InclBlank = False
            End If
            If Not IsDBNull(Coderows.Fields("scan").Value) Then
                Code.scan = Coderows.Fields("scan").Value
            Else
                Code.scan = False
            End If

            ' Every matching row overwrites the same object, so if the code appeared twice the
            ' last row's values would remain.
            Coderows.MoveNext()
        Loop
        ' Closes only the recordset; the connection stays open for GetAttributes and for the
        ' caller's next code.
        Coderows.Close()
        'Get the attributes for this code
        GetAttributes(Code, DwgDB)
        ' GetAttributes fills Code in place, so its return value is not needed above.
        Return Code
    End Function
    ''' <summary>
    ''' Appends one BSD_CodeAttribute per Attribute row for Code.Code, in Column order, and hands
    ''' back the same Code object; a failed connection, query or row read ends with the attributes
    ''' gathered so far instead of an error.
    ''' </summary>
    Public Function GetAttributes(ByVal Code As Bsd_Code, ByVal DwgDB As String) As Bsd_Code
        Dim AttributeString As String
        Dim AttRows As ADODB.Recordset
        AttRows = New ADODB.Recordset
        'Now call to fill the rest
        'Now grab the attibute section and load it
        'into the attribute object(s)
        'Define update string
        AttributeString = "select [Code], [Attribute], [Column] from [Attribute] " & _
      "Where code = '" & Replace(Code.Code, "'", "''") & "' Order By [Code], [Column];"

        Try
            If Me.glbdbs.State = 0 Then Me.glbdbs.Open(DwgDB)
        Catch ex As Exception
            GetAttributes = Code
            Exit Function
        End Try
        'Begin gathering attributes
        'Open tables and execute query
        Try
            AttRows.Open(AttributeString, Me.glbdbs, 1, 3)
        Catch ex As Exception
            GetAttributes = Code
            Exit Function
        End Try

        Try
            ' On an empty result MoveFirst throws, and the empty Catch below absorbs it, so a code
            ' with no attribute rows keeps an empty list.
            AttRows.MoveFirst()
            Do Until AttRows.EOF = True
                Dim BsdAttribute = New BSD_CodeAttribute
                System.Windows.Forms.Application.DoEvents()
                BsdAttribute.Code = AttRows.Fields("Code").Value
                ' A row with a null Attribute still adds an entry, with Attribute set to "" and
                ' Column left unassigned.
                If IsDBNull(AttRows.Fields("Attribute").Value) Then
                    'There is no attribute for this code
                    BsdAttribute.Attribute = ""
                Else
                    BsdAttribute.Code = AttRows.Fields("Code").Value
                    BsdAttribute.Column = AttRows.Fields("Column").Value
                    BsdAttribute.Attribute = AttRows.Fields("Attribute").Value
                End If
                'Now add attribute to codeattributes
                Code.Attributes.Add(BsdAttribute)
                AttRows.MoveNext()
            Loop
        Catch ex As Exception

        Finally
            ' Closes the recordset on every path out of the loop, but leaves glbdbs open.
            AttRows.Close()
        End Try
        'NOw exit the function
        GetAttributes = Code
    End Function
End Class
