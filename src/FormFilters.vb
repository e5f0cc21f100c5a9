' Lists the points of the current alignment in a grid. The user can select rows and set their
' StaDisplay value to on or off, and can narrow the list to type-0 points whose DefAngle lies
' between two entered bounds. PopulateList rebuilds the grid from a fresh query each time it is
' called. toggleStaDisplay writes through the shared ADODB connection globalDbs, opening it when
' closed and closing it again before returning. The filter button's caption records whether the
' filter is applied. If Mainform is set, it is shown again when this form closes.
Imports System.Data.OleDb
Imports ADODB
Imports DevExpress.XtraGrid.Views.Base
Imports DevExpress.Utils


Public Class FormFilters
    Public Mainform As Object

    Private Sub FormFilters_FormClosed(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        ' Any exception raised while showing Mainform is caught, so closing this form never fails.
        Try

            If Not IsNothing(Mainform) Then
                Mainform.show()
            End If

        Catch ex As Exception

        End Try
    End Sub
    Private Sub FormFilters_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        BSD_Form_support.SetFormTransparentcy(Me)
        ' An empty suffix lists every point of alignID, with no filter.
        Dim whereStr As String = ""
        PopulateList(whereStr)
        BSD_Settings.FormGetSettings(Me)
    End Sub
    ''' <summary>
    ''' whereStr is appended verbatim after the AID condition, so it must be empty or begin with "
    ''' AND".
    ''' </summary>
    Private Sub PopulateList(ByVal whereStr As String)

        ' Clearing the columns lets the grid rebuild them from the new DataTable.
        GridView1.Columns.Clear()

        Dim sSQL As String
        sSQL = "select Distinct [PID], [Station], [Desc], [StaDisplay], [Type],  [DefAngle], [Offset] from Point where [AID] =" & alignID & whereStr

        If globalDbs.State = ADODB.ObjectStateEnum.adStateClosed Then
            globalDbs.Open(DwgDB, "", "", ADODB.ConnectOptionEnum.adConnectUnspecified)
        End If
        ' Fill runs the query on its own OleDb connection built from the DwgDB string.
        Dim da As New OleDbDataAdapter(sSQL, DwgDB)
        Dim dt As New DataTable
        da.Fill(dt)
        GridControl1.DataSource = dt
        If globalDbs.State = ADODB.ObjectStateEnum.adStateOpen Then
            globalDbs.Close()
        End If
    End Sub

    Private Sub DisplayOnToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DisplayOnToolStripMenuItem.Click
        toggleStaDisplay(1)
    End Sub
    Private Sub DiplayOffToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DiplayOffToolStripMenuItem.Click
        toggleStaDisplay(0)
    End Sub
    ''' <summary>
    ''' Val is 1 from the on menu item or 0 from the off menu item. Each selected row is changed in
    ''' the grid and also in the Point table.
    ''' </summary>
    Private Sub toggleStaDisplay(ByVal Val As Short)

        Dim rec As ADODB.Recordset
        rec = New ADODB.Recordset
        Dim sSQL As String


        If globalDbs.State = ADODB.ObjectStateEnum.adStateClosed Then
            globalDbs.Open(DwgDB, "", "", ADODB.ConnectOptionEnum.adConnectUnspecified)
        End If
        Dim i As Long
        If GridView1.SelectedRowsCount = 0 Then
            MsgBox("Please select a record to operate!", vbApplicationModal)
            ' The connection is closed before the early exit so it is not left open.
            If globalDbs.State = ADODB.ObjectStateEnum.adStateOpen Then
                globalDbs.Close()
            End If
            Exit Sub
        End If

        ' Held so a grid sorted or filtered on StaDisplay keeps each selected handle on its row.
        GridView1.BeginDataUpdate()
        For Each i In GridView1.GetSelectedRows

            ' For example, alignID 5 and PID 12 give "where ([AID] =5) and  pid = 12". The loop
            ' below then sets Val on every matching record.
            sSQL = "select [StaDisplay] from [Point] where ([AID] =" & alignID & ") and  pid = " & GridView1.GetRowCellValue(i, "PID")
            GridView1.SetRowCellValue(i, "StaDisplay", Val)

            ' A dynamic cursor with optimistic locking makes the recordset updatable. rec is
            ' closed after each row so it can be reopened for the next one.
            rec.Open(sSQL, globalDbs, ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockOptimistic)
            Do While Not rec.EOF
                rec.Fields("StaDisplay").Value = Val
                rec.Update()
                rec.MoveNext()
            Loop
            rec.Close()
        Next
        GridView1.EndDataUpdate()
        If globalDbs.State = ADODB.ObjectStateEnum.adStateOpen Then
            globalDbs.Close()
        End If
    End Sub
    Private Sub SelectALLToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SelectALLToolStripMenuItem.Click
        GridView1.SelectAll()
    End Sub
    Private Sub DeselectALLToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DeselectALLToolStripMenuItem.Click
        Dim i As Integer
        ' GetSelectedRows returns an array up front, so unselecting rows inside the loop does not
        ' change what is being iterated.
        For Each i In GridView1.GetSelectedRows()

            GridView1.UnselectRow(i)
        Next
    End Sub
    Private Sub cmdDone_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdDone.Click
        Me.Close()
    End Sub

    Private Sub cmdDeffilter_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdDeffilter.Click
        Dim sSQL As String
        If cmdDeffilter.Text = "Apply Filter" Then
            Dim d1, d2 As Double
            ' Both bounds must parse, otherwise nothing changes.
            If Not Double.TryParse(TeDef1.Text, d1) OrElse Not Double.TryParse(TeDef2.Text, d2) Then
                MsgBox("Please enter numeric angle values!", vbApplicationModal)
                Exit Sub
            End If
            ' TeDef1 is the exclusive upper bound and TeDef2 the exclusive lower bound. For
            ' example, 30 and 10 keep angles strictly between them, and if d1 ≤ d2 no rows match.
            ' The invariant culture keeps "." as the decimal separator, as in 12.5.
            sSQL = " AND ((Point.DefAngle)< " & d1.ToString(System.Globalization.CultureInfo.InvariantCulture) & " AND (Point.DefAngle)>" & d2.ToString(System.Globalization.CultureInfo.InvariantCulture) & ") AND ([TYPE] = 0)"

            PopulateList(sSQL)
            ' The caption changes only after PopulateList returns, so a failed query leaves the
            ' button showing "Apply Filter".
            cmdDeffilter.Text = "Remove Filter"
        Else
            cmdDeffilter.Text = "Apply Filter"
            PopulateList("")
        End If

    End Sub
    Private Sub FormFilters_ResizeEnd(sender As Object, e As EventArgs) Handles Me.ResizeEnd
        BSD_Settings.Form_ResizeEnd(Me)
    End Sub
End Class
