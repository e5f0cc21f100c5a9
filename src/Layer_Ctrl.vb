' A user control for picking a drawing layer: a dropdown is filled from the drawing database, and
' the choice is copied into the Layer editor, which raises events when it changes or loses focus.
' When the control's handle is created, LoadLayers opens the shared ADODB connection if it is
' closed, builds a query for layer type 3 in the current project or in unassigned rows, and hands
' it to PopDSlayer. PopDSlayer fills a DataSet table through OleDb and binds it to the dropdown.
' Choosing an entry writes Layer.Text, which fires LayerChanged.
Imports ADODB
Imports System.Data
Imports System.Data.OleDb
Imports Microsoft.Win32
Imports System.Windows.Forms.VisualStyles.VisualStyleElement

Public Class Layer_Ctrl

    Public MAinForm
    Private bs As New BindingSource
    Private oledbAdapterLyrs As OleDbDataAdapter
    Dim ds As New DataSet

    Public Event LayerChanged As EventHandler
    Public Event LayerLeave As EventHandler
    Private DefaultLayer As String = ""

    ''' <summary>
    ''' Text is read from and written to the Layer editor rather than the control itself, so callers
    ''' get the selected layer name.
    ''' </summary>
    Public Overrides Property Text As String
        Get
            Return Layer.Text
        End Get
        Set(value As String)
            Layer.Text = value
        End Set
    End Property

    Public Property DefaultLayerName As String
        Get
            Return DefaultLayer
        End Get
        Set(value As String)
            DefaultLayer = value
        End Set
    End Property

    Public Sub LoadLayers()
        Try
            If globalDbs.State = ADODB.ObjectStateEnum.adStateClosed Then globalDbs.Open(DwgDB)
            ' ProjectID goes through Val and CStr, so a non-numeric value becomes 0. Rows whose
            ' ProjID is null or 0 are listed for every project.
            Dim sql As String = "Select LayerName , Layerdesc as Description, LayerLType as LineType from layer where layertype = 3 and ((((layer.ProjID)=" & CStr(Val(ProjectID)) & " )) OR (((layer.ProjID) Is Null)) OR (((layer.ProjID)=0)))"
            PopDSlayer("layer", sql)
        Catch ex As Exception
            ' The message is shown only when a database path is set. In either case an open
            ' connection is closed, so the next call reopens it.
            If DwgDB <> "" Then MsgBox(ex.Message)
            If globalDbs.State = ADODB.ObjectStateEnum.adStateOpen Then globalDbs.Close()
        End Try
    End Sub

    Private Function GetLayerSQL(Optional Prjid As Long = 0) As String
        Dim sql As String
        Try
            Dim reg2 As RegistryKey = Microsoft.Win32.Registry.CurrentUser.OpenSubKey("SOFTWARE\VB and VBA Program Settings\AlignDB.NET\", False)
            sql = reg2.GetValue("LayerSQL", "Select LayerName , Layerdesc as Description, LayerLType as LineType from layer where layertype > 0 and (((layer.ProjID)=" & CStr(Val(ProjectID)) & " )) OR (((layer.ProjID) Is Null)) OR (((layer.ProjID)=0))")
        Catch ex As Exception
            sql = "Select LayerName , Layerdesc as Description, LayerLType as LineType from layer where layertype > 0 and (((layer.ProjID)=" & CStr(Val(ProjectID)) & " )) OR (((layer.ProjID) Is Null)) OR (((layer.ProjID)=0))"
        End Try
        Return sql
    End Function

    Private Sub PopDSlayer(tbl As String, sql As String)

        If DwgDB = "" Then Exit Sub
        Try
            ' Existing rows are cleared before Fill so that a reload does not add the same layers
            ' again. Errors during the clear are ignored.
            If ds.Tables("layer") IsNot Nothing Then
                ds.Tables("layer").Clear()
            End If
        Catch ex As Exception
        End Try
        Try
            oledbAdapterLyrs = New OleDbDataAdapter(sql, DwgDB)
            oledbAdapterLyrs.Fill(ds, tbl)
            bs.DataSource = ds.Tables("layer")
            ' The dropdown's data source and members are set only when at least one row was
            ' returned.
            If bs.Count > 0 Then
                CbLayer.Properties.DataSource = bs
                CbLayer.Properties.DisplayMember = "LayerName"
                CbLayer.Properties.ValueMember = "LayerName"
            End If
        Catch ex As Exception
            MsgBox(ex.Message)

        End Try
    End Sub

    Private Sub CbLayer_EditValueChanged(sender As Object, e As EventArgs) Handles CbLayer.EditValueChanged
        Try
            ' Empty text or the text "[EditValue is null]" means nothing is chosen, so
            ' DefaultLayerName is used instead.
            If CbLayer.Text = "" Or CbLayer.Text = "[EditValue is null]" Then
                Layer.Text = DefaultLayer
            Else
                Layer.Text = CbLayer.Text
            End If
        Catch ex As Exception

        End Try
    End Sub

    Private Sub Layer_EditValueChanged(sender As Object, e As EventArgs) Handles Layer.EditValueChanged
        Try
            RaiseEvent LayerChanged(sender, e)
        Catch ex As Exception

        End Try
    End Sub

    Private Sub BSD_layer_ControlX_HandleCreated(sender As Object, e As EventArgs) Handles Me.HandleCreated
        Try
            Me.LoadLayers()
        Catch ex As Exception

        End Try
    End Sub

    Private Sub Bsd_LayerDropDown_Resize(sender As Object, e As EventArgs) Handles Me.Resize
        Try
            If Me.Width > 0 And Me.Height > 0 Then
                ' 34 pixels on the right are kept for the new-layer button, which sits 4 pixels
                ' after the dropdown. For example, a width of 200 gives a dropdown of 166 and a
                ' Layer width of 150.
                CbLayer.Width = Me.Width - 34
                CbLayer.Height = Me.Height
                Layer.Width = CbLayer.Width - 16
                Layer.Height = CbLayer.Height
                CmdNewlayer.Left = CbLayer.Left + CbLayer.Width + 4
                CmdNewlayer.Height = CbLayer.Height
            End If
        Catch ex As Exception

        End Try
    End Sub

    Private Sub Layer_Leave(sender As Object, e As EventArgs) Handles Layer.Leave
        Try
            RaiseEvent LayerLeave(sender, e)
        Catch ex As Exception

        End Try
    End Sub

    Private Sub CmdNewlayer_Click(sender As Object, e As EventArgs) Handles CmdNewlayer.Click
        Try
            ' The cast throws if the parent form is not SkylineMain, and that exception is
            ' swallowed after bCreateLayer has already been set.
            bCreateLayer = True
            Dim sm As SkylineMain = CType(Me.ParentForm, SkylineMain)
            sm.navMain.SelectedPageIndex = 1
            sm.navProject.SelectedPageIndex = 2
        Catch ex As Exception

        End Try
    End Sub

End Class
