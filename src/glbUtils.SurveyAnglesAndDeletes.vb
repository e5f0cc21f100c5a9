' Turns angles in radians into quadrant survey bearings, and deletes rows from the SurfDef and
' GVTable tables. FormatSurveyAngletoStr treats 0 as east and 90 as north, reduces the angle to an
' offset from north or south, and formats it as degrees, minutes and seconds. Both delete methods
' share the globalDbs ADO connection. They open it with DwgDB when it is closed and change the SQL
' when ConnectionType is SQL Server. Each returns 1 on success and 0 on failure.
Option Strict Off
Option Explicit On
Imports ADODB
Imports Microsoft.VisualBasic.FileIO
Imports TORRAVIO_DataTypes
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.ApplicationServices
Imports System.Linq
Imports DevExpress.Xpo.DB.Helpers

Partial Public Class glbUtils

  ''' <summary>
  ''' Enumerates four entity categories, numbered 0 to 3 in declaration order.
  ''' </summary>
  Public Enum EntityTypeEnum
    torravioET_LineFeature
    torravioET_Property
    torravioET_Environmental
    torravioET_MaterialFeature
  End Enum
 

  ''' <summary>
  ''' Builds text such as N 60%%d30'15" E from a counterclockwise angle measured from east. iPrec
  ''' sets the seconds precision. IncSpaces puts spaces around the N/S and E/W letters.
  ''' </summary>
  Public Function FormatSurveyAngletoStr(ByRef dbAng As Double, ByRef iPrec As Integer, ByRef IncSpaces As Boolean) As String
    Dim strOut As String
    Dim strW As String
    Dim strS As String
    Dim strE As String
    Dim strN As String
    Dim iPos As Integer
    Dim strTmp As String
    ' These are the minute and second marks. They are blanked below when the formatted angle has
    ' no minutes or seconds part, so no stray mark is printed.
    Dim strSep As String = Chr(39)
    Dim strEmark As String = Chr(34)

    Try

      ' Exact cardinal directions return a single letter with no numbers. Because the comparisons
      ' are exact, an angle slightly off 90 falls into a quadrant branch instead.
      If TORRAVIO_Cmath.R2D(dbAng) = 90 Then
        strOut = "N"
        GoTo CleanUp
      ElseIf TORRAVIO_Cmath.R2D(dbAng) = 180 Then
        strOut = "W"
        GoTo CleanUp
      ElseIf TORRAVIO_Cmath.R2D(dbAng) = 270 Then
        strOut = "S"
        GoTo CleanUp
      ElseIf TORRAVIO_Cmath.R2D(dbAng) = 0 Then
        strOut = "E"
        GoTo CleanUp
      ElseIf TORRAVIO_Cmath.R2D(dbAng) = 360 Then
        strOut = "E"
        GoTo CleanUp
      ElseIf TORRAVIO_Cmath.R2D(dbAng) > 0 And TORRAVIO_Cmath.R2D(dbAng) < 90 Then
        ' In the northeast quadrant the bearing is measured from north toward east, so 30 degrees
        ' becomes 90 - 30 = 60, an N 60 E bearing. dbAng is ByRef, so the caller's variable keeps
        ' this reduced angle.
        dbAng = TORRAVIO_Cmath.D2R(90) - dbAng
        strTmp = TORRAVIO_Acad_Utilities.AngleToString(dbAng, Autodesk.AutoCAD.Runtime.AngularUnitFormat.DegreesMinutesSeconds, iPrec)
        ' The split relies on DMS text in which d ends the degrees and ' ends the minutes. The
        ' degrees go to strS and the remainder to strW.
        iPos = InStr(1, strTmp, "d", CompareMethod.Text)
        If iPos > 0 Then
          strS = Left(strTmp, iPos - 1)
          strW = Right(strTmp, Len(strTmp) - iPos)

          If strW <> "" Then
            iPos = InStr(1, strW, "'", CompareMethod.Text)
            strE = Left(strW, iPos - 1)
            strW = Right(strW, Len(strW) - iPos)
            If strW <> "" Then
              ' Drops the last character, the closing seconds mark, leaving only the seconds
              ' digits.
              strN = Left(strW, Len(strW) - 1)
            Else
              strN = ""
              strEmark = ""
            End If
          Else
            strE = ""
            strN = ""
            strEmark = ""
            strSep = ""
          End If
        End If
        ' Pads single-digit minutes and seconds, so 5 minutes prints as 05.
        If Len(strE) = 1 Then
          strE = "0" & strE
        End If
        If Len(strN) = 1 Then
          strN = "0" & strN
        End If
        ' %%d is the AutoCAD text code for the degree symbol.
        If IncSpaces Then
          strOut = "N " & strS & "%%d" & strE & strSep & strN & strEmark & " E"
        Else
          strOut = "N" & strS & "%%d" & strE & strSep & strN & strEmark & "E"

        End If
        GoTo CleanUp
      ElseIf TORRAVIO_Cmath.R2D(dbAng) > 90 And TORRAVIO_Cmath.R2D(dbAng) < 180 Then
        ' In the northwest quadrant the bearing is the angle past north, so 120 degrees gives 120
        ' - 90 = 30, an N 30 W bearing.
        dbAng = dbAng - TORRAVIO_Cmath.D2R(90)
        strTmp = TORRAVIO_Acad_Utilities.AngleToString(dbAng, Autodesk.AutoCAD.Runtime.AngularUnitFormat.DegreesMinutesSeconds, iPrec)
        iPos = InStr(1, strTmp, "d", CompareMethod.Text)
        If iPos > 0 Then
          strS = Left(strTmp, iPos - 1)
          strW = Right(strTmp, Len(strTmp) - iPos)

          If strW <> "" Then
            iPos = InStr(1, strW, "'", CompareMethod.Text)
            strE = Left(strW, iPos - 1)
            strW = Right(strW, Len(strW) - iPos)
            If strW <> "" Then
              strN = Left(strW, Len(strW) - 1)
            Else
              strN = ""
              strEmark = ""
            End If
          Else
            strE = ""
            strN = ""
            strEmark = ""
            strSep = ""
          End If
        End If
        If Len(strE) = 1 Then
          strE = "0" & strE
        End If
        If Len(strN) = 1 Then
          strN = "0" & strN
        End If
        If IncSpaces Then
          strOut = "N " & strS & "%%d" & strE & strSep & strN & strEmark & " W"
        Else
          strOut = "N" & strS & "%%d" & strE & strSep & strN & strEmark & "W"

        End If
        GoTo CleanUp
      ElseIf TORRAVIO_Cmath.R2D(dbAng) > 180 And TORRAVIO_Cmath.R2D(dbAng) < 270 Then
        ' In the southwest quadrant the bearing is measured from south toward west, so 200 degrees
        ' gives 270 - 200 = 70, an S 70 W bearing.
        dbAng = TORRAVIO_Cmath.D2R(270) - dbAng
        strTmp = TORRAVIO_Acad_Utilities.AngleToString(dbAng, Autodesk.AutoCAD.Runtime.AngularUnitFormat.DegreesMinutesSeconds, iPrec)
        iPos = InStr(1, strTmp, "d", CompareMethod.Text)
        If iPos > 0 Then
          strS = Left(strTmp, iPos - 1)
          strW = Right(strTmp, Len(strTmp) - iPos)

          If strW <> "" Then
            iPos = InStr(1, strW, "'", CompareMethod.Text)
            strE = Left(strW, iPos - 1)
            strW = Right(strW, Len(strW) - iPos)
            If strW <> "" Then
              strN = Left(strW, Len(strW) - 1)
            Else
              strN = ""
              strEmark = ""
            End If
          Else
            strE = ""
            strN = ""
            strEmark = ""
            strSep = ""
          End If
        End If
        If Len(strE) = 1 Then
          strE = "0" & strE
        End If
        If Len(strN) = 1 Then
          strN = "0" & strN
        End If
        If IncSpaces Then
          strOut = "S " & strS & "%%d" & strE & strSep & strN & strEmark & " W"
        Else
          strOut = "S" & strS & "%%d" & strE & strSep & strN & strEmark & "W"

        End If
        GoTo CleanUp
      Else
        ' Every angle not caught above ends up here, including 270 to 360. For example, 300
        ' degrees gives 300 - 270 = 30, an S 30 E bearing.
        dbAng = dbAng - TORRAVIO_Cmath.D2R(270)
        strTmp = TORRAVIO_Acad_Utilities.AngleToString(dbAng, Autodesk.AutoCAD.Runtime.AngularUnitFormat.DegreesMinutesSeconds, iPrec)
        iPos = InStr(1, strTmp, "d", CompareMethod.Text)
        If iPos > 0 Then
          strS = Left(strTmp, iPos - 1)
          strW = Right(strTmp, Len(strTmp) - iPos)

          If strW <> "" Then
            iPos = InStr(1, strW, "'", CompareMethod.Text)
            strE = Left(strW, iPos - 1)
            strW = Right(strW, Len(strW) - iPos)
            If strW <> "" Then
              strN = Left(strW, Len(strW) - 1)
            Else
              strN = ""
              strEmark = ""
            End If
          Else
            strE = ""
            strN = ""
            strEmark = ""
            strSep = ""
          End If
        End If
        If Len(strE) = 1 Then
          strE = "0" & strE
        End If
        If Len(strN) = 1 Then
          strN = "0" & strN
        End If
        If IncSpaces Then
          strOut = "S " & strS & "%%d" & strE & strSep & strN & strEmark & " E"
        Else
          strOut = "S" & strS & "%%d" & strE & strSep & strN & strEmark & "E"

        End If
        GoTo CleanUp
      End If
    Catch ex As Exception
      ' Any parsing or formatting failure returns an empty string instead of raising an exception.
      strOut = ""
      GoTo CleanUp
    End Try
CleanUp:
    FormatSurveyAngletoStr = strOut
  End Function 
 
  ''' <summary>
  ''' Deletes the surface definition rows for one SDID, or only those whose station lies strictly
  ''' between two bounds. Returns 1 on success, or shows the error and returns 0.
  ''' </summary>
  Public Function DeleteSurfDef(ByRef SDID As String, Optional ByRef firststation As String = "", Optional ByRef LastStation As String = "") As Integer

   
    Try

      ' Opens the shared connection when its State is 0 (closed), so callers need not open it
      ' first.
      If globalDbs.State = 0 Then
        Call globalDbs.Open(DwgDB)
      End If


      Dim sqlString As String
      Dim cmd As New ADODB.Command
      cmd.ActiveConnection = globalDbs
      cmd.CommandType = CommandTypeEnum.adCmdText
      sqlString = "delete * from [SurfDef] " &
                  "WHERE [SDID] = ?"
      ' Values are bound to the ? markers in the order they are appended. Math.Max keeps the
      ' declared size at least 1, so an empty string still has a valid length.
      cmd.Parameters.Append(cmd.CreateParameter("SDID", DataTypeEnum.adVarWChar, ParameterDirectionEnum.adParamInput, Math.Max(Len(SDID), 1), SDID))
      ' The station filter applies only when both bounds are given. The bounds are exclusive and
      ' are bound as text.
      If firststation <> "" And LastStation <> "" Then
        sqlString = sqlString & "  AND Station > ? and Station < ?"
        cmd.Parameters.Append(cmd.CreateParameter("FirstStation", DataTypeEnum.adVarWChar, ParameterDirectionEnum.adParamInput, Math.Max(Len(firststation), 1), firststation))
        cmd.Parameters.Append(cmd.CreateParameter("LastStation", DataTypeEnum.adVarWChar, ParameterDirectionEnum.adParamInput, Math.Max(Len(LastStation), 1), LastStation))
      End If
      ' SQL Server does not accept the Access-style delete * form, so the asterisk is blanked.
      If ConnectionType = ConnectionType.SQLServer Then
        sqlString = sqlString.Replace("*", " ")
      End If
      cmd.CommandText = sqlString
      cmd.Execute()

      DeleteSurfDef = 1
      Exit Function

    Catch ex As Exception
      ' Err.Description carries the failure text into a message box before the method returns 0.
      MsgBox(Err.Description)
      DeleteSurfDef = 0
      Exit Function
    End Try


  End Function


  ''' <summary>
  ''' Deletes the GVTable row whose GVID equals LID. Returns 1 on success, or 0 on failure without
  ''' showing any message.
  ''' </summary>
  Public Function DeleteGV(ByRef LID As Integer) As Integer
    Try
      If globalDbs.State = 0 Then
        Call globalDbs.Open(DwgDB)
      End If

      Dim sqlString As String
      ' Both branches run the same statement apart from the * that the Access form uses. LID is an
      ' Integer, so it is appended to the SQL as a number.
      If ConnectionType = ConnectionType.SQLServer Then
        sqlString = "delete from [GVTable] " &
                    "WHERE [GVID] = " & LID & ""
        globalDbs.Execute(sqlString)

      Else
        sqlString = "delete * from [GVTable] " &
                    "WHERE [GVID] = " & LID & ""
        globalDbs.Execute(sqlString)
      End If
      DeleteGV = 1
      Exit Function

    Catch ex As Exception
      DeleteGV = 0
      Exit Function
    End Try

  End Function

End Class
