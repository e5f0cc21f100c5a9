' Groups the enumerations shared across the program as nested types of BSD_DataTypes, giving
' integer values to project, event, scan, point, surface, unit, connection, equation, display and
' platform choices.
Imports DB = Autodesk.AutoCAD.DatabaseServices
Imports geom = Autodesk.AutoCAD.Geometry
Imports edmAcadApp
Imports edmAcadHelper

Public Class BSD_DataTypes

    ''' <summary>
    ''' Fiber and Pipeline carry the same numbers as in ProjectType below, so a value converts
    ''' between the two through its integer.
    ''' </summary>
    Public Enum Bsd_ProjectType
        Pipeline = 1
        Fiber = 0
    End Enum
    Public Enum BSD_Event_Category_Type
        Linear = 0
        Point = 1
        ''' <summary>
        ''' Without explicit values these follow Point, so FT_Line is 2 and FT_Point is 3.
        ''' </summary>
        FT_Line
        FT_Point
    End Enum
    Public Enum Bsd_Scan_Type
        UserPoint = 1
        Crossing = 2
        CrossingWithZ = 21
        CrossingThreeD = 22
        ''' <summary>
        ''' Shares 1 with UserPoint, so a stored 1 cannot say which of the two was meant, and
        ''' ToString may give either name.
        ''' </summary>
        AEC = 1
        AcadPoint = 3
        SubCode = 4
        NoCode = 41
    End Enum 'Scan types
    Public Enum SurfaceType
        Existing_Grade = 0
        Finish_Grade = 1
        Top_of_Pipe = 2
        Center_of_Pipe = 3
        Bottom_of_Pipe = 4
        Bottom_Of_Trench = 5
        USER = 6
    End Enum
    ' ======================================================
    ' pointtype enum type 
    ' ======================================================
    Public Enum PointType
        Centerline = 0
        UserPoint = 1
        ''' <summary>
        ''' Same value as UserPoint, so the two are aliases.
        ''' </summary>
        PointBlock = 1
        Crossing = 2
        CrossingWithZ = 21
        Crossing3D = 22
        AEC_Point = 3
        SubCodeTable = 4
        EventFeature = 5
    End Enum
    Public Enum ProjectUnitType
        English_Imperial = 0
        Metric = 1
        Inches = 2
        MS_Feet_PS_Meters = 3
        MS_Meter_Ps_Mil = 4
        ''' <summary>
        ''' English, USER and MetricISO repeat the values 0, 3 and 4 of earlier members, so they are
        ''' aliases of those members rather than separate units.
        ''' </summary>
        English = 0
        USServey = 5
        USEngineering = 6
        USER = 3
        MetricISO = 4

    End Enum
    Public Enum ProjectType
        Fiber = 0
        Pipeline = 1
        DesignBuild = 2
    End Enum
    Public Enum ConnectionType
        SQLServer = 0
        MSAccess = 1
    End Enum
    Public Enum EquationType
        Horizontal = 0
        Slope = 1
    End Enum
    Public Enum Bsd_AlignEType
        SlopeAlignment = 0
        HorizontalAlignment = 1
    End Enum
    Public Enum Yes_No
        NO = 0
        YES = 1
    End Enum
    Public Enum PointDisplay
        DisplayON = 1
        DisplayOFF = 0
    End Enum
    Public Enum SheetMod
        Unmodified = 0
        MODIFIED = 1
    End Enum

    Public Enum BSD_PlatForm
        Autocad = 0
        ESRI = 1
        Microstation = 2
    End Enum

End Class
