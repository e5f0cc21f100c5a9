''' <summary>
''' Extracts a preview from a file as a Bitmap, or Nothing if none is usable or a read fails.
''' GetThumbnail reads a 32-bit position at byte 13, adds 20, and reads a directory: a count byte (1
''' or less means no preview), then per entry a type byte, start and size. Type 2, a DIB, gets a
''' 14-byte BMP header whose pixel offset is 54 plus 4 × 2^bitcount palette bytes for up to 8 bits
''' (8-bit: 1078); type 6 is decoded from its start to end of file; type 3 returns Nothing.
''' NewerVersion is set False or True on those two paths.
''' </summary>
Friend NotInheritable Class BSD_ThumbNailReader
    Private Structure tagBITMAPFILEHEADER
        Dim bfType As UInt16
        Dim bfSize As UInt32
        Dim bfReserved1 As UInt16
        Dim bfReserved2 As UInt16
        Dim bfOffBits As UInt32
    End Structure
    Friend Shared Function GetThumbnail(ByVal filename As String, ByRef NewerVersion As Boolean) As System.Drawing.Bitmap
        ' bitmap file header  ' structure declarations  

        Dim fh As tagBITMAPFILEHEADER

        Try 'read preview image
            Using FS As IO.FileStream = IO.File.OpenRead(filename)
                Using BR As New IO.BinaryReader(FS)

                    FS.Seek(13, IO.SeekOrigin.Begin)
                    Dim PreviewStart As Integer = BR.ReadInt32
                    PreviewStart += 20

                    FS.Seek(PreviewStart, IO.SeekOrigin.Begin)
                    Dim PreviewNum As Byte = BR.ReadByte
                    If PreviewNum <= 1 Then
                        Return Nothing
                    End If
                    Dim PSize As Integer
                    Dim PStart As Integer
                    Dim PIsBMP As Byte
                    For n As Int16 = 1 To PreviewNum
                        PIsBMP = BR.ReadByte
                        PStart = BR.ReadInt32
                        PSize = BR.ReadInt32
                        If PIsBMP = 2 Then
                            NewerVersion = False
                            FS.Seek(PStart, IO.SeekOrigin.Begin)
                            'convert  from  DIB  to  BMP (add a file header of 54 bytes) 
                            Dim bi(40) As Byte
                            bi = BR.ReadBytes(40)
                            Dim bmbitcount As UInt16 = BitConverter.ToUInt16(New Byte() {bi(14), bi(15)}, 0)
                            Dim bmsize As UInt32 = BitConverter.ToUInt32(New Byte() {bi(20), bi(21), bi(22), bi(23)}, 0)
                            FS.Seek(PStart, IO.SeekOrigin.Begin)
                            Dim BMP(PSize) As Byte
                            BMP = BR.ReadBytes(PSize)
                            Dim BM_Colortbl_Size As UInt32 = 0
                            Select Case bmbitcount
                                Case Is < 9
                                    BM_Colortbl_Size = 4 * (2 ^ bmbitcount)
                                Case Else
                                    BM_Colortbl_Size = 0
                            End Select
                            fh.bfType = &H4D42 'magic word' always 'BM' 
                            fh.bfSize = 54 + BM_Colortbl_Size + bmsize  'size in bytes of the entire bitmap file' 
                            fh.bfOffBits = 54 + BM_Colortbl_Size 'offset in bytes from the beginning of the file to the bitmap data' 

                            Using MS As New IO.MemoryStream
                                Using BW As New IO.BinaryWriter(MS)
                                    BW.Write(fh.bfType)
                                    BW.Write(fh.bfSize)
                                    BW.Write(fh.bfReserved1)
                                    BW.Write(fh.bfReserved2)
                                    BW.Write(fh.bfOffBits)
                                    BW.Write(BMP)
                                    BW.Flush()
                                    MS.Position = 0
                                    Using B As New Drawing.Bitmap(MS)
                                        Return New Drawing.Bitmap(B)
                                    End Using
                                End Using
                            End Using
                            'end of  BMP  conversion 
                        End If
                        If PIsBMP = 6 Then

                            NewerVersion = True
                            FS.Seek(PStart, IO.SeekOrigin.Begin)

                            Using Mst As New IO.MemoryStream
                                FS.CopyTo(Mst, PStart)
                                Mst.Position = 0
                                Using PNG As Drawing.Image = Drawing.Image.FromStream(Mst)
                                    Return New Drawing.Bitmap(PNG)
                                End Using
                            End Using
                            'end of PNG conversion
                        End If
                        If PIsBMP = 3 Then
                            'WMF 
                            Return Nothing
                        End If
                    Next n
                End Using
            End Using
            Return Nothing
        Catch Ex As Exception
            Return Nothing
        End Try
    End Function
End Class
