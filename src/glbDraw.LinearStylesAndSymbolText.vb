' Reads line-style settings and symbol offsets from the drawing database, and inserts paper-space
' symbol blocks with text. Both lookups share the connection globalDbs and open it from DwgDB when
' it is closed. findLinearStyle turns one LSYMTable row into a pipe-delimited string, using
' defaults for null columns. findXDist reads a stored offset from UBandSyms for a station, the
' current alignID and a symbol id. On an error, both lookups close the shared connection, so the
' next call reopens it.
Imports System.Data.Common
Imports System.Data.OleDb
Imports ADODB
Imports Autodesk.AutoCAD.Interop.Common
Imports DevExpress.XtraEditors
Imports DevExpress.XtraEditors.Controls
Imports DevExpress.XtraVerticalGrid.Rows

Partial Public Class glbDraw

  ''' <summary>
  ''' Fields come back in this order: Name, Layer, Color, Width, HatchScale, HatchPattern,
  ''' MinLength, Linetype, HatchAngle, EraseBoundry. Callers that split on "|" depend on that order.
  ''' </summary>
  Function findLinearStyle(ByRef SymID As Integer) As String
    On Error GoTo ErrorHandler
    Dim t As String
    Dim rs As New ADODB.Recordset
    t = ""
    Dim sql As String
    On Error GoTo ErrorHandler
    sql = "select * from [LSYMTable] WHERE [LSYMID] = " & SymID
    If globalDbs.State = ADODB.ObjectStateEnum.adStateClosed Then globalDbs.Open(DwgDB)
    ' Cursor type 1 is keyset and lock type 3 is optimistic; only the current (first) row is read.
    rs.Open(sql, globalDbs, 1, 3)

    Dim tmpText As String, tmpLayer As String
    Dim tmpColor As String, tmpWidth As String, tmphscale As String
    Dim tmpPattern As String, tmpminLen As String, tmpLinetype As String
    Dim tmpangle As String, tmpErase As String

    ' When Name is null, the name becomes "ALIGNDB" and the layer "0", and no other column is
    ' read.
    If IsDBNull(rs.Fields("Name").Value) = True Then
      tmpText = "ALIGNDB"
      tmpLayer = "0"
    Else
      tmpText = rs.Fields("Name").Value
      If IsDBNull(rs.Fields("Layer").Value) = True Then
        tmpLayer = "0"
      Else
        tmpLayer = rs.Fields("Layer").Value
      End If
      If IsDBNull(rs.Fields("Color").Value) = True Then
        tmpColor = "0"
      Else
        tmpColor = rs.Fields("Color").Value
      End If
      ' Each null column falls back to a default; for example, a null Width gives "0.80" and a
      ' null HatchPattern gives "SOLID".
      If IsDBNull(rs.Fields("Width").Value) = True Then
        tmpWidth = "0.80"
      Else
        tmpWidth = rs.Fields("Width").Value
      End If
      If IsDBNull(rs.Fields("HatchScale").Value) = True Then
        tmphscale = "1"
      Else
        tmphscale = rs.Fields("HatchScale").Value
      End If
      If IsDBNull(rs.Fields("HatchPattern").Value) = True Then
        tmpPattern = "SOLID"
      Else
        tmpPattern = rs.Fields("HatchPattern").Value
      End If
      If IsDBNull(rs.Fields("MinLength").Value) = True Then
        tmpminLen = "0.01"
      Else
        tmpminLen = rs.Fields("MinLength").Value
      End If
      If IsDBNull(rs.Fields("Linetype").Value) = True Then
        tmpLinetype = "Continuous"
      Else
        tmpLinetype = rs.Fields("Linetype").Value
      End If
      If IsDBNull(rs.Fields("HatchAngle").Value) = True Then
        tmpangle = "0"
      Else
        tmpangle = rs.Fields("Hatchangle").Value
      End If
      If IsDBNull(rs.Fields("EraseBoundry").Value) = True Then
        tmpErase = "0"
      Else
        tmpErase = rs.Fields("EraseBoundry").Value
      End If

    End If
    rs.Close()
    Return tmpText & "|" & tmpLayer & "|" & tmpColor & "|" & tmpWidth & "|" & tmphscale & "|" & tmpPattern & "|" & tmpminLen & "|" & tmpLinetype & "|" & tmpangle & "|" & tmpErase


' Any failure, including an empty recordset, lands here and closes globalDbs.
ErrorHandler:
    If globalDbs.State = ADODB.ObjectStateEnum.adStateOpen Then globalDbs.Close()
    Return ""

  End Function
  Function findXDist(ByRef Sta As Double, ByRef SID As Integer) As Double
    On Error GoTo ErrorHandler
    Dim theSQL As String
    Dim rs As New ADODB.Recordset

    ' The station is matched within a small window rather than exactly; for example, Sta = 100
    ' matches stations above 99.999999 and below 100.0000001.
    theSQL = "select [XDist] from [UBandSyms] WHERE [Station] < " & Sta + 0.0000001 & " AND [STATION] >" & Sta - 0.000001 & " and [AID] = " & alignID & " and [SID] = " & SID
    If globalDbs.State = ADODB.ObjectStateEnum.adStateClosed Then globalDbs.Open(DwgDB)
    rs.Open(theSQL, globalDbs, 1, 3)

    Dim dist As Double

    ' Only the first matching row is used, and a null XDist counts as 0.
    If IsDBNull(rs.Fields("XDist").Value) = True Then
      dist = 0.0
    Else
      dist = rs.Fields("XDist").Value
    End If

    rs.Close()
    Return dist

' A failed lookup returns 0, which looks the same as a stored offset of 0.
ErrorHandler:
    If globalDbs.State = ADODB.ObjectStateEnum.adStateOpen Then globalDbs.Close()
    Return 0

  End Function
  Function InsertPSSymbolwText(ByRef Name As String, ByRef PT1() As Double, ByRef hgt As Double, ByRef Symlayer As String, ByRef xdataType As Object, ByRef xdata As Object, ByRef txt As String)
    Dim i As Integer, j As Integer
    Dim NewBlock As AcadBlockReference
    Dim layr As Object

    ' Makes sure the target layer exists before the block is assigned to it.
    layr = ThisDrawing.Layers.Add(Trim(Symlayer))

    On Error GoTo Draw_Error
    ' The block is scaled uniformly by hgt on X, Y and Z, with rotation 0.
    NewBlock = CType(ThisDrawing.PaperSpace, IAcadPaperSpace).InsertBlock(PT1, Name, hgt, hgt, hgt, 0)
    NewBlock.Layer = Trim(Symlayer)
    NewBlock.SetXData(xdataType, xdata)
    ' A single space means "no text"; any other value is written to every attribute of the block.
    If txt <> " " Then
      Dim attribs As Object = NewBlock.GetAttributes
      For i = LBound(attribs) To UBound(attribs)
        attribs(i).TextString = txt
      Next
      attribs = System.DBNull.Value
    End If

    NewBlock.Update()

    NewBlock = Nothing
    layr = Nothing

' An error jumps past the remaining steps, and the function returns without a value.
Draw_Error:


  End Function
End Class
