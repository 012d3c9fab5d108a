Namespace KHUNG_BTCT_3D
    ''' <summary>
    ''' Helper functions dùng chung cho module KL_3D
    ''' Hỗ trợ: hệ toạ độ tuyệt đối/lưới, diện tích Shoelace, chiều dài thực
    ''' </summary>
    Friend Module KL_Helper_3D
        ''' <summary>Tính diện tích đa giác không tự cắt (Shoelace formula)</summary>
        Friend Function ShoelaceArea(polyX As List(Of Double),
                                      polyY As List(Of Double)) As Double
            ' Returns 0 for fewer than 3 vertices. polyY must hold at least as many points as
            ' polyX. Abs makes the result independent of winding direction. For example, the
            ' square (0,0),(1,0),(1,1),(0,1) sums to 2, which gives an area of 1.
            Dim n = polyX.Count
            If n < 3 Then Return 0
            Dim area As Double = 0
            For i = 0 To n - 1
                ' Wraps the last vertex back to the first so the polygon closes.
                Dim j = (i + 1) Mod n
                area += polyX(i) * polyY(j) - polyX(j) * polyY(i)
            Next
            Return Math.Abs(area) / 2
        End Function

        ''' <summary>Kiểm tra dầm thuộc trục X hay Y</summary>
        Friend Function IsDamX(mem As Member, grid As GridSystem) As Boolean
            ' With absolute positions, equal X and Y spans, such as a 45° diagonal, fall through
            ' to the non-X case.
            If mem.UseAbsolutePos Then
                ' Dầm tuyệt đối: nếu chiều dài X > chiều dài Y => dầm X
                Return (Math.Abs(mem.PosX2 - mem.PosX1) > Math.Abs(mem.PosY2 - mem.PosY1))
            Else
                ' Tìm trục trong AxesY có Id khớp với AxisIdPerp của dầm
                Return grid.AxesY.Any(Function(a) a.Id = mem.AxisIdPerp)
            End If
        End Function

        ''' <summary>
        ''' Lấy toạ độ thực (X1,Y1,X2,Y2) của một dầm
        ''' Hỗ trợ cả hai hệ toạ độ
        ''' </summary>
        Friend Function GetBeamEndpoints(mem As Member,
                                          grid As GridSystem) As (Double, Double, Double, Double)
            If mem.UseAbsolutePos Then
                Return (mem.PosX1, mem.PosY1, mem.PosX2, mem.PosY2)
            Else
                Dim damX = IsDamX(mem, grid)
                If damX Then
                    Dim axX = grid.AxesY.FirstOrDefault(Function(a) a.Id = mem.AxisIdPerp)
                    Dim axY1 = grid.AxesX.FirstOrDefault(Function(a) a.Id = mem.AxisIdStart)
                    Dim axY2 = grid.AxesX.FirstOrDefault(Function(a) a.Id = mem.AxisIdEnd)
                    ' A missing axis gives a zero-length span, so the total length is only
                    ' CantileverLength.
                    If axX Is Nothing OrElse axY1 Is Nothing OrElse axY2 Is Nothing Then
                        Return (0, 0, 0, 0)
                    End If
                    Return (axX.Coordinate, axY1.Coordinate, axX.Coordinate, axY2.Coordinate)
                Else
                    Dim axY = grid.AxesX.FirstOrDefault(Function(a) a.Id = mem.AxisIdPerp)
                    Dim axX1 = grid.AxesY.FirstOrDefault(Function(a) a.Id = mem.AxisIdStart)
                    Dim axX2 = grid.AxesY.FirstOrDefault(Function(a) a.Id = mem.AxisIdEnd)
                    If axY Is Nothing OrElse axX1 Is Nothing OrElse axX2 Is Nothing Then
                        Return (0, 0, 0, 0)
                    End If
                    Return (axX1.Coordinate, axY.Coordinate, axX2.Coordinate, axY.Coordinate)
                End If
            End If
        End Function

        ''' <summary>
        ''' Tính chiều dài thực của dầm (norlazo gồm phần console)
        ''' </summary>
        Friend Function GetBeamTotalLength(mem As Member,
                                            grid As GridSystem) As Double
            Dim ep = GetBeamEndpoints(mem, grid)
            Dim dx = ep.Item3 - ep.Item1
            Dim dy = ep.Item4 - ep.Item2
            ' Straight span plus cantilever. For example, (0,0)-(3000,4000) with a 500 cantilever
            ' gives 5000 + 500 = 5500.
            Return Math.Sqrt(dx * dx + dy * dy) + mem.CantileverLength
        End Function

        ' ===== TÍNH CHIỀU DÀI THỐNG KÊ CHO DẦM DỌC (damY) =====
        ' Quy tắc: trừ bề rộng W của dầm nằm NGANG (damX) cắt hoặc chạm damY
        ' khỏi chiều dài của damY.

        ''' <summary>
        ''' Xác định hai đoạn thẳng có cắt nhau (giao điểm nội tại — không tính chạm biên).
        ''' P1=(ax1,ay1) -> P2=(ax2,ay2), Q1=(bx1,by1) -> Q2=(bx2,by2).
        ''' </summary>
        Private Function SegmentsIntersect(ax1 As Double, ay1 As Double,
                                            ax2 As Double, ay2 As Double,
                                            bx1 As Double, by1 As Double,
                                            bx2 As Double, by2 As Double) As Boolean
            Dim dax = ax2 - ax1, day = ay2 - ay1
            Dim dbx = bx2 - bx1, dby = by2 - by1
            ' cross product của hai vector hướng
            Dim d = dax * dby - day * dbx
            ' Parallel and collinear pairs never count as crossing. The 0.001 tolerance applies to
            ' the cross product, not to an angle.
            If Math.Abs(d) < 0.001 Then Return False ' song song hoặc gần song song

            Dim dbx1 = bx1 - ax1, dby1 = by1 - ay1
            Dim t = (dbx1 * dby - dby1 * dbx) / d ' tham số trên AB
            Dim u = (dbx1 * day - dby1 * dax) / d ' tham số trên CD

            ' Giao điểm nội tại (strict interior, tránh chạm biên)
            Return t > 0.001 AndAlso t < 0.999 AndAlso
                   u > 0.001 AndAlso u < 0.999
        End Function

        ''' <summary>
        ''' Kiểm tra điểm (px, py) có nằm trên đoạn thẳng ep không (trong tolerance).
        ''' </summary>
        Private Function IsCrossingAtPoint(ep As (Double, Double, Double, Double),
                                            px As Double, py As Double) As Boolean
            Dim dx = ep.Item3 - ep.Item1
            Dim dy = ep.Item4 - ep.Item2
            Dim lenSq = dx * dx + dy * dy
            ' Segments shorter than 1 drawing unit are ignored.
            If lenSq < 1 Then Return False

            ' Tham số t của điểm gần nhất trên đoạn thẳng
            Dim t = ((px - ep.Item1) * dx + (py - ep.Item2) * dy) / lenSq
            ' Allows a 0.1% overshoot past either end so exact endpoint contacts still count.
            If t < -0.001 OrElse t > 1.001 Then Return False

            Dim nearX = ep.Item1 + t * dx
            Dim nearY = ep.Item2 + t * dy
            ' Squared distance under 1, so the point lies within 1 drawing unit of the segment.
            Return (px - nearX) * (px - nearX) + (py - nearY) * (py - nearY) < 1
        End Function

        ''' <summary>
        ''' Tính chiều dài thống kê của dầm dọc (damY):
        ''' = chiều dài đầy đủ của damY - bề rộng dầm ngang đầu tiên cắt hoặc chạm damY.
        ''' </summary>
        Friend Function GetNetDamYLength(damY As Member,
                                          damXList As List(Of Member),
                                          grid As GridSystem) As Double
            ' Only the first matching beam in damXList is subtracted, so list order changes the
            ' result. For example, 6000 total with B = 300 gives 5700. The result is never
            ' negative.
            Dim totalLen = GetBeamTotalLength(damY, grid)
            Dim epY = GetBeamEndpoints(damY, grid)

            For Each dx In damXList
                Dim epX = GetBeamEndpoints(dx, grid)

                ' Kiểm tra 1: đoạn dầm ngang cắt thân damY (giao điểm nội tại)
                Dim crossInterior = SegmentsIntersect(
                    epX.Item1, epX.Item2, epX.Item3, epX.Item4,
                    epY.Item1, epY.Item2, epY.Item3, epY.Item4)
                ' Kiểm tra 2: đầu A của damY nằm trên dầm ngang
                Dim startTouchA = IsCrossingAtPoint(epX, epY.Item1, epY.Item2)
                ' Kiểm tra 3: đầu B của damY nằm trên dầm ngang
                Dim startTouchB = IsCrossingAtPoint(epX, epY.Item3, epY.Item4)

                ' Nếu bất kỳ kiểm tra nào đúng -> dầm ngang này cắt damY
                If crossInterior OrElse startTouchA OrElse startTouchB Then
                    ' Chỉ trừ W (chiều rộng dầm ngang)
                    Dim strip = dx.B
                    Return Math.Max(0, totalLen - strip)
                End If
            Next

            ' Không có dầm ngang nào lấn damY -> trả nguyên chiều dài
            Return totalLen
        End Function

        ''' <summary>Lấy chiều cao dầm lớn nhất nối vào Nút của Cột</summary>
        Friend Function GetColumnBeamH(col As Member,
                                        beams As List(Of Member),
                                        grid As GridSystem) As Double
            ' On grid axes, a beam joins the column when its perpendicular axis is one of the
            ' column's axes and its start or end axis is the other. Returns 0 when no beam
            ' matches.
            If Not col.UseAbsolutePos Then
                ' Theo TrucID: dầm nối vào đúng nút cột
                Dim bh = beams.
                    Where(Function(m) Not m.UseAbsolutePos AndAlso (((m.AxisIdPerp = col.AxisIdEnd AndAlso (m.AxisIdStart = col.AxisIdStart OrElse m.AxisIdEnd = col.AxisIdStart)) OrElse (m.AxisIdPerp = col.AxisIdStart AndAlso (m.AxisIdStart = col.AxisIdEnd OrElse m.AxisIdEnd = col.AxisIdEnd))))).
                    Select(Function(m) m.H).DefaultIfEmpty(0).Max()
                Return bh
            Else
                ' Theo tọa độ: tâm cột cách trục dầm dưới 10cm
                Dim bh = beams.
                    Where(Function(m)
                              Dim ep = GetBeamEndpoints(m, grid)
                              Dim dx = ep.Item3 - ep.Item1
                              Dim dy = ep.Item4 - ep.Item2
                              Dim len2 = dx * dx + dy * dy
                              ' Zero-length beams are skipped to avoid dividing by zero.
                              If len2 < 1 Then Return False
                              ' Tham số t của điểm gần nhất trên đoạn thẳng
                              Dim t = ((col.PosX1 - ep.Item1) * dx + (col.PosY1 - ep.Item2) * dy) / len2
                              If t < -0.001 OrElse t > 1.001 Then Return False
                              ' Điểm gần nhất trên đoạn thẳng
                              Dim nx = ep.Item1 + t * dx
                              Dim ny = ep.Item2 + t * dy
                              ' Squared distance under 100, so the column point lies within 10
                              ' units of the beam line.
                              Return (col.PosX1 - nx) ^ 2 + (col.PosY1 - ny) ^ 2 < 100
                          End Function).
                    Select(Function(m) m.H).DefaultIfEmpty(0).Max()
                Return bh
            End If
        End Function

        ''' <summary>Tính diện tích ô bản</summary>
        Friend Function GetSlabCellArea(cell As SlabCell,
                                         grid As GridSystem) As Double
            ' An explicit polygon takes precedence over the grid cell.
            If cell.PolyX.Count >= 3 Then
                Return ShoelaceArea(cell.PolyX, cell.PolyY)
            End If
            Dim ax1 = grid.AxesX.FirstOrDefault(Function(a) a.Id = cell.AxisX1Id)
            Dim ay1 = grid.AxesY.FirstOrDefault(Function(a) a.Id = cell.AxisY1Id)
            If ax1 Is Nothing OrElse ay1 Is Nothing Then Return 0
            ' The next axis in list order bounds the cell. The product is positive only when each
            ' axis list is ordered by increasing Coordinate.
            Dim ix = grid.AxesX.IndexOf(ax1)
            Dim iy = grid.AxesY.IndexOf(ay1)
            ' A cell starting on the last axis has no next axis, so its area is 0.
            If ix + 1 >= grid.AxesX.Count OrElse iy + 1 >= grid.AxesY.Count Then Return 0
            Dim ax2 = grid.AxesX(ix + 1)
            Dim ay2 = grid.AxesY(iy + 1)
            Return (ax2.Coordinate - ax1.Coordinate) * (ay2.Coordinate - ay1.Coordinate)
        End Function

    End Module
End Namespace
