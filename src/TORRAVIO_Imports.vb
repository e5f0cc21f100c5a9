' Moves surveyed points from the shared IMPORT table into per-code SC_ tables, and supplies small
' AutoCAD helpers for layers, entity picking, and style and point holders. Parse_Import_Table
' drives the import. ProcessNoCodes first tags rows whose description matches no code. Then, for
' each loaded code, a sub-code table is built, MoveData runs the generated INSERT, and
' UpdateReftable stamps IMPORT.REFTABLE on the moved rows. Failures are written to the ErrorLog
' table through Write_Error_Log and raise a counter that chooses the closing message.
' ProcessNoCodes and MoveData each open the shared connection when it is closed and close it on
' exit, so the next step has to reopen it.
Imports System.Data.OleDb
Imports ADODB
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.Colors
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports System.Threading

''' <summary>
''' Holds the status form, progress totals and failure counter shared by the parse, data-move and
''' thread-completion members below.
''' </summary>
Public Class TORRAVIO_Imports
    Dim StatusForm As New frmStatus
    ''' <summary>
    ''' Filled only by ThreadCountChange, with the code reported when the last outstanding thread
    ''' finishes after errors.
    ''' </summary>
    Dim BadCodes As New List(Of Torravio_Code)
    Public ThreadCount As Integer = 0
    ''' <summary>
    ''' Used as the progress bar maximum; it is set to the code count minus one.
    ''' </summary>
    Public MaxRec As Long = 0
    Public RecordsMoved As Long = 0
    Public RecordErrors As Integer = 0
    Dim Waiting As Boolean = False

    Public Event ThreadDone(Code As Torravio_Code, Records As Long, Errors As Boolean)
    Private _ThreadsCompleted As Long
    ''' <summary>
    ''' Counts failures from ProcessNoCodes and MoveData. Nothing in this class resets it, so it
    ''' keeps adding up over every call on the same instance and decides which message
    ''' Parse_Import_Table shows.
    ''' </summary>
    Private counter As Long = 0

    Public Property ThreadsCompleted() As Long
        Get
            Return _ThreadsCompleted
        End Get
        Set(ByVal value As Long)
            ' Setting this value also updates the progress label and can close the status form, so
            ' it is more than a plain store.
            _ThreadsCompleted = value

            ' An empty Catch ignores any failure to update the label, for example when the form is
            ' no longer usable.
            Try
                StatusForm.PBC.Text = _ThreadsCompleted
            Catch ex As Exception
            End Try
            ' Closes and logs once the completed count reaches ThreadCount, e.g. with ThreadCount
            ' 5 this happens on the fifth assignment of 5.
            If ThreadCount = _ThreadsCompleted And Waiting = False Then
                StatusForm.Close()
                Write_Error_Log(RecordsMoved & " Records Processed", 0, 0)
            End If
        End Set
    End Property
    ''' <summary>
    ''' Runs for each ThreadDone event. It lowers the outstanding count, tallies errored completions
    ''' and, when the count hits zero, resets the status form.
    ''' </summary>
    Sub ThreadCountChange(Code As Torravio_Code, Records As Long, Errors As Boolean) Handles Me.ThreadDone
        ThreadCount -= 1
        Select Case Errors
            Case True
                RecordErrors += 1


        End Select
        If Not IsNothing(StatusForm) Then
            If StatusForm.Visible = True Then

                StatusForm.Action.Text = Code.Code & " Completed " & Records & " Records Processed"
                StatusForm.IncreaseProgress(1, MaxRec)
                ' Records are added only while the form is visible, so completions after the form
                ' is hidden are not counted in RecordsMoved.
                RecordsMoved += Records
            End If
            If ThreadCount = 0 Then
                StatusForm.txtStatus.Text = ""
                StatusForm.Action.Text = "Separate by Sub Code Completed!"
                ' Only the code from the final completion is stored, and only when any completion
                ' since the last reset reported errors.
                If RecordErrors > 0 Then BadCodes.Add(Code)
                RecordErrors = 0
                StatusForm.Hide()
            End If
        End If

    End Sub
    ''' <summary>
    ''' Runs one INSERT job synchronously, records its affected-row count and error flag in Cmd,
    ''' then stamps REFTABLE and closes the connection.
    ''' </summary>
    Public Sub MoveData(Cmd As Sc_dataMove_Cmd)  'These variables needed for thread call

        Try


            ' State 0 means closed; earlier steps close the shared connection, so it is reopened
            ' from its own connection string.
            If Cmd.Dbs.State = 0 Then Cmd.Dbs.Open(Cmd.Dbs.ConnectionString)
            ' Cmd.Recds receives the number of rows the INSERT affected, which UpdateReftable and
            ' the caller rely on.
            Cmd.Dbs.Execute(Cmd.Sql, Cmd.Recds)
            Cmd.Errors = False
        Catch ex As Runtime.InteropServices.COMException
            ' This provider message is reported as a mismatch in attribute count or data type for
            ' the code rather than as raw text.
            If ex.Message.Contains("The field is too small to") Then
                Write_Error_Log("Please check number of attributes and data type for Code: " & Cmd.CodeString)
            Else
                Write_Error_Log(Cmd.CodeString & " : " & ex.Message)
            End If
            Cmd.Errors = True
            counter += 1

        Catch Ex As Exception
            Write_Error_Log(Ex.Message)
            Cmd.Errors = True
            counter += 1

        End Try


        ' Called whether or not the INSERT failed. It sits outside the Try, so its exceptions
        ' reach Parse_Import_Table and the connection below stays open.
        Call UpdateReftable(Cmd)

        If Cmd.Dbs.State = 1 Then Cmd.Dbs.Close()

    End Sub
    ''' <summary>
    ''' Marks IMPORT rows that now exist in SC_&lt;code&gt; by setting REFTABLE to that table name,
    ''' which keeps them out of later INSERT filters.
    ''' </summary>
    Public Sub UpdateReftable(cmd As Sc_dataMove_Cmd)
        Dim CodeName As String = SqlName(cmd.CodeString)
        Dim CodeText As String = SqlText(cmd.CodeString)
        ' The LEFT JOIN combined with the Is Not Null test keeps only rows that reached the SC
        ' table, limited to this code's description and project.
        Dim Sql As String = "UPDATE IMPORT LEFT JOIN [SC_" & CodeName & "] " &
                                 "ON IMPORT.[IMPORTID] = [SC_" & CodeName & "].[ImportID] " &
                                 "SET IMPORT.REFTABLE = 'SC_" & CodeText & "' " &
                                 "WHERE (((IMPORT.Desc)='" & CodeText & "') " &
                                 "AND (([SC_" & CodeName & "].ImportID) Is Not Null) " &
                                 "AND ((IMPORT.ProjId)=" & cmd.ProjectId & "));"

        ' The SQL Server form joins on ImportID alone, with no description or project filter.
        If ConnectionType = TORRAVIO_DataTypes.ConnectionType.SQLServer Then
            Sql = "UPDATE " &
              " IMPORT SET REFTABLE = 'SC_" & CodeText & "'" &
              " FROM IMPORT" &
              " INNER JOIN  [SC_" & CodeName & "] ON IMPORT.[IMPORTID] = [SC_" & CodeName & "].[ImportID]"
        End If
        ' Skipped when the INSERT moved no rows, since there is nothing to stamp.
        If cmd.Recds > 0 Then cmd.Dbs.Execute(Sql)

        ' After a failed INSERT, rows of this code present in the SC table are relabelled
        ' DATA-TYPE ERROR.
        If cmd.Errors Then
            Sql = "UPDATE IMPORT LEFT JOIN [SC_" & CodeName & "] ON IMPORT.[IMPORTID] = [SC_" & CodeName & "].[ImportID] " &
                                             "SET IMPORT.REFTABLE = 'DATA-TYPE ERROR' " &
                                             " WHERE (((IMPORT.Desc)='" & CodeText & "') " &
                                             "AND (([SC_" & CodeName & "].ImportID) Is Not Null) " &
                                             "AND ((IMPORT.ProjId)=" & cmd.ProjectId & "));"

            If ConnectionType = TORRAVIO_DataTypes.ConnectionType.SQLServer Then
                Sql = ""
            End If
            cmd.Dbs.Execute(Sql)
        End If

    End Sub
    ''' <summary>
    ''' Runs the whole import for the current project: tags unmatched rows, then builds and fills
    ''' one SC_ table per code. It always returns 0.
    ''' </summary>
    Public Function Parse_Import_Table(frm) As Integer

        ' ************************************************************
        ' Build SC_ Tables.
        ' ************************************************************
        StatusForm.Show()
        StatusForm.PBC.Visible = False
        StatusForm.Action.Text = "Processing No Codes"
        ' Runs first so unmatched rows get REFTABLE set before any per-code INSERT.
        Call ProcessNoCodes(globalDbs)
        StatusForm.Action.Text = "Parse Sc Tables"

        Dim BuildTable As New TORRAVIO_BuildTable
        Dim atts As New TORRAVIO_CodesAtts
        atts.LoadAllCodes(DwgDB, StatusForm)

        Dim Complete As Boolean = True
        ' With 10 codes the progress maximum becomes 9.
        MaxRec = atts.Codes.Count - 1
        For i As Integer = 0 To atts.Codes.Count - 1
            StatusForm.Action.Text = "Building SC Tables"
            BuildTable.DoBuildSubCodeTable(atts.Codes(i).Code, False, StatusForm, "")
            StatusForm.Action.Text = "Building SC Tables Done."

            ' ************************************************************
            ' Parse Data into SC_ tables ready for Lookups.
            ' ************************************************************
            Dim Sql As String
            Dim importfields As String = ""
            Dim attfields As String = ""

            ' The placeholders are filled after the attribute loop. The REFTABLE filter skips rows
            ' already assigned a table, so rows moved by an earlier run are not copied again.
            Sql = "INSERT INTO [SC_" & SqlName(atts.Codes(i).Code) & "] " &
                    "( [Code],[IMportID] ,[ProjId], [Point_No], [Easting], [Northing], [Elevation]<attfields> )  " &
                           "SELECT IMPORT.[Desc],IMPORT.[ImportID] , " & Skyline_Globals.ProjectID & ", IMPORT.[PT], IMPORT.[X], IMPORT.[Y], IMPORT.[Z]" &
                           " <importfields> FROM [IMPORT] WHERE (((IMPORT.[Desc])=" & "'" & SqlText(atts.Codes(i).Code) & "'" & ")" &
                           " AND (((IMPORT.REFTABLE) Is Null) or ((IMPORT.REFTABLE) = '')) AND ([IMPORT].[Projid] = " & Skyline_Globals.ProjectID & "));"

            ' Attribute index j pairs with import column FIELD(j-6); e.g. 9 attributes give j = 7
            ' and 8, copying FIELD1 and FIELD2 as ifield1 and ifield2 into the attributes at
            ' indexes 7 and 8. With 7 or fewer attributes, only the fixed columns are copied.
            For j As Integer = 7 To atts.Codes(i).Attributes.Count - 1
                ' SQL Server needs CASE, while the other engine uses IIf; both pass the field
                ' value through unchanged, including Null.
                If ConnectionType = TORRAVIO_DataTypes.ConnectionType.SQLServer Then
                    importfields = importfields & ",CASE WHEN [FIELD" & j - 6 & "] IS NULL THEN Null ELSE [Field" & j - 6 & "] END AS ifield" & j - 6 & " "
                Else
                    importfields = importfields & ",(IIf([FIELD" & j - 6 & "] Is Null,Null,[Field" & j - 6 & "])) AS ifield" & j - 6 & " "
                End If

                ' Attribute names are escaped as bracketed identifiers and must stay in the same
                ' order as importfields, since INSERT pairs the columns by position.
                attfields = attfields & ",[" & SqlName(atts.Codes(i).Attributes(j).Attribute) & "]"
            Next
            Try
                Sql = Sql.Replace("<attfields>", attfields).Replace("<importfields>", importfields)

                Dim Cmd = New Sc_dataMove_Cmd
                Cmd.code = atts.Codes(i)

                Cmd.CodeString = atts.Codes(i).Code
                Cmd.Sql = Sql
                Cmd.Dbs = globalDbs
                Cmd.ProjectId = ProjectID

                ' Synchronous call, so Cmd.Recds and Cmd.Errors are already filled when the status
                ' lines below read them.
                MoveData(Cmd)


                If Not IsNothing(StatusForm) Then
                    If StatusForm.Visible = True Then
                        StatusForm.PBC.Visible = True


                        StatusForm.Action.Text = Cmd.CodeString & " Completed " & Cmd.Recds & " Records Processed"
                        StatusForm.IncreaseProgress(1, MaxRec)

                        RecordsMoved += Cmd.Recds
                    End If
                End If

            Catch ex As Runtime.InteropServices.COMException
                Write_Error_Log(ex.Message)
            Catch Ex As Exception
                Write_Error_Log(Ex.Message)
                Complete = False
                Exit For
            End Try
        Next
        StatusForm.txtStatus.Text = ""
        If Complete Then
            StatusForm.Action.Text = "Separate by Sub Code Completed!"


            RecordErrors = 0
            StatusForm.Hide()

        Else

        End If

        ' State 1 means open; this covers paths where an exception left the connection open.
        If globalDbs.State = 1 Then globalDbs.Close()

        ' Any failure counted during this or an earlier run on the instance produces the paused
        ' message.
        If counter > 0 Then
            MessageBox.Show("Parse Paused! Please check Error Log!", "Import Data", MessageBoxButtons.OK, MessageBoxIcon.Information)
        Else
            MessageBox.Show("Parse Successful!  ", "Import Data", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End If


        Return 0
    End Function
    ''' <summary>
    ''' Tags IMPORT rows whose description has no row in the Code table as IMPORT-NOCODE, then
    ''' copies this project's tagged rows into the IMPORT-NOCODE table.
    ''' </summary>
    Private Sub ProcessNoCodes(DBS As Connection)


        Dim sql As String
        ' Opened from the DwgDB connection string, not the connection's own string.
        If DBS.State = 0 Then DBS.Open(Skyline_Globals.DwgDB)
        Dim Records As Integer
        Try
            ' The SQL Server form limits tagging to this project's rows with no REFTABLE, while
            ' the other form tags every unmatched row in IMPORT.
            If ConnectionType = TORRAVIO_DataTypes.ConnectionType.SQLServer Then

                sql = "UPDATE  IMPORT SET REFTABLE = 'IMPORT-NOCODE' WHERE ((SELECT  [Code] FROM  [Code] AS Code_1  " &
                " WHERE  (Code = IMPORT.[Desc])) IS NULL) AND (ProjID = " & ProjectID & " AND Reftable is NULL)"
                DBS.Execute(sql, Records)
            Else
                DBS.Execute("UPDATE IMPORT LEFT JOIN Code ON IMPORT.[Desc] = Code.[Code] " &
                        "SET IMPORT.reftable = 'IMPORT-NOCODE' " &
                        "WHERE (((Code.[Code]) Is Null));", Records)

            End If

            ' Copies only this project's tagged rows.
            sql = "INSERT INTO [IMPORT-NOCODE] ([PT],[X],[Y],[Z],[Desc],[IMPORTID],[Projid])" &
              "SELECT [PT],[X],[Y],[Z],[Desc],[IMPORTID],[Projid] FROM [IMPORT] WHERE [IMPORT].[REFTABLE] = 'IMPORT-NOCODE' AND [IMPORT].[Projid] = " & ProjectID & ";"
            ' Records is overwritten here, so the logged count is the number of rows copied, not
            ' the number tagged.
            DBS.Execute(sql, Records)

        Catch Ex As Exception

        End Try
        ' Counts as a failure, so a run with unmatched rows ends with the paused message.
        If Records > 0 Then
            Write_Error_Log("There are " & Records & " records with no Matching Code")
            counter += 1
        End If
        If DBS.State = 1 Then DBS.Close()
    End Sub

    ''' <summary>
    ''' Appends one row to ErrorLog through its own connection. On Error Resume Next means any
    ''' failure is skipped silently, and 1 is always returned.
    ''' </summary>
    Public Function Write_Error_Log(ByRef ErrorDesc As String, Optional ByRef X As Double = 0, Optional ByRef Y As Double = 0) As Integer
        Dim rs As New ADODB.Recordset
        Dim Conn As New ADODB.Connection
        On Error Resume Next
        Dim Sql As String = "select * from [ErrorLog]"
        If Conn.State = 0 Then
            Conn.Open(DwgDB)
        End If
        rs.Open(Sql, Conn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockOptimistic)
        With rs
            .AddNew()
            ' Keeps at most 254 characters of the message.
            .Fields("Error").Value = Left(ErrorDesc, 254)
            .Fields("X").Value = X
            .Fields("Y").Value = Y
            ' Stores the user name from the process environment.
            .Fields("CreatedBy").Value = Environ("Username")
            .Fields("Date_Created").Value = FormatDateTime(Now, DateFormat.GeneralDate)
            .Fields("Projid").Value = ProjectID
            .Update()
        End With
        rs.Close()
        If Conn.State = 1 Then
            Conn.Close()
        End If
        Return 1
    End Function

    ''' <summary>
    ''' Doubles single quotes for use inside a quoted SQL string, e.g. A'B becomes A''B; Nothing is
    ''' returned as is.
    ''' </summary>
    Private Shared Function SqlText(ByVal value As String) As String
        If value Is Nothing Then Return value
        Return value.Replace("'", "''")
    End Function

    ''' <summary>
    ''' Doubles closing brackets for use inside a bracketed SQL name, e.g. a]b becomes a]]b; Nothing
    ''' is returned as is.
    ''' </summary>
    Private Shared Function SqlName(ByVal value As String) As String
        If value Is Nothing Then Return value
        Return value.Replace("]", "]]")
    End Function

    Public Delegate Sub ThreadStart()
End Class
''' <summary>
''' One INSERT job. The caller sets the connection, SQL, code text and project, and MoveData fills
''' Recds and Errors.
''' </summary>
Public Class Sc_dataMove_Cmd
    Public Dbs As Connection
    Public Sql As String = ""
    Public CodeString As String = ""
    Public ProjectId As Long = 0
    Public Recds As Long = 0
    Public Errors As Boolean = False
    Public code As Torravio_Code
End Class
''' <summary>
''' Layer name, description and colour holder with helpers that create, find and read layers in a
''' drawing database.
''' </summary>
Public Class TORRAVIO_Layers
    Private _Name As String = ""
    Private _Description As String = ""
    Private _Color As Color
    Public Property Name() As String
        Get
            Return _Name
        End Get
        Set(ByVal Value As String)
            _Name = Value
        End Set
    End Property
    Public Property Description() As String
        Get
            Return _Description
        End Get
        Set(ByVal Value As String)
            _Description = Value
        End Set
    End Property
    Public Property Color() As Color
        Get
            Return _Color
        End Get
        Set(ByVal Value As Color)
            _Color = Value
        End Set
    End Property

    ''' <summary>
    ''' Returns True both when the layer is added and when it already exists, and False only after
    ''' an exception. Commit runs only when a layer is added; otherwise the Using block disposes the
    ''' transaction without committing.
    ''' </summary>
    Public Function LayerCreate(ByRef oDb As Database, ByRef oTransMan As Autodesk.AutoCAD.DatabaseServices.TransactionManager, ByVal strName As String) As Boolean
        Dim oTrans As Autodesk.AutoCAD.DatabaseServices.Transaction
        Dim bSuccess As Boolean
        oTrans = oTransMan.StartTransaction

        bSuccess = False

        Using oTrans

            Try

                If Not LayerExists(oDb, oTrans, strName) Then

                    Dim oLayerTableRec As New LayerTableRecord
                    oLayerTableRec.Name = strName
                    Dim oLayerTbl As LayerTable = oTransMan.GetObject(oDb.LayerTableId, OpenMode.ForWrite, False)
                    oLayerTbl.Add(oLayerTableRec)
                    oTrans.AddNewlyCreatedDBObject(oLayerTableRec, True)
                    oTrans.Commit()

                End If

                bSuccess = True

            Catch ex As Exception
                MsgBox(ex.Message, vbInformation, "Error in LayerCreate")
            End Try

        End Using

        Return bSuccess

    End Function


    ''' <summary>
    ''' Matches names without regard to case and ignores erased records. On an exception it shows a
    ''' message and returns False.
    ''' </summary>
    Public Function LayerExists(ByRef oDb As Database, ByRef oTrans As Autodesk.AutoCAD.DatabaseServices.Transaction, ByVal strName As String) As Boolean
        Dim oLayerTbl As LayerTable
        Dim oLayerTableRec As LayerTableRecord

        Dim bLayerExists As Boolean
        bLayerExists = False

        Try
            oLayerTbl = oTrans.GetObject(oDb.LayerTableId, OpenMode.ForRead, False)

            For Each oId As ObjectId In oLayerTbl

                oLayerTableRec = oTrans.GetObject(oId, OpenMode.ForWrite)

                If oLayerTableRec.Name.ToUpper.Equals(strName.ToUpper) And Not oLayerTableRec.IsErased Then
                    bLayerExists = True
                    Exit For
                End If

            Next

        Catch ex As Exception
            MsgBox(ex.Message, vbExclamation, "Error in LayerExists")
        End Try

        Return bLayerExists

    End Function

    ''' <summary>
    ''' Reads the name of the drawing's current layer; on an exception it shows a message and
    ''' returns Nothing.
    ''' </summary>
    Public Function GetCurrentLayerName(ByRef oDb As Database, ByRef oTrans As Autodesk.AutoCAD.DatabaseServices.Transaction) As String
        Dim oActiveLayer As LayerTableRecord
        Dim strLayerName As String

        strLayerName = Nothing

        Try
            oActiveLayer = oTrans.GetObject(oDb.Clayer, OpenMode.ForRead)
            strLayerName = oActiveLayer.Name

        Catch ex As Exception
            MsgBox(ex.Message, vbInformation, "Error in GetCurrentLayerName")
        End Try

        Return strLayerName
    End Function

End Class
''' <summary>
''' Every backing field is Shared, so all instances read and write the same values, and the last
''' assignment on any instance is what every instance sees.
''' </summary>
Public Class TORRAVIO_LinearStyle
    Private Shared _name As String = ""
    Private Shared _layer As String = ""
    Private Shared _color As Double = 7
    Private Shared _width As Double = 0.1
    Private Shared _hscale As Double = 1
    Private Shared _hPattern As String = "SOLID"
    Private Shared _minLength As Double = 0.01
    Private Shared _lineType As String = "Continuous"
    Private Shared _hatchAngle As Double = 0
    Private Shared _eraseBoundry As Boolean = False

    Public Property name() As String
        Get
            Return _name
        End Get
        Set(ByVal Value As String)
            _name = Value
        End Set
    End Property
    Public Property layer() As String
        Get
            Return _layer
        End Get
        Set(ByVal Value As String)
            _layer = Value
        End Set
    End Property
    Public Property Color() As Double
        Get
            Return _color
        End Get
        Set(ByVal Value As Double)
            _color = Value
        End Set
    End Property
    Public Property Width() As Double
        Get
            Return _width
        End Get
        Set(ByVal Value As Double)
            _width = Value
        End Set
    End Property
    Public Property Hscale() As Double
        Get
            Return _hscale
        End Get
        Set(ByVal Value As Double)
            _hscale = Value
        End Set
    End Property
    Public Property HPattern() As String
        Get
            Return _hPattern
        End Get
        Set(ByVal Value As String)
            _hPattern = Value
        End Set
    End Property
    Public Property MinLength() As Double
        Get
            Return _minLength
        End Get
        Set(ByVal Value As Double)
            _minLength = Value
        End Set
    End Property
    Public Property LineType() As String
        Get
            Return _lineType
        End Get
        Set(ByVal Value As String)
            _lineType = Value
        End Set
    End Property
    Public Property HatchAngle() As Double
        Get
            Return _hatchAngle
        End Get
        Set(ByVal Value As Double)
            _hatchAngle = Value
        End Set
    End Property
    Public Property EraseBoundry() As Boolean
        Get
            Return _eraseBoundry
        End Get
        Set(ByVal Value As Boolean)
            _eraseBoundry = Value
        End Set
    End Property
End Class
Public Class TORRAVIO_Platform_Utilities

    ''' <summary>
    ''' Switches the active document to model space and asks the user to pick an entity. It returns
    ''' a one-element array holding the picked object and discards the pick point.
    ''' </summary>
    Function GetEntity() As Object()
        Dim pnt(2) As Double
        Dim result(0) As Object
        Dim acadDoc As Autodesk.AutoCAD.Interop.AcadDocument
        Dim acadUtility As Autodesk.AutoCAD.Interop.AcadUtility

        acadDoc = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.GetAcadDocument()

        acadDoc.ActiveSpace = Autodesk.AutoCAD.Interop.Common.AcActiveSpace.acModelSpace
        acadUtility = acadDoc.Utility()
        acadUtility.GetEntity(result(0), pnt, "Select Text Entity:")

        Return result


    End Function

End Class
''' <summary>
''' Three-coordinate point plus latitude and longitude, which start at 0.
''' </summary>
Public Class Torravio_Point
    Private _x As Double
    Private _y As Double
    Private _z As Double
    Private _Lat As Double = 0
    Private _Long As Double = 0

    Public Property x() As Double
        Get
            Return _x
        End Get
        Set(ByVal Value As Double)
            _x = Value
        End Set
    End Property

    Public Property y() As Double
        Get
            Return _y
        End Get
        Set(ByVal Value As Double)
            _y = Value
        End Set
    End Property
    Public Property z() As Double
        Get
            Return _z
        End Get
        Set(ByVal Value As Double)
            _z = Value
        End Set
    End Property

    Public Property latitude() As Double
        Get
            Return _Lat
        End Get
        Set(ByVal Value As Double)
            _Lat = Value
        End Set
    End Property
    Public Property Longitude() As Double
        Get
            Return _Long
        End Get
        Set(ByVal Value As Double)
            _Long = Value
        End Set
    End Property

End Class

Public Class TORRAVIO_Point2d
    Private _x As Double
    Private _y As Double
    Public Property X() As Double
        Get
            Return _x
        End Get
        Set(ByVal Value As Double)
            _x = Value
        End Set
    End Property
    Public Property y() As Double
        Get
            Return _y
        End Get
        Set(ByVal Value As Double)
            _y = Value
        End Set
    End Property
End Class
