''' <summary>
''' Holds the layout and title-block values of one drawing border as public fields, filled from a
''' single row of the [border] table. readBorder opens its own ADO connection from the given
''' connection string and selects the row whose BID matches. It copies each column into its field,
''' closes the recordset and connection, and returns 1. Most nullable columns fall back to an empty
''' string or zero, but Layer defaults to "BORDER" and BorderWidth and BorderHeight default to 1.
''' Any runtime error, including a missing row or a null BID, goes to one handler that closes
''' whatever is open and returns 0, and fields assigned before the error keep their new values.
''' </summary>
Public Class BSD_Borders_cls
    ''' <summary>
    ''' Insertion point, read from InsertX and InsertY. These two and the drawing-area and key-plan
    ''' fields are assigned without a null check, so a null in any of those columns fails the
    ''' conversion to Double and the load returns 0.
    ''' </summary>
    Public BdrX As Double
    Public BdrY As Double

    ''' <summary>
    ''' Height and Y-distance pairs for the bands, each taken from a HeightXxxBnd and YDistXxxBnd
    ''' column and read as 0 when that column is null.
    ''' </summary>
    Public BdrStaH As Double
    Public BdrStaYD As Double
    Public BdrPropH As Double
    Public BdrPropYD As Double
    Public BdrProfH As Double
    Public BdrProfYD As Double

    ''' <summary>
    ''' The same height and Y-distance pattern for the Prof sub-bands, from HeightProf...Bnd and
    ''' YDistProf...Bnd columns.
    ''' </summary>
    Public BdrProfStaH As Double
    Public BdrProfStaYD As Double
    Public BdrProfTOPH As Double
    Public BdrProfTOPYD As Double
    Public BdrProfNGH As Double
    Public BdrProfNGYD As Double
    Public BdrProfDCH As Double
    Public BdrProfDCYD As Double

    ''' <summary>
    ''' Weld, Def and Mat band pairs. The Mat height comes from HeightMatBand, while its Y distance
    ''' comes from YDistMatBnd.
    ''' </summary>
    Public BdrWeldH As Double
    Public BdrWeldYD As Double
    Public BdrDefH As Double
    Public BdrDefYD As Double
    Public BdrMatH As Double
    Public BdrMatYD As Double

    ''' <summary>
    ''' Drawing area as an offset from the border (XDistDrawArea, YDistDrawArea) plus a length and
    ''' height.
    ''' </summary>
    Public BdrDrwXD As Double
    Public BdrDrwYD As Double
    Public BdrDrwL As Double
    Public BdrDrwH As Double

    ''' <summary>
    ''' Key plan offset and size, with the same four-value shape as the drawing area.
    ''' </summary>
    Public BdrKPlanXD As Double
    Public BdrKPlanYD As Double
    Public BdrKPlanL As Double
    Public BdrKPlanH As Double

    ''' <summary>
    ''' Layer name for the border. readBorder puts "BORDER" here when the column is null or an empty
    ''' string, so after a successful load this is never empty.
    ''' </summary>
    Public bdrlayer As String
    ''' <summary>
    ''' Every string field from here on becomes "" when its column is null, so after a successful
    ''' load none of them holds Nothing.
    ''' </summary>
    Public BdrFromTag As String
    Public BdrToTag As String
    Public BdrPath As String
    Public BdrDesc As String
    Public BdrName As String

    Public BdrNameTag As String
    Public BdrMPStart As String
    Public BdrMPEnd As String
    Public BdrRev As String
    Public BdrFileTag As String
    Public BdrUpdate As String
    ''' <summary>
    ''' Taken from the NAXDis and NAYDis columns, with 0 used for a null.
    ''' </summary>
    Public BdrNAXDis As Double
    Public BdrNAYDis As Double

    ''' <summary>
    ''' Title lines from the Title1 and Title2 columns.
    ''' </summary>
    Public BdrTitle1 As String
    Public BdrTitle2 As String

    ''' <summary>
    ''' These are stored as strings, so any date values in DRDate and CHDate are converted to text
    ''' by the assignment rather than kept as dates.
    ''' </summary>
    Public BdrDrawn As String
    Public BdrChecked As String
    Public BdrAFE As String
    Public BdrHScale As String
    Public BdrVScale As String
    Public BdrDRDate As String
    Public BdrCHDate As String
    Public BdrProj As String

    ''' <summary>
    ''' Y position and height pairs for the Loc, Pipe and PIBand rows, each 0 when null.
    ''' </summary>
    Public BdrYLoc As Double
    Public BdrHeightLoc As Double
    Public BdrYPipe As Double
    Public BdrHeightPipe As Double
    Public BdrPIBandY As Double
    Public BdrPIBandHeight As Double
    ' Table and Band stuff
    Public BdrBDTableXDis As Double
    ''' <summary>
    ''' Each table gets an X distance, a Y distance and an HT value from its XDis, YDis and Ht
    ''' columns, and 0 replaces any null.
    ''' </summary>
    Public BdrBDTableYDis As Double
    Public BdrBDTableHT As Double
    Public BdrBOMTableXDis As Double
    Public BdrBOMTableYDis As Double
    Public BdrBOMTableHT As Double
    Public BdrWeldTableXDis As Double
    Public BdrWeldTableYDis As Double
    Public BdrWeldTableHT As Double

    ' Blocks
    Public BdrOWNTAG1 As String
    ''' <summary>
    ''' OWNTAG1 through OWNTAG9 are filled from columns with the same names, each "" when null.
    ''' </summary>
    Public BdrOWNTAG2 As String
    Public BdrOWNTAG3 As String
    Public BdrOWNTAG4 As String
    Public BdrOWNTAG5 As String
    Public BdrOWNTAG6 As String
    Public BdrOWNTAG7 As String
    Public BdrOWNTAG8 As String
    Public BdrOWNTAG9 As String

    ''' <summary>
    ''' Env band height comes from HeightEnv and its Y distance from YEnv.
    ''' </summary>
    Public BdrEnvH As Double
    Public BdrEnvYD As Double
    ''' <summary>
    ''' These default to 1 instead of 0 when the column is null, unlike the other numeric fields. A
    ''' stored 0 is still copied as it is.
    ''' </summary>
    Public BdrWidth As Double
    Public BdrHeight As Double

    ''' <summary>
    ''' OWN table placement, read only after the BID check has passed.
    ''' </summary>
    Public BdrOWNTableXDis As Double
    Public BdrOWNTableYDis As Double
    Public BdrOWNTableHT As Double

    ''' <summary>
    ''' Legend position and size from LegendX, LegendY, LegendH and LegendW.
    ''' </summary>
    Public BdrLegendX As Double
    Public BdrLegendY As Double
    Public BdrLegendH As Double
    Public BdrLegendW As Double

    Public BdrPITableXDis As Double
    Public BdrPITableYDis As Double
    Public BdrPITableHT As Double

    Public BdrPlatAcre As Double
    Public BdrPlatPEAcre As Double
    Public BdrPlatTWSAcre As Double
    Public BdrPlatATWSAcre As Double


    ''' <summary>
    ''' Loads the row whose BID matches into the fields and returns 1 on success or 0 on any error.
    ''' dwgdb is used as the ADO connection string, and BID is only read. Fields are assigned in
    ''' statement order, so after a failure the earlier fields hold values from this row and the
    ''' later ones keep their previous values.
    ''' </summary>
    Function readBorder(ByRef BID As Long, ByVal dwgdb As String) As Integer

        ' Every failure below jumps to ERROR_Renamed: an open failure, an absent column name, a
        ' null in an unchecked column, no matching row, or the raise for a null BID.
        On Error GoTo ERROR_Renamed

        Dim sqlBorder As String
        Dim conBorder As New ADODB.Connection
        Dim rsBorder As New ADODB.Recordset

        ' BID is a Long, so the filter is always a plain number. For example, BID 42 gives "select
        ' * from [border] WHERE [BID] = 42".
        sqlBorder = "select * from [border] WHERE [BID] = " & BID

        ' A new Connection starts in state 0 (closed), so this opens it with dwgdb.
        If conBorder.State = 0 Then conBorder.Open(dwgdb)
        ' If no row matches, the recordset opens at EOF and the first Fields access below raises
        ' an error, which makes the function return 0.
        rsBorder.Open(sqlBorder, conBorder, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockOptimistic)

        ' No IsDBNull test guards these twelve assignments. A null fails the conversion and ends
        ' the load through the handler.
        BdrX = rsBorder.Fields("InsertX").Value
        BdrY = rsBorder.Fields("InsertY").Value
        BdrStaH = rsBorder.Fields("HeightStaBnd").Value
        BdrStaYD = rsBorder.Fields("YDistStaBnd").Value
        BdrDrwXD = rsBorder.Fields("XDistDrawArea").Value
        BdrDrwYD = rsBorder.Fields("YDistDrawArea").Value
        BdrDrwL = rsBorder.Fields("LenDrawArea").Value
        BdrDrwH = rsBorder.Fields("HgtDrawArea").Value
        BdrKPlanXD = rsBorder.Fields("XDistKeyPlan").Value
        BdrKPlanYD = rsBorder.Fields("YDistKeyPlan").Value
        BdrKPlanL = rsBorder.Fields("LenKeyPlan").Value
        BdrKPlanH = rsBorder.Fields("HgtKeyPlan").Value

        ' OrElse short-circuits, so the comparison with "" runs only when the value is not DBNull.
        If IsDBNull(rsBorder.Fields("Layer").Value) OrElse rsBorder.Fields("Layer").Value = "" Then
            bdrlayer = "BORDER"
        Else
            bdrlayer = rsBorder.Fields("Layer").Value
        End If

        ' Each string column follows the same rule: null becomes "", and otherwise the value is
        ' copied.
        If IsDBNull(rsBorder.Fields("FromSta").Value) Then
            BdrFromTag = ""
        Else
            BdrFromTag = rsBorder.Fields("FromSta").Value
        End If

        If IsDBNull(rsBorder.Fields("ToSta").Value) Then
            BdrToTag = ""
        Else
            BdrToTag = rsBorder.Fields("ToSta").Value
        End If

        If IsDBNull(rsBorder.Fields("NameTag").Value) Then
            BdrNameTag = ""
        Else
            BdrNameTag = rsBorder.Fields("NameTag").Value
        End If

        If IsDBNull(rsBorder.Fields("MPStart").Value) Then
            BdrMPStart = ""
        Else
            BdrMPStart = rsBorder.Fields("MPStart").Value
        End If

        If IsDBNull(rsBorder.Fields("MPend").Value) Then
            BdrMPEnd = ""
        Else
            BdrMPEnd = rsBorder.Fields("MPend").Value
        End If

        If IsDBNull(rsBorder.Fields("Rev").Value) Then
            BdrRev = ""
        Else
            BdrRev = rsBorder.Fields("Rev").Value
        End If

        If IsDBNull(rsBorder.Fields("FileTag").Value) Then
            BdrFileTag = ""
        Else
            BdrFileTag = rsBorder.Fields("FileTag").Value
        End If

        If IsDBNull(rsBorder.Fields("UpdateTag").Value) Then
            BdrUpdate = ""
        Else
            BdrUpdate = rsBorder.Fields("UpdateTag").Value
        End If

        ' Each numeric column from here on follows the rule that null becomes 0, and otherwise the
        ' value is copied.
        If IsDBNull(rsBorder.Fields("NAXDis").Value) Then
            BdrNAXDis = 0
        Else
            BdrNAXDis = rsBorder.Fields("NAXDis").Value
        End If

        If IsDBNull(rsBorder.Fields("NAYDis").Value) Then
            BdrNAYDis = 0
        Else
            BdrNAYDis = rsBorder.Fields("NAYDis").Value
        End If

        If IsDBNull(rsBorder.Fields("HeightPropBnd").Value) Then
            BdrPropH = 0
        Else
            BdrPropH = rsBorder.Fields("HeightPropBnd").Value
        End If

        If IsDBNull(rsBorder.Fields("YDistPropBnd").Value) Then
            BdrPropYD = 0
        Else
            BdrPropYD = rsBorder.Fields("YDistPropBnd").Value
        End If

        If IsDBNull(rsBorder.Fields("HeightProfBnd").Value) Then
            BdrProfH = 0
        Else
            BdrProfH = rsBorder.Fields("HeightProfBnd").Value
        End If

        If IsDBNull(rsBorder.Fields("YDistProfBnd").Value) Then
            BdrProfYD = 0
        Else
            BdrProfYD = rsBorder.Fields("YDistProfBnd").Value
        End If
        ' Prof sub-band heights and Y distances. The order of these blocks doesn't matter for the
        ' result, because no assignment reads another field.
        If IsDBNull(rsBorder.Fields("HeightProfStaBnd").Value) Then
            BdrProfStaH = 0
        Else
            BdrProfStaH = rsBorder.Fields("HeightProfStaBnd").Value
        End If

        If IsDBNull(rsBorder.Fields("YDistProfStaBnd").Value) Then
            BdrProfStaYD = 0
        Else
            BdrProfStaYD = rsBorder.Fields("YDistProfStaBnd").Value
        End If

        If IsDBNull(rsBorder.Fields("HeightProfTOPBnd").Value) Then
            BdrProfTOPH = 0
        Else
            BdrProfTOPH = rsBorder.Fields("HeightProfTOPBnd").Value
        End If

        If IsDBNull(rsBorder.Fields("YDistProfTOPBnd").Value) Then
            BdrProfTOPYD = 0
        Else
            BdrProfTOPYD = rsBorder.Fields("YDistProfTOPBnd").Value
        End If

        If IsDBNull(rsBorder.Fields("HeightProfNGBnd").Value) Then
            BdrProfNGH = 0
        Else
            BdrProfNGH = rsBorder.Fields("HeightProfNGBnd").Value
        End If

        If IsDBNull(rsBorder.Fields("YDistProfNGBnd").Value) Then
            BdrProfNGYD = 0
        Else
            BdrProfNGYD = rsBorder.Fields("YDistProfNGBnd").Value
        End If

        If IsDBNull(rsBorder.Fields("HeightProfDCBnd").Value) Then
            BdrProfDCH = 0
        Else
            BdrProfDCH = rsBorder.Fields("HeightProfDCBnd").Value
        End If

        ' The Weld Y distance is read before its height. Either order gives the same values.
        If IsDBNull(rsBorder.Fields("YDistWeldBnd").Value) Then
            BdrWeldYD = 0
        Else
            BdrWeldYD = rsBorder.Fields("YDistWeldBnd").Value
        End If

        If IsDBNull(rsBorder.Fields("HeightWeldBnd").Value) Then
            BdrWeldH = 0
        Else
            BdrWeldH = rsBorder.Fields("HeightWeldBnd").Value
        End If

        If IsDBNull(rsBorder.Fields("YDistDefBnd").Value) Then
            BdrDefYD = 0
        Else
            BdrDefYD = rsBorder.Fields("YDistDefBnd").Value
        End If

        If IsDBNull(rsBorder.Fields("HeightDefBnd").Value) Then
            BdrDefH = 0
        Else
            BdrDefH = rsBorder.Fields("HeightDefBnd").Value
        End If

        ' YDistProfDCBnd is read here, after the Weld and Def columns, but it still belongs with
        ' BdrProfDCH.
        If IsDBNull(rsBorder.Fields("YDistProfDCBnd").Value) Then
            BdrProfDCYD = 0
        Else
            BdrProfDCYD = rsBorder.Fields("YDistProfDCBnd").Value
        End If

        ' Station Band Properites
        If IsDBNull(rsBorder.Fields("HeightMatBand").Value) Then
            BdrMatH = 0
        Else
            BdrMatH = rsBorder.Fields("HeightMatBand").Value
        End If

        ' Mat Y distance from YDistMatBnd. The height above it comes from HeightMatBand, which has
        ' a different suffix.
        If IsDBNull(rsBorder.Fields("YDistMatBnd").Value) Then
            BdrMatYD = 0
        Else
            BdrMatYD = rsBorder.Fields("YDistMatBnd").Value
        End If

        ' Layout
        If IsDBNull(rsBorder.Fields("Path").Value) Then
            ' A missing path shows a message and clears BdrPath. Loading continues, so the call
            ' can still return 1.
            BdrPath = ""
            MsgBox("Error in Border Path!", MsgBoxStyle.Critical, "The Alignment Database")
        Else
            BdrPath = rsBorder.Fields("Path").Value
        End If

        ' Title-block strings, each "" when null.
        If IsDBNull(rsBorder.Fields("Desc").Value) Then
            BdrDesc = ""
        Else
            BdrDesc = rsBorder.Fields("Desc").Value
        End If

        If IsDBNull(rsBorder.Fields("Title1").Value) Then
            BdrTitle1 = ""
        Else
            BdrTitle1 = rsBorder.Fields("Title1").Value
        End If

        If IsDBNull(rsBorder.Fields("Title2").Value) Then
            BdrTitle2 = ""
        Else
            BdrTitle2 = rsBorder.Fields("Title2").Value
        End If

        If IsDBNull(rsBorder.Fields("Drawn").Value) Then
            BdrDrawn = ""
        Else
            BdrDrawn = rsBorder.Fields("Drawn").Value
        End If

        If IsDBNull(rsBorder.Fields("Checked").Value) Then
            BdrChecked = ""
        Else
            BdrChecked = rsBorder.Fields("Checked").Value
        End If

        If IsDBNull(rsBorder.Fields("AFE").Value) Then
            BdrAFE = ""
        Else
            BdrAFE = rsBorder.Fields("AFE").Value
        End If

        If IsDBNull(rsBorder.Fields("HScale").Value) Then
            BdrHScale = ""
        Else
            BdrHScale = rsBorder.Fields("HScale").Value
        End If

        If IsDBNull(rsBorder.Fields("VScale").Value) Then
            BdrVScale = ""
        Else
            BdrVScale = rsBorder.Fields("VScale").Value
        End If

        ' Date columns are copied into string fields, and "" replaces a null.
        If IsDBNull(rsBorder.Fields("DRDate").Value) Then
            BdrDRDate = ""
        Else
            BdrDRDate = rsBorder.Fields("DRDate").Value
        End If

        If IsDBNull(rsBorder.Fields("CHDate").Value) Then
            BdrCHDate = ""
        Else
            BdrCHDate = rsBorder.Fields("CHDate").Value
        End If

        If IsDBNull(rsBorder.Fields("Proj").Value) Then
            BdrProj = ""
        Else
            BdrProj = rsBorder.Fields("Proj").Value
        End If

        ' Pipe Info Station Band Properites

        If IsDBNull(rsBorder.Fields("YLoc").Value) Then
            ' Loc, Pipe and PIBand values, each 0 when null.
            BdrYLoc = 0
        Else
            BdrYLoc = rsBorder.Fields("YLoc").Value
        End If

        If IsDBNull(rsBorder.Fields("HeightLoc").Value) Then
            BdrHeightLoc = 0
        Else
            BdrHeightLoc = rsBorder.Fields("HeightLoc").Value
        End If

        If IsDBNull(rsBorder.Fields("YPipe").Value) Then
            BdrYPipe = 0
        Else
            BdrYPipe = rsBorder.Fields("YPipe").Value
        End If

        If IsDBNull(rsBorder.Fields("HeightPipe").Value) Then
            BdrHeightPipe = 0
        Else
            BdrHeightPipe = rsBorder.Fields("HeightPipe").Value
        End If

        If IsDBNull(rsBorder.Fields("PIBandHeight").Value) Then
            BdrPIBandHeight = 0
        Else
            BdrPIBandHeight = rsBorder.Fields("PIBandHeight").Value
        End If

        If IsDBNull(rsBorder.Fields("PIBandY").Value) Then
            BdrPIBandY = 0
        Else
            BdrPIBandY = rsBorder.Fields("PIBandY").Value
        End If

        'PI TABLE

        If IsDBNull(rsBorder.Fields("PiTableXDis").Value) Then
            BdrPITableXDis = 0
        Else
            BdrPITableXDis = rsBorder.Fields("PITableXDis").Value
        End If
        ' PI table Y distance and height, each 0 when null.
        If IsDBNull(rsBorder.Fields("PITableYDis").Value) Then
            BdrPITableYDis = 0
        Else
            BdrPITableYDis = rsBorder.Fields("PITableYDis").Value
        End If
        If IsDBNull(rsBorder.Fields("PITableHt").Value) Then
            BdrPITableHT = 0
        Else
            BdrPITableHT = rsBorder.Fields("PITableHt").Value
        End If

        ' BD Table
        If IsDBNull(rsBorder.Fields("BDTableXDis").Value) Then
            ' BD table placement, each 0 when null.
            BdrBDTableXDis = 0
        Else
            BdrBDTableXDis = rsBorder.Fields("BDTableXDis").Value
        End If

        If IsDBNull(rsBorder.Fields("BDTableYDis").Value) Then
            BdrBDTableYDis = 0
        Else
            BdrBDTableYDis = rsBorder.Fields("BDTableYDis").Value
        End If
        If IsDBNull(rsBorder.Fields("BDTableHt").Value) Then
            BdrBDTableHT = 0
        Else
            BdrBDTableHT = rsBorder.Fields("BDTableHt").Value
        End If

        ' BOM Table

        If IsDBNull(rsBorder.Fields("BOMTableXDis").Value) Then
            ' BOM table placement, each 0 when null.
            BdrBOMTableXDis = 0
        Else
            BdrBOMTableXDis = rsBorder.Fields("BOMTableXDis").Value
        End If

        If IsDBNull(rsBorder.Fields("BOMTableYDis").Value) Then
            BdrBOMTableYDis = 0
        Else
            BdrBOMTableYDis = rsBorder.Fields("BOMTableYDis").Value
        End If
        If IsDBNull(rsBorder.Fields("BOMTableHt").Value) Then
            BdrBOMTableHT = 0
        Else
            BdrBOMTableHT = rsBorder.Fields("BOMTableHt").Value
        End If

        ' CutSheet Table

        If IsDBNull(rsBorder.Fields("WeldTableXDis").Value) Then
            ' Weld table placement, under the CutSheet heading, each 0 when null.
            BdrWeldTableXDis = 0
        Else
            BdrWeldTableXDis = rsBorder.Fields("WeldTableXDis").Value
        End If

        If IsDBNull(rsBorder.Fields("WeldTableYDis").Value) Then
            BdrWeldTableYDis = 0
        Else
            BdrWeldTableYDis = rsBorder.Fields("WeldTableYDis").Value
        End If
        If IsDBNull(rsBorder.Fields("WeldTableHt").Value) Then
            BdrWeldTableHT = 0
        Else
            BdrWeldTableHT = rsBorder.Fields("WeldTableHt").Value
        End If

        ' OWNTAG1 through OWNTAG9 are copied one by one, and "" replaces a null.
        If IsDBNull(rsBorder.Fields("OWNTAG1").Value) Then
            BdrOWNTAG1 = ""
        Else
            BdrOWNTAG1 = rsBorder.Fields("OWNTAG1").Value
        End If

        If IsDBNull(rsBorder.Fields("OWNTAG2").Value) Then
            BdrOWNTAG2 = ""
        Else
            BdrOWNTAG2 = rsBorder.Fields("OWNTAG2").Value
        End If

        If IsDBNull(rsBorder.Fields("OWNTAG3").Value) Then
            BdrOWNTAG3 = ""
        Else
            BdrOWNTAG3 = rsBorder.Fields("OWNTAG3").Value
        End If

        If IsDBNull(rsBorder.Fields("OWNTAG4").Value) Then
            BdrOWNTAG4 = ""
        Else
            BdrOWNTAG4 = rsBorder.Fields("OWNTAG4").Value
        End If

        If IsDBNull(rsBorder.Fields("OWNTAG5").Value) Then
            BdrOWNTAG5 = ""
        Else
            BdrOWNTAG5 = rsBorder.Fields("OWNTAG5").Value
        End If

        If IsDBNull(rsBorder.Fields("OWNTAG6").Value) Then
            BdrOWNTAG6 = ""
        Else
            BdrOWNTAG6 = rsBorder.Fields("OWNTAG6").Value
        End If

        If IsDBNull(rsBorder.Fields("OWNTAG7").Value) Then
            BdrOWNTAG7 = ""
        Else
            BdrOWNTAG7 = rsBorder.Fields("OWNTAG7").Value
        End If

        If IsDBNull(rsBorder.Fields("OWNTAG8").Value) Then
            BdrOWNTAG8 = ""
        Else
            BdrOWNTAG8 = rsBorder.Fields("OWNTAG8").Value
        End If

        If IsDBNull(rsBorder.Fields("OWNTAG9").Value) Then
            BdrOWNTAG9 = ""
        Else
            BdrOWNTAG9 = rsBorder.Fields("OWNTAG9").Value
        End If

        ' ENV Band Properites
        If IsDBNull(rsBorder.Fields("HeightEnv").Value) Then
            ' Env band height, 0 when null.
            BdrEnvH = 0
        Else
            BdrEnvH = rsBorder.Fields("HeightEnv").Value
        End If

        If IsDBNull(rsBorder.Fields("YEnv").Value) Then
            BdrEnvYD = 0
        Else
            BdrEnvYD = rsBorder.Fields("YEnv").Value
        End If

        ' BorderName goes into BdrName, with "" when null.
        If IsDBNull(rsBorder.Fields("BorderName").Value) Then
            BdrName = ""
        Else
            BdrName = rsBorder.Fields("BorderName").Value
        End If

        If IsDBNull(rsBorder.Fields("BorderWidth").Value) Then
            ' A null width gives 1, not 0.
            BdrWidth = 1
        Else
            BdrWidth = rsBorder.Fields("BorderWidth").Value
        End If

        If IsDBNull(rsBorder.Fields("BorderHeight").Value) Then
            ' A null height gives 1, not 0.
            BdrHeight = 1
        Else
            BdrHeight = rsBorder.Fields("BorderHeight").Value
        End If

        If IsDBNull(rsBorder.Fields("BID").Value) Then
            ' A null BID sets BorderID to 0 and raises error 10001. The handler then returns 0,
            ' and the OWN table and legend columns below are never read.
            BorderID = 0
            Err.Raise(10001, "readBorder", "Invalid Border!")
        Else
            ' On success, BorderID receives the row's BID value.
            BorderID = rsBorder.Fields("BID").Value
        End If

        ' Legend and Own Table
        If IsDBNull(rsBorder.Fields("OWNTableXDis").Value) Then
            ' OWN table and legend values, each 0 when null.
            BdrOWNTableXDis = 0
        Else
            BdrOWNTableXDis = rsBorder.Fields("OWNTableXDis").Value
        End If
        If IsDBNull(rsBorder.Fields("OWNTableYDis").Value) Then
            BdrOWNTableYDis = 0
        Else
            BdrOWNTableYDis = rsBorder.Fields("OWNTableYDis").Value
        End If
        If IsDBNull(rsBorder.Fields("OWNTableHt").Value) Then
            BdrOWNTableHT = 0
        Else
            BdrOWNTableHT = rsBorder.Fields("OWNTableHt").Value
        End If
        If IsDBNull(rsBorder.Fields("LegendX").Value) Then
            BdrLegendX = 0
        Else
            BdrLegendX = rsBorder.Fields("LegendX").Value
        End If
        If IsDBNull(rsBorder.Fields("LegendY").Value) Then
            BdrLegendY = 0
        Else
            BdrLegendY = rsBorder.Fields("LegendY").Value
        End If
        If IsDBNull(rsBorder.Fields("LegendH").Value) Then
            BdrLegendH = 0
        Else
            BdrLegendH = rsBorder.Fields("LegendH").Value
        End If
        If IsDBNull(rsBorder.Fields("LegendW").Value) Then
            BdrLegendW = 0
        Else
            BdrLegendW = rsBorder.Fields("LegendW").Value
        End If

        ' The recordset is closed before its connection.
        rsBorder.Close()


        ' State 1 means the connection is open.
        If conBorder.State = 1 Then conBorder.Close()
        ' Dropping both references ends this call's use of the ADO objects.
        rsBorder = Nothing
        conBorder = Nothing
        ' This point is reached only when every assignment above has completed without error.
        readBorder = 1

        ' Without this exit, the success path would fall into the handler and overwrite the result
        ' with 0.
        Exit Function

ERROR_Renamed:
        ' The handler can run before the recordset was opened, for example when the connection
        ' fails, so it checks the recordset's state before closing it.
        If rsBorder.State = ADODB.ObjectStateEnum.adStateOpen Then rsBorder.Close()

        ' The connection is closed only if it was opened.
        If conBorder.State = 1 Then conBorder.Close()

        ' 0 tells the caller the load failed. Some fields may hold values from this row while
        ' others keep their previous values.
        readBorder = 0

    End Function

End Class
