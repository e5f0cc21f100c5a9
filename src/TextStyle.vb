' Holds the styling settings for a text label as one serializable object: layer, font, colours,
' sizes, halo and hot-dog settings, and the AutoCAD ObjectId of the style.
Imports Autodesk.AutoCAD.DatabaseServices

<Serializable>
Public Class TextStyle
    Property Layer As String = "0"
    Property TextStyleName As String = "Default"
    Property TSYMID As Integer = -1
    Property FontName As String = "Arial"
    Property FontColor As System.Windows.Media.Color = System.Windows.Media.Colors.Black
    ''' <summary>
    ''' Size, oblique angle and the widths all start at zero, so callers must set them.
    ''' </summary>
    Property FontSize As Double = 0
    Property Bold As Boolean = False
    Property Italic As Boolean = False
    Property ObliqueAngle As Double = 0
    Property Underlined As Boolean = False
    Property HaloSize As Double = 0
    ''' <summary>
    ''' Has no initializer, so it keeps the Color structure default, which is zero in every channel.
    ''' </summary>
    Property HaloColor As System.Windows.Media.Color
    Property HotDogSize As Double = 0 'Used for stations
    Property Width As Double = 0 'Used for symbol object matching
    Property StyleID As ObjectId
    Property HotDogColor As System.Windows.Media.Color = System.Windows.Media.Colors.Black

End Class
