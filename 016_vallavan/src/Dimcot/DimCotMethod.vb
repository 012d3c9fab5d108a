Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Runtime
Imports Excel = Microsoft.Office.Interop.Excel

Namespace Dimcot
Public Module DimCotMethod
    ''' <summary>
    ''' Z is dropped; the temporary polyline only serves to build the segment.
    ''' </summary>
    Public Function ChuyenDoi(line As Line) As LineSegment2d
        Dim p1 As New Point2d(line.StartPoint.X, line.StartPoint.Y)
        Dim p2 As New Point2d(line.EndPoint.X, line.EndPoint.Y)

        Dim pline As Polyline = New Polyline()
        pline.AddVertexAt(0, p1, 0, 0, 0)
        ' Both vertices go in at index 0, so p2 becomes vertex 0 and segment 0 runs from EndPoint
        ' to StartPoint.
        pline.AddVertexAt(0, p2, 0, 0, 0)
        Dim l2d As LineSegment2d = pline.GetLineSegment2dAt(0)
        ' The polyline is never added to a database, so it is disposed here.
        pline.Dispose()
        Return l2d
    End Function

    ''' <summary>
    ''' Gives unbounded Line2d objects, one per input line in the same order.
    ''' </summary>
    Public Function ChuyenDoi(dsLine As List(Of Line)) As List(Of Line2d)
        Dim lines As New List(Of Line2d)
        For Each line As Line In dsLine
            Dim p1 As Point2d = New Point2d(line.StartPoint.X, line.StartPoint.Y)
            Dim p2 As Point2d = New Point2d(line.EndPoint.X, line.EndPoint.Y)
            Dim line2d As New Line2d(p1, p2)
            lines.Add(line2d)
        Next
        Return lines
    End Function

     
    Public Function TachDuongSongSong(lines As List(Of Line2d)) As List(Of List(Of Line2d))
        Dim listDuong1 As New List(Of Line2d)
        Dim listDuong2 As New List(Of Line2d)
        Dim vector1 = lines(0).EndPoint - lines(0).StartPoint
        Dim tolerance As New Tolerance(0.001, 0.001)
        For Each line2d As Line2d In lines
            ' Kiểm tra xem line2d có song song với vector1 không
            If (line2d.EndPoint - line2d.StartPoint).IsParallelTo(vector1, tolerance) Then
                ' Đưa vào danh sách 1 nếu song song
                listDuong1.Add(line2d)
            Else
                ' Đưa vào danh sách 2 nếu không song song
                listDuong2.Add(line2d)
            End If
        Next

        ' Trả về danh sách 2D chứa danh sách 1 và danh sách 2
        Return New List(Of List(Of Line2d)) From {listDuong1, listDuong2}
    End Function

    ''' <summary>
    ''' Checks each pair once, n(n-1)/2 times, e.g. 4 lines give 6 pairs; fewer than two lines
    ''' return Double.MaxValue.
    ''' </summary>
    Public Function TinhKhoangCachNganNhat(lines As List(Of Line2d)) As Double
        ' Khởi tạo khoảng cách ngắn nhất với giá trị tối đa
        Dim khoangCachNhoNhat As Double = Double.MaxValue

        ' Duyệt qua tất cả các cặp đường thẳng
        For i As Integer = 0 To lines.Count - 1
            For j As Integer = i + 1 To lines.Count - 1
                Dim line1 As Line2d = lines(i)
                Dim line2 As Line2d = lines(j)

                ' Tính khoảng cách giữa 2 đường thẳng
                Dim khoangCach As Double = TinhKhoangCach(line1, line2)
                If khoangCach < khoangCachNhoNhat Then
                    khoangCachNhoNhat = khoangCach
                End If
            Next
        Next

        Return khoangCachNhoNhat
    End Function

    ' Hàm tính khoảng cách giữa hai đường thẳng song song (giả sử chúng đã song song)
    Private Function TinhKhoangCach(line1 As Line2d, line2 As Line2d) As Double
        ' Line2d is unbounded, so non-parallel lines meet and give 0.
        Return line1.GetDistanceTo(line2)
    End Function

    Public Function LocKhoangCach(points As List(Of Point2d), line As LineSegment2d, d As Double) As List(Of Point2d)
        ' The limit is inclusive, and distance is measured to the bounded segment, so points past
        ' an end are measured to that endpoint.
        Dim pointsAfterfilter = points.Where(Function(p) line.GetDistanceTo(p) <= d)
        Return pointsAfterfilter.ToList()
    End Function
End Module
End Namespace
