Partial Public Module Globals
    ''' <summary>
    ''' Aliases share values: Forward equals ToPCS (0), Inverse equals ToGCS (1).
    ''' </summary>
    Public Enum ProjectionTransformationEnum
        bsdPX_Forward = 0
        bsdPX_Inverse = 1
        bsdPX_ToGCS = 1
        bsdPX_ToPCS = 0
    End Enum
End Module
