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
Imports BSELicenseManagement
Imports System.Text
Imports System.Security.Cryptography
Imports Amazon.CognitoIdentityProvider
Imports Amazon.CognitoIdentityProvider.Model
Imports System.ComponentModel.DataAnnotations
Imports System.Windows.Forms
Imports DevExpress.ClipboardSource.SpreadsheetML
Imports ManagedMapApi

''' <summary>
''' Wraps DES encryption under the class key; encryptString and decryptString reverse each other
''' only while both use the same key and the shared IV.
''' </summary>
Public Class BSDSecurity

    ''' <summary>
    ''' Only the first 8 characters count, because Encrypt and Decrypt cut the key with Left(key, 8)
    ''' to form the 8-byte DES key.
    ''' </summary>
    Protected key As String = "YOUR_ENCRYPTION_KEY"

    ' allows to encrypt a string
    Public Function encryptString(ByVal strtext As String) As String
        Return Encrypt(strtext, Me.key)
    End Function

    ' allow to decrypy a string
    Public Function decryptString(ByVal strtext As String) As String
        Return Decrypt(strtext, Me.key)
    End Function

    Private Function Encrypt(ByVal strText As String, ByVal strEncrKey As String) As String


        Dim byKey() As Byte = {}
        ' Decrypt uses the same IV bytes; if the two differ, text from Encrypt will not decrypt
        ' back to its original.
        Dim IV() As Byte = {&H12, &H34, &H56, &H78, &H90, &HAB, &HCD, &HEF}


        Try

            ' The UTF-8 bytes of those 8 characters must total exactly 8; a shorter key or
            ' multi-byte characters make CreateEncryptor throw, which lands in the Catch.
            byKey = System.Text.Encoding.UTF8.GetBytes(Left(strEncrKey, 8))


            Dim des As New DESCryptoServiceProvider()
            Dim inputByteArray() As Byte = Encoding.UTF8.GetBytes(strText)

            Dim ms As New MemoryStream()

            Dim cs As New CryptoStream(ms, des.CreateEncryptor(byKey, IV), CryptoStreamMode.Write)
            cs.Write(inputByteArray, 0, inputByteArray.Length)
            ' FlushFinalBlock pads to a whole 8-byte block before Base64, so 5 input bytes become
            ' 8 cipher bytes and 12 Base64 characters.
            cs.FlushFinalBlock()
            Return Convert.ToBase64String(ms.ToArray())

        Catch ex As System.Exception
            ' On any exception the message text is returned in place of the ciphertext, so no
            ' exception reaches the caller.
            Return ex.Message

        End Try


    End Function

    Private Function Decrypt(ByVal strText As String, ByVal sDecrKey As String) As String

        Dim byKey() As Byte = {}
        Dim IV() As Byte = {&H12, &H34, &H56, &H78, &H90, &HAB, &HCD, &HEF}
        Dim inputByteArray(strText.Length) As Byte

        Try

            byKey = System.Text.Encoding.UTF8.GetBytes(Left(sDecrKey, 8))
            Dim des As New DESCryptoServiceProvider()
            ' The input must be Base64 from Encrypt; bad Base64 or a different key throws here or
            ' at FlushFinalBlock, and the message text is returned.
            inputByteArray = Convert.FromBase64String(strText)
            Dim ms As New MemoryStream()
            Dim cs As New CryptoStream(ms, des.CreateDecryptor(byKey, IV), CryptoStreamMode.Write)

            cs.Write(inputByteArray, 0, inputByteArray.Length)
            cs.FlushFinalBlock()
            Dim encoding As System.Text.Encoding = System.Text.Encoding.UTF8

            Return encoding.GetString(ms.ToArray())

        Catch ex As System.Exception
            Return ex.Message
        End Try


    End Function
End Class
