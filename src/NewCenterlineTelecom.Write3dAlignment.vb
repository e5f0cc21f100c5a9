' Records a 3D alignment as one point-table row per vertex, with running stations and turn angles.
' Write3dAlignment reads the object's flat x,y,z Coordinates array and opens the shared recordset
' globalRst on SqlPoint. It adds a begin-station row for the first vertex, then one row for each
' later vertex. Each later row gets a horizontal station, an accumulated slope distance and, at
' interior vertices, the deflection between the incoming and outgoing directions. The method
' depends on form-level values (NewAlignID, ssid, lineno, ENTID, UnitSF, useSlope, BegStaHor)
' being set beforehand, and it sets iPntID, endHorSta and endSlopeSta as it runs.
Imports System.Windows.Forms
Imports Autodesk.AutoCAD
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports ADODB
Imports System.Runtime.InteropServices.Marshal
Imports DevExpress.XtraEditors.Controls
Imports DevExpress.XtraEditors
Partial Public Class NewCenterlineTelecom
    Inherits DevExpress.XtraEditors.XtraForm

    ''' <summary>
    ''' Holds the coordinate array of the last alignment written; vertex k occupies indices 3k, 3k+1
    ''' and 3k+2.
    ''' </summary>
    Private ppoints As Object

    Private Function Write3dAlignment(ByVal objalign As Object) As Boolean

        Dim acaddoc As Autodesk.AutoCAD.Interop.AcadDocument = Autodesk.AutoCAD.ApplicationServices.DocumentExtension.GetAcadDocument(Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument)

        Dim LL As New Bsd_Point()

        With objalign

            ' The Coordinates array holds three values per vertex, so the vertex count comes from
            ' the array bounds divided by three.
            Max = UBound(.Coordinates)
            Min = LBound(.Coordinates)
            NoOfIndices = (Max - Min) / 3
            ' A keyset cursor with optimistic locking allows AddNew and Update, and it lets the
            ' new row's pid be read back after the insert.
            globalRst.Open(SqlPoint, Skyline_Globals.globalDbs, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockOptimistic)
            Try
            globalRst.AddNew()
            ppoints = objalign.Coordinates
            globalRst.Fields("x").Value = ppoints(0)
            globalRst.Fields("y").Value = ppoints(1)
            globalRst.Fields("z").Value = ppoints(2)

            ' Latitude and longitude are only filled when a projection is known; otherwise those
            ' fields are left unset.
            If ProjectionParam <> "" And ProjectionParam <> "Unknown" Then

                LL = glbU.calc_LL(ppoints(0), ppoints(1), -1, -1)

                globalRst.Fields("lat").Value = LL.latitude
                globalRst.Fields("long").Value = LL.Longitude
            End If

            globalRst.Fields("aid").Value = NewAlignID
            ' CDbl throws if the station text box is not numeric, and the Finally block then
            ' closes the recordset without adding a row.
            globalRst.Fields("station").Value = CDbl(Tbbstation1.Text)
            globalRst.Fields("eqstation").Value = CDbl(Tbbstation1.Text)
            globalRst.Fields("slopestation").Value = CDbl(Tbbstation1.Text)
            globalRst.Fields("offset").Value = 0.0
            globalRst.Fields("type").Value = 0
            globalRst.Fields("ssid").Value = ssid
            globalRst.Fields("line_no").Value = lineno
            globalRst.Fields("event_id").Value = ENTID 'global entid from insert
            globalRst.Fields("stadisplay").Value = 1

            globalRst.Fields("defangle").Value = 0.0
            globalRst.Fields("desc").Value = "BEGIN STA."
            globalRst.Fields("code").Value = "CLDEF"
            globalRst.Update()
            ' The generated pid is read after moving to the last record, so this assumes the row
            ' just inserted is last in the keyset.
            globalRst.MoveLast()
            iPntID = globalRst.Fields("pid").Value

            ' BackPnt is the previous vertex that each segment is measured from, so it starts at
            ' the first vertex.
            BackPnt(0) = ppoints(0)
            BackPnt(1) = ppoints(1)
            BackPnt(2) = ppoints(2)
            insPnt(0) = ppoints(0)
            insPnt(1) = ppoints(1)
            insPnt(2) = ppoints(2)
            ' Stations restart from BegStaHor, and the slope total starts at the same value, so
            ' both distances are measured from the beginning station.
            LSta = BegStaHor
            SlopeDist = LSta
            TSlopeDist = SlopeDist
            LastAng = ThisAng

            For i As Long = 1 To NoOfIndices - 1

                globalRst.AddNew()
                globalRst.Fields("x").Value = ppoints(i * 3)
                globalRst.Fields("y").Value = ppoints(i * 3 + 1)
                globalRst.Fields("z").Value = ppoints(i * 3 + 2)

                If ProjectionParam <> "" And ProjectionParam <> "Unknown" Then

                    LL = glbU.calc_LL(ppoints(i * 3), ppoints(i * 3 + 1), -1, -1)

                    globalRst.Fields("lat").Value = LL.latitude
                    globalRst.Fields("long").Value = LL.Longitude
                End If

                globalRst.Fields("offset").Value = 0.0
                globalRst.Fields("type").Value = 0
                globalRst.Fields("code").Value = "CLDEF"
                globalRst.Fields("ssid").Value = ssid
                globalRst.Fields("line_no").Value = lineno
                globalRst.Fields("event_id").Value = ENTID 'global entid from insert
                globalRst.Fields("stadisplay").Value = 1

                NewPnt(0) = ppoints(i * 3)
                NewPnt(1) = ppoints(i * 3 + 1)
                NewPnt(2) = ppoints(i * 3 + 2)
                globalRst.Fields("aid").Value = NewAlignID

                ' For example, BackPnt (0,0,0) and NewPnt (3,4,12) give a horizontal length tmp1
                ' of 5 and a slope length TSlopeDist of 13.
                tmpx = Math.Abs(NewPnt(0) - BackPnt(0))
                tmpy = Math.Abs(NewPnt(1) - BackPnt(1))
                dx = NewPnt(0) - BackPnt(0)
                dy = NewPnt(1) - BackPnt(1)
                dz = NewPnt(2) - BackPnt(2)
                TSlopeDist = Math.Sqrt(Math.Sqrt(dx ^ 2 + dy ^ 2) ^ 2 + dz ^ 2)

                tmpx *= tmpx
                tmpy *= tmpy
                tmp1 = Math.Sqrt(tmpx + tmpy)
                ' The horizontal station grows by the plan length only, so in the example above a
                ' previous station of 100 becomes 105.
                nsta = tmp1 + LSta

                SlopeDist = SlopeDist + TSlopeDist
                ' Interior vertices need the following vertex to find the outgoing direction, but
                ' the last vertex has none.
                If i <> NoOfIndices - 1 Then
                    'this is not last point
                    LastAng = acaddoc.Utility.AngleFromXAxis(BackPnt, NewPnt)
                    NextPnt(0) = ppoints((i + 1) * 3)
                    NextPnt(1) = ppoints((i + 1) * 3 + 1)
                    NextPnt(2) = ppoints((i + 1) * 3 + 2)
                    ThisAng = acaddoc.Utility.AngleFromXAxis(NewPnt, NextPnt)
                    ThisAngV = CalcVertAngle(NewPnt, NextPnt)
                    ' The deflection is the change from the incoming bearing to the outgoing
                    ' bearing; its sign picks the LT. or RT. suffix, and zero gets no suffix.
                    deltaang = BSD_Cmath.CalcDelta(LastAng, ThisAng, False)
                    deltastr = glbU.AngleToString(Math.Abs(deltaang), Autodesk.AutoCAD.Interop.Common.AcAngleUnits.acDegreeMinuteSeconds, 4)
                    If deltaang < 0 Then
                        deltastr &= " LT."
                    ElseIf deltaang > 0 Then
                        deltastr &= " RT."
                    Else
                        deltastr = deltastr
                    End If
                    ' A COMException is swallowed here, so a recordset without a Vdefangle field
                    ' still accepts the row.
                    Try
                        globalRst.Fields("Vdefangle").Value = ThisAngV
                    Catch ex As System.Runtime.InteropServices.COMException

                    End Try

                    ' The deflection is stored in degrees, while the text description uses
                    ' degrees, minutes and seconds.
                    globalRst.Fields("defangle").Value = BSD_Cmath.R2D(deltaang)
                    stastr = Format(nsta, "#0+00.00")
                    globalRst.Fields("desc").Value = "P.I. < " & deltastr
                Else
                    ' At the final vertex, the vertical angle comes from the last segment because
                    ' there is no outgoing segment.
                    Try
                        globalRst.Fields("Vdefangle").Value = CalcVertAngle(BackPnt, NewPnt)
                    Catch ex As System.Runtime.InteropServices.COMException

                    End Try

                    globalRst.Fields("defangle").Value = 0.0
                    stastr = Format(nsta, "#0+00.00")
                    globalRst.Fields("desc").Value = "END STA."
                    ' The end stations are kept in scaled units, matching what the station fields
                    ' store.
                    endHorSta = nsta * UnitSF
                    endSlopeSta = SlopeDist * UnitSF
                End If
                globalRst.Fields("station").Value = nsta * UnitSF

                'end slope station gets overwritten based on the useSlope setting,  not if it is single point 3d insert
                If useSlope Then
                    globalRst.Fields("eqstation").Value = SlopeDist * UnitSF
                Else
                    globalRst.Fields("eqstation").Value = nsta * UnitSF
                End If

                ' The slope station always stores the slope total, whatever useSlope says.
                globalRst.Fields("slopestation").Value = SlopeDist * UnitSF
                globalRst.Update()
                ' The current vertex becomes the start of the next segment, and its station
                ' becomes the base for the next one.
                LSta = nsta
                BackPnt(0) = NewPnt(0)
                BackPnt(1) = NewPnt(1)
                BackPnt(2) = NewPnt(2)

            Next

            Finally
                ' If an error leaves an AddNew row partly filled, CancelUpdate discards it before
                ' closing, while rows already updated stay saved.
                If globalRst.State = ObjectStateEnum.adStateOpen Then
                    If globalRst.EditMode <> EditModeEnum.adEditNone Then globalRst.CancelUpdate()
                    globalRst.Close()
                End If
            End Try

        End With
    End Function


End Class   'form
