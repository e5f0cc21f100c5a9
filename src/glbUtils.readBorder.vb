Imports Microsoft.VisualBasic.Information
Imports Microsoft.VisualBasic.MsgBoxResult

Imports Skyline.DataGridView_File_Access
Imports Skyline.Alignment_Utilities
Imports Skyline.SkylineForms
Imports ADODB
Imports DevExpress.Xpo.DB
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.ApplicationServices
Imports Utilities.AcAp
Imports Utilities
Imports Skyline_Globals
Imports Alignment_Utilities
Imports BSE.Windows.Forms
Imports System.Runtime.InteropServices.Marshal
Imports Autodesk.AutoCAD.Runtime
Imports System.IO
Imports Autodesk.AutoCAD.Colors
Imports AWSSDK.Core
Imports AWSSDK.CognitoIdentityProvider
Imports DevExpress.XtraBars.ToolbarForm

Partial Public Class glbUtils
    ''' <summary>
    ''' Loads the [border] row whose Bid equals bdr into ActiveBorder and BorderID, returning 1 on
    ''' success and 0 on any failure. ActiveBorder is filled one field at a time. If the load fails
    ''' part way, the earlier fields hold the new row's values and the later ones keep whatever they
    ''' held before.
    ''' </summary>
    Public Function readBorder(ByRef bdr As Long) As Integer

        ' From here on, every runtime error jumps to ErrorHandler and the function returns 0
        ' instead of throwing. This includes a column name in any Fields lookup below that the
        ' table does not have.
        On Error GoTo ErrorHandler

        ' A new Connection object is made on each call, separate from globalDbs, which readAllStas
        ' opens and leaves open. Closing this one at the end therefore leaves the shared
        ' connection untouched.
        Dim dbConnection As New ADODB.Connection
        ' Because it is created with New, ErrorHandler can read its State even when the failure
        ' comes before Open succeeds. In that case the State is closed and the handler skips the
        ' Close.
        Dim dbRst As New ADODB.Recordset
        ' This holds the single query run here. bdr is both the filter value and, through the BID
        ' column read near the end, the source of BorderID.
        Dim SQLStr As String

        ' Because bdr is a Long, it is appended to the query as a bare numeric literal with no
        ' quotes.
        SQLStr = "select * from [border] WHERE [Bid] =" & bdr
        ' dbConnection was created just above, so it is opened here against DwgDB on every call.
        If dbConnection.State = ADODB.ObjectStateEnum.adStateClosed Then dbConnection.Open(DwgDB)

        ' No MoveFirst follows, so the reads below take the row the freshly opened recordset is
        ' positioned on, which is the first match. The lock type would allow edits, but this
        ' function only reads. If Open itself raises an error, ErrorHandler still closes the
        ' connection opened just above.
        dbRst.Open(SQLStr, dbConnection, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockOptimistic)
        ' If no row matches bdr, the recordset is at EOF and reading a field raises an error. The
        ' function then returns 0 before anything is assigned. If several rows match, only the
        ' first one is read. The fields from here down to Layer are read without a DBNull check,
        ' unlike those after it.
        ActiveBorder.BdrX = dbRst.Fields("InsertX").Value
        ActiveBorder.BdrY = dbRst.Fields("InsertY").Value
        ' HeightStaBnd and YDistStaBnd form the first height and Y-distance pair. The same pairing
        ' repeats for the bands from HeightPropBnd to YDistMatBnd, but those later pairs fall back
        ' to 0 on null.
        ActiveBorder.BdrStaH = dbRst.Fields("HeightStaBnd").Value
        ActiveBorder.BdrStaYD = dbRst.Fields("YDistStaBnd").Value
        ' The draw area is read as four values: X distance, Y distance, length and height. The key
        ' plan below uses the same four-value pattern with its own columns.
        ActiveBorder.BdrDrwXD = dbRst.Fields("XDistDrawArea").Value
        ActiveBorder.BdrDrwYD = dbRst.Fields("YDistDrawArea").Value
        ActiveBorder.BdrDrwL = dbRst.Fields("LenDrawArea").Value
        ActiveBorder.BdrDrwH = dbRst.Fields("HgtDrawArea").Value
        ActiveBorder.BdrKPlanXD = dbRst.Fields("XDistKeyPlan").Value
        ActiveBorder.BdrKPlanYD = dbRst.Fields("YDistKeyPlan").Value
        ActiveBorder.BdrKPlanL = dbRst.Fields("LenKeyPlan").Value
        ActiveBorder.BdrKPlanH = dbRst.Fields("HgtKeyPlan").Value
        ' Layer ends the unchecked run. Reaching the next statement means every field before it
        ' was assigned from the current row.
        ActiveBorder.bdrlayer = dbRst.Fields("Layer").Value
        ' From here on, a null text column becomes an empty string and a null numeric column
        ' becomes 0. The exceptions are Path, BorderWidth, BorderHeight and BID, which are handled
        ' separately below.
        If IsDBNull(dbRst.Fields("FromSta").Value) Then
            ' The text tags from FromSta to UpdateTag come first. Their null fallback is the empty
            ' string, so callers see "" in these fields, never a null.
            ActiveBorder.BdrFromTag = ""
        Else
            ActiveBorder.BdrFromTag = dbRst.Fields("FromSta").Value
        End If
        If IsDBNull(dbRst.Fields("ToSta").Value) Then
            ActiveBorder.BdrToTag = ""
        Else
            ActiveBorder.BdrToTag = dbRst.Fields("ToSta").Value
        End If
        If IsDBNull(dbRst.Fields("NameTag").Value) Then
            ActiveBorder.BdrNameTag = ""
        Else
            ActiveBorder.BdrNameTag = dbRst.Fields("NameTag").Value
        End If
        ' MPStart and MPend use the same empty-string fallback as the other tags. The lookup name
        ' MPend and the member BdrMPEnd differ only in letter case.
        If IsDBNull(dbRst.Fields("MPStart").Value) Then
            ActiveBorder.BdrMPStart = ""
        Else
            ActiveBorder.BdrMPStart = dbRst.Fields("MPStart").Value
        End If
        If IsDBNull(dbRst.Fields("MPend").Value) Then
            ActiveBorder.BdrMPEnd = ""
        Else
            ActiveBorder.BdrMPEnd = dbRst.Fields("MPend").Value
        End If
        If IsDBNull(dbRst.Fields("Rev").Value) Then
            ActiveBorder.BdrRev = ""
        Else
            ActiveBorder.BdrRev = dbRst.Fields("Rev").Value
        End If
        If IsDBNull(dbRst.Fields("FileTag").Value) Then
            ActiveBorder.BdrFileTag = ""
        Else
            ActiveBorder.BdrFileTag = dbRst.Fields("FileTag").Value
        End If
        If IsDBNull(dbRst.Fields("UpdateTag").Value) Then
            ActiveBorder.BdrUpdate = ""
        Else
            ActiveBorder.BdrUpdate = dbRst.Fields("UpdateTag").Value
        End If
        ' NAXDis and NAYDis are the first numeric columns. They and the band pairs after them fall
        ' back to the Double literal 0.0, while the location and table columns further down use
        ' 0D.
        If IsDBNull(dbRst.Fields("NAXDis").Value) Then
            ActiveBorder.BdrNAXDis = 0.0
        Else
            ActiveBorder.BdrNAXDis = dbRst.Fields("NAXDis").Value
        End If
        If IsDBNull(dbRst.Fields("NAYDis").Value) Then
            ActiveBorder.BdrNAYDis = 0.0
        Else
            ActiveBorder.BdrNAYDis = dbRst.Fields("NAYDis").Value
        End If
        ' From here to the Mat band, each band is a Height and YDist pair read height first. There
        ' are nine pairs in all: Prop, Prof, ProfSta, ProfTOP, ProfNG, ProfDC, Weld, Def and Mat.
        If IsDBNull(dbRst.Fields("HeightPropBnd").Value) Then
            ActiveBorder.BdrPropH = 0.0
        Else
            ActiveBorder.BdrPropH = dbRst.Fields("HeightPropBnd").Value
        End If
        If IsDBNull(dbRst.Fields("YDistPropBnd").Value) Then
            ActiveBorder.BdrPropYD = 0.0
        Else
            ActiveBorder.BdrPropYD = dbRst.Fields("YDistPropBnd").Value
        End If
        If IsDBNull(dbRst.Fields("HeightProfBnd").Value) Then
            ActiveBorder.BdrProfH = 0.0
        Else
            ActiveBorder.BdrProfH = dbRst.Fields("HeightProfBnd").Value
        End If
        If IsDBNull(dbRst.Fields("YDistProfBnd").Value) Then
            ActiveBorder.BdrProfYD = 0.0
        Else
            ActiveBorder.BdrProfYD = dbRst.Fields("YDistProfBnd").Value
        End If
        If IsDBNull(dbRst.Fields("HeightProfStaBnd").Value) Then
            ActiveBorder.BdrProfStaH = 0.0
        Else
            ActiveBorder.BdrProfStaH = dbRst.Fields("HeightProfStaBnd").Value
        End If
        If IsDBNull(dbRst.Fields("YDistProfStaBnd").Value) Then
            ActiveBorder.BdrProfStaYD = 0.0
        Else
            ActiveBorder.BdrProfStaYD = dbRst.Fields("YDistProfStaBnd").Value
        End If
        If IsDBNull(dbRst.Fields("HeightProfTOPBnd").Value) Then
            ActiveBorder.BdrProfTOPH = 0.0
        Else
            ActiveBorder.BdrProfTOPH = dbRst.Fields("HeightProfTOPBnd").Value
        End If
        If IsDBNull(dbRst.Fields("YDistProfTOPBnd").Value) Then
            ActiveBorder.BdrProfTOPYD = 0.0
        Else
            ActiveBorder.BdrProfTOPYD = dbRst.Fields("YDistProfTOPBnd").Value
        End If
        If IsDBNull(dbRst.Fields("HeightProfNGBnd").Value) Then
            ActiveBorder.BdrProfNGH = 0.0
        Else
            ActiveBorder.BdrProfNGH = dbRst.Fields("HeightProfNGBnd").Value
        End If
        If IsDBNull(dbRst.Fields("YDistProfNGBnd").Value) Then
            ActiveBorder.BdrProfNGYD = 0.0
        Else
            ActiveBorder.BdrProfNGYD = dbRst.Fields("YDistProfNGBnd").Value
        End If
        If IsDBNull(dbRst.Fields("HeightProfDCBnd").Value) Then
            ActiveBorder.BdrProfDCH = 0.0
        Else
            ActiveBorder.BdrProfDCH = dbRst.Fields("HeightProfDCBnd").Value
        End If
        If IsDBNull(dbRst.Fields("YDistProfDCBnd").Value) Then
            ActiveBorder.BdrProfDCYD = 0.0
        Else
            ActiveBorder.BdrProfDCYD = dbRst.Fields("YDistProfDCBnd").Value
        End If
        If IsDBNull(dbRst.Fields("HeightWeldBnd").Value) Then
            ActiveBorder.BdrWeldH = 0.0
        Else

            ' This is the weld band pair. The weld table placement is a separate triple read
            ' further down from WeldTableXDis, WeldTableYDis and WeldTableHt.
            ActiveBorder.BdrWeldH = dbRst.Fields("HeightWeldBnd").Value
        End If
        If IsDBNull(dbRst.Fields("YDistWeldBnd").Value) Then
            ActiveBorder.BdrWeldYD = 0.0
        Else
            ActiveBorder.BdrWeldYD = dbRst.Fields("YDistWeldBnd").Value
        End If
        If IsDBNull(dbRst.Fields("HeightDefBnd").Value) Then
            ActiveBorder.BdrDefH = 0.0
        Else

            ActiveBorder.BdrDefH = dbRst.Fields("HeightDefBnd").Value
        End If
        If IsDBNull(dbRst.Fields("YDistDefBnd").Value) Then
            ActiveBorder.BdrDefYD = 0.0
        Else
            ActiveBorder.BdrDefYD = dbRst.Fields("YDistDefBnd").Value
        End If
        ' The height column is spelled HeightMatBand while the Y column is YDistMatBnd. Both names
        ' must match the table exactly as they stand.
        If IsDBNull(dbRst.Fields("HeightMatBand").Value) Then
            ActiveBorder.BdrMatH = 0.0
        Else
            ActiveBorder.BdrMatH = dbRst.Fields("HeightMatBand").Value
        End If
        If IsDBNull(dbRst.Fields("YDistMatBnd").Value) Then
            ActiveBorder.BdrMatYD = 0.0
        Else
            ActiveBorder.BdrMatYD = dbRst.Fields("YDistMatBnd").Value
        End If
        ' Path is the only column whose null value is treated as fatal. The user sees a message
        ' and the function returns 0. By then the fields above are already overwritten, but
        ' BorderID has not been changed yet.
        If IsDBNull(dbRst.Fields("Path").Value) Then

            ' MsgBox is modal, so the load pauses here until the user closes the message. Only
            ' then does control reach the cleanup in ErrorHandler.
            MsgBox("Error in Border Path!", vbCritical, "The Alignment Database")
            ' This GoTo enters the handler without raising an error, so no error number is set.
            ' The outcome is still the same closing of the recordset and connection and the same 0
            ' result.
            GoTo ErrorHandler
        Else

            ActiveBorder.BdrPath = dbRst.Fields("Path").Value
        End If
        ' Desc and every column after it are read only once Path is non-null. A null Path
        ' therefore leaves all of these fields with their values from the previous load.
        If IsDBNull(dbRst.Fields("Desc").Value) Then
            ActiveBorder.BdrDesc = ""
        Else
            ActiveBorder.BdrDesc = dbRst.Fields("Desc").Value

        End If
        ' Title1, Title2, Drawn, Checked, AFE, HScale, VScale, DRDate, CHDate and Proj all share
        ' the empty-string fallback. A null in any of them never stops the load.
        If IsDBNull(dbRst.Fields("Title1").Value) Then
            ActiveBorder.BdrTitle1 = ""
        Else
            ActiveBorder.BdrTitle1 = dbRst.Fields("Title1").Value
        End If
        If IsDBNull(dbRst.Fields("Title2").Value) Then
            ActiveBorder.BdrTitle2 = ""
        Else
            ActiveBorder.BdrTitle2 = dbRst.Fields("Title2").Value
        End If
        If IsDBNull(dbRst.Fields("Drawn").Value) Then
            ActiveBorder.BdrDrawn = ""
        Else
            ActiveBorder.BdrDrawn = dbRst.Fields("Drawn").Value

        End If
        If IsDBNull(dbRst.Fields("Checked").Value) Then
            ActiveBorder.BdrChecked = ""
        Else
            ActiveBorder.BdrChecked = dbRst.Fields("Checked").Value
        End If
        If IsDBNull(dbRst.Fields("AFE").Value) Then
            ActiveBorder.BdrAFE = ""
        Else
            ActiveBorder.BdrAFE = dbRst.Fields("AFE").Value
        End If
        ' HScale and VScale fall back to an empty string, like the text tags, rather than to 0
        ' like the numeric bands.
        If IsDBNull(dbRst.Fields("HScale").Value) Then
            ActiveBorder.BdrHScale = ""
        Else
            ActiveBorder.BdrHScale = dbRst.Fields("HScale").Value

        End If
        If IsDBNull(dbRst.Fields("VScale").Value) Then
            ActiveBorder.BdrVScale = ""
        Else
            ActiveBorder.BdrVScale = dbRst.Fields("VScale").Value
        End If
        If IsDBNull(dbRst.Fields("DRDate").Value) Then
            ActiveBorder.BdrDRDate = ""
        Else
            ActiveBorder.BdrDRDate = dbRst.Fields("DRDate").Value
        End If
        If IsDBNull(dbRst.Fields("CHDate").Value) Then
            ActiveBorder.BdrCHDate = ""
        Else
            ActiveBorder.BdrCHDate = dbRst.Fields("CHDate").Value
        End If
        If IsDBNull(dbRst.Fields("Proj").Value) Then
            ActiveBorder.BdrProj = ""
        Else
            ActiveBorder.BdrProj = dbRst.Fields("Proj").Value
        End If
        ' From YLoc on, the numeric fallback is written as 0D, a Decimal literal. It is converted
        ' to the member's type on assignment, so the stored value is zero just as with the 0.0
        ' fallback above.
        If IsDBNull(dbRst.Fields("YLoc").Value) Then
            ActiveBorder.BdrYLoc = 0D
        Else
            ActiveBorder.BdrYLoc = dbRst.Fields("YLoc").Value
        End If
        If IsDBNull(dbRst.Fields("HeightLoc").Value) Then
            ActiveBorder.BdrHeightLoc = 0D
        Else
            ActiveBorder.BdrHeightLoc = dbRst.Fields("HeightLoc").Value
        End If
        ' The location and pipe pairs are read Y column first (YLoc then HeightLoc, YPipe then
        ' HeightPipe), the reverse of the height-then-YDist order of the bands above.
        If IsDBNull(dbRst.Fields("YPipe").Value) Then
            ActiveBorder.BdrYPipe = 0D
        Else
            ActiveBorder.BdrYPipe = dbRst.Fields("YPipe").Value
        End If
        If IsDBNull(dbRst.Fields("HeightPipe").Value) Then
            ActiveBorder.BdrHeightPipe = 0D
        Else
            ActiveBorder.BdrHeightPipe = dbRst.Fields("HeightPipe").Value
        End If
        If IsDBNull(dbRst.Fields("PIBandHeight").Value) Then
            ActiveBorder.BdrPIBandHeight = 0D
        Else
            ActiveBorder.BdrPIBandHeight = dbRst.Fields("PIBandHeight").Value
        End If
        If IsDBNull(dbRst.Fields("PIBandY").Value) Then
            ActiveBorder.BdrPIBandY = 0D
        Else
            ActiveBorder.BdrPIBandY = dbRst.Fields("PIBandY").Value
        End If
        ' ADO looks up field names without regard to case, so PiTableXDis and PITableXDis refer to
        ' the same column.
        If IsDBNull(dbRst.Fields("PiTableXDis").Value) Then
            ActiveBorder.BdrPITableXDis = 0D
        Else
            ActiveBorder.BdrPITableXDis = dbRst.Fields("PITableXDis").Value
        End If
        If IsDBNull(dbRst.Fields("PITableYDis").Value) Then
            ActiveBorder.BdrPITableYDis = 0D
        Else
            ActiveBorder.BdrPITableYDis = dbRst.Fields("PITableYDis").Value
        End If
        If IsDBNull(dbRst.Fields("PITableHt").Value) Then
            ActiveBorder.BdrPITableHT = 0D
        Else
            ActiveBorder.BdrPITableHT = dbRst.Fields("PITableHt").Value
        End If
        ' The BD, BOM and Weld tables repeat the PI table's XDis, YDis and Ht triple. The OWN
        ' table uses the same triple but is read only after BorderID has been set.
        If IsDBNull(dbRst.Fields("BDTableXDis").Value) Then
            ActiveBorder.BdrBDTableXDis = 0D
        Else
            ActiveBorder.BdrBDTableXDis = dbRst.Fields("BDTableXDis").Value
        End If
        If IsDBNull(dbRst.Fields("BDTableYDis").Value) Then
            ActiveBorder.BdrBDTableYDis = 0D
        Else
            ActiveBorder.BdrBDTableYDis = dbRst.Fields("BDTableYDis").Value
        End If
        If IsDBNull(dbRst.Fields("BDTableHt").Value) Then
            ActiveBorder.BdrBDTableHT = 0D
        Else
            ActiveBorder.BdrBDTableHT = dbRst.Fields("BDTableHt").Value
        End If
        If IsDBNull(dbRst.Fields("BOMTableXDis").Value) Then
            ActiveBorder.BdrBOMTableXDis = 0D
        Else
            ActiveBorder.BdrBOMTableXDis = dbRst.Fields("BOMTableXDis").Value
        End If
        If IsDBNull(dbRst.Fields("BOMTableYDis").Value) Then
            ActiveBorder.BdrBOMTableYDis = 0D
        Else
            ActiveBorder.BdrBOMTableYDis = dbRst.Fields("BOMTableYDis").Value
        End If
        If IsDBNull(dbRst.Fields("BOMTableHt").Value) Then
            ActiveBorder.BdrBOMTableHT = 0D
        Else
            ActiveBorder.BdrBOMTableHT = dbRst.Fields("BOMTableHt").Value
        End If
        If IsDBNull(dbRst.Fields("WeldTableXDis").Value) Then
            ActiveBorder.BdrWeldTableXDis = 0D
        Else
            ActiveBorder.BdrWeldTableXDis = dbRst.Fields("WeldTableXDis").Value
        End If
        If IsDBNull(dbRst.Fields("WeldTableYDis").Value) Then
            ActiveBorder.BdrWeldTableYDis = 0D
        Else
            ActiveBorder.BdrWeldTableYDis = dbRst.Fields("WeldTableYDis").Value
        End If
        If IsDBNull(dbRst.Fields("WeldTableHt").Value) Then
            ActiveBorder.BdrWeldTableHT = 0D
        Else
            ActiveBorder.BdrWeldTableHT = dbRst.Fields("WeldTableHt").Value
        End If
        ' Nine owner tags, OWNTAG1 through OWNTAG9, are read in order with the empty-string
        ' fallback. Each goes to the member with the same number.
        If IsDBNull(dbRst.Fields("OWNTAG1").Value) Then
            ActiveBorder.BdrOWNTAG1 = ""
        Else
            ActiveBorder.BdrOWNTAG1 = dbRst.Fields("OWNTAG1").Value
        End If
        If IsDBNull(dbRst.Fields("OWNTAG2").Value) Then
            ActiveBorder.BdrOWNTAG2 = ""
        Else
            ActiveBorder.BdrOWNTAG2 = dbRst.Fields("OWNTAG2").Value
        End If
        If IsDBNull(dbRst.Fields("OWNTAG3").Value) Then
            ActiveBorder.BdrOWNTAG3 = ""
        Else
            ActiveBorder.BdrOWNTAG3 = dbRst.Fields("OWNTAG3").Value
        End If
        If IsDBNull(dbRst.Fields("OWNTAG4").Value) Then
            ActiveBorder.BdrOWNTAG4 = ""
        Else
            ActiveBorder.BdrOWNTAG4 = dbRst.Fields("OWNTAG4").Value
        End If
        If IsDBNull(dbRst.Fields("OWNTAG5").Value) Then
            ActiveBorder.BdrOWNTAG5 = ""

        Else
            ActiveBorder.BdrOWNTAG5 = dbRst.Fields("OWNTAG5").Value
        End If
        If IsDBNull(dbRst.Fields("OWNTAG6").Value) Then
            ActiveBorder.BdrOWNTAG6 = ""
        Else
            ActiveBorder.BdrOWNTAG6 = dbRst.Fields("OWNTAG6").Value

        End If
        If IsDBNull(dbRst.Fields("OWNTAG7").Value) Then
            ActiveBorder.BdrOWNTAG7 = ""
        Else
            ActiveBorder.BdrOWNTAG7 = dbRst.Fields("OWNTAG7").Value
        End If
        If IsDBNull(dbRst.Fields("OWNTAG8").Value) Then
            ActiveBorder.BdrOWNTAG8 = ""
        Else

            ActiveBorder.BdrOWNTAG8 = dbRst.Fields("OWNTAG8").Value
        End If
        If IsDBNull(dbRst.Fields("OWNTAG9").Value) Then
            ActiveBorder.BdrOWNTAG9 = ""
        Else

            ActiveBorder.BdrOWNTAG9 = dbRst.Fields("OWNTAG9").Value
        End If
        ' The envelope pair uses the column names HeightEnv and YEnv, without the Bnd or YDist
        ' parts of the band columns above, and is read height first.
        If IsDBNull(dbRst.Fields("HeightEnv").Value) Then
            ActiveBorder.BdrEnvH = 0D
        Else

            ActiveBorder.BdrEnvH = dbRst.Fields("HeightEnv").Value
        End If
        If IsDBNull(dbRst.Fields("YEnv").Value) Then
            ActiveBorder.BdrEnvYD = 0D
        Else

            ActiveBorder.BdrEnvYD = dbRst.Fields("YEnv").Value
        End If
        ' BorderName is text with an empty-string fallback, unlike BorderWidth and BorderHeight
        ' just below, which fall back to 1.
        If IsDBNull(dbRst.Fields("BorderName").Value) Then
            ActiveBorder.BdrName = ""
        Else

            ActiveBorder.BdrName = dbRst.Fields("BorderName").Value
        End If
        ' A null width or height defaults to 1, not 0 like the other numeric columns.
        If IsDBNull(dbRst.Fields("BorderWidth").Value) Then
            ActiveBorder.BdrWidth = 1
        Else

            ActiveBorder.BdrWidth = dbRst.Fields("BorderWidth").Value
        End If
        If IsDBNull(dbRst.Fields("BorderHeight").Value) Then
            ActiveBorder.BdrHeight = 1
        Else

            ActiveBorder.BdrHeight = dbRst.Fields("BorderHeight").Value
        End If
        ' BorderID is set only after all the layout fields are read, so any earlier failure leaves
        ' it at its previous value. The Err.Raise here is caught by the On Error above, so the
        ' function returns 0 with BorderID set to 0.
        If IsDBNull(dbRst.Fields("BID").Value) Then
            BorderID = 0
            Err.Raise(10001, "readBorder", "Invalid Border!")
        Else

            ' BID is the same column the query filtered on, so on this path BorderID receives the
            ' value of bdr.
            BorderID = dbRst.Fields("BID").Value
        End If
        ' The OWN table and legend fields are read after BorderID is set. A failure from here on
        ' returns 0 while BorderID already holds the new id.
        If IsDBNull(dbRst.Fields("OWNTableXDis").Value) Then
            ActiveBorder.BdrOWNTableXDis = 0
        Else

            ActiveBorder.BdrOWNTableXDis = dbRst.Fields("OWNTableXDis").Value
        End If
        If IsDBNull(dbRst.Fields("OWNTableYDis").Value) Then
            ActiveBorder.BdrOWNTableYDis = 0
        Else

            ActiveBorder.BdrOWNTableYDis = dbRst.Fields("OWNTableYDis").Value
        End If
        If IsDBNull(dbRst.Fields("OWNTableHt").Value) Then
            ActiveBorder.BdrOWNTableHT = 0
        Else

            ActiveBorder.BdrOWNTableHT = dbRst.Fields("OWNTableHt").Value
        End If


        ' The legend is read as X, Y, height and width, each falling back to 0. These are the last
        ' fields loaded before cleanup.
        If IsDBNull(dbRst.Fields("LegendX").Value) Then
            ActiveBorder.BdrLegendX = 0
        Else

            ActiveBorder.BdrLegendX = dbRst.Fields("LegendX").Value
        End If
        If IsDBNull(dbRst.Fields("LegendY").Value) Then
            ActiveBorder.BdrLegendY = 0
        Else

            ActiveBorder.BdrLegendY = dbRst.Fields("LegendY").Value
        End If
        If IsDBNull(dbRst.Fields("LegendH").Value) Then
            ActiveBorder.BdrLegendH = 0
        Else

            ActiveBorder.BdrLegendH = dbRst.Fields("LegendH").Value
        End If
        If IsDBNull(dbRst.Fields("LegendW").Value) Then
            ActiveBorder.BdrLegendW = 0
        Else

            ActiveBorder.BdrLegendW = dbRst.Fields("LegendW").Value
        End If

        ' Success path: close the recordset and the connection before returning 1. ErrorHandler
        ' repeats the same closing steps on failure.
        dbRst.Close()
        ' On this path the connection opened at the start is still open, so it is closed here. The
        ' state check is the same one ErrorHandler uses.
        If dbConnection.State = ADODB.ObjectStateEnum.adStateOpen Then dbConnection.Close()
        ' Clearing both references ends this function's hold on the ADO objects. Nothing between
        ' here and the return uses them.
        dbRst = Nothing
        dbConnection = Nothing

        ' 1 is the only success result. Every other exit goes through ErrorHandler and returns 0.
        Return 1

' Reached by any runtime error, by the GoTo on a null Path and by the Err.Raise on a null BID. It
' always returns 0.
ErrorHandler:
        ' The recordset is closed only if it is still open. A failure before or during its Open
        ' leaves it closed, and closing a closed ADO recordset raises an error of its own.
        If dbRst.State = ADODB.ObjectStateEnum.adStateOpen Then dbRst.Close()
        ' The connection gets the same check, since a failure while opening the connection itself
        ' leaves it closed.
        If dbConnection.State = ADODB.ObjectStateEnum.adStateOpen Then dbConnection.Close()
        ' The caller sees 0 for a missing row, for a null Path, for a null BID and for any other
        ' runtime error. The return value alone does not tell these cases apart.
        Return 0
    End Function

End Class
