Imports Autodesk.AutoCAD.Colors

Public Class frmLayersFromDWG


    Public MainForm As Object

    Dim olstLayer As List(Of BSD_Layers)
    Dim lstLayerDesc As List(Of String)
    Dim lstLayerColor As List(Of Color)

    Private Sub frmLayersFromDWG_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load

        SetFormTransparentcy(Me)

        loadDWGLayers()
        ' Must run after loadDWGLayers, since it filters the drawing list against the database
        ' list.
        loadDBLayers()

    End Sub


    Private Sub loadDBLayers()

        Dim adors As ADODB.Recordset = New ADODB.Recordset
        Dim sqlstr As String

        ' New rows are saved with LayerType 0, so they fall inside this filter and appear here
        ' after saving.
        sqlstr = "select  [LayerName] from [Layer] where [LayerType] < 3 order by [LayerName]"

        Try

            If lstDbXingLayers.Items.Count > 0 Then
                For k = lstDbXingLayers.ItemCount - 1 To 0 Step -1
                    lstDbXingLayers.Items.RemoveAt(k)
                Next
            End If

            If globalDbs.State = 0 Then
                globalDbs.Open(DwgDB)
            End If

            ' Keyset cursor (1) with optimistic lock (3); a keyset cursor reports a real
            ' RecordCount.
            adors.Open(sqlstr, globalDbs, 1, 3)
            If adors.RecordCount > 0 Then

                adors.MoveFirst()

                Do While Not adors.EOF
                    lstDbXingLayers.Items.Add(adors.Fields(0).Value)
                    adors.MoveNext()
                Loop
            End If

            adors.Close()

            'now remove possiibe dups
            RemoveDupXingLayers()

        Catch ex As Exception
            MsgBox(ex.Message)
        End Try

    End Sub


#Region "AutoCAD layers"


    Private Sub loadDWGLayers()

        lstLayerDesc = New List(Of String)
        lstLayerColor = New List(Of Color)

        Try
            olstLayer = getDWGlayerlist()
            Dim z As Integer = olstLayer.Count - 1
            For n = 0 To z
                ' Layer 0 is skipped before any of the three lists is filled, which keeps their
                ' indexes aligned.
                If olstLayer(n).Name = "0" Then Continue For
                lstXingLayers.Items.Add(olstLayer(n).Name)
                ' An empty description falls back to the layer name, so "Use layer description"
                ' never saves a blank.
                If olstLayer(n).Description = "" Then olstLayer(n).Description = olstLayer(n).Name
                lstLayerDesc.Add(olstLayer(n).Description)
                lstLayerColor.Add(olstLayer(n).Color)
            Next

        Catch ex As Exception
            MsgBox(ex.Message)
        End Try

    End Sub


#End Region

    Private Sub RemoveDupXingLayers()

        ' remove duplicates from the lstDbxingLayers collection

        Dim xLayer As String

        Try
            'see if dest xing collection has anything
            If lstXingLayers.Items.Count < 1 Then Exit Sub

            'interate thru each dest xing layer, for each one
            'see if it is part of the incoming list.
            'if so remove it.

            For n = lstXingLayers.Items.Count - 1 To 0 Step -1

                xLayer = lstXingLayers.Items(n).Value
                For k = 0 To lstDbXingLayers.Items.Count - 1
                    ' The comparison ignores case, so it still matches names that were stored
                    ' upper-cased.
                    If UCase(xLayer) = UCase(lstDbXingLayers.Items(k)) Then
                        ' The checklist, lstLayerDesc and lstLayerColor are parallel by index, so
                        ' a match is removed from all three at once. The backward loop keeps the
                        ' unvisited indexes stable.
                        lstXingLayers.Items.RemoveAt(n)
                        lstLayerDesc.RemoveAt(n)
                        lstLayerColor.RemoveAt(n)
                        Exit For
                    End If
                Next
            Next

            btnAdd.Enabled = lstXingLayers.Items.Count > 0

        Catch ex As Exception
            MsgBox(ex.Message)
        End Try

    End Sub

    Private Sub btnAdd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAdd.Click

        Try

            Dim lRet As Boolean
            Dim layERR As String
            Dim layDesc As String
            Dim layerColor As Color

            ' Walks downward because each insert reloads the database list. That reload strips the
            ' added layer from the checklist and both parallel lists at index n, while lower
            ' indexes stay valid.
            For n = lstXingLayers.ItemCount - 1 To 0 Step -1
                If lstXingLayers.GetItemChecked(n) Then
                    layERR = lstXingLayers.Items(n).Value.ToString()
                    layDesc = lstLayerDesc(n).ToString()
                    layerColor = lstLayerColor(n)

                    If radioDesc.SelectedIndex = 0 Then
                        lRet = AddNewXingLayerfromDWG(layERR, layDesc, layerColor, chkUCase.EditValue)
                    ElseIf radioDesc.SelectedIndex = 1 Then
                        lRet = AddNewXingLayerfromDWG(layERR, layERR, layerColor, chkUCase.EditValue)
                    Else
                        'force override description
                        lRet = AddNewXingLayerfromDWG(layERR, txtDescription.Text, layerColor, chkUCase.EditValue)

                    End If
                End If
            Next

        Catch ex As Exception
            MsgBox(ex.Message)
        End Try

    End Sub

    Private Function AddNewXingLayerfromDWG(ByVal layerName As String, ByVal layerDesc As String, ByVal layercolor As Color, bUppercase As Boolean) As Boolean

        Dim sqlStr As String
        Dim adoRs_r As ADODB.Recordset = New ADODB.Recordset

        Try

            ' Upper-casing also applies to the override text.
            If bUppercase Then
                layerName = UCase(layerName)
                layerDesc = UCase(layerDesc)
            End If

            sqlStr = "Select * from [Layer]"

1:
            If globalDbs.State = 0 Then
                globalDbs.Open(DwgDB)
            End If

2:
            adoRs_r.Open(sqlStr, globalDbs, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockOptimistic)

3:
            adoRs_r.AddNew()
            adoRs_r.Fields("LayerName").Value = layerName
            adoRs_r.Fields("LayerDesc").Value = layerDesc
            adoRs_r.Fields("LayerType").Value = 0
            adoRs_r.Fields("LayerLType").Value = "Xing"
            adoRs_r.Fields("LayerColor").Value = layercolor.ColorIndex.ToString()

            ' projid is set only outside seed-default mode and only for a positive project;
            ' otherwise it is left unset.
            If Not SeedDefaultCheck Then
                If ProjectID > 0 Then
                    adoRs_r.Fields("projid").Value = ProjectID
                End If
            End If

4:
            adoRs_r.Update()
            adoRs_r.MoveLast()
            adoRs_r.Close()

            loadDBLayers()

            Return True

        Catch ex As Exception
            MsgBox(ex.Message)
            If adoRs_r.State <> ADODB.ObjectStateEnum.adStateClosed Then
                If adoRs_r.EditMode <> ADODB.EditModeEnum.adEditNone Then adoRs_r.CancelUpdate()
                adoRs_r.Close()
            End If
            Return False
        End Try

    End Function

    Private Sub radioDesc_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles radioDesc.SelectedIndexChanged

        If radioDesc.SelectedIndex = 2 Then
            txtDescription.Enabled = True
        Else
            txtDescription.Enabled = False
        End If

    End Sub

    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click

        Try
            'after all done, call main to refresh grids if it is loaded
            If IsNothing(MainForm) = False Then
                ' Late-bound call, so MainForm must expose loadLayerGrids at run time.
                MainForm.loadLayerGrids()
            End If

            Me.Close()

        Catch ex As Exception
            MsgBox(ex.Message)
        End Try

    End Sub

End Class
