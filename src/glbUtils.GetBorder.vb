' Reads one row of the border table, chosen by its Bid, from the database that DwgDB connects to,
' and copies each column into a new BSD_Borders_cls. A null text column becomes "", a null numeric
' offset or height becomes 0, and null BorderWidth and BorderHeight become 1. As a side effect it
' sets the class member BorderID from the row's BID. Any runtime error jumps to ErrOut, which
' closes the recordset and connection and returns the object as filled so far, so the caller gets
' no exception. A null Path also shows a message box before ending that way.
Option Strict Off
Option Explicit On

Imports BSE.Windows.Forms
Imports System.IO
Imports DevExpress.XtraEditors
Imports DevExpress.XtraEditors.Controls
Imports DevExpress.XtraEditors.Repository
Imports DevExpress.Utils.Drawing
Imports DevExpress.Utils.Extensions

Imports System.Data.OleDb

Partial Public Class glbUtils

    ''' <summary>
    ''' bdr is only read here, and only to build the WHERE clause, so passing it ByRef never changes
    ''' the caller's variable.
    ''' </summary>
    Public Function GetBorder(ByRef bdr As Long) As BSD_Borders_cls
        ' The result object is created before the error handler is set and before anything can
        ' fail, so every exit path returns an instance and never Nothing. After an early failure
        ' its members keep the class defaults.
        GetBorder = New BSD_Borders_cls
        ' From here on, any error, including ones from Err.Raise below, transfers to ErrOut
        ' instead of reaching the caller.
        On Error GoTo ErrOut
        Dim strSQL As String
        ' The connection and recordset are new on each call and are not shared with other methods,
        ' so opening and closing them here affects nothing else.
        Dim con1 As New ADODB.Connection
        Dim rs As New ADODB.Recordset

        ' bdr is appended as a bare number with no quotes, so the column is compared numerically;
        ' for example, bdr = 7 gives "select * from [border] WHERE [Bid] =7".
        strSQL = "select * from [border] WHERE [Bid] =" & bdr
        ' A freshly created ADODB.Connection starts in state 0 (adStateClosed), so the connection
        ' is always opened here.
        If con1.State = 0 Then
            con1.Open(DwgDB)
        End If
        ' The ADO constants 1 and 3 are adOpenKeyset and adLockOptimistic. The recordset is only
        ' read, never updated.
        rs.Open(strSQL, con1, 1, 3)

        ' There is no EOF check. If no row has this Bid, the first field read raises an ADO error
        ' and control goes to ErrOut, which returns an object with only default values.
        With GetBorder
            ' These thirteen columns, through Layer, are copied without a DBNull check. A null
            ' that the target property cannot take raises a conversion error that ends in ErrOut,
            ' and the remaining fields stay unset.
            .BdrX = rs.Fields("InsertX").Value
            .BdrY = rs.Fields("InsertY").Value
            .BdrStaH = rs.Fields("HeightStaBnd").Value
            .BdrStaYD = rs.Fields("YDistStaBnd").Value
            .BdrDrwXD = rs.Fields("XDistDrawArea").Value
            .BdrDrwYD = rs.Fields("YDistDrawArea").Value
            .BdrDrwL = rs.Fields("LenDrawArea").Value
            .BdrDrwH = rs.Fields("HgtDrawArea").Value
            .BdrKPlanXD = rs.Fields("XDistKeyPlan").Value
            .BdrKPlanYD = rs.Fields("YDistKeyPlan").Value
            .BdrKPlanL = rs.Fields("LenKeyPlan").Value
            .BdrKPlanH = rs.Fields("HgtKeyPlan").Value
            .bdrlayer = rs.Fields("Layer").Value
            ' From here the columns follow one pattern: test for DBNull first and substitute a
            ' default. Text columns default to "", and distance and height columns default to 0.
            If IsDBNull(rs.Fields("FromSta").Value) Then
                .BdrFromTag = ""
            Else
                .BdrFromTag = rs.Fields("FromSta").Value
            End If
            If IsDBNull(rs.Fields("ToSta").Value) Then
                .BdrToTag = ""
            Else
                .BdrToTag = rs.Fields("ToSta").Value
            End If
            If IsDBNull(rs.Fields("NameTag").Value) Then
                .BdrNameTag = ""
            Else
                ' NameTag alone uses an explicit CType to String. The other columns rely on the
                ' late-bound conversion that Option Strict Off allows when assigning an Object.
                .BdrNameTag = CType(rs.Fields("NameTag").Value, String)
            End If
            If IsDBNull(rs.Fields("MPStart").Value) Then
                .BdrMPStart = ""
            Else
                .BdrMPStart = rs.Fields("MPStart").Value
            End If
            'BdrMPEnd
            If IsDBNull(rs.Fields("MPend").Value) Then
                .BdrMPEnd = ""
            Else
                .BdrMPEnd = rs.Fields("MPend").Value
            End If
            'BdrRev
            If IsDBNull(rs.Fields("Rev").Value) Then
                .BdrRev = ""
            Else
                .BdrRev = rs.Fields("Rev").Value
            End If
            'BdrFileTag
            If IsDBNull(rs.Fields("FileTag").Value) Then
                .BdrFileTag = ""
            Else
                .BdrFileTag = rs.Fields("FileTag").Value
            End If
            'BdrUpdate
            If IsDBNull(rs.Fields("UpdateTag").Value) Then
                .BdrUpdate = ""
            Else
                .BdrUpdate = rs.Fields("UpdateTag").Value
            End If
            ' The NA offsets and all band heights and Y distances below default to 0 when null.
            If IsDBNull(rs.Fields("NAXDis").Value) Then
                .BdrNAXDis = 0
            Else
                .BdrNAXDis = rs.Fields("NAXDis").Value
            End If
            If IsDBNull(rs.Fields("NAYDis").Value) Then
                .BdrNAYDis = 0
            Else
                .BdrNAYDis = rs.Fields("NAYDis").Value
            End If
            If IsDBNull(rs.Fields("HeightPropBnd").Value) Then
                .BdrPropH = 0
            Else
                .BdrPropH = rs.Fields("HeightPropBnd").Value
            End If
            If IsDBNull(rs.Fields("YDistPropBnd").Value) Then
                .BdrPropYD = 0
            Else
                .BdrPropYD = rs.Fields("YDistPropBnd").Value
            End If
            If IsDBNull(rs.Fields("HeightProfBnd").Value) Then
                .BdrProfH = 0
            Else
                .BdrProfH = rs.Fields("HeightProfBnd").Value
            End If
            If IsDBNull(rs.Fields("YDistProfBnd").Value) Then
                .BdrProfYD = 0
            Else
                .BdrProfYD = rs.Fields("YDistProfBnd").Value
            End If
            If IsDBNull(rs.Fields("HeightProfStaBnd").Value) Then
                .BdrProfStaH = 0
            Else
                .BdrProfStaH = rs.Fields("HeightProfStaBnd").Value
            End If
            If IsDBNull(rs.Fields("YDistProfStaBnd").Value) Then
                .BdrProfStaYD = 0
            Else
                .BdrProfStaYD = rs.Fields("YDistProfStaBnd").Value
            End If
            If IsDBNull(rs.Fields("HeightProfTOPBnd").Value) Then
                .BdrProfTOPH = 0
            Else
                .BdrProfTOPH = rs.Fields("HeightProfTOPBnd").Value
            End If
            If IsDBNull(rs.Fields("YDistProfTOPBnd").Value) Then
                .BdrProfTOPYD = 0
            Else
                .BdrProfTOPYD = rs.Fields("YDistProfTOPBnd").Value
            End If
            If IsDBNull(rs.Fields("HeightProfNGBnd").Value) Then
                .BdrProfNGH = 0
            Else
                .BdrProfNGH = rs.Fields("HeightProfNGBnd").Value
            End If
            If IsDBNull(rs.Fields("YDistProfNGBnd").Value) Then
                .BdrProfNGYD = 0
            Else
                .BdrProfNGYD = rs.Fields("YDistProfNGBnd").Value
            End If
            If IsDBNull(rs.Fields("HeightProfDCBnd").Value) Then
                .BdrProfDCH = 0
            Else
                .BdrProfDCH = rs.Fields("HeightProfDCBnd").Value
            End If
            If IsDBNull(rs.Fields("YDistProfDCBnd").Value) Then
                .BdrProfDCYD = 0
            Else
                .BdrProfDCYD = rs.Fields("YDistProfDCBnd").Value
            End If
            If IsDBNull(rs.Fields("HeightWeldBnd").Value) Then
                .BdrWeldH = 0
            Else
                .BdrWeldH = rs.Fields("HeightWeldBnd").Value
            End If
            If IsDBNull(rs.Fields("YDistWeldBnd").Value) Then
                .BdrWeldYD = 0
            Else
                .BdrWeldYD = rs.Fields("YDistWeldBnd").Value
            End If
            If IsDBNull(rs.Fields("HeightMatBand").Value) Then
                .BdrMatH = 0
            Else
                .BdrMatH = rs.Fields("HeightMatBand").Value
            End If
            If IsDBNull(rs.Fields("YDistMatBnd").Value) Then
                .BdrMatYD = 0
            Else
                .BdrMatYD = rs.Fields("YDistMatBnd").Value
            End If
            ' Path is the one column that must be present. A null value shows a critical message
            ' and jumps to ErrOut, so Desc and every later column, BorderID included, are left
            ' unset on the returned object.
            If IsDBNull(rs.Fields("Path").Value) Then
                MsgBox("Error in Border Path!", MsgBoxStyle.Critical, "The Alignment Database")
                GoTo ErrOut
            Else
                .BdrPath = rs.Fields("Path").Value
            End If
            ' The title-block text fields that follow, Desc through Proj, default to "" when null.
            If IsDBNull(rs.Fields("Desc").Value) Then
                .BdrDesc = ""
            Else
                .BdrDesc = rs.Fields("Desc").Value
            End If
            If IsDBNull(rs.Fields("Title1").Value) Then
                .BdrTitle1 = ""
            Else
                .BdrTitle1 = rs.Fields("Title1").Value
            End If
            If IsDBNull(rs.Fields("Title2").Value) Then
                .BdrTitle2 = ""
            Else
                .BdrTitle2 = rs.Fields("Title2").Value
            End If
            If IsDBNull(rs.Fields("Drawn").Value) Then
                .BdrDrawn = ""
            Else
                .BdrDrawn = rs.Fields("Drawn").Value
            End If
            If IsDBNull(rs.Fields("Checked").Value) Then
                .BdrChecked = ""
            Else
                .BdrChecked = rs.Fields("Checked").Value
            End If
            If IsDBNull(rs.Fields("AFE").Value) Then
                .BdrAFE = ""
            Else
                .BdrAFE = rs.Fields("AFE").Value
            End If
            ' HScale and VScale are read into string-defaulted members, so a null scale becomes ""
            ' rather than 0.
            If IsDBNull(rs.Fields("HScale").Value) Then
                .BdrHScale = ""
            Else
                .BdrHScale = rs.Fields("HScale").Value
            End If
            If IsDBNull(rs.Fields("VScale").Value) Then
                .BdrVScale = ""
            Else
                .BdrVScale = rs.Fields("VScale").Value
            End If
            ' DRDate and CHDate are copied as returned by ADO, with "" on null. Any date
            ' formatting comes from the late-bound conversion into the target property.
            If IsDBNull(rs.Fields("DRDate").Value) Then
                .BdrDRDate = ""
            Else
                .BdrDRDate = rs.Fields("DRDate").Value
            End If
            If IsDBNull(rs.Fields("CHDate").Value) Then
                .BdrCHDate = ""
            Else
                .BdrCHDate = rs.Fields("CHDate").Value
            End If
            If IsDBNull(rs.Fields("Proj").Value) Then
                .BdrProj = ""
            Else
                .BdrProj = rs.Fields("Proj").Value
            End If
            'BdrYLoc
            If IsDBNull(rs.Fields("YLoc").Value) Then
                .BdrYLoc = 0
            Else
                .BdrYLoc = rs.Fields("YLoc").Value
            End If
            'BdrHeightLoc
            If IsDBNull(rs.Fields("HeightLoc").Value) Then
                .BdrHeightLoc = 0
            Else
                .BdrHeightLoc = rs.Fields("HeightLoc").Value
            End If

            'BdrYPipe
            If IsDBNull(rs.Fields("YPipe").Value) Then
                .BdrYPipe = 0
            Else
                .BdrYPipe = rs.Fields("YPipe").Value
            End If
            'BdrHeightPipe
            If IsDBNull(rs.Fields("HeightPipe").Value) Then
                .BdrHeightPipe = 0
            Else
                .BdrHeightPipe = rs.Fields("HeightPipe").Value
            End If
            'BdrPIBandHeight
            If IsDBNull(rs.Fields("PIBandHeight").Value) Then
                .BdrPIBandHeight = 0
            Else
                .BdrPIBandHeight = rs.Fields("PIBandHeight").Value
            End If
            'BdrPIBandY
            If IsDBNull(rs.Fields("PIBandY").Value) Then
                .BdrPIBandY = 0
            Else
                .BdrPIBandY = rs.Fields("PIBandY").Value
            End If
            'BdrPITableXDis
            If IsDBNull(rs.Fields("PiTableXDis").Value) Then
                .BdrPITableXDis = 0
            Else
                .BdrPITableXDis = rs.Fields("PITableXDis").Value
            End If

            'BdrPITableYDis
            If IsDBNull(rs.Fields("PITableYDis").Value) Then
                .BdrPITableYDis = 0
            Else
                .BdrPITableYDis = rs.Fields("PITableYDis").Value
            End If

            'BdrPITableHT
            If IsDBNull(rs.Fields("PITableHt").Value) Then
                .BdrPITableHT = 0
            Else
                .BdrPITableHT = rs.Fields("PITableHt").Value
            End If
            'BdrBDTableXDis
            If IsDBNull(rs.Fields("BDTableXDis").Value) Then
                .BdrBDTableXDis = 0
            Else
                .BdrBDTableXDis = rs.Fields("BDTableXDis").Value
            End If
            'BdrBDTableYDis
            If IsDBNull(rs.Fields("BDTableYDis").Value) Then
                .BdrBDTableYDis = 0
            Else
                .BdrBDTableYDis = rs.Fields("BDTableYDis").Value
            End If
            'BdrBDTableHt
            If IsDBNull(rs.Fields("BDTableHt").Value) Then
                .BdrBDTableHT = 0
            Else
                .BdrBDTableHT = rs.Fields("BDTableHt").Value
            End If
            'BdrBOMTableXDis
            If IsDBNull(rs.Fields("BOMTableXDis").Value) Then
                .BdrBOMTableXDis = 0
            Else
                .BdrBOMTableXDis = rs.Fields("BOMTableXDis").Value
            End If
            'BdrBOMTableYDis
            If IsDBNull(rs.Fields("BOMTableYDis").Value) Then
                .BdrBOMTableYDis = 0
            Else
                .BdrBOMTableYDis = rs.Fields("BOMTableYDis").Value
            End If
            'BdrBOMTableHt
            If IsDBNull(rs.Fields("BOMTableHt").Value) Then
                .BdrBOMTableHT = 0
            Else
                .BdrBOMTableHT = rs.Fields("BOMTableHt").Value
            End If

            ' OWNTAG1 through OWNTAG9 are nine parallel free-text columns, each defaulting to ""
            ' when null.
            If IsDBNull(rs.Fields("OWNTAG1").Value) Then
                .BdrOWNTAG1 = ""
            Else
                .BdrOWNTAG1 = rs.Fields("OWNTAG1").Value
            End If

            If IsDBNull(rs.Fields("OWNTAG2").Value) Then
                .BdrOWNTAG2 = ""
            Else
                .BdrOWNTAG2 = rs.Fields("OWNTAG2").Value
            End If

            If IsDBNull(rs.Fields("OWNTAG3").Value) Then
                .BdrOWNTAG3 = ""
            Else
                .BdrOWNTAG3 = rs.Fields("OWNTAG3").Value
            End If

            If IsDBNull(rs.Fields("OWNTAG4").Value) Then
                .BdrOWNTAG4 = ""
            Else
                .BdrOWNTAG4 = rs.Fields("OWNTAG4").Value
            End If

            If IsDBNull(rs.Fields("OWNTAG5").Value) Then
                .BdrOWNTAG5 = ""
            Else
                .BdrOWNTAG5 = rs.Fields("OWNTAG5").Value
            End If

            If IsDBNull(rs.Fields("OWNTAG6").Value) Then
                .BdrOWNTAG6 = ""
            Else
                .BdrOWNTAG6 = rs.Fields("OWNTAG6").Value
            End If

            If IsDBNull(rs.Fields("OWNTAG7").Value) Then
                .BdrOWNTAG7 = ""
            Else
                .BdrOWNTAG7 = rs.Fields("OWNTAG7").Value
            End If

            If IsDBNull(rs.Fields("OWNTAG8").Value) Then
                .BdrOWNTAG8 = ""
            Else
                .BdrOWNTAG8 = rs.Fields("OWNTAG8").Value
            End If

            If IsDBNull(rs.Fields("OWNTAG9").Value) Then
                .BdrOWNTAG9 = ""
            Else
                .BdrOWNTAG9 = rs.Fields("OWNTAG9").Value
            End If

            ' HeightEnv and YEnv fill BdrEnvH and BdrEnvYD, with 0 on null.
            If IsDBNull(rs.Fields("HeightEnv").Value) Then
                .BdrEnvH = 0
            Else
                .BdrEnvH = rs.Fields("HeightEnv").Value
            End If
            'BdrEnvYD
            If IsDBNull(rs.Fields("YEnv").Value) Then
                .BdrEnvYD = 0
            Else
                .BdrEnvYD = rs.Fields("YEnv").Value
            End If

            If IsDBNull(rs.Fields("BorderName").Value) Then
                .BdrName = ""
            Else
                .BdrName = rs.Fields("BorderName").Value
            End If
            ' Width and height default to 1 rather than 0 when null, so a null in either column
            ' never gives the border a zero size.
            If IsDBNull(rs.Fields("BorderWidth").Value) Then
                .BdrWidth = 1
            Else
                .BdrWidth = rs.Fields("BorderWidth").Value
            End If
            If IsDBNull(rs.Fields("BorderHeight").Value) Then
                .BdrHeight = 1
            Else
                .BdrHeight = rs.Fields("BorderHeight").Value
            End If
            ' BorderID has no leading dot, so it is a member of glbUtils rather than of the
            ' returned object. Its value therefore persists after this call and is seen by other
            ' code in the class.
            If IsDBNull(rs.Fields("BID").Value) Then
                BorderID = 0
                ' Because On Error is active, this raised error, number 10001, goes straight to
                ' ErrOut. The OWN table and legend columns below are then skipped, and BorderID
                ' stays 0.
                Err.Raise(10001, "readBorder", "Invalid Border!")
            Else
                BorderID = rs.Fields("BID").Value
            End If
            ' These columns are read after BorderID, so they are filled only if every earlier read
            ' succeeded. The OWN table values and legend box (X, Y, H, W) default to 0 when null.
            If IsDBNull(rs.Fields("OWNTableXDis").Value) Then
                .BdrOWNTableXDis = 0
            Else
                .BdrOWNTableXDis = rs.Fields("OWNTableXDis").Value
            End If

            'BdrOWNTableYDis
            If IsDBNull(rs.Fields("OWNTableYDis").Value) Then
                .BdrOWNTableYDis = 0
            Else
                .BdrOWNTableYDis = rs.Fields("OWNTableYDis").Value
            End If
            'BdrOWNTableHt
            If IsDBNull(rs.Fields("OWNTableHt").Value) Then
                .BdrOWNTableHT = 0
            Else
                .BdrOWNTableHT = rs.Fields("OWNTableHt").Value
            End If

            'BdrLegendX
            If IsDBNull(rs.Fields("LegendX").Value) Then
                .BdrLegendX = 0
            Else
                .BdrLegendX = rs.Fields("LegendX").Value
            End If
            'BdrLegendY
            If IsDBNull(rs.Fields("LegendY").Value) Then
                .BdrLegendY = 0
            Else
                .BdrLegendY = rs.Fields("LegendY").Value
            End If
            'BdrLegendH
            If IsDBNull(rs.Fields("LegendH").Value) Then
                .BdrLegendH = 0
            Else
                .BdrLegendH = rs.Fields("LegendH").Value
            End If
            'BdrLegendW
            If IsDBNull(rs.Fields("LegendW").Value) Then
                .BdrLegendW = 0
            Else
                .BdrLegendW = rs.Fields("LegendW").Value
            End If


        End With

        ' On the normal path the recordset is closed before the connection it was opened on, and
        ' both are released.
        rs.Close()
        If con1.State = ADODB.ObjectStateEnum.adStateOpen Then
            con1.Close()
        End If
        rs = Nothing
        con1 = Nothing

        ' This Return is what keeps a successful call from falling through into the ErrOut cleanup
        ' block below.
        Return GetBorder
ErrOut:
        ' An error can occur before rs.Open or before con1.Open succeeds. Each Close is therefore
        ' guarded by a state check, so cleanup only closes what was actually opened.
        If rs.State = ADODB.ObjectStateEnum.adStateOpen Then
            rs.Close()
        End If
        If con1.State = ADODB.ObjectStateEnum.adStateOpen Then
            con1.Close()
        End If
        ' Exit Function returns GetBorder as it currently stands, a partially filled object. The
        ' error number and text are not passed on, so a caller can only infer a failure from
        ' default values such as an empty BdrPath or a zero BorderID.
        Exit Function
    End Function

End Class
