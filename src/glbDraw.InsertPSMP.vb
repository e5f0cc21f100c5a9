' Inserts a named block into paper space at a given point and shifts it down by its own height so
' that PT1 marks its top edge. It then tags the block with extended data and fills its attribute
' values. The active drawing must be available first, or the function shows a message and returns
' Nothing. Attribute problems are written to the error log rather than raised, so the block is
' still placed on MPLayer and returned.
Imports Autodesk.AutoCAD.Interop
Imports Autodesk.AutoCAD.Interop.Common
Imports Autodesk.AutoCAD.ApplicationServices

Partial Public Class glbDraw
#Region "Public Subs and Functions"
    Public Function InsertPSMP(ByRef Name As String, ByRef PT1 As Object, ByRef hgt As Double, ByRef MPLayer As String, ByRef MPstring As String, ByRef MPType As String) As AcadBlockReference
        Dim ThisBlockRef As AcadBlockReference
        Dim Lname1 As Object
        Dim SkipWrite As Boolean
        Dim i As Integer
        Dim UpperBound As Integer
        Dim LowerBound As Integer
        Dim blkPT1 As Object
        Dim blkPT2 As Object
        Dim Xvar(4) As Short
        Dim Xval(4) As Object
        Dim blk_att As Object()

        ' Extended data starts with the application name under group code 1001, followed by four
        ' string values under group code 1000.
        Xvar(0) = CShort(1001) : Xval(0) = "AD_SHT032404MATCHLINE"
        Xvar(1) = CShort(1000) : Xval(1) = DwgDB
        Xvar(2) = CShort(1000) : Xval(2) = MPstring
        Xvar(3) = CShort(1000) : Xval(3) = MPType
        Xvar(4) = CShort(1000) : Xval(4) = MastDWG

        Try
            ThisDrawing = CType(Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.GetAcadDocument(), AcadDocument)
        Catch ex As Exception
            MsgBox("No Active .dwg Open. Please Open a .dwg file.", MsgBoxStyle.Information, "Information")
            Exit Function
        End Try

        ' Makes sure the layer exists before the block reference is assigned to it at the end.
        Lname1 = ThisDrawing.Layers.Add(Trim(MPLayer))

        'Check to see if Viewport scale is taking care of Model->Paper Scale and insert:
        If bViewportScale = False Then hgt = 1

        ' Scales the block uniformly by hgt on every axis, with no rotation.
        ThisBlockRef = ThisDrawing.PaperSpace.InsertBlock(PT1, Name, hgt, hgt, hgt, 0)
        Call ThisBlockRef.GetBoundingBox(blkPT1, blkPT2)
        Dim blockstringheight As Double()
        ReDim blockstringheight(2)
        ' Shifts the block down by its bounding box height (blkPT2(1) - blkPT1(1)), which already
        ' includes the hgt scale, and sets Z to 0. For example, box Y values 10 and 12 give a shift of 2.
        blockstringheight(0) = PT1(0) : blockstringheight(1) = PT1(1) - (blkPT2(1) - blkPT1(1)) : blockstringheight(2) = 0
        Call ThisBlockRef.Move(PT1, blockstringheight)

        ' The extended data is attached before the attribute step, so it is still set if that step
        ' fails.
        Call ThisBlockRef.SetXData(Xvar, Xval)
        Try
            blk_att = ThisBlockRef.GetAttributes()

            ' Get the bounds of the array
            If UBound(blk_att) > -1 Then
                LowerBound = LBound(blk_att)
                UpperBound = UBound(blk_att)

                ' Tag names must match "MKR" or "RR" exactly, case included. SkipWrite records
                ' whether either tag was written.
                For i = LowerBound To UpperBound
                    If blk_att(i).tagstring = "MKR" Then
                        If Not IsDBNull(MPstring) Then
                            blk_att(i).TextString = MPstring
                            SkipWrite = True
                        End If
                    End If
                    If blk_att(i).tagstring = "RR" Then 'EXISTING TYPE
                        If Not IsDBNull(MPType) Then
                            blk_att(i).TextString = MPType
                            SkipWrite = True
                        End If
                    End If
                Next
                ' If neither tag was found, MPstring goes into the first attribute, and the
                ' insertion point is logged.
                If SkipWrite = False Then
                    Try
                        blk_att(0).TextString = MPstring
                        Call glbu1.Write_Error_Log("First attribute used in matchline Milepost.  Looking for tag mkr or first att", PT1(0), PT1(1))
                    Catch ex As Exception
                        Call glbu1.Write_Error_Log("No attribute used in matchline Milepost.  Looking for tag mkr or first att", PT1(0), PT1(1))
                    End Try
                End If
            Else
                Call glbu1.Write_Error_Log("No attribute used in matchline Milepost.  Looking for tag mkr or first att", PT1(0), PT1(1))
            End If
        Catch ex As Exception
            ' Any error while reading or writing attributes is logged with the insertion point,
            ' and the function still continues.
            Call glbu1.Write_Error_Log("Attribute error in matchline Milepost.  Looking for tag mkr or first att", PT1(0), PT1(1))
        End Try
        ThisBlockRef.Layer = Trim(MPLayer)
        InsertPSMP = ThisBlockRef
    End Function
#End Region

End Class
