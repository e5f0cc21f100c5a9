' Saves the vertices of a 3D polyline as alignment point rows in the ADO recordset globalRst. The
' first vertex becomes the begin station, the middle vertices become P.I. rows with deflection
' angles, and the last vertex becomes the end station. Stations add up the plan distance and the
' 3D slope distance between consecutive vertices, and useSlope chooses which of the two goes into
' eqstation. The method depends on form-level state such as SqlPoint, NewAlignID, ssid, lineno,
' ENTID, BegStaHor, BegStaSlope and UnitSF being set before the call. It opens the recordset
' itself and closes it in Finally.
Imports Autodesk.AutoCAD.Interop.Common
Imports Autodesk.AutoCAD.Interop
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.ApplicationServices.Core
Imports Autodesk.AutoCAD.ApplicationServices
Imports DevExpress.XtraEditors
Imports System.Runtime.InteropServices
Imports System.Runtime.InteropServices.Marshal

Partial Public Class NewAlignment
    Inherits DevExpress.XtraEditors.XtraForm

    Private Function Write3dAlignment(objalign As Object) As Boolean

        Dim tempDoc As AcadDocument = DocumentExtension.GetAcadDocument(Core.Application.DocumentManager.MdiActiveDocument)
        Dim ThisProjPnt As New Torravio_Point
        Dim ThisObj As Object

        ThisObj = objalign

        ' Coordinates is a flat array of x, y, z triples, so vertex i starts at index i * 3.
        Max = UBound(ThisObj.Coordinates)
        Min = LBound(ThisObj.Coordinates)
        NoOfIndices = (Max - Min) / 3

        ' The keyset cursor with optimistic locking allows AddNew and Update, and lets the new
        ' row's pid be read back after MoveLast.
        globalRst.Open(SqlPoint, globalDbs, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockOptimistic)
        Try
        'TRANSFER THE BEGINNING STATION TO THE FIRST VERTEX
        'ON THE POLYLINE
        globalRst.AddNew()
        ppoints = ThisObj.Coordinates
        globalRst.Fields("x").Value = ppoints(0)
        globalRst.Fields("y").Value = ppoints(1)
        globalRst.Fields("z").Value = ppoints(2)
        If ProjectionParam <> "" And ProjectionParam <> "Unknown" Then
            ThisProjPnt = glbU.calc_LL(ppoints(0), ppoints(1), -1.0, -1.0)
            globalRst.Fields("lat").Value = ThisProjPnt.latitude
            globalRst.Fields("long").Value = ThisProjPnt.Longitude
        End If
        globalRst.Fields("aid").Value = NewAlignID
        ' CDbl throws if the text box is not numeric. The Finally block then cancels the pending
        ' row and closes the recordset.
        globalRst.Fields("station").Value = CDbl(Tbbstation1.Text)
        globalRst.Fields("eqstation").Value = If(useSlope = True, CDbl(Tbbsstation1.Text), CDbl(Tbbstation1.Text))
        globalRst.Fields("slopestation").Value = CDbl(Tbbsstation1.Text)
        globalRst.Fields("offset").Value = 0.0
        globalRst.Fields("type").Value = 0
        globalRst.Fields("ssid").Value = ssid
        globalRst.Fields("line_no").Value = lineno
        globalRst.Fields("event_id").Value = ENTID
        globalRst.Fields("stadisplay").Value = 1
        globalRst.Fields("defangle").Value = 0.0
        globalRst.Fields("desc").Value = "BEGIN STA."
        globalRst.Fields("code").Value = "CLDEF"
        globalRst.Update()
        globalRst.MoveLast()
        ' Reads back the key generated for the begin-station row and keeps it in iPntID.
        iPntID = globalRst.Fields("pid").Value
        BackPnt(0) = ppoints(0)
        BackPnt(1) = ppoints(1)
        BackPnt(2) = ppoints(2)
        insPnt(0) = ppoints(0)
        insPnt(1) = ppoints(1)
        insPnt(2) = ppoints(2)
        ' Seeds the running plan and slope totals from the begin stations, so every later station
        ' is cumulative from them.
        LSta = BegStaHor
        SlopeDist = BegStaSlope
        TSlopeDist = SlopeDist
        LastAng = ThisAng
        For i = 1 To NoOfIndices - 1
            globalRst.AddNew()

            globalRst.Fields("x").Value = ppoints(i * 3)
            globalRst.Fields("y").Value = ppoints(i * 3 + 1)
            globalRst.Fields("z").Value = ppoints(i * 3 + 2)
            If ProjectionParam <> "" And ProjectionParam <> "Unknown" Then
                ThisProjPnt = glbU.calc_LL(ppoints(i * 3), ppoints(i * 3 + 1), -1.0, -1.0)
                globalRst.Fields("lat").Value = ThisProjPnt.latitude
                globalRst.Fields("long").Value = ThisProjPnt.Longitude
            End If
            globalRst.Fields("offset").Value = 0.0
            globalRst.Fields("type").Value = 0
            globalRst.Fields("code").Value = "CLDEF"
            globalRst.Fields("ssid").Value = ssid
            globalRst.Fields("line_no").Value = lineno
            globalRst.Fields("event_id").Value = ENTID
            globalRst.Fields("stadisplay").Value = 1
            NewPnt(0) = ppoints(i * 3)
            NewPnt(1) = ppoints(i * 3 + 1)
            NewPnt(2) = ppoints(i * 3 + 2)
            globalRst.Fields("aid").Value = NewAlignID
            tmpx = Math.Abs(NewPnt(0) - BackPnt(0))
            tmpy = Math.Abs(NewPnt(1) - BackPnt(1))
            dx = NewPnt(0) - BackPnt(0)
            dy = NewPnt(1) - BackPnt(1)
            dz = NewPnt(2) - BackPnt(2)
            ' Equals the full 3D length sqrt(dx² + dy² + dz²). For example, dx = 3, dy = 4, dz =
            ' 12 gives a plan distance of 5 and a slope distance of 13.
            TSlopeDist = Math.Sqrt((Math.Sqrt((dx ^ 2) + (dy ^ 2))) ^ 2 + dz ^ 2)
            tmpx = tmpx * tmpx
            tmpy = tmpy * tmpy
            ' tmp1 is the plan distance only, so nsta advances by horizontal length while
            ' SlopeDist advances by 3D length.
            tmp1 = Math.Sqrt(tmpx + tmpy)
            nsta = tmp1 + LSta
            SlopeDist = SlopeDist + TSlopeDist
            ' Middle vertices get a deflection angle from the incoming and outgoing bearings. The
            ' final vertex has no next point, so it is written as the end station with zero
            ' angles.
            If i <> NoOfIndices - 1 Then
                LastAng = tempDoc.Utility.AngleFromXAxis(BackPnt, NewPnt)
                NextPnt(0) = ppoints((i + 1) * 3)
                NextPnt(1) = ppoints((i + 1) * 3 + 1)
                NextPnt(2) = ppoints((i + 1) * 3 + 2)
                ThisAng = tempDoc.Utility.AngleFromXAxis(NewPnt, NextPnt)
                'Calculate vertical angle
                ThisAngV = CalcVertAngle(NewPnt, NextPnt)
                ' The sign of the deflection selects the LT. or RT. suffix. A zero deflection gets
                ' no suffix.
                deltaang = TORRAVIO_Cmath.CalcDelta(LastAng, ThisAng, False)
                deltastr = glbU.AngleToString(Math.Abs(deltaang), AcAngleUnits.acDegreeMinuteSeconds, 4)
                If deltaang < 0.0 Then
                    deltastr = deltastr & " LT."
                ElseIf deltaang > 0.0 Then
                    deltastr = deltastr & " RT."
                Else
                    deltastr = deltastr
                End If
                ' Any COMException raised while setting Vdefangle is ignored, so the row is still
                ' saved.
                Try
                    globalRst.Fields("Vdefangle").Value = ThisAngV
                Catch ex As COMException
                End Try
                globalRst.Fields("defangle").Value = TORRAVIO_Cmath.R2D(deltaang)
                ' With "#0+00.00", a value of 1234.5 is formatted as "12+34.50".
                stastr = Format(nsta, "#0+00.00")
                globalRst.Fields("desc").Value = "P.I. < " + deltastr
            Else
                Try
                    globalRst.Fields("Vdefangle").Value = 0.0
                Catch ex As COMException
                End Try
                globalRst.Fields("defangle").Value = 0.0
                stastr = Format(nsta, "#0+00.00")
                globalRst.Fields("desc").Value = "END STA."
                ' The end stations are kept scaled by UnitSF, matching the station values written
                ' to the rows.
                endHorSta = nsta * UnitSF
                endSlopeSta = SlopeDist * UnitSF
            End If
            ' Only the stored values are multiplied by UnitSF. The running totals nsta and
            ' SlopeDist stay in drawing units for the next segment.
            globalRst.Fields("station").Value = nsta * UnitSF
            If useSlope = True Then
                globalRst.Fields("eqstation").Value = SlopeDist * UnitSF
            Else
                globalRst.Fields("eqstation").Value = nsta * UnitSF
            End If
            globalRst.Fields("slopestation").Value = SlopeDist * UnitSF

            globalRst.Update()
            ' Moves the back point to the current vertex so the next pass measures the following
            ' segment.
            LSta = nsta
            BackPnt(0) = NewPnt(0)
            BackPnt(1) = NewPnt(1)
            BackPnt(2) = NewPnt(2)
        Next
        Finally
            ' If an exception interrupted a row after AddNew, that unsaved row is discarded before
            ' the recordset is closed.
            If globalRst.EditMode = ADODB.EditModeEnum.adEditAdd Then globalRst.CancelUpdate()
            globalRst.Close()
        End Try
        ThisObj = Nothing
    End Function


End Class
