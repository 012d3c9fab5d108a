' Builds the structural model of a reinforced-concrete frame from its grid. One routine turns the
' crossings of X-type and Y-type grid lines into columns, beams and slab panels for every story.
' Another routine splits those panels wherever a user-drawn beam crosses them. Both routines read
' geometry from _grid and work on the shared collections _members.Members and _slabCells.Cells.
' The generator gives all of its beams Ids starting with "BGL_", and the splitter skips beams with
' that prefix, so only the other beams cut panels. GetCellPolyCoords supplies each panel's outline
' to the splitter.
Option Strict On
Option Explicit On

Imports System.Windows.Controls
Imports System.Windows.Shapes
Imports System.Windows
Imports System.Windows.Threading
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Runtime

Partial Public Class KHUNG_BTCT_3D_WPF
    Inherits System.Windows.Window

#Region "Trường private bổ sung"

    ''' <summary>
    ''' Toolbar buttons for new, open, save and save-as; WithEvents lets handler methods bind to
    ''' their events with a Handles clause.
    ''' </summary>
    Friend WithEvents ts_New As System.Windows.Controls.Button
    Friend WithEvents ts_Open As System.Windows.Controls.Button
    Friend WithEvents ts_Save As System.Windows.Controls.Button
    Friend WithEvents ts_SaveAs As System.Windows.Controls.Button

#End Region

#Region "Tự Động Tạo Cấu Kiện Từ Lưới Trục"
    ''' <summary>
    ''' Works in three passes: it pairs each distinct X-type line with each distinct Y-type line to
    ''' find usable crossings, adds columns and beams per story, then adds a four-cornered slab
    ''' panel per bay. Results are appended to the existing collections and nothing is removed. With
    ''' 3 X lines and 2 Y lines that all cross, each story gets 6 columns, 3 beams along Y, 4 along
    ''' X and 2 slab panels.
    ''' </summary>
    Private Sub AutoGenerateMembersFromGridLines()

        ' ══════════════════════════════════════════════════════════════════
        ' A. LẤY DANH SÁCH TRỤC X VÀ Y TỪ _grid (KHÔNG dựa vào cache polygon)
        ' ══════════════════════════════════════════════════════════════════
        Dim xGridLines = _grid.GridLines.Where(Function(g) g.IsXType).OrderBy(Function(g) g.Position) _
                         .GroupBy(Function(g) g.Position) _
                         .Select(Function(grp) grp.First()).ToList()
        ' Lines are sorted by Position, and duplicates at the same Position collapse to the first
        ' one, so neighbouring indices are neighbouring distinct axes.
        Dim yGridLines = _grid.GridLines.Where(Function(g) Not g.IsXType).OrderBy(Function(g) g.Position) _
                         .GroupBy(Function(g) g.Position) _
                         .Select(Function(grp) grp.First()).ToList()
        ' At least two distinct lines are needed in each direction to form a bay; otherwise
        ' nothing is generated.
        If xGridLines.Count < 2 OrElse yGridLines.Count < 2 Then Return

        Dim nTruX = xGridLines.Count
        Dim nTruY = yGridLines.Count

        ' ══════════════════════════════════════════════════════════════════
        ' B. TÍNH GIAO ĐIỂM CỦA TỪNG CẶP TRỤC X-Y
        ' ══════════════════════════════════════════════════════════════════
        Dim hasIntersect(nTruX - 1, nTruY - 1) As Boolean
        ' The arrays are indexed [X line, Y line]. Coordinates are stored even where no valid
        ' crossing exists, so every later read is guarded by hasIntersect.
        Dim intX(nTruX - 1, nTruY - 1) As Double
        Dim intY(nTruX - 1, nTruY - 1) As Double

        ' The bounding box of all line endpoints, widened on each side by 10% of its larger span,
        ' is the window a crossing must fall in. For example, spans of 0..20000 in X and 0..12000
        ' in Y give ext = 2000, so a crossing at x = 23000 is rejected.
        Dim xMin = _grid.GridLines.Min(Function(g) Math.Min(g.X1, g.X2))
        Dim xMax = _grid.GridLines.Max(Function(g) Math.Max(g.X1, g.X2))
        Dim yMin = _grid.GridLines.Min(Function(g) Math.Min(g.Y1, g.Y2))
        Dim yMax = _grid.GridLines.Max(Function(g) Math.Max(g.Y1, g.Y2))
        Dim ext = Math.Max(xMax - xMin, yMax - yMin) * 0.1

        For ix = 0 To nTruX - 1
            For iy = 0 To nTruY - 1
                Dim gX = xGridLines(ix)
                Dim gY = yGridLines(iy)
                Dim xi As Double, yi As Double
                Dim ok = LineIntersect2D(gX.X1, gX.Y1, gX.X2, gX.Y2,
                                         gY.X1, gY.Y1, gY.X2, gY.Y2,
                                         xi, yi, False, 0.05)
                ' A crossing reported by LineIntersect2D is still dropped when it lands outside
                ' that window, so lines meeting far from the drawn grid produce no members.
                If ok Then ok = xi >= xMin - ext AndAlso xi <= xMax + ext AndAlso
                                     yi >= yMin - ext AndAlso yi <= yMax + ext
                hasIntersect(ix, iy) = ok
                intX(ix, iy) = xi
                intY(ix, iy) = yi
            Next
        Next

        ' Chuyển toạ độ sang hệ cục bộ
        Dim x0 = xGridLines(0).Position
        Dim y0 = yGridLines(0).Position
        ' Crossings become relative to the first X line's Position and the first Y line's
        ' Position. With x0 = 5000, a crossing at 8000 is stored as 3000.
        For ix = 0 To nTruX - 1
            For iy = 0 To nTruY - 1
                intX(ix, iy) -= x0
                intY(ix, iy) -= y0
            Next
        Next

        ' Each AxesZ entry is treated as a story base level, and one pass of columns, beams and
        ' slabs is made for each.
        Dim nTang = _grid.AxesZ.Count

        ' ══════════════════════════════════════════════════════════════════
        ' C. TẠO CỘT + DẦM cho từng tầng
        ' ══════════════════════════════════════════════════════════════════
        For tang = 0 To nTang - 1
            Dim storyBase = _grid.AxesZ(tang)
            ' storyTop is the Id of the next level, or "Mái" for the last level. Beams and slabs
            ' are tagged with it, while columns keep the base level Id.
            Dim storyTop = If(tang + 1 < nTang, _grid.AxesZ(tang + 1).Id, "Mái")
            ' Leading T characters are stripped, so a level named "T3" gives column names "C3-1",
            ' "C3-2" and beam names "D3-…".
            Dim storySuffix = storyBase.Name.TrimStart("T"c)

            ' ── Cột ──
            Dim colCount = 0
            For ix = 0 To nTruX - 1
                For iy = 0 To nTruY - 1
                    If Not hasIntersect(ix, iy) Then Continue For
                    ' The column section comes from the story, not from the grid lines; the
                    ' offsets are half of B and half of H.
                    Dim B = storyBase.SectionB : Dim H = storyBase.SectionH
                    colCount += 1
                    ' The Id combines the story with both grid indices, so it is unique per story
                    ' and crossing. colCount restarts at each story.
                    _members.Members.Add(New KHUNG_BTCT_3D.Member With {
                        .Id = "C_" & storyBase.Id & "_GL" & ix & "_GL" & iy,
                        .Type = KHUNG_BTCT_3D.MemberType.Column,
                        .Name = "C" & storySuffix & "-" & colCount,
                        .B = B, .H = H,
                        .OffsetB1 = B / 2, .OffsetB1y = H / 2,
                        .StoryId = storyBase.Id,
                        .UseAbsolutePos = True,
                        .PosX1 = intX(ix, iy), .PosY1 = intY(ix, iy),
                        .IsActive = True
                    })
                Next
            Next

            ' ── Dầm dọc theo Y ──
            Dim beamCount = 0
            For ix = 0 To nTruX - 1
                Dim gX = xGridLines(ix)
                ' Beams on an X-type line take their section from that line, falling back to 300 x
                ' 500 when a dimension is zero or negative.
                Dim bB = If(gX.SectionB > 0, gX.SectionB, 300.0)
                Dim bH = If(gX.SectionH > 0, gX.SectionH, 500.0)
                For iy = 0 To nTruY - 2
                    ' A beam spans consecutive Y indices on one X line and is skipped if either
                    ' end lacks a valid crossing, so gaps in the grid leave gaps in the beams.
                    If Not hasIntersect(ix, iy) OrElse Not hasIntersect(ix, iy + 1) Then Continue For
                    beamCount += 1
                    ' These Ids read BGL_<storyTop>_X<ix>_Y<iy>. The other direction appends a
                    ' trailing "y", which keeps the two sets apart for the same indices.
                    _members.Members.Add(New KHUNG_BTCT_3D.Member With {
                        .Id = "BGL_" & storyTop & "_X" & ix & "_Y" & iy,
                        .Type = KHUNG_BTCT_3D.MemberType.Beam,
                        .Name = "D" & storySuffix & "-" & beamCount,
                        .B = bB, .H = bH, .OffsetB1 = bB / 2,
                        .StoryId = storyTop,
                        .UseAbsolutePos = True,
                        .PosX1 = intX(ix, iy), .PosY1 = intY(ix, iy),
                        .PosX2 = intX(ix, iy + 1), .PosY2 = intY(ix, iy + 1),
                        .IsActive = True
                    })
                Next
            Next

            ' ── Dầm dọc theo X ──
            For iy = 0 To nTruY - 1
                Dim gY = yGridLines(iy)
                Dim bB = If(gY.SectionB > 0, gY.SectionB, 300.0)
                Dim bH = If(gY.SectionH > 0, gY.SectionH, 500.0)
                For ix = 0 To nTruX - 2
                    If Not hasIntersect(ix, iy) OrElse Not hasIntersect(ix + 1, iy) Then Continue For
                    ' beamCount is not reset between the two directions. With 3 beams above, the
                    ' first beam here is named D…-4.
                    beamCount += 1
                    _members.Members.Add(New KHUNG_BTCT_3D.Member With {
                        .Id = "BGL_" & storyTop & "_X" & ix & "_Y" & iy & "y",
                        .Type = KHUNG_BTCT_3D.MemberType.Beam,
                        .Name = "D" & storySuffix & "-" & beamCount,
                        .B = bB, .H = bH, .OffsetB1 = bB / 2,
                        .StoryId = storyTop,
                        .UseAbsolutePos = True,
                        .PosX1 = intX(ix, iy), .PosY1 = intY(ix, iy),
                        .PosX2 = intX(ix + 1, iy), .PosY2 = intY(ix + 1, iy),
                        .IsActive = True
                    })
                Next
            Next
        Next

        ' ══════════════════════════════════════════════════════════════════
        ' D. TẠO SÀN TỪ MẮT LƯỚI
        ' ══════════════════════════════════════════════════════════════════
        For tang = 0 To nTang - 1
            Dim storyBase = _grid.AxesZ(tang)
            Dim storyTop = If(tang + 1 < nTang, _grid.AxesZ(tang + 1).Id, "Mái")
            ' Slab thickness falls back to 100 when the story value is zero or negative.
            Dim tSan = If(storyBase.SlabThickness > 0, storyBase.SlabThickness, 100)

            For ix = 0 To nTruX - 2
                For iy = 0 To nTruY - 2
                    ' A bay becomes a slab only when all four of its corner crossings are valid.
                    If Not hasIntersect(ix, iy) OrElse
                   Not hasIntersect(ix, iy + 1) OrElse
                       Not hasIntersect(ix + 1, iy + 1) OrElse Not hasIntersect(ix + 1, iy) Then Continue For
                    Dim newSlabCell As New KHUNG_BTCT_3D.SlabCell With {
                        .Id = "SL_" & storyTop & "_GL" & ix & "_GL" & iy,
                        .StoryId = storyTop, .BelowStoryId = storyBase.Id,
                        .Thickness = tSan, .SlabOffset = storyBase.SlabOffset, .IsActive = True
                    }
                    ' Corners are listed as (ix,iy), (ix,iy+1), (ix+1,iy+1), (ix+1,iy), in the
                    ' same order in PolyX and PolyY. The splitter treats consecutive entries as
                    ' edges, with the last entry joining back to the first.
                    newSlabCell.PolyX.AddRange(New Double() {intX(ix, iy), intX(ix, iy + 1), intX(ix + 1, iy + 1), intX(ix + 1, iy)})
                    newSlabCell.PolyY.AddRange(New Double() {intY(ix, iy), intY(ix, iy + 1), intY(ix + 1, iy + 1), intY(ix + 1, iy)})
                    _slabCells.Cells.Add(newSlabCell)
                Next
            Next
        Next

    End Sub

#End Region

#Region "Tự Động Phân Đoạn Sàn Theo Dầm Freehand"

    ''' <summary>
    ''' Phân đoạn ô sàn theo dầm freehand gợi ý.
    ''' Thuật toán:
    '''   1. Với mỗi dầm freehand có thể gợi ý cắt sàn
    '''   2. Tìm ô sàn (SlabCell) mà tim dầm đi qua
    '''   3. Kiểm tra dầm thực sự cắt ở giữa ô (trừ các đầu chạm)
    '''   4. Cắt ô CHÍNH XÁC theo đoạn thẳng dầm (dùng giao điểm toạ độ)
    '''   5. Ghi đè _slabCells.Cells
    ''' </summary>
    Private Sub SubdivideSlabsByFreehandBeams()

        ' Cutting lines are active absolute-position beams with positive width and length over 10
        ' whose Id does not start with BGL_. A null Id counts as empty.
        Dim beams = _members.Members.Where(Function(m) _
            m.IsActive AndAlso
            m.Type = KHUNG_BTCT_3D.MemberType.Beam AndAlso
            m.UseAbsolutePos AndAlso
            m.B > 0 AndAlso
            Not If(m.Id, "").StartsWith("BGL_", System.StringComparison.Ordinal) AndAlso
            Math.Sqrt((m.PosX2 - m.PosX1) ^ 2 + (m.PosY2 - m.PosY1) ^ 2) > 10
        ).ToList()

        If beams.Count = 0 Then Return

        ' ── 2. Bắt đầu từ danh sách ô sàn hiện tại ─────────────────────────
        Dim currentCells As New List(Of KHUNG_BTCT_3D.SlabCell)(_slabCells.Cells)

        ' Beams are applied in sequence, each to the previous beam's output, so a panel cut twice
        ' can yield pieces with Ids such as X_A_B.
        For Each beam In beams
            Dim newCells As New List(Of KHUNG_BTCT_3D.SlabCell)()

            For Each cell In currentCells
                ' Bỏ qua nếu khác tầng hoặc ô không hoạt động
                If cell.StoryId <> beam.StoryId OrElse Not cell.IsActive Then
                    ' A beam only cuts active panels whose StoryId equals its own; all other cells
                    ' pass through unchanged.
                    newCells.Add(cell)
                    Continue For
                End If

                ' ── 3. Lấy toạ độ đa giác ô sàn ────────────────────────────
                Dim cellPX = GetCellPolyCoords(cell, isX:=True)
                Dim cellPY = GetCellPolyCoords(cell, isX:=False)

                ' Only the X list is checked here. A null or degenerate outline leaves the cell
                ' untouched.
                If cellPX Is Nothing OrElse cellPX.Count < 3 Then
                    newCells.Add(cell)
                    Continue For
                End If

                ' ── 4. Tìm TOÀN BỘ giao điểm của đường thẳng mở dầm vs biên ô ──
                Dim nodes As New List(Of Tuple(Of Integer, Double, Double))()
                Dim n As Integer = cellPX.Count

                For i As Integer = 0 To n - 1
                    ' Edge i runs from vertex i to vertex j, and j wraps to 0 on the last edge.
                    ' Each node records i so the outline can be rebuilt around it.
                    Dim j = (i + 1) Mod n
                    Dim ix As Double = 0, iy As Double = 0
                    If LineIntersect2D(beam.PosX1, beam.PosY1, beam.PosX2, beam.PosY2,
                                       cellPX(i), cellPY(i), cellPX(j), cellPY(j),
                                       ix, iy, True, 0.001) Then
                        ' A point already recorded within 0.0001 is skipped, so a beam passing
                        ' exactly through a vertex, which touches two edges, counts only once.
                        If nodes.Any(Function(nd) Math.Abs(nd.Item2 - ix) < 0.0001 AndAlso
                               Math.Abs(nd.Item3 - iy) < 0.0001) Then Continue For
                        nodes.Add(Tuple.Create(i, ix, iy))
                    End If
                Next

                ' Ô không bị cắt (dầm quá ngắn hoặc cách xa ô, hoặc chỉ đè sượt góc)
                If nodes.Count < 2 Then
                    newCells.Add(cell)
                    Continue For
                End If

                ' Lấy đoạn giao tạo vết cắt an toàn
                Dim startNode = nodes(0)
                ' Only the first and last crossings in edge order are used; any crossings between
                ' them are ignored.
                Dim endNode = nodes(nodes.Count - 1)

                ' Two crossings on one edge would give a zero-area cut, so the cell is kept.
                If startNode.Item1 = endNode.Item1 Then
                    newCells.Add(cell) ' Bỏ qua nếu cả hai đầu cùng chạm 1 cạnh
                    Continue For
                End If

                ' ── 5. Tạo đa giác A (endNode -> startNode) ────────────────
                Dim polyA_X As New List(Of Double)
                Dim polyA_Y As New List(Of Double)
                ' Take a square with vertices 0(0,0), 1(0,10), 2(10,10), 3(10,0), cut along x = 5
                ' with hits on edge 1 at (5,10) and edge 3 at (5,0). Polygon A takes vertices
                ' 0..1, then (5,10) and (5,0), then the vertices after 3 (there are none). That
                ' gives the left half.
                For i As Integer = 0 To startNode.Item1
                    polyA_X.Add(cellPX(i)) : polyA_Y.Add(cellPY(i))
                Next
                polyA_X.Add(startNode.Item2) : polyA_Y.Add(startNode.Item3)
                polyA_X.Add(endNode.Item2) : polyA_Y.Add(endNode.Item3)
                For i As Integer = (endNode.Item1 + 1) To (n - 1)
                    polyA_X.Add(cellPX(i)) : polyA_Y.Add(cellPY(i))
                Next

                ' ── 6. Tạo đa giác B (startNode -> endNode) ────────────
                Dim polyB_X As New List(Of Double)
                Dim polyB_Y As New List(Of Double)
                ' Polygon B walks the other way: the start crossing, vertices startNode+1 through
                ' endNode, then the end crossing. In the example that is (5,10), (10,10), (10,0),
                ' (5,0), the right half.
                polyB_X.Add(startNode.Item2) : polyB_Y.Add(startNode.Item3)
                For i As Integer = (startNode.Item1 + 1) To endNode.Item1
                    polyB_X.Add(cellPX(i)) : polyB_Y.Add(cellPY(i))
                Next
                polyB_X.Add(endNode.Item2) : polyB_Y.Add(endNode.Item3)

                ' ── 7. Xác thực an toàn hình học ──────────────────────
                If polyA_X.Count < 3 OrElse polyB_X.Count < 3 Then
                    ' Fewer than three points cannot form a panel, so the original cell is kept
                    ' instead.
                    newCells.Add(cell)
                    Continue For
                End If

                ' ── 8. Xuất ra danh sách Output ──────────────────────────
                Dim cellA As New KHUNG_BTCT_3D.SlabCell With {
                    .Id = cell.Id & "_A",
                    .StoryId = cell.StoryId,
                    .BelowStoryId = cell.BelowStoryId,
                    .Thickness = cell.Thickness,
                    .SlabOffset = cell.SlabOffset,
                    .IsActive = True
                }
                ' The pieces copy story, thickness and offset from the parent and store their own
                ' outline. Later cuts therefore read that polygon through GetCellPolyCoords.
                cellA.PolyX.AddRange(polyA_X)
                cellA.PolyY.AddRange(polyA_Y)

                Dim cellB As New KHUNG_BTCT_3D.SlabCell With {
                    .Id = cell.Id & "_B",
                    .StoryId = cell.StoryId,
                    .BelowStoryId = cell.BelowStoryId,
                    .Thickness = cell.Thickness,
                    .SlabOffset = cell.SlabOffset,
                    .IsActive = True
                }
                cellB.PolyX.AddRange(polyB_X)
                cellB.PolyY.AddRange(polyB_Y)

                ' The parent is replaced by its two pieces in the working list.
                newCells.Add(cellA)
                newCells.Add(cellB)
            Next

            ' Ghi đè lại current list cho dầm kế tiếp theo thứ tự
            currentCells = newCells
        Next

        ' The collection is rebuilt from the working list. Uncut cells are the same objects as
        ' before, and cut cells are replaced by new ones.
        _slabCells.Cells.Clear()
        _slabCells.Cells.AddRange(currentCells)
    End Sub

    ''' <summary>Lấy toạ độ đa giác X hoặc Y của ô sàn từ PolyX/Y hoặc từ lưới trục.</summary>
    Private Function GetCellPolyCoords(cell As KHUNG_BTCT_3D.SlabCell, isX As Boolean) As List(Of Double)
        ' Ưu tiên lưu tĩnh từ SlabCell (tự động tạo)
        If cell.PolyX.Count >= 3 Then Return If(isX, cell.PolyX, cell.PolyY)

        ' Dự phòng: nhân từ Lưới (nếu sàn vẽ thủ công)
        Dim axX1 = _grid.AxesX.FirstOrDefault(Function(a) a.Id = cell.AxesXStart)
        ' This fallback runs for cells with fewer than three stored X coordinates. The panel is
        ' taken as the rectangle between its start axes, found by Id, and the next axis in AxesX
        ' and AxesY.
        Dim axY1 = _grid.AxesY.FirstOrDefault(Function(a) a.Id = cell.AxesYStart)
        If axX1 Is Nothing OrElse axY1 Is Nothing Then Return Nothing

        Dim iX1 = _grid.AxesX.IndexOf(axX1)
        Dim iY1 = _grid.AxesY.IndexOf(axY1)
        ' Nothing is returned when a start axis is missing or is the last one, since no next axis
        ' closes the bay.
        If iX1 + 1 >= _grid.AxesX.Count OrElse iY1 + 1 >= _grid.AxesY.Count Then Return Nothing

        Dim x1 = _grid.AxesX(iX1).Coordinate
        Dim x2 = _grid.AxesX(iX1 + 1).Coordinate
        Dim y1 = _grid.AxesY(iY1).Coordinate
        Dim y2 = _grid.AxesY(iY1 + 1).Coordinate

        If isX Then
            ' Read together, the two lists give the corners (x1,y1), (x2,y1), (x2,y2), (x1,y2) in
            ' order.
            Return New List(Of Double) From {x1, x2, x2, x1}
        Else
            Return New List(Of Double) From {y1, y1, y2, y2}
        End If
    End Function
#End Region

End Class
