''' <summary>
''' Holds one sheet record as a flat set of read/write properties, each backed by a private field
''' that its getter returns and its setter overwrites unchanged. No property reads or changes
''' another, so callers may set them in any order and the only shared state is the instance's own
''' fields. Setters do no range, null or consistency checks, so values such as Beg_Sta greater than
''' End_Sta, or empty names, are stored as given. Defaults come from the field initializers when an
''' instance is constructed.
''' </summary>
Public Class BSD_Sheet_Cls
    Private _GroupID As Long
    Private _AID As Long
    ''' <summary>
    ''' Beg_Sta and End_Sta are stored independently of each other and of Beg_StaEQ/End_StaEQ;
    ''' nothing here keeps any ordering or relation between the four values.
    ''' </summary>
    Private _Beg_Sta As Double
    Private _End_Sta As Double
    ''' <summary>
    ''' _DWGName, _DWGNo and _BuiltFile have no initializer, so they read back as Nothing until set,
    ''' unlike _MSImage, _MSXref and _PSXref, which start as an empty string; callers testing for
    ''' "no value" may need to handle both Nothing and "".
    ''' </summary>
    Private _DWGName As String
    Private _SheetNo As Integer
    ''' <summary>
    ''' An explicit = 0 gives the same result as the Double default, so the zero-initialized
    ''' coordinates behave exactly like _MSXrefX and _MSXrefY, which have no initializer.
    ''' </summary>
    Private _VOffset As Double = 0
    Private _DWGNo As String
    Private _Beg_StaEQ As Double
    Private _End_StaEQ As Double
    ''' <summary>
    ''' The two mid points are kept as four separate numbers, so updating one point means setting
    ''' both its X and Y properties; a half-updated point pairs a new X with an old Y.
    ''' </summary>
    Private _MidLeftPtX As Double = 0
    Private _MidLeftPtY As Double = 0
    Private _MidRightPtX As Double = 0
    Private _MidRightPtY As Double = 0
    ''' <summary>
    ''' Modified and Built are Integer rather than Boolean, so any integer is accepted; this class
    ''' gives no meaning to particular values.
    ''' </summary>
    Private _Modified As Integer
    Private _Built As Integer
    Private _BuiltFile As String
    ''' <summary>
    ''' Date fields without an initializer hold Date.MinValue until assigned, so a record that was
    ''' never stamped reads back that value rather than Nothing.
    ''' </summary>
    Private _Date_Created As Date
    Private _Date_Modified As Date
    ''' <summary>
    ''' Environment.UserName is evaluated once per instance at construction, capturing the account
    ''' of the running process; it is not refreshed later.
    ''' </summary>
    Private _CreatedBy As String = Environment.UserName()
    Private _MSImageX As Double = 0
    Private _MSImageY As Double = 0
    Private _MSXrefX As Double
    Private _MSXrefY As Double
    Private _PSXrefX As Double = 0
    Private _PSXrefY As Double = 0
    Private _MSImage As String = ""
    Private _MSXref As String = ""
    Private _PSXref As String = ""
    ''' <summary>
    ''' _REFID starts at zero, the same as the Long default used by _GroupID, _AID and _Sid.
    ''' </summary>
    Private _REFID As Long = 0
    Private _MidLatitude As Double = 0
    Private _MidLongitude As Double = 0
    Private _Sid As Long
    ''' <summary>
    ''' These three flags start True, so a new instance reports Selected, PlanView and StationBand
    ''' as on until a caller clears them.
    ''' </summary>
    Private _Selected As Boolean = True
    Private _PlanView As Boolean = True
    Private _StationBand As Boolean = True
    ''' <summary>
    ''' Every property from here on uses the same pattern: Get returns the private field and Set
    ''' stores Value as-is, with no change notification, so setting a property has no effect beyond
    ''' its own field.
    ''' </summary>
    Public Property GroupID() As Long
        Get
            Return _GroupID
        End Get
        Set(ByVal Value As Long)
            _GroupID = Value
        End Set
    End Property

    Public Property AID() As Long
        Get
            Return _AID
        End Get
        Set(ByVal Value As Long)
            _AID = Value
        End Set
    End Property

    Public Property Beg_Sta() As Double
        Get
            Return _Beg_Sta
        End Get
        Set(ByVal Value As Double)
            _Beg_Sta = Value
        End Set
    End Property

    Public Property End_Sta() As Double
        Get
            Return _End_Sta
        End Get
        Set(ByVal Value As Double)
            _End_Sta = Value
        End Set
    End Property

    Public Property DWGName() As String
        Get
            Return _DWGName
        End Get
        Set(ByVal Value As String)
            _DWGName = Value
        End Set
    End Property

    Public Property SheetNo() As Integer
        Get
            Return _SheetNo
        End Get
        Set(ByVal Value As Integer)
            _SheetNo = Value
        End Set
    End Property

    Public Property VOffset() As Double
        Get
            Return _VOffset
        End Get
        Set(ByVal Value As Double)
            _VOffset = Value
        End Set
    End Property

    Public Property DWGNo() As String
        Get
            Return _DWGNo
        End Get
        Set(ByVal Value As String)
            _DWGNo = Value
        End Set
    End Property

    Public Property Beg_StaEQ() As Double
        Get
            Return _Beg_StaEQ
        End Get
        Set(ByVal Value As Double)
            _Beg_StaEQ = Value
        End Set
    End Property

    Public Property End_StaEQ() As Double
        Get
            Return _End_StaEQ
        End Get
        Set(ByVal Value As Double)
            _End_StaEQ = Value
        End Set
    End Property

    Public Property MidLeftPtX() As Double
        Get
            Return _MidLeftPtX
        End Get
        Set(ByVal Value As Double)
            _MidLeftPtX = Value
        End Set
    End Property

    Public Property MidLeftPtY() As Double
        Get
            Return _MidLeftPtY
        End Get
        Set(ByVal Value As Double)
            _MidLeftPtY = Value
        End Set
    End Property

    Public Property MidRightPtX() As Double
        Get
            Return _MidRightPtX
        End Get
        Set(ByVal Value As Double)
            _MidRightPtX = Value
        End Set
    End Property

    Public Property MidRightPtY() As Double
        Get
            Return _MidRightPtY
        End Get
        Set(ByVal Value As Double)
            _MidRightPtY = Value
        End Set
    End Property

    Public Property Modified() As Integer
        Get
            Return _Modified
        End Get
        Set(ByVal Value As Integer)
            _Modified = Value
        End Set
    End Property

    Public Property Built() As Integer
        Get
            Return _Built
        End Get
        Set(ByVal Value As Integer)
            _Built = Value
        End Set
    End Property

    Public Property BuiltFile() As String
        Get
            Return _BuiltFile
        End Get
        Set(ByVal Value As String)
            _BuiltFile = Value
        End Set
    End Property

    ''' <summary>
    ''' Date_Created is not filled in automatically the way CreatedBy is; it stays at Date.MinValue
    ''' unless a caller sets it.
    ''' </summary>
    Public Property Date_Created() As Date
        Get
            Return _Date_Created
        End Get
        Set(ByVal Value As Date)
            _Date_Created = Value
        End Set
    End Property

    Public Property Date_Modified() As Date
        Get
            Return _Date_Modified
        End Get
        Set(ByVal Value As Date)
            _Date_Modified = Value
        End Set
    End Property

    ''' <summary>
    ''' Setting CreatedBy replaces the user name captured at construction, and Nothing or "" is
    ''' stored as given.
    ''' </summary>
    Public Property CreatedBy() As String
        Get
            Return _CreatedBy
        End Get
        Set(ByVal Value As String)
            _CreatedBy = Value
        End Set
    End Property

    Public Property MSImageX() As Double
        Get
            Return _MSImageX
        End Get
        Set(ByVal Value As Double)
            _MSImageX = Value
        End Set
    End Property

    Public Property MSImageY() As Double
        Get
            Return _MSImageY
        End Get
        Set(ByVal Value As Double)
            _MSImageY = Value
        End Set
    End Property

    Public Property MSXrefX() As Double
        Get
            Return _MSXrefX
        End Get
        Set(ByVal Value As Double)
            _MSXrefX = Value
        End Set
    End Property

    Public Property MSXrefY() As Double
        Get
            Return _MSXrefY
        End Get
        Set(ByVal Value As Double)
            _MSXrefY = Value
        End Set
    End Property

    Public Property PSXrefX() As Double
        Get
            Return _PSXrefX
        End Get
        Set(ByVal Value As Double)
            _PSXrefX = Value
        End Set
    End Property

    Public Property PSXrefY() As Double
        Get
            Return _PSXrefY
        End Get
        Set(ByVal Value As Double)
            _PSXrefY = Value
        End Set
    End Property

    Public Property MSImage() As String
        Get
            Return _MSImage
        End Get
        Set(ByVal Value As String)
            _MSImage = Value
        End Set
    End Property

    Public Property MSXref() As String
        Get
            Return _MSXref
        End Get
        Set(ByVal Value As String)
            _MSXref = Value
        End Set
    End Property

    Public Property PSXref() As String
        Get
            Return _PSXref
        End Get
        Set(ByVal Value As String)
            _PSXref = Value
        End Set
    End Property

    Public Property REFID() As Long
        Get
            Return _REFID
        End Get
        Set(ByVal Value As Long)
            _REFID = Value
        End Set
    End Property

    Public Property MidLatitude() As Double
        Get
            Return _MidLatitude
        End Get
        Set(ByVal Value As Double)
            _MidLatitude = Value
        End Set
    End Property

    Public Property MidLongitude() As Double
        Get
            Return _MidLongitude
        End Get
        Set(ByVal Value As Double)
            _MidLongitude = Value
        End Set
    End Property

    ''' <summary>
    ''' SID reads and writes the field _Sid; the difference in case is only a naming detail, since
    ''' the property and the field are different identifiers.
    ''' </summary>
    Public Property SID() As Long
        Get
            Return _Sid
        End Get
        Set(ByVal Value As Long)
            _Sid = Value
        End Set
    End Property

    ''' <summary>
    ''' Selected starts True from its field initializer, so a freshly built sheet counts as selected
    ''' until it is cleared.
    ''' </summary>
    Public Property Selected() As Boolean
        Get
            Return _Selected
        End Get
        Set(ByVal Value As Boolean)
            _Selected = Value
        End Set
    End Property

    Public Property PlanView() As Boolean
        Get
            Return _PlanView
        End Get
        Set(ByVal Value As Boolean)
            _PlanView = Value
        End Set
    End Property

    ''' <summary>
    ''' StationBand, like PlanView and Selected, defaults to True and is independent of the other
    ''' two flags; setting one never changes the others.
    ''' </summary>
    Public Property StationBand() As Boolean
        Get
            Return _StationBand
        End Get
        Set(ByVal Value As Boolean)
            _StationBand = Value
        End Set
    End Property

End Class
