Imports services = Autodesk.AutoCAD.DatabaseServices
Imports geom = Autodesk.AutoCAD.Geometry
Imports ADODB
Imports System.Data.SqlClient
Imports System.Data.OleDb
''' <summary>
''' Holds one attribute row of a code. GetAttributes fills only Code, Column and Attribute; the
''' other properties keep their defaults unless a caller sets them.
''' </summary>
Public Class BSD_CodeAttribute
    ''' <summary>
    ''' Backing fields keep whatever the properties were last given, with no validation or
    ''' normalising. Unset strings stay Nothing, and numeric and Boolean fields start at 0 or False.
    ''' </summary>
    Private _code As String
    ''' <summary>
    ''' This is the text backing for the Long Column property. The setter stores the number's
    ''' decimal text, so Column = 42 leaves "42" here, and the getter converts it back to 42 by
    ''' implicit conversion.
    ''' </summary>
    Private _column As String
    Private _attribute As String
    Private _dictionary As String
    Private _Entity As String
    ''' <summary>
    ''' Display, Length and DecimalPlaces are Short, so each holds -32768 to 32767. A wider value
    ''' passed through the property overflows when the caller's value is converted.
    ''' </summary>
    Private _Display As Short
    Private _suffix As String
    Private _length As Short
    Private _DecimalPlaces As Short
    Private _MinimumValue As Integer
    Private _Maximumvalue As Integer
    Private _DefaultValue As String
    Private _required As Boolean
    Private _Format As String
    ''' <summary>
    ''' AutoGen and AutoUpdate are independent flags that both start False. Nothing here stops both
    ''' being True at once.
    ''' </summary>
    Private _autogen As Boolean
    Private _autoupdate As Boolean
    ''' <summary>
    ''' ProjID is a 64-bit Long and reads as 0 until it is assigned.
    ''' </summary>
    Private _projid As Long

    Public Property Code() As String
        Get
            Return _code
        End Get
        Set(ByVal Value As String)
            _code = Value
        End Set
    End Property
    ''' <summary>
    ''' Column is a Long but is kept as text in _column and converted on every get and set, so an
    ''' unset column reads as 0.
    ''' </summary>
    Public Property Column() As Long
        Get
            Return _column
        End Get
        Set(ByVal Value As Long)
            ' A negative column such as -3 is stored as "-3" and comes back as -3. No range check
            ' rejects zero or negative columns.
            _column = Value
        End Set
    End Property
    Public Property Attribute() As String
        Get
            Return _attribute
        End Get
        Set(ByVal Value As String)
            _attribute = Value
        End Set
    End Property
    Public Property Dictionary() As String
        Get
            Return _dictionary
        End Get
        Set(ByVal Value As String)
            _dictionary = Value
        End Set
    End Property
    Public Property Entity() As String
        Get
            Return _Entity
        End Get
        Set(ByVal Value As String)
            _Entity = Value
        End Set
    End Property
    Public Property Display() As Short
        Get
            Return _Display
        End Get
        Set(ByVal Value As Short)
            _Display = Value
        End Set
    End Property
    Public Property Suffix() As String
        Get
            Return _suffix
        End Get
        Set(ByVal Value As String)
            _suffix = Value
        End Set
    End Property
    Public Property Length() As Short
        Get
            Return _length
        End Get
        Set(ByVal Value As Short)
            _length = Value
        End Set
    End Property
    Public Property DecimalPlaces() As Short
        Get
            Return _DecimalPlaces
        End Get
        Set(ByVal Value As Short)
            _DecimalPlaces = Value
        End Set
    End Property
    ''' <summary>
    ''' The minimum and maximum are whole numbers even though DecimalPlaces is stored beside them.
    ''' </summary>
    Public Property MinimumValue() As Integer
        Get
            ' MinimumValue and MaximumValue are not checked against each other, so a minimum above
            ' the maximum is kept exactly as given.
            Return _MinimumValue
        End Get
        Set(ByVal Value As Integer)
            _MinimumValue = Value
        End Set
    End Property
    Public Property MaximumValue() As Integer
        Get
            Return _Maximumvalue
        End Get
        Set(ByVal Value As Integer)
            _Maximumvalue = Value
        End Set
    End Property
    ''' <summary>
    ''' DefaultValue is plain text whatever the range or Format says. Any parsing against
    ''' MinimumValue, MaximumValue or DecimalPlaces happens outside this class.
    ''' </summary>
    Public Property DefaultValue() As String
        Get
            Return _DefaultValue
        End Get
        Set(ByVal Value As String)
            _DefaultValue = Value
        End Set
    End Property
    ''' <summary>
    ''' Required starts False, so an attribute counts as optional until a caller sets it.
    ''' </summary>
    Public Property Required() As Boolean
        Get
            Return _required
        End Get
        Set(ByVal Value As Boolean)
            _required = Value
        End Set
    End Property
    ''' <summary>
    ''' Format is stored as free text and is never applied to DefaultValue or any other property in
    ''' this class.
    ''' </summary>
    Public Property Format() As String
        Get
            Return _Format
        End Get
        Set(ByVal Value As String)
            _Format = Value
        End Set
    End Property
    Public Property AutoGen() As Boolean
        Get
            Return _autogen
        End Get
        Set(ByVal Value As Boolean)
            _autogen = Value
        End Set
    End Property
    Public Property AutoUpdate() As Boolean
        Get
            Return _autoupdate
        End Get
        Set(ByVal Value As Boolean)
            ' Setting AutoUpdate only records the flag, and nothing in this class acts on it.
            _autoupdate = Value
        End Set
    End Property
    ''' <summary>
    ''' Set from the projid column of the project database.
    ''' </summary>
    Public Property ProjID() As Long
        Get
            Return _projid
        End Get
        Set(ByVal Value As Long)
            _projid = Value
        End Set
    End Property

End Class
