' Adds two AutoCAD commands that register and unregister this assembly for automatic loading. Both
' read the current user's product registry root from HostApplicationServices and open its
' Applications subkey for writing. One adds a Skyline subkey whose LOADER value holds this
' assembly's path; the other deletes that subkey.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.EditorInput

Imports Microsoft.Win32
Public Class BSD_DemandLoad

    <Autodesk.AutoCAD.Runtime.CommandMethod("AutoLoadSkyline")>
    Public Sub RegisterMyApp()

        Dim sProdKey As String = Autodesk.AutoCAD.DatabaseServices.HostApplicationServices.Current.UserRegistryProductRootKey
        'Application specific Registry Key
        Dim AppName As String = "Skyline"

        Dim myApps As Microsoft.Win32.RegistryKey = Registry.CurrentUser.OpenSubKey(sProdKey)
        Dim aps As Microsoft.Win32.RegistryKey = myApps.OpenSubKey("Applications", True)

        ' check if my key already exists
        Dim ss() As String = aps.GetSubKeyNames()
        ' Returns early when a Skyline subkey already exists, so running the command again leaves
        ' the existing values unchanged.
        For Each s As String In ss
            ' exit if already registered
            If s.Equals(AppName) Then
                aps.Close()
                myApps.Close()
                Exit Sub
            End If
        Next

        Try
            ' Not found - register the program
            Dim exPath As String = Reflection.Assembly.GetExecutingAssembly().Location
            Dim key As RegistryKey = aps.CreateSubKey(AppName)

            key.SetValue("DESCRIPTION", AppName, RegistryValueKind.String)
            key.SetValue("LOADCTRLS", 14, RegistryValueKind.DWord)
            ' Uses the running assembly's own file path, so the entry points to wherever this DLL
            ' was loaded from.
            key.SetValue("LOADER", exPath, RegistryValueKind.String)
            key.SetValue("MANAGED", 1, RegistryValueKind.DWord)
            key.Close()

            aps.Close()
            myApps.Close()
        Catch ex As Autodesk.AutoCAD.Runtime.Exception
            MsgBox("Unable to add Registry Entry for Autoload.", MsgBoxStyle.Information, "Autoload")
        End Try

    End Sub

    <Autodesk.AutoCAD.Runtime.CommandMethod("UnAutoLoadSkyline")>
    Public Sub UnregisterMyApp()
        Dim sProdKey As String = Autodesk.AutoCAD.DatabaseServices.HostApplicationServices.Current.UserRegistryProductRootKey
        'Applictaion specific Registry Key
        Dim AppName As String = "Skyline"
        Dim myApps As Microsoft.Win32.RegistryKey = Registry.CurrentUser.OpenSubKey(sProdKey)
        Dim aps As Microsoft.Win32.RegistryKey = myApps.OpenSubKey("Applications", True)
        Try
            ' Passing False means no error when the Skyline key is absent, so unregistering twice
            ' does nothing more.
            aps.DeleteSubKeyTree(AppName, False)
        Catch ex As Autodesk.AutoCAD.Runtime.Exception
            MsgBox("Unable to remove Registry Entry for Autoload.", MsgBoxStyle.Information, "Autoload")
        End Try
        aps.Close()
        myApps.Close()
    End Sub
End Class
