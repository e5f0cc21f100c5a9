''' <summary>
''' Holds two enumerations. One lists orders for annotating bearing and distance, numbered from 1.
''' The other lists layer state actions, numbered from 0.
''' </summary>
Public Class BSD_Enums
    Public Enum AnnotationType
        BearingOverDistance = 1
        DistanceOverBearing = 2
        BearingThenDistance = 3
        DistanceThenBearing = 4
        BearingOnly = 5
        Number = 6
    End Enum
    Public Enum LayerLockType
        None = 0
        Freeze = 1
        Thaw = 2
        Lock = 3
        Unlock = 4
        TurnOn = 5
        TurnOff = 6
    End Enum
End Class
