' Builds .NET custom numeric format strings for offsets and stations, driven by precision and the
' shared ProjUnits setting. ProjUnits values 1 and 4 change both results.
Option Strict On
Option Explicit On
Partial Public Class glbUtils
    Public Function SetOffFormat(ByVal OffPrec As Short) As String
        Dim offtext As String = ""
        Dim fmt As String

        ' Only ProjUnits 1 or 4 get the apostrophe suffix, which is appended after the digits.
        If ProjUnits = 1 Or ProjUnits = 4 Then offtext = "'"

        ' Zero or negative precision yields a whole-number format with no decimal point.
        If OffPrec < 1 Then
            SetOffFormat = "####0" & offtext
            Exit Function
        Else
            fmt = "####0."
        End If

        ' One zero per decimal place; OffPrec 2 with ProjUnits 1 gives "####0.00'".
        For x = 1 To OffPrec
            fmt = fmt & "0"
        Next x

        SetOffFormat = fmt & offtext
        Exit Function

    End Function

    Public Function SetStaformat(ByVal UseMP As Boolean, ByVal staprecision As Integer) As String
        Dim fmt As String

        ' Units 1 or 4 put three digits after the plus sign, others two.
        If ProjUnits = 1 Or ProjUnits = 4 Then
            If staprecision = 0 Then     ''default
                If UseMP = True Then
                    fmt = "0.0"             ''default is up1 when usemp=true
                Else : fmt = "##0+000"
                End If
            Else
                If UseMP = True Then
                    fmt = "0."
                Else : fmt = "##0+000."
                End If
            End If
        Else
            If staprecision = 0 Then     ''default
                If UseMP = True Then
                    fmt = "0.0"           ''default is up1 when usemp=true

                Else : fmt = "##0+00"
                End If
            Else
                If UseMP = True Then
                    fmt = "0."
                Else : fmt = "##0+00."
                End If
            End If
        End If

        ' With UseMP and precision 0 this returns "0.0", one decimal.
        If staprecision < 1 Then SetStaformat = fmt : Exit Function
        ' ProjUnits 1, UseMP False, precision 2 gives "##0+000.00".
        For x = 1 To staprecision
            fmt = fmt & "0"
        Next x

        SetStaformat = fmt

    End Function

End Class
