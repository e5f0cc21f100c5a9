' Stand-in for AutoCAD's COM interop type library: the Autodesk.AutoCAD.Interop.Common enumerations.
Namespace Autodesk.AutoCAD.Interop.Common

    Public Enum AcAlignment
        acAlignmentLeft = 0
        acAlignmentCenter = 1
        acAlignmentRight = 2
        acAlignmentAligned = 3
        acAlignmentMiddle = 4
        acAlignmentFit = 5
        acAlignmentTopLeft = 6
        acAlignmentTopCenter = 7
        acAlignmentTopRight = 8
        acAlignmentMiddleLeft = 9
        acAlignmentMiddleCenter = 10
        acAlignmentMiddleRight = 11
        acAlignmentBottomLeft = 12
        acAlignmentBottomCenter = 13
        acAlignmentBottomRight = 14
    End Enum

    Public Enum AcHorizontalAlignment
        acHorizontalAlignmentLeft = 0
        acHorizontalAlignmentCenter = 1
        acHorizontalAlignmentRight = 2
        acHorizontalAlignmentAligned = 3
        acHorizontalAlignmentMiddle = 4
        acHorizontalAlignmentFit = 5
    End Enum

    Public Enum AcVerticalAlignment
        acVerticalAlignmentBaseline = 0
        acVerticalAlignmentBottom = 1
        acVerticalAlignmentMiddle = 2
        acVerticalAlignmentTop = 3
    End Enum

    Public Enum AcAttachmentPoint
        acAttachmentPointTopLeft = 1
        acAttachmentPointTopCenter = 2
        acAttachmentPointTopRight = 3
        acAttachmentPointMiddleLeft = 4
        acAttachmentPointMiddleCenter = 5
        acAttachmentPointMiddleRight = 6
        acAttachmentPointBottomLeft = 7
        acAttachmentPointBottomCenter = 8
        acAttachmentPointBottomRight = 9
    End Enum

    Public Enum AcAngleUnits
        acDegrees = 0
        acDegreeMinuteSeconds = 1
        acGrads = 2
        acRadians = 3
    End Enum

    Public Enum AcCoordinateSystem
        acWorld = 0
        acUCS = 1
        acDisplayDCS = 2
        acPaperSpaceDCS = 3
        acOCS = 4
    End Enum

    Public Enum AcSelect
        acSelectionSetWindow = 0
        acSelectionSetCrossing = 1
        acSelectionSetFence = 2
        acSelectionSetPrevious = 3
        acSelectionSetLast = 4
        acSelectionSetAll = 5
        acSelectionSetWindowPolygon = 6
        acSelectionSetCrossingPolygon = 7
    End Enum

    Public Enum ACAD_COLOR
        acByBlock = 0
        acRed = 1
        acYellow = 2
        acGreen = 3
        acCyan = 4
        acBlue = 5
        acMagenta = 6
        acWhite = 7
        acByLayer = 256
    End Enum

    Public Enum AcColor
        acByBlock = 0
        acRed = 1
        acYellow = 2
        acGreen = 3
        acCyan = 4
        acBlue = 5
        acMagenta = 6
        acWhite = 7
        acByLayer = 256
    End Enum

    Public Enum AcActiveSpace
        acPaperSpace = 0
        acModelSpace = 1
    End Enum

    Public Enum AcExtendOption
        acExtendNone = 0
        acExtendThisEntity = 1
        acExtendOtherEntity = 2
        acExtendBoth = 3
    End Enum

    Public Enum AcAttributeMode
        acAttributeModeNormal = 0
        acAttributeModeInvisible = 1
        acAttributeModeConstant = 2
        acAttributeModeVerify = 4
        acAttributeModePreset = 8
        acAttributeModeLockPosition = 16
        acAttributeModeMultipleLine = 32
    End Enum

    Public Enum AcPolylineType
        acSimplePoly = 0
        acFitCurvePoly = 1
        acQuadSplinePoly = 2
        acCubicSplinePoly = 3
    End Enum

    Public Enum AcRegenType
        acActiveViewport = 0
        acAllViewports = 1
    End Enum

    Public Enum AcPatternType
        acHatchPatternTypeUserDefined = 0
        acHatchPatternTypePreDefined = 1
        acHatchPatternTypeCustomDefined = 2
    End Enum

    Public Enum AcColorMethod
        acColorMethodByLayer = 192
        acColorMethodByBlock = 193
        acColorMethodByRGB = 194
        acColorMethodByACI = 195
        acColorMethodForeground = 197
    End Enum

End Namespace
