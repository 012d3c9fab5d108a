' Builds and adjusts AutoCAD dimension entities. SplitDimension turns a list of points into a
' chain of rotated dimensions and calls PlaceNear for short end segments, which picks the nearer
' end of the dimension line and hands off to Place. DimLinePoint1 and DimLinePoint2 rebuild the
' dimension line as a Line by sliding a segment through DimLinePoint with the Move extension. The
' Place overloads share that construction and then set Dimtmove and TextPosition. Any exception
' inside Place is swallowed, leaving the dimension unchanged.
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Runtime
Imports vallavan.Mat_Bang_Cot
Module AddDims
    Public Enum DimDirectional
        Top
        Bottom
        Left
        Right
    End Enum
    Public Enum DimLocation
        Middle
        Start
        [End]
        Leader
    End Enum
    ''' <summary>
    ''' Returns the dimensions without adding them to a database. pts must hold at least one point,
    ''' since pts(0) is read before anything else. Points are ordered by distance to a point far
    ''' below and to the left of the first one, so the chain runs roughly from lower left to upper
    ''' right. Segments of tol or less are dropped.
    ''' </summary>
    Public Function SplitDimension(ByVal pts As List(Of Point3d), Optional tol As Double = 1) As DBObjectCollection
        Dim cls As DBObjectCollection = New DBObjectCollection()
        pts = pts.OrderBy(Function(x) x.DistanceTo(New Point3d(pts(0).X - 10000000000.0, pts(0).Y - 10000000000.0, 0))).ToList()
        Dim ang As Double = pts(0).GetAngleTo(pts(pts.Count - 1))
        ' If the first and last points share X within 0.1, the run is treated as vertical and the
        ' dimension line is offset 500 at angle 0. Otherwise it is offset 500 at ang plus a right
        ' angle.
        Dim pt As Point3d = If(Maths.Eq(pts(0).X, pts.Last.X, 0.1), Coords.Polar(pts(0), 0, 500), Coords.PolarDown(pts(0), ang + Math.PI / 2, 500))
        Dim ds As ObjectId = Tbls.Search(HostApplicationServices.WorkingDatabase, SYS_DIMSTYLE_SXC & text_hight_luoi_truc_mb(), Tbls.TBType.DimStyle)
        For i As Integer = 0 To pts.Count - 1 - 1
            Dim dm As RotatedDimension = New RotatedDimension(ang, pts(i), pts(i + 1), pt, "", ds)
            If dm.Measurement > tol Then cls.Add(dm)
            ' When the first segment, or the last one with more than three points, is under 300
            ' long, its text is moved toward the outer end of the chain so it does not crowd the
            ' narrow span.
            If i = 0 AndAlso dm.Measurement < 300 Then
                PlaceNear(dm, pts(0))
            End If

            If i = pts.Count - 2 AndAlso pts.Count > 3 AndAlso dm.Measurement < 300 Then
                PlaceNear(dm, pts.Last)
            End If
        Next

        Return cls
    End Function

    ''' <summary>
    ''' Start is chosen when the end of the dimension line nearest pt lies within 0.1 of its first
    ''' end point; otherwise End is chosen.
    ''' </summary>
    Public Sub PlaceNear(ByVal dm As RotatedDimension, ByVal pt As Point3d)
        Dim p1 As Point3d = DimLinePoint1(dm)
        Dim p2 As Point3d = DimLinePoint2(dm)
        Dim near As Point3d = pt.Near(p1, p2)
        Place(dm, If(Maths.Eq(near.DistanceTo(p1), 0, 0.1), DimLocation.Start, DimLocation.End))
    End Sub

    ''' <summary>
    ''' GetClosestPointTo with extend True uses the unbounded curve, so a Line is shifted
    ''' perpendicular to itself until it passes through pt.
    ''' </summary>
    <System.Runtime.CompilerServices.Extension>
    Public Sub Move(ByVal ent As Curve, ByVal pt As Point3d)
        ent.TransformBy(Matrix3d.Displacement(ent.GetClosestPointTo(pt, True).GetVectorTo(pt)))
    End Sub

    ''' <summary>
    ''' The far end is taken from the two points one Measurement from XLine1Point along Rotation in
    ''' either direction, using Near, so the segment follows the dimension angle. Example: rotation
    ''' 0, XLine1 (0,0), XLine2 (1000,200) and DimLinePoint (500,-500) give a line from (0,-500) to
    ''' (1000,-500), and this returns (0,-500).
    ''' </summary>
    Public Function DimLinePoint1(ByVal dm As RotatedDimension) As Point3d
        Dim p1 As Point3d = dm.XLine1Point
        Dim p2 As Point3d = dm.XLine2Point.Near(dm.XLine1Point.Polar(dm.Rotation, dm.Measurement), dm.XLine1Point.Polar(dm.Rotation, -dm.Measurement))
        Dim ln As Line = New Line(p1, p2)
        Move(ln, dm.DimLinePoint)
        Return ln.StartPoint
    End Function

    Public Function DimLinePoint2(ByVal dm As RotatedDimension) As Point3d
        Dim p1 As Point3d = dm.XLine1Point
        Dim p2 As Point3d = dm.XLine2Point.Near(dm.XLine1Point.Polar(dm.Rotation, dm.Measurement), dm.XLine1Point.Polar(dm.Rotation, -dm.Measurement))
        Dim ln As Line = New Line(p1, p2)
        Move(ln, dm.DimLinePoint)
        Return ln.EndPoint
    End Function

    ''' <summary>
    ''' Aligned dimensions run parallel to the segment between their two extension points, so that
    ''' segment is used directly.
    ''' </summary>
    Public Function DimLinePoint1(ByVal dm As AlignedDimension) As Point3d
        Dim p1 As Point3d = dm.XLine1Point
        Dim p2 As Point3d = dm.XLine2Point
        Dim ln As Line = New Line(p1, p2)
        Move(ln, dm.DimLinePoint)
        Return ln.StartPoint
    End Function

    Public Function DimLinePoint2(ByVal dm As AlignedDimension) As Point3d
        Dim p1 As Point3d = dm.XLine1Point
        Dim p2 As Point3d = dm.XLine2Point
        Dim ln As Line = New Line(p1, p2)
        Move(ln, dm.DimLinePoint)
        Return ln.EndPoint
    End Function

    ''' <summary>
    ''' pt is either a Point3d or a number. For Leader, pt is an offset added to the midpoint of the
    ''' dimension line, and with no pt nothing changes.
    ''' </summary>
    Public Sub Place(ByVal dm As RotatedDimension, ByVal loc As DimLocation, Optional ByVal pt As Object = Nothing)
        Try
            Dim p1 As Point3d = dm.XLine1Point
            Dim p2 As Point3d = dm.XLine2Point.Near(dm.XLine1Point.Polar(dm.Rotation, dm.Measurement), dm.XLine1Point.Polar(dm.Rotation, -dm.Measurement))
            Dim ln As Line = New Line(p1, p2)
            Move(ln, dm.DimLinePoint)
            Dim ptfa As Point3d = ln.StartPoint
            If loc = DimLocation.Middle Then
                dm.Dimtmove = 0
                If pt IsNot Nothing Then
                    dm.TextPosition = CType(pt, Point3d)
                Else
                    dm.Dimtmove = 2
                    dm.Dimatfit = 2
                End If
            ElseIf loc = DimLocation.Start OrElse loc = DimLocation.[End] Then
                Dim dist As Double = p1.DistanceTo(p2)
                dm.Dimtmove = 0

                If pt IsNot Nothing AndAlso TypeOf pt Is Point3d Then
                    ptfa = CType(pt, Point3d)
                    ' The text is pushed outward, away from the span, by 2 percent of the span
                    ' capped at 0.5. For example, dist 10 gives 0.2 and dist 1000 gives 0.5.
                    Dim distFromPoint1 = If(dist > 0.001, Math.Min(0.5, 0.02 * dist), 0.5)
                    Dim vec As Vector3d = ptfa.Far(p1, p2).GetVectorTo(ptfa.Near(p1, p2)).GetNormal * distFromPoint1
                    dm.TextPosition = ptfa + vec
                Else
                    ptfa = If(loc = DimLocation.[End], ln.EndPoint, ln.StartPoint)
                    ' A positive numeric pt overrides the default outward offset measured from the
                    ' chosen end of the dimension line.
                    Dim distFromPoint1 = CDouble(pt, 0)
                    Dim dist_ = If(dist > 0.001, Math.Min(0.5, 0.02 * dist), 0.5)
                    Dim vec As Vector3d = If(Not (distFromPoint1 > 0), ptfa.Far(p1, p2).GetVectorTo(ptfa.Near(p1, p2)).GetNormal * dist_, ptfa.Far(p1, p2).GetVectorTo(ptfa.Near(p1, p2)).GetNormal * distFromPoint1)
                    dm.TextPosition = ptfa + vec
                End If
            ElseIf loc = DimLocation.Leader Then
                If pt IsNot Nothing Then
                    dm.Dimtmove = 1
                    dm.TextPosition = MidPointTo(ln.StartPoint, ln.EndPoint, 0.5) + CType(pt, Point3d).GetAsVector
                End If
            End If
        Catch
        End Try
    End Sub

    Public Sub Reset(ByVal dm As RotatedDimension)
        dm.UsingDefaultTextPosition = True
    End Sub

    ''' <summary>
    ''' Only Start and End have any effect. x is the distance beyond the chosen end, and y is the
    ''' sideways offset, whose sign picks the side.
    ''' </summary>
    Public Sub Place(ByVal dm As RotatedDimension, ByVal loc As DimLocation, ByVal x As Double, ByVal y As Double)
        Try
            Dim p1 As Point3d = dm.XLine1Point
            Dim p2 As Point3d = dm.XLine2Point.Near(dm.XLine1Point.Polar(dm.Rotation, dm.Measurement), dm.XLine1Point.Polar(dm.Rotation, -dm.Measurement))
            Dim ln As Line = New Line(p1, p2)
            Move(ln, dm.DimLinePoint)
            p1 = ln.StartPoint
            p2 = ln.EndPoint
            Dim dist As Double = p1.DistanceTo(p2)

            If loc = DimLocation.Start OrElse loc = DimLocation.[End] Then
                dm.Dimtmove = 1
                Dim ptf = If(loc = DimLocation.[End], ln.EndPoint, ln.StartPoint)
                ' vect points outward past the chosen end. Example: line (0,-500) to (1000,-500),
                ' End, x 300, y 200 gives candidates (1300,-300) and (1300,-700). Positive y takes
                ' the candidate nearer the midpoint of the extension points, which here is
                ' (1300,-300).
                Dim vect = If(loc = DimLocation.[End], p1.GetVectorTo(p2), p2.GetVectorTo(p1)).GetNormal
                Dim v1 = vect * x + vect.RotateBy(Math.PI / 2, Vector3d.ZAxis) * Abs(y)
                Dim v2 = vect * x + vect.RotateBy(Math.PI + Math.PI / 2, Vector3d.ZAxis) * Abs(y)
                Dim p11 = ptf + v1
                Dim p22 = ptf + v2
                dm.TextPosition = If(y > 0, dm.XLine1Point.MidPointTo(dm.XLine2Point, 0.5).Near(p11, p22), dm.XLine1Point.MidPointTo(dm.XLine2Point, 0.5).Far(p11, p22))
            End If
        Catch
        End Try
    End Sub
End Module
