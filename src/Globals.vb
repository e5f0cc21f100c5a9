Imports System.Runtime.InteropServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports AcadApplication = Autodesk.AutoCAD.ApplicationServices.Core.Application
Imports DataTable = System.Data.DataTable
Imports DataColumn = System.Data.DataColumn
Imports DataRow = System.Data.DataRow

Partial Public Module Globals

    ''' <summary>
    ''' OLE DB connection string for the project database. Each helper here that builds its own
    ''' OleDbConnection uses it. DoesStyleExistinTSYMTable also looks inside it for .MDB or .ACCDB
    ''' to choose between ucase and upper.
    ''' </summary>
    Public Property ProjectConnectionString As String

    Public Property SeedConnectionString As String = ""
    Public Property sProjectFolder As String = ""

    Public _sUserName As String = String.Empty
    Public _sPassword As String = String.Empty
    Public _sDatabase As String = String.Empty
    Public Property Units As String
    ''' <summary>
    ''' Prefix written directly in front of each bracketed table name. For example, a value of dbo.
    ''' turns {0}[Defaults] into dbo.[Defaults], so the prefix must carry its own trailing dot.
    ''' </summary>
    Public Property platSchemaName As String = ""
    Public Property plat_isLicensed As Boolean
    Public Property Enterprise As Boolean


    Public Property TemplatePlanFrameHeight As Double
    Public Property Templateplanframewidth As Double
    Public Property TemplatePlanTopMargin As Double
    Public Property TemplatePlanLeftMargin As Double
    Public Property TemplatePlanRightMargin As Double
    Public Property TemplateBottomMargin As Double
    Public Property TemplateBottomHeight As Double


    Public Property NALocation As Point2d
    Public Property TemplateLayer As String
    Public Property PlatGroupID As Integer
    Public Property UseUpperCaseForAttributes As Boolean = False
    Public Property precision As Integer = 2
    Public Property pSelectedAlignment As Polyline = Nothing
    Public Property m_app As Autodesk.AutoCAD.ApplicationServices.Application
    Public Property sProjectGDBPath As String
    ''' <summary>
    ''' Key of the current alignment. ReadAlignment, getsheetname, DoesSurfaceExist,
    ''' GetPointFromDatabase and GetLineName all filter on it, so it must be set before they are
    ''' called.
    ''' </summary>
    Public Property aid As Integer

    Public Property sProjectName As String
    Public Property ProjID As Integer = -1
    Public Property SID As Integer = -1
    Public Property sAlignmentName As String = ""
    Public Property sProjectLocation As String = ""
    Public Property dtCross As New DataTable()
    ''' <summary>
    ''' ReadAlignment sets this to a polyline and passes it to AcadUtil.deleteEntity right after
    ''' flashing it, so do not assume it remains in the drawing afterwards.
    ''' </summary>
    Public Property RouteHorizontal3d As Polyline3d
    ''' <summary>
    ''' Nothing until ReadAlignment runs; it then holds the alignment's type-0 Point rows as 3D
    ''' vertices, in query order.
    ''' </summary>
    Public Property AlignmentPointcoll As Point3dCollection = Nothing

    Public Property pRouteHorizontal As Polyline

    ''' <summary>
    ''' Win32 import that fills a RECT with a window's screen coordinates; ByRef lets the native
    ''' call write into the caller's structure.
    ''' </summary>
    <DllImport("user32.dll", EntryPoint:="GetWindowRect", ExactSpelling:=True, CharSet:=CharSet.Auto, SetLastError:=True, CallingConvention:=CallingConvention.StdCall)>
    Public Function GetWindowRect(ByVal hwnd As IntPtr, ByRef lprect As RECT) As Boolean
    End Function

    ''' <summary>
    ''' Bound to the host executable's exported C++ symbol with the Cdecl convention. If the symbol
    ''' is absent, the first call throws EntryPointNotFoundException; the declaration itself does
    ''' not.
    ''' </summary>
    <DllImport("acad.exe", EntryPoint:="?acedSetCurrentVPort@@YA?AW4ErrorStatus@Acad@@PBVAcDbViewport@@@Z", CallingConvention:=CallingConvention.Cdecl)>
    Public Function acedSetCurrentVPort(ByVal AcDbVport As IntPtr) As IntPtr
    End Function

    ''' <summary>
    ''' Host drawing call that takes the two end points as coordinate arrays and the colour and
    ''' highlight as integers. It is declared Cdecl to match the export.
    ''' </summary>
    <DllImport("acad.exe", EntryPoint:="acedGrDraw", CallingConvention:=CallingConvention.Cdecl)>
    Public Function acedGrDraw(ByVal fromPoint() As Double, ByVal toPoint() As Double, ByVal color As Integer, ByVal hl As Integer) As Integer
    End Function

    ''' <summary>
    ''' Frees a GDI object handle. ConvertToBitmapSource needs it because the managed Bitmap does
    ''' not release the HBITMAP returned by GetHbitmap.
    ''' </summary>
    <DllImport("gdi32.dll", EntryPoint:="DeleteObject")>
    Private Function DeleteObject(ByVal hObject As IntPtr) As Boolean
    End Function

    Public Property Stationprecision As Integer = 2
    Public Property dDataFrameWidth As Double = 0.0
    Public Property dDataFrameHeight As Double = 0.0
    Public Property LargestElevDiff As Double = -1

 
    ''' <summary>
    ''' Sequential layout keeps the fields in the native order left, top, right, bottom, which
    ''' GetWindowRect writes into; reordering the fields would scramble the values.
    ''' </summary>
    <Runtime.InteropServices.StructLayout(Runtime.InteropServices.LayoutKind.Sequential)>
    Public Structure RECT
        Public left As Integer
        Public top As Integer
        Public right As Integer
        Public bottom As Integer

        Public Sub New(ByVal l As Integer, ByVal t As Integer, ByVal r As Integer, ByVal b As Integer)
            left = l
            top = t
            right = r
            bottom = b
        End Sub

        Public Overrides Function ToString() As String
            ' Prints the edges and then the size. For example, left 10, top 20, right 110, bottom
            ' 70 gives L:10 R:110 T:20 B:70 W:100 H:50.
            Return New String("L:" + left.ToString() + " R:" + right.ToString() + " T:" + top.ToString() + " B:" +
                              bottom.ToString() + " W:" + Width().ToString() + " H:" + Height().ToString())
        End Function

        ''' <summary>
        ''' Width and Height are computed from the edges on each call and never stored, so they stay
        ''' in step when an edge field changes.
        ''' </summary>
        Public Function Width() As Integer
            Return right - left
        End Function

        Public Function Height() As Integer
            Return bottom - top
        End Function
    End Structure

    Private Class tmpobj
        Public Property x As Double
        Public Property tagname As String = ""
    End Class

#Region "Classes for menu form"
    Public Class LType
        Public Property LTName As String
        Public Property ltBMP() As System.Drawing.Bitmap
    End Class
    ''' <summary>
    ''' Grid row for one surface point, bound through FormData.surfacepoints; Station is kept as
    ''' text and Elevation as a number.
    ''' </summary>
    Public Class SurfaceData
        Private _sid As Integer
        Private _station As String
        Private _elevation As Double
        Private _cover As Double
        Public Property SID As Integer
            Get
                Return _sid
            End Get
            Set(value As Integer)
                _sid = value
            End Set
        End Property
        Public Property Station As String
            Get
                Return _station
            End Get
            Set(value As String)
                _station = value
            End Set
        End Property
        Public Property Elevation As Double
            Get
                Return _elevation
            End Get
            Set(value As Double)
                _elevation = value
            End Set
        End Property
        Public Property Cover As String
            Get
                Return _cover
            End Get
            Set(value As String)
                _cover = value
            End Set
        End Property
    End Class
    ''' <summary>
    ''' Describes one block attribute and where its value comes from. IsSpatial starts True, so a
    ''' new entry counts as spatial until set otherwise.
    ''' </summary>
    Public Class AttributeData
        Public Property index As Integer = 0
        Public Property Name As String = ""
        Public Property IsUsed As Boolean = False
        Public Property FieldSource As String = ""
        Public Property LayerSource As String = ""
        Public Property TableSource As String = ""
        Public Property IsSpatial As Boolean = True

        Public Property Location As String = ""
        Public Property position As Autodesk.AutoCAD.Geometry.Point3d
        Public Property Prompt As String = ""

    End Class
    ''' <summary>
    ''' Pairs a drawing attribute name with the data it maps to. Setting IsMapped also looks up
    ''' MapValue from AttName, so AttName must be assigned before IsMapped.
    ''' </summary>
    Public Class attmatch
        Private _ismapped As Boolean = False
        Private _attname As String = ""
        Public Property AttName As String
            Get
                Return _attname
            End Get
            Set(value As String)
                _attname = value
            End Set
        End Property
        Public Property AttMatch As String
        Public Property IsMapped() As Boolean
            Get
                Return _ismapped
            End Get
            Set(ByVal Value As Boolean)
                _ismapped = Value
                ' The lookup runs on every assignment, True or False, and compares exact
                ' upper-case text. A name that is not listed leaves MapValue at its previous
                ' value, which is empty for a new object.
                Select Case _attname
                    Case Is = "SCALE"
                        MapValue = "OwnTag1"
                    Case Is = "HORIZONTAL SCALE"
                        MapValue = "HScale"
                    Case Is = "VERTICAL SCALE"
                        MapValue = "VScale"
                    Case Is = "TIME STAMP"
                        MapValue = "OwnTag2"
                    Case Is = "COMPANY NAME"
                        MapValue = "OwnTag3"
                    Case Is = "CLIENT NAME"
                        MapValue = "OwnTag4"
                    Case Is = "PROJECT NAME"
                        MapValue = "OwnTag5"
                    Case Is = "FROM STA"
                        MapValue = "FromSTA"
                    Case Is = "TO STA"
                        MapValue = "ToSTA"
                    Case Is = "DRAWN BY"
                        MapValue = "Drawn"
                    Case Is = "DRAWN BY DATE"
                        MapValue = "DRDate"
                    Case Is = "CHECKED BY"
                        MapValue = "Checked"
                    Case Is = "CHECKED BY DATE"
                        MapValue = "CHDate"
                    Case Is = "APPROVED BY"
                        MapValue = "OwnTag6"
                    Case Is = "APPROVED BY DATE"
                        MapValue = "OwnTag7"
                    Case Is = "COUNTY/STATE"
                        MapValue = "OwnTag8"
                    Case Is = "DRAWING NUMBER"
                        MapValue = "OwnTag9"
                    Case Is = "REVISION"
                        MapValue = "Rev"
                End Select
            End Set
        End Property

        Public Property MapChoices As Collections.ObjectModel.ObservableCollection(Of String)
        Public Property MapValue As String = ""
    End Class

    Public Class taginfo
        Public Property isIncluded As Boolean = False
        Public Property tagname As String = ""
        Public Property fieldsource As String = ""

    End Class
    ''' <summary>
    ''' Properties declared without As are of type Object, so any value fits and callers must
    ''' convert on reading.
    ''' </summary>
    Public Class DwgTextStyles
        Property TextStyleName
        Property TextSize
        Property Font
        Property BigFontFileName
        Property HotDog As Boolean
    End Class
    Public Class DrawingTextStyle
        Property SymID As String
        Property sName As String
        Property Image As Object
    End Class

    Public Class DrawingLayerSymbols
        Public Property SymID As String
        Public Property sName As String
        Public Property LayerColor As Integer
        Public Property Image As Object
        Public Property LayerColorImage As Object
        Public Property FrozenState As Object
        Public Property LayerState As Object
        Public Property LTName As String
        Public Property LayerOn As Boolean = False
    End Class
    Public Class LayerColors
        Public Property SymID As String
        Public Property sName As String
        Public Property LayerColor As Integer
        Public Property Image As Windows.Media.Imaging.BitmapImage
        Public Property LayerColorImage As Windows.Media.Imaging.BitmapImage
    End Class
    Public Class LinearSymbols
        Public Property SymID As String
        Public Property sDescription As String
        Public Property Image As Object
        Public Property Sym As Bitmap
    End Class

    Public Class CrossTypes
        Public Property Name As String
        Public Property ID As Integer
        Public Property IsChecked As Boolean
    End Class

    ''' <summary>
    ''' Viewport layer choice that persists itself: setting LayerIsOn inserts or deletes a Defaults
    ''' row at once. LayersName must therefore be set first, and each toggle costs a database write.
    ''' </summary>
    Public Class platAMViewportLayer
        Public Property ObjectID As ObjectId
        Private _islayerOn As Boolean = False
        Private _layersname As String = ""
        Public Property LayersName() As String
            Get
                Return _layersname
            End Get
            Set(ByVal Value As String)
                _layersname = Value
            End Set
        End Property
        Public Property LayerIsOn() As Boolean
            Get
                Return _islayerOn
            End Get
            Set(ByVal Value As Boolean)
                _islayerOn = Value
                Dim strup As New clsDataBaseDefaultsUpdate()
                If _islayerOn = True Then
                    ' True adds a Defaults row in category AreaMapViewportLayer, setting
                    ' LayerName, with the layer name as its value and Environment.UserName passed
                    ' along.
                    strup.InsertDefault("AreaMapViewportLayer", "LayerName", _layersname, "SkylinePlat", Environment.UserName, "TEXT",
                                        False)
                Else
                    ' False removes every row with that category, setting and layer name, so
                    ' duplicates left by repeated True toggles are all cleared together.
                    Dim sQuery As String =
                            "DELETE from {0}[Defaults] WHERE Category = '{1}' and Name = 'SkylinePlat' and setting = 'LayerName' and [Value] = '{2}'"
                    ' SqlTextLiteral doubles the quotes in the layer name, so PIPE'S is sent as
                    ' PIPE''S and stays inside the literal.
                    clsMain.ExecuteQuery(String.Format(sQuery, Globals.platSchemaName, "AreaMapViewportLayer", SqlTextLiteral(_layersname)), False)
                End If
            End Set
        End Property
    End Class

    ''' <summary>
    ''' Plain counterpart of platAMViewportLayer: LayerOn is an ordinary auto-property with no
    ''' database side effect.
    ''' </summary>
    Public Class PlatViewportLayer
        Public Property ObjectID() As ObjectId
        Public Property LayerName() As String
        Public Property LayerOn() As Boolean = False
    End Class
    Public Class platProjects
        Public Property ProjectName() As String
        Public Property ProjectAlias() As String
        Public Property ProjectDescription() As String
        Public Property ProjectLocation() As String
        Public Property ProjectMXD() As String
        Public Property ProjID() As Integer
    End Class

    Public Class LabelAdditions
        Property AdditionName() As String
        Property AdditionValue() As String
    End Class

#End Region

    Public Property workingDocument As Autodesk.AutoCAD.ApplicationServices.Document
    ''' <summary>
    ''' Initialised once, when the module is first used, so it keeps the document that was active at
    ''' that moment. LineTypeOfLayer and GetObjectIdFromLineType fetch the active document again
    ''' instead of reading this.
    ''' </summary>
    Public Property ACADDrawing As Autodesk.AutoCAD.ApplicationServices.Document = AcadApplication.DocumentManager.MdiActiveDocument

    ''' <summary>
    ''' Nothing until PopulateTextStyleList first runs. After that, the method clears and refills
    ''' this same list, and GetTextStyleByName searches it.
    ''' </summary>
    Public Property lstTextStyles As List(Of TextStyle)
    Public Property LinearSyms As Collections.ObjectModel.ObservableCollection(Of LinearSymbols)
    ''' <summary>
    ''' ObservableCollection derives from Collection, so this list passes the CType in
    ''' setlayercomboitem when it is a combo's data source.
    ''' </summary>
    Public Property DrawingLayers As New Collections.ObjectModel.ObservableCollection(Of DrawingLayerSymbols)
    Public Property ltImagelist As New Collections.ObjectModel.ObservableCollection(Of ltimages)
    Public Property platlayerlist As List(Of String)
    Public Property tableListwithhandle As List(Of String)
    Public Property lstElevationTables As List(Of DataTable)
    Public Property DrawingTextStyles As Collections.ObjectModel.ObservableCollection(Of DrawingTextStyle)
    Public Property RemovedFromDwgAttributes As New Collections.ObjectModel.ObservableCollection(Of taginfo)
    Public Property DwgAttributes As Collections.ObjectModel.ObservableCollection(Of AttributeData)
    Public Property AttributeTags As Collections.ObjectModel.ObservableCollection(Of Globals.taginfo)
    Public Property allMapChoices As Collections.ObjectModel.ObservableCollection(Of String)
    Public Property attlisttoMatch As Collections.ObjectModel.ObservableCollection(Of attmatch)
    Public Property platViewportLayers As Collections.ObjectModel.ObservableCollection(Of Globals.PlatViewportLayer)
    ''' <summary>
    ''' Items are platAMViewportLayer objects, so switching one on or off through a bound control
    ''' writes to the Defaults table immediately.
    ''' </summary>
    Public Property platAreaMapViewportLayers As Collections.ObjectModel.ObservableCollection(Of Globals.platAMViewportLayer)
    ''' <summary>
    ''' GetBlocklist replaces this with a new collection on each call, so anything holding the old
    ''' instance will not see later rows.
    ''' </summary>
    Public Property TemplateBlocks As New Collections.ObjectModel.ObservableCollection(Of TemplateBlock)

    Public Property boudarylinesymbol As Integer
    Public Property bearingheadertextstyle As String = ""
    Public Property bearingitemtextstyle As String = ""
    Public Property routebearingcallouttextstyle As String = ""
    Public Property bearingtableLabelstyle As String = ""
    Public Property PIPointsymbol As Integer
    Public Property callouttextstyle As String = ""
    Public Property groundsym As String
    Public Property calloutlinesymbol As String
    Public Property ingressegresslinesysmbol As Integer
    Public Property profileroutelinelayer As String
    Public Property defaulttextsize As Double = 0.0625
    Public Property highpoint As Double = 0.0
    Public Property sCountiesLayer As String = ""
    Public Property sCountyField As String = ""
    Public Property sStateField As String = ""
    Public Property AppendPageNumber As Boolean

    Public Property ACADCOLORS As New Collections.ObjectModel.ObservableCollection(Of AcadUtil.AutoCadColors)
    ''' <summary>
    ''' Set by ReadAlignment from the Handle column of the current aid's Alignment row.
    ''' </summary>
    Public Property Alignmententity As Entity
    Public Class TemplateBlock
        Public Property BID() As Integer
        Public Property BlockName() As String
        Public Property BlockPath() As String
    End Class

    Public Class ltimages
        Property linetypename() As String
        Property Image() As Object
    End Class

    ''' <summary>
    ''' Immutable pair of linetype name and id. The read-only auto-properties are set through their
    ''' backing fields _Name and _objid, and only the constructor writes those.
    ''' </summary>
    Public Structure Linetype
        Public Sub New(ByVal name As String, ByVal id As ObjectId)
            _Name = name
            _objid = id
        End Sub

        Public ReadOnly Property Name() As String
        Public ReadOnly Property objid() As ObjectId
    End Structure
    Public Class tablefield
        Public Property sFieldName() As String
    End Class

    ''' <summary>
    ''' Finds a border of type 2 by name and returns its Path joined directly to BorderName, so Path
    ''' must end with a separator for the result to be a file path. An empty string means no match,
    ''' and only the first matching row is used.
    ''' </summary>
    Public Function getblocklocation(ByVal blockname As String) As String
        Dim sReturn As String = ""
        Dim dt As DataTable = clsMain.CreateDatatable(
            String.Format("SELECT * FROM {0}[Border] WHERE [BdrType] = {1} and [BorderName] = '{2}'", platSchemaName,
                          2, SqlTextLiteral(blockname)), False, Nothing)

        If dt.Rows.Count > 0 Then
            sReturn = dt.Rows(0)("Path") & dt.Rows(0)("Bordername")
        End If

        Return sReturn
    End Function

    ''' <summary>
    ''' Escapes text for a single-quoted SQL literal by doubling each quote, so AB'C becomes AB''C.
    ''' Nothing becomes an empty string, and the caller's format string supplies the surrounding
    ''' quotes.
    ''' </summary>
    Private Function SqlTextLiteral(ByVal value As String) As String
        If value Is Nothing Then Return ""
        Return value.Replace("'", "''")
    End Function

    ''' <summary>
    ''' Reads the TemplateLayer setting from the Defaults table and returns the first row's Value,
    ''' or an empty string when no row exists.
    ''' </summary>
    Public Function GetTemplateLayer() As String
        Dim sReturn As String = ""
        Try
            Dim dt = clsMain.CreateDatatable(
                String.Format(
                    "SELECT * FROM {0}[Defaults] WHERE [Category] = 'Template' and [Setting] = 'TemplateLayer' and [Name] = 'SkylinePlat'",
                    platSchemaName), False, Nothing)
            If dt.Rows.Count > 0 Then
                sReturn = dt.Rows(0)("Value")
            End If
        Catch ex As Autodesk.AutoCAD.Runtime.Exception
            sReturn = ""
        Finally

        End Try
        Return sReturn
    End Function

    ''' <summary>
    ''' Returns the first style whose name equals sTextStyle under the module's string comparison.
    ''' Returns Nothing when the list is unpopulated or has no match.
    ''' </summary>
    Public Function GetTextStyleByName(ByVal sTextStyle As String) As TextStyle
        If lstTextStyles IsNot Nothing Then
            For Each sT As TextStyle In lstTextStyles
                If sT.TextStyleName = sTextStyle Then Return sT
            Next
        End If
        Return Nothing

    End Function


    ''' <summary>
    ''' Returns all Defaults rows for a category and name, narrowed to one setting when Setting is
    ''' not empty. The SQL passes through ProcessQuery so it suits a SQL Server connection, and an
    ''' AutoCAD runtime error yields an empty table.
    ''' </summary>
    Public Function GetDefaultSettingDatatable(ByVal Category As String, ByVal name As String, _
                                      Optional ByVal Setting As String = "", Optional ByVal myconnection As OleDb.OleDbConnection = Nothing) As DataTable
        Dim dtRet As New DataTable
        Try
            Dim selstr As String = ""
            Dim settstr As String = ""

            ' The optional clause sits between category and name. For example, Category A, Setting
            ' B and name C give WHERE [Category] = 'A' and Setting = 'B' and Name = 'C'.
            If Setting <> "" Then
                settstr = String.Format(" and Setting = '{0}'", SqlTextLiteral(Setting))
            End If
            selstr = ProcessQuery(String.Format("SELECT * FROM {0}[Defaults] WHERE [Category] = '{1}'{2} and Name = '{3}'",
                                  platSchemaName, SqlTextLiteral(Category), settstr, SqlTextLiteral(name)))

            ' myconnection is forwarded unchanged to clsMain.CreateDatatable, letting a caller
            ' reuse its own connection.
            Dim dt As DataTable = clsMain.CreateDatatable(selstr, False, myconnection)
            dtRet = dt

        Catch ex As Autodesk.AutoCAD.Runtime.Exception

        End Try
        Return dtRet
    End Function

    ''' <summary>
    ''' Single-value form of the Defaults lookup. It builds the same query with or without the
    ''' setting clause and returns the first row's Value, or an empty string when nothing matches;
    ''' further matching rows are ignored.
    ''' </summary>
    Public Function GetDefaultSetting(ByVal Category As String, ByVal name As String, _
                                      Optional ByVal setting As String = "", Optional ByVal myconnection As OleDb.OleDbConnection = Nothing) As String
        Dim sReturn As String = ""

        Try
            Dim selstr As String = ""
            If setting <> "" Then
                selstr = ProcessQuery(String.Format("SELECT * FROM {0}[Defaults] WHERE [Category] = '{1}' and Name = '{2}' and SETTING = '{3}'",
                                                    platSchemaName, SqlTextLiteral(Category), SqlTextLiteral(name), SqlTextLiteral(setting)))
            Else
                selstr = ProcessQuery(String.Format("SELECT * FROM {0}[Defaults] WHERE [Category] = '{1}' and Name = '{2}'",
                                  platSchemaName, SqlTextLiteral(Category), SqlTextLiteral(name)))
            End If

            Dim dt As DataTable = clsMain.CreateDatatable(selstr, False, Nothing)
            If dt.Rows.Count > 0 Then
                sReturn = dt.Rows(0)("Value")
            End If

        Catch ex As Autodesk.AutoCAD.Runtime.Exception

        End Try
        Return sReturn
    End Function
    ''' <summary>
    ''' Two-way symbol lookup. Input whose Val is above 0 is taken as a SYMID and yields Sym_Name;
    ''' anything else is taken as a name and yields SYMID. With returnpath set, both yield Sym_Path,
    ''' Sym_Name and .dwg joined, and None comes back when nothing matches.
    ''' </summary>
    Public Function GetSymbolInfo(ByVal symbolstr As String, Optional returnpath As Boolean = False) As String
        Dim sReturn As String = "None"
        Try


            ' Val reads leading digits only, so 12abc is looked up as ID 12, while 0, -3 or plain
            ' text go to the name branch.
            If Val(symbolstr) > 0 Then
                Dim dt As DataTable =
                       clsMain.CreateDatatable(
                       String.Format("SELECT * FROM {0}[Symbol] where [SYMID] = {1}", platSchemaName, Val((symbolstr))), False, Nothing)
                If dt.Rows.Count > 0 Then
                    If returnpath = False Then
                        sReturn = dt.Rows(0)("Sym_Name").ToString
                    Else
                        sReturn = dt.Rows(0)("Sym_Path").ToString + dt.Rows(0)("Sym_Name").ToString + ".dwg"
                    End If
                End If
            Else
                Dim dt As DataTable =
                      clsMain.CreateDatatable(
                      String.Format("SELECT * FROM {0}[Symbol] where [SYM_Name] = '{1}'", platSchemaName, SqlTextLiteral(symbolstr)), False, Nothing)
                If dt.Rows.Count > 0 Then
                    If returnpath = False Then
                        sReturn = dt.Rows(0)("SYMID").ToString
                    Else
                        sReturn = dt.Rows(0)("Sym_Path").ToString + dt.Rows(0)("Sym_Name").ToString + ".dwg"
                    End If
                End If

            End If
        Catch ex As Autodesk.AutoCAD.Runtime.Exception

        End Try
        Return sReturn
    End Function

    ''' <summary>
    ''' Checks for a Surface row with this name under the current aid. OleDb binds ? markers by
    ''' position, so the two AddWithValue calls must stay in placeholder order. A Nothing name is
    ''' sent as an empty string.
    ''' </summary>
    Public Function DoesSurfaceExist(ByVal surfacename As String) As Boolean
        Dim bReturn As Boolean = False
        Dim myconnection As New OleDb.OleDbConnection(ProjectConnectionString)
        Dim strSQL As String
        Dim dtdependencies As New DataTable

        strSQL = String.Format("SELECT * FROM {0}[Surface] WHERE Name = ? and [AID] = ?",
                               platSchemaName)
        Dim adapter As OleDb.OleDbDataAdapter = New OleDb.OleDbDataAdapter(strSQL, myconnection)
        adapter.SelectCommand.Parameters.AddWithValue("@Name", If(surfacename, ""))
        adapter.SelectCommand.Parameters.AddWithValue("@AID", aid)

        myconnection.Open()
        adapter.Fill(dtdependencies)
        myconnection.Close()

        If dtdependencies.Rows.Count > 0 Then bReturn = True

        Return bReturn
    End Function

    ''' <summary>
    ''' Case-insensitive existence check: the stored name is upper-cased in SQL and the argument in
    ''' .NET, so stylename must not be Nothing.
    ''' </summary>
    Public Function DoesStyleExistinTSYMTable(ByVal stylename As String) As Boolean
        Dim bReturn As Boolean = False
        Dim myconnection As New OleDb.OleDbConnection(ProjectConnectionString)
        Dim strSQL As String
        Dim dtdependencies As New DataTable
        ' Access files are recognised by .MDB or .ACCDB anywhere in the upper-cased connection
        ' string and get ucase; other back ends get upper.
        If ProjectConnectionString.ToUpper.IndexOf(".MDB") >= 0 Or ProjectConnectionString.ToUpper.IndexOf(".ACCDB") >= 0 Then
            strSQL = String.Format("SELECT * FROM {0}[TSYMTable] WHERE ucase(Name) = ?",
                                  platSchemaName)
        Else
            strSQL = String.Format("SELECT * FROM {0}[TSYMTable] WHERE upper(Name) = ?",
                                  platSchemaName)
        End If

        Dim adapter As OleDb.OleDbDataAdapter = New OleDb.OleDbDataAdapter(strSQL, myconnection)
        adapter.SelectCommand.Parameters.AddWithValue("@Name", stylename.ToUpper)

        myconnection.Open()
        adapter.Fill(dtdependencies)
        myconnection.Close()

        If dtdependencies.Rows.Count > 0 Then bReturn = True

        Return bReturn
    End Function

    ''' <summary>
    ''' Detects a column by running SELECT * on the table and comparing each returned column name
    ''' exactly. Any error, such as an unknown table, is swallowed and reported as False.
    ''' </summary>
    Public Function doesFieldExist(ByVal tablename As String, ByVal fieldname As String) As Boolean
        Dim adoConn As ADODB.Connection = Nothing
        adoConn = New ADODB.Connection
        Dim bReturn As Boolean = False
        Try
            'returns a datatable that contains all of your column info
            Dim dt As DataTable = clsMain.CreateDatatable(String.Format("SELECT * FROM {0}{1}", platSchemaName, tablename), False, Nothing)
            For Each myobj In dt.Columns
                If myobj.ColumnName = fieldname Then
                    bReturn = True
                    Exit For
                End If
            Next
        Catch
        Finally
            If adoConn.State <> ADODB.ObjectStateEnum.adStateClosed Then adoConn.Close()
            adoConn = Nothing
        End Try
        Return bReturn
    End Function
    ''' <summary>
    ''' Returns a leading None entry followed by each column of the table, read from the OLE DB
    ''' Columns schema. The third restriction slot holds the table name and the others are left
    ''' open, so same-named tables in other schemas also contribute.
    ''' </summary>
    Public Function GetFieldsFromTable(ByVal TableName As String) As Collections.ObjectModel.ObservableCollection(Of tablefield)
        Dim tblist As New Collections.ObjectModel.ObservableCollection(Of tablefield)
        Try
            Dim objConnection As New OleDb.OleDbConnection(ProjectConnectionString)
            objConnection.Open()
            Dim columnNames As String() = {Nothing, Nothing, TableName, Nothing}
            ' restrict schema to a specific table (plus optionally a schema)
            Dim columns As DataTable = objConnection.GetSchema("Columns", columnNames)
            ' DoEvents lets the host window repaint while the schema is read and the list is
            ' built.
            System.Windows.Forms.Application.DoEvents()
            Dim ltf As New tablefield
            ltf.sFieldName = "None"
            tblist.Add(ltf)
            For Each row As DataRow In columns.Rows
                System.Windows.Forms.Application.DoEvents()
                ltf = New tablefield
                ltf.sFieldName = row("COLUMN_NAME").ToString
                tblist.Add(ltf)
            Next
            objConnection.Close()
        Catch ex As Autodesk.AutoCAD.Runtime.Exception

        End Try
        Return tblist
    End Function

    ''' <summary>
    ''' Loads type-2 borders into a fresh TemplateBlocks collection and binds it to the combo. The
    ''' data source is cleared first, so if the query fails the combo is left empty rather than
    ''' showing stale rows.
    ''' </summary>
    Public Sub GetBlocklist(ByRef cbo As DevExpress.XtraEditors.LookUpEdit)

        Try

            Dim sQuery As String = String.Format("SELECT * FROM {0}[Border] WHERE [BdrType] = {1}", platSchemaName,
                                                 2)

            cbo.Properties.DataSource = Nothing
            Dim dt As DataTable = clsMain.CreateDatatable(sQuery, False, Nothing)
            Dim iRowCount As Integer
            TemplateBlocks = New Collections.ObjectModel.ObservableCollection(Of TemplateBlock)
            If dt.Rows.Count > 0 Then
                For iRowCount = 0 To dt.Rows.Count - 1
                    Dim myrow As New TemplateBlock
                    myrow.BID = dt.Rows(iRowCount)("BID")
                    myrow.BlockName = dt.Rows(iRowCount)("BorderName")
                    myrow.BlockPath = dt.Rows(iRowCount)("Path")
                    TemplateBlocks.Add(myrow)
                Next
            End If
            cbo.Properties.DataSource = TemplateBlocks
        Catch ex As Autodesk.AutoCAD.Runtime.Exception

        End Try
    End Sub

    ''' <summary>
    ''' Lists each block table record name in the working database, layout and anonymous blocks
    ''' included, skipping names already added. Nothing is changed, so the transaction is aborted.
    ''' </summary>
    Public Sub GetBlocklistFromDrawing(ByRef cbo As DevExpress.XtraEditors.LookUpEdit)
        Try
            Dim db As Autodesk.AutoCAD.DatabaseServices.Database = HostApplicationServices.WorkingDatabase
            Using Tx As Transaction = db.TransactionManager.StartTransaction

                Dim btTable As BlockTable = TryCast(Tx.GetObject(db.BlockTableId, OpenMode.ForRead),
                                                       BlockTable)

                'create list and add blocks to list if they don't already exist
                Dim lstBlocks As New Collections.ObjectModel.ObservableCollection(Of String)
                For Each bloId As ObjectId In btTable
                    Dim btRecord As BlockTableRecord = TryCast(Tx.GetObject(bloId, OpenMode.ForRead),
                                                                  BlockTableRecord)

                    If lstBlocks.IndexOf(btRecord.Name) = -1 Then lstBlocks.Add(btRecord.Name)
                Next

                cbo.Properties.DataSource = lstBlocks
                Tx.Abort()
            End Using
        Catch ex As Autodesk.AutoCAD.Runtime.Exception

        End Try
    End Sub

    ''' <summary>
    ''' Returns the name of the linetype assigned to the named layer, found by way of
    ''' LineTypeOfLayer. When nothing is found, control falls off the end and the function returns
    ''' Nothing.
    ''' </summary>
    Public Function GetLineSymbolNameFromLayer(ByVal LayerName As String) As String

        Dim LnTyId As ObjectId = Nothing
        LnTyId = New ObjectId
        Try
            For index As Integer = 0 To Skyline_Globals.layerlist.Count - 1
                Application.DoEvents()
                If platlayerlist(index) = LayerName Then
                    LnTyId = LineTypeOfLayer(LayerName)
                    Exit For
                End If
            Next

        Catch ex As Autodesk.AutoCAD.Runtime.Exception

        End Try
        Try
            If Not IsNothing(LnTyId) Then

                Dim db As Autodesk.AutoCAD.DatabaseServices.Database = HostApplicationServices.WorkingDatabase
                Using Tx As Transaction = db.TransactionManager.StartTransaction
                    Dim oLinetypeRecord As LinetypeTableRecord =
                            TryCast(Tx.GetObject(LnTyId, OpenMode.ForRead), LinetypeTableRecord)

                    Dim sourceRectangle As New Rectangle(0, 0, 90, 30)
                    If Not IsNothing(oLinetypeRecord) Then
                        Return (oLinetypeRecord.Name)

                    End If
                    Tx.Abort()
                End Using


            End If
        Catch ae As Autodesk.AutoCAD.Runtime.Exception
        Catch ex As Exception

        End Try
    End Function

    Public Function GetLineSymbol(ByVal ltid As ObjectId) As System.Drawing.Bitmap
        Try
            Dim db As Autodesk.AutoCAD.DatabaseServices.Database = HostApplicationServices.WorkingDatabase
            Using Tx As Transaction = db.TransactionManager.StartTransaction
                Dim sourceRectangle As New Rectangle(0, 0, 90, 30)
                Return Nothing

            End Using
        Catch ex As Autodesk.AutoCAD.Runtime.Exception
        Catch ex As Exception

        End Try

    End Function

    ''' <summary>
    ''' Round-trips the image through PNG in memory and wraps the decoded copy in a new Bitmap,
    ''' which does not depend on the source object. Position is reset so FromStream reads from the
    ''' first byte.
    ''' </summary>
    Public Function ConverttoBitMapImage(ByVal img As System.Drawing.Image) As System.Drawing.Bitmap

        Dim mStream As New System.IO.MemoryStream()
        img.Save(mStream, System.Drawing.Imaging.ImageFormat.Png)
        mStream.Position = 0
        Dim src As System.Drawing.Image = System.Drawing.Image.FromStream(mStream)
        Dim bmp As New System.Drawing.Bitmap(src)
        Return bmp
    End Function

    ''' <summary>
    ''' Splits decimal degrees into whole degrees, whole minutes and seconds rounded to the
    ''' LatLongPrecision setting. For example, 12.5125 gives 12 degrees; 0.5125 × 60 = 30.75 gives
    ''' 30 minutes; 0.75 × 60 = 45 seconds, shown as 12%%d 30' 45". Negative input carries the sign
    ''' into each part, so -12.5 gives -12 degrees and -30 minutes.
    ''' </summary>
    Public Function ConvertDecimalDegreeToDMS(ByVal decimaldegree As Double) As String
        Dim d As Double = decimaldegree

        'decimal degree  is d.dddddd

        Dim degrees As Integer = Convert.ToInt32(Math.Truncate(decimaldegree))
        d -= degrees
        d *= 60
        Dim minutes As Double = Math.Truncate(d)
        d -= minutes
        d *= 60
        ' The precision setting must be integer text; Convert.ToInt32 throws on a non-numeric or
        ' blank value.
        Dim seconds As Double = Math.Round(d, Convert.ToInt32(GetDefaultSetting("OtherOptions", "SkylinePlat", "LatLongPrecision")))

        ' %%d is the host's text control code that renders as a degree sign.
        Return String.Format("{0}{1} {2}' {3}""", degrees, "%%d", minutes, seconds)

    End Function

    ''' <summary>
    ''' Converts a GDI+ bitmap to a WPF BitmapSource through an HBITMAP. The Finally deletes the
    ''' handle once the pixels have been copied, and also when the conversion throws.
    ''' </summary>
    Public Function ConvertToBitmapSource(ByVal gdiPlusBitmap As Bitmap) As System.Windows.Media.Imaging.BitmapSource

        Dim imageHandle As IntPtr = gdiPlusBitmap.GetHbitmap()
        Try
            Return System.Windows.Interop.Imaging.CreateBitmapSourceFromHBitmap(
                imageHandle, IntPtr.Zero, System.Windows.Int32Rect.Empty, System.Windows.Media.Imaging.BitmapSizeOptions.FromEmptyOptions())
        Finally
            DeleteObject(imageHandle)
        End Try

    End Function

    ''' <summary>
    ''' Returns the linetype id of the layer whose name equals Layername in the active document, or
    ''' a null ObjectId when no layer matches. The document is locked for the duration, and the lock
    ''' is disposed in Finally.
    ''' </summary>
    Public Function LineTypeOfLayer(ByVal Layername As Object) As ObjectId
        Dim ltObjid As ObjectId
        ltObjid = New ObjectId
        Dim ACADDrawing As Autodesk.AutoCAD.ApplicationServices.Document =
                AcadApplication.DocumentManager.MdiActiveDocument
        'Locking the document to avoid editing during processing
        Dim docLock As Autodesk.AutoCAD.ApplicationServices.DocumentLock = ACADDrawing.LockDocument()

        Try
            'Using statement encloses the Transaction object so that it is disposed on
            'its exit
            'Get the Database and hence the TransactionManager for starting the Transaction
            Dim db As Autodesk.AutoCAD.DatabaseServices.Database = ACADDrawing.Database

            Using tr As Transaction = db.TransactionManager.StartTransaction()
                'Open the LayerTable object
                Dim layTbl As LayerTable = CType(tr.GetObject(db.LayerTableId, OpenMode.ForRead), LayerTable)
                'Define a LayerTableRecord object and check all the existing Layer in the
                'LayerTable,for every Layer,the LayerTableRecord is opened
                Dim laytblrec As LayerTableRecord
                For Each laytb As ObjectId In layTbl
                    laytblrec = DirectCast(tr.GetObject(laytb, OpenMode.ForWrite), LayerTableRecord)
                    If laytblrec.Name = Layername Then
                        ltObjid = laytblrec.LinetypeObjectId
                        Exit For
                    End If
                Next
            End Using
            Return ltObjid
        Catch ex As Autodesk.AutoCAD.Runtime.Exception

        Finally
            ACADDrawing.LockMode(False)
            docLock.Dispose()

        End Try

    End Function

    Public Sub readAcadFonts()
        Try

        Catch ex As Autodesk.AutoCAD.Runtime.Exception

        End Try
    End Sub

    ''' <summary>
    ''' Builds the Station/Elevation table of Doubles that GetElevationDT appends to. GetElevationDT
    ''' writes those column names, so they must not change.
    ''' </summary>
    Public Function CreateSimpleElevationTable(ByVal sName As String) As DataTable
        Dim dt As New DataTable(sName)
        Dim stationcolumn As New DataColumn With {.ColumnName = "Station", .DataType = System.Type.GetType("System.Double")}
        Dim elevationcolumn As New DataColumn With {.ColumnName = "Elevation", .DataType = System.Type.GetType("System.Double")}
        dt.Columns.Add(stationcolumn)
        dt.Columns.Add(elevationcolumn)
        Return dt
    End Function

    ''' <summary>
    ''' Returns True when at least one row has a null in the field, and also whenever the query
    ''' fails, for example on an unknown table or field. Returns False only after a successful query
    ''' finds no nulls.
    ''' </summary>
    Public Function CheckForNulls(ByVal tablename As String, ByVal fieldname As String) As Boolean

        Try
            Dim myconnection As New OleDb.OleDbConnection(ProjectConnectionString)
            Dim strSQL As String
            Dim dt As New DataTable

            strSQL = String.Format("SELECT * FROM {0}[{1}] WHERE [{2}] is null", platSchemaName,
                                   tablename, fieldname)

            dt = clsMain.CreateDatatable(strSQL, False, Nothing)
            If dt.Rows.Count > 0 Then
                Return True
            Else
                Return False
            End If
        Catch ex As Exception
            Return True
        End Try
    End Function

    ''' <summary>
    ''' Selects the combo entry whose BlockName equals value. The data source must be a
    ''' Collection(Of TemplateBlock), such as TemplateBlocks from GetBlocklist, or CType throws.
    ''' Nothing entries are skipped but still counted, so iIndex matches the list position.
    ''' </summary>
    Public Sub setTemplateComboItem(ByVal cbo As DevExpress.XtraEditors.LookUpEdit, ByVal value As String)
        Dim iIndex = 0
        For Each Item As TemplateBlock In CType(cbo.Properties.DataSource, Collections.ObjectModel.Collection(Of TemplateBlock))
            If Not IsNothing(Item) Then
                If Item.BlockName = value Then

                    cbo.Select(iIndex, 1)
                    Exit For
                End If
            End If
            iIndex += 1
        Next
    End Sub

    ''' <summary>
    ''' Same search as setTemplateComboItem, but over DrawingLayerSymbols matched on sName; with no
    ''' match the combo is left as it was.
    ''' </summary>
    Public Sub setlayercomboitem(ByVal cbo As DevExpress.XtraEditors.LookUpEdit, ByVal value As String)

        Dim iIndex = 0
        For Each Item As DrawingLayerSymbols In CType(cbo.Properties.DataSource, Collections.ObjectModel.Collection(Of DrawingLayerSymbols))
            If Not IsNothing(Item) Then
                If Item.sName = value Then
                    cbo.Select(iIndex, 1)
                    Exit For
                End If
            End If
            iIndex += 1
        Next

    End Sub

    ''' <summary>
    ''' Replaces a setting: every Defaults row with this category, setting and name is deleted, then
    ''' one new row is inserted. Deleting first keeps exactly one row per key.
    ''' </summary>
    Public Function SaveDefaultSetting(ByVal Category As String, ByVal setting As String, ByVal value As String, ByVal name As String,
                                       Optional ByVal myconnection As OleDb.OleDbConnection = Nothing)


        Dim cup As New clsDataBaseDefaultsUpdate
        Dim sDelQuery As String = "DELETE from {0}[Defaults] WHERE Category = '{1}' and setting = '{2}' and Name = '{3}'"
        clsMain.ExecuteQuery(String.Format(sDelQuery, platSchemaName, SqlTextLiteral(Category), SqlTextLiteral(setting), SqlTextLiteral(name)), False)

        cup.InsertDefault(Category, setting, value, name, Environment.UserName, "TEXT", False)
    End Function

    ''' <summary>
    ''' Same position search as the other combo helpers, over LayerColors matched on sName.
    ''' </summary>
    Public Sub setlayerColorcomboitem(ByVal cbo As DevExpress.XtraEditors.LookUpEdit, ByVal value As String)
        Dim iIndex = 0
        For Each Item As LayerColors In CType(cbo.Properties.DataSource, Collections.ObjectModel.Collection(Of LayerColors))
            If Not IsNothing(Item) Then

                If Item.sName = value Then
                    cbo.Select(iIndex, 1)

                    Exit For
                End If
            End If
            iIndex += 1
        Next
    End Sub

    ''' <summary>
    ''' Same position search over DrawingTextStyle items matched on sName; the first match wins.
    ''' </summary>
    Public Sub setTextStylecomboitem(ByVal cbo As DevExpress.XtraEditors.LookUpEdit, ByVal value As String)
        Dim iIndex = 0
        For Each Item As DrawingTextStyle In CType(cbo.Properties.DataSource, Collections.ObjectModel.Collection(Of DrawingTextStyle))
            If Not IsNothing(Item) Then
                If Item.sName = value Then
                    cbo.Select(iIndex, 1)

                    Exit For
                End If
            End If
            iIndex += 1
        Next
    End Sub

    ''' <summary>
    ''' Turns a group label into a name. Before the character pass, / becomes _, Sheet Group becomes
    ''' PlatGroup, and Various is removed.
    ''' </summary>
    Public Function formatGroupName(ByVal grptxt As String) As String
        grptxt = Replace(Replace(Replace(grptxt, "/", "_"), "Sheet Group", "PlatGroup"), "Various", "")
        Dim i As Integer
        If grptxt.Length > 0 Then
            For i = 0 To grptxt.Length - 1
                ' Characters below 0 (code 48), such as space, - or ., and those from : to @
                ' (codes 58 to 64) become underscores. Replace swaps every copy of the character
                ' without changing the length, so the loop index stays valid.
                If Asc(grptxt.Substring(i, 1)) < 48 Then grptxt = Replace(grptxt, grptxt.Substring(i, 1), "_")
                If Asc(UCase(grptxt.Substring(i, 1))) > 57 And Asc(UCase(grptxt.Substring(i, 1))) < 65 Then _
                    grptxt = Replace(grptxt, grptxt.Substring(i, 1), "_")
            Next
            ' After the pass, one run of three underscores is collapsed into one.
            grptxt = Replace(grptxt, "___", "_")
            ' Appends the current group number, so Sheet Group 1/2 becomes PlatGroup_1_2-3 when
            ' Skyline_Globals.GroupID is 3. A zero-length result is returned without a suffix.
            grptxt = grptxt & "-" & Skyline_Globals.GroupID.ToString
        End If
        Return grptxt

    End Function

    ''' <summary>
    ''' Case-insensitive scan of the active drawing's linetype table. The loop does not stop at a
    ''' match, so the last matching record wins; with no match, the default null ObjectId is
    ''' returned.
    ''' </summary>
    Public Function GetObjectIdFromLineType(ByVal LinetypeName As String) As ObjectId
        Dim objID As ObjectId
        Dim acadDrawing As Autodesk.AutoCAD.ApplicationServices.Document = AcadApplication.DocumentManager.MdiActiveDocument
        Dim dBase As Database = acadDrawing.Database
        Try

            Using acTrans As Transaction = dBase.TransactionManager.StartTransaction()
                Dim acLinTbl As LinetypeTable = CType(acTrans.GetObject(dBase.LinetypeTableId, OpenMode.ForRead),
                                                      LinetypeTable)

                For Each oId As ObjectId In acLinTbl
                    Dim acLinTblRec As LinetypeTableRecord = TryCast(acTrans.GetObject(oId, OpenMode.ForRead, False),
                                                                     LinetypeTableRecord)

                    If Not acLinTblRec Is Nothing Then
                        With acLinTblRec
                            If .Name.ToUpper = LinetypeName.ToUpper Then
                                objID = .ObjectId()

                            End If
                        End With
                    End If
                Next
                acTrans.Abort()
            End Using

            Return objID

        Catch ex As Autodesk.AutoCAD.Runtime.Exception
            ' On an AutoCAD runtime error the message is written to the command line and the
            ' default ObjectId is returned.
            acadDrawing.Editor.WriteMessage(ex.Message)
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Shows the host linetype dialog. OK returns the chosen linetype id and Cancel returns
    ''' ObjectId.Null; any other result leaves the default ObjectId, which is also null.
    ''' </summary>
    Public Function ShowLineTypeDialog() As ObjectId
        Dim ltDia As New Autodesk.AutoCAD.Windows.LinetypeDialog

        Select Case ltDia.ShowDialog()
            Case DialogResult.OK
                Dim n As ObjectId = ltDia.Linetype
                Return n
            Case DialogResult.Cancel
                Return ObjectId.Null
        End Select
    End Function

    ''' <summary>
    ''' Trapezoid form of the shoelace formula: after the first point is repeated at the end to
    ''' close the ring, each edge adds (x2 − x1) × (y2 + y1) / 2. The sign follows the winding, so
    ''' the counter-clockwise square (0,0),(1,0),(1,1),(0,1) gives −1.
    ''' </summary>
    Private Function SignedPolygonArea(ByVal points() As PointF) As Single
        ' Add the first point to the end.
        ReDim Preserve points(points.Length)
        points(points.Length - 1) = points(0)

        ' Get the areas.
        Dim area As Single = 0
        For i As Integer = 0 To points.Length - 2
            area +=
                (points(i + 1).X - points(i).X) *
                (points(i + 1).Y + points(i).Y) / 2
        Next i

        ' Return the result.
        Return area
    End Function

    ''' <summary>
    ''' Columns are added in a different order from their declaration, with EQStation last. By
    ''' position, the table reads Station, Elevation, Desc, SYMID, ANNOID, GenLine, EQStation.
    ''' </summary>
    Public Function NewSurfaceFeaturesTable() As DataTable
        Dim dt As New DataTable
        Dim stationcolumn As New DataColumn With {.ColumnName = "Station", .DataType = System.Type.GetType("System.Double")}
        Dim EqStationcolumn As New DataColumn With {.ColumnName = "EQStation", .DataType = System.Type.GetType("System.Double")}
        Dim elevationcolumn As New DataColumn With {.ColumnName = "Elevation", .DataType = System.Type.GetType("System.Double")}
        Dim DescColumn As New DataColumn With {.ColumnName = "Desc", .DataType = System.Type.GetType("System.String")}
        Dim SymColumn As New DataColumn With {.ColumnName = "SYMID", .DataType = System.Type.GetType("System.Int32")}
        Dim AnnoIDColumn As New DataColumn With {.ColumnName = "ANNOID", .DataType = System.Type.GetType("System.Int32")}
        Dim GenLinecolumn As New DataColumn With {.ColumnName = "GenLine", .DataType = System.Type.GetType("System.Int32")}

        dt.Columns.Add(stationcolumn)
        dt.Columns.Add(elevationcolumn)
        dt.Columns.Add(DescColumn)
        dt.Columns.Add(SymColumn)
        dt.Columns.Add(AnnoIDColumn)
        dt.Columns.Add(GenLinecolumn)
        dt.Columns.Add(EqStationcolumn)
        Return dt
    End Function

    ''' <summary>
    ''' Unsigned area regardless of winding; a 2 by 3 rectangle listed in either direction gives 6.
    ''' </summary>
    Public Function PolygonArea(ByVal points() As PointF) As Single
        Return Math.Abs(SignedPolygonArea(points))
    End Function

    ''' <summary>
    ''' Binds the combo to Symbol rows ordered by description, showing Sym_desc and using Symid as
    ''' the value; these member names must match the selected columns.
    ''' </summary>
    Public Sub PopulateSymbols(ByVal cbo As DevExpress.XtraEditors.LookUpEdit)
        Dim sQuery As String = String.Format("Select Symid, Sym_desc from {0}[symbol] Order By Sym_desc", platSchemaName)

        Dim datasource As DataTable = clsMain.CreateDatatable(ProcessQuery(sQuery), False, Nothing)

        cbo.Properties.DataSource = datasource
        cbo.Properties.DisplayMember = "Sym_desc"
        cbo.Properties.ValueMember = "Symid"
    End Sub

    ''' <summary>
    ''' Rebuilds lstTextStyles from TSYMTable rows whose Class is 0 or null, and creates a drawing
    ''' text style for each name the drawing lacks. Nulls fall back as follows: halo and hot-dog
    ''' colour and size to 0; font to FontACAD, then Font, then ROMANS.SHX; width to Width, then
    ''' WidthACAD, then 1; height to Height, then HeightACAD, then 0.
    ''' </summary>
    Public Sub PopulateTextStyleList()
        Try
            Dim TSTable As New DataTable
            Dim sQuery As String =
                   String.Format("Select * FROM {0}[TSYMTable] WHERE [Class] = 0 Or [Class] Is null", platSchemaName)
            TSTable = clsMain.CreateDatatable(sQuery, False, Nothing)
            Dim lhotdogsize As Double = 0
            Dim lhalosize As Double = 0
            Dim sfontacad As String = ""
            Dim dr As DataRow
            ' An existing list is cleared rather than replaced, so code already holding it sees
            ' the new contents.
            If lstTextStyles Is Nothing Then
                lstTextStyles = New List(Of TextStyle)
            Else
                lstTextStyles.Clear()
            End If

            For Each dr In TSTable.Rows
                Dim lhotdogcolor As Integer
                Dim lHaloColor As Integer
                Windows.Forms.Application.DoEvents()

                ' Color, Name, TSYMID and Oblique are read without a DBNull check, so every row
                ' must hold non-null values in them.
                Dim lcolor As Integer = dr("Color")
                If Not IsDBNull(dr("HaloColor")) Then
                    lHaloColor = dr("HaloColor")
                Else
                    lHaloColor = 0
                End If
                If Not IsDBNull(dr("HotDogColor")) Then
                    lhotdogcolor = dr("HotDogColor")
                Else
                    lhotdogcolor = 0
                End If
                If Not IsDBNull(dr("FontACAD")) Then
                    sfontacad = dr("FontACAD")
                ElseIf Not IsDBNull(dr("Font")) Then
                    sfontacad = dr("Font")
                Else
                    sfontacad = "ROMANS.SHX"
                End If
                If Not IsDBNull(dr("HaloSize")) Then
                    lhalosize = dr("HaloSize")
                Else
                    lhalosize = 0
                End If

                If Not IsDBNull(dr("HotDogSize")) Then
                    lhotdogsize = dr("HotDogSize")
                Else
                    lhotdogsize = 0
                End If

                If Not IsNothing(sfontacad) Then
                    ' Each stored colour integer is split by DeRGB_R, DeRGB_G and DeRGB_B and made
                    ' fully opaque with alpha 255.
                    Dim c As Windows.Media.Color = System.Windows.Media.Color.FromArgb(255, DeRGB_R(lcolor), DeRGB_G(lcolor), DeRGB_B(lcolor))
                    Dim chaloColor As Windows.Media.Color = System.Windows.Media.Color.FromArgb(255, DeRGB_R(lHaloColor), DeRGB_G(lHaloColor), DeRGB_B(lHaloColor))
                    Dim chotdogColor As Windows.Media.Color = System.Windows.Media.Color.FromArgb(255, DeRGB_R(lhotdogcolor), DeRGB_G(lhotdogcolor), DeRGB_B(lhotdogcolor))

                    Dim lbold As Boolean
                    Dim litalic As Boolean
                    Dim lunderline As Boolean

                    If Not IsDBNull(dr("Bold")) Then lbold = dr("Bold")
                    If Not IsDBNull(dr("Italic")) Then litalic = dr("Italic")
                    If Not IsDBNull(dr("Underline")) Then lunderline = dr("Underline")

                    Dim ts As New TextStyle With {.TextStyleName = dr("Name"),
                                                  .TSYMID = dr("TSYMID"),
                                                  .Bold = lbold,
                                                  .Underlined = lunderline,
                                                  .Italic = litalic,
                                                  .HaloColor = chaloColor,
                                                  .HaloSize = lhalosize,
                                                  .HotDogColor = chotdogColor,
                                                  .HotDogSize = lhotdogsize,
                                                  .FontName = sfontacad,
                                                  .FontColor = c,
                                                  .ObliqueAngle = dr("Oblique")}

                    If Not IsDBNull(dr("Width")) Then
                        ts.Width = dr("Width")
                    ElseIf Not IsDBNull(dr("WidthACAD")) Then
                        ts.Width = dr("WidthACAD")
                    Else
                        ts.Width = 1
                    End If

                    If Not IsDBNull(dr("Height")) Then
                        ts.FontSize = dr("Height")
                    ElseIf Not IsDBNull(dr("HeightACAD")) Then
                        ts.FontSize = dr("HeightACAD")
                    Else
                        ts.FontSize = 0
                    End If

                    ' Creating the drawing style is best effort: an AutoCAD error is ignored and
                    ' the style is still added to the list.
                    Try
                        If Not AcadUtil.DoesStyleExist(ts.TextStyleName) Then
                            AcadUtil.CreateTextStyle(ts.TextStyleName, ts.FontName, ts.FontSize, ts.ObliqueAngle, ts.Width)
                        End If
                    Catch ex As Autodesk.AutoCAD.Runtime.Exception
                    End Try

                    lstTextStyles.Add(ts)
                    System.Windows.Forms.Application.DoEvents()

                End If
            Next

        Catch ex As Autodesk.AutoCAD.Runtime.Exception
            MsgBox("Error Populating Text Styles List:    " & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Returns the frame height scaled by the scale over the unit factor; scale 600, height 2 and
    ''' the default factor 12 give 600 / 12 × 2 = 100.
    ''' </summary>
    Public Function GetLineHeight(ByVal lScale As Long, ByVal dDataFrameHeight As Double, _
                                  Optional ByVal dunitConvert As Double = 12) As Double
        GetLineHeight = lScale / dunitConvert * dDataFrameHeight
    End Function

    Public Function cropImage(ByVal bmp As Bitmap, ByVal CropRect As Rectangle) As Bitmap
        Dim g As Graphics, ms As New System.IO.MemoryStream()
        ms = New System.IO.MemoryStream()

        If Not IsNothing(bmp) Then
            bmp.Save(ms, Drawing.Imaging.ImageFormat.Jpeg)

            Dim Orig_Bitmap As System.Drawing.Image = System.Drawing.Bitmap.FromStream(ms)
            ' Set up the unit of image size. Argument "ByRef units" will be returned.
            Dim units As Drawing.GraphicsUnit = GraphicsUnit.Pixel
            Dim Bounds As System.Drawing.RectangleF = Orig_Bitmap.GetBounds(units)
            ' Set up the area within the image, starting 25 units from the left boundary
            Dim rectangleF As System.Drawing.RectangleF = New System.Drawing.RectangleF(25, 0, Bounds.Width - 25,
                                                                                        Bounds.Height)
            ' Create new image.
            Dim New_Bitmap As Bitmap = New Bitmap(Convert.ToInt32(Bounds.Width) - CropRect.Left, Convert.ToInt32(Bounds.Height))
            ' Get object Graphics associated with the new image.
            g = Graphics.FromImage(New_Bitmap)
            ' Draw the area into the new image.
            g.DrawImage(bmp, rectangleF, Bounds, units)
            g.Dispose()
            Orig_Bitmap.Dispose()
            ms.Dispose()
            ' Store desired file format in ms.
            ms = New System.IO.MemoryStream()
            bmp.Save(ms, Drawing.Imaging.ImageFormat.Jpeg)
            ms.Dispose()
            Return New_Bitmap
        End If

        ' A Nothing bitmap comes back unchanged.
        Return bmp
    End Function

    'Converts radians to degrees
    Public Function RadiansToDegrees(ByVal radians As Double) As Double
        ' 57.29577951308232 is 180 / π, so π/2 gives 90.
        radians = radians * 57.29577951308232
        Return radians
    End Function

    ' Convert radians to degrees
    Function RadiansToDegrees(ByVal radians As Decimal) As Decimal
        ' The Decimal overload converts through Double, so the result carries Double precision,
        ' not full Decimal precision.
        Return Convert.ToDecimal(Convert.ToDouble(radians) * 57.29577951308232)
    End Function

    ' Degrees to radians
    Function DegreesToRadians(ByVal degrees As Double) As Double

        ' Return the result
        Return degrees * 0.017453292519943295
    End Function

    ' Format stationing
    Function FormatStationing(ByVal stationnum As Double, ByVal sFormatStation As String) As String

        ' Return the result
        Return Format(stationnum, sFormatStation)
    End Function

    ''' <summary>
    ''' Appends the profile between dStationF and dStationT to pElevationTable: an interpolated
    ''' start point, each ProfileDT row in range, an interpolated end point, and on the last page a
    ''' closing repeat. Returns {lowest, highest} elevation of the in-range rows only.
    ''' </summary>
    Public Function GetElevationDT(ByVal ProfileDT As DataTable, ByVal dStationF As Double, _
                                   ByVal dStationT As Double, ByVal bLastPage As Boolean,
                                   ByRef pElevationTable As DataTable) As Double()
        Dim idx As Integer = 0
        ' Finds the nearest row at or before the start by sorting descending and taking the first.
        Dim vFirstRowStation As DataRow() = ProfileDT.Select(String.Format("Station <= {0}", dStationF), "Station DESC")
        ' Both bounds are converted to Integer for this filter, which rounds them half to even, so
        ' 100.6 becomes 101. The before and beyond filters use the exact values.
        Dim vStations As DataRow() = ProfileDT.Select(String.Format("Station >= {0} AND Station <= {1}",
                                                                    CType(dStationF, Integer), CType(dStationT, Integer)),
                                                      "Station ASC")
        ' Finds the nearest row at or after the end, used for the closing interpolation.
        Dim vFirstRowBeyond As DataRow() = ProfileDT.Select(String.Format("Station >= {0}", dStationT), "Station ASC")

        Dim FirstRow As DataRow = Nothing
        Dim LastRow As DataRow = Nothing
        ' Starting sentinels; with no in-range rows they are returned as they are.
        Dim ExtremeVals As Double() = {100000, -100000}

        If vFirstRowStation.Length > 0 Then FirstRow = vFirstRowStation(0)
        If vFirstRowBeyond.Length > 0 Then LastRow = vFirstRowBeyond(0)

        Dim sBeginElevation As Double
        Dim sBeginStation As Double
        If FirstRow IsNot Nothing Then
            sBeginElevation = FirstRow("Elevation")
            sBeginStation = FirstRow("Station")
        Else
            Try
                FirstRow = vStations(0)
            Catch ex As IndexOutOfRangeException

            End Try
            ' With nothing before the start, the begin values come from the first in-range row, or
            ' else the first row beyond the end. If ProfileDT has no rows, indexing here throws.
            If FirstRow Is Nothing Then FirstRow = vFirstRowBeyond(0)
            sBeginElevation = FirstRow("Elevation")
            sBeginStation = FirstRow("Station")
        End If

        Dim iElevation As Double = 0.0
        For Each dRow As DataRow In vStations
            If idx = 0 Then
                Dim sPrevElev As Double = dRow("Elevation")
                Dim sPrevStation As Double = dRow("Station")

                ' Linear interpolation between the row before the start and the first in-range
                ' row. For example, begin 90 at 100 and first row 110 at 120 with dStationF 100
                ' give fraction 10 / 20 = 0.5 and rate (100 − 120) × 0.5 = −10, so the elevation
                ' is 120 − 10 = 110.
                If sBeginStation <> dStationF Then
                    Try
                        Dim dFractionTo As Double = (sPrevStation - sBeginStation)
                        Dim dFractionFrom As Double = (sPrevStation - CInt(dStationF))

                        Dim dFract As Double = dFractionFrom / dFractionTo
                        ' When the begin row is itself the first in-range row, the span is zero
                        ' and the quotient infinite. Both elevations are then equal, so the rate
                        ' is 0 and that row's elevation is carried back to dStationF.
                        If Double.IsInfinity(dFract) Then dFract = 2.0
                        Dim dRate As Double = (sBeginElevation - sPrevElev) * dFract
                        iElevation = sPrevElev + dRate
                    Catch ex As Autodesk.AutoCAD.Runtime.Exception

                    End Try
                Else
                    iElevation = sBeginElevation
                End If
                Dim newRow As DataRow = pElevationTable.NewRow
                newRow.BeginEdit()
                newRow("Elevation") = iElevation
                newRow("Station") = dStationF
                newRow.EndEdit()
                pElevationTable.Rows.Add(newRow)
                pElevationTable.AcceptChanges()


            End If
            ' Each in-range row becomes the new begin point, so after the loop the begin values
            ' belong to the last in-range row, ready for the end interpolation.
            sBeginStation = dRow("Station")
            sBeginElevation = dRow("Elevation")
            Dim newElevRow As DataRow = pElevationTable.NewRow
            newElevRow.BeginEdit()
            newElevRow("Elevation") = dRow("Elevation")
            newElevRow("Station") = dRow("Station")
            newElevRow.EndEdit()
            pElevationTable.Rows.Add(newElevRow)
            pElevationTable.AcceptChanges()
            If dRow("Elevation") < ExtremeVals(0) Then ExtremeVals(0) = dRow("Elevation")
            If dRow("Elevation") > ExtremeVals(1) Then ExtremeVals(1) = dRow("Elevation")

            idx += 1
        Next
        ' This tests the whole output table, so the fallback start point is written only when the
        ' caller passed an empty table and no row fell in range.
        If pElevationTable.Rows.Count = 0 Then
            Try
                Dim newRowA As DataRow = pElevationTable.NewRow
                newRowA.BeginEdit()
                newRowA("Elevation") = sBeginElevation
                newRowA("Station") = dStationF
                newRowA.EndEdit()
                pElevationTable.Rows.Add(newRowA)
                pElevationTable.AcceptChanges()
                sBeginStation = dStationF
            Catch ex As Autodesk.AutoCAD.Runtime.Exception

            End Try
            

        End If


        If Not LastRow Is Nothing Then
            Dim dEndElevation As Double = LastRow("Elevation")
            Dim dEndStation As Double = LastRow("Station")

            ' Interpolates toward the row beyond the end. For example, last in-range 110 at 120
            ' and next row 130 at 140 with dStationT 120 give fraction 10 / 20 = 0.5 and rate (120
            ' − 140) × 0.5 = −10, so the elevation is 140 − 10 = 130.
            If dEndStation <> dStationT Then
                Try
                    Dim dFractionTo As Double = dEndStation - sBeginStation
                    Dim dFractionFrom As Double = dEndStation - dStationT
                    Dim dFract As Double = dFractionFrom / dFractionTo
                    If Double.IsInfinity(dFract) Then dFract = 2.0
                    Dim dRate As Double = (sBeginElevation - dEndElevation) * dFract
                    iElevation = dEndElevation + dRate
                Catch ex As Autodesk.AutoCAD.Runtime.Exception

                End Try
            Else
                iElevation = dEndElevation
            End If
            Dim newRowB As DataRow = pElevationTable.NewRow
            newRowB.BeginEdit()
            newRowB("Elevation") = iElevation
            newRowB("Station") = dStationT
            newRowB.EndEdit()
            pElevationTable.Rows.Add(newRowB)
            pElevationTable.AcceptChanges()
        End If
        ' On the last page the latest elevation is repeated at dStationT, so the profile reaches
        ' the end station even when ProfileDT has no row at or beyond it.
        If bLastPage Then
            Dim newRowC As DataRow = pElevationTable.NewRow
            newRowC.BeginEdit()
            newRowC("Elevation") = pElevationTable.Rows(pElevationTable.Rows.Count - 1)("Elevation")
            newRowC("Station") = dStationT
            newRowC.EndEdit()
            pElevationTable.Rows.Add(newRowC)
            pElevationTable.AcceptChanges()

        End If

        Return ExtremeVals
    End Function

    ''' <summary>
    ''' Returns the corners of a width × height rectangle, scaled by tilescale and centred on
    ''' centroid, in the order top-right, top-left, bottom-left, bottom-right, with Z set to 0. For
    ''' example, centroid (10,10), width 4, height 2 and scale 1 give (12,11), (8,11), (8,9),
    ''' (12,9).
    ''' </summary>
    Public Function GenerateTilePoints(ByVal centroid As Point3d, ByVal tileheight As Double,
                                       ByVal tilewidth As Double, ByVal tilescale As Double) _
        As Point3dCollection
        Dim retvalue As New Point3dCollection
        Try
            Dim addpt As Point3d = New Point3d(centroid.X + ((tilewidth * tilescale) / 2),
                                                                 centroid.Y + ((tileheight * tilescale) / 2), 0)
            retvalue.Add(addpt)
            addpt = New Point3d(centroid.X - ((tilewidth * tilescale) / 2),
                                         centroid.Y + ((tileheight * tilescale) / 2), 0)
            retvalue.Add(addpt)
            addpt = New Point3d(centroid.X - ((tilewidth * tilescale) / 2),
                                         centroid.Y - ((tileheight * tilescale) / 2), 0)
            retvalue.Add(addpt)
            addpt = New Point3d(centroid.X + ((tilewidth * tilescale) / 2),
                                         centroid.Y - ((tileheight * tilescale) / 2), 0)
            retvalue.Add(addpt)


        Catch ex As Autodesk.AutoCAD.Runtime.Exception

        End Try
        Return retvalue
    End Function

    ''' <summary>
    ''' Formats an angle in degrees as a quadrant bearing: N or S, whole degrees, minutes and
    ''' seconds, then E or W.
    ''' </summary>
    Public Function GetBearing(ByVal rotateangle As Double) As String
        Dim sReturn As String = ""
        Dim NorS As String = ""
        Dim EorW As String = ""
        Dim iDegrees As Integer = 0
        Dim iMinutes As Integer = 0
        Dim iSeconds As Integer = 0
        Dim sAngle = ""
        Dim tst As Double = 0.0
        Dim arry() As String
        Dim degreesym As Char

        ' The mapping matches an angle measured counter-clockwise from east. Two quadrants are
        ' converted here to the angle from the north-south line, so 30 gives N60°0'0"E and 200
        ' gives S70°0'0"W.
        If rotateangle >= 0 And rotateangle <= 90 Then
            NorS = "N"
            EorW = "E"
            rotateangle = 90 - rotateangle
        ElseIf rotateangle > 90 And rotateangle <= 180 Then
            NorS = "N"
            EorW = "W"
        ElseIf rotateangle > 180 And rotateangle <= 270 Then
            NorS = "S"
            EorW = "W"
            rotateangle = 270 - rotateangle
        ElseIf rotateangle > 270 And rotateangle <= 360 Then
            NorS = "S"
            EorW = "E"
        End If
        ' Negative angles follow the same pattern clockwise, so -30 gives S60°0'0"E, the same as
        ' 330. Angles beyond ±360 match no branch and get no letters.
        If rotateangle < 0 And rotateangle >= -90 Then
            NorS = "S"
            EorW = "E"
            rotateangle = 90 + rotateangle
        ElseIf rotateangle < -90 And rotateangle >= -180 Then
            NorS = "S"
            EorW = "W"
        ElseIf rotateangle < -180 And rotateangle >= -270 Then
            NorS = "N"
            EorW = "W"
            rotateangle = 270 + rotateangle
        ElseIf rotateangle < -270 And rotateangle >= -360 Then
            NorS = "N"
            EorW = "E"
        End If
        ' Quadrants not adjusted above are brought under 90 by subtracting 90, so 135 becomes 45
        ' (N45°0'0"W) and 300 becomes 30 (S30°0'0"E).
        If rotateangle < 0 Then rotateangle = rotateangle * -1
        While rotateangle >= 90
            rotateangle = rotateangle - 90
        End While
        sAngle = rotateangle
        ' Each part is the text before the decimal point, so minutes and seconds are truncated
        ' rather than rounded; 59.5 gives 59°30'0".
        arry = sAngle.Split(".")
        iDegrees = arry(0)
        tst = ((sAngle) - iDegrees) * 60
        sAngle = tst
        arry = sAngle.Split(".")
        iMinutes = arry(0)
        tst = ((sAngle) - iMinutes) * 60
        sAngle = tst
        arry = sAngle.Split(".")
        iSeconds = arry(0)
        degreesym = Chr(176)
        Return NorS & CStr(iDegrees) & degreesym.ToString & CStr(iMinutes) & "'" & CStr(iSeconds) & Chr(34) & EorW

    End Function

    ''' <summary>
    ''' Adapts Access-style SQL for SQL Server. Splitting on single quotes puts text outside
    ''' literals at even indexes, and only those pieces are upper-cased and rewritten (TRUE to 1,
    ''' FALSE to 0, UCASE to UPPER, LCASE to LOWER), so values inside quotes keep their case. An
    ''' escaped '' only adds an empty piece and keeps the parity; other connection types get the
    ''' query back unchanged.
    ''' </summary>
    Public Function ProcessQuery(ByVal query As String) As String
        Dim sreturn As String = query
        If Skyline_Globals.ConnectionType = BSD_DataTypes.ConnectionType.SQLServer Then
            Dim parts() As String = sreturn.Split("'"c)
            For i As Integer = 0 To parts.Length - 1 Step 2
                parts(i) = parts(i).ToUpper.Replace("TRUE", "1").Replace("FALSE", "0").Replace("UCASE", "UPPER").Replace("LCASE", "LOWER")
            Next
            sreturn = String.Join("'", parts)
            ' A query ending in * is upper-cased whole, literals included, and every * becomes %,
            ' the SQL Server LIKE wildcard.
            If sreturn.EndsWith("*") Then sreturn = sreturn.ToUpper.Replace("*", "%")
        End If
        Return sreturn
    End Function

    ''' <summary>
    ''' Loads the current aid's alignment: the name and entity come from the Alignment row, then
    ''' type-0 Point rows become vertices in query order, since no ORDER BY is given. A 3D polyline
    ''' through them is drawn, flashed and passed to AcadUtil.deleteEntity, while AlignmentPointcoll
    ''' keeps the vertices.
    ''' </summary>
    Public Function ReadAlignment()
        ' Reset first, so an aid with no points leaves an empty collection rather than the
        ' previous vertices.
        AlignmentPointcoll = New Point3dCollection
        Dim dt As DataTable = clsMain.CreateDatatable(
                String.Format("Select * from {0}[Alignment] where [AID] = {1}", platSchemaName, aid), False, Nothing)
        If dt.Rows.Count > 0 Then
            sAlignmentName = dt.Rows(0)("name")
            Alignmententity = AcadUtil.GetEntityByHandle(dt.Rows(0)("Handle"))
        End If
        dt = clsMain.CreateDatatable(
                String.Format("Select * from {0}[Point] where [AID] = {1} and [type] = 0", platSchemaName, aid), False, Nothing)
        If dt.Rows.Count > 0 Then
            Try
                Dim iindex As Integer
                For iindex = 0 To dt.Rows.Count - 1
                    AlignmentPointcoll.Add(New Point3d(dt.Rows(iindex)("X"), dt.Rows(iindex)("Y"),
                                                                dt.Rows(iindex)("z")))
                Next

                RouteHorizontal3d = TryCast(AcadUtil.Draw3DPoly(AlignmentPointcoll, "0", False, True, False), Polyline3d)
                AcadUtil.FlashGeometry(RouteHorizontal3d)

                Dim objids As New List(Of ObjectId)
                objids.Add(RouteHorizontal3d.ObjectId)
                AcadUtil.deleteEntity(objids)


            Catch ex As Autodesk.AutoCAD.Runtime.Exception

            End Try


        End If


    End Function

    ''' <summary>
    ''' Returns DrawingNumberText of the Sheet row for the current aid, group and sheet number. When
    ''' several rows match, the last one wins, and a null value gives Nothing rather than an empty
    ''' string.
    ''' </summary>
    Public Function getsheetname(ByVal Platnum) As String
        Dim sReturn As String = ""
        Dim dt As DataTable = clsMain.CreateDatatable(
                String.Format(
                    "select * from {0}[Sheet] where [aid] = {1} and [Groupid] = {2} and [SheetNo] = {3}", platSchemaName,
                    aid, Skyline_Globals.GroupID, Platnum), False, Nothing)
        If dt.Rows.Count > 0 Then
            Dim iRowCount As Integer
            For iRowCount = 0 To dt.Rows.Count - 1
                If Not IsDBNull(dt.Rows(iRowCount)("DrawingNumberText")) Then
                    sReturn = dt.Rows(iRowCount)("DrawingNumberText")
                Else
                    sReturn = Nothing
                End If
            Next


        End If

        Return sReturn
    End Function

    ''' <summary>
    ''' Updates one field of Sheet rows, chosen by SID when sid is above 0, otherwise by Msimage and
    ''' msimagex equal to the crossing name and station. fieldname and value are placed into the SQL
    ''' text as given, so a text value must arrive already quoted; only the keys of the second form
    ''' are bound as parameters.
    ''' </summary>
    Public Sub SaveDataToSheetTable(ByVal crossingname As String, ByVal fieldname As String, ByVal value As String, _
                                    ByVal crossingstation As Double, Optional ByVal sid As Integer = 0)
        Dim myconnection As New OleDb.OleDbConnection(ProjectConnectionString)
        Dim strupdatequery As String
        If sid > 0 Then
            strupdatequery = String.Format("Update {0}[Sheet] set {1} = {2} where SID = {3}",
                                           platSchemaName, fieldname, value, sid)
        Else
            strupdatequery = String.Format("Update {0}[Sheet] set {1} = {2} where [Msimage] = ? and [msimagex] = ?",
                                           platSchemaName, fieldname, value)
        End If
        Dim cmd1 As New OleDb.OleDbCommand
        Try
            ' HandleConnection opens the fresh connection before the command runs.
            HandleConnection(myconnection)
            With cmd1
                .CommandText = strupdatequery
                .CommandType = CommandType.Text
                .Connection = myconnection
                If sid <= 0 Then
                    .Parameters.AddWithValue("@Msimage", If(crossingname, ""))
                    .Parameters.AddWithValue("@msimagex", crossingstation)
                End If
            End With
            cmd1.ExecuteNonQuery()

            myconnection.Close()


        Catch ex As Autodesk.AutoCAD.Runtime.Exception

        Finally
            cmd1.Dispose()
            myconnection.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' Always leaves the connection open: a closed one is opened, and any other state is closed and
    ''' reopened, so the caller gets a newly opened connection.
    ''' </summary>
    Public Sub HandleConnection(ByVal conn As OleDb.OleDbConnection)
        With conn
            Select Case .State

                Case ConnectionState.Open
                    .Close()
                    .Open()
                Case ConnectionState.Closed
                    .Open()
                Case Else
                    .Close()
                    .Open()
            End Select

        End With
    End Sub

    ''' <summary>
    ''' Opens a keyset recordset over every Layer row ordered by LID and steps through it to the
    ''' end.
    ''' </summary>
    Public Sub LoadAllLayers()
        Dim cn As ADODB.Connection = New ADODB.Connection
        Dim rs As New ADODB.Recordset
        Dim sSqlStr As String
        sSqlStr = String.Format("select * from {0}[Layer] order by [LID]", platSchemaName)
        cn.Open(ProjectConnectionString, "", "", -1)
        rs.Open(sSqlStr, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockOptimistic, -1)
        rs.MoveFirst()
        While Not rs.EOF

            rs.MoveNext()
        End While
        rs.Close()
        cn.Close()

    End Sub

    ''' <summary>
    ''' Pools the Elevation values of all tables, sorts them and takes both ends, so tables {5, 9}
    ''' and {2} give 2 and 9. With no rows at all, both outputs are 0 and the result is False.
    ''' </summary>
    Public Function GetMinAndMaxElevationFromMultipleDT(ByVal dtlist As List(Of DataTable), ByRef MinElevation As Double, ByRef MaxElevation As Double) As Boolean
        Dim listofElevations As New List(Of Double)
        For Each dt As DataTable In dtlist
            For Each dr As DataRow In dt.Rows
                listofElevations.Add(dr("Elevation"))
            Next
        Next
        listofElevations.Sort()
        If listofElevations.Count = 0 Then
            MinElevation = 0
            MaxElevation = 0
            Return False
        End If
        MinElevation = listofElevations(0)
        MaxElevation = listofElevations(listofElevations.Count - 1)
        Return True
    End Function
    Public Sub LoadAllLinearSymbols()


    End Sub

    ''' <summary>
    ''' Returns matdesc of the first Matdesc row with this key, or an empty string when there is
    ''' none; the key is numeric, so it goes into the SQL unquoted.
    ''' </summary>
    Public Function GetMaterialFromKey(ByVal matkey As Long) As String


        Dim sqlstr As String = String.Format("Select * FROM {0}[Matdesc] where [matkey] = {1}", platSchemaName,
                                             matkey)
        Dim myconnection As New OleDb.OleDbConnection(ProjectConnectionString)
        Dim adapter As OleDb.OleDbDataAdapter = New OleDb.OleDbDataAdapter(sqlstr, myconnection)
        Dim dt As New DataTable
        myconnection.Open()
        adapter.Fill(dt)
        myconnection.Close()
        If dt.Rows.Count > 0 Then
            Return dt.Rows(0)("matdesc")
        Else
            Return ""
        End If

    End Function

    ''' <summary>
    ''' Looks up the PlatDef row whose Layerid equals the layer name. valueof 1 returns CrossType
    ''' and 2 returns LabelField; any other value leaves the result Nothing, and no row gives an
    ''' empty string.
    ''' </summary>
    Public Function GetCrossingFieldName(ByVal crossingLayerName As String, ByVal valueof As Integer) As String
        Dim sReturn As String
        Dim dt As New DataTable
        Dim sqlstr As String = String.Format("Select * FROM {0}[PlatDef] where [Layerid] = ?", platSchemaName)
        Dim myconnection As New OleDb.OleDbConnection(ProjectConnectionString)
        Dim adapter As OleDb.OleDbDataAdapter = New OleDb.OleDbDataAdapter(sqlstr, myconnection)
        adapter.SelectCommand.Parameters.AddWithValue("@Layerid", If(crossingLayerName, ""))
        myconnection.Open()
        adapter.Fill(dt)
        myconnection.Close()
        If dt.Rows.Count > 0 Then
            If valueof = 1 Then
                sReturn = dt.Rows(0)("CrossType")
            ElseIf valueof = 2 Then
                sReturn = dt.Rows(0)("LabelField")
            Else

            End If
        Else
            sReturn = ""
        End If

        Return sReturn
    End Function
    ''' <summary>
    ''' Planar distance that ignores Z, so (0,0,5) to (3,4,0) gives 5.
    ''' </summary>
    Public Function GetDistanceBetweenPoints(ByVal pt As Point3d, ByVal pt2 As Point3d) As Double

        Dim dFirstX As Double = pt.X
        Dim dNextX As Double = pt2.X
        Dim dFirstY As Double = pt.Y
        Dim dNextY As Double = pt2.Y
        Dim dDistance As Double = Math.Sqrt((dNextX - dFirstX) ^ 2 + (dNextY - dFirstY) ^ 2)

        'Return the result
        Return dDistance
    End Function

    ''' <summary>
    ''' Linearly interpolates the elevation at dStation between the nearest rows at or before and at
    ''' or after it; outside the data, the nearest end elevation is held flat. ProfileDT must have
    ''' at least one row, or AllRows(0) throws.
    ''' </summary>
    Public Function GetElevationAtStation(ByVal ProfileDT As DataTable, ByVal dStation As Double) As Double
        Dim ElevationAtStation As Double = 0.0

        Try
            Dim AllRows As DataRow() = ProfileDT.Select("", "Station ASC")
            Dim AllRowsB As DataRow() = ProfileDT.Select("", "Station DESC")
            Dim vNearestLessThanStation As DataRow() = ProfileDT.Select(String.Format("Station <= {0}", dStation),
                                                                        "Station DESC")
            Dim vNearestGreaterThanStation As DataRow() = ProfileDT.Select(String.Format("Station >= {0}", dStation),
                                                                           "Station ASC")
            Dim FirstRow As DataRow = Nothing
            Dim LastRow As DataRow = Nothing
            If vNearestLessThanStation.Length > 0 Then FirstRow = vNearestLessThanStation(0)
            If vNearestGreaterThanStation.Length > 0 Then LastRow = vNearestGreaterThanStation(0)
            Dim sBeginElevation As Double
            Dim sBeginStation As Double
            If FirstRow IsNot Nothing Then
                sBeginElevation = FirstRow("Elevation")
                sBeginStation = FirstRow("Station")
            Else
                ' With no row at or before the station, the lowest station row serves as the begin
                ' point.
                sBeginElevation = AllRows(0)("Elevation")
                sBeginStation = AllRows(0)("Station")
            End If

            Dim dEndElevation As Double
            Dim dEndStation As Double
            If LastRow IsNot Nothing Then
                dEndElevation = LastRow("Elevation")
                dEndStation = LastRow("Station")
            Else
                ' With no row at or after the station, the highest station row serves as the end
                ' point.
                dEndElevation = AllRowsB(0)("Elevation")
                dEndStation = AllRowsB(0)("Station")
            End If

            ' For example, rows 100 at 50 and 200 at 70 with station 150 give fraction 50 / 100 =
            ' 0.5 and rate (50 − 70) × 0.5 = −10, so the elevation is 50 + 10 = 60.
            If sBeginStation <> dStation Then
                Try
                    Dim dFractionTo As Double = dStation - sBeginStation
                    Dim dFractionFrom As Double = dEndStation - sBeginStation
                    Dim dFract As Double = dFractionTo / dFractionFrom
                    ' Past either end the begin and end rows coincide, the span is zero and the
                    ' quotient infinite. Both elevations are then equal, so the rate is 0 and that
                    ' end's elevation is returned; station 250 in the data above gives 70.
                    If Double.IsInfinity(dFract) Then dFract = 2.0
                    Dim dRate As Double = (sBeginElevation - dEndElevation) * dFract
                    ElevationAtStation = sBeginElevation - dRate
                Catch ex As Autodesk.AutoCAD.Runtime.Exception

                End Try

            Else
                ElevationAtStation = sBeginElevation
            End If
        Catch ex As Autodesk.AutoCAD.Runtime.Exception

        End Try

        Return ElevationAtStation
    End Function

    ''' <summary>
    ''' Returns the XYZ of the first Point row linked to an Event_Crossing of the current aid at
    ''' exactly this station; with no match, the default Point3d at the origin is returned. The
    ''' comparison is exact, so the station must equal the stored value.
    ''' </summary>
    Public Function GetPointFromDatabase(ByVal stationval As Double) As Point3d
        Dim pReturnpoint As Point3d
        Dim newStr As New System.Text.StringBuilder
        Try

            Dim dt As DataTable =
                    clsMain.CreateDatatable(
                        ProcessQuery(
                            String.Format(
                                "SELECT * FROM {0}[Event_Crossing] left join [Point] on [Event_Crossing].[RefTable_ID] = [Point].[PID] WHERE [Event_Crossing].[AID] = {1} and [Point].[Station] = {2} order by [Point].[Station]",
                                platSchemaName, aid, stationval, False)), False, Nothing)


            If dt.Rows.Count > 0 Then
                Dim newpoint As New Point3d(dt.Rows(0)("x"), dt.Rows(0)("y"), dt.Rows(0)("z"))

                pReturnpoint = newpoint
            End If
            Return pReturnpoint
        Catch ex As Autodesk.AutoCAD.Runtime.Exception

        End Try
    End Function

    ''' <summary>
    ''' Binds the combo to the layout dictionary's entry names other than Model, compared in upper
    ''' case. Nothing is changed, so the transaction is aborted, and any error leaves the combo
    ''' cleared.
    ''' </summary>
    Public Sub LoadExistingLayouts(ByVal db As Database, ByVal cbo As DevExpress.XtraEditors.LookUpEdit)
        cbo.Properties.DataSource = Nothing
        Dim lstLayouts As New Collections.ObjectModel.ObservableCollection(Of String)
        Try
            Using Tx As Transaction = db.TransactionManager.StartTransaction()
                Using layoutDict As DBDictionary = TryCast(Tx.GetObject(db.LayoutDictionaryId, OpenMode.ForRead), DBDictionary)
                    For Each entry As DBDictionaryEntry In layoutDict
                        If entry.Key.ToUpper <> "MODEL" Then lstLayouts.Add(entry.Key)
                    Next
                End Using
                cbo.Properties.DataSource = lstLayouts
                Tx.Abort()
            End Using
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' Recolours the bitmap in place and returns the same instance: opaque white pixels become
    ''' black, and opaque black ones take newcolor. Each pixel is read once before being set, so
    ''' white pixels turned black in this pass are not recoloured again.
    ''' </summary>
    Function ChangeBackGroundColor(ByVal image As Bitmap,
                                   ByVal newcolor As System.Drawing.Color) As Bitmap


        Dim returnimage As Bitmap = image

        Try
            If Not IsNothing(image) Then
                Dim i, j As Integer
                For i = 0 To image.Width - 1
                    Application.DoEvents()
                    For j = 0 To image.Height - 1
                        Application.DoEvents()
                        Dim c As System.Drawing.Color = image.GetPixel(i, j)
                        If c = System.Drawing.Color.FromArgb(255, 255, 255, 255) Then
                            image.SetPixel(i, j, System.Drawing.Color.Black)
                        ElseIf c = System.Drawing.Color.FromArgb(255, 0, 0, 0) Then
                            image.SetPixel(i, j, newcolor)
                        End If
                        Application.DoEvents()
                    Next
                    Application.DoEvents()
                Next
            End If
            Return image
        Catch ex As Exception
            MsgBox(ex.Message)
            Return returnimage
        End Try
    End Function

    ''' <summary>
    ''' Copies the source into a Bitmap and hands it to the Bitmap overload.
    ''' </summary>
    Function ResizeImage(ByVal SourceImage As System.Drawing.Image, ByVal TargetWidth As Integer, ByVal TargetHeight As Integer) As Bitmap
        Dim bmpSource As New Bitmap(SourceImage)
        ResizeImage = ResizeImage(bmpSource, TargetWidth, TargetHeight)
    End Function

    ''' <summary>
    ''' Fits the source inside a TargetWidth × TargetHeight canvas, keeping its aspect ratio and
    ''' centring it. For example, 200 × 100 into 100 × 100 has target aspect 1 below source aspect
    ''' 2, so the height becomes floor(100 / 2) = 50 and the image is drawn at Y = 25.
    ''' </summary>
    Function ResizeImage(ByVal bmSource As Bitmap, ByVal TargetWidth As Integer, ByVal TargetHeight As Integer) As Bitmap
        ResizeImage = New Bitmap(TargetWidth, TargetHeight,
                                 Drawing.Imaging.PixelFormat.Format32bppArgb)
        ' / is floating-point division in VB, so the aspect ratios keep their fractions.
        Dim SourceAspect As Double = bmSource.Width / bmSource.Height
        Dim TargetAspect As Double = ResizeImage.Width / ResizeImage.Height
        Dim NewX As Integer = 0
        Dim NewY As Integer = 0
        Dim NewWidth As Integer = ResizeImage.Width
        Dim NewHeight As Integer = ResizeImage.Height
        If TargetAspect = SourceAspect Then
        Else
            If TargetAspect > SourceAspect Then
                NewWidth = Convert.ToInt32(Math.Floor(SourceAspect * NewHeight))
                NewX = Convert.ToInt32(Math.Floor((ResizeImage.Width - NewWidth) / 2))
            Else
                NewHeight = Convert.ToInt32(Math.Floor((1 / SourceAspect * NewWidth)))
                NewY = Convert.ToInt32(Math.Floor((ResizeImage.Height - NewHeight) / 2))
            End If
        End If
        Using g As Graphics = Graphics.FromImage(ResizeImage)
            With g
                .CompositingQuality = Drawing.Drawing2D.CompositingQuality.HighQuality
                .InterpolationMode = Drawing.Drawing2D.InterpolationMode.HighQualityBicubic
                .PixelOffsetMode = Drawing.Drawing2D.PixelOffsetMode.HighQuality
                .SmoothingMode = Drawing.Drawing2D.SmoothingMode.AntiAlias
                .CompositingMode = Drawing.Drawing2D.CompositingMode.SourceOver
                .DrawImage(bmSource, NewX, NewY, NewWidth, NewHeight)
            End With
        End Using
        Return ResizeImage
    End Function

    ''' <summary>
    ''' Returns the sorted names of plain tables, those whose TABLE_TYPE equals TABLE, which leaves
    ''' out views and system tables. It works for any connection string passed in, not just the
    ''' project one.
    ''' </summary>
    Public Function GetTableNames(ByVal cnnStr As String) As List(Of String)
        Dim tbl As New List(Of String)
        Dim cnxn As New OleDb.OleDbConnection(cnnStr)
        cnxn.Open()
        Dim DT As New DataTable()
        DT = cnxn.GetOleDbSchemaTable(OleDb.OleDbSchemaGuid.Tables, New Object() {Nothing, Nothing, Nothing, Nothing})
        Dim i As Integer
        For i = 0 To DT.Rows.Count - 1
            Application.DoEvents()
            If DT.Rows(i)("TABLE_TYPE").ToString = "TABLE" Then
                tbl.Add(DT.Rows(i)("TABLE_NAME"))
            End If
        Next
        cnxn.Close()
        tbl.Sort()
        Return tbl
    End Function

    ''' <summary>
    ''' Returns distinct Event_Crossing layer names after a leading None entry, for a lookup list;
    ''' None is added only once the query has returned.
    ''' </summary>
    Public Function GetLEventCrossingLayer() As Collections.ObjectModel.ObservableCollection(Of String)
        Dim datasource As New Collections.ObjectModel.ObservableCollection(Of String)
        Try
            Dim sqlstr As String = String.Format("SELECT distinct[Layer] FROM {0}[Event_Crossing]", platSchemaName)
            Dim dt As DataTable = clsMain.CreateDatatable(sqlstr, False, Nothing)
            datasource.Add("None")

            If dt.Rows.Count > 0 Then
                Dim iIndex As Integer
                For iIndex = 0 To dt.Rows.Count - 1
                    datasource.Add(dt.Rows(iIndex)("Layer"))


                Next

            End If
        Catch ex As Autodesk.AutoCAD.Runtime.Exception

        End Try
        Return datasource
    End Function

    ''' <summary>
    ''' Returns the Name of the current aid's Alignment row as Object, or Nothing when the row is
    ''' missing.
    ''' </summary>
    Public Function GetLineName()
        Dim sReturn As Object = Nothing
        Dim myconnection As New OleDb.OleDbConnection(ProjectConnectionString)
        Dim strSQL As String
        Dim dt As New DataTable

        strSQL = String.Format("SELECT * FROM {0}[Alignment] WHERE [AID] = {1} ", platSchemaName, aid)
        Dim adapter As OleDb.OleDbDataAdapter = New OleDb.OleDbDataAdapter(strSQL, myconnection)

        myconnection.Open()
        adapter.Fill(dt)
        myconnection.Close()

        If dt.Rows.Count > 0 Then

            sReturn = dt.Rows(0)("Name")
        End If

        Return sReturn
    End Function

    ''' <summary>
    ''' Resolves the active drawing's full path with FindFile and splits it at the last backslash
    ''' into file name and folder, the folder keeping its trailing backslash; D:\Jobs\A.dwg gives
    ''' A.dwg and D:\Jobs\. Any FindFile failure yields UnNamed Drawing and an empty path.
    ''' </summary>
    Public Sub GetDWGNameAndPath(ByRef sMXDname As String, ByRef sMXDpath As String)
        Try
            Dim basefilepath As String = ""
            Dim acadApplication As Autodesk.AutoCAD.ApplicationServices.Document = AcadUtil.GetCurrentDocument()
            Dim host As Autodesk.AutoCAD.DatabaseServices.HostApplicationServices =
                    Autodesk.AutoCAD.DatabaseServices.HostApplicationServices.Current

            Try
                basefilepath = host.FindFile(acadApplication.Name, acadApplication.Database,
                                             Autodesk.AutoCAD.DatabaseServices.FindFileHint.Default)
            Catch
                sMXDname = "UnNamed Drawing"
                sMXDpath = ""
                Exit Sub
            End Try

            Dim sPath = basefilepath
            Dim sName = acadApplication.Name

            ' ix is one past the last backslash, or 0 when there is none; in that case the whole
            ' string becomes the name and the path is empty.
            Dim ix As Integer = sPath.LastIndexOf("\") + 1

            sName = sPath.Substring(ix, sPath.Length - (ix))
            sPath = sPath.Substring(0, ix)

            sMXDname = sName
            sMXDpath = sPath

        Catch ex As Autodesk.AutoCAD.Runtime.Exception
            MsgBox("Error thrown while getting Drawing location:  " & ex.Message)

            sMXDname = ""
            sMXDpath = ""
        End Try


    End Sub

    ''' <summary>
    ''' Floors to a multiple, so 1234 with 100 gives 1200 and −50 with 100 gives −100. The value
    ''' passes through Decimal before being returned as Double.
    ''' </summary>
    Public Function RoundDownToNearestValue(ByVal dValue As Double, ByVal dMultipleOf As Double) As Double

        ' Round down

        Dim dReturnValue As Decimal = CDec(Math.Floor(dValue / dMultipleOf) * dMultipleOf)

        Return dReturnValue

    End Function

    ''' <summary>
    ''' Ceils to a multiple, so 1201 with 100 gives 1300, while an exact 1200 stays 1200.
    ''' </summary>
    Public Function RoundUpToNearestValue(ByVal dValue As Double, ByVal dMultipleOf As Double) As Double

        ' Round up.

        Dim dReturnValue As Decimal = CDec(Math.Ceiling(dValue / dMultipleOf) * dMultipleOf)

        Return dReturnValue

    End Function

    ''' <summary>
    ''' Red is the low byte, read from the last two hex digits, so &amp;H123456 gives &amp;H56 = 86.
    ''' With DeRGB_G and DeRGB_B this follows the Win32 COLORREF order of red, green, blue from the
    ''' low byte up.
    ''' </summary>
    Public Function DeRGB_R(ByVal lngColor As Long)
        DeRGB_R = Val("&H" & Right(Hex(lngColor), 2))
    End Function

    ''' <summary>
    ''' Green is the second byte, so &amp;H123456 gives &amp;H34 = 52. The 4-digit and 2-digit cases
    ''' give the same value as the shift, so &amp;H1234 gives &amp;H12.
    ''' </summary>
    Public Function DeRGB_G(ByVal lngColor As Long)
        DeRGB_G = (lngColor >> 8) And &HFF
        If Len(Hex(lngColor)) = 4 Then
            DeRGB_G = Val("&H" & Left(Hex(lngColor), 2))
        End If
        If Len(Hex(lngColor)) = 2 Then
            DeRGB_G = 0
        End If
    End Function

    ''' <summary>
    ''' Blue is the third byte, so &amp;H123456 gives &amp;H12 = 18; any value with fewer than five
    ''' hex digits gives 0.
    ''' </summary>
    Public Function DeRGB_B(ByVal lngColor As Long)
        DeRGB_B = (lngColor >> 16) And &HFF

        If Len(Hex(lngColor)) < 5 Then

            DeRGB_B = 0
        End If

    End Function

    ''' <summary>
    ''' Plain holder of options as properties, with no logic of its own. Its dDataFrameWidth and
    ''' pRouteHorizontal are separate from the module-level properties of the same names.
    ''' </summary>
    Public Class FormData
        Public Property pRouteLine As Autodesk.AutoCAD.DatabaseServices.Polyline
        Public Property bMetric As Boolean
        Public Property iScale As Integer
        Public Property sScale As String

        Public Property sOutputFolder As String
        Public Property bImportElements As Boolean
        Public Property sTemplateMXD As String
        Public Property bUseCurrentAsTemplate As Boolean

        Public Property dNAOffsetX As Double
        Public Property dNAOffsetY As Double

        Public Property iNACharacterCode As Integer

        Public Property iNASize As Integer
        Public Property dNAHaloSize As Double
        Public Property sProfileBand As String
        Public Property bDrawProfile As Boolean

        Public Property SpacingMajorHorizontalLines As Double
        Public Property SpacingMajorVerticalLines As Double
        Public Property surfacepoints As Collections.ObjectModel.ObservableCollection(Of SurfaceData)
        Public Property bElevationsOnLeft As Boolean
        Public Property bElevationsOnRight As Boolean
        Public Property bStationsAtBottom As Boolean
        Public Property bStationsAtTop As Boolean
        Public Property bShowMinorVerticalLines As Boolean
        Public Property bShowMinorHorizontalLines As Boolean
        Public Property bSurfaceFeaturesRotate As Boolean
        Public Property bSurfaceFeaturesLabelHorizontal As Boolean
        Public Property iRotationProfileElevationText As Integer
        Public Property iRotationProfileStationText As Integer
        Public Property iMinorHorizontalLines As Integer
        Public Property iMinorVerticalLines As Integer
        Public Property dDataFrameWidth As Double
        Public Property sStyleFileLocation As String
        Public Property bDrawOwnership As Boolean
        Public Property sOwnershipBand As String
        Public Property sOwnershipLayer As String
        Public Property bDrawMaterials As Boolean
        Public Property lstFileNames As List(Of String)
        Public Property sReplaceBand As String

        Public Property bModifyMXDs As Boolean
        Public Property bReplaceContents As Boolean
        Public Property bDrawBOMTable As Boolean

        Public Property sCountyLayerName As String
        Public Property bMatchLinesPerpendicular As Boolean

        Public Property LinearSyms As Collections.ObjectModel.ObservableCollection(Of LinearSymbols)
        Public Property sDrawingNumber As String
        Public Property bAppendPageNumber As Boolean
        Public Property bUseSheetNumberTextField As Boolean
        Public Property iResolution As Integer
        Public Property bEmbedFonts As Boolean
        Public Property bConvertMarkerSymbols As Boolean
        Public Property bEmbedLayers As Boolean
        Public Property bEmbedAttributes As Boolean
        Public Property bOverwriteDWG As Boolean
        Public Property bUseSheetNumberForPDF As Boolean
        Public Property bSaveDWGs As Boolean
        Public Property bSaveLayouts As Boolean
        Public Property dateApprovedByDate As Date
        Public Property dateCheckedByDate As Date
        Public Property dateDrawnByDate As Date
        Public Property dVerticalScale As Decimal

        Public Property dtRevisions As DataTable
        Public Property sApprovedBy As String
        Public Property sCheckedBy As String

        Public Property sClientName As String
        Public Property sCompanyName As String
        Public Property sDrawnBy As String

        Public Property sLastRevisionNo As String

        Public Property sProjectName As String
        Public Property sRouteName As String

        Public Property MajorSym As String
        Public Property MinorSym As String
        Public Property sCountyField As String
        Public Property sStateField As String

        Public Property bDrawInductionBends As Boolean
        Public Property bShowWidthAtBottom As Boolean
        Public Property sMaterialsBand As String
        Public Property bBubbleAroundMatNum As Boolean
        Public Property bMaterialLeader As Boolean
        Public Property iLinearMaterialTextOffset As Integer
        Public Property iLinearMaterialOffset As Integer
        Public Property bMaterialStationsAtLine As Boolean

        Public Property pRouteHorizontal As Autodesk.AutoCAD.DatabaseServices.Polyline

        Public Property bDrawProfileGrid As Boolean

        Public Property lstCustomFields As List(Of String)

        Public Property PageWidth As Double
        Public Property Pageheight As Double
        Public Property PlanFrameHeight As Double
        Public Property ProfileFrameHeight As Double
        Public Property LeftMargin As Double
        Public Property RightMargin As Double

        Public Property PlanTopMargin As Double
        Public Property ProfileBottomMargin As Double
        Public Property planframewidth As Double
        Public Property vscale As Double
    End Class


End Module
