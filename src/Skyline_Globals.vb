' Holds the add-in's shared state as module-level globals that any code can read or write:
' constants for names and registry paths, the active group, border and project, database
' connections and datasets, and many parallel arrays for alignment, sheet, cross-section, entity,
' material, profile and weld data. Most arrays and collections start as Nothing and must be sized
' or assigned before use. Assigning Group spreads a group's values into the individual Group*
' globals. Assigning DwgDB to a different path clears CheckedVersion, so any version check that
' depends on it starts again.
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry

Module Skyline_Globals

    ''' <summary>
    ''' Created when the module is first used, so every caller shares this one instance.
    ''' </summary>
    Public DbUpdates As New bsd_database_updates.DbUpdates
    'Note: Application Names and Application Registry keys should contain any naming prefixes or suffixes that would make the application unique
    Public Const ApplicationName As String = "SkyLine"                     'Application's display name
    Public Const appname As String = "AD_SHT032404"                         'function name
    ''' <summary>
    ''' Holds a relative key with no hive prefix, joined into one path that ends in FormSettings
    ''' under AlignmentDB rather than SkyLine. Code that opens it has to supply the hive itself.
    ''' </summary>
    Public Const FormRegKey As String = "Software\" &
                                        "VB and VBA Program Settings\" &
                                        "AlignmentDB\" &
                                        "FormSettings"
    ''' <summary>
    ''' Holds the full path including the HKEY_CURRENT_USER hive, and ends in a backslash so a value
    ''' or subkey name can be appended directly.
    ''' </summary>
    Public Const AutoLoadRegKey As String = "HKEY_CURRENT_USER\" &
                                            "Software\" &
                                            "VB and VBA Program Settings\" &
                                            "SkyLine\" &
                                            "Autoload\"
    Public bNewAlignment As Boolean
    Public iNos As Long
    Public glstaprec As Long
    Public bViewportScale As Boolean

    ''' <summary>
    ''' Nothing assigned to a Long gives its default value, so staprec starts at 0.
    ''' </summary>
    Public staprec As Long = Nothing
    Public alignID As Long
    ''' <summary>
    ''' Pairs a station with an elevation for one surface feature point.
    ''' </summary>
    Public Class SurfaceFeatureData
        Public Property featStation As Double
        Public Property featElevation As Double
    End Class
    Public Class SurfDefData
        Public Property surfDefStation As Double
        Public Property surfDefElevation As Double
    End Class
    ''' <summary>
    ''' The members take implicit values 0 to 4 in declaration order, so inserting or reordering
    ''' members changes the numbers of those after it.
    ''' </summary>
    Enum EntityTypeEnum
        bsdET_LineFeature
        bsdET_Property
        bsdET_Environmental
        bsdET_MaterialFeature
        bsdET_Workspace
    End Enum
    'Alignment label
    Public AlignBegSta As Double
    Public AlignBegSlopeSta As Double
    Public AlignBegMP As Double
    Public AlignEType As String
    Public AlignDB As String
    Public AlignDesc As String
    Public AlignHandle As String
    'Alignment Horiz Length
    Public AlignHlength As Double
    'Align Slope Length()
    Public AlignSlength As Double
    Public useSlope As Boolean
    'Parcel Area
    Public ParcelSF As Double
    Public BorderID As Integer
    Public BorderName As String
    Public GroupID As Long
    Public GroupType As Integer
    Public GroupDir As String
    Public GroupBeg As Double
    Public GroupEnd As Double
    Public GroupTemplate As String
    Public GroupFrom As String
    Public GroupTo As String
    Public GroupOwner As String
    Public GroupStaType As Integer
    Public GroupScale As Double
    Public GroupOverlap As Double
    Public GroupPerp As Boolean
    ''' <summary>
    ''' Starts at -1 until a group is assigned through Group, whose setter overwrites it with the
    ''' group's LeftRight value.
    ''' </summary>
    Public GroupLeftRight As Integer = -1 ' add 4/21/2010
    Public MastDWG As String ' master dwg name
    Public nSheet As Integer

    Public bLogin As Boolean
    Public FullName As String

    'Key Constants used to encrypt registry keys and File names
    'Note: These variables should not be changed. They should remain as is and hardcoded. It is the pairing
    '      of these values in the installer and in the optimizer that causes an AlignmentDB.ini file to be
    '      be readable and matchable between installers and applications.
    Public Const appnameOD As String = "ADBod_061504"
    Public Const appnameLD_AlignDB As String = "MELVOVO_LD_072804"
    Public Const appnameLD As String = "MELVOVO_LD_052412" '12-20-19
    Public Const appnameLDCivil As String = "MELVOVO_LD_060324"  '03-24-2020
    '
    Public Const appnameMat As String = "AD_MAT073100"

    Public ThisDrawing As Autodesk.AutoCAD.Interop.AcadDocument
    Public OffPrec As Long
    Public staprecision As Long
    Public UpperD As Boolean
    Public ExitForms As Boolean
    'Rev 5
    Private _group As BSD_Group
    'Rev 5
    'Rev 5
    Public Property Group As BSD_Group
        Get
            Return _group
        End Get
        Set(ByVal value As BSD_Group)
            ' Pull group values into SkyLine_Globals
            _group = value

            ' copy to globals
            BorderID = value.BorderID
            GroupID = value.GroupID
            GroupDir = value.GroupDir
            GroupBeg = value.GroupBeg
            GroupEnd = value.GroupEnd
            GroupFrom = value.GroupFrom
            GroupTo = value.GroupTo
            GroupOwner = value.GroupOwner
            GroupStaType = value.GroupStaType
            GroupScale = value.GroupScale
            GroupOverlap = value.GroupOverlap
            GroupPerp = value.GroupPerp
            ' The group's LeftRight member feeds the global under a different name.
            GroupLeftRight = value.LeftRight  ' add 4/21/2010
        End Set
    End Property
    'Rev 5
    Public Property layerlist As List(Of BSD_Layers)

    ''' <summary>
    ''' Tracks one layer's on/off state for a viewport; LayerOn defaults to False until set.
    ''' </summary>
    Public Class ViewportLayer
        Public Property ObjectID As ObjectId
        Public Property LayerName As String
        Public Property LayerOn As Boolean = False
    End Class
    ''' <summary>
    ''' Same shape as ViewportLayer but with its own member names, used for the area map viewport
    ''' collection.
    ''' </summary>
    Public Class AMViewportLayer
        Public Property ObjectID As ObjectId
        Public Property LayersName As String
        Public Property LayerIsOn As Boolean = False
    End Class
    ''' <summary>
    ''' Auto-properties with no initializer, so both collections are Nothing until some code assigns
    ''' them.
    ''' </summary>
    Public Property ViewportLayers As ObjectModel.ObservableCollection(Of ViewportLayer)
    Public Property AreaMapViewportLayers As ObjectModel.ObservableCollection(Of AMViewportLayer)
    ''' <summary>
    ''' Declared without a size, so the array is Nothing until it is dimensioned.
    ''' </summary>
    Public AllCodes() As Bsd_Codes
    Public strUserId As String
    Public strPwd As String
    Public licenseId As Long
    Public companyId As String
    Public licType As String
    Public appType As String
    Public daysLeft As String
    Public strTempLogin As String
    Public dtTempLogin As DataTable
    Public dtPermLogin As DataTable
    Public strOldCompName As String
    Public blkBorder As Autodesk.AutoCAD.Interop.Common.AcadBlockReference
    Public newlstModel As List(Of Autodesk.AutoCAD.DatabaseServices.ObjectId)
    'Alignment Globals
    Public lineDir As Boolean
    Public SheetsetName As String
    'Added for Sheetset Maintain/Update 
    Public SheetsetDesciption As String
    Public SheetsetPath As String
    Public SheetsetSubsetName As String
    Public DrawingTemplate As String
    'End AutoAdd for Sheetset Maintain/Update
    Public SheetTitle As String
    Public SheetNumber As String
    Public SheetFile As String
    Public SheetFoloderPath As String
    Public SheetTemplate As String
    'Alignment points
    Public ptSlopeOff As Double
    Public plinepts() As Double
    Public alignPIDs() As Long
    Public alignSTAs() As Double
    Public alignSSTAs() As Double
    Public alignBulg() As Double
    ''' <summary>
    ''' A two-dimensional array, indexed by point in one dimension and coordinate in the other,
    ''' sized at run time.
    ''' </summary>
    Public alignPTs(,) As Double
    Public tempAlignPTs(,) As Double
    Public alignSTAsVertical() As Double
    Public alignSSTAsVertical() As Double
    Public alignSSID() As Long
    Public alignLine_No() As Long
    Public alignEvent_ID() As Long
    Public alignLat() As Long
    Public alignLon() As Long

    ''' <summary>
    ''' The sht* arrays from here down to shtBuiltFile are parallel, one entry per sheet, so they
    ''' have to be resized and filled together to keep their indices matching.
    ''' </summary>
    Public shtStas(,) As Double ' sheet limits
    Public shtStasEQ(,) As Double ' equivalent station based on sheet limits
    Public shtDwgs() As String ' sheet name
    Public shtDwgNo() As String ' sheet number
    Public shtVOffsets() As Double ' vertical and horizontal alignment offsets
    Public shtModified() As Long 'sheet modified flag
    Public shtModPts(,) As Double 'modified station points on sheet boundaries 2
    Public shtSheetNo() As Long 'sheetno of sheet
    Public shtSheetIndx() As Long 'index to sheet table for modified sheets
    Public shtBuilt() As Long 'built sheet flag
    Public shtBuiltFile() As String 'built file name
    'Alignment Point Globals
    Public ptStation As Double
    Public ptOffset As Double
    Public shtAlignPts(,) As Double
    Public shtAlignBulge() As Double
    'End Alignment Globals

    ' Sheet Cross Section Globals
    Public AllStas() As Double
    Public AllXStas() As Double

    Public AllXEvents() As Long
    Public AllXPIDs() As Long
    Public AllEQStas() As Double
    Public AllOffs() As Double
    Public AllDesc() As String
    Public AllPids() As String
    Public AllPnts() As String
    Public AllXs() As String
    Public AllYs() As String
    Public AllZs() As String
    Public AllCDs() As String
    Public AllTypes() As Long
    Public AllIGLay(,) As String
    Public AllUserPts(,) As String
    Public AllSymbols(,) As String
    Public ptSlopeSta As Double
    Public ptCalcX As Double
    Public ptCalcY As Double
    Public ptCalcZ As Double
    Public ptCalcAng As Double
    Public dislst() As Double
    Public which As Long
    Public padBeg As Double
    Public padEnd As Double
    'end sheet cross section globals
    'Entity points
    Public PropStasLst(,) As Double
    Public PropEqStasLst(,) As Double
    Public PropSlopeStasLst(,) As Double
    Public PropDescLst(,) As String
    Public EnvStasLst(,) As Double
    Public EnvEqStasLst(,) As Double
    Public EnvSlopeStasLst(,) As Double
    Public EnvDescLst(,) As String
    Public EnvStartSta As Double
    Public EnvEndSta As Double

    Public AllUserBands(,) As String
    Public AllUserBandsLoc(,) As String
    'Material Points
    Public MatStasLst(,) As Object
    Public MatEqStasLst(,) As Object
    Public MatSlopeStasLst(,) As Double
    Public MatDescLst(,) As String
    Public MatSymID() As Long
    Public MatMID() As Long
    Public MatQty() As Double
    ' 07/14/2021 - AlignDB ver 15.1.0
    Public DefAngleStasLst() As Double
    Public DefAngleEqStasLst() As Double
    Public DefAngleData() As Double


    Public EntDefPTs(,) As Double
    ' end entity points
    ' profile globals
    Public ProfStas() As Double
    Public ProfElev() As Double
    Public ProfDOC() As Double
    Public ProfCurrentShtDOC() As Double
    Public ProfCurrentShtSta() As Double
    Public ProfMnEl As Double
    Public ProfMxEl As Double
    Public minShtProfElev As Double
    Public maxShtProfElev As Double
    Public shtProfWidth As Double
    Public bChainageExist As Boolean
    Public bTOPExist As Boolean
    Public bNGExist As Boolean
    Public bDOCExist As Boolean
    ''' <summary>
    ''' In VB a bound of 2 gives indices 0 through 2, so each of these holds three values, enough
    ''' for an X, Y, Z point.
    ''' </summary>
    Public shtProfStPt(2) As Double
    Public lastSFPt(2) As Double
    Public shtMinEl As Double
    Public shtMaxEl As Double
    Public glbShtMinEl As Double
    Public glbShtMaxEl As Double
    Public shtProfPts(,) As Double
    ' end profile globals
    ' weld globals
    Public WeldStasLst() As Double
    Public WeldEqStasLst() As Double
    Public WeldData() As String
    Public WeldHyperlinkData() As String
    Public WeldTblData(,) As String
    Public Weldfields As List(Of String)
    ' end weld globals
    'ad_lib64 globals
    Public _isLicensed As Boolean = False
    Public Enterprise As Boolean = False
    ''' <summary>
    ''' Stored as a Short matching the licenseTypes enum below; the initial 0 equals STANDARD.
    ''' </summary>
    Public licenseType As Short = 0
    ''' <summary>
    ''' Explicit values 0 to 4, so the numbers stay fixed even if members are reordered.
    ''' </summary>
    Public Enum licenseTypes As Short
        STANDARD = 0
        ENTERPRISE = 1
        INTEGRITY = 2
        INTEGRITY_ENTERPRISE = 3
        TELECOM = 4
    End Enum
    Public licenseReports As Boolean = False
    Public AlignDBSkin As String = "Seven Classic"
    Public AutoCadExtensions As Boolean = False
    Public Name As String = ""
    Public Path As String = ""
    Public bCreateLayer As Boolean = False
    Public glbExit As Integer = 0
    ''' <summary>
    ''' Starts at -1 while no project is chosen; bHasProject and bOpenProj also start False.
    ''' </summary>
    Public ProjectID As Long = -1
    Public ProjPath As String = ""
    Public ProjUnits As Integer = 0
    Public ProjType As Integer = 1
    Public ProjDesc As String = ""
    Public ProjectionNo As Integer = 0
    Public ProjectionDesc As String = ""
    Public ProjectionParam As String = ""
    Public ProjectionDatum As String = ""
    Public ProjectionFileName As String = ""
    Public Project As String = ""
    Public bOpenProj As Boolean = False
    Public align As String = ""
    Public AlignMatKey As Integer = 13
    Public ActiveBorder As New BSD_Borders_cls
    Public linePtsList As New List(Of Array)
    ''' <summary>
    ''' Defaults to an MS Access connection, matching the ".mdb" defaults in ProjectDBExt and
    ''' SeedExt.
    ''' </summary>
    Public ConnectionType As BSD_DataTypes.ConnectionType = BSD_DataTypes.ConnectionType.MSAccess
    ''' <summary>
    ''' Includes the trailing dot so it can be placed directly in front of a table name.
    ''' </summary>
    Public SchemaName As String = "dbo."
    Public globalDbs As New ADODB.Connection
    Public globalRst As New ADODB.Recordset
    Public Seeds As New DataSet("Seeds")
    Public Projects As New DataSet("Projects")
    Public Alignments As New DataSet("Alignments")
    Public Prj As New System.Windows.Forms.BindingSource
    Public Al As New System.Windows.Forms.BindingSource
    Public Sd As New System.Windows.Forms.BindingSource
    Public ProjectDBExt As String = ".mdb"
    Public SeedDBName As String = ""
    Public SeedFile As String = ""
    Public SeedPath As String = ""
    Public SeedExt As String = ".mdb"
    Public SeedDB As String = ""
    Public SeedDefaultCheck As Boolean = False
    Public CheckedVersion As String = ""
    Public _DWGDB As String = ""
    Public MyDa As New System.Data.OleDb.OleDbDataAdapter
    Public DbaseDir As String = ""
    Public DbaseFile As String = ""
    Public SeedDBs As New ADODB.Connection
    Public UnitSF As Double = 1
    Public tabjump As Boolean = False
    ''' <summary>
    ''' Bounds 0 and 1 give a 1 by 2 array: one row of two integers.
    ''' </summary>
    Public tablocation(0, 1) As Integer
    Public bHasProject As Boolean = False
    Public US As New BSD_Settings
    Public bsd_util As New Bsd_Utilities
    'end ad_lib64 globals

    Public Property DwgDB As String
        Get
            Return _DWGDB
        End Get
        Set(ByVal value As String)
            ' Only a different value clears CheckedVersion. For example, setting "a.mdb" twice
            ' clears it once, and the second set leaves it alone. VB string comparison treats
            ' Nothing as equal to "", so assigning Nothing while _DWGDB is "" changes nothing.
            If value <> _DWGDB Then
                CheckedVersion = ""
                _DWGDB = value
            End If
        End Set
    End Property

    'Download Globals
    Public CLIENTAPP_ID As String = "YOUR_COGNITO_APP_CLIENT_ID"
    ''' <summary>
    ''' Created empty at module load, so callers can add to these lists without first creating them.
    ''' </summary>
    Public strAttributeTagNames As New List(Of String)
    Public lstCategory As New List(Of String)
End Module
