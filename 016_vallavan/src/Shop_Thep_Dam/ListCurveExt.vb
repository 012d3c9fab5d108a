Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry

Namespace Shop_Thep_Dam
Public Module ListCurveExt
    ''' <summary>
    '''     Explode các đường thẳng
    ''' </summary>
    ''' <param name="curves">Danh sách đối tượng nét thẳng cần explode</param>
    ''' <returns>Danh sách đối tượng nét đa tuyến đã được explode</returns>
    <System.Runtime.CompilerServices.Extension>
    Public Function ExplodeToPolylines(curves As List(Of Curve)) As List(Of Polyline)
        Dim resLines As New List(Of Polyline)

        For Each curv In curves
            ' Curves on layer KCS_BORDER with color index 1 are skipped. The layer match is
            ' case-sensitive.
            If curv.Layer.Equals("KCS_BORDER") AndAlso curv.ColorIndex = 1 Then Continue For
            ' Curves that are not Line, Arc or Polyline yield nothing.
            Dim curve = TryCast(curv, Line)
            Dim arc = TryCast(curv, Arc)
            Dim polyline = TryCast(curv, Polyline)

            If curve IsNot Nothing Then
                Dim lineres As New Polyline
                lineres.AddVertexAt(0, New Point2d(curve.StartPoint.X, curve.StartPoint.Y), 0, 0, 0)
                lineres.AddVertexAt(1, New Point2d(curve.EndPoint.X, curve.EndPoint.Y), 0, 0, 0)
                resLines.Add(lineres)
            ElseIf arc IsNot Nothing Then
                Dim lineres As New Polyline
                lineres.AddVertexAt(0, New Point2d(arc.StartPoint.X, arc.StartPoint.Y), 0, 0, 0)
                lineres.AddVertexAt(1, New Point2d(arc.EndPoint.X, arc.EndPoint.Y), 0, 0, 0)
                Dim ang = arc.TotalAngle
                ' Bulge is tan(sweep / 4). A half circle (sweep pi) gives 1, a quarter (pi/2)
                ' gives about 0.414.
                lineres.SetBulgeAt(0, Math.Tan(ang / 4))
                resLines.Add(lineres)
            ElseIf polyline IsNot Nothing Then
                Dim numvert = polyline.NumberOfVertices
                ' Each segment becomes a straight two-point polyline, and segment bulges are not
                ' copied.
                For i As Integer = 0 To numvert - 2
                    Dim lineRes As New Polyline
                    lineRes.AddVertexAt(0, polyline.GetPoint2dAt(i), 0, 0, 0)
                    lineRes.AddVertexAt(1, polyline.GetPoint2dAt(i + 1), 0, 0, 0)
                    resLines.Add(lineRes)
                Next

                If polyline.Closed Then
                    Dim lineRes As New Polyline
                    lineRes.AddVertexAt(0, polyline.GetPoint2dAt(0), 0, 0, 0)
                    ' The closing segment runs from vertex 0 to the last vertex.
                    lineRes.AddVertexAt(1, polyline.GetPoint2dAt(numvert - 1), 0, 0, 0)
                    resLines.Add(lineRes)
                End If
            End If
        Next
        Return resLines
    End Function

    ''' <summary>
    '''     Get ex cuar tat ca list curves
    ''' </summary>
    ''' <param name="curves">Danh sách đối tượng nét thẳng cần explode</param>
    ''' <returns>Get exts</returns>
    <System.Runtime.CompilerServices.Extension>
    Public Function GetExtentsAll(Of T As Curve)(curves As List(Of T)) As Extents3d
        Dim ext As New Extents3d
        ' The first curve seeds the box so the box as first constructed is never merged in. An
        ' empty list returns it unchanged.
        Dim isFirst = True
        For Each item In curves
            If isFirst Then
                ext = item.GeometricExtents
                isFirst = False
            Else
                ext.AddExtents(item.GeometricExtents)
            End If
        Next
        Return ext
    End Function

    <System.Runtime.CompilerServices.Extension>
    Public Function Locduongdung(plines As List(Of Polyline)) As List(Of Polyline)
        Dim result As New List(Of Polyline)
        For Each item In plines
            Dim pt1 = item.StartPoint
            Dim pt2 = item.EndPoint
            ' Only the end points are compared. Any polyline whose start and end X differ by under
            ' 0.1 counts as vertical.
            If Math.Abs(pt1.X - pt2.X) < 0.1 Then
                result.Add(item)
            End If
        Next
        Return result
    End Function

    <System.Runtime.CompilerServices.Extension>
    Public Function Locduongngang(curves As List(Of Polyline)) As List(Of Polyline)
        ' Everything not vertical is returned, sloped segments included, and Except also drops
        ' repeated entries.
        Return curves.Except(curves.Locduongdung).ToList
    End Function


    ''' <summary>
    '''     Noi tat ca cac doan neu 2 doan polyline co 2 diem trung
    ''' </summary>
    ''' <returns>Joined Polylines list</returns>
    <System.Runtime.CompilerServices.Extension>
    Public Function JoinAll(plines As List(Of Polyline), Optional lech As Double = 3) As List(Of Polyline)
        Dim res As New List(Of Polyline)
        If plines Is Nothing OrElse plines.Count = 0 Then Return res

        ' The input list is emptied, and the joined polylines are the input objects changed in
        ' place.
        While plines.Count > 0
            Dim pl = plines(0)
            plines.RemoveAt(0)

            Dim near = plines.Where(Function(it) it.IsConnectTo(pl, lech).HasValue).ToList()
            While near.Any
                For Each item In near
                    ' A piece that an earlier join left unconnected stays in the list.
                    If Not item.IsConnectTo(pl, lech).HasValue Then Continue For
                    pl.JoinPolyline(item)
                    plines.Remove(item)
                Next
                ' The scan repeats because joining moves the ends of pl, so new neighbours can
                ' connect.
                near = plines.Where(Function(it) it.IsConnectTo(pl, lech).HasValue).ToList()
            End While

            res.Add(pl)
        End While
        Return res
    End Function
    <System.Runtime.CompilerServices.Extension>
    Public Function TachPolylinesByX(
        polylines As List(Of Polyline),
        offset As Double) As List(Of List(Of Polyline))

        Dim result As New List(Of List(Of Polyline))

        While polylines.Count > 0
            ' Lấy đa tuyến đầu tiên và khởi tạo nhóm
            Dim currentPolyline = polylines(0)
            polylines.RemoveAt(0)
            ' Only the first polyline's Y-offset box is tested. Added members do not widen it, so
            ' grouping is one pass per seed.
            Dim group As New List(Of Polyline) From {currentPolyline}

            ' Lấy bounding box của đa tuyến đầu tiên + 2 biên offset theo trục Y
            Dim groupBounds = currentPolyline.GeometricExtents.GetOffsetY(offset)

            ' Duyệt ngược để tìm các đa tuyến có bounding box intersect
            For i As Integer = polylines.Count - 1 To 0 Step -1
                Dim otherPolyline = polylines(i)
                Dim otherBounds = otherPolyline.GeometricExtents

                ' Kiểm tra bounding box có giao nhau không
                If groupBounds.IsIntersects(otherBounds) Then
                    ' Nếu thỏa mãn, thêm vào nhóm
                    group.Add(otherPolyline)
                    ' The loop runs backward so RemoveAt shifts only indices already visited.
                    polylines.RemoveAt(i)
                End If
            Next

            ' Thêm nhóm vào kết quả
            result.Add(group)
        End While

        Return result
    End Function
End Module
End Namespace
