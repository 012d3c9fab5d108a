' Helpers for wall section work. EditByNearWalls trims a pair of limit points against the faces of
' nearby walls. CreateLineMC draws the section-cut symbol along a line. NearCurve picks the face
' of a wall segment closest to a point, and EditByNearWalls calls it for each neighbouring wall.
' GetAsVector gives the unit direction used to place the section marks, and AddDoor turns a door
' edge into a door item.
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports vallavan.Mat_Bang_Dam
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.EditorInput

Namespace Mat_Bang_Tuong
Public Module cmdWSections

    ''' <summary>
    ''' Chỉnh lại đoạn giới hạn
    ''' </summary>
    Public Sub EditByNearWalls(ln As Line, nearwalls As List(Of ItemSegment), ByRef p1 As Point3d, ByRef p2 As Point3d)
        ' The inner Exit For only leaves the wall-item loop. After a collapse, the distance check
        ' below ends the outer loop, because p1 and p2 then coincide.
        For Each w As ItemSegment In nearwalls
            For Each thatw As ItemSegment In w.Items.Where(Function(x) x.ItemSegmentType = ItemSegmentType.Wall)
                ' Takes the RCRight or RCLeft face of the child wall that lies closest to the
                ' line's midpoint.
                Dim cv As Curve = NearCurve(Curves.MidPoint(ln), thatw)
                Dim p01 As Point3d = p1.Project(cv.StartPoint, cv.EndPoint, True)
                Dim p02 As Point3d = p2.Project(cv.StartPoint, cv.EndPoint, True)
                ' If both projections fall within the face, the whole limit is covered by that
                ' wall, so the pair collapses to one point.
                If p01.Inside(cv.StartPoint, cv.EndPoint) AndAlso p02.Inside(cv.StartPoint, cv.EndPoint) Then
                    p2 = p1
                    Exit For
                ElseIf p01.Inside(cv.StartPoint, cv.EndPoint) Then
                    ' Only p1 is covered, so p1 moves to the point Coords.Near gives from p02 and
                    ' the face ends, projected back onto the p1–p2 line.
                    p1 = Coords.Near(p02, cv.StartPoint, cv.EndPoint).Project(p1, p2, True)
                ElseIf p02.Inside(cv.StartPoint, cv.EndPoint) Then
                    p2 = Coords.Near(p01, cv.StartPoint, cv.EndPoint).Project(p1, p2, True)
                End If
            Next
            ' Once the limit is shorter than 10 drawing units, no further walls are checked.
            If p1.Dist2d(p2) < 10 Then Exit For
        Next
    End Sub
    Public Function CreateLineMC(acDoc As Document, ln As Line, sectionName As String, v90 As Vector3d) As List(Of Entity)
        Dim ed As Editor = acDoc.Editor
        Dim db As Database = acDoc.Database

        Dim entities As New List(Of Entity)
        Try
            ' z is the unit direction of ln. For a line from (0,0) to (5000,0), the hidden centre
            ' line runs from x=600 to x=4400, and each end gets a 600-long mark.
            Dim z As Vector3d = GetAsVector(ln).GetNormal
            Using tr As Transaction = db.TransactionManager.StartTransaction
                'Vẽ tim 2 đầu MC
                entities.Add(MatCatDam.DrawLine(acDoc, ln.StartPoint + 600 * z, ln.EndPoint - 600 * z, 8, "LA.KHAC", 10, MatCatDam.eLineType.HIDDEN).ConverToEntity)
                entities.Add(MatCatDam.DrawPolyline(acDoc, ln.StartPoint, ln.StartPoint + 600 * z, 256, "LA.MC", 20))
                entities.Add(MatCatDam.DrawPolyline(acDoc, ln.EndPoint, ln.EndPoint - 600 * z, 256, "LA.MC", 20))

                'Ghi ten mat cat
                entities.Add(MatCatDam.CreatText(acDoc, sectionName, 300, ln.StartPoint + 300 * z + 300 * v90, 0.7, 256, "LA.TEXT", AttachmentPoint.MiddleCenter))
                entities.Add(MatCatDam.CreatText(acDoc, sectionName, 300, ln.EndPoint - 300 * z + 300 * v90, 0.7, 256, "LA.TEXT", AttachmentPoint.MiddleCenter))

                tr.Commit()
            End Using
        Catch ex As Autodesk.AutoCAD.Runtime.Exception
            ed.WriteMessage(ex.ToString)
        End Try
        Return entities
    End Function
    Public Function NearCurve(StartPoint As Point3d, ParamArray RCLeft() As Curve) As Curve
        ' Null curves are skipped. The result is Nothing when no curve is left.
        Return RCLeft.Where(Function(x) x IsNot Nothing).OrderBy(Function(x) x.MinDist(StartPoint)).FirstOrDefault
    End Function
    Public Function NearCurve(StartPoint As Point3d, w As ItemSegment) As Curve
        ' OrderBy keeps input order on ties, so RCRight wins when both faces are equally close.
        Return NearCurve(StartPoint, w.RCRight, w.RCLeft)
    End Function
    Public Function IsOverrideBoth(cv As Curve, thatcv As Curve, Optional tol As Double = 0.001, Optional delta As Double = 0.01) As Boolean
        Return CheckOverrides.IsOverrideTo(cv, thatcv, tol, delta) OrElse CheckOverrides.IsOverrideTo(thatcv, cv, tol, delta)
    End Function
    <System.Runtime.CompilerServices.Extension()>
    Public Function GetAsVector(cv As Curve) As Vector3d
        If cv IsNot Nothing AndAlso cv.Length > 0 Then
            Return cv.StartPoint.GetVectorTo(cv.EndPoint).GetNormal
        End If
        ' A null or zero-length curve yields the zero vector.
        Return New Vector3d
    End Function
    ''' <summary>
    ''' Từ cạnh cửa trên tường thêm vào đối tượng cửa
    ''' </summary>
    Private Function AddDoor(ByRef ln As Line, FLSLine As Curve, d As ItemSegment) As ItemSegment

        ' Snaps both ends of ln onto FLSLine, treated as extended, and the caller's line is
        ' changed through ByRef.
        ln.StartPoint = ln.StartPoint.GetClosestPointTo(FLSLine, True)
        ln.EndPoint = ln.EndPoint.GetClosestPointTo(FLSLine, True)

        Dim ItemD As New ItemSegment With {.P01 = ln.StartPoint, .P02 = ln.EndPoint, .Line = ln, .T = 0.001 * d.T, .H = 0.001 * d.H, .E = 0.001 * d.E,
                            .ItemSegmentType = ItemSegmentType.Door}
        With ItemD
            ' H was scaled by 0.001, so the factor 1000 restores the rectangle height in drawing
            ' units.
            .Rectangle = New Rectangle With {.Curve = Curves.FromExtents(ln.StartPoint, ln.StartPoint.Move(ln.Length, 1000 * ItemD.H, 0)),
                            .Dai = ln.Length * 0.001, .Rong = ItemD.H, .HasValue = True}
        End With
        Return ItemD
    End Function

End Module
End Namespace
