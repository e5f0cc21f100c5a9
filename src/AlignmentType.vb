Partial Public Module Globals
    ''' <summary>
    ''' Horizontal, being 0, is the default of an unassigned AlignmentType.
    ''' </summary>
    Public Enum AlignmentType
        Horizontal = 0
        Slope = 1
    End Enum

End Module
