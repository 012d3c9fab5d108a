' Snaps beam end points onto nearby column centres or onto the axis of nearby beams, then writes
' the moved points back into the beam objects. HealBeams first collects every column centre with a
' capture radius and every beam axis with a capture width. It then runs each beam end through a
' snapping function and shifts the result back by its batch origin. All snap targets come from the
' positions before any end is moved, so the result does not depend on beam order. While snapping,
' coordinates are taken relative to each batch's own origin.
Imports Autodesk.AutoCAD.Geometry
Imports vallavan.Mat_Bang_Dam

Namespace ETABS
Public Class AutoHealService

    ''' <summary>
    ''' Xử lý nắn chỉnh các đầu dầm bị zíc zắc.
    ''' Ưu tiên bắt các nút cột trước, sau đó tới giữa dầm khác.
    ''' </summary>
    Public Shared Sub HealBeams(beamBatches As List(Of EtabsBatch(Of BeamInfor)), columnBatches As List(Of EtabsBatch(Of ColumnInfor)))
        Dim beamSnapPoints As New List(Of Tuple(Of Point3d, Double))
        Dim columnRects As New List(Of Tuple(Of Point3d, Point3d, Double))
        If columnBatches IsNot Nothing Then
            For Each bch In columnBatches
                Dim inverseOriginMatrix As Matrix3d = Matrix3d.Displacement(-bch.Origin.GetAsVector())

                For Each columnBm In bch.Items
                    Dim columnCentroid As Point3d = columnBm.Curve.MiddleCenter().TransformBy(inverseOriginMatrix)
                    ' Sizes below 1 are taken as metres and turned into millimetres; for example,
                    ' B=0.3 and H=0.5 become 300 and 500.
                    Dim b As Double = If(columnBm.B < 1, columnBm.B * 1000, columnBm.B)
                    Dim h As Double = If(columnBm.H < 1, columnBm.H * 1000, columnBm.H)
                    Dim side1 As Double = Math.Max(b, h)

                    ' The capture radius is half the larger side plus 50; for a 300x500 column it
                    ' is 250+50=300.
                    beamSnapPoints.Add(New Tuple(Of Point3d, Double)(columnCentroid, side1 / 2 + 50))
                Next

            Next


        End If

        If beamBatches IsNot Nothing Then
            For Each bch In beamBatches
                Dim inverseOriginMatrix As Matrix3d = Matrix3d.Displacement(-bch.Origin.GetAsVector())

                For Each beamBm In bch.Items
                    Dim bP01 As Point3d = beamBm.P01.TransformBy(inverseOriginMatrix)
                    Dim bP02 As Point3d = beamBm.P02.TransformBy(inverseOriginMatrix)
                    Dim b As Double = If(beamBm.B < 1, beamBm.B * 1000, beamBm.B)

                    ' The capture width from the beam axis is half the beam width plus 50, so
                    ' B=200 gives 150.
                    columnRects.Add(New Tuple(Of Point3d, Point3d, Double)(bP01, bP02, b / 2 + 50))
                Next

            Next
        End If

        Dim prjNodeToColumn As Func(Of Point3d, Point3d) =
            Function(pt As Point3d) As Point3d
                ' Ưu tiên bắt nút với cột
                For Each colCentroid In beamSnapPoints
                    Dim x As Double = pt.X - colCentroid.Item1.X
                    Dim y As Double = pt.Y - colCentroid.Item1.Y
                    Dim dist As Double = Math.Sqrt(x * x + y * y)

                    ' A point already within 0.1 of a column centre is returned unchanged and is
                    ' not tested against beams.
                    If dist <= 0.1 Then Return pt
                    ' Columns are tried in list order and the first one within its radius wins;
                    ' only X and Y move, and Z is kept.
                    If dist <= colCentroid.Item2 Then
                        Return New Point3d(colCentroid.Item1.X, colCentroid.Item1.Y, pt.Z)
                    End If
                Next


                ' Bắt dầm nếu không bắt được cột, trong khoảng B/2 + 50
                For Each cr In columnRects
                    Dim pP01 As Point3d = cr.Item1
                    Dim pP02 As Point3d = cr.Item2

                    ' A point that already sits at a segment's end, including the end of its own
                    ' beam, is not pulled along that segment.
                    If pt.DistanceTo(pP01) < 0.1 OrElse pt.DistanceTo(pP02) < 0.1 Then
                        Continue For
                    End If


                    Dim dx As Vector2d = New Vector2d(pP02.X - pP01.X, pP02.Y - pP01.Y)
                    Dim len As Double = dx.Length
                    If len < 0.1 Then Continue For

                    Dim vX As Vector2d = New Vector2d(pt.X - pP01.X, pt.Y - pP01.Y)
                    ' t is the position of the point's projection along the segment, with 0 at P01
                    ' and 1 at P02; values outside 0..1 fall beyond the ends and are ignored.
                    Dim t As Double = vX.DotProduct(dx) / (len * len)

                    If t >= 0 AndAlso t <= 1 Then
                        Dim projX As Double = pP01.X + t * dx.X
                        Dim projY As Double = pP01.Y + t * dx.Y
                        Dim distAxis As Double = Math.Sqrt((pt.X - projX) ^ 2 + (pt.Y - projY) ^ 2)

                        ' Example: for segment (0,0)-(1000,0) with width 150, point (500,80) gives
                        ' t=0.5, projection (500,0) and distance 80, so the end moves to (500,0).
                        If distAxis > 0.1 AndAlso distAxis <= cr.Item3 Then
                            Return New Point3d(projX, projY, pt.Z)
                        End If
                    End If

                Next

                Return pt
            End Function

        ' PHẦN GHI LẠI TỌA ĐỘ VÀO ĐỐI TƯỢNG DẦM
        If beamBatches IsNot Nothing Then
            For Each bch In beamBatches
                Dim inverseOriginMatrix As Matrix3d = Matrix3d.Displacement(-bch.Origin.GetAsVector())
                Dim originMatrix As Matrix3d = Matrix3d.Displacement(bch.Origin.GetAsVector())
                ' Đưa tất cả các đối tượng dầm về gốc tọa độ (xem như lập trình ở gốc TĐ và đưa trở về sau khi tính)
                For Each bm In bch.Items
                    Dim bP01_temp As Point3d = bm.P01.TransformBy(inverseOriginMatrix)
                    Dim bP02_temp As Point3d = bm.P02.TransformBy(inverseOriginMatrix)

                    Dim p1 As Point3d = prjNodeToColumn(bP01_temp)
                    Dim p2 As Point3d = prjNodeToColumn(bP02_temp)

                    bm.P01 = p1.TransformBy(originMatrix)
                    bm.P02 = p2.TransformBy(originMatrix)

                Next
            Next
        End If


    End Sub
End Class
End Namespace
