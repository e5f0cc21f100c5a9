''' <summary>
''' Holds one code's description, subcode flag, layer and symbol ids. The constructor sets every
''' backing field to an empty string or False. SymID and TSymID are kept as strings but exposed as
''' Long, converting on each read and write.
''' </summary>
Public Class Torravio_Codes
    Private _Code As String
    Private _Description As String
    Private _Subcode As Boolean
    Private _Layer As String
    Private _SymID As String
    Private _TSymID As String

    ''' <summary>
    ''' Starting the symbol fields empty is what lets the getters below tell "never set" apart from
    ''' a stored value.
    ''' </summary>
    Sub New()
        _Code = ""
        _Description = ""
        _Subcode = False
        _Layer = ""
        _SymID = ""
        _TSymID = ""


    End Sub
    Public Property Code() As String
        Get
            Code = _Code
        End Get
        Set(ByVal sNewCode As String)
            _Code = sNewCode
        End Set
    End Property
    Public Property Description() As String
        Get
            Description = _Description
        End Get
        Set(ByVal sNewDesc As String)
            _Description = sNewDesc
        End Set
    End Property
    Public Property Subcode() As Boolean
        Get
            Subcode = _Subcode
        End Get
        Set(ByVal bNewSubcodeStat As Boolean)
            _Subcode = bNewSubcodeStat
        End Set
    End Property
    Public Property Layer() As String
        Get
            Layer = _Layer
        End Get
        Set(ByVal vNewLayer As String)
            _Layer = vNewLayer
        End Set
    End Property
    Public Property SymID() As Long
        Get
            ' Reading before any set returns 0 instead of passing the empty string to CLng.
            If _SymID = "" Then SymID = 0 Else SymID = CLng(_SymID)
        End Get
        Set(ByVal vnewSymID As Long)
            ' The Long is stored as its decimal text, so a later read converts it back with CLng
            ' and returns the same number; storing 0 reads back as 0, just as the unset case does.
            _SymID = CStr(vnewSymID)
        End Set
    End Property
    Public Property TSymID() As Long
        Get
            ' The same applies to TSymID: reading it before any set returns 0.
            If _TSymID = "" Then TSymID = 0 Else TSymID = CLng(_TSymID)
        End Get
        Set(ByVal v_newtSymID As Long)
            _TSymID = CStr(v_newtSymID)
        End Set
    End Property
End Class
