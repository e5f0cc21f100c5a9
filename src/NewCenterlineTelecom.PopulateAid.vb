' Binds the alignments lookup on this form to the shared alignment data, showing each alignment's
' Name while keeping its AID as the selected value, with autocomplete search.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Runtime

Partial Public Class NewCenterlineTelecom
    Inherits DevExpress.XtraEditors.XtraForm

#Region "MISC EVENTS"
    Private Sub PopulateAid(Optional newaid As Long = 0)

        CboAlignments.DataBindings.Clear()
        CboAlignments.Properties.DataSource = Skyline_Globals.Al
        ' Initializing first lets PopulateColumns build the lookup's columns from the data source
        ' just assigned.
        CboAlignments.Properties.ForceInitialize()
        CboAlignments.Properties.PopulateColumns()
        Dim val As String = Skyline_Globals.Alignments.Tables(0).Columns("Name").ColumnName.ToString
        Dim key As String = Skyline_Globals.Alignments.Tables(0).Columns("AID").ColumnName.ToString
        CboAlignments.Properties.DisplayMember = val
        CboAlignments.Properties.ValueMember = key
        CboAlignments.Properties.BestFitMode = DevExpress.XtraEditors.Controls.BestFitMode.BestFitResizePopup
        CboAlignments.Properties.SearchMode = DevExpress.XtraEditors.Controls.SearchMode.AutoComplete
        ' The index is zero-based, so typing autocompletes against the second populated column.
        CboAlignments.Properties.AutoSearchColumnIndex = 1
    End Sub
#End Region


End Class
