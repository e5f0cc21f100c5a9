' Scans property ownership along the current alignment and records trigger events for the
' project's parcels, all through the shared globalDbs connection, which each routine opens on
' DwgDB when it finds it closed. ScanOwnership can first clear the alignment's PropLocation rows
' through DeleteXProp. It then reads the alignment's handle, entity type and slope flag, and fills
' the shared AllXLay layer array through readXLayers. Only after that does it hand off to
' ScanXProp. Option Compare Text makes text comparisons such as InStr ignore case.
Option Compare Text

Imports ADODB
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.Interop
Imports Autodesk.AutoCAD.Interop.Common
Imports TORRAVIO_DataTypes
Imports Microsoft.VisualBasic.Devices

Partial Public Class glbUtils

#Region "X Ownership Routines"
	''' <summary>
	''' Replace_Renamed chooses the path: Yes deletes existing PropLocation rows for alignID, Cancel
	''' leaves before touching anything, and No with OnlyNewProperties outside auto mode warns and
	''' looks up the project's highest PARCEL_ID. The function assigns no return value.
	''' </summary>
	Function ScanOwnership(Optional ByRef auto_Renamed As Boolean = False, Optional ByVal OnlyNewProperties As Boolean = False, Optional ByRef Replace_Renamed As MsgBoxResult = MsgBoxResult.Abort, Optional ByRef dwg As String = "")
		Dim answer As Integer
		Dim rs As New Recordset
		Dim userInput As New ClsUserInput

		Dim X_Ownership_Object As Boolean
		'records the total number of Parcels added to the PARCEL Boundary Layer
		Dim PropNumber As Long

		Try
			' A State of 0 is adStateClosed, so the shared connection is opened only when it is
			' not already open.
			If globalDbs.State = 0 Then globalDbs.Open(DwgDB)

			If Replace_Renamed = MsgBoxResult.Yes Then
				DeleteXProp(alignID)
				X_Ownership_Object = True
			ElseIf Replace_Renamed = MsgBoxResult.Cancel Then
				Exit Function
			Else
				If Replace_Renamed = MsgBoxResult.No And OnlyNewProperties And Not auto_Renamed Then
					MsgBox("You have chosen to not delete existing Scanned Ownership!" & vbLf & "You may have duplicates!", MsgBoxStyle.Exclamation, "Cauti0n:")
					X_Ownership_Object = False
					'find the last parcel that was created
					Dim lastP As Recordset = New Recordset
					' Sorting descending with Top 1 yields at most one row, so the loop reads the
					' highest PARCEL_ID once.
					Dim LPQ As String = "Select Top 1 PARCEL_ID from [Property] where projID = " & ProjectID & " Order by PARCEL_ID Desc"
					lastP.Open(LPQ, globalDbs, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockOptimistic)
					Do While Not lastP.EOF
						PropNumber = CLng(lastP.Fields(0).Value)
						lastP.MoveNext()
					Loop
					lastP.Close()
				End If
			End If

			Dim strSQL As String = "select [handle], [EType], [useSlope] from [alignment] WHERE [aid] = " & alignID
			rs.Open(strSQL, globalDbs, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockOptimistic)

			' The fields are read without an EOF check, so an alignID with no row fails here and
			' lands in the Catch message.
			Dim eRef As String = CStr(rs.Fields("Handle").Value)
			Dim etype As String
			' A Null entity type falls back to AcDb2dPolyline.
			If IsDBNull(rs.Fields("EType").Value) Then
				etype = "AcDb2dPolyline"
			Else
				etype = CStr(rs.Fields("EType").Value)
			End If
			' A Null UseSlope cannot convert to Boolean and also ends in the Catch.
			Dim useslope As Boolean = rs.Fields("UseSlope").Value
			rs.Close()

			' AllXLay must hold the LayerType 0 layers before ScanXProp runs.
			Call readXLayers()

			If useslope Then
				If auto_Renamed = False Then
					Call ScanXProp(eRef, OnlyNewProperties, auto_Renamed, True)
				Else
					Call ScanXProp(eRef, OnlyNewProperties, auto_Renamed, True)
				End If
			Else
				Call ScanXProp(eRef, OnlyNewProperties, auto_Renamed, False)
			End If


		Catch ex As Exception
			' The recordset is closed so it is not left open on the shared connection.
			If rs.State <> ObjectStateEnum.adStateClosed Then rs.Close()
			MsgBox("Error in Scan Ownership!", MsgBoxStyle.Critical + MsgBoxStyle.OkOnly, "Scan Ownership")
		End Try
	End Function

	''' <summary>
	''' Returns 1 when the delete runs and 0 when any error jumps to funcFail.
	''' </summary>
	Function DeleteXProp(ByRef Aid As Integer) As Integer
		On Error GoTo funcFail

		Dim strSQL As String = "delete * from [PropLocation] WHERE [aid] = " & Aid
		' SQL Server rejects "delete * from", so the asterisk is blanked out for that connection
		' type.
		If ConnectionType = ConnectionType.SQLServer Then strSQL = strSQL.Replace("*", " ")

		If globalDbs.State = 0 Then globalDbs.Open(DwgDB)
		globalDbs.Execute(strSQL)


		Return 1
funcFail:
		Return 0
	End Function

	''' <summary>
	''' Fills AllXLay as a 10-row array with one column per layer and returns the number of columns
	''' filled, or 0 on any error.
	''' </summary>
	Function readXLayers(Optional Matkeylayers As Boolean = False, Optional MaterialOnly As Boolean = False) As Long
		Dim flag As Long
		Dim rs As New Recordset
		Try
			ThisDrawing = CType(Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.GetAcadDocument(), AcadDocument)

			If MaterialOnly = False Then
				Dim strSQL As String = "select * from [layer] WHERE [LayerType] = 0 ORDER BY layername"
				ReDim AllXLay(9, 0)
				If globalDbs.State = 0 Then globalDbs.Open(DwgDB)

				rs.Open(strSQL, globalDbs, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockOptimistic)
				flag = 0

				' MoveLast forces the keyset to populate so RecordCount is exact. An empty layer
				' table makes MoveLast throw, and the function returns 0.
				rs.MoveLast()
				rs.MoveFirst()

				' For example, 5 layers give AllXLay(9, 4), which is columns 0 to 4.
				ReDim Preserve AllXLay(9, rs.RecordCount - 1)

				Do While rs.EOF = False
					AllXLay(0, flag) = rs.Fields("LayerName").Value
					AllXLay(1, flag) = rs.Fields("LayerDesc").Value
					' A Null code becomes a single space, and Null numeric fields in rows 3 to 9
					' become 0.
					If Not IsDBNull(rs.Fields("code").Value) Then
						AllXLay(2, flag) = rs.Fields("code").Value
					Else
						AllXLay(2, flag) = " "
					End If
					If Not IsDBNull(rs.Fields("BaseWidth").Value) Then
						AllXLay(3, flag) = rs.Fields("BaseWidth").Value
					Else
						AllXLay(3, flag) = 0
					End If
					If Not IsDBNull(rs.Fields("BackClearance").Value) Then
						AllXLay(4, flag) = rs.Fields("BackClearance").Value
					Else
						AllXLay(4, flag) = 0
					End If
					If Not IsDBNull(rs.Fields("AheadClearance").Value) Then
						AllXLay(5, flag) = rs.Fields("AheadClearance").Value
					Else
						AllXLay(5, flag) = 0
					End If
					If Not IsDBNull(rs.Fields("ElevationClearance").Value) Then
						AllXLay(6, flag) = rs.Fields("ElevationClearance").Value
					Else
						AllXLay(6, flag) = 0
					End If
					If Not IsDBNull(rs.Fields("EnterGrade").Value) Then
						AllXLay(7, flag) = rs.Fields("EnterGrade").Value
					Else
						AllXLay(7, flag) = 0
					End If
					If Not IsDBNull(rs.Fields("ExitGrade").Value) Then
						AllXLay(8, flag) = rs.Fields("ExitGrade").Value
					Else
						AllXLay(8, flag) = 0
					End If
					If Not IsDBNull(rs.Fields("UseGrade").Value) Then
						AllXLay(9, flag) = rs.Fields("UseGrade").Value
					Else
						AllXLay(9, flag) = 0
					End If
					rs.MoveNext()
					flag += 1
				Loop
				rs.Close()
				rs = Nothing
			End If

			' Read in the Material layers that are tied to MatKeys
			' They are of the form ATTRIBUTE_TYPE_#, where # is the MatKey
			' Note the new layer is added to the end of the array, regardless of what its name is
			If Matkeylayers = True Then
				' Each layer whose name contains MATKEY_ in any case adds one column after the
				' table layers. Its description fills rows 1 and 2, while rows 7 to 9 of that
				' column are left unset.
				For layerincr As Long = 0 To ThisDrawing.Layers.Count - 1
					If InStr(1, ThisDrawing.Layers.Item(layerincr).Name, "MATKEY_") > 0 Then
						ReDim Preserve AllXLay(9, flag)
						AllXLay(0, flag) = ThisDrawing.Layers.Item(layerincr).Name
						AllXLay(1, flag) = ThisDrawing.Layers.Item(layerincr).Description
						AllXLay(2, flag) = ThisDrawing.Layers.Item(layerincr).Description
						AllXLay(3, flag) = 0
						AllXLay(4, flag) = 0
						AllXLay(5, flag) = 0
						AllXLay(6, flag) = 0
						flag += 1
					End If
				Next layerincr
			End If

			' The count covers table layers plus MATKEY layers.
			readXLayers = flag
		Catch
			If rs IsNot Nothing AndAlso rs.State <> ObjectStateEnum.adStateClosed Then rs.Close()
			readXLayers = 0
		End Try

	End Function

	''' <summary>
	''' Writes one TriggerEvents row whose IDRange spans the project's lowest to highest PARCEL_ID.
	''' </summary>
	Sub InsertPropertiesRecordsIntoTriggerEvent(ByVal replace As Boolean)
		'check if a resource already exists in the Resources Table
		'if it does update it (replace it) if not insert it
		Dim s As String
		Dim rs As New Recordset
		Dim rs2 As New Recordset
		Dim RangeString As String
		Dim DatabasePath As String = GetSetting("Lightning", "Enterprise", "ProjectGDBLocation", "")

		If globalDbs.State = 0 Then globalDbs.Open(DwgDB)
		s = "Select [PARCEL_ID] from Property where [ProjID] = " & ProjectID & " Order by [PARCEL_ID]"
		Dim Top As Long
		Dim bottom As Long
		Dim flag As Integer
		Try
			rs.Open(s, globalDbs, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockOptimistic)
			' Inside the loop, MoveLast followed by MoveNext reaches EOF, so the body runs once.
			' With IDs 101, 102 and 105 it yields "101-105".
			Do While rs.EOF = False
				rs.MoveFirst()
				Top = CLng(rs.Fields(0).Value)
				rs.MoveLast()
				bottom = CLng(rs.Fields(0).Value)
				rs.MoveNext()
			Loop
			' With no parcels, BOF is true and RangeString stays Nothing, so no row is inserted
			' and no message is shown.
			If Not rs.BOF Then RangeString = Top.ToString & "-" & bottom.ToString()
			' The Boolean becomes the text "1" or "0" for the Replace column.
			Dim replaceValue As String = replace.ToString().Replace("False", 0).Replace("True", 1)
			' Single quotes in the user name are doubled so the SQL literal stays intact.
			Dim strSQL As String = "INSERT INTO [TriggerEvents] ([EventName],  [IDRange], [Triggered_By], [Date_Triggered], [ProjID], [Replace]) VALUES ('Write Properties', '" & RangeString & "', '" & System.Environment.UserName.Replace("'", "''") & "', '" & FormatDateTime(Now, DateFormat.GeneralDate) & "', " & ProjectID & ", " & replaceValue & ")"
			If IsNothing(RangeString) = False Then globalDbs.Execute(strSQL, flag)
			rs.Close()
			If IsNothing(RangeString) = False Then MsgBox("Trigger Events for Properties have been created!", MsgBoxStyle.Information)
		Catch ex As Exception
			' The message carries the full exception text.
			MsgBox("Trigger Events for Properties cannot be created! " & ex.ToString() & "", MsgBoxStyle.Information)
		End Try

	End Sub

#End Region


End Class
