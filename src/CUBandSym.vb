''' <summary>
''' Holds one band symbol's placement and styling in public fields: ids, station and display
''' station, scale factor, text style settings, symbol name and length, and X/Y offsets.
''' </summary>
Class CUBandSym
    Public UBandSyms As Integer
    Public Aid As Integer
    Public SID As Integer
    Public station As Double
    Public Description As String
    Public SF As Double
    Public StyLayer As String
    Public styname As String
    Public stycolor As Integer
    Public StyWidth As Double
    Public StyAng As Double
    Public styfont As String
    Public StyJust As String
    Public StyHeight As Double
    Public Symlayer As String
    Public SymName As String
    Public SymLen As Double
    Public Name As String
    Public YDist As Double
    Public XDist As Double
    Public YTOff As Double
    Public TSymID As Integer
    Public MaxChars As Integer
    Public MID_Renamed As Integer
    Public CatType As Integer
    Public RefUBandSym As Integer
    Public DisplayStation As Double
    Public MatMinLen As Double


End Class
