Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports vallavan.KHUNG_BTCT_3D.mdl_setup_vallavan
Imports vallavan.Mat_Bang_Dam

Namespace KHUNG_BTCT_3D
    Module ExportBeamsModule
        Public Sub DrawBeams(storyId As String, members As MemberCollection, grid As GridSystem,
                             origin As Point3d, sc As Double,
                             dimBid As ObjectId, tr As Transaction, btr As BlockTableRecord,
                             drawnIds As List(Of ObjectId), Optional freehandIds As List(Of ObjectId) = Nothing)
            ' Track tên dầm tự động theo tầng
            Dim beamCounters As New Dictionary(Of String, Integer)
            ' Ánh xạ ID tầng -> Số hiển thị
            Dim colIdToNumber = grid.AxesZ.ToDictionary(Function(a) a.Id, Function(a) a.Name.TrimStart("T"c))

            ' Chiều dày sàn của tầng dưới, lưu vào Xdata của DIM
            Dim thisAxis = grid.AxesZ.FirstOrDefault(Function(a) a.Id = storyId)
            ' Slab thickness is taken from the storey below. The lowest storey uses its own axis,
            ' an unknown storyId uses the last axis, and no axes at all gives 0.
            Dim _prevAxis As GridAxis
            If thisAxis IsNot Nothing Then
                Dim _idx = grid.AxesZ.IndexOf(thisAxis)
                _prevAxis = If(_idx > 0, grid.AxesZ(_idx - 1), thisAxis)
            Else
                _prevAxis = If(grid.AxesZ.Count > 0, grid.AxesZ.Last, Nothing)
            End If
            Dim _slabH = If(_prevAxis IsNot Nothing, _prevAxis.SlabThickness, 0.0)

            For Each mem In members.Members
                ' Bỏ qua nếu được đánh dấu X
                If Not mem.IsActive Then Continue For
                If mem.Type <> MemberType.Beam Then Continue For
                If mem.StoryId <> storyId Then Continue For
                ' Chỉ vẽ nếu kích thước hợp lệ
                If mem.B < 1 OrElse mem.H < 1 Then Continue For

                Dim p1 As Point3d
                Dim p2 As Point3d
                Dim rotation = 0.0

                If mem.UseAbsolutePos Then
                    ' === Freehand Beam: tọa độ thực ===
                    p1 = ExportHelper.ToAcadObl(mem.PosX1, mem.PosY1, origin)
                    p2 = ExportHelper.ToAcadObl(mem.PosX2, mem.PosY2, origin)
                    rotation = Math.Atan2(p2.Y - p1.Y, p2.X - p1.X)
                Else
                    ' === Structured Beam: tìm điểm đầu/cuối từ lưới ===
                    Dim hasPoints = GetBeamEndpoints(mem, grid, origin, p1, p2, rotation)
                    If Not hasPoints Then Continue For
                End If

                ' Beams shorter than 10 units are dropped before numbering, so they never use up
                ' an auto-number.
                If p1.DistanceTo(p2) < 10 Then Continue For ' Dầm quá ngắn là có lỗi

                ' === Điểm đặt Leader (Giữa dầm) ===
                Dim dimInsPt = New Point3d((p1.X + p2.X) / 2, (p1.Y + p2.Y) / 2, 0)

                ' === Tùy chọn: Đánh số dầm ===
                Dim beamName = mem.Name
                ' Auto-numbering runs only for unnamed beams, and only when grid lines exist or
                ' the storey is "Mái". The counter is per storey and follows the order of Members.
                ' For example, the axis "T3" gives prefix "3", so the second unnamed beam becomes
                ' "D3-2". On the roof it would be "DM-2". A storey id with no axis is used as the
                ' prefix unchanged.
                If beamName = "" AndAlso (grid.GridLines.Count > 0 OrElse mem.StoryId = "Mái") Then
                    Dim prefixStr = If(mem.StoryId = "Mái", "M", If(colIdToNumber.ContainsKey(mem.StoryId), colIdToNumber(mem.StoryId), mem.StoryId))
                    If Not beamCounters.ContainsKey(mem.StoryId) Then beamCounters(mem.StoryId) = 0
                    beamCounters(mem.StoryId) += 1
                    beamName = "D" & prefixStr & "-" & beamCounters(mem.StoryId)
                End If

                ' ToString("0") rounds the sizes. A named beam gives "D3-2-(220x400)", and an
                ' unnamed one gives just "(220x400)".
                Dim beamText = $"{If(beamName = "", "", $"{beamName}-")}({mem.B.ToString("0")}x{mem.H.ToString("0")})"
                Dim [dim] As New RotatedDimension(rotation, p1, p2, dimInsPt, beamText, dimBid)
                SetLayer([dim], LA_DIM)
                ' Both dimension lines and both extension lines are hidden, so only the beam label
                ' text shows.
                [dim].Dimsd1 = True : [dim].Dimsd2 = True : [dim].Dimse1 = True : [dim].Dimse2 = True

                ' Nới rộng Dimgap theo offset1
                Dim _off1 = mem.OffsetB1
                ' The text gap must clear the part of the beam beyond the offset. For example,
                ' with B=220, OffsetB1=100 and Dimtsz=0, the span is 120, so the gap is at least
                ' 170.
                Dim _span1 = mem.B - _off1 + 0.5 * [dim].Dimtsz * [dim].Dimscale
                [dim].Dimgap = Math.Max([dim].Dimgap, _span1 + 50.0)
                AddXdata([dim], "MIVELIA.MBD.BEA", beamName, mem.B, mem.H, _off1, mem.OffsetB1y, dimInsPt, _slabH)
                btr.AppendEntity([dim]) : tr.AddNewlyCreatedDBObject([dim], True)

                ' Tạo 2 đường line norlazo quanh dầm
                Dim offsetF = mem.OffsetB1
                ' The outline totals B in width: B - OffsetB1 lies on the perpendicular side and
                ' OffsetB1 lies on the opposite side of the axis p1-p2.
                Dim offsetB = mem.B - offsetF
                Dim dirToEnd As Vector3d = p1.GetVectorTo(p2).GetNormal()
                Dim perpVector = dirToEnd.RotateBy(Math.PI / 2, Vector3d.ZAxis)
                ' For a vertical beam the perpendicular is forced to point +X, so OffsetB1 always
                ' falls on the left side whatever the direction from p1 to p2.
                If Math.Abs(perpVector.Y) < 0.00001 AndAlso perpVector.X < 0 Then perpVector = -perpVector
                Dim line1 As New Line(p1 + perpVector * offsetB, p2 + perpVector * offsetB) : SetLayer(line1, LA_BT)
                ' The outline lines point back to the dimension by its handle. The dimension is
                ' appended first because its handle is only assigned by AppendEntity.
                AddXdata(line1, "MIVELIA.MBD.BEA.MIA", [dim].Handle)
                btr.AppendEntity(line1) : tr.AddNewlyCreatedDBObject(line1, True)

                Dim line2 As New Line(p1 - perpVector * offsetF, p2 - perpVector * offsetF) : SetLayer(line2, LA_BT)
                AddXdata(line2, "MIVELIA.MBD.BEA.MIA", [dim].Handle)
                btr.AppendEntity(line2) : tr.AddNewlyCreatedDBObject(line2, True)
                ' Lưu ID vào đúng danh sách tương ứng
                Dim targetList = If(mem.UseAbsolutePos AndAlso freehandIds IsNot Nothing, freehandIds, drawnIds)
                targetList.Add([dim].ObjectId)
                targetList.Add(line1.ObjectId) : targetList.Add(line2.ObjectId)
                ' Vẽ đường tim cho dầm tự do
                If mem.UseAbsolutePos Then
                    ExportGridLinesModule.DrawFreehandBeamAxis(p1, p2, beamName, sc, tr, btr)
                End If

            Next
        End Sub
        ''' <summary>
        ''' Returns False, with zero outputs, when AxisIdPerp is in neither axis set or the start or
        ''' end axis is missing. An id found in both sets is treated as a Y axis.
        ''' </summary>
        Private Function GetBeamEndpoints(mem As Member, grid As GridSystem,
                                      origin As Point3d,
                                      ByRef p1 As Point3d, ByRef p2 As Point3d, ByRef rotation As Double) As Boolean
            p1 = Point3d.Origin : p2 = Point3d.Origin : rotation = 0.0

            ' Xác định phương dầm theo trục vuông góc (AxisIdPerp)
            Dim isBeamAlongY = grid.AxesY.Any(Function(a) a.Id = mem.AxisIdPerp)
            Dim isBeamAlongX = grid.AxesX.Any(Function(a) a.Id = mem.AxisIdPerp)

            If isBeamAlongY Then
                ' Dầm nằm trên trục Y cố định (AxisIdPerp), quét giữa 2 trục X (Start - End)
                Dim axisY As GridAxis = grid.AxesY.FirstOrDefault(Function(a) a.Id = mem.AxisIdPerp)
                Dim axisX1 As GridAxis = grid.AxesX.FirstOrDefault(Function(a) a.Id = mem.AxisIdStart)
                Dim axisX2 As GridAxis = grid.AxesX.FirstOrDefault(Function(a) a.Id = mem.AxisIdEnd)
                If axisY Is Nothing OrElse axisX1 Is Nothing OrElse axisX2 Is Nothing Then Return False
                ' p1 = trên trục Y PerpY, trục X axisX1 | p2 = trên trục Y PerpY, trục X axisX2
                p1 = ExportHelper.ToAcad(axisY.Coordinate, axisX1.Coordinate, origin)
                p2 = ExportHelper.ToAcad(axisY.Coordinate, axisX2.Coordinate, origin)
                rotation = Math.PI / 2
            ElseIf isBeamAlongX Then
                ' Dầm nằm trên trục X cố định (AxisIdPerp), quét giữa 2 trục Y (Start - End)
                Dim axisXPerp As GridAxis = grid.AxesX.FirstOrDefault(Function(a) a.Id = mem.AxisIdPerp)
                Dim axisYStart = grid.AxesY.FirstOrDefault(Function(a) a.Id = mem.AxisIdStart)
                Dim axisYEnd = grid.AxesY.FirstOrDefault(Function(a) a.Id = mem.AxisIdEnd)
                If axisXPerp Is Nothing OrElse axisYStart Is Nothing OrElse axisYEnd Is Nothing Then Return False
                ' p1 = trên trục X PerpX, trục Y axisYStart | p2 = trên trục X PerpX, trục Y axisYEnd
                p1 = ExportHelper.ToAcad(axisYStart.Coordinate, axisXPerp.Coordinate, origin)
                p2 = ExportHelper.ToAcad(axisYEnd.Coordinate, axisXPerp.Coordinate, origin)
                rotation = 0
            Else
                Return False
            End If

            ' Dầm ngang: p1 bên trái p2; dầm đứng: p1 bên dưới p2, nếu không thì hoán đổi
            If (rotation < 0.01 AndAlso p1.X > p2.X) OrElse (rotation > 1 AndAlso p1.Y > p2.Y) Then
                Dim temp = p1 : p1 = p2 : p2 = temp
            End If
            Return True
        End Function

    End Module
End Namespace
