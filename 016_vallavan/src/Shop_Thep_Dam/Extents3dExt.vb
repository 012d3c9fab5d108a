Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry

Namespace Shop_Thep_Dam
Public Module Extents3dExt
    ''' <summary>
    '''     Check neu 2 extents gan nhau
    ''' </summary>
    ''' <param name="nay"></param>
    ''' <param name="kia"></param>
    ''' <returns></returns>
    <System.Runtime.CompilerServices.Extension>
    Public Function IsNear(ByVal nay As Extents3d, ByVal kia As Extents3d) As Boolean
        ' Boxes count as near only when they overlap or touch. Any distance tolerance must come
        ' from the caller, as GroupByDist does by offsetting both boxes first.
        Dim thisminx = nay.MinPoint.X
        Dim thismaxx = nay.MaxPoint.X
        Dim thisminy = nay.MinPoint.Y
        Dim thismaxy = nay.MaxPoint.Y
        Dim thatminx = kia.MinPoint.X
        Dim thatmaxx = kia.MaxPoint.X
        Dim thatminy = kia.MinPoint.Y
        Dim thatmaxy = kia.MaxPoint.Y

        ' Corner checks catch one box holding a corner of the other. Z is ignored, so the 0 given
        ' here has no effect.
        Dim isThisPointInThatExtents = IsPointInsideExtents(nay, New Point3d(thatminx, thatminy, 0)) OrElse
                                       IsPointInsideExtents(nay, New Point3d(thatmaxx, thatminy, 0)) OrElse
                                       IsPointInsideExtents(nay, New Point3d(thatminx, thatmaxy, 0)) OrElse
                                       IsPointInsideExtents(nay, New Point3d(thatmaxx, thatmaxy, 0))

        Dim isThatPointInThisExtents = IsPointInsideExtents(kia, New Point3d(thisminx, thisminy, 0)) OrElse
                                       IsPointInsideExtents(kia, New Point3d(thismaxx, thisminy, 0)) OrElse
                                       IsPointInsideExtents(kia, New Point3d(thisminx, thismaxy, 0)) OrElse
                                       IsPointInsideExtents(kia, New Point3d(thismaxx, thismaxy, 0))

        ' Crossings with no corner inside the other box, such as a tall thin box over a wide flat
        ' one, fall through to the axis test below.
        If isThisPointInThatExtents OrElse isThatPointInThisExtents Then
            Return True
        End If

        ' Kiểm tra xem 2 cái extents có cắt nhau không. Chỉ cần trục x và y cắt nhau là 2 hình có cắt nhau
        Dim isXIntersect = thismaxx >= thatminx AndAlso thisminx <= thatmaxx
        Dim isYIntersect = thismaxy >= thatminy AndAlso thisminy <= thatmaxy

        ' Both axis ranges must overlap, edges included. Overlap on X alone is not enough.
        If isXIntersect = False Then Return False
        If isYIntersect = False Then Return False
        Return True
    End Function
    ''' <summary>
    ''' Kiểm tra điểm point có nằm trong đoạn extents không
    ''' </summary>
    ''' <param name="extents"></param>
    ''' <param name="point"></param>
    ''' <returns></returns>
    <System.Runtime.CompilerServices.Extension>
    Public Function IsPointInsideExtents(ByVal extents As Extents3d, ByVal point As Point3d) As Boolean
        ' Bounds are inclusive and Z is never checked, so a point on an edge counts as inside.
        Return point.X >= extents.MinPoint.X AndAlso point.X <= extents.MaxPoint.X AndAlso
               point.Y >= extents.MinPoint.Y AndAlso point.Y <= extents.MaxPoint.Y
    End Function

    ''' <summary>
    ''' Kiểm tra điểm point có nằm trong đoạn extents không
    ''' </summary>
    ''' <param name="extents"></param>
    ''' <param name="point"></param>
    ''' <returns></returns>
    <System.Runtime.CompilerServices.Extension>
    Public Function IsPointInsideExtentsX(ByVal extents As Extents3d, ByVal point As Point3d) As Boolean
        ' Only the X range is tested, so any Y passes.
        Return point.X >= extents.MinPoint.X AndAlso point.X <= extents.MaxPoint.X
    End Function

    ''' <summary>
    ''' Kiểm tra điểm point có nằm trong đoạn extents không
    ''' </summary>
    ''' <param name="extents"></param>
    ''' <param name="point"></param>
    ''' <returns></returns>
    <System.Runtime.CompilerServices.Extension>
    Public Function IsPointInsideExtentsXWithTol(ByVal extents As Extents3d, ByVal point As Point3d, ByVal d As Double) As Boolean
        ' d widens both X sides. For X 0..100 with d = 5, any X from -5 to 105 passes.
        Return point.X >= extents.MinPoint.X - d AndAlso point.X <= extents.MaxPoint.X + d
    End Function

    ''' <summary>
    ''' Convert Extents3d to a rectangle Polyline
    ''' </summary>
    ''' <param name="extents">Extents3d to convert</param>
    ''' <param name="closed">Closed polyline</param>
    ''' <returns></returns>
    <System.Runtime.CompilerServices.Extension>
    Public Function ToPolyline(ByVal extents As Extents3d, Optional ByVal closed As Boolean = True) As Polyline
        Dim min = extents.MinPoint
        Dim max = extents.MaxPoint

        ' The closed form repeats min as a fifth vertex, so FromVertices sees first = last and
        ' sets Closed.
        If closed Then
            Return FromVertices(min,
                                New Point3d(min.X, max.Y, 0),
                                max,
                                New Point3d(max.X, min.Y, 0),
                                min)
        End If

        ' The open form has four distinct corners, so Closed stays false unless min equals max. Z
        ' of the corners is dropped either way.
        Return FromVertices(min,
                            New Point3d(min.X, max.Y, 0),
                            max,
                            New Point3d(max.X, min.Y, 0))
    End Function

    Private Function FromVertices(ParamArray points() As Point3d) As Polyline
        ' Fewer than two points gives Nothing, so callers must handle a missing polyline.
        If (points.Length < 2) Then Return Nothing
        Dim newPolyline As New Polyline()
        For i As Integer = 0 To points.Length - 1
            newPolyline.AddVertexAt(i, New Point2d(points(i).X, points(i).Y), 0, 0, 0)
        Next

        ' Closed depends only on whether the first and last given points are equal.
        newPolyline.Closed = points.First() = points.Last()

        Return newPolyline
    End Function

    <System.Runtime.CompilerServices.Extension>
    Public Function GetCenter(ByVal extents As Extents3d) As Point3d
        Dim point1 = extents.MinPoint
        Dim point2 = extents.MaxPoint
        ' Half the min-to-max vector from min gives the midpoint. For min (0,0,0) and max (10,4,0)
        ' the result is (5,2,0).
        Dim dirNor = point1.GetVectorTo(point2)
        Dim d = (dirNor.Length / 2)
        Return point1 + dirNor.GetNormal * d
    End Function

    ''' <summary>
    ''' Tao ra ex ban dau + offset
    ''' </summary>
    ''' <param name="extents">Đối tượng bounding (extents)</param>
    ''' <param name="offset">Khoảng offset</param>
    ''' <returns></returns>
    <System.Runtime.CompilerServices.Extension>
    Public Function GetOffset(ByVal extents As Extents3d, ByVal offset As Double) As Extents3d
        ' X and Y grow by offset on every side while Z stays. For (0,0)-(10,10) with offset 500
        ' the result is (-500,-500)-(510,510).
        Return New Extents3d(New Point3d(extents.MinPoint.X - offset, extents.MinPoint.Y - offset, extents.MinPoint.Z), New Point3d(extents.MaxPoint.X + offset, extents.MaxPoint.Y + offset, extents.MaxPoint.Z))
    End Function

    ''' <summary>
    ''' Kiem tra hai Extents co cat nhau khong
    ''' </summary>
    ''' <param name="extents1">Đối tượng bounding thứ nhất</param>
    ''' <param name="extents2">Đối tượng bounding thứ hai</param>
    ''' <returns>Trạng thái bounds1 có giao với bounds2</returns>
    <System.Runtime.CompilerServices.Extension>
    Public Function IsIntersects(ByVal extents1 As Extents3d, ByVal extents2 As Extents3d) As Boolean
        ' Touching edges count as intersecting, and Z is ignored.
        Return Not (extents1.MaxPoint.X < extents2.MinPoint.X OrElse
                    extents1.MinPoint.X > extents2.MaxPoint.X OrElse
                    extents1.MaxPoint.Y < extents2.MinPoint.Y OrElse
                    extents1.MinPoint.Y > extents2.MaxPoint.Y)
    End Function

    ''' <summary>
    '''     Bounding box cũ + 2 biên offset theo trục Y
    ''' </summary>
    ''' <param name="extents">Đối tượng bounding gốc (box1)</param>
    ''' <param name="offset">Khoảng offset theo trục Y</param>
    ''' <returns>Bounding box mới</returns>
    <System.Runtime.CompilerServices.Extension>
    Public Function GetOffsetY(ByVal extents As Extents3d, ByVal offset As Double) As Extents3d
        ' Đảm bảo offset là không âm
        If offset < 0 Then
            ' Only a negative offset throws. Zero returns the same box.
            Throw New ArgumentException("Offset giá trị âm.", "offset")
        End If

        ' Tạo bounding box mới với offset theo trục Y
        Dim ex = New Extents3d(
        New Point3d(extents.MinPoint.X, extents.MinPoint.Y - offset, extents.MinPoint.Z),
        New Point3d(extents.MaxPoint.X, extents.MaxPoint.Y + offset, extents.MaxPoint.Z)
    )

        ' Only Y grows, so X-separated boxes stay apart. Y 10..20 with offset 5 becomes 5..25.
        Return ex
    End Function
End Module
End Namespace
