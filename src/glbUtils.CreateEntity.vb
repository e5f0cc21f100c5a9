' Records one AutoCAD drawing entity in two database tables through ADO: a single header row in
' Entity, then one or more geometry rows in EntDef that point back to it through the Entity_ID the
' header row receives. CreateEntity chooses the entity kind from its EntityName. It reads the
' geometry through late-bound property calls and writes each vertex, point, control point or
' centre as its own EntDef row, with a Type code that tells the row roles apart. The header row
' must be saved first, because every EntDef row needs its Entity_ID. CloseRecordset runs from the
' Finally block, so both recordsets end up closed, with any unsaved row dropped, whether the
' inserts succeed or throw.
Imports Autodesk.AutoCAD.Interop.Common
Imports TORRAVIO_DataTypes


Partial Public Class glbUtils
#Region "Drawing Manipulation (49)"
#Region "Insert (1)"

    ''' <summary>
    ''' Returns the Entity_ID of the new Entity row. It returns 0 when EntityName is none of the
    ''' eleven kinds in the filter below, because nothing is inserted then and Entity_ID keeps its
    ''' Integer default. The caller supplies the type, crossing flag, REFID and scan date, which go
    ''' straight into the header row. The connection is opened here if it arrives closed, and it is
    ''' not closed on the way out.
    ''' </summary>
    Private Function CreateEntity(ByRef dbs As ADODB.Connection, ByRef pFeature As AcadEntity, ByRef EntityType As Integer,
                                  ByRef IsCrossing As Boolean, ByRef REFID As Integer, ByRef SDate As String) As Integer

        Dim EntityRS As New ADODB.Recordset
        Dim EntDefRS As New ADODB.Recordset
        Dim Entity_ID As Integer
        Dim i As Integer
        ' Left untyped so it can hold the Variant coordinate arrays that the late-bound property
        ' calls return; every branch below indexes it from 0.
        Dim CoordINfo
        Dim COrds_From As Integer
        Dim COrds_Up_To As Integer
        Dim COords_To_Add As Integer

        ' Opens with the global DwgDB connection string only when the connection is closed; an
        ' already open connection is reused as it is.
        If dbs.State = ADODB.ObjectStateEnum.adStateClosed Then
            dbs.Open(Skyline_Globals.DwgDB)
        End If

        Try
        ' Both recordsets are opened over the whole table with keyset cursors and optimistic
        ' locking, so AddNew and Update can insert rows through them.
        EntityRS.Open("Select * from [Entity]", dbs, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockOptimistic) '  We need to insert record into the entity table
        EntDefRS.Open("Select * from [EntDef]", dbs, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockOptimistic) ' We need to insert the definition into the EntDef table
        ' Names are compared case-insensitively. AcDbMpolygon passes this filter and gets a header
        ' row, but no geometry branch below matches it, so it gets no EntDef rows.
        If StrComp(pFeature.EntityName, "AcDbLine", CompareMethod.Text) = 0 Or StrComp(pFeature.EntityName, "AcDbMpolygon", CompareMethod.Text) = 0 Or StrComp(pFeature.EntityName, "AcDbPolyline", CompareMethod.Text) = 0 Or
            StrComp(pFeature.EntityName, "AcDb2dPolyline", CompareMethod.Text) = 0 Or StrComp(pFeature.EntityName, "AcDb3dPolyline", CompareMethod.Text) = 0 Or StrComp(pFeature.EntityName, "AcDbArc", CompareMethod.Text) = 0 Or
           StrComp(pFeature.EntityName, "AcDbText", CompareMethod.Text) = 0 Or StrComp(pFeature.EntityName, "AcDbBlockReference", CompareMethod.Text) = 0 Or StrComp(pFeature.EntityName, "AcDbCircle", CompareMethod.Text) = 0 Or
           StrComp(pFeature.EntityName, "AcDbPoint", CompareMethod.Text) = 0 Or StrComp(pFeature.EntityName, "AcDbSpline", CompareMethod.Text) = 0 Then
            With EntityRS
                .AddNew()
                .Fields("Entity_Name").Value = pFeature.EntityName
                .Fields("Entity_Layer").Value = pFeature.Layer
                .Fields("Entity_Handle").Value = pFeature.Handle
                .Fields("Entity_Type").Value = EntityType  '  Determines whether it is a Link or node
                .Fields("Entity_Crossing").Value = IsCrossing
                .Fields("REFID").Value = REFID
                .Fields("Scan_Date").Value = SDate ' The date it was created in the drawing
                ' Text takes Entity_Desc from TextString only when the text is non-empty. A block
                ' reference always takes its block Name. Every other kind leaves Entity_Desc
                ' unassigned.
                If StrComp(pFeature.EntityName, "AcDbText", CompareMethod.Text) = 0 Then
                    If CallByName(pFeature, "TextString", CallType.Get) <> "" Then
                        .Fields("Entity_Desc").Value = CallByName(pFeature, "TextString", CallType.Get)
                    End If
                ElseIf StrComp(pFeature.EntityName, "AcDbBlockReference", CompareMethod.Text) = 0 Then
                    .Fields("Entity_Desc").Value = CallByName(pFeature, "Name", CallType.Get)
                End If
                ' ProjId is written only for SQL Server connections; for any other connection type
                ' the field is not assigned.
                If Skyline_Globals.ConnectionType = ConnectionType.SQLServer Then
                    .Fields("ProjId").Value = Skyline_Globals.ProjectID
                End If
                .Update()
                ' After Update, MoveLast lands on the row just added in this keyset cursor. Its
                ' Entity_ID is read back rather than set here, and every EntDef row written below
                ' is linked to that value.
                .MoveLast()
                Entity_ID = .Fields("Entity_ID").Value
                ' Because EntityRS is closed here, the CloseRecordset call in Finally finds it
                ' already closed and skips it.
                .Close()
            End With

            With EntDefRS
                ' Every branch fills the same fields, and Type tells the rows apart. Type 0 marks
                ' line and lightweight-polyline vertices and an arc start. Type 1 marks an arc end
                ' and 2D or 3D polyline vertices. Type 2 marks an arc centre and spline control
                ' points. Types 10 to 13 mark text, point, block and circle positions.
                If StrComp(pFeature.EntityName, "AcDbLine", CompareMethod.Text) = 0 Then
                    ' Means we have a entity that has no curves, we only want the entity name and the end point.
                    .AddNew()
                    ' A line becomes two rows, start point then end point, with x and y taken from
                    ' each point array; z is stored as 0 rather than read.
                    CoordINfo = CallByName(pFeature, "StartPoint", CallType.Get)
                    .Fields("Bulge").Value = 0.0
                    .Fields("x").Value = CoordINfo(0)
                    .Fields("y").Value = CoordINfo(1)
                    .Fields("z").Value = 0.0
                    .Fields("Type").Value = 0
                    .Fields("Entity_ID").Value = Entity_ID
                    If Skyline_Globals.ConnectionType = ConnectionType.SQLServer Then
                        .Fields("ProjID").Value = Skyline_Globals.ProjectID
                    End If
                    .Update()
                    CoordINfo = CallByName(pFeature, "EndPoint", CallType.Get)
                    .AddNew()
                    .Fields("Bulge").Value = 0.0
                    .Fields("x").Value = CoordINfo(0)
                    .Fields("y").Value = CoordINfo(1)
                    .Fields("z").Value = 0.0
                    .Fields("Type").Value = 0
                    .Fields("Entity_ID").Value = Entity_ID
                    If Skyline_Globals.ConnectionType = ConnectionType.SQLServer Then
                        .Fields("ProjID").Value = Skyline_Globals.ProjectID
                    End If
                    .Update()
                ElseIf StrComp(pFeature.EntityName, "AcDbPolyline", CompareMethod.Text) = 0 Then
                    Dim Bulge As Double                             '   05/02/2012
                    ' Coordinates for a lightweight polyline is a flat array of x,y pairs. For
                    ' example, indices 0 to 7 give (7 - 0 + 1) \ 2 = 4 vertices, written as vertex
                    ' 0 here and i = 1 to 3 in the loop. The property is fetched separately for
                    ' each of the three uses.
                    COrds_Up_To = UBound(CallByName(pFeature, "Coordinates", CallType.Get))
                    COrds_From = LBound(CallByName(pFeature, "Coordinates", CallType.Get))
                    COords_To_Add = (COrds_Up_To - COrds_From + 1) \ 2
                    ' This means I am dealing with a polyline
                    .AddNew()
                    ' Need to check if a vertex has a bulge on it.
                    ' For now all we need to capture is the bulge at the start of the line 15/02/2011
                    CoordINfo = CallByName(pFeature, "Coordinates", CallType.Get)        '   05/02/2012
                    ' GetBulge receives the vertex index as its argument, here 0 for the first
                    ' vertex. A zero bulge means a straight segment, and either way the value read
                    ' is what gets stored.
                    Bulge = CallByName(pFeature, "GetBulge", CallType.Get, 0)            '   05/02/2012
                    If Bulge <> 0 Then                                                    '   05/02/2012
                        .Fields("Bulge").Value = Bulge                                    '   05/02/2012
                    Else                                                                 '   05/02/2012
                        .Fields("Bulge").Value = 0.0                                     '   05/02/2012
                    End If                                                               '   05/02/2012
                    .Fields("x").Value = CoordINfo(0)
                    .Fields("y").Value = CoordINfo(1)
                    .Fields("z").Value = 0.0
                    .Fields("Type").Value = 0
                    .Fields("Entity_ID").Value = Entity_ID
                    If Skyline_Globals.ConnectionType = ConnectionType.SQLServer Then
                        .Fields("ProjID").Value = Skyline_Globals.ProjectID
                    End If
                    .Update()
                    ' Vertex i sits at indices 2i and 2i + 1 of the flat array. With 4 vertices,
                    ' the last pass (i = 3) reads indices 6 and 7.
                    For i = 1 To COords_To_Add - 1                                        '   21/02/2012
                        .AddNew()
                        ' A bulge is read for every vertex except the last. The final vertex row
                        ' is saved without any Bulge value assigned.
                        If i <> COords_To_Add - 1 Then                                    '   29/08/2014
                            Bulge = CallByName(pFeature, "GetBulge", CallType.Get, i)     '   29/08/2014
                            If Bulge <> 0 Then                                            '   29/08/2014
                                .Fields("Bulge").Value = Bulge                            '   29/08/2014
                            Else                                                          '   29/08/2014
                                .Fields("Bulge").Value = 0.0                              '   29/08/2014
                            End If                                                        '   29/08/2014
                        End If                                                            '   29/08/2014
                        .Fields("x").Value = CoordINfo((2 * i))
                        .Fields("y").Value = CoordINfo(((2 * i) + 1))
                        .Fields("z").Value = 0.0 ' Normally we cannot trap a Point Id number
                        .Fields("Type").Value = 0 ' 0 means its a coordinate 1 means it is the start of a entity when you have a poly line
                        .Fields("Entity_ID").Value = Entity_ID
                        If Skyline_Globals.ConnectionType = ConnectionType.SQLServer Then
                            .Fields("ProjID").Value = Skyline_Globals.ProjectID
                        End If
                        .Update()
                    Next
                ElseIf StrComp(pFeature.EntityName, "AcDbArc", CompareMethod.Text) = 0 Then
                    ' This means I am dealing with a Arc
                    .AddNew()
                    ' An arc becomes three rows in a fixed order. The start point carries
                    ' StartAngle in the Bulge column (Type 0), the end point carries EndAngle
                    ' (Type 1), and the centre carries the radius (Type 2). A reader must use Type
                    ' to know what the Bulge column holds on each row.
                    CoordINfo = CallByName(pFeature, "StartPoint", CallType.Get)
                    .Fields("Bulge").Value = CallByName(pFeature, "StartAngle", CallType.Get)
                    .Fields("x").Value = CoordINfo(0)
                    .Fields("y").Value = CoordINfo(1)
                    .Fields("z").Value = 0.0
                    .Fields("Type").Value = 0
                    .Fields("Entity_ID").Value = Entity_ID
                    If Skyline_Globals.ConnectionType = ConnectionType.SQLServer Then
                        .Fields("ProjID").Value = Skyline_Globals.ProjectID
                    End If
                    .Update()
                    CoordINfo = CallByName(pFeature, "EndPoint", CallType.Get)
                    .AddNew()
                    .Fields("Bulge").Value = CallByName(pFeature, "EndAngle", CallType.Get)
                    .Fields("x").Value = CoordINfo(0)
                    .Fields("y").Value = CoordINfo(1)
                    .Fields("z").Value = 0.0
                    .Fields("Type").Value = 1
                    .Fields("Entity_ID").Value = Entity_ID
                    If Skyline_Globals.ConnectionType = ConnectionType.SQLServer Then
                        .Fields("ProjID").Value = Skyline_Globals.ProjectID
                    End If
                    .Update()
                    CoordINfo = CallByName(pFeature, "center", CallType.Get)
                    .AddNew()
                    .Fields("Bulge").Value = CallByName(pFeature, "radius", CallType.Get)
                    .Fields("x").Value = CoordINfo(0)
                    .Fields("y").Value = CoordINfo(1)
                    .Fields("z").Value = 0.0
                    .Fields("Type").Value = 2
                    .Fields("Entity_ID").Value = Entity_ID
                    If Skyline_Globals.ConnectionType = ConnectionType.SQLServer Then
                        .Fields("ProjID").Value = Skyline_Globals.ProjectID
                    End If
                    .Update()
                ElseIf StrComp(pFeature.EntityName, "AcDbSpline", CompareMethod.Text) = 0 Then
                    ' The values for X,Y Z can be extracted from the Control Point 16/02/2011 As with Presneter we will not be creating Links which or 3D
                    'Fit Points as a result of being an 2D application.
                    COords_To_Add = CallByName(pFeature, "NumberOfControlPoints", CallType.Get)
                    ' The loop count comes from NumberOfControlPoints, not from the array bounds.
                    ' ControlPoints is a flat array of x,y,z triples, so control point i sits at
                    ' 3i to 3i + 2; for example, the third point (i = 2) reads indices 6, 7 and 8.
                    ' Unlike the 2D kinds, z is stored from the data.
                    CoordINfo = CallByName(pFeature, "ControlPoints", CallType.Get)
                    For i = 0 To COords_To_Add - 1
                        .AddNew()
                        .Fields("Bulge").Value = 0.0 '0 is not a circle circles are handled differently
                        .Fields("x").Value = CoordINfo((i * 3))
                        .Fields("y").Value = CoordINfo(((i * 3) + 1))
                        .Fields("z").Value = CoordINfo(((i * 3) + 2))
                        .Fields("Type").Value = 2
                        .Fields("Entity_ID").Value = Entity_ID
                        If Skyline_Globals.ConnectionType = ConnectionType.SQLServer Then
                            .Fields("ProjID").Value = Skyline_Globals.ProjectID
                        End If
                        .Update()
                    Next
                ElseIf StrComp(pFeature.EntityName, "AcDb2dPolyline", CompareMethod.Text) = 0 Then
                    '2D Polyline 11/10/2013
                    Dim Bulge As Double                                                  '   05/02/2012
                    COrds_Up_To = UBound(CallByName(pFeature, "Coordinates", CallType.Get))
                    COrds_From = LBound(CallByName(pFeature, "Coordinates", CallType.Get))
                    ' Coordinates for a 2D polyline is a flat array of x,y,z triples. The count
                    ' uses floating division, and assigning it to the Integer rounds the result.
                    ' Indices 0 to 8 give 8 / 3 ≈ 2.67, stored as 3 vertices. Indices 0 to 11 give
                    ' 3.67, stored as 4.
                    COords_To_Add = (COrds_Up_To - COrds_From) / 3
                    .AddNew()
                    CoordINfo = CallByName(pFeature, "Coordinates", CallType.Get)        '   05/02/2012
                    ' Bulges are read only for simple polylines. Fitted or splined polyline types
                    ' store 0 for every vertex.
                    If CallByName(pFeature, "Type", CallType.Get) <> AcPolylineType.acSimplePoly Then                              '   05/02/2012
                        Bulge = 0
                    Else
                        Bulge = CallByName(pFeature, "GetBulge", CallType.Get, 0)        '   05/02/2012
                    End If

                    If Bulge <> 0 Then                                                   '   05/02/2012
                        .Fields("Bulge").Value = Bulge
                    Else                                                                 '   05/02/2012
                        .Fields("Bulge").Value = 0.0                                     '   05/02/2012
                    End If                                                               '   05/02/2012
                    ' When the computed count is 0, a placeholder vertex at 0,0,0 is written, so
                    ' the entity still has one EntDef row.
                    If COords_To_Add > 0 Then                                            '   05/02/2012
                        .Fields("x").Value = CoordINfo(0)
                        .Fields("y").Value = CoordINfo(1)
                        .Fields("z").Value = CoordINfo(2)
                    Else                                                                 '   05/02/2012
                        .Fields("x").Value = 0
                        .Fields("y").Value = 0
                        .Fields("z").Value = 0
                    End If                                                               '   05/02/2012
                    .Fields("Type").Value = 1
                    .Fields("Entity_ID").Value = Entity_ID
                    If Skyline_Globals.ConnectionType = ConnectionType.SQLServer Then
                        .Fields("ProjID").Value = Skyline_Globals.ProjectID
                    End If
                    .Update()
                    For i = 1 To COords_To_Add - 1
                        .AddNew()
                        ' As in the lightweight-polyline branch, the last vertex row is saved with
                        ' no Bulge assigned. The polyline Type is read again on every pass.
                        If i <> COords_To_Add - 1 Then                                   '   05/02/2012
                            If CallByName(pFeature, "Type", CallType.Get) <> AcPolylineType.acSimplePoly Then
                                Bulge = 0
                            Else
                                Bulge = CallByName(pFeature, "GetBulge", CallType.Get, i)        '   05/02/2012
                            End If
                            If Bulge <> 0 Then
                                .Fields("Bulge").Value = Bulge
                            Else
                                .Fields("Bulge").Value = 0.0
                            End If
                        End If                                                           '   05/02/2012
                        ' Vertex i is read from indices 3i to 3i + 2. With 3 vertices, the last
                        ' pass (i = 2) reads indices 6, 7 and 8.
                        .Fields("x").Value = CoordINfo((i * 3))
                        .Fields("y").Value = CoordINfo(((i * 3) + 1))
                        .Fields("z").Value = CoordINfo(((i * 3) + 2))
                        .Fields("Type").Value = 1
                        .Fields("Entity_ID").Value = Entity_ID
                        If Skyline_Globals.ConnectionType = ConnectionType.SQLServer Then
                            .Fields("ProjID").Value = Skyline_Globals.ProjectID
                        End If
                        .Update()
                    Next
                ElseIf StrComp(pFeature.EntityName, "AcDb3dPolyline", CompareMethod.Text) = 0 Then
                    '3D Polyline 12/10/2013 Handle the same as an 2D polyline except we ignore the bulge.
                    COrds_Up_To = UBound(CallByName(pFeature, "Coordinates", CallType.Get))
                    ' Uses the same triple layout and rounded count as the 2D branch, but every
                    ' bulge is 0. The first vertex is read directly, with no check that the count
                    ' is above 0.
                    COrds_From = LBound(CallByName(pFeature, "Coordinates", CallType.Get))
                    COords_To_Add = (COrds_Up_To - COrds_From) / 3
                    .AddNew()
                    CoordINfo = CallByName(pFeature, "Coordinates", CallType.Get)
                    .Fields("Bulge").Value = 0.0 '3D Polylines do not have bulges

                    .Fields("x").Value = CoordINfo(0)
                    .Fields("y").Value = CoordINfo(1)
                    .Fields("z").Value = CoordINfo(2)
                    .Fields("Type").Value = 1
                    .Fields("Entity_ID").Value = Entity_ID
                    If Skyline_Globals.ConnectionType = ConnectionType.SQLServer Then
                        .Fields("ProjID").Value = Skyline_Globals.ProjectID
                    End If
                    .Update()
                    For i = 1 To COords_To_Add - 1
                        .AddNew()
                        ' As in the 2D branch, the last vertex row is saved with no Bulge
                        ' assigned.
                        If i <> COords_To_Add - 1 Then                                            '   05/02/2012
                            .Fields("Bulge").Value = 0.0 '3D Polylines do not have bulges
                        End If                                                                    '   05/02/2012
                        .Fields("x").Value = CoordINfo((i * 3))
                        .Fields("y").Value = CoordINfo(((i * 3) + 1))
                        .Fields("z").Value = CoordINfo(((i * 3) + 2))
                        .Fields("Type").Value = 1
                        .Fields("Entity_ID").Value = Entity_ID
                        If Skyline_Globals.ConnectionType = ConnectionType.SQLServer Then
                            .Fields("ProjID").Value = Skyline_Globals.ProjectID
                        End If
                        .Update()
                    Next
                ElseIf StrComp(pFeature.EntityName, "AcDbText", CompareMethod.Text) = 0 Then
                    ' I am dealing with Text see the Entities table for Entity Characteristics
                    .AddNew()
                    ' Text, point, block and circle each produce a single row, distinguished only
                    ' by Type 10, 11, 12 and 13. Text and block rows take their insertion point.
                    CoordINfo = CallByName(pFeature, "insertionPoint", CallType.Get)
                    .Fields("Bulge").Value = 0.0
                    .Fields("x").Value = CoordINfo(0)
                    .Fields("y").Value = CoordINfo(1)
                    .Fields("z").Value = 0.0
                    .Fields("Type").Value = 10
                    .Fields("Entity_ID").Value = Entity_ID
                    If Skyline_Globals.ConnectionType = ConnectionType.SQLServer Then
                        .Fields("ProjID").Value = Skyline_Globals.ProjectID
                    End If
                    .Update()
                ElseIf StrComp(pFeature.EntityName, "AcDbPoint", CompareMethod.Text) = 0 Then
                    .AddNew()
                    ' A point's Coordinates is one x,y,z position. Only x and y are stored, and z
                    ' is written as 0.
                    CoordINfo = CallByName(pFeature, "Coordinates", CallType.Get)
                    .Fields("Bulge").Value = 0.0
                    .Fields("x").Value = CoordINfo(0)
                    .Fields("y").Value = CoordINfo(1)
                    .Fields("z").Value = 0.0
                    .Fields("Type").Value = 11
                    .Fields("Entity_ID").Value = Entity_ID
                    If Skyline_Globals.ConnectionType = ConnectionType.SQLServer Then
                        .Fields("ProjID").Value = Skyline_Globals.ProjectID
                    End If
                    .Update()
                ElseIf StrComp(pFeature.EntityName, "AcDbBlockReference", CompareMethod.Text) = 0 Then
                    .AddNew()
                    CoordINfo = CallByName(pFeature, "insertionPoint", CallType.Get)
                    .Fields("Bulge").Value = 0.0
                    .Fields("x").Value = CoordINfo(0)
                    .Fields("y").Value = CoordINfo(1)
                    .Fields("z").Value = 0.0
                    .Fields("Type").Value = 12
                    .Fields("Entity_ID").Value = Entity_ID
                    If Skyline_Globals.ConnectionType = ConnectionType.SQLServer Then
                        .Fields("ProjID").Value = Skyline_Globals.ProjectID
                    End If
                    .Update()
                ElseIf StrComp(pFeature.EntityName, "AcDbCircle", CompareMethod.Text) = 0 Then
                    .AddNew()
                    CoordINfo = CallByName(pFeature, "center", CallType.Get)
                    ' The circle's radius goes in the Bulge column, matching how the arc's centre
                    ' row stores its radius.
                    .Fields("Bulge").Value = CallByName(pFeature, "radius", CallType.Get)
                    .Fields("x").Value = CoordINfo(0)
                    .Fields("y").Value = CoordINfo(1)
                    .Fields("z").Value = 0.0
                    .Fields("Type").Value = 13
                    .Fields("Entity_ID").Value = Entity_ID
                    If Skyline_Globals.ConnectionType = ConnectionType.SQLServer Then
                        .Fields("ProjID").Value = Skyline_Globals.ProjectID
                    End If
                    .Update()
                End If
                ' Because EntDefRS is closed here, the Finally call for it also finds it closed
                ' and does nothing.
                .Close()
            End With
        End If
        Finally
            ' Runs after success and after any error. On an error, rows that already passed Update
            ' stay in both tables. A row added but not yet updated is cancelled by CloseRecordset,
            ' and the exception then reaches the caller, so no Entity_ID is returned.
            CloseRecordset(EntityRS)
            CloseRecordset(EntDefRS)
        End Try
        EntityRS = Nothing
        EntDefRS = Nothing
        ' Assigning to the function name sets the return value. It is still 0 when the name filter
        ' skipped the entity.
        CreateEntity = Entity_ID
    End Function

    ''' <summary>
    ''' Closes a recordset only when its State includes the open flag, tested with And because State
    ''' is a bit set. Any AddNew or edit still pending is cancelled first, so the unsaved row is
    ''' discarded and Close does not fail on it.
    ''' </summary>
    Private Sub CloseRecordset(ByVal rs As ADODB.Recordset)
        If (rs.State And ADODB.ObjectStateEnum.adStateOpen) <> 0 Then
            If rs.EditMode <> ADODB.EditModeEnum.adEditNone Then rs.CancelUpdate()
            rs.Close()
        End If
    End Sub

#End Region 'Insert (1)
#End Region 'Drawing Manipulation (49)

End Class
