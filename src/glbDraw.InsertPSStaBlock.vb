' Places and annotates profile-sheet graphics in paper space of the active drawing. The drawing,
' database name, alignment id, profile point arrays and scale settings are all shared across these
' methods. A station block is inserted, tagged with xdata and has attributes filled from
' configured tag names. A solid hatch is built around a given entity with xdata and a hyperlink.
' ConvertShtProfile3PtGV flattens the station/elevation pairs in shtProfPts into x,y,0 triples in
' plinepts, and DrawLineFromPlPoints draws consecutive triples of such an array as separate lines.
Imports System.Data.OleDb
Imports Autodesk.AutoCAD.Interop
Imports Autodesk.AutoCAD.Interop.Common
Imports DevExpress.ClipboardSource.SpreadsheetML
Imports DevExpress.Utils
Imports bsd_database_updates.sqliteUtility

Imports System.Runtime.InteropServices
Imports System.Threading.Thread


Imports acad = Autodesk.AutoCAD.Interop.AcadApplication
Imports bsd_database_updates.modAccessDB
Imports System.Transactions
Imports Microsoft.Win32
Imports BSELicenseManagement.ModuleSecurity
Imports BSELicenseManagement.Usage
Imports BSELicenseManagement
Imports System.Windows.Forms
Imports Autodesk.AutoCAD.Runtime
Imports System.Diagnostics.CodeAnalysis
Imports Autodesk.AutoCAD.Geometry

Partial Public Class glbDraw


    ''' <summary>
    ''' Inserts block Name in paper space at PT1 on layer blklayer and fills its station,
    ''' description, point, record and elevation attributes. Because SF is ByRef, the caller's scale
    ''' variable is also set to 1 when viewport scaling is off.
    ''' </summary>
    Public Function InsertPSStaBlock(ByRef Name As String, ByRef PT1 As Object, ByRef SF As Double, ByRef Aid As String, ByRef blklayer As String, ByRef sht As Integer, ByRef Desc As String, ByRef Pnt As String, ByRef station As String, ByRef Recrd As String, Optional ByRef Elevation As String = "") As AcadObject

        Dim spObjBlock As Autodesk.AutoCAD.Interop.Common.AcadBlockReference
        Dim sBlockName As String
        Dim BlkLib As Autodesk.AutoCAD.Interop.Common.AcadObject
        Dim XDataType(3) As Short
        Dim XDataValue(3) As Object

        ' Any failure leaves through ErrorExit, where it is logged and the function then returns
        ' Nothing.
        On Error GoTo ErrorExit
        ' The layer is created first so the assignment to spObjBlock.Layer further down cannot
        ' fail on a missing layer.
        If Not (DoesLayerExist(Trim(blklayer))) Then
            CreateLayer(Trim(blklayer), 0, "Continuous")
        End If

        'current settings

        Dim StaTag As String = US.GetSettings("AlignmentDB", "SheetExtract", "cboStationTag", "station", "<DEFAULT>", "<NA>")
        Dim DescTag As String = US.GetSettings("AlignmentDB", "SheetExtract", "cboDescTag", "desc", "<DEFAULT>", "<NA>")
        Dim PntTag As String = US.GetSettings("AlignmentDB", "SheetExtract", "cboPointTag", "point", "<DEFAULT>", "<NA>")
        Dim RecTag As String = US.GetSettings("AlignmentDB", "SheetExtract", "cboRecordTag", "record", "<DEFAULT>", "<NA>")
        ' The elevation tag defaults to "<NONE>", so unless a tag is configured, only an attribute
        ' literally named <NONE> would be matched.
        Dim EleTag As String = US.GetSettings("AlignmentDB", "SheetExtract", "cboElevationTag", "<NONE>", "<DEFAULT>", "<NA>")

        'Fill Array with Xdata 
        XDataType(0) = 1001
        ' Xdata layout is application name (code 1001) followed by three code-1000 entries:
        ' drawing database, alignment id and sheet number; each type index pairs with the same
        ' value index.
        XDataValue(0) = "AD_SHT032404STATION"
        XDataType(1) = 1000
        XDataValue(1) = DwgDB
        XDataType(2) = 1000
        XDataValue(2) = Aid
        XDataType(3) = 1000
        XDataValue(3) = sht

        If bViewportScale = False Then
            SF = 1
        End If

        ' Uniform scale SF on all three axes and rotation 0.
        spObjBlock = ThisDrawing.PaperSpace.InsertBlock(PT1, Name, SF, SF, SF, 0)
        spObjBlock.SetXData(XDataType, XDataValue)

        Dim TagStr, VarVal
        ' Dynamic blocks are read through their property list and others through attribute
        ' references; both are accessed late-bound through tagstring and TextString.
        If spObjBlock.IsDynamicBlock Then
            TagStr = spObjBlock.GetDynamicBlockProperties
        Else
            TagStr = spObjBlock.GetAttributes
        End If

        Dim i As Integer
        ' Each entry is compared case-insensitively against every configured tag, so an entry
        ' matching several tags is written once per match and the last match in station, desc,
        ' point, record, elevation order wins. For example, entry "STATION" with StaTag "station"
        ' receives station when ActiveBorder.BdrFromTag is not DBNull.
        For i = LBound(TagStr) To UBound(TagStr)
            If UCase(TagStr(i).tagstring) = UCase(StaTag) Then
                If Not IsDBNull(ActiveBorder.BdrFromTag) Then
                    TagStr(i).TextString = station
                End If
            End If
            If UCase(TagStr(i).tagstring) = UCase(DescTag) Then
                If Not IsDBNull(ActiveBorder.BdrToTag) Then
                    TagStr(i).TextString = Desc
                End If
            End If
            If UCase(TagStr(i).tagstring) = UCase(PntTag) Then
                If Not IsDBNull(ActiveBorder.BdrNameTag) Then
                    TagStr(i).TextString = Pnt
                End If
            End If
            If UCase(TagStr(i).tagstring) = UCase(RecTag) Then
                If Not IsDBNull(ActiveBorder.BdrRev) Then
                    TagStr(i).TextString = Recrd
                End If
            End If
            If UCase(TagStr(i).tagstring) = UCase(EleTag) Then
                If Not IsDBNull(ActiveBorder.BdrRev) Then
                    TagStr(i).TextString = Elevation
                End If
            End If
        Next
        TagStr = System.DBNull.Value

        spObjBlock.Layer = Trim(blklayer)

        spObjBlock.Update()
        ' Returned only on success; any error jumps past this, so the result stays Nothing.
        InsertPSStaBlock = spObjBlock
        spObjBlock = Nothing
        Exit Function

ErrorExit:
        glbu1.Write_Error_Log(Err.Description, 0, 0)

    End Function


    ''' <summary>
    ''' Returns a line spacing for text at height hgt. It builds the first word, with the spaces
    ''' after it, as temporary text at the origin, then scales the top of its bounding box by 1.25.
    ''' </summary>
    Private Function getnewline(ByRef txt As String, ByRef hgt As Double) As Double
        Dim coords2(2) As Double
        Dim BB(2) As Object
        ' Finds the first space, then walks past the spaces that follow. "AB  CD" gives k=5 and
        ' WordCheck "AB  ". "ABC" with no space gives k=4 and WordCheck "ABC". For "AB " the loop
        ' ends on the space with k=3, so WordCheck is "AB".
        Dim k As Short = InStr(1, txt, " ", CompareMethod.Text)
        If k = 0 Then k = Len(txt) + 1
        Dim ii As Short
        Dim chk, WordCheck As String
        Dim txtobj As Autodesk.AutoCAD.Interop.Common.AcadText

        For ii = k To Len(txt)
            chk = Mid(txt, ii, 1)
            If chk <> " " Then
                k = ii
                Exit For
            Else
                k = ii
            End If
        Next
        WordCheck = Mid(txt, 1, k - 1)

        coords2(0) = 0
        coords2(1) = 0
        coords2(2) = 0

        txtobj = ThisDrawing.ModelSpace.AddText(WordCheck, coords2, hgt)
        txtobj.GetBoundingBox(BB(0), BB(1))

        ' BB(1) is the upper-right corner; since the text sits at the origin, its Y is the height
        ' above the baseline.
        getnewline = BB(1)(1)
        ' A box top of 2.0 gives a spacing of 2.5.
        getnewline *= 1.25
        txtobj.Delete()
    End Function

    'This function translates a ModelSpace coordinate to PaperSpace and return
    Public Function TranslateXCoord(ByRef pt As Object, ByRef XReturned As Double, ByRef YReturned As Double) As Double
        Dim acapp As Object
        Dim acdoc As Autodesk.AutoCAD.Interop.AcadDocument
        Dim ptarr(3) As Short
        Dim ptdata(3) As Object
        Dim acUtility As Autodesk.AutoCAD.Interop.AcadUtility
        Dim pt2 As Object
        Dim CoordinatesIn(2) As Double
        Dim CoordinatesOut As Double()

        Try
            ' This lookup only detects whether a drawing is open; on failure the function returns
            ' 0 and leaves the outputs untouched.
            Dim activeDoc As Autodesk.AutoCAD.Interop.AcadDocument = Autodesk.AutoCAD.ApplicationServices.DocumentExtension.GetAcadDocument(Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument)

        Catch ex As System.Exception
            MsgBox("No Active .dwg Open. Please Open a .dwg file.", MsgBoxStyle.Information, "Information")
            Exit Function
        End Try
        Try

            acdoc = ThisDrawing
            acUtility = acdoc.Utility

            Dim VpacPv As AcadPViewport
            VpacPv = ThisDrawing.ActivePViewport
            ' The final argument 0 marks pt as a point rather than a displacement; paper-space DCS
            ' is reached through the display DCS of the current viewport.
            pt2 = acUtility.TranslateCoordinates(pt,
                                                 Autodesk.AutoCAD.Interop.Common.AcCoordinateSystem.acWorld,
                                                 Autodesk.AutoCAD.Interop.Common.AcCoordinateSystem.acDisplayDCS,
                                                 0)

            pt2 = acUtility.TranslateCoordinates(pt2,
                                                 Autodesk.AutoCAD.Interop.Common.AcCoordinateSystem.acDisplayDCS,
                                                 Autodesk.AutoCAD.Interop.Common.AcCoordinateSystem.acPaperSpaceDCS,
                                                 0)

            XReturned = pt2(0)
            TranslateXCoord = pt2(0)
            YReturned = pt2(1)
            Err.Clear()

        Catch COMerr As System.Runtime.InteropServices.COMException

            ' A COM failure returns 0, and the outputs keep whatever they held before.
            Exit Function
        End Try
    End Function
    ''' <summary>
    ''' Builds a solid, associative hatch in paper space bounded by obj, tags it with xdata and
    ''' attaches hypertext as a hyperlink.
    ''' </summary>
    Public Sub hatchobject(ByRef obj As Object, ByRef band As String, ByRef layer As String, ByRef hypertext As String, ByRef i As Integer)
        Dim ptarr(3) As Short
        Dim ptdata(3) As Object
        Dim hatchobj As Autodesk.AutoCAD.Interop.Common.AcadHatch
        Dim hyperlinks As Autodesk.AutoCAD.Interop.Common.AcadHyperlinks
        Dim objhyper As Autodesk.AutoCAD.Interop.Common.AcadHyperlink
        Dim Atts(0) As Autodesk.AutoCAD.Interop.Common.AcadEntity
        Atts(0) = obj
        Try
            ' Refreshes the shared ThisDrawing to the active document before drawing into it.
            ThisDrawing = Autodesk.AutoCAD.ApplicationServices.DocumentExtension.GetAcadDocument(Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument)
        Catch ex As System.Exception
            MsgBox("No Active .dwg Open. Please Open a .dwg file.", MsgBoxStyle.Information, "Information")
            Exit Sub
        End Try

        hatchobj = ThisDrawing.PaperSpace.AddHatch(0, "Solid", True)

        'This procedure use the attributes list or object to define the hatched object

        hatchobj.AppendOuterLoop(Atts)
        ' Evaluate computes the fill once the boundary loop has been appended.
        hatchobj.Evaluate()
        hatchobj.Layer = layer

        'add Xdata to object
        ptarr(0) = 1001
        ' Same xdata layout as the station block: application name band, database, shared alignID
        ' and index i.
        ptdata(0) = band
        ptarr(1) = 1000
        ptdata(1) = DwgDB
        ptarr(2) = 1000
        ptdata(2) = alignID
        ptarr(3) = 1000
        ptdata(3) = i
        hatchobj.SetXData(ptarr, ptdata)

        'Applies the hyperlink to the object selected
        hyperlinks = hatchobj.Hyperlinks
        ' The one string serves as URL, description and named location.
        objhyper = hyperlinks.Add(hypertext)
        objhyper.URL = hypertext
        objhyper.URLDescription = hypertext
        objhyper.URLNamedLocation = hypertext
        hatchobj.Update()

        hyperlinks = Nothing
        objhyper = Nothing
        hatchobj = Nothing
    End Sub
    ''' <summary>
    ''' Always returns 1. Elevations are scaled by GroupScale/Vscale. With GroupScale 100 and Vscale
    ''' 10, SFv is 10 and an elevation of 5 becomes y 50.
    ''' </summary>
    Function ConvertShtProfile3PtGV(Vscale As Double) As Long
        Dim AbsVscale As String
        Dim AbsGroupScale As String
        Dim maxx As Long
        Dim i As Long
        Dim j As Long
        Dim SFv As Double
        Dim SFh As Double
        Dim dist As Double

        AbsVscale = Vscale
        AbsGroupScale = GroupScale
        Dim StationNorthBound As Boolean = US.GetSettings("AlignmentDB", "SheetExtract", "Direction", True, "<DEFAULT>", "<NA>")

        If (AbsVscale > 0) Then
            SFv = AbsGroupScale / AbsVscale
        End If
        ' A zero or negative Vscale leaves SFv at 0, as does a zero or negative ratio, and either
        ' falls back to 1.
        If SFv <= 0 Then SFv = 1

        ' Cuts plinepts to one element so earlier contents do not survive.
        ReDim Preserve plinepts(0)

        maxx = UBound(shtProfPts, 2)
        j = 0
        ' At least two points are needed; with one, plinepts stays a single element.
        If (maxx > 0) Then
            dist = shtProfPts(0, 0)
            For i = 0 To maxx
                ReDim Preserve plinepts(j)
                If StationNorthBound Then
                    plinepts(j) = shtProfPts(0, i)
                Else
                    If (i = 0) Then
                        plinepts(j) = shtProfPts(0, i)
                    Else
                        ' Mirrors stations about the first one: with a first station of 100,
                        ' station 130 maps to 70.
                        plinepts(j) = dist - (shtProfPts(0, i) - shtProfPts(0, 0))
                    End If
                End If
                j = j + 1
                ReDim Preserve plinepts(j)
                plinepts(j) = shtProfPts(1, i) * SFv
                j = j + 1
                ReDim Preserve plinepts(j)
                plinepts(j) = 0
                ' After the loop plinepts holds exactly 3 values per point.
                j = j + 1
            Next i
        End If

        ConvertShtProfile3PtGV = 1

    End Function
    ''' <summary>
    ''' Draws one paper-space line per pair of consecutive x,y,z triples. Each line is shifted by
    ''' the vector from pt1 to pt2 and gets layer lyr and the given xdata.
    ''' </summary>
    Sub DrawLineFromPlPoints(MaxDist As Double, plinepts() As Double, xdataType As Object, xdata As Object, pt1 As Object, pt2 As Object, lyr As String)
        Dim k As Long
        Dim s As Long
        Dim e(2) As Double
        Dim s1(2) As Double
        Dim s2(2) As Double
        Dim Lne As AcadLine
        Dim plpr As AcadPolyline

        ThisDrawing = Autodesk.AutoCAD.ApplicationServices.DocumentExtension.GetAcadDocument(Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument)
        On Error GoTo ErrorExit

        ' Stops three short of the end so k+5 stays in bounds. Nine values (UBound 8) give s=5 and
        ' segments at k=0 and k=3.
        s = UBound(plinepts) - 3

        For k = 0 To s Step 3
            s1(0) = plinepts(k)
            s1(1) = plinepts(k + 1)
            s1(2) = plinepts(k + 2)

            s2(0) = plinepts(k + 3)
            s2(1) = plinepts(k + 4)
            s2(2) = plinepts(k + 5)

            ' Only the x run is checked. A descending x, as the mirrored layout produces, gives a
            ' negative run that passes whenever MaxDist is zero or more.
            If MaxDist >= s2(0) - s1(0) Then
                Lne = ThisDrawing.PaperSpace.AddLine(s1, s2)
                Lne.Layer = lyr
                Lne.Move(pt1, pt2)
                Lne.SetXData(xdataType, xdata)
            Else
                ' The first segment longer than MaxDist ends all drawing, including any shorter
                ' segments after it.
                Exit Sub
            End If
        Next
        Exit Sub

ErrorExit:
        ' Lines added before an error remain in the drawing.
        glbu1.Write_Error_Log(Err.Description, 0, 0)
    End Sub
End Class
