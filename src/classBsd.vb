Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.Interop
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.Interop.Common

''' <summary>
''' Holds one surface record as plain properties; SurfDefs starts as Nothing and must be assigned
''' before use.
''' </summary>
Public Class Bsd_Surface
  Public Property SID As Integer
  Public Property AID As Integer
  Public Property PID As Integer
  Public Property Name As String
  Public Property Type As Integer
  Public Property Layer As String
  Public Property Station As Double
  Public Property Elevation As Double
  Public Property Desc As String
  Public Property Code As String
  Public Property SYMID As Integer
  Private _TSYMID As Integer
  ''' <summary>
  ''' Exposed as Long but stored as Integer, so CInt throws OverflowException for values outside
  ''' Integer range, such as 3000000000.
  ''' </summary>
  Public Property TSYMID As Long
    Get
      Return _TSYMID
    End Get
    Set(value As Long)
      _TSYMID = CInt(value)
    End Set
  End Property
  Public Property ANNOID As Integer
  Public Property Location As Integer
  Public Property GenLine As Integer
  Public Property Color As Integer
  Public Property priority As Integer
  ''' <summary>
  ''' Each element is a BSD_SurfDefs wrapper that holds its own list, so definitions sit two levels
  ''' down.
  ''' </summary>
  Public SurfDefs As List(Of BSD_SurfDefs)
End Class

''' <summary>
''' BSD_Surfaces and BSD_SurfDefs only wrap a list field that stays Nothing until a caller creates
''' it.
''' </summary>
Public Class BSD_Surfaces
  Public Surface As List(Of Bsd_Surface)
End Class
Public Class BSD_Surface_Def
  Public Property SDID As Integer
  Public Property SID As Integer
  Public Property Station As Double
  Public Property Elevation As Double
  Public Property OrginalValue As Double
  Public Property PercentSlope As Double
  Public Property Distance As Double
End Class

Public Class BSD_SurfDefs
  Public SurfDef As List(Of BSD_Surface_Def)
End Class
