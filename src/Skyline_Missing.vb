' Own types that the callers name: the station record, the unit enums and the error-handling class.

''' <summary>
''' One station of an alignment, as glbUtils.calcsta and its siblings return it: the point and its
''' horizontal (hStation) and slope (SStation) stations.
''' </summary>
Public Class BSD_Station
    Public x As Double
    Public y As Double
    Public z As Double
    Public hStation As Double
    Public SStation As Double
End Class

' Values follow the [Project].[Units] codes that NewProject writes (0 feet, 1 metres, 2 inches, 3 both, 4 metres/mil).
Public Enum UnitsType
    ENGLISH_FEET = 0
    SI_Meters = 1
End Enum

Public Enum UnitType
    Metric_m = 1
    Metric_mm = 4
End Enum

Public Enum DefaultUnits
    US_Feet = 0
    Meters = 1
    US_Inches = 2
    Percentage = 3
End Enum

Public Class TORRAVIO_General_Utilities
    Public Shared Property CurrentProcedure As String = ""

    ''' <summary>
    ''' Names the procedure that runs now, for error messages, and clears the error left by the one before.
    ''' </summary>
    Public Shared Sub SetUpErrorHandling(procName As String)
        CurrentProcedure = procName
        Err.Clear()
    End Sub
End Class
