Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.Interop
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.Interop.Common
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Windows
Imports System.data
Imports System.IO
Imports bsd_database_updates
Imports System.Drawing
Imports BSELicenseManagement
Imports System.Security.Cryptography
Imports Amazon.CognitoIdentityProvider
Imports Amazon.CognitoIdentityProvider.Model
Imports System.ComponentModel.DataAnnotations
Imports System.Windows.Forms
Imports DevExpress.ClipboardSource.SpreadsheetML
Imports ManagedMapApi
Imports System.Data.OleDb
Imports System.Media
Imports DevExpress.LookAndFeel
Imports DevExpress.XtraEditors

''' <summary>
''' Provides the skyline command, which fills the connection globals on first use, checks the
''' database version and then opens the switchboard.
''' </summary>
Public Class classMain

    Public DbUpdates As New bsd_database_updates.DbUpdates

#Region "MAIN START" 'Start here
    ''' <summary>
    ''' Typing skyline at the AutoCAD command line runs InitSkyline.
    ''' </summary>
    <CommandMethod("skyline")>
    Public Sub skyline()
        InitSkyline()
    End Sub

    Public Sub InitSkyline()
        ' Settings come from the VB registry area AlignmentDB, section Startup; the skin defaults
        ' to Seven Classic and is applied to DevExpress controls.
        AlignDBSkin = GetSetting("AlignmentDB", "Startup", "Skin", "Seven Classic")
        UserLookAndFeel.Default.SetSkinStyle(AlignDBSkin)
        LookAndFeelHelper.ForceDefaultLookAndFeelChanged()

        ' used to connect to the cloud database
        Dim couldconnection As Boolean = GetSetting("AlignmentDB", "Startup", "couldconnection", False)
        ' couldconnection chooses between a stored connection string and one built here for the
        ' cloud; its registry text becomes a Boolean, False by default.
        Dim clouddbname As String = GetSetting("AlignmentDB", "Startup", "clouddbname", "")

        Try

            ' Setup runs only while DwgDB and SeedDB are both empty; it fills both below, so later
            ' runs in the same session go straight to the connection check.
            If DwgDB = "" And SeedDB = "" Then
                Dim ConType As String = GetSetting("AlignmentDB", "Startup", "ConType", "")
                ' A stored ConType overrides the connection type; when none is stored, SQL Server
                ' is assumed.
                If ConType <> "" Then
                    ConnectionType = ConType
                Else
                    ConnectionType = BSD_DataTypes.ConnectionType.SQLServer
                End If
                If ConnectionType = BSD_DataTypes.ConnectionType.SQLServer Then
                    If couldconnection = False Then
                        ' For local SQL Server, Dbcon already holds the full connection string,
                        ' and SeedExt is set to SQL instead of being read from a file.
                        AlignDB = GetSetting("AlignmentDB", "Startup", "Dbcon", "")
                        SeedPath = GetSetting("AlignmentDB", "Startup", "DbaseDir", "")
                        SeedFile = GetSetting("AlignmentDB", "Startup", "Dbcon_name", "")
                        SeedExt = "SQL"
                    Else
                        ' get the region
                        Dim cloudregion As Integer = GetSetting("AlignmentDB", "Startup", "cloudregion", 0)
                        Dim clouduser As String = GetSetting("AlignmentDB", "Startup", "clouduser", "")
                        Dim cloudpassword As String = GetSetting("AlignmentDB", "Startup", "cloudpassword", "")
                        ' A region of 0 selects the first server with SQLNCLI10; any other value
                        ' selects the second with SQLNCLI11, both encrypted.
                        If cloudregion = 0 Then
                            AlignDB = "Provider=SQLNCLI10;Data Source=db-west.cloud.example;Initial Catalog=" & clouddbname & ";User ID=" & clouduser & ";Password=" & cloudpassword & ";Encrypt=yes;"
                        Else
                            AlignDB = "Provider=SQLNCLI11;Data Source=203.0.113.10;Initial Catalog=" & clouddbname & ";User ID=" & clouduser & ";Password=" & cloudpassword & ";Encrypt=yes;"

                        End If
                    End If
                Else
                    SeedPath = GetSetting("AlignmentDB", "Startup", "DbaseDir", "")
                    SeedFile = GetSetting("AlignmentDB", "Startup", "DbaseFile", "")
                End If

                DbaseDir = SeedPath
                DbaseFile = SeedFile

                ' Access only: SeedPath and SeedFile are joined directly, so the stored directory
                ' needs its trailing backslash, which SelectSeed saves.
                If ConnectionType <> BSD_DataTypes.ConnectionType.SQLServer Then
                    If Not File.Exists(SeedPath & SeedFile) Then

                        ' Cancelling the picker ends the command before any dialog opens; a pick
                        ' also stores ConType as MSAccess so later starts take the Access path.
                        If Not SelectSeed() Then
                            MsgBox("You must locate the Skyline seed to execute", MsgBoxStyle.Critical, "Seed?")
                            Exit Sub
                        Else
                            ConnectionType = BSD_DataTypes.ConnectionType.MSAccess
                            SaveSetting("AlignmentDB", "Startup", "ConType", BSD_DataTypes.ConnectionType.MSAccess)
                        End If
                    End If
                    SeedExt = System.IO.Path.GetExtension(SeedPath & SeedFile)
                    If Not SeedPath.EndsWith("\") Then SeedPath = SeedPath & "\"
                    AlignDB = "Provider=Microsoft.ACE.OLEDB.12.0;Data Source=" & _
                               SeedPath & SeedFile & ";Persist Security Info=False;"
                End If
                ' Setting both from AlignDB is what makes the first-run test above fail on the
                ' next run.
                DwgDB = AlignDB
                SeedDB = AlignDB
                ' Project and alignment state reset to a no-project default with a unit scale of 1
                ' and the 2D polyline entity type.
                Project = ""
                ProjDesc = ""
                ProjPath = ""
                ProjectID = 0
                ProjUnits = 0
                ProjType = 0
                UnitSF = 1
                align = "None"
                alignID = 0
                AlignBegSta = 0
                AlignBegMP = 0
                AlignMatKey = 0
                AlignEType = "AcDb2dPolyline"
                If ConnectionType <> BSD_DataTypes.ConnectionType.SQLServer Then
                    Project = DbaseDir & DbaseFile
                End If

            End If
        Catch err As Autodesk.AutoCAD.Runtime.Exception
            MsgBox(err.Message, MsgBoxStyle.OkOnly, "classMain")
        End Try

        ' The version check runs only when the Access file exists or a SQL Server string is
        ' present; otherwise the Else branch sets a descriptive Project label.
        If (ConnectionType = BSD_DataTypes.ConnectionType.MSAccess And File.Exists(DbaseDir & DbaseFile)) _
        Or (ConnectionType = BSD_DataTypes.ConnectionType.SQLServer And AlignDB <> "") Then

            Try

                If ConnectionType = BSD_DataTypes.ConnectionType.SQLServer Then
                    ' The shared SeedDBs connection is opened only while closed, so repeated runs
                    ' reuse it; the Access path does not open it here.
                    If SeedDBs.State = ADODB.ObjectStateEnum.adStateClosed Then
                        SeedDBs.Open(SeedDB)
                    End If

                End If
                ' Need to see if it is a O&M or Pro Edition

                DbUpdates.CheckVersion(globalDbs, SeedDB, CheckedVersion, "dbo")
                ' When PorFstatus is False after CheckVersion, Environment.Exit ends the whole
                ' AutoCAD process, not just this command.
                If DbUpdates.PorFstatus = False Then
                    MsgBox("the database is " & SeedDB, MsgBoxStyle.Information, "DbUpdates")
                    System.Environment.Exit(0)
                End If
            Catch ex As SystemException
                MessageBox.Show(ex.Message, "classMain")
            End Try

        Else

            ' Same reset as the first-run block, except that for SQL Server the label names the
            ' server and database instead of a file path.
            Project = ""
            ProjDesc = ""
            ProjPath = ""
            ProjectID = 0
            ProjUnits = 0
            ProjType = 0
            UnitSF = 1
            align = "None"
            alignID = 0
            AlignBegSta = 0
            AlignBegMP = 0
            AlignMatKey = 0
            AlignEType = "AcDb2dPolyline"
            If ConnectionType = BSD_DataTypes.ConnectionType.MSAccess Then
                Project = DbaseDir & DbaseFile
            ElseIf ConnectionType = BSD_DataTypes.ConnectionType.SQLServer Then
                If couldconnection = False Then
                    Project = "Server: " & Bsd_Utilities.GetServerName(SeedDB) & " - Database: " & Bsd_Utilities.GetDataBaseName(SeedDB)
                Else
                    Project = "Server: Cirrus Cloud Service - Database: " & clouddbname
                End If
            End If

        End If

        ' show the switchboard
        Dim SKMenu As New SkylineMain
        Try
            ' Shown modeless with AutoCAD's main window as owner, so InitSkyline returns while the
            ' switchboard stays open; only the seed cancel and Environment.Exit skip it.
            Autodesk.AutoCAD.ApplicationServices.Application.ShowModelessDialog(Autodesk.AutoCAD.ApplicationServices.Application.MainWindow.Handle, SKMenu)
        Catch err As SystemException
            MsgBox(err.Message, MsgBoxStyle.OkOnly, "classMain")
        End Try

    End Sub

#End Region

    ''' <summary>
    ''' Lets the user pick an Access file; a pick updates DbaseDir, DbaseFile and the Seed globals,
    ''' saves folder and file to the registry, and returns True.
    ''' </summary>
    Public Function SelectSeed() As Boolean
        Dim result As Boolean

        Dim Dlg As New System.Windows.Forms.OpenFileDialog
        Try
            ' Set the title
            Dlg.Title = "Select Access Seed file."

            ' Set the default directory, file extension, 
            ' and file type.
            If Not System.IO.Directory.Exists(DbaseDir) Then
                ' Falls back to the desktop when DbaseDir does not exist, for example when it is
                ' empty on a first run.
                Dlg.InitialDirectory = Environment.GetFolderPath(Environment.SpecialFolder.DesktopDirectory)
            Else
                Dlg.InitialDirectory = DbaseDir
            End If
            Dlg.ShowReadOnly = False
            Dlg.Multiselect = False

            ' Set the default type file extentions 
            Dlg.Filter = "All Files (*.*)|*.*|MDB Files(*.mdb)|*.mdb|ACCDB Files(*.ACCDB)|*.ACCDB"

            ' FilterIndex is 1-based, so 2 preselects the MDB filter.
            Dlg.FilterIndex = 2

            ' Show the Dialog box.
            Dlg.ShowDialog()  ' Open function.

            ' The dialog result itself is ignored; a cancel leaves FileName empty, which returns
            ' False.
            If Dlg.FileName <> "" Then
                Dim fi As New FileInfo(Dlg.FileName)
                DbaseFile = fi.Name
                DbaseDir = fi.DirectoryName

                ' The trailing backslash lets later code join DbaseDir & DbaseFile into a valid
                ' path.
                If Not DbaseDir.EndsWith("\") Then DbaseDir = DbaseDir & "\"
                SaveSetting("AlignmentDB", "Startup", "DbaseDir", DbaseDir)
                SaveSetting("AlignmentDB", "Startup", "DbaseFile", DbaseFile)
                Project = "None"

                DbaseDir = DbaseDir
                DbaseFile = DbaseFile
                SeedPath = DbaseDir
                SeedFile = DbaseFile
                SeedExt = System.IO.Path.GetExtension(DbaseDir & DbaseFile)
                result = True
            Else
                result = False
            End If

        Catch err As Autodesk.AutoCAD.Runtime.Exception
            ' Only AutoCAD runtime exceptions are caught; a message appears only for a missing
            ' provider, and result stays False for every caught error.
            If err.Message.Contains("Provider cannot be found. It may not be properly installed") Then
                MsgBox(err.Message & " Error:  Access Database Engine cannot be found. Please check Cirrus website for support", MsgBoxStyle.ApplicationModal)
            End If
        Finally
            Dlg.Dispose()
        End Try
        Return result
    End Function


End Class
