' Edits one band row's label settings: the field shown, its prefix and suffix, underline, circle
' and circle layer, text style and bubble radius. On Load or VisibleChanged the control reads its
' Tag. Tags containing "Owner" fill the description list with fixed field names and read the
' PropertyBand settings. Any other tag fills the list from the Wetlands column names and reads the
' EnvBand settings. When any editor or the control loses focus, every value is written back under
' the same band and row keys, and nothing runs while DwgDB is empty.
Imports ADODB
Imports System.Data.OleDb

Public Class OwnershipEnvirDataRow_Ctrl

    ''' <summary>
    ''' Every read and write goes through this settings object, using application "AlignmentDB", a
    ''' band section, and a key built from a setting name plus the row digit.
    ''' </summary>
    Dim Us As New TORRAVIO_Settings

    ''' <summary>
    ''' Saves all eight values whichever editor lost focus, so the band's keys for this row are
    ''' always written as a complete set.
    ''' </summary>
    Private Sub SaveRow(ByVal sender As Object, ByVal e As EventArgs) Handles CbDescription.Leave, TbPrefix.Leave, TbSuffix.Leave, cbOwnerEnvTextStyle.Leave, CbCircle.Leave, Cbunderline.Leave, CbCircleLayer.Leave, Me.Leave

        If DwgDB = "" Then Exit Sub
        If Me.Tag = "" Then
            MsgBox("Tag for Control " & Me.Name & " not Set! ", MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, "No Save!")
            Exit Sub
        End If

        ' The first character of Tag is the row and the rest is the band type. For example, Tag
        ' "2Owner" gives r = "2" and type "Owner", so keys become "Line2", "Prefix2" and so on.
        ' Only one character is taken, so rows are limited to a single digit.
        Dim r As String = Me.Tag.ToString.Substring(0, 1) 'iterator
        Dim [type] As String = Me.Tag.ToString.Substring(1) 'iterator

        ' The comparison here is exact, and any other remainder, including an empty one from a
        ' one-character tag, saves to EnvBand.
        If [type] = "Owner" Then

            Us.SaveSettings("AlignmentDB", "PropertyBand", "Line" & r, CbDescription.Text)                 'Line1
            Us.SaveSettings("AlignmentDB", "PropertyBand", "LayerCircle" & r, CbCircleLayer.Text)                 'Line1
            Us.SaveSettings("AlignmentDB", "PropertyBand", "Circle" & r, CbCircle.Checked)                 'Line1
            Us.SaveSettings("AlignmentDB", "PropertyBand", "Prefix" & r, TbPrefix.Text)                   'Prefix1
            Us.SaveSettings("AlignmentDB", "PropertyBand", "Suffix" & r, TbSuffix.Text)                   'Suffix1
            Us.SaveSettings("AlignmentDB", "PropertyBand", "Underline" & r, Cbunderline.Checked)     'Underline1
            ' The stored text style is the lookup's EditValue, which is the TSYMID set as
            ' ValueMember in PopTextStyle. The two bands use different key names:
            ' OwnershipTextStyle and EnvTextStyle.
            Us.SaveSettings("AlignmentDB", "PropertyBand", "OwnershipTextStyle" & r, cbOwnerEnvTextStyle.EditValue)
            Us.SaveSettings("AlignmentDB", "PropertyBand", "BubbleRadius" & r, SpBubbleradius.Text)

        Else
            Us.SaveSettings("AlignmentDB", "EnvBand", "Line" & r, CbDescription.Text)                           'Line1
            Us.SaveSettings("AlignmentDB", "EnvBand", "LayerCircle" & r, CbCircleLayer.Text)                 'Line1
            Us.SaveSettings("AlignmentDB", "EnvBand", "Circle" & r, CbCircle.Checked)                 'Line1
            Us.SaveSettings("AlignmentDB", "EnvBand", "Prefix" & r, TbPrefix.Text)                              'Prefix1
            Us.SaveSettings("AlignmentDB", "EnvBand", "Suffix" & r, TbSuffix.Text)                              'Suffix1
            Us.SaveSettings("AlignmentDB", "EnvBand", "Underline" & r, Cbunderline.Checked)                     'Underline1
            Us.SaveSettings("AlignmentDB", "EnvBand", "EnvTextStyle" & r, cbOwnerEnvTextStyle.EditValue)
            Us.SaveSettings("AlignmentDB", "EnvBand", "BubbleRadius" & r, SpBubbleradius.Text)

        End If

        ' State 1 is the ADODB open state, so the shared connection is closed only if it is still
        ' open.
        If globalDbs.State = 1 Then globalDbs.Close()
    End Sub

    ''' <summary>
    ''' Reads the owner row from PropertyBand. GetSettings returns the given default for any missing
    ''' key, for example "OwnerBandCircle" for the circle layer and 0.09 for the bubble radius.
    ''' </summary>
    Private Sub GetRowData()
        If DwgDB = "" Then Exit Sub
        If Me.Tag = "" Then
            MsgBox("Tag for Control " & Me.Name & " not Set! ", MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, "Oops")
            Exit Sub
        End If
        Try

            CbDescription.Text = Us.GetSettings("AlignmentDB", "PropertyBand", "Line" & Me.Tag.ToString.Substring(0, 1), "<Blank>")

            ' Any stored description shorter than two characters, such as "" or "X", is shown as
            ' "<Blank>".
            If CbDescription.Text.Length < 2 Then CbDescription.Text = "<Blank>"

            Cbunderline.Checked = Us.GetSettings("AlignmentDB", "PropertyBand", "Underline" & Me.Tag.ToString.Substring(0, 1), False)
            TbPrefix.Text = Us.GetSettings("AlignmentDB", "PropertyBand", "Prefix" & Me.Tag.ToString.Substring(0, 1), "")
            TbSuffix.Text = Us.GetSettings("AlignmentDB", "PropertyBand", "Suffix" & Me.Tag.ToString.Substring(0, 1), "")
            CbCircleLayer.Text = Us.GetSettings("AlignmentDB", "PropertyBand", "LayerCircle" & Me.Tag.ToString.Substring(0, 1), "OwnerBandCircle")
            CbCircle.Checked = Us.GetSettings("AlignmentDB", "PropertyBand", "Circle" & Me.Tag.ToString.Substring(0, 1), False)
            cbOwnerEnvTextStyle.EditValue = Us.GetSettings("AlignmentDB", "PropertyBand", "OwnershipTextStyle" & Me.Tag.ToString.Substring(0, 1), -1)
            SpBubbleradius.Text = Us.GetSettings("AlignmentDB", "PropertyBand", "BubbleRadius" & Me.Tag.ToString.Substring(0, 1), 0.09)
        Catch ex As Exception
            ' A failure at any field leaves that field and the ones after it with their previous
            ' values. The message reports only the row digit.
            MsgBox("Error getting datarow " & Me.Tag.ToString.Substring(0, 1))
        End Try
        If globalDbs.State = 1 Then globalDbs.Close()
    End Sub

    ''' <summary>
    ''' Mirrors GetRowData but reads EnvBand, uses the EnvTextStyle key and defaults the circle
    ''' layer to "EnvironmentalBandCircle". Unlike GetRowData, it does not close globalDbs
    ''' afterwards.
    ''' </summary>
    Private Sub GetEnvRowData()
        If DwgDB = "" Then Exit Sub
        If Me.Tag = "" Then
            MsgBox("Tag for Control " & Me.Name & " not Set! ", MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, "Oops")
            Exit Sub
        End If
        Try

            CbDescription.Text = Us.GetSettings("AlignmentDB", "EnvBand", "Line" & Me.Tag.ToString.Substring(0, 1), "<Blank>")

            If CbDescription.Text.Length < 2 Then CbDescription.Text = "<Blank>"

            Cbunderline.Checked = Us.GetSettings("AlignmentDB", "EnvBand", "Underline" & Me.Tag.ToString.Substring(0, 1), False)
            TbPrefix.Text = Us.GetSettings("AlignmentDB", "EnvBand", "Prefix" & Me.Tag.ToString.Substring(0, 1), "")
            TbSuffix.Text = Us.GetSettings("AlignmentDB", "EnvBand", "Suffix" & Me.Tag.ToString.Substring(0, 1), "")
            CbCircleLayer.Text = Us.GetSettings("AlignmentDB", "EnvBand", "LayerCircle" & Me.Tag.ToString.Substring(0, 1), "EnvironmentalBandCircle")

            CbCircle.Checked = Us.GetSettings("AlignmentDB", "EnvBand", "Circle" & Me.Tag.ToString.Substring(0, 1), False)

            cbOwnerEnvTextStyle.EditValue = Us.GetSettings("AlignmentDB", "EnvBand", "EnvTextStyle" & Me.Tag.ToString.Substring(0, 1), -1)
            SpBubbleradius.Text = Us.GetSettings("AlignmentDB", "EnvBand", "BubbleRadius" & Me.Tag.ToString.Substring(0, 1), 0.09)
        Catch ex As Exception
            MsgBox("Error getting datarow " & Me.Tag.ToString.Substring(0, 1))
        End Try

    End Sub

    ''' <summary>
    ''' This runs on Load and on every VisibleChanged, so the lists and row values are reloaded each
    ''' time the row is shown or hidden. Errors are shown in a message box.
    ''' </summary>
    Private Sub TORRAVIO_OwnerShipdataRow_Ctrl_HandleCreated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load, Me.VisibleChanged
        ' Skips loading in the designer, where there is no drawing database to read.
        If Me.DesignMode Then Exit Sub
        If DwgDB = "" Then Exit Sub
        Try
            If Me.Tag Is Nothing Then Exit Sub
            ' Contains is used here, so "Owner" anywhere in the tag selects the owner lists. Each
            ' description list is refilled before the row values are read, and the saved style id
            ' is assigned before PopTextStyle rebuilds the lookup's data source.
            If Me.Tag.ToString.Contains("Owner") Then
                LoadOwnerDescription()
                GetRowData()
            Else
                LoadEnvDescription()
                GetEnvRowData()
            End If
            ' Exceptions from PopTextStyle, including a failed connection open, are caught here
            ' and shown as a message.
            PopTextStyle() 'Populate the TextStyle
            CbCircleLayer.LoadLayers()
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' A fixed list of field names. "&lt;Blank&gt;" comes first so a row can be cleared, and
    ''' combined entries such as "City,State" are offered as single choices.
    ''' </summary>
    Private Sub LoadOwnerDescription()
        'Get list of all columns in table
        CbDescription.Properties.Items.Clear()
        CbDescription.Properties.Items.Add("<Blank>")  'Blank variable to clear Line1
        CbDescription.Properties.Items.Add("ParcelNo")
        CbDescription.Properties.Items.Add("OwnerName")
        CbDescription.Properties.Items.Add("LinkedDoc")
        CbDescription.Properties.Items.Add("LinkField")
        CbDescription.Properties.Items.Add("Area")
        CbDescription.Properties.Items.Add("ExtraDesc")
        CbDescription.Properties.Items.Add("County")
        CbDescription.Properties.Items.Add("State")
        CbDescription.Properties.Items.Add("City")
        CbDescription.Properties.Items.Add("Section")
        CbDescription.Properties.Items.Add("Township")
        CbDescription.Properties.Items.Add("Range")
        CbDescription.Properties.Items.Add("City,State")
        CbDescription.Properties.Items.Add("Section,Township,Range")
        CbDescription.Properties.Items.Add("County,State")
        CbDescription.Properties.Items.Add("Volume,Page")
        CbDescription.Properties.Items.Add("Survey,Abstract")
        CbDescription.Properties.Items.Add("Roddage")
        CbDescription.Properties.Items.Add("Slope Roddage")
        CbDescription.Properties.Items.Add("Linear Distance")
        CbDescription.Properties.Items.Add("Slope Distance")
    End Sub

    ''' <summary>
    ''' Builds the list from the column names of the Wetlands table rather than from fixed names.
    ''' Only one row is requested, because just the field collection is used.
    ''' </summary>
    Private Sub LoadEnvDescription()
        'Get list of all columns in table
        Dim dbs As Connection = New ConnectionClass
        Dim rstField As Recordset = New RecordsetClass
        Dim dt As New DataTable()

        Try
            CbDescription.Properties.Items.Clear()
            CbDescription.Properties.Items.Add("<Blank>")  'Blank variable to clear Line1
            ' A new connection is always closed at this point, so this always opens it with DwgDB
            ' as the connection string.
            If dbs.State = ADODB.ObjectStateEnum.adStateClosed Then dbs.Open(DwgDB)
            rstField.Open("Select top 1 * From Wetlands", dbs, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockOptimistic)
            For Each fld As ADODB.Field In rstField.Fields()
                ' Identifier columns are compared in upper case so that any casing is skipped, and
                ' every other column name becomes a choice.
                If fld.Name.ToUpper = "WETLANDID" Or fld.Name.ToUpper = "PROJID" Or fld.Name.ToUpper = "SQLWETLANDID" Or fld.Name.ToUpper = "CATNUM" Then
                Else : CbDescription.Properties.Items.Add(fld.Name)
                End If
            Next
            rstField.Close()
        Catch ex As Exception
            ' On error the list keeps "<Blank>" plus any names added before the failure.
            MsgBox(ex.Message)
        End Try
        ' Runs after the Try block, so the local connection is closed whether or not reading
        ' succeeded.
        If dbs.State = ADODB.ObjectStateEnum.adStateOpen Then dbs.Close()

    End Sub

    ''' <summary>
    ''' The connection is opened outside the Try, so an open failure skips the Finally and reaches
    ''' the caller. The load handler catches it, but the refresh button does not.
    ''' </summary>
    Private Sub PopTextStyle()
        'Populate the lookupedit for text style

        Dim dbs As Connection = New ConnectionClass
        If dbs.State = ADODB.ObjectStateEnum.adStateClosed Then dbs.Open(DwgDB)
        Dim rstField As Recordset = New RecordsetClass
        Try

        ' Selects styles for the current ProjectID or shared ones (ProjId 0 or Null) with Class 0
        ' or Null, sorted by name. Height is Heightacad unless that is 0, in which case height is
        ' used. For example, Heightacad 0 and height 2.5 give 2.5.
        Dim sSQL As String = "SELECT TSYMID, Name , IIF([Heightacad] = 0,[height],[heightacad]) As Height, Angle FROM Tsymtable WHERE ((Tsymtable.[ProjId]= " & ProjectID & " Or Tsymtable.[ProjId]=0 OR Tsymtable.[ProjId] Is Null) And (Tsymtable.Class = 0 or Tsymtable.Class is Null)) ORDER BY Tsymtable.[Name]"
        ' SQL Server has no IIF in this form, so the same query is rebuilt with CASE.
        If ConnectionType = TORRAVIO_DataTypes.ConnectionType.SQLServer Then sSQL = "SELECT TSYMID, Name , CASE [Heightacad] WHEN 0 THEN [height] ELSE heightacad END as Height, Angle FROM Tsymtable WHERE ((Tsymtable.[ProjId]= " & ProjectID & " Or Tsymtable.[ProjId]=0 OR Tsymtable.[ProjId] Is Null) And (Tsymtable.Class = 0 or Tsymtable.Class is Null)) ORDER BY Tsymtable.[Name]"

        ' A keyset cursor reports a real RecordCount, which the next check depends on.
        rstField.Open(sSQL, dbs, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockBatchOptimistic)

        ' The data source is cleared first, so an empty result leaves the lookup with no styles.
        cbOwnerEnvTextStyle.Properties.DataSource = Nothing
        If rstField.RecordCount > 0 Then
            Dim da As OleDbDataAdapter = New OleDbDataAdapter
            Dim dt As New DataTable
            ' Copies the ADODB recordset rows into a DataTable so the lookup can bind to it.
            da.Fill(dt, rstField)
            cbOwnerEnvTextStyle.Properties.DataSource = dt
            cbOwnerEnvTextStyle.Properties.DisplayMember = "Name"
            cbOwnerEnvTextStyle.Properties.ValueMember = "TSYMID"
            cbOwnerEnvTextStyle.Properties.BestFitMode = DevExpress.XtraEditors.Controls.BestFitMode.BestFitResizePopup

            ' Shows only the Name, Height and Angle columns with captions and hides any others,
            ' such as TSYMID, which still serves as the value member.
            For C As Int16 = 0 To cbOwnerEnvTextStyle.Properties.Columns.Count - 1
                Select Case cbOwnerEnvTextStyle.Properties.Columns(C).FieldName.ToLower
                    Case "name"
                        cbOwnerEnvTextStyle.Properties.Columns(C).Visible = True
                        cbOwnerEnvTextStyle.Properties.Columns(C).Caption = "Name"
                    Case "height"
                        cbOwnerEnvTextStyle.Properties.Columns(C).Visible = True
                        cbOwnerEnvTextStyle.Properties.Columns(C).Caption = "Height"
                    Case "angle"
                        cbOwnerEnvTextStyle.Properties.Columns(C).Visible = True
                        cbOwnerEnvTextStyle.Properties.Columns(C).Caption = "Angle"
                    Case Else
                        cbOwnerEnvTextStyle.Properties.Columns(C).Visible = False
                End Select
            Next
        End If
        Finally
            ' Closes the recordset and the connection whether the query and binding succeeded or
            ' threw.
            If rstField.State = ADODB.ObjectStateEnum.adStateOpen Then rstField.Close()

            If dbs.State = ADODB.ObjectStateEnum.adStateOpen Then dbs.Close()
        End Try
    End Sub

    ''' <summary>
    ''' Reloads only the text style list, leaving the row's other values untouched.
    ''' </summary>
    Private Sub btnRefresh_Click(sender As Object, e As EventArgs) Handles btnRefresh.Click
        PopTextStyle()
    End Sub
End Class
