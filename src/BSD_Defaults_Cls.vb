''' <summary>
''' Holds one default setting record in nine private fields, each read and written through a
''' matching Defaults_ property that passes values through unchanged. The value is kept as text even
''' when IsBoolean marks it as a flag, so any conversion is left to the caller.
''' </summary>
Public Class BSD_Defaults_Cls
    ''' <summary>
    ''' Dim at class level makes these fields Private, reachable only through the properties below.
    ''' </summary>
    Dim Category As String
    Dim Setting As String
    Dim _Value As String
    Dim Name As String
    Dim User As String
    Dim _Ctype As String
    Dim Desc As String
    Dim Band As String
    Dim IsBoolean As Boolean

    ''' <summary>
    ''' Declared without an access modifier, which for a property in a class means Public, the same
    ''' as the others.
    ''' </summary>
    Property Defaults_Category() As String
        Get
            Return Category
        End Get
        Set(ByVal Value As String)
            Category = Value
        End Set
    End Property
    Public Property Defaults_Setting() As String
        Get
            Return Setting
        End Get
        Set(ByVal Value As String)
            Setting = Value
        End Set
    End Property
    ''' <summary>
    ''' The field is called _Value because inside the setter the parameter Value would hide a field
    ''' with that name.
    ''' </summary>
    Public Property Defaults_Value() As String
        Get
            Return _Value
        End Get
        Set(ByVal Value As String)
            _Value = Value
        End Set
    End Property
    Public Property Defaults_Name() As String
        Get
            Return Name
        End Get
        Set(ByVal Value As String)
            Name = Value
        End Set
    End Property
    Public Property Defaults_User() As String
        Get
            Return User
        End Get
        Set(ByVal Value As String)
            User = Value
        End Set
    End Property
    Public Property Defaults_Ctype() As String
        Get
            Return _Ctype
        End Get
        Set(ByVal Value As String)
            _Ctype = Value
        End Set
    End Property

    Public Property Defaults_Desc() As String
        Get
            Return Desc
        End Get
        Set(ByVal Value As String)
            Desc = Value
        End Set
    End Property

    Public Property Defaults_Band() As String
        Get
            Return Band
        End Get
        Set(ByVal Value As String)
            Band = Value
        End Set
    End Property
    Public Property Defaults_IsBoolean() As Boolean
        Get
            Return IsBoolean
        End Get
        Set(ByVal Value As Boolean)
            IsBoolean = Value
        End Set
    End Property
End Class
