' Extension methods that edit AutoCAD RotatedDimension and AlignedDimension objects: they
' transform and stretch extension-line points, set arrow blocks and text colour, work out the ends
' of the dimension line, resize a dimension toward one side and place its text. The ends come from
' a temporary Line. It runs from XLine1Point to a second point that Coords.Near picks, and is then
' moved by DimLinePoint. DimLine, DimLinePoint1/2 and both Place overloads each repeat this
' construction, so a change to it must be made in every one of them. PlaceNear and PlaceFar choose
' an end and pass it on to Place.
Imports System.Runtime.CompilerServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Colors
Imports Autodesk.AutoCAD.DatabaseServices
Imports vallavan.lorlaVik.lorlaVik
Imports vallavan.Mat_Bang_Dam
Imports vallavan.lorlaVik

Namespace lorlaVik.AutoCad
Public Module DimExtentions

    ''' <summary>
    ''' Selects where Place puts the text: Middle, at the Start or End of the dimension line, or
    ''' Leader, which is offset from the line's midpoint.
    ''' </summary>
    Public Enum DimLocation
        Middle
        Start
        [End]
        Leader
    End Enum
    ''' <summary>
    ''' Selects the side that SetMeasurement extends toward: Top and Bottom move a point in Y, and
    ''' Left and Right move one in X.
    ''' </summary>
    Public Enum DimDirectional
        Top
        Bottom
        Left
        Right
    End Enum

    <Extension>
    Public Sub Mirror(ByVal ald As RotatedDimension, m3d As Matrix3d)
        ald.XLine1Point = ald.XLine1Point.TransformBy(m3d)
        ald.XLine2Point = ald.XLine2Point.TransformBy(m3d)
        ald.DimLinePoint = ald.DimLinePoint.TransformBy(m3d)
    End Sub

    <Extension>
    Public Sub SetDimblock(ByVal ald As Dimension, _ClosedBlank1 As ObjectId, _ClosedBlank2 As ObjectId)
        ' With Dimsah on, the two ends can use different arrow blocks; without it, Dimblk1 and
        ' Dimblk2 would not be used separately.
        ald.Dimsah = True
        ald.Dimblk1 = _ClosedBlank1
        ald.Dimblk2 = _ClosedBlank2
    End Sub

    <Extension>
    Public Sub ConnectedStretch(ByVal dms As List(Of RotatedDimension), ByVal ptold As Point3d, ByVal ptnew As Point3d)
        ' Matches a dimension when either extension point lies within the 0.1 tolerance of ptold
        ' in 2D. If both points match, only XLine1Point moves, because the If below checks
        ' XLine1Point first.
        For Each ald As RotatedDimension In (From x In dms Where Eq(x.XLine1Point.Dist2d(ptold), 0, 0.1) OrElse Eq(x.XLine2Point.Dist2d(ptold), 0, 0.1))
            If Eq(ald.XLine1Point.Dist2d(ptold), 0, 0.1) Then
                ald.XLine1Point = ptnew
            Else
                ald.XLine2Point = ptnew
            End If
        Next
    End Sub

    <Extension>
    Public Sub SetDimColorIndex(ByVal rd As Dimension, Optional clindex As Short = 1)
        ' Dimclrt is the colour of the dimension text only; the default index 1 is ACI red.
        rd.Dimclrt = Color.FromColorIndex(ColorMethod.ByAci, clindex)
    End Sub
    ''' <summary>
    ''' Get dimension line of Rotator
    ''' </summary>
    <Extension>
    Public Function DimLine(ByVal dm As RotatedDimension) As Line
        ' Returns a new Line that is not in any database, so the caller owns it.
        Dim x1 As Point3d = dm.XLine1Point
        ' The candidates are the points one Measurement away from XLine1Point, on either side
        ' along Rotation; Coords.Near picks between them using XLine2Point.
        Dim x2 As Point3d = Coords.Near(dm.XLine2Point, dm.XLine1Point.Polar(dm.Rotation, dm.Measurement), dm.XLine1Point.Polar(dm.Rotation, -dm.Measurement))
        Dim ld As Line = New Line(x1, x2)
        ld.Move(dm.DimLinePoint)
        Return ld
    End Function

    ''' <summary>
    ''' Get dimension Line points List of Rotator
    ''' </summary>
    <Extension>
    Public Function DimLinePointList(ByVal dm As RotatedDimension) As List(Of Point3d)
        ' Builds a fresh Line on each call; only its two end points are kept.
        Dim ld As Line = dm.DimLine
        Return New List(Of Point3d) From {ld.StartPoint, ld.EndPoint}
    End Function

    ''' <summary>
    ''' Get first point of dimension line
    ''' </summary>
    <Extension()>
    Public Function DimLinePoint1(ByVal dm As RotatedDimension) As Point3d
        Dim x1 As Point3d = dm.XLine1Point
        Dim x2 As Point3d = Coords.Near(dm.XLine2Point, dm.XLine1Point.Polar(dm.Rotation, dm.Measurement), dm.XLine1Point.Polar(dm.Rotation, -dm.Measurement))
        Dim ld As Line = New Line(x1, x2)
        ld.Move(dm.DimLinePoint)
        Return ld.StartPoint
    End Function
    ''' <summary>
    ''' Get second point of dimension line
    ''' </summary>
    <Extension()>
    Public Function DimLinePoint2(ByVal dm As RotatedDimension) As Point3d
        Dim x1 As Point3d = dm.XLine1Point
        Dim x2 As Point3d = Coords.Near(dm.XLine2Point, dm.XLine1Point.Polar(dm.Rotation, dm.Measurement), dm.XLine1Point.Polar(dm.Rotation, -dm.Measurement))
        Dim ld As Line = New Line(x1, x2)
        ld.Move(dm.DimLinePoint)
        Return ld.EndPoint
    End Function

    <Extension()>
    Public Function DimLinePoint1(ByVal dm As AlignedDimension) As Point3d
        ' Unlike the RotatedDimension version, this uses XLine2Point directly, because an aligned
        ' dimension runs along its extension points.
        Dim x1 As Point3d = dm.XLine1Point
        Dim x2 As Point3d = dm.XLine2Point
        Dim ld As Line = New Line(x1, x2)
        ld.Move(dm.DimLinePoint)
        Return ld.StartPoint
    End Function
    <Extension()>
    Public Function DimLinePoint2(ByVal dm As AlignedDimension) As Point3d
        Dim x1 As Point3d = dm.XLine1Point
        Dim x2 As Point3d = dm.XLine2Point
        Dim ld As Line = New Line(x1, x2)
        ld.Move(dm.DimLinePoint)
        Return ld.EndPoint
    End Function


    <Extension>
    Public Sub SetMeasurement(ByVal dm As RotatedDimension, ByVal measure As Double, dd As DimDirectional)
        Dim x1 As Point3d = dm.XLine1Point
        Dim x2 As Point3d = dm.XLine2Point
        If dd = DimDirectional.Top Then
            If x1.Y > x2.Y Then
                dm.XLine1Point = dm.XLine1Point.Move(0, measure - dm.Measurement, 0)
            Else
                dm.XLine2Point = dm.XLine2Point.Move(0, measure - dm.Measurement, 0)
            End If
        ElseIf dd = DimDirectional.Bottom Then
            ' For Bottom and Left the shift is negated, so a larger measure moves the point down
            ' or left.
            If x1.Y < x2.Y Then
                dm.XLine1Point = dm.XLine1Point.Move(0, -(measure - dm.Measurement), 0)
            Else
                dm.XLine2Point = dm.XLine2Point.Move(0, -(measure - dm.Measurement), 0)
            End If
        ElseIf dd = DimDirectional.Left Then
            If x1.X < x2.X Then
                dm.XLine1Point = dm.XLine1Point.Move(-(measure - dm.Measurement), 0, 0)
            Else
                dm.XLine2Point = dm.XLine2Point.Move(-(measure - dm.Measurement), 0, 0)
            End If
        ElseIf dd = DimDirectional.Right Then
            If x1.X > x2.X Then
                dm.XLine1Point = dm.XLine1Point.Move(measure - dm.Measurement, 0, 0)
            Else
                dm.XLine2Point = dm.XLine2Point.Move(measure - dm.Measurement, 0, 0)
            End If
        End If
    End Sub

    <Extension>
    Public Sub PlaceNear(ByVal dm As RotatedDimension, ByVal pt As Point3d)
        ' Each call rebuilds the dimension line, so p1 and p2 are its start and end.
        Dim p1 As Point3d = dm.DimLinePoint1
        Dim p2 As Point3d = dm.DimLinePoint2
        Dim t As Point3d = Coords.Near(pt, p1, p2)
        ' Start is chosen when the point Coords.Near returns equals p1 within Eq's default
        ' tolerance; otherwise End is chosen.
        dm.Place(If(Eq(Point3dExtensions.Dist2d(p1, t), 0.00), DimLocation.Start, DimLocation.End))
    End Sub

    <Extension>
    Public Sub PlaceFar(ByVal dm As RotatedDimension, ByVal pt As Point3d)
        Dim p1 As Point3d = dm.DimLinePoint1
        Dim p2 As Point3d = dm.DimLinePoint2
        ' Same as PlaceNear, except that the end is chosen with Coords.Far.
        Dim t As Point3d = Coords.Far(pt, p1, p2)
        dm.Place(If(Eq(Point3dExtensions.Dist2d(p1, t), 0.00), DimLocation.Start, DimLocation.End))
    End Sub

    <Extension>
    Public Sub Place(ByVal dm As RotatedDimension, ByVal loc As DimLocation, Optional ByVal pt As Object = Nothing)
        ' Any exception is swallowed, so properties set before a failure stay set.
        Try
            Dim x1 As Point3d = dm.XLine1Point
            Dim x2 As Point3d = Coords.Near(dm.XLine2Point, dm.XLine1Point.Polar(dm.Rotation, dm.Measurement), dm.XLine1Point.Polar(dm.Rotation, -dm.Measurement))
            Dim ld As Line = New Line(x1, x2)
            ld.Move(dm.DimLinePoint)
            Dim p1 As Point3d = ld.StartPoint
            Dim p2 As Point3d
            If loc = DimLocation.Middle Then
                ' Without pt, Dimtmove 2 lets the text move freely without a leader, and Dimatfit
                ' 2 moves text out first when space is short.
                dm.Dimtmove = 0
                If pt IsNot Nothing Then
                    ' pt is an Object here and is converted implicitly to Point3d.
                    dm.TextPosition = pt
                Else
                    dm.Dimtmove = 2
                    dm.Dimatfit = 2
                End If
            ElseIf loc = DimLocation.Start OrElse loc = DimLocation.End Then
                Dim d As Double = x1.DistanceTo(x2)
                dm.Dimtmove = 0
                If (pt IsNot Nothing) AndAlso TypeOf pt Is Point3d Then
                    p1 = CType(pt, Point3d)
                    p2 = Coords.Near(p1, x1, x2)
                    ' The offset length is min(1, 0.1·d) when d > 0.001, otherwise 1. For example,
                    ' d = 4 gives 0.4 and d = 50 gives 1.
                    Dim n As Vector3d = p2.GetVectorTo(p1.Far(p1, x1, x2)).GetNormal * If(d > 0.001, Math.Min(1, 0.1 * d), 1)
                    dm.TextPosition = p1 + n
                Else
                    p1 = If(loc = DimLocation.End, ld.EndPoint, ld.StartPoint)
                    ' In this branch pt is Nothing or a number; a number is used as the offset
                    ' length, and 0 or Nothing falls back to the size-based length.
                    Dim l As Double = Mat_Bang_Dam.Maths.CDouble(pt, 0)
                    Dim as1 As Vector3d
                    If Maths.Eq(l, 0, 0.000001) Then
                        p2 = Coords.Far(p1, x1, x2)
                        ' The direction runs from the farther extension point toward the nearer
                        ' one, relative to the chosen end.
                        as1 = p2.GetVectorTo(Coords.Near(p1, x1, x2)).GetNormal * If(d > 0.001, Math.Min(1, 0.1 * d), 1)
                    Else
                        p2 = Coords.Far(p1, x1, x2)
                        as1 = p2.GetVectorTo(Coords.Near(p1, x1, x2)).GetNormal * l
                    End If
                    Dim n As Vector3d = as1
                    dm.TextPosition = p1 + n
                End If
            ElseIf loc = DimLocation.Leader AndAlso pt IsNot Nothing Then
                dm.Dimtmove = 1
                ' In Leader mode pt is read as an offset vector from the midpoint of the dimension
                ' line.
                dm.TextPosition = Curves.MidPoint(ld) + CType(pt, Point3d).GetAsVector
            End If
        Catch
        End Try
    End Sub

    <Extension>
    Public Sub Place(ByVal dm As RotatedDimension, ByVal loc As DimLocation, ByVal x As Double, ByVal y As Double)
        Try
            Dim x1 As Point3d = dm.XLine1Point
            Dim x2 As Point3d = Coords.Near(dm.XLine2Point, dm.XLine1Point.Polar(dm.Rotation, dm.Measurement), dm.XLine1Point.Polar(dm.Rotation, -dm.Measurement))
            Dim ld As Line = New Line(x1, x2)
            ld.Move(dm.DimLinePoint)
            x1 = ld.StartPoint
            x2 = ld.EndPoint
            Dim d As Double = x1.DistanceTo(x2)
            If loc = DimLocation.Start OrElse loc = DimLocation.End Then
                dm.Dimtmove = 1
                Dim p1 As Point3d = If(loc = DimLocation.End, ld.EndPoint, ld.StartPoint)
                ' n is a unit vector pointing outward past the chosen end. For End it follows x1
                ' to x2.
                Dim n As Vector3d = (If(loc = DimLocation.End, x1.GetVectorTo(x2), x2.GetVectorTo(x1))).GetNormal

                ' p2 and p3 lie x along n, then |y| to either side of it. Example: End on a line
                ' from (0,5) to (10,5) with x = 2 and y = 1 gives p2 = (12,6) and p3 = (12,4).
                Dim p2 As Point3d = p1 + n * x + n.RotateBy(PI / 2, Vector3d.ZAxis) * Maths.Abs(y)
                Dim p3 As Point3d = p1 + n * x + n.RotateBy(PI * 3 / 2, Vector3d.ZAxis) * Maths.Abs(y)
                ' The sign of y selects between p2 and p3: Coords.Near against the midpoint of the
                ' extension points when y > 0, otherwise Coords.Far.
                dm.TextPosition = If(y > 0, Coords.Near(mdl_ve.MidPointTo(dm.XLine1Point, dm.XLine2Point, 0.5), p2, p3), Coords.Far(mdl_ve.MidPointTo(dm.XLine1Point, dm.XLine2Point, 0.5), p2, p3))
            End If
        Catch
        End Try
    End Sub
End Module
End Namespace
