Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry

Namespace Tao_Thep
''' <summary>
''' Helper class cho rotated rectangle detection
''' </summary>
Public Module RectangleHelper

    ''' <summary>
    ''' Tính tích chéo của 3 điểm (O, A, B)
    ''' Dùng để xác định chiều quay giữa 3 điểm
    ''' </summary>
    Private Function CrossProduct(O As Point2dSimple, A As Point2dSimple, B As Point2dSimple) As Double
        ' Positive when O, A, B turn counter-clockwise, negative when clockwise, zero when
        ' collinear. For O(0,0), A(1,0), B(0,1) it gives 1*1 - 0*0 = 1.
        Return (A.X - O.X) * (B.Y - O.Y) - (A.Y - O.Y) * (B.X - O.X)
    End Function

    ''' <summary>
    ''' Tìm convex hull sử dụng Monotone Chain algorithm (Andrew's algorithm)
    ''' </summary>
    Private Function FindConvexHull(points As List(Of Point2dSimple)) As List(Of Point2dSimple)
        ' An empty or one-point list comes back as the same instance. Any other list is sorted in
        ' place, so the caller's order changes.
        If points.Count <= 1 Then Return points

        ' Sắp xếp điểm theo X, nếu bằng thì theo Y
        points.Sort(Function(a, b)
                        If a.X = b.X Then Return a.Y.CompareTo(b.Y)
                        Return a.X.CompareTo(b.X)
                    End Function)

        Dim convexHull As New List(Of Point2dSimple)()

        ' Build lower hull
        Dim lowerHullStart As Integer
        For Each point In points
            ' Popping on zero as well as on a right turn drops collinear and duplicate points, so
            ' the hull keeps only corners and runs counter-clockwise.
            While convexHull.Count >= 2 AndAlso CrossProduct(convexHull(convexHull.Count - 2), convexHull(convexHull.Count - 1), point) <= 0
                convexHull.RemoveAt(convexHull.Count - 1)
            End While
            convexHull.Add(point)
        Next

        ' The upper pass never pops below this count, so it cannot remove lower hull points, whose
        ' last one is the rightmost point.
        lowerHullStart = convexHull.Count

        ' Build upper hull
        For i As Integer = points.Count - 2 To 0 Step -1
            ' The walk starts at Count - 2 because the last sorted point already ends the lower
            ' hull.
            Dim point As Point2dSimple = points(i)
            While convexHull.Count > lowerHullStart AndAlso CrossProduct(convexHull(convexHull.Count - 2), convexHull(convexHull.Count - 1), point) <= 0
                convexHull.RemoveAt(convexHull.Count - 1)
            End While
            convexHull.Add(point)
        Next

        ' Xóa điểm cuối cùng (trùng với điểm đầu)
        convexHull.RemoveAt(convexHull.Count - 1)

        ' Two distinct points give just those two. Collinear input such as (0,0), (1,0), (2,0)
        ' gives only its end points (0,0) and (2,0).
        Return convexHull
    End Function

   
    ''' <summary>
    ''' Tìm hình chữ nhật norlazo quanh các điểm - Phiên bản với Polyline
    ''' </summary>
    Public Function FindRotatedRectangle(points As IEnumerable(Of Point3d)) As Polyline
        ' Z is dropped. The result is Nothing when the points do not span an area.
        Dim point2D = points.Select(Function(x) New Point2dSimple(x.X, x.Y)).ToList()
        Dim rectangle = FindRotatedMBR(point2D)
        Return rectangle?.GetPolyline()
    End Function
    ''' <summary>
    ''' Tìm hình chữ nhật norlazo quanh các điểm - Phiên bản với Polyline
    ''' </summary>
    Public Function FindRectangle(points As IEnumerable(Of Point3d)) As Polyline
        ' The sequence is enumerated several times, so it must yield the same points each time.
        If points Is Nothing OrElse points.Count = 0 Then
            Throw New ArgumentException("Danh sách điểm không được rỗng")
        End If

        Dim minX As Double = points.ElementAt(0).X
        Dim maxX As Double = points.ElementAt(0).X
        Dim minY As Double = points.ElementAt(0).Y
        Dim maxY As Double = points.ElementAt(0).Y

        For Each pt In points
            If pt.X < minX Then minX = pt.X
            If pt.X > maxX Then maxX = pt.X
            If pt.Y < minY Then minY = pt.Y
            If pt.Y > maxY Then maxY = pt.Y
        Next
        ' Only the extents are set here. Angle and Area are left as they are.
        Dim rect As New Rectangle() With {
             .MinX = minX, .MinY = minY,
             .MaxX = maxX, .MaxY = maxY
            }
        Return rect.GetPolyline()
    End Function
    ''' <summary>
    ''' Tìm hình chữ nhật xoay có diện tích nhỏ nhất norlazo quanh các điểm
    ''' </summary>
    Public Function FindRotatedMBR(points As IEnumerable(Of Point3d)) As Rectangle
        ' Z is ignored.
        Dim point2D = points.Select(Function(x) New Point2dSimple(x.X, x.Y)).ToList()
        Return FindRotatedMBR(point2D)
    End Function
    Private Function FindRotatedMBR(points As List(Of Point2dSimple)) As Rectangle

        ' Nothing means no area: empty input, or fewer than three hull corners from one point,
        ' duplicates or a straight line.
        If points Is Nothing OrElse points.Count = 0 Then
            Return Nothing
        End If

        ' Bước 1: Tìm Convex Hull
        Dim convexHull As List(Of Point2dSimple) = FindConvexHull(points)

        If convexHull.Count < 3 Then
            Return Nothing
        End If

        ' Bước 2: Rotating Calipers - duyệt qua từng cạnh của convex hull
        Dim minArea As Double = Double.MaxValue
        ' With three or more corners every area is below Double.MaxValue minus the tolerance, so
        ' the first edge always replaces this rectangle.
        Dim minAreaRotatedRect As New Rectangle()

        For i As Integer = 0 To convexHull.Count - 1
            ' Lấy edge giữa điểm i và i+1
            Dim p1 As Point2dSimple = convexHull(i)
            ' The last corner pairs with corner 0 to close the hull.
            Dim p2 As Point2dSimple = convexHull(If(i + 1 = convexHull.Count, 0, i + 1))

            ' Vector của edge
            Dim dx As Double = p2.X - p1.X
            Dim dy As Double = p2.Y - p1.Y

            ' Góc của edge
            Dim angle As Double = Math.Atan2(dy, dx)

            ' Xoay tất cả điểm với góc ngược lại để edge hiện tại thẳng hàng với trục X
            Dim minX As Double = Double.MaxValue
            ' Double.MinValue is the most negative Double, so any rotated coordinate raises it.
            Dim maxX As Double = Double.MinValue
            Dim minY As Double = Double.MaxValue
            Dim maxY As Double = Double.MinValue

            ' Only hull corners are rotated, because every extreme of the rotated set lies on a
            ' corner.
            For Each p In convexHull
                ' This rotates by -angle. For an edge from (0,0) to (1,1), angle is pi/4 and (1,1)
                ' maps to (1.414, 0).
                Dim rotatedX As Double = p.X * Math.Cos(-angle) - p.Y * Math.Sin(-angle)
                Dim rotatedY As Double = p.X * Math.Sin(-angle) + p.Y * Math.Cos(-angle)

                minX = Math.Min(minX, rotatedX)
                maxX = Math.Max(maxX, rotatedX)
                minY = Math.Min(minY, rotatedY)
                maxY = Math.Max(maxY, rotatedY)
            Next

            ' Tính diện tích của bounding rectangle từ các điểm đã xoay
            Dim width As Double = maxX - minX
            Dim height As Double = maxY - minY
            Dim area As Double = width * height

            ' Cập nhật nếu tìm thấy diện tích nhỏ hơn
            If area < minArea - 0.00001 Then
                ' A later edge wins only when its area is smaller by more than 0.00001 square
                ' units, so near ties keep the earlier edge.
                minArea = area
                ' The extents are in the frame rotated by -angle, not drawing coordinates, so
                ' Angle must travel with them.
                minAreaRotatedRect = New Rectangle() With {
                .MinX = minX, .MinY = minY,
                .MaxX = maxX, .MaxY = maxY,
                .Angle = angle, .Area = area
            }
            End If
        Next

        Return minAreaRotatedRect
    End Function

End Module
End Namespace
