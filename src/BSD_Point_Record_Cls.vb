''' <summary>
''' Holds one point's values as plain mutable state. Each public Point_ property reads or writes
''' exactly one private field, with no validation, conversion or side effects. Callers can therefore
''' fill an instance by setting properties in any order and read the same values back. No field
''' depends on another; setting Point_Lat, for example, leaves Point_Y untouched.
''' </summary>
Public Class BSD_Point_Record_Cls

    ''' <summary>
    ''' PID is a Long, which is 64-bit in VB.NET, so identifiers beyond the Integer range are held
    ''' without overflow; it is 0 until set.
    ''' </summary>
    Private PID As Long
    Private X As Double
    Private Y As Double
    Private Z As Double
    Private Station As Double
    Private AID As Long
    Private Offset As Double
    ''' <summary>
    ''' String fields such as Desc start as Nothing, not an empty string, until assigned. Callers
    ''' reading Point_Desc on a fresh instance must handle Nothing.
    ''' </summary>
    Private Desc As String
    ''' <summary>
    ''' The brackets let the reserved word Type serve as a field name. As a Single, it keeps only
    ''' about seven significant digits of whatever is assigned through Point_Type.
    ''' </summary>
    Private [Type] As Single
    Private Bulge As Double
    ''' <summary>
    ''' StaDisplay is a 32-bit Integer, narrower than the Long identifier fields, so values above
    ''' 2147483647 cannot be stored here.
    ''' </summary>
    Private StaDisplay As Integer
    Private EQStation As Double
    Private SlopeStation As Double
    Private SlopeOffset As Double
    Private Event_ID As Long
    Private DefAngle As Double
    Private LINE_NO As String
    Private SSID As String
    Private Lat As Double
    ''' <summary>
    ''' The leading underscore avoids a clash with the Long keyword; the property Point_Long exposes
    ''' this field.
    ''' </summary>
    Private _Long As Double
    Private CODE As String

    ''' <summary>
    ''' Setters store the value exactly as given. Negative, zero or duplicate identifiers are
    ''' accepted because nothing here checks them.
    ''' </summary>
    Public Property Point_PID() As Long
        Get
            Return PID
        End Get
        Set(ByVal value As Long)
            PID = value
        End Set
    End Property

    Public Property Point_X() As Double
        Get
            Return X
        End Get
        Set(ByVal value As Double)
            X = value
        End Set
    End Property

    Public Property Point_Y() As Double
        Get
            Return Y
        End Get
        Set(ByVal value As Double)
            Y = value
        End Set
    End Property

    Public Property Point_Z() As Double
        Get
            Return Z
        End Get
        Set(ByVal value As Double)
            Z = value
        End Set
    End Property

    Public Property Point_Station() As Double
        Get
            Return Station
        End Get
        Set(ByVal value As Double)
            Station = value
        End Set
    End Property

    Public Property Point_AID() As Long
        Get
            Return AID
        End Get
        Set(ByVal value As Long)
            AID = value
        End Set
    End Property

    Public Property Point_Offset() As Double
        Get
            Return Offset
        End Get
        Set(ByVal value As Double)
            Offset = value
        End Set
    End Property

    Public Property Point_Desc() As String
        Get
            Return Desc
        End Get
        Set(ByVal value As String)
            Desc = value
        End Set
    End Property

    ''' <summary>
    ''' Point_Type is Single while most numeric properties are Double. Assigning a Double to it
    ''' narrows the value, implicitly under Option Strict Off and only with an explicit conversion
    ''' under Option Strict On.
    ''' </summary>
    Public Property Point_Type() As Single
        Get
            Return [Type]
        End Get
        Set(ByVal value As Single)
            [Type] = value
        End Set
    End Property

    Public Property Point_Bulge() As Double
        Get
            Return Bulge
        End Get
        Set(ByVal value As Double)
            Bulge = value
        End Set
    End Property

    Public Property Point_StaDisplay() As Integer
        Get
            Return StaDisplay
        End Get
        Set(ByVal value As Integer)
            StaDisplay = value
        End Set
    End Property

    Public Property Point_EQStation() As Double
        Get
            Return EQStation
        End Get
        Set(ByVal value As Double)
            EQStation = value
        End Set
    End Property

    Public Property Point_SlopeStation() As Double
        Get
            Return SlopeStation
        End Get
        Set(ByVal value As Double)
            SlopeStation = value
        End Set
    End Property

    Public Property Point_SlopeOffset() As Double
        Get
            Return SlopeOffset
        End Get
        Set(ByVal value As Double)
            SlopeOffset = value
        End Set
    End Property

    Public Property Point_Event_ID() As Long
        Get
            Return Event_ID
        End Get
        Set(ByVal value As Long)
            Event_ID = value
        End Set
    End Property

    Public Property Point_DefAngle() As Double
        Get
            Return DefAngle
        End Get
        Set(ByVal value As Double)
            DefAngle = value
        End Set
    End Property

    Public Property Point_LINE_NO() As String
        Get
            Return LINE_NO
        End Get
        Set(ByVal value As String)
            LINE_NO = value
        End Set
    End Property

    Public Property Point_SSID() As String
        Get
            Return SSID
        End Get
        Set(ByVal value As String)
            SSID = value
        End Set
    End Property

    ''' <summary>
    ''' Lat and Long are stored separately from X and Y, and this class never converts between the
    ''' two pairs.
    ''' </summary>
    Public Property Point_Lat() As Double
        Get
            Return Lat
        End Get
        Set(ByVal value As Double)
            Lat = value
        End Set
    End Property

    Public Property Point_Long() As Double
        Get
            Return _Long
        End Get
        Set(ByVal value As Double)
            _Long = value
        End Set
    End Property

    ''' <summary>
    ''' Like the other properties, this returns whatever was last assigned, or the field's default
    ''' (Nothing for this String) if it was never set.
    ''' </summary>
    Public Property Point_CODE() As String
        Get
            Return CODE
        End Get
        Set(ByVal value As String)
            CODE = value
        End Set
    End Property
End Class
