Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports vallavan.KHUNG_BTCT_3D.mdl_setup_vallavan
Imports vallavan.Mat_Bang_Dam
Namespace KHUNG_BTCT_3D
    Module ExportColumnsModule
        Public Sub DrawColumns(storyId As String, members As MemberCollection, grid As GridSystem,
                               origin As Point3d, sc As Double,
                               dimBid As ObjectId, tr As Transaction, btr As BlockTableRecord,
                               Optional colToDamBot As Boolean = False, Optional drawDim As Boolean = True)
            Dim hatchIds As New ObjectIdCollection()
            Dim gap = 500 * ExportHelper.GetSF(sc)
            ' Tìm chiều cao giữa 2 dầm
            Dim thisAxis = grid.AxesZ.FirstOrDefault(Function(a) a.Id = storyId)
            ' For an unknown storyId the index points at the last axis, so nextId becomes "Mái".
            ' storyHeight then stays 0.
            Dim idxAxis = If(thisAxis IsNot Nothing, grid.AxesZ.IndexOf(thisAxis), grid.AxesZ.Count - 1)
            ' nextId: id của tầng cao hơn, dùng để lọc dầm (mem.StoryId = nextId)
            Dim nextId = If(idxAxis + 1 < grid.AxesZ.Count, grid.AxesZ(idxAxis + 1).Id, "Mái")
            ' The tallest active beam of the storey above, or of "Mái" when this is the top
            ' storey. It is 0 when there are none.
            Dim maxBeamH = members.Members.Where(Function(m) m.StoryId = nextId AndAlso m.Type = MemberType.Beam AndAlso m.IsActive).Select(Function(m) m.H).DefaultIfEmpty(0.0).Max()
            Dim storyHeight = 0.0
            If thisAxis IsNot Nothing Then
                ' colToDamBot=True  -> chiều cao đến mặt dưới dầm (cột cross-story khi vẽ tầng dưới)
                ' colToDamBot=False -> chiều cao đến đỉnh sàn (bình thường)
                storyHeight = If(colToDamBot, thisAxis.StoryHeight - maxBeamH, thisAxis.StoryHeight - thisAxis.SlabThickness)
                storyHeight = Math.Max(0, storyHeight)
            End If

            ' Track tên cột tự động theo tầng (theo thứ tự)
            Dim colCounters As New Dictionary(Of String, Integer)
            ' Ánh xạ ID tầng -> Số hiển thị
            Dim colIdToNumber = grid.AxesZ.ToDictionary(Function(a) a.Id, Function(a) a.Name.TrimStart("T"c))

            For Each mem In members.Members
                ' Bỏ qua nếu được đánh dấu X
                If Not mem.IsActive Then Continue For
                If mem.Type <> MemberType.Column Then Continue For
                If mem.StoryId <> storyId Then Continue For
                ' Chỉ vẽ nếu kích thước hợp lệ
                If mem.B < 1 OrElse mem.H < 1 Then Continue For
                Dim found = GetColumnPos(mem, grid, origin)
                ' Quan trọng: Bỏ qua nếu không tìm thấy trục giao (vị trí không xác định)
                If Not found.HasValue Then Continue For
                Dim pos = found.Value
                Dim w = mem.H
                Dim h = mem.B
                Dim ofX = mem.OffsetB1y
                Dim ofY = mem.OffsetB1
                ' Nếu UseAbsolutePos và offset = 0 -> offset mặc định là nửa kích thước
                Dim effectiveOfY = If(mem.UseAbsolutePos AndAlso ofX <= 0, w / 2.0, ofX)
                Dim effectiveOfX = If(mem.UseAbsolutePos AndAlso ofY <= 0, h / 2.0, ofY)
                Dim xMin = pos.X - effectiveOfY
                Dim yMin = pos.Y - effectiveOfX
                Dim xMax = xMin + w
                Dim yMax = yMin + h
                Dim colPl = Mat_Bang_Dam.Curves.FromExtents(New Point3d(xMin, yMin, 0), New Point3d(xMax, yMax, 0))
                SetLayer(colPl, LA_BT) : colPl.Closed = True
                ' Đánh số cột nếu chưa có (tự động theo thứ tự)
                Dim colName = mem.Name
                ' Unlike beams, columns are auto-named only when grid lines exist; there is no
                ' roof exception. An example name is "C3-1".
                If colName = "" AndAlso grid.GridLines.Count > 0 Then
                    Dim prefixStr = If(colIdToNumber.ContainsKey(mem.StoryId), colIdToNumber(mem.StoryId), mem.StoryId)
                    If Not colCounters.ContainsKey(mem.StoryId) Then colCounters(mem.StoryId) = 0
                    colCounters(mem.StoryId) += 1
                    colName = "C" & prefixStr & "-" & colCounters(mem.StoryId)
                End If
                Dim info As New ColumnInfor
                info.Name = colName
                info.B = w : info.H = h : info.Left = effectiveOfY : info.Bottom = effectiveOfX
                info.Position = pos : info.Height = storyHeight
                info.Prefix = "C" : info.Circle = False : info.Save(colPl)
                btr.AppendEntity(colPl) : tr.AddNewlyCreatedDBObject(colPl, True)
                ' The hatch needs the polyline's ObjectId, so the polyline must be appended first.
                Dim hat = AddHatchs.NewHatch(colPl.ObjectId, tr, btr, "SOLID", 256, 1, 0)
                SetLayer(hat, LA_KHAC) : AddXdata(hat, "MIVELIA.VHH.HAT", colPl.ObjectId)
                hatchIds.Add(hat.ObjectId)

                ' Thêm multileader hiển thị tên cột
                Dim colCenter = New Point3d((xMin + xMax) / 2, (yMin + yMax) / 2, 0)
                ' The leader offset of 500 is not scaled by sc.
                Dim mls = Mat_Bang_Dam.AddColumnItems.NewLeader(colCenter, New Point3d(colCenter.X - 500, colCenter.Y + 500, 0), colName, colPl.ObjectId)
                mls.ToDatabase(tr, btr)

                ' Thêm DIM phương X (cách cột theo trục X)
                If drawDim Then
                    Dim colXDimPl = New Point3d(pos.X, yMin, 0)
                    Dim pl_mid = New Point3d((xMin + xMax) / 2, yMin - gap, 0)
                    AddSplitDim(0, New Point3d(xMin, yMin, 0), colXDimPl, New Point3d(xMax, yMin, 0), pl_mid, colPl.ObjectId, dimBid, tr, btr)

                    ' Thêm Dim cách cột theo phương Y
                    Dim colYDimPl = New Point3d(xMax, pos.Y, 0)
                    Dim pl_mid2 = New Point3d(xMax + gap, (yMin + yMax) / 2, 0)
                    AddSplitDim(Math.PI / 2, New Point3d(xMax, yMin, 0), colYDimPl, New Point3d(xMax, yMax, 0), pl_mid2, colPl.ObjectId, dimBid, tr, btr)
                End If

            Next
            ' Hatches are sent to the bottom after the loop so that outlines, leaders and
            ' dimensions stay visible.
            If hatchIds.Count > 0 Then DrawOrders.MoveToBottom(hatchIds)
        End Sub
        ''' <summary>
        ''' Splits one edge at prj into two dimensions on a shared line. A segment of 1 unit or less
        ''' is skipped, so a column whose edge sits on the axis gets one dimension.
        ''' </summary>
        Private Sub AddSplitDim(rotation As Double, p1 As Point3d, prj As Point3d, p2 As Point3d, dimLinePt As Point3d, colId As ObjectId, dimBid As ObjectId, tr As Transaction, btr As BlockTableRecord)
            If p1.DistanceTo(prj) > 1 Then
                Dim dimP1 As New RotatedDimension(rotation, p1, prj, dimLinePt, "", dimBid)
                SetLayer(dimP1, LA_DIM)
                AddXdata(dimP1, "MIVELIA.VHH.COL.DIM", colId, prj)
                btr.AppendEntity(dimP1) : tr.AddNewlyCreatedDBObject(dimP1, True)
            End If
            If prj.DistanceTo(p2) > 1 Then
                Dim dimP2 As New RotatedDimension(rotation, prj, p2, dimLinePt, "", dimBid)
                SetLayer(dimP2, LA_DIM)
                AddXdata(dimP2, "MIVELIA.VHH.COL.DIM", colId, prj)
                btr.AppendEntity(dimP2) : tr.AddNewlyCreatedDBObject(dimP2, True)
            End If
        End Sub
        ''' <summary>
        ''' AxisIdStart is looked up among the X axes and AxisIdEnd among the Y axes. A missing axis
        ''' returns Nothing, and the caller skips the member.
        ''' </summary>
        Private Function GetColumnPos(mem As Member, grid As GridSystem, origin As Point3d) As Point3d?
            If mem.UseAbsolutePos Then
                Return ExportHelper.ToAcadObl(mem.PosX1, mem.PosY1, origin)
            Else
                Dim axX = grid.AxesX.FirstOrDefault(Function(ga) ga.Id = mem.AxisIdStart)
                Dim axY = grid.AxesY.FirstOrDefault(Function(ga) ga.Id = mem.AxisIdEnd)
                If axX Is Nothing OrElse axY Is Nothing Then Return Nothing
                Return ExportHelper.ToAcad(axY.Coordinate, axX.Coordinate, origin)
            End If
        End Function


    End Module
End Namespace
