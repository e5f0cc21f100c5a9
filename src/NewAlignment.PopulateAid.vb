' Rebinds the alignment lookup combo to its data source, builds its popup columns and sets its
' display and value fields from the Alignments data set's first table.
Partial Public Class NewAlignment
    Inherits DevExpress.XtraEditors.XtraForm

    Private Sub PopulateAid(Optional ByVal newaid As Long = 0)
        CboAlignments.DataBindings.Clear()
        CboAlignments.Properties.DataSource = Al
        CboAlignments.Properties.ForceInitialize()
        CboAlignments.Properties.PopulateColumns()

        ' If the Name or AID column is missing, the lookup returns Nothing and reading ColumnName
        ' throws.
        Dim strDisplay As String = Alignments.Tables(0).Columns("Name").ColumnName.ToString
        Dim strvalue As String = Alignments.Tables(0).Columns("AID").ColumnName.ToString

        CboAlignments.Properties.DisplayMember = strDisplay
        CboAlignments.Properties.ValueMember = strvalue
        CboAlignments.Properties.BestFitMode = DevExpress.XtraEditors.Controls.BestFitMode.BestFitResizePopup
        CboAlignments.Properties.SearchMode = DevExpress.XtraEditors.Controls.SearchMode.AutoComplete
        ' The index is zero-based, so autocomplete searches the second column that PopulateColumns
        ' generated.
        CboAlignments.Properties.AutoSearchColumnIndex = 1

        Dim tts As String = "MP"
    End Sub

End Class
