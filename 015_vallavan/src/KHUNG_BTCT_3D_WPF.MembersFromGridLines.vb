Imports vallavan.KHUNG_BTCT_3D

Partial Public Class KHUNG_BTCT_3D_WPF
    Inherits System.Windows.Window

    ' Biến cấu trúc chính


    ''' <summary>
    ''' Tự động tạo cột, dầm và ô sàn tại các giao điểm của lưới trục cho từng tầng.
    ''' </summary>
    Private Sub AutoGenerateMembersFromGridLines()
        ' Lấy danh sách trục X, trục Y, lọc trùng, và sắp xếp theo thứ tự Tọa độ (Position)
        Dim gridLinesX = _grid.GridLines.Where(Function(g) g.IsXType).OrderBy(Function(g) g.Position).GroupBy(Function(g) g.Position).Select(Function(grp) grp.First()).ToList()
        ' Lines are sorted before grouping, so the first line at each Position is kept and later
        ' duplicates are dropped.
        Dim gridLinesY = _grid.GridLines.Where(Function(g) Not g.IsXType).OrderBy(Function(g) g.Position).GroupBy(Function(g) g.Position).Select(Function(grp) grp.First()).ToList()

        ' Fewer than two lines in either direction gives no beams or slabs, and this method then
        ' creates nothing at all, not even columns.
        If gridLinesX.Count < 2 OrElse gridLinesY.Count < 2 Then Return

        Dim nodeCountX As Integer = gridLinesX.Count
        Dim nodeCountY As Integer = gridLinesY.Count
        Dim hasNode(nodeCountX - 1, nodeCountY - 1) As Boolean
        Dim nodeX(nodeCountX - 1, nodeCountY - 1) As Double
        Dim nodeY(nodeCountX - 1, nodeCountY - 1) As Double

        ' Tính tọa độ tuyệt đối của mỗi giao cắt
        Dim minX As Double = _grid.GridLines.Min(Function(g) Math.Min(g.X1, g.X2))
        Dim maxX As Double = _grid.GridLines.Max(Function(g) Math.Max(g.X1, g.X2))
        Dim minY As Double = _grid.GridLines.Min(Function(g) Math.Min(g.Y1, g.Y2))
        Dim maxY As Double = _grid.GridLines.Max(Function(g) Math.Max(g.Y1, g.Y2))
        ' Tolerance is 10% of the larger side of the box around all grid lines. For example, a
        ' 30000 by 20000 extent allows intersections up to 3000 outside it.
        Dim tol As Double = Math.Max(maxX - minX, maxY - minY) * 0.1

        For ix As Integer = 0 To nodeCountX - 1
            For iy As Integer = 0 To nodeCountY - 1
                Dim X1 As Double = gridLinesX(ix).X1, Y1 As Double = gridLinesX(ix).Y1
                Dim X2 As Double = gridLinesX(ix).X2, Y2 As Double = gridLinesX(ix).Y2
                Dim X3 As Double = gridLinesY(iy).X1, Y3 As Double = gridLinesY(iy).Y1
                Dim X4 As Double = gridLinesY(iy).X2, Y4 As Double = gridLinesY(iy).Y2

                Dim ipx As Double, ipy As Double
                Dim intersects As Boolean = LineIntersect2D(X1, Y1, X2, Y2, X3, Y3, X4, Y4, ipx, ipy, False, 0.05)

                ' Kiểm tra giao cắt nằm trong vùng lưới (có một chút lề tolerance)
                If intersects Then
                    If ipx < minX - tol OrElse ipx > maxX + tol OrElse ipy < minY - tol OrElse ipy > maxY + tol Then
                        intersects = False
                    End If
                End If

                ' When there is no node, nodeX and nodeY hold whatever the intersection call left.
                ' They are only read where hasNode is True.
                hasNode(ix, iy) = intersects
                nodeX(ix, iy) = ipx
                nodeY(ix, iy) = ipy
            Next
        Next

        ' Chuyển toạ độ node về hệ tương đối (gốc tại trục X và trục Y đầu tiên)
        Dim originX As Double = gridLinesX(0).Position
        Dim originY As Double = gridLinesY(0).Position

        For ix As Integer = 0 To nodeCountX - 1
            For iy As Integer = 0 To nodeCountY - 1
                nodeX(ix, iy) -= originX
                nodeY(ix, iy) -= originY
            Next
        Next

        ' ── Sinh Cột và Dầm theo node ──
        Dim storyCount As Integer = _grid.AxesZ.Count
        For iz As Integer = 0 To storyCount - 1
            Dim ax As GridAxis = _grid.AxesZ(iz)
            Dim aboveId As String = If(iz + 1 < storyCount, _grid.AxesZ(iz + 1).Id, "Mái")
            ' TrimStart removes every leading "T", so both "T3" and "TT3" give "3".
            Dim axShort As String = ax.Name.TrimStart("T"c)
            ' beamCount is shared by both beam directions, so beam names stay unique within a
            ' storey.
            Dim colCount As Integer = 0, beamCount As Integer = 0

            ' 1. Sinh cột tại mọi nút giao của tầng
            For ix As Integer = 0 To nodeCountX - 1
                For iy As Integer = 0 To nodeCountY - 1
                    If Not hasNode(ix, iy) Then Continue For

                    Dim sectB As Double = ax.SectionB, sectH As Double = ax.SectionH
                    colCount += 1

                    ' Members are only added here. Nothing already in the collection is removed or
                    ' matched by Id, so a second run adds every member again.
                    _members.Members.Add(New Member With {
                        .Id = "C_" & ax.Id & "_GL" & ix & "_GL" & iy,
                        .Type = MemberType.Column,
                        .Name = "C" & axShort & "-" & colCount,
                        .B = sectB,
                        .H = sectH,
                        .OffsetB1 = sectB / 2,
                        .OffsetB1y = sectH / 2,
                        .StoryId = ax.Id,
                        .UseAbsolutePos = True,
                        .PosX1 = nodeX(ix, iy),
                        .PosY1 = nodeY(ix, iy),
                        .IsActive = True
                    })
                Next
            Next

            ' 2. Dầm theo trục X 
            For ix As Integer = 0 To nodeCountX - 1
                Dim gX As GridLine = gridLinesX(ix)
                ' A section of zero or less on the grid line falls back to 300 by 500.
                Dim beamB As Double = If(gX.SectionB > 0, gX.SectionB, 300.0)
                Dim beamH As Double = If(gX.SectionH > 0, gX.SectionH, 500.0)
                For iy As Integer = 0 To nodeCountY - 2
                    ' A beam along this line needs nodes at both ends, so a missing intersection
                    ' leaves a gap.
                    If Not hasNode(ix, iy) OrElse Not hasNode(ix, iy + 1) Then Continue For
                    beamCount += 1
                    _members.Members.Add(New Member With {
                        .Id = "BGL_" & aboveId & "_X" & ix & "_Y" & iy,
                        .Type = MemberType.Beam,
                        .Name = "D" & axShort & "-" & beamCount,
                        .B = beamB,
                        .H = beamH,
                        .OffsetB1 = beamB / 2,
                        .StoryId = aboveId,
                        .UseAbsolutePos = True,
                        .PosX1 = nodeX(ix, iy),
                        .PosY1 = nodeY(ix, iy),
                        .PosX2 = nodeX(ix, iy + 1),
                        .PosY2 = nodeY(ix, iy + 1),
                        .IsActive = True
                    })
                Next
            Next

            ' 3. Dầm theo trục Y
            For iy As Integer = 0 To nodeCountY - 1
                Dim gY As GridLine = gridLinesY(iy)
                Dim beamB As Double = If(gY.SectionB > 0, gY.SectionB, 300.0)
                Dim beamH As Double = If(gY.SectionH > 0, gY.SectionH, 500.0)
                For ix As Integer = 0 To nodeCountX - 2
                    If Not hasNode(ix, iy) OrElse Not hasNode(ix + 1, iy) Then Continue For
                    beamCount += 1
                    _members.Members.Add(New Member With {
                        .Id = "BGL_" & aboveId & "_X" & ix & "_Y" & iy & "y", ' nối đuôi y để tránh trùng với case X
                        .Type = MemberType.Beam,
                        .Name = "D" & axShort & "-" & beamCount,
                        .B = beamB,
                        .H = beamH,
                        .OffsetB1 = beamB / 2,
                        .StoryId = aboveId,
                        .UseAbsolutePos = True,
                        .PosX1 = nodeX(ix, iy),
                        .PosY1 = nodeY(ix, iy),
                        .PosX2 = nodeX(ix + 1, iy),
                        .PosY2 = nodeY(ix + 1, iy),
                        .IsActive = True
                    })
                Next
            Next
        Next

        ' ── Sinh Ô sàn theo 4 node ──
        Dim sn = _grid.AxesZ.Count
        For lz As Integer = 0 To sn - 1
            Dim axz As GridAxis = _grid.AxesZ(lz)
            Dim aboveK1 As String = If(lz + 1 < sn, _grid.AxesZ(lz + 1).Id, "Mái")
            ' A thickness of zero or less falls back to 100.
            Dim slabT As Double = If(axz.SlabThickness > 0, axz.SlabThickness, 100.0)
            For ix As Integer = 0 To nodeCountX - 2
                For iy As Integer = 0 To nodeCountY - 2
                    ' Chỉ tạo sàn khi đủ cả 4 node của ô lưới
                    If hasNode(ix, iy) AndAlso hasNode(ix, iy + 1) AndAlso hasNode(ix + 1, iy + 1) AndAlso hasNode(ix + 1, iy) Then
                        Dim slab As New SlabCell With {
                            .Id = "SL_" & aboveK1 & "_GL" & ix & "_GL" & iy,
                            .StoryId = aboveK1,
                            .BelowStoryId = axz.Id,
                            .Thickness = slabT,
                            .SlabOffset = axz.SlabOffset,
                            .IsActive = True
                        }
                        ' Corners go around the bay in the order (ix,iy), (ix,iy+1), (ix+1,iy+1),
                        ' (ix+1,iy). The splitting code walks the edges in this order.
                        slab.PolyX.AddRange({nodeX(ix, iy), nodeX(ix, iy + 1),
                                                     nodeX(ix + 1, iy + 1), nodeX(ix + 1, iy)})
                        slab.PolyY.AddRange({nodeY(ix, iy), nodeY(ix, iy + 1),
                                                     nodeY(ix + 1, iy + 1), nodeY(ix + 1, iy)})
                        _slabCells.Cells.Add(slab)
                    End If
                Next
            Next
        Next
    End Sub

    ''' <summary>
    ''' Chia các ô sàn bị Dầm Tự Do (Freehand Beam) cắt qua
    ''' thành 2 ô sàn nhỏ hơn theo đường trục của dầm.
    ''' </summary>
    Private Sub SubdivideSlabsByFreehandBeams()
        ' Lọc dầm dạng free-absolute hoạt động
        Dim freeBeams = _members.Members.Where(Function(m) m.IsActive AndAlso m.Type = MemberType.Beam AndAlso m.UseAbsolutePos AndAlso m.B > 0 AndAlso
                                                          Not If(m.Id, "").StartsWith("BGL_", System.StringComparison.Ordinal) AndAlso
                                                          Math.Sqrt((m.PosX2 - m.PosX1) ^ 2 + (m.PosY2 - m.PosY1) ^ 2) > 10).ToList()
        If freeBeams.Count = 0 Then Return

        ' Each beam works on the result of the beams before it, so a cell can be split again. For
        ' example, a cell split by two beams can end up with Id "SL_x_A_B". Beam order therefore
        ' decides the child Ids.
        Dim newCells As New List(Of SlabCell)(_slabCells.Cells)

        For Each seg In freeBeams
            Dim splitCellsList As New List(Of SlabCell)

            For Each parentCell In newCells
                ' Chỉ xét ô sàn cùng tầng với dầm và đang hoạt động
                If parentCell.StoryId <> seg.StoryId OrElse Not parentCell.IsActive Then
                    splitCellsList.Add(parentCell) : Continue For
                End If

                Dim cellXs = GetCellPolyCoords(parentCell, True)
                Dim cellYs = GetCellPolyCoords(parentCell, False)

                If cellXs Is Nothing OrElse cellXs.Count < 3 Then
                    splitCellsList.Add(parentCell) : Continue For
                End If

                ' Tìm mọi giao điểm của dầm với các cạnh đa giác
                Dim hits As New List(Of Tuple(Of Integer, Double, Double))
                Dim numPts As Integer = cellXs.Count

                For i As Integer = 0 To numPts - 1
                    Dim nextIdx As Integer = (i + 1) Mod numPts
                    Dim ipx As Double = 0.0, ipy As Double = 0.0

                    ' Kiểm tra cạnh đa giác có cắt dầm không
                    If LineIntersect2D(seg.PosX1, seg.PosY1, seg.PosX2, seg.PosY2,
                                       cellXs(i), cellYs(i), cellXs(nextIdx), cellYs(nextIdx), ipx, ipy, True, 0.001) Then

                        ' Bỏ qua giao điểm trùng
                        If hits.Any(Function(h) Math.Sqrt((h.Item2 - ipx) ^ 2 + (h.Item3 - ipy) ^ 2) < 1.0) Then Continue For
                        hits.Add(Tuple.Create(i, ipx, ipy))
                    End If
                Next

                ' With fewer than two distinct hits, the beam does not cross the cell from edge to
                ' edge, so the cell is kept whole.
                If hits.Count < 2 Then
                    splitCellsList.Add(parentCell) : Continue For
                End If

                ' Lấy giao điểm đầu và cuối
                Dim firstHit = hits(0)
                Dim lastHit = hits(hits.Count - 1)
                If firstHit.Item1 = lastHit.Item1 Then ' cùng một cạnh, không chia
                    splitCellsList.Add(parentCell) : Continue For
                End If

                Dim xsA As New List(Of Double), ysA As New List(Of Double)
                Dim xsB As New List(Of Double), ysB As New List(Of Double)

                ' Tạo hai đa giác con A và B
                For i As Integer = 0 To firstHit.Item1
                    xsA.Add(cellXs(i)) : ysA.Add(cellYs(i))
                Next
                xsA.Add(firstHit.Item2) : ysA.Add(firstHit.Item3) : xsA.Add(lastHit.Item2) : ysA.Add(lastHit.Item3)
                For i As Integer = lastHit.Item1 + 1 To numPts - 1
                    xsA.Add(cellXs(i)) : ysA.Add(cellYs(i))
                Next

                xsB.Add(firstHit.Item2) : ysB.Add(firstHit.Item3)
                For i As Integer = firstHit.Item1 + 1 To lastHit.Item1
                    xsB.Add(cellXs(i)) : ysB.Add(cellYs(i))
                Next
                xsB.Add(lastHit.Item2) : ysB.Add(lastHit.Item3)

                If xsA.Count < 3 OrElse xsB.Count < 3 Then
                    splitCellsList.Add(parentCell) : Continue For
                End If

                ' Children copy the parent's storey, thickness and offset and add "_A" or "_B" to
                ' its Id.
                Dim halfA As New SlabCell With {
                    .Id = parentCell.Id & "_A", .StoryId = parentCell.StoryId, .BelowStoryId = parentCell.BelowStoryId,
                    .Thickness = parentCell.Thickness, .SlabOffset = parentCell.SlabOffset, .IsActive = True
                }
                halfA.PolyX.AddRange(xsA) : halfA.PolyY.AddRange(ysA)

                Dim halfB As New SlabCell With {
                    .Id = parentCell.Id & "_B", .StoryId = parentCell.StoryId, .BelowStoryId = parentCell.BelowStoryId,
                    .Thickness = parentCell.Thickness, .SlabOffset = parentCell.SlabOffset, .IsActive = True
                }
                halfB.PolyX.AddRange(xsB) : halfB.PolyY.AddRange(ysB)

                splitCellsList.Add(halfA)
                splitCellsList.Add(halfB)
            Next

            newCells = splitCellsList
        Next

        ' Split children take their parent's place in the list. Cells on other storeys and
        ' inactive cells keep their order.
        _slabCells.Cells.Clear()
        _slabCells.Cells.AddRange(newCells)
    End Sub

    ''' <summary>
    ''' Hàm hỗ trợ trích xuất toạ độ viền đa giác của Ô sàn dưới chuẩn global.
    ''' </summary>
    Private Function GetCellPolyCoords(cell As SlabCell, isX As Boolean) As List(Of Double)
        ' A cell without its own polygon gets the rectangle of the grid bay that starts at its axes
        ' AxisX1Id and AxisY1Id. Its corners are (x1,y1), (x2,y1), (x2,y2), (x1,y2).
        If cell.PolyX.Count < 3 Then
            ' Ô sàn chưa có đa giác: lấy toạ độ theo lưới trục
            Dim axX = _grid.AxesX.FirstOrDefault(Function(a) a.Id = cell.AxisX1Id)
            Dim axY = _grid.AxesY.FirstOrDefault(Function(a) a.Id = cell.AxisY1Id)
            If axX Is Nothing OrElse axY Is Nothing Then Return Nothing
            Dim indX As Integer = _grid.AxesX.IndexOf(axX), indY As Integer = _grid.AxesY.IndexOf(axY)
            ' The matched axis needs a next axis to close the bay; otherwise the cell gets no
            ' polygon and is left unsplit.
            If indX + 1 >= _grid.AxesX.Count OrElse indY + 1 >= _grid.AxesY.Count Then Return Nothing
            Dim x1 As Double = _grid.AxesX(indX).Coordinate, x2 As Double = _grid.AxesX(indX + 1).Coordinate
            Dim y1 As Double = _grid.AxesY(indY).Coordinate, y2 As Double = _grid.AxesY(indY + 1).Coordinate
            If isX Then Return New List(Of Double) From {x1, x2, x2, x1}
            Return New List(Of Double) From {y1, y1, y2, y2}
        End If
        Return If(isX, cell.PolyX, cell.PolyY)
    End Function

End Class
