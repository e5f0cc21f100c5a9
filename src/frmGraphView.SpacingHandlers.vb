' Derives graph axis settings from a data range and offers lock, navigation and change-tracking
' handlers for the graph form. CMmdSpacing_Click widens the range from the actual and entered
' limits, then writes a vertical spacing, a scale and a datum into the form's fields. It sizes the
' spacing from the focused grid row's YAxis value, and RoundToValue snaps the spacing and datum to
' step sizes. The option and edit handlers all call dirt(), the focused-row handler calls
' rowSelection(), and TGBlock recolours the limit fields to show the lock state.
Imports System.Data.OleDb
Imports DevExpress.XtraGrid.Columns
Imports DevExpress.XtraGrid.Views.Base
Imports DevExpress.XtraGrid.Views.Grid

Partial Public Class frmGraphView
    Inherits DevExpress.XtraEditors.XtraForm

    Private Sub CMmdSpacing_Click(sender As Object, e As EventArgs) Handles CMmdSpacing.Click

        'if not in block mode add handler again
        If Not TGBlock.Checked Then
            AddHandler cmdCalc.Click, AddressOf cmdCalc_Click
        End If

        'determine points by y axis spacing
        Dim hSpace As Double
        Dim vSpace As Double

        Dim datum As Double

        'mandatory
        Dim MaxY As Double
        Dim MinY As Double

        Dim Ydiff As Double
        Dim YAxisLoc As Double

        ' Both actual limits must be filled in, since CDbl throws on empty text.
        If tbActualMax.Text = "" Or tbActualMin.Text = "" Then
            MsgBox("No Data to Query On", MsgBoxStyle.Exclamation, "oops")
            Exit Sub
        End If

        'Compare Data fields to points fields
        'stage =================================================
        If CDbl(tbActualMax.Text) < CDbl(tbMax.Text) Then
            ' MaxY takes the larger of the actual and entered maximums, and MinY below takes the
            ' smaller minimum.
            MaxY = CDbl(tbMax.Text)
        Else
            MaxY = CDbl(tbActualMax.Text)
        End If

        If CDbl(tbActualMin.Text) > CDbl(tbMin.Text) Then
            MinY = CDbl(tbMin.Text)
        Else
            MinY = CDbl(tbActualMin.Text)
        End If

        'adjust for min and max
        If MaxY >= 0 Then
            ' The sign branches always move each limit 1% outward, e.g. max 200 becomes 202, min
            ' 50 becomes 49.5, and min -100 becomes -101.
            MaxY = MaxY + (MaxY * 0.01)
        Else
            MaxY = MaxY - (MaxY * 0.01)
        End If
        If MinY >= 0 Then
            MinY = MinY - (MinY * 0.01)
        Else
            MinY = MinY + (MinY * 0.01)
        End If

        'determines our graph range 
        'Remember HTAS and the difference usually start at zero
        'datum mod
        Ydiff = MaxY - MinY

        ' The thresholds run in ascending order, so the largest one passed sets the step; the
        ' datum rounds down and stays 0 when MinY is 1 or less. Example: 49.5 uses step 5 and
        ' gives 45.
        If MinY > 1 Then datum = RoundToValue(MinY, 1, False)
        If MinY > 10 Then datum = RoundToValue(MinY, 5, False)
        If MinY > 100 Then datum = RoundToValue(MinY, 10, False)
        If MinY > 1000 Then datum = RoundToValue(MinY, 100, False)

        ' The focused row's YAxis value divides the padded range into the vertical spacing.
        Dim drRow As DataRow = lstGView.GetFocusedDataRow

        'vertical spacing ========================================================================================================
        hSpace = Ydiff / drRow("YAxis")

        ' With a range of 152.5 and YAxis 10, the spacing is 15.25, which rounds up to 20 with
        ' step 5; it stays 0 at 1 or less.
        If hSpace > 1 Then YAxisLoc = Math.Round(hSpace, 0)
        If hSpace > 10 Then YAxisLoc = RoundToValue(hSpace, 5)
        If hSpace > 100 Then YAxisLoc = RoundToValue(hSpace, 10)
        If hSpace > 1000 Then YAxisLoc = RoundToValue(hSpace, 100)

        tbVSpace.Text = YAxisLoc
        'enable auto scale easy control with numerics instead of check box
        tbVerScale.Text = YAxisLoc * 2

        ' The computed datum becomes a user datum, and auto scaling is turned off.
        cbUserDatum.Checked = True
        tbUserDatum.Text = datum
        cbAutoScale.Checked = False
    End Sub

    'round a number to a value
    Public Function RoundToValue(nValue As Double,
                                    nCeiling As Double,
                                        Optional RoundUp As Boolean = True) As Double
        If IsNumeric(nValue) = False Then Exit Function

        Dim nTempVal = CDbl(nValue)
        Dim nResult
        Dim nFloor As Integer

        ' In VB, True And 1 gives 1 and False And 1 gives 0, so the offset is +0.5 when rounding
        ' up and -0.5 when rounding down.
        nResult = (nTempVal / nCeiling) + (-0.5 + (RoundUp And 1))
        ' Fix keeps the whole part, CInt rounds the remainder, and the sum is scaled back by
        ' nCeiling.
        nFloor = Fix(nResult)
        nResult = CInt((nResult - nFloor) * 1)
        nTempVal = nFloor + (nResult / 1)

        RoundToValue = nTempVal * nCeiling
    End Function

    Private Sub optLine_CheckedChanged(sender As Object, e As EventArgs) Handles optLine.CheckedChanged
        'active to allow manipulations
        LbMax.Enabled = optLine.Checked
        TbMaxDist.Enabled = optLine.Checked

        dirt()
    End Sub

    Private Sub optPoint_CheckedChanged(sender As Object, e As EventArgs) Handles optPoint.CheckedChanged, optLog.CheckedChanged, opttpoint.CheckedChanged, optStepGraph.CheckedChanged
        dirt()
    End Sub

    Private Sub tbHSpace_EditValueChanged(sender As Object, e As EventArgs) Handles tbHSpace.EditValueChanged, tbVerScale.EditValueChanged, tbVSpace.EditValueChanged, tbObjSize.EditValueChanged, tbMLProfText.EditValueChanged, tbMinorGridLn.EditValueChanged, tbUserDatum.EditValueChanged, tbName.EditValueChanged
        dirt()
    End Sub

    Private Sub tbMax_EditValueChanged(sender As Object, e As EventArgs) Handles tbMax.EditValueChanged, tbMin.EditValueChanged
        dirt()
    End Sub

    Private Sub TGBlock_CheckedChanged(sender As Object, e As EventArgs) Handles TGBlock.CheckedChanged
        ' When locked, the button offers to unlock and the four limit fields turn red; unlocking
        ' restores their normal colours.
        If TGBlock.Checked = True Then
            TGBlock.Text = "Unlock Data"

            tbMin.BackColor = System.Drawing.Color.Red
            tbMax.BackColor = System.Drawing.Color.Red
            tbActualMax.BackColor = System.Drawing.Color.Red
            tbActualMin.BackColor = System.Drawing.Color.Red
        Else
            TGBlock.Text = "Lock Data"

            tbMin.BackColor = System.Drawing.Color.LemonChiffon
            tbMax.BackColor = System.Drawing.Color.LemonChiffon
            tbActualMax.BackColor = tbName.BackColor
            tbActualMin.BackColor = tbName.BackColor

        End If

    End Sub

    Private Sub cmdDatums_Click(sender As Object, e As EventArgs) Handles cmdDatums.Click
        ' Each click opens a separate datums window.
        Dim frm As New frmDatums 'create new instance, for multiple report windows
        frm.Show()
    End Sub

    Private Sub lstGView_FocusedRowChanged(sender As Object, e As FocusedRowChangedEventArgs) Handles lstGView.FocusedRowChanged
        rowSelection()
    End Sub

    Private Sub cmdClose_Click(sender As Object, e As EventArgs) Handles cmdClose.Click
        Close()
    End Sub
End Class
