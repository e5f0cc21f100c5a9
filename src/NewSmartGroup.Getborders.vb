' Loads border rows from the drawing database into BorderDS and exposes them through BorderBS by
' copying an ADO recordset into the dataset with an OleDb adapter.
Imports System.Data.OleDb
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.Runtime
Imports ADODB
Imports Autodesk.AutoCAD.DatabaseServices
Imports DevExpress.XtraEditors
Imports System.Windows.Forms
Imports System.IO
Imports DevExpress.XtraBars
Partial Public Class NewSmartGroup
    Inherits DevExpress.XtraEditors.XtraForm

    Public Sub Getborders()
        Dim RecordSet As ADODB.Recordset = New ADODB.Recordset
        Dim ADAP As OleDbDataAdapter = New OleDbDataAdapter
        Dim SQLString As String
        ' Only SQL Server connections filter by the current ProjectID; other connections return
        ' every border row.
        If ConnectionType = BSD_DataTypes.ConnectionType.SQLServer Then
            SQLString = "Select [bid],[bordername],[path],[desc] From [border] WHERE [ProjID]= " & CStr(ProjectID)
        Else
            SQLString = "Select [bid],[bordername],[path],[desc] From [border]"
        End If

        Try
            If globalDbs.State = ObjectStateEnum.adStateClosed Then
                globalDbs.Open(DwgDB)
            End If
            ' Cleared first, so when no rows are found BorderBS stays Nothing instead of keeping
            ' an earlier binding.
            BorderBS = Nothing
            ' A keyset cursor lets RecordCount report the actual number of rows.
            RecordSet.Open(SQLString, globalDbs, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockOptimistic)
            If RecordSet.RecordCount <= 0 Then
                MsgBox("There is no active border set up for current project!", vbInformation, "Smart Group")
                Exit Sub
            End If
            ' Copies the recordset rows into the "Borders" table of BorderDS.
            ADAP.Fill(BorderDS, RecordSet, "Borders")
            Me.BorderBS = New BindingSource(BorderDS, "Borders")
            If globalDbs.State = ObjectStateEnum.adStateOpen Then
                globalDbs.Close()
            End If
        Catch ex As Autodesk.AutoCAD.Runtime.Exception
            MsgBox(ex.Message)
        End Try
    End Sub

End Class
