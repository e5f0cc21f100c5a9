' Helpers that read and write environmental scan data through the shared ADO connection globalDbs,
' opening it from DwgDB whenever it is closed, and that prepare AutoCAD selection sets.
' ScanEnvironmetal drives a scan for the alignment in alignID. It may first clear earlier results
' through DeleteXEnv, then reads the alignment's handle, entity type and slope flag, and finally
' calls readXLayers and ScanXEnv. WriteXINGS appends one crossing row per call, and
' CreateSelectionSet returns an emptied named selection set from the active drawing.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.Interop
Imports AcadApplication = Autodesk.AutoCAD.ApplicationServices.Core.Application
Imports BSD.Windows.Forms
Imports BSD_DataTypes.clsVectors
Imports Autodesk.AutoCAD.Geometry
Imports BSD.GlobalFunctions
Imports BSD_DataTypes
Imports System.Runtime.InteropServices
Imports System.Data.OleDb
Imports BSD.Database
Imports BSD.Expressions
Imports Autodesk.AutoCAD.EditorInput
Imports Skyline.DataAccess

Partial Public Class glbUtils
    ''' <summary>
    ''' Returns the selection set with the given name from the active drawing, emptied. The same set
    ''' is reused if it already exists.
    ''' </summary>
    Public Function CreateSelectionSet(SSset As String) As AcadSelectionSet
        ThisDrawing = AcadApplication.DocumentManager.MdiActiveDocument.GetAcadDocument

        On Error Resume Next
        Dim newss As AcadSelectionSet
        newss = ThisDrawing.SelectionSets.Add(SSset)
        ' Add raises an error when the name is already taken, so the existing set is fetched by
        ' name instead.
        If Err.Number <> 0 Then
            newss = ThisDrawing.SelectionSets.Item(SSset) 'Set the current selection set to ss

        End If
        ' Clearing here matters because a reused set still holds the objects from its previous
        ' use.
        newss.Clear()
        newss = ThisDrawing.SelectionSets.Item(SSset) 'Set the current selection set to ss
        Return newss
    End Function
    ''' <summary>
    ''' Inserts one row into XINGS. It returns 1 on success and 0 on failure.
    ''' </summary>
    Public Function WriteXINGS(ByRef Aid As Integer, ByRef XID As Integer, ByRef Sta As Double, ByRef SSta As Double, ByRef Desc As String) As Integer
        Dim rds As New ADODB.Recordset

        ' Any error along the way is skipped, but Err keeps its number. The single check after
        ' Close therefore catches a failure in any earlier step.
        On Error Resume Next
        If globalDbs.State = 0 Then globalDbs.Open(DwgDB)
        rds.Open("select * from [XINGS]", globalDbs, ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockOptimistic)

        With rds
            .AddNew()
            .Fields("AID").Value = Aid
            .Fields("XID").Value = XID
            .Fields("Station").Value = Sta
            .Fields("Sstation").Value = SSta
            ' An empty description leaves the Desc field at whatever the table gives a new row.
            If Desc <> "" Then .Fields("Desc").Value = Desc
            .Update()  'update the file
        End With
        rds.Close() 'close the table
        If Err.Number <> 0 Then Return 0


        Return 1
    End Function
    Function ScanEnvironmetal(Optional ByRef auto_Renamed As Boolean = False, Optional ByRef Replace_Renamed As MsgBoxResult = MsgBoxResult.Abort, Optional ByRef OnlyNewProperties As Boolean = False, Optional ByRef dwg As String = "")
        '''----------------------------------------------------------------------------------------
        '''<summary>Read in environmental info from the Field and Environmental Layers
        '''    </summary>
        '''<para></para>
        ''' <param name="auto_Renamed">optional boolean if we want to run all this from ICAD or end user can select a dwg</param>
        ''' replace existing if asked, y or N
        ''' only insert new properties
        '''<returns></returns>
        '''----------------------------------------------------------------------------------------
        'Read in environmental info
        Dim rds As New ADODB.Recordset
        Dim userInput As New ClsUserInput
        Try
            If globalDbs.State = 0 Then globalDbs.Open(DwgDB)
            Dim found As Boolean
            Dim S As Long
            ' When Replace_Renamed is Yes, earlier results are deleted first, and the scan stops
            ' if that fails. With the default value, Abort, neither branch runs, and the scan goes
            ' ahead without deleting anything or warning.
            If Replace_Renamed = MsgBoxResult.Yes Then
                If DeleteXEnv(alignID) = 0 Then
                    MsgBox("Could not delete existing Scanned Environmental!", MsgBoxStyle.Critical, "Scan Environmental")
                    Exit Function
                End If
                found = True
            ElseIf Replace_Renamed = MsgBoxResult.No And OnlyNewProperties = False And auto_Renamed = False Then
                MsgBox("You have chosen to not delete existing Scanned Environmental!" & vbLf & "You may have duplicates!", MsgBoxStyle.Exclamation, "Caution:")
                found = False
                If globalDbs.State = 0 Then globalDbs.Open(DwgDB)
                Dim rdsID As New ADODB.Recordset
                Dim SqlID As String
                SqlID = "Select Top 1 WETLANDID from [Wetlands] where projID = " & ProjectID & " Order by WETLANDID DESC"
                rdsID.Open(SqlID, globalDbs, ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockOptimistic)
                ' The query returns at most one row, the highest WETLANDID for the project, so S
                ' ends up holding that ID.
                Do While Not rdsID.EOF
                    S = CLng(rdsID.Fields(0).Value)
                    rdsID.MoveNext()
                Loop
                rdsID.Close()
            End If

            Dim SqlStr As String = "select [handle], [EType], [useSlope] from [alignment] WHERE [aid] = " & alignID
            Dim facnam As String
            Dim ETtype As String
            Dim bSlope As Boolean

            rds.Open(SqlStr, globalDbs, ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockOptimistic)
            facnam = rds.Fields("Handle").Value    'Grab the record or new from attributes
            ' An alignment with no stored entity type is treated as a 2D polyline.
            If (IsDBNull(rds.Fields("EType").Value)) Then
                ETtype = "AcDb2dPolyline"
            Else
                ETtype = rds.Fields("EType").Value    'Grab the record or new from attributes

            End If
            bSlope = rds.Fields("UseSlope").Value
            rds.Close()
            readXLayers(False, False)
            ' If the alignment uses slope stationing, the user chooses whether slope stations
            ' become the displayed measures. Automatic runs always choose Yes. Alignments without
            ' slope stationing always pass False.
            If bSlope = True Then
                If auto_Renamed = False Then
                    ScanXEnv(MsgBox("Use Slope Station As Displayed Measures?", MsgBoxStyle.YesNo Or MsgBoxStyle.Question, "Slope Stationing?") = MsgBoxResult.Yes)
                Else
                    ScanXEnv(True)
                End If
            Else
                ScanXEnv(False)
            End If

        Catch ex As Exception
            ' The recordset is closed only when it is actually open, so the error path does not
            ' raise a second error.
            If (rds.State And ADODB.ObjectStateEnum.adStateOpen) <> 0 Then rds.Close()
            MsgBox("Error in Scan Environmental!", MsgBoxStyle.Critical, "Scan Environmental")
        End Try
    End Function
    ''' <summary>
    ''' Deletes every WetLocation row for the given alignment. It returns 1 on success, or 0 if
    ''' opening the connection or running the delete fails.
    ''' </summary>
    Function DeleteXEnv(ByRef Aid As Integer) As Integer


        On Error GoTo L0
        Dim SqlStr As String
        SqlStr = "delete * from [WetLocation] WHERE [aid] = " & Aid
        ' The Access-style form "delete * from" is rejected by SQL Server, so the asterisk is
        ' removed there and the statement becomes "delete from [WetLocation] ...".
        If ConnectionType = ConnectionType.SQLServer Then
            SqlStr = SqlStr.Replace("*", " ")
        End If
        If globalDbs.State = 0 Then globalDbs.Open(DwgDB)
        globalDbs.Execute(SqlStr)
        Return 1
L0:
        Return 0
    End Function
End Class
