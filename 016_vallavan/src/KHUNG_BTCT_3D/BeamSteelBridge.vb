Imports vallavan.molSYS_TYPE
Imports Microsoft.VisualBasic.Devices

Namespace KHUNG_BTCT_3D
''' <summary>
''' Cầu nối giữa Model.Member (đọc từ Excel) và molSYS_VAR (dùng bởi code thiết kế dầm).
''' 
''' LUỒNG:
'''   MemberCollection.Members (List(Of Member))
'''         → BeamSteelBridge.GetBeamGroups() → nhóm theo trục ngang / đường xiên
'''         → BeamSteelBridge.CreateDefaultFromSpans() → BeamDesignData mặc định
'''         → BeamSteelBridge.PopulateGlobals(data, config) → molSYS_VAR
''' </summary>
Public Module BeamSteelBridge

    ' =========================================================================
    '  1. NHẬN DIỆN DẦM — từ Member thành nhóm dầm liên tục
    ' =========================================================================

    '''  Tạo beam key từ Member.
    '''  - OBL_LINE:{storyId}:{angle}:{distPerp}  → dầm xiên gộp theo đường thẳng chung
    '''  - AxisIdPerp|StoryId     → dầm thẳng (2 nhịp cùng trục + cùng tầng → cùng key)
    '''  ĐẢM BẢO: nhịp A→B và B→A luôn cho KEY giống nhau
    Public Function GetBeamKey(m As Member) As String
        ' Ưu tiên 1: Ô trục gốc — UseAbsolutePos=False & AxisIdPerp có giá trị
        If Not m.UseAbsolutePos AndAlso Not String.IsNullOrEmpty(m.AxisIdPerp) Then
            ' The key holds only the perpendicular axis and the story. Spans on the same axis and
            ' story group together whatever their direction; the same axis on another story never
            ' does. A grid member with an empty AxisIdPerp falls through to the oblique key.
            Return m.AxisIdPerp & "|" & m.StoryId
        End If
        ' Ưu tiên 2: Dầm xiên (checkbox chọn tay hoặc tọa độ thực)
        Return GetOblLineKey(m)
    End Function

    '''  Nhom member xien theo duong thang chung.
    '''  Cung tang + cung goc nghieng (4 chu so) + cung khoang cach vuong goc → KEY.
    '''  Goc lam tron 4 chu so, khoang cach lam tron ve so nguyen.
    Private Function GetOblLineKey(m As Member) As String
        Dim dx As Double = m.PosX2 - m.PosX1
        Dim dy As Double = m.PosY2 - m.PosY1
        Dim len As Double = Math.Sqrt(dx * dx + dy * dy)
        ' A member shorter than 1 unit gets its own key, "OBL:" plus its Id, so it never merges
        ' with another member. GetBeamDisplayName strips this prefix back to the Id.
        If len < 1 Then Return "OBL:" & m.Id    ' Degenerate case

        ' Chuan hoa huong ve dx >= 0 (A->B va B->A cho cung key)
        If dx < -0.001 OrElse (Math.Abs(dx) < 0.001 AndAlso dy < 0) Then
            dx = -dx : dy = -dy   ' Doi dau
        End If

        Dim nx As Double = dx / Math.Sqrt(dx * dx + dy * dy)
        Dim ny As Double = dy / Math.Sqrt(dx * dx + dy * dy)
        Dim ang As Double = Math.Round(Math.Atan2(ny, nx), 4)      ' Lam tron 4 chu thap phan
        ' Signed perpendicular offset of the line from the origin, from the unit direction (nx,
        ' ny). Both endpoints lie on the line, so either one gives the same value. Example:
        ' (0,3000)→(4000,3000) gives nx=1, ny=0 and d = 0·0 − 3000·1 = −3000. The reversed member
        ' is flipped to the same direction first, so from (4000,3000) it gives 4000·0 − 3000·1 =
        ' −3000 too. Members share a key only when the rounded values are equal.
        Dim d As Double = Math.Round(m.PosX1 * ny - m.PosY1 * nx, 0)  ' Khoang cach vuong goc
        Return String.Format("OBL_LINE:{0}:{1}:{2}", m.StoryId, ang, d)
    End Function

    ' =========================================================================
    '  2. ĐẶT TÊN HIỂN THỊ — thực thể lõi, không phụ thuộc UI
    ' =========================================================================

    ''' Tạo nhãn hiển thị cho nhóm dầm.
    ''' Ưu tiên: tên trục trên mặt bằng → fallback AxisId. Xiên: OBL_LINE: → "Dầm xiên", OBL: → memberId.
    Public Function GetBeamDisplayName(ByVal beamKey As String,
                                       ByVal grid As GridSystem) As String
        ' Dầm xiên theo đường thẳng chung → hiển thị "Dầm xiên"
        If beamKey.StartsWith("OBL_LINE:") Then
            ' Every member on a shared oblique line gets this name here. GetBeamGroups later
            ' replaces it with the first→last member names.
            Return "Dầm xiên"   ' Đường thẳng chung gộp nhiều member → chung tên
        ElseIf beamKey.StartsWith("OBL:") Then
            ' The 4-character "OBL:" prefix is removed, leaving the member Id.
            Return beamKey.Substring(4)   ' key = "OBL:{memberId}" → memberId
        End If

        Dim parts = beamKey.Split("|"c)
        If parts.Length < 1 Then Return beamKey

        Dim axisId As String = parts(0)

        ' Tìm tên trục hiển thị
        Dim ay = grid.AxesY.FirstOrDefault(Function(a) a.Id = axisId)
        If ay IsNot Nothing Then Return ay.Name

        Dim ax = grid.AxesX.FirstOrDefault(Function(a) a.Id = axisId)
        If ax IsNot Nothing Then Return ax.Name

        Return axisId
    End Function

    ' =========================================================================
    '  3. NHÓM DẦM — từ List(Of Member) thành List(Of BeamGroupInfo)
    ' =========================================================================

    ''' Nhóm các Member thành các dầm liên tục theo BeamKey.
    Public Function GetBeamGroups(ByVal members As MemberCollection,
                                  ByVal grid As GridSystem) As List(Of BeamGroupInfo)
        Dim result As New List(Of BeamGroupInfo)
        Dim dict As New Dictionary(Of String, BeamGroupInfo)

        For Each m In members.Members
            ' Only active beam members are grouped; everything else is ignored.
            If m.Type <> MemberType.Beam OrElse Not m.IsActive Then Continue For

            Dim key As String = GetBeamKey(m)

            ' The dictionary finds the group for a key. The list keeps groups in the order their
            ' first member appears. AxisIdPerp and StoryId of the group come from that first
            ' member only.
            If Not dict.ContainsKey(key) Then
                ' Tên tầng
                Dim zAxis = grid.AxesZ.FirstOrDefault(Function(a) a.Id = m.StoryId)
                ' The story name falls back to StoryId when no Z axis has that id.
                Dim newInfo As New BeamGroupInfo With {
                    .BeamKey = key,
                    .AxisIdPerp = m.AxisIdPerp,
                    .StoryId = m.StoryId,
                    .TenTang = If(zAxis IsNot Nothing, zAxis.Name, m.StoryId),
                    .DisplayName = GetBeamDisplayName(key, grid)
                }
                dict(key) = newInfo
                result.Add(newInfo)
            End If

            dict(key).Spans.Add(m)
        Next

        ' Sắp xếp nhịp theo toạ độ dọc đường dầm
        For Each b In result
            If b.Spans.Count <= 1 Then Continue For
            If b.BeamKey.StartsWith("OBL_LINE:") Then
                ' Dầm xiên chung đường thẳng: chiếu toạ độ khớp lên vectơ chỉ phương
                Dim m0 = b.Spans(0)
                Dim udx As Double = m0.PosX2 - m0.PosX1
                Dim udy As Double = m0.PosY2 - m0.PosY1
                Dim ulen As Double = Math.Sqrt(udx * udx + udy * udy)
                If ulen > 0.001 Then
                    ' Sort by projecting each member's start point onto the first member's unit
                    ' direction. If the first member is shorter than 0.001, the input order is
                    ' kept.
                    b.Spans = b.Spans.OrderBy(Function(m) m.PosX1 * udx / ulen + m.PosY1 * udy / ulen).ToList()
                End If
            Else
                ' Dầm thẳng bình thường: theo toạ độ trục đầu nhịp.
                b.Spans = b.Spans.OrderBy(Function(m)
                                              If m.UseAbsolutePos Then Return m.PosX1
                                              Dim axX = grid.AxesX.FirstOrDefault(Function(a) a.Id = m.AxisIdStart)
                                              If axX Is Nothing Then
                                                  Dim axY = grid.AxesY.FirstOrDefault(Function(a) a.Id = m.AxisIdStart)
                                                  Return If(axY IsNot Nothing, axY.Coordinate, 0.0)
                                              End If
                                              Return axX.Coordinate
                                          End Function).ToList()
            End If
        Next

        ' DisplayName cho OBL_LINE: "Start → End" theo thứ tự ghép
        For Each b In result
            ' This runs after sorting, so "first→last" follows the sorted order. It replaces the
            ' shared "Dầm xiên" name that was set when the group was created.
            If Not b.BeamKey.StartsWith("OBL_LINE:") OrElse b.Spans.Count = 0 Then Continue For
            If b.Spans.Count = 1 Then
                b.DisplayName = b.Spans(0).Name
            Else
                b.DisplayName = b.Spans(0).Name & "→" & b.Spans(b.Spans.Count - 1).Name
            End If
        Next

        Return result
    End Function

    ''' Lấy danh sách Member của beamKey cho trục ngang cụ thể
    Public Function GetSpansForKey(ByVal members As MemberCollection,
                                   ByVal grid As GridSystem,
                                   ByVal beamKey As String) As List(Of Member)
        ' All groups are rebuilt on each call. An unknown key gives a new empty list; a known key
        ' gives the group's own sorted list.
        Dim groups As List(Of BeamGroupInfo) = GetBeamGroups(members, grid)
        Dim g As BeamGroupInfo = groups.FirstOrDefault(Function(x) x.BeamKey = beamKey)
        Return If(g IsNot Nothing, g.Spans, New List(Of Member))
    End Function

    ' =========================================================================
    '  4. DỮ LIỆU TỪ MEMBER — Tạo dữ liệu mặc định
    ' =========================================================================

    ''' Tạo BeamDesignData mặc định từ các Member của 1 dầm.
    ''' storyId dùng để dò EL tự động.
    Public Function CreateDefaultFromSpans(ByVal spans As List(Of Member),
                                           ByVal grid As GridSystem,
                                           ByVal displayName As String,
                                           Optional ByVal storyId As String = "") As BeamDesignData
        Dim data As New BeamDesignData()

        ' --- General Info ---
        data.General.Label = displayName
        data.General.Quantity = 1
        data.General.FullBeam = True

        ' --- Mỗi member → 1 nhịp ---
        For Each span In spans
            Dim sv As New BeamSpanVM()
            If span.UseAbsolutePos Then
                ' Tọa độ tuyệt đối (xiên hoặc chọn tay): chiều dài = khoảng cách Euclidean
                Dim dx = span.PosX2 - span.PosX1
                Dim dy = span.PosY2 - span.PosY1
                ' An absolute span's length is the straight distance rounded to a whole unit. For
                ' dx=3000 and dy=4000 it is 5000.
                sv.Length = CDec(Math.Round(Math.Sqrt(dx * dx + dy * dy), 0))
            Else
                ' Ô trục gốc bình thường: chiều dài = |coord_end - coord_start| (có thể 0 nếu cùng trục)
                sv.Length = CDec(GetSpanLength(span, grid))
            End If
            sv.Section.B = CDec(span.B)
            sv.Section.H = CDec(span.H)
            data.Spans.Add(sv)
            ' One empty sub-point list per span keeps SubPoints index-aligned with Spans.
            ' PopulateGlobals writes SubPoint_List(span, point) from that same index.
            data.SubPoints.Add(New List(Of BeamSubPointVM)) ' Không có sub-point mặc định
        Next

        ' --- Gối = nhịp + 1 ---
        Dim supportNum As Integer = spans.Count + 1
        For i As Integer = 0 To supportNum - 1
            Dim is_ As New BeamSupportVM()
            ' Every support, including the two ends, starts as type 1.
            is_.SupportType = 1 ' Giữa

            ' Gán B x H
            Dim sectionSize = GetSupportSize(i, spans, grid)
            is_.Section.B = CDec(sectionSize.Item1)
            is_.Section.H = CDec(sectionSize.Item2)
            data.Supports.Add(is_)
        Next

        ' --- Tự động gán cao độ (EL) dựa trên storyId ---
        If Not String.IsNullOrEmpty(storyId) Then
            Dim zAxis = grid.AxesZ.FirstOrDefault(Function(a) a.Id = storyId)
            ' The story id "Mái" falls back to the last entry of AxesZ when no Z axis has that id.
            ' Any other unmatched id leaves EL unset.
            If zAxis Is Nothing AndAlso storyId = "Mái" Then
                zAxis = grid.AxesZ.LastOrDefault
            End If
            If zAxis IsNot Nothing Then
                ' Z coordinates are in mm and EL is in m, so 3600 becomes 3.6.
                data.General.EL = CDec(zAxis.Coordinate / 1000)  ' Đổi mm ra m
            End If
        End If

        ' --- Axis Label ---
        data.General.AxisLabel = displayName
        data.General.AxisLabelEnable = True
        ' Support labels come only from grid-based beams, judged by the first span. Support 0
        ' takes span 0's start axis, support n (n = span count) takes the last span's end axis,
        ' and support i takes span i−1's end axis. With 2 spans that is start(0), end(0), end(1).
        ' An axis id not found in the grid gives an empty label that is still enabled.
        If spans.Count > 0 AndAlso Not spans(0).UseAbsolutePos Then
            For i As Integer = 0 To data.Supports.Count - 1
                Dim axisId As String = ""
                If i = 0 Then
                    axisId = spans(0).AxisIdStart
                ElseIf i = spans.Count Then
                    axisId = spans(spans.Count - 1).AxisIdEnd
                ElseIf i < spans.Count Then
                    axisId = spans(i - 1).AxisIdEnd
                End If
                If Not String.IsNullOrEmpty(axisId) Then
                    data.Supports(i).AxisLabel = GetAxisNameFromId(axisId, grid)
                    data.Supports(i).AxisLabelEnable = True
                End If
            Next
        End If

        Return data
    End Function

    ''' Chuyển axisId của Member thành tên trục hiển thị
    Public Function GetAxisNameFromId(ByVal axisId As String,
                                      ByVal grid As GridSystem) As String
        ' X axes are searched before Y axes here; GetBeamDisplayName searches Y first.
        Dim ax = grid.AxesX.FirstOrDefault(Function(a) a.Id = axisId)
        If ax IsNot Nothing Then Return ax.Name
        Dim ay = grid.AxesY.FirstOrDefault(Function(a) a.Id = axisId)
        If ay IsNot Nothing Then Return ay.Name
        Return ""
    End Function

    ''' Lấy toạ độ của 1 trục từ AxisId
    Private Function GetAxisCoord(ByVal axisId As String,
                                  ByVal grid As GridSystem) As Double
        Dim ax = grid.AxesX.FirstOrDefault(Function(a) a.Id = axisId)
        If ax IsNot Nothing Then Return ax.Coordinate
        Dim ay = grid.AxesY.FirstOrDefault(Function(a) a.Id = axisId)
        If ay IsNot Nothing Then Return ay.Coordinate
        ' 0 is returned when the id is in neither the X nor the Y axes.
        Return 0
    End Function

    ''' Tính chiều dài 1 nhịp từ Member
    Private Function GetSpanLength(ByVal m As Member,
                                   ByVal grid As GridSystem) As Double
        Dim coordStart As Double = GetAxisCoord(m.AxisIdStart, grid)
        Dim coordEnd As Double = GetAxisCoord(m.AxisIdEnd, grid)
        ' Both axes on the same line give 0. An id missing from the grid reads as coordinate 0, so
        ' the length becomes the other axis's coordinate.
        Return Math.Abs(coordEnd - coordStart)
    End Function

    ''' Lấy kích thước mặc định cho 1 gối.
    ''' Lấy AxisId của gối; kích thước mặc định 300 x 300.
    Private Function GetSupportSize(ByVal supportIdx As Integer,
                                    ByVal spans As List(Of Member),
                                    ByVal grid As GridSystem) As Tuple(Of Double, Double)
        Dim defaultSize As Double = 300
        Try
            Dim axisId As String
            If supportIdx = 0 Then
                axisId = spans(0).AxisIdStart
            ElseIf supportIdx = spans.Count Then
                axisId = spans(spans.Count - 1).AxisIdEnd
            Else
                axisId = spans(supportIdx - 1).AxisIdEnd
            End If
        Catch
        End Try
        Return Tuple.Create(defaultSize, defaultSize)
    End Function
    ' =========================================================================
    '  5. ĐẨY DỮ LIỆU LÊN GLOBALS — cầu nối UI → molSYS_VAR
    ' =========================================================================

    ''' Đẩy toàn bộ BeamDesignData + BeamDrawConfig vào molSYS_VAR.
    ''' GỌI SAU KHI User xác nhận, TRƯỚC KHI tạo bản vẽ thép.
    Public Sub PopulateGlobals(ByVal data As BeamDesignData,
                               ByVal config As BeamDrawConfig)
        ' --- 1. Registry Settings ---
        molSYS_VAR.SYS_Draw_Scale = config.DrawScale
        molSYS_VAR.SYS_CACH_TINH_NEO = config.CachTinhNeo
        molSYS_VAR.SYS_Bar_Lov_Top = config.LovTop
        molSYS_VAR.SYS_Bar_Lov_Bottom = config.LovBottom
        molSYS_VAR.SYS_Bar_Loc_Top = config.LocTop
        molSYS_VAR.SYS_Bar_Loc_Bottom = config.LocBottom
        molSYS_VAR.SYS_Bar_Lod_Top = config.LodTop
        molSYS_VAR.SYS_Bar_Lod_Bottom = config.LodBottom
        molSYS_VAR.SYS_Bar_Lo_Add = config.LoAdd
        molSYS_VAR.SYS_Bar_Div_Bottom = config.BarDivBottom
        molSYS_VAR.SYS_Bar_Div_Top_1 = config.BarDivTop1
        molSYS_VAR.SYS_Bar_Div_Top_2 = config.BarDivTop2
        molSYS_VAR.SYS_Bar_Div_Top_3 = config.BarDivTop3
        molSYS_VAR.SYS_TK_Chieu_dai_noi_chong = config.ChieuDaiNoiChong
        molSYS_VAR.SYS_TK_Tru_BT_San = config.TruBTSan

        ' --- 2. Typical bar info ---
        molSYS_VAR.SYS_Bar_Typical_Mid_H = config.TypicalMidH
        molSYS_VAR.SYS_Bar_Typical_Mid_Fi = config.TypicalMidFi
        molSYS_VAR.SYS_Bar_Typical_Mid_Len = config.TypicalMidLen
        molSYS_VAR.SYS_Bar_Typical_Mid_A = config.TypicalMidA
        molSYS_VAR.SYS_Bar_Typical_Mid_Stirrup_Fi = config.TypicalMidStirrupFi
        molSYS_VAR.SYS_Bar_Typical_Mid_Stirrup_A = config.TypicalMidStirrupA
        molSYS_VAR.SYS_Bar_Typical_Top_Fi = config.TypicalTopFi
        molSYS_VAR.SYS_Bar_Typical_Top_Len = config.TypicalTopLen

        ' --- 3. Stirrup & Hoop ---
        molSYS_VAR.SYS_STIRRUP_SUB_Fi = config.StirrupSubFi
        molSYS_VAR.SYS_STIRRUP_SUB_A = config.StirrupSubA
        molSYS_VAR.SYS_CONKE_Fi = config.ConkeFi
        molSYS_VAR.SYS_CONKE_A1 = config.ConkeA1
        molSYS_VAR.SYS_Hoop_Lenght_Min = config.HoopLengthMin
        molSYS_VAR.SYS_Hungbar_Leg = config.HungbarLeg

        ' --- 4. Cover & symbols ---
        molSYS_VAR.SYS_Bar_Ao = config.CoverAo
        ' Cover scaled by the drawing scale; SYS_Draw_Scale must already be assigned above. With
        ' CoverAo=25 and scale 100 the result is 100. Ao1 and Ao2 always get the same value.
        molSYS_VAR.SYS_Bar_Ao1 = config.CoverAo * CDec(molSYS_VAR.SYS_Draw_Scale) / 25
        molSYS_VAR.SYS_Bar_Ao2 = config.CoverAo * CDec(molSYS_VAR.SYS_Draw_Scale) / 25
        molSYS_VAR.SYS_MISC_ASymbol = config.ASymbol

        ' --- 5. Dim settings ---
        molSYS_VAR.SYS_Dim_Add_Bottom = config.DimAddBottom

        ' --- 6. Ghi chú thể dài (registry) ---
        My.Computer.Registry.SetValue(REGEDIT_MD, "ghi_chu_the_dai_dam", config.GhiChuTheDai)

        ' --- 7. Chống phình ---
        My.Computer.Registry.SetValue(REGEDIT_MD, "chong_phinh",
                                      If(config.ChongPhinh, "YES", "NO"))

        ' --- 8. General Info ---
        Dim General_Info As New Beam_General_Info
        General_Info.A_Label = data.General.Label
        General_Info.B_CODE = data.General.Code
        General_Info.C_Quantity = data.General.Quantity
        General_Info.D_EL = data.General.EL
        General_Info.E_Axis_Label.A_Axis_Label = data.General.AxisLabel
        General_Info.E_Axis_Label.B_Enable = data.General.AxisLabelEnable
        General_Info.F_Full_Beam = data.General.FullBeam
        molSYS_VAR.General_Info = General_Info

        ' Copy to Span_List
        molSYS_VAR.Span_Num = data.Spans.Count
        For i As Integer = 0 To data.Spans.Count - 1
            Dim src As BeamSpanVM = data.Spans(i)
            Dim dst As New Span_Info

            dst.A_Lenght = src.Length

            dst.B_Section.A_B = src.Section.B
            dst.B_Section.B_H = src.Section.H
            dst.B_Section.C_Dx = src.Section.Dx
            dst.B_Section.D_Dy = src.Section.Dy

            dst.C_Slab.A_Left.A_Enable = src.SlabLeft.Enable
            dst.C_Slab.A_Left.B_Hf = src.SlabLeft.Hf
            dst.C_Slab.A_Left.C_Cf = src.SlabLeft.Cf

            dst.C_Slab.B_Right.A_Enable = src.SlabRight.Enable
            dst.C_Slab.B_Right.B_Hf = src.SlabRight.Hf
            dst.C_Slab.B_Right.C_Cf = src.SlabRight.Cf

            dst.D_SubPoint_Num = src.SubPointNum
            ' A capacity id of 0 or less is stored as 1.
            dst.E_BarCapacity_ID = If(src.BarCapacityId > 0, src.BarCapacityId, 1)

            molSYS_VAR.Span_List(i + 1) = dst
        Next

        ' Copy to Support_List
        For i As Integer = 0 To data.Supports.Count - 1
            Dim src As BeamSupportVM = data.Supports(i)
            Dim dst As New Support_Info

            dst.A_Type = src.SupportType
            dst.B_Section.A_B = src.Section.B
            dst.B_Section.B_H = src.Section.H
            ' A Dx of 0 or less centres the support: B=300 gives Dx=150.
            dst.B_Section.C_Dx = If(src.Section.Dx > 0, src.Section.Dx, src.Section.B / 2)
            dst.B_Section.D_Dy = src.Section.Dy

            dst.C_Axis_Label.A_Axis_Label = src.AxisLabel
            dst.C_Axis_Label.B_Enable = src.AxisLabelEnable

            dst.D_Has_Stirrup_Typical = src.HasStirrupTypical
            dst.E_Stirrup_Typical_Num = src.StirrupTypicalNum

            ' Support_List is filled from index 0, unlike Span_List and the bar lists, which start
            ' at 1. Its count is not written here.
            molSYS_VAR.Support_List(i) = dst
        Next

        ' Copy to Rebar_List & Bar Lists
        For i As Integer = 0 To data.Rebars.Count - 1
            Dim src As BeamRebarVM = data.Rebars(i)
            Dim dst As New Beam_Rebar_Info

            dst.A_SNode.A_Top = MapRebarSerial(src.SNode.Top)
            dst.A_SNode.B_Bottom = MapRebarSerial(src.SNode.Bottom)

            dst.B_MNode.A_Top = MapRebarSerial(src.MNode.Top)
            dst.B_MNode.B_Bottom = MapRebarSerial(src.MNode.Bottom)

            dst.C_ENode.A_Top = MapRebarSerial(src.ENode.Top)
            dst.C_ENode.B_Bottom = MapRebarSerial(src.ENode.Bottom)

            molSYS_VAR.Rebar_List(i + 1) = dst ' Rebar_List indexing starts at 1
        Next

        ' Các mảng thép chính / gia cường / cấu tạo / đai chính
        molSYS_VAR.Bar_Main_Bottom_Num = data.BarsMainBottom.Count
        For i As Integer = 0 To data.BarsMainBottom.Count - 1
            molSYS_VAR.Bar_Main_Bottom_List(i + 1) = MapBarMain(data.BarsMainBottom(i))
        Next

        molSYS_VAR.Bar_Add_Bottom_Num = data.BarsAddBottom.Count
        For i As Integer = 0 To data.BarsAddBottom.Count - 1
            molSYS_VAR.Bar_Add_Bottom_List(i + 1) = MapBarAdd(data.BarsAddBottom(i))
        Next

        molSYS_VAR.Bar_Main_Top_Num = data.BarsMainTop.Count
        For i As Integer = 0 To data.BarsMainTop.Count - 1
            molSYS_VAR.Bar_Main_Top_List(i + 1) = MapBarMain(data.BarsMainTop(i))
        Next

        molSYS_VAR.Bar_Add_Top_Num = data.BarsAddTop.Count
        For i As Integer = 0 To data.BarsAddTop.Count - 1
            molSYS_VAR.Bar_Add_Top_List(i + 1) = MapBarAdd(data.BarsAddTop(i))
        Next

        For i As Integer = 0 To data.Stirrups.Count - 1
            molSYS_VAR.Stirrup_List(i + 1) = MapStirrup(data.Stirrups(i))
        Next

        ' Copy to SubPoint_List
        For i As Integer = 0 To data.SubPoints.Count - 1
            Dim subsInSpan = data.SubPoints(i)
            For j As Integer = 0 To subsInSpan.Count - 1
                Dim src As BeamSubPointVM = subsInSpan(j)
                Dim dst As New SubPoint_Info

                dst.A_Type = src.SubType
                dst.B_X = src.X
                dst.C_Section.A_B = src.Section.B
                dst.C_Section.B_H = src.Section.H
                dst.C_Section.C_Dx = src.Section.Dx
                dst.C_Section.D_Dy = src.Section.Dy
                dst.D_Has_Typical = src.HasTypical
                dst.E_Typical_Type = src.TypicalType
                dst.F_Bar_Num = src.BarNum
                dst.G_Bar_Fi = src.BarFi

                ' SubPoint_List in molSYS_VAR is SubPoint_List(i, j) and Index starts at 1
                molSYS_VAR.SubPoint_List(i + 1, j + 1) = dst
            Next
        Next

        ' Copy to Bar_Typical_Mid_List
        molSYS_VAR.Bar_Typical_Mid_Num = data.BarsTypicalMid.Count
        For i As Integer = 0 To data.BarsTypicalMid.Count - 1
            Dim src As BeamBarTypicalMidVM = data.BarsTypicalMid(i)
            Dim dst As New Bar_Typical_Mid_Info

            dst.A_Bar_Label = src.BarLabel
            dst.B_Stirrup_Label = src.StirrupLabel
            dst.C_Layer_Quantity = src.LayerQuantity
            dst.D_SNode = src.SNode
            dst.E_ENode = src.ENode
            dst.F_Shape = MapShape(src.Shape)

            molSYS_VAR.Bar_Typical_Mid_List(i + 1) = dst
        Next

        ' Copy to Hungbar_List
        molSYS_VAR.Hungbar_Num = data.Hungbars.Count
        For i As Integer = 0 To data.Hungbars.Count - 1
            molSYS_VAR.Hungbar_List(i + 1) = MapBarMain(data.Hungbars(i))
        Next

        ' Copy to CONKE_List
        For i As Integer = 0 To data.Conkes.Count - 1
            molSYS_VAR.CONKE_List(i + 1) = MapConkeSpan(data.Conkes(i))
        Next

        ' Copy Total Info
        ' Note: Nhiều giá trị trong Total Info được lấy từ Nhịp 1 hoặc tổng hợp
        If data.Spans.Count > 0 Then
            ' Total info is written only when there is at least one span. B_L is the sum of all
            ' span lengths, e.g. 5000 + 3000 gives 8000. Section and slab come from span 1.
            ' BarCapacity is read back from Span_List(1), so the span copy above must run first.
            Dim firstSpan = data.Spans(0)
            ' Tính tổng chiều dài dầm
            molSYS_VAR.Beam_Section_Total_Info.B_L = data.Spans.Sum(Function(s) s.Length)

            ' Section mặc định lấy nhịp 1
            molSYS_VAR.Beam_Section_Total_Info.C_Section.A_B = firstSpan.Section.B
            molSYS_VAR.Beam_Section_Total_Info.C_Section.B_H = firstSpan.Section.H
            molSYS_VAR.Beam_Section_Total_Info.C_Section.C_Dx = firstSpan.Section.Dx

            ' Slab mặc định lấy nhịp 1
            molSYS_VAR.Beam_Section_Total_Info.D_Slab.A_Left.A_Enable = firstSpan.SlabLeft.Enable
            molSYS_VAR.Beam_Section_Total_Info.D_Slab.A_Left.B_Hf = firstSpan.SlabLeft.Hf
            molSYS_VAR.Beam_Section_Total_Info.D_Slab.A_Left.C_Cf = firstSpan.SlabLeft.Cf
            molSYS_VAR.Beam_Section_Total_Info.D_Slab.B_Right.A_Enable = firstSpan.SlabRight.Enable
            molSYS_VAR.Beam_Section_Total_Info.D_Slab.B_Right.B_Hf = firstSpan.SlabRight.Hf
            molSYS_VAR.Beam_Section_Total_Info.D_Slab.B_Right.C_Cf = firstSpan.SlabRight.Cf

            ' Copy BarCapacity từ nhịp 1 lên Total Info
            molSYS_VAR.Beam_Section_Total_Info.Q_BarCapacity_ID = molSYS_VAR.Span_List(1).E_BarCapacity_ID
        End If

        ' Thép tổng hợp từ các mảng thép (mang tính sơ bộ)
        ' Lấy thép tiêu biểu (nối suốt - SNode=0, ENode=Span_Num) cho phần Total Info
        Dim repBottomMain = data.BarsMainBottom.FirstOrDefault(Function(b) b.SNode = 0 AndAlso b.ENode = data.Spans.Count)
        ' A through bar is one with SNode=0 and ENode equal to the span count. When there is none,
        ' the first bar in the list is used. With an empty list the existing total-info values are
        ' left as they were.
        If repBottomMain Is Nothing Then repBottomMain = data.BarsMainBottom.FirstOrDefault()
        If repBottomMain IsNot Nothing Then
            molSYS_VAR.Beam_Section_Total_Info.F_Bar_Main_Bottom.B_Fi = repBottomMain.Fi
            molSYS_VAR.Beam_Section_Total_Info.F_Bar_Main_Bottom.C_Quantity = repBottomMain.Quantity
        End If

        Dim repTopMain = data.BarsMainTop.FirstOrDefault(Function(b) b.SNode = 0 AndAlso b.ENode = data.Spans.Count)
        If repTopMain Is Nothing Then repTopMain = data.BarsMainTop.FirstOrDefault()
        If repTopMain IsNot Nothing Then
            molSYS_VAR.Beam_Section_Total_Info.E_Bar_Main_Top.B_Fi = repTopMain.Fi
            molSYS_VAR.Beam_Section_Total_Info.E_Bar_Main_Top.C_Quantity = repTopMain.Quantity
        End If

        ' Add top MIDDLE
        Dim repTopAddM = data.BarsAddTop.FirstOrDefault(Function(b) b.Loc = 1)
        If repTopAddM IsNot Nothing Then
            molSYS_VAR.Beam_Section_Total_Info.G_Bar_Add_Top_M.B_Fi = repTopAddM.Fi
            molSYS_VAR.Beam_Section_Total_Info.G_Bar_Add_Top_M.C_Quantity = repTopAddM.Quantity
        Else
            ' With no top add bar at Loc 1, only the quantity is set to 0; the previous Fi stays.
            molSYS_VAR.Beam_Section_Total_Info.G_Bar_Add_Top_M.C_Quantity = 0
        End If
        Dim repTopAddK = data.BarsAddTop.FirstOrDefault(Function(b) b.Loc = 2)
        If repTopAddK IsNot Nothing Then
            molSYS_VAR.Beam_Section_Total_Info.H_Bar_Add_Top_K.B_Fi = repTopAddK.Fi
            molSYS_VAR.Beam_Section_Total_Info.H_Bar_Add_Top_K.C_Quantity = repTopAddK.Quantity
        Else
            molSYS_VAR.Beam_Section_Total_Info.H_Bar_Add_Top_K.C_Quantity = 0
        End If

        ' Add bot
        Dim repBotAddK = data.BarsAddBottom.FirstOrDefault(Function(b) b.Loc = 2)
        ' Only Loc 2 is read for bottom add bars.
        If repBotAddK IsNot Nothing Then
            molSYS_VAR.Beam_Section_Total_Info.I_Bar_Add_Bottom_K.B_Fi = repBotAddK.Fi
            molSYS_VAR.Beam_Section_Total_Info.I_Bar_Add_Bottom_K.C_Quantity = repBotAddK.Quantity
        Else
            molSYS_VAR.Beam_Section_Total_Info.I_Bar_Add_Bottom_K.C_Quantity = 0
        End If

        ' Thép đai mặc định dùng cho nhịp 1
        If data.Stirrups.Count > 0 Then
            Dim firstStirrup = data.Stirrups(0)
            ' Unlike MapStirrup, A1 is copied without a default. A2 falls back to A1, and a type
            ' id of 0 or less becomes 5.
            molSYS_VAR.Beam_Section_Total_Info.M_Stirrup.B_Fi = firstStirrup.Fi
            molSYS_VAR.Beam_Section_Total_Info.M_Stirrup.D_A1 = firstStirrup.A1
            molSYS_VAR.Beam_Section_Total_Info.M_Stirrup.E_A2 = If(firstStirrup.A2 > 0, firstStirrup.A2, firstStirrup.A1)
            molSYS_VAR.Beam_Section_Total_Info.M_Stirrup.F_Type_ID = If(firstStirrup.TypeId > 0, firstStirrup.TypeId, 5)
        End If
    End Sub

    ''' <summary>
    ''' Field-by-field copy with no defaults; it is used for every bar, stirrup and sub-shape.
    ''' </summary>
    Private Function MapShape(vm As BeamBarShape) As Bar_Shape_Info
        Return New Bar_Shape_Info With {
            .A_Type = vm.ShapeType,
            .B_X1 = vm.X1,
            .C_X2 = vm.X2,
            .D_Y1 = vm.Y1,
            .E_Y2 = vm.Y2,
            .F_Y3 = vm.Y3,
            .G_Xt1 = vm.Xt1,
            .H_Xt2 = vm.Xt2,
            .I_L1 = vm.L1,
            .J_L2 = vm.L2
        }
    End Function

    Private Function MapBarMain(vm As BeamBarMainVM) As Bar_Main_Info
        Return New Bar_Main_Info With {
            .A_Label = vm.Label,
            .B_Fi = vm.Fi,
            .C_Quantity = vm.Quantity,
            .D_SNode = vm.SNode,
            .E_ENode = vm.ENode,
            .F_Shape = MapShape(vm.Shape)
        }
    End Function

    Private Function MapBarAdd(vm As BeamBarAddVM) As Bar_Add_Info
        Return New Bar_Add_Info With {
            .A_Label = vm.Label,
            .B_Fi = vm.Fi,
            .C_Quantity = vm.Quantity,
            .D_Loc = vm.Loc,
            .E_SNode = vm.SNode,
            .F_SType = vm.SType,
            .G_ENode = vm.ENode,
            .H_EType = vm.EType,
            .I_Shape = MapShape(vm.Shape)
        }
    End Function

    ''' <summary>
    ''' Defaults for unset values: Fi 8, distribution type 2 unless it is 1 or 2, A1 150. A2 falls
    ''' back to A1 and then to 200. A type id of 0 or less becomes 5.
    ''' </summary>
    Private Function MapStirrup(vm As BeamStirrupVM) As Stirrup_Info
        Return New Stirrup_Info With {
            .A_Label = vm.Label,
            .B_Fi = If(vm.Fi > 0, vm.Fi, 8),
            .C_Distr_Type = If(vm.DistrType = 1 OrElse vm.DistrType = 2, vm.DistrType, 2),
            .D_A1 = If(vm.A1 > 0, vm.A1, 150),
            .E_A2 = If(vm.A2 > 0, vm.A2, If(vm.A1 > 0, vm.A1, 200)),
            .F_Type_ID = If(vm.TypeId > 0, vm.TypeId, 5),
            .G_Shape = MapShape(vm.Shape),
            .H_Sub_Label = vm.SubLabel,
            .I_Sub_Shape = MapShape(vm.SubShape)
        }
    End Function

    Private Function MapRebarSerial(vm As BeamRebarSerialVM) As Rebar_Serial_Info
        Return New Rebar_Serial_Info With {
            .A_n = vm.N,
            .B_i = vm.I,
            .C_m = vm.M,
            .D_j = vm.J,
            .E_k = vm.K,
            .F_t = vm.T,
            .G_k3 = vm.K3,
            .H_t3 = vm.T3
        }
    End Function

    Private Function MapConkeSpan(vm As BeamConkeSpanVM) As CONKE_Span_Serial_Info
        Return New CONKE_Span_Serial_Info With {
            .A_SNode = MapConkeSection(vm.SNode),
            .B_MNode = MapConkeSection(vm.MNode),
            .C_ENode = MapConkeSection(vm.ENode)
        }
    End Function

    Private Function MapConkeSection(vm As BeamConkeSectionVM) As CONKE_Section_Serial_Info
        Return New CONKE_Section_Serial_Info With {
            .A_Top = MapConkeInfo(vm.Top),
            .B_Top2 = MapConkeInfo(vm.Top2),
            .C_Bottom = MapConkeInfo(vm.Bottom),
            .D_Bottom2 = MapConkeInfo(vm.Bottom2)
        }
    End Function

    Private Function MapConkeInfo(vm As BeamConkeInfoVM) As CONKE_Info
        Return New CONKE_Info With {
            .A_Label = vm.Label,
            .B_Status = vm.Status,
            .C_Fi = vm.Fi,
            .D_A1 = vm.A1,
            .E_L1 = vm.L1
        }
    End Function
End Module

    ''' Thông tin nhóm dầm — kết quả của GetBeamGroups()
    Public Class BeamGroupInfo
        ''' Key định danh dầm
        ''' Thẳng: AxisIdPerp|StoryId  Xiên: OBL_LINE:{storyId}:{angle}:{distPerp}
        Public Property BeamKey As String             ' "A0|Mái" / "OBL_LINE:Mái:1.234:5"
        ''' <summary>
        ''' Taken from the first member added to the group.
        ''' </summary>
        Public Property AxisIdPerp As String          ' Trục vuông góc của nhịp đầu tiên
        Public Property StoryId As String
        Public Property TenTang As String
        Public Property DisplayName As String         ' Tên trục, hoặc "Start→End" với dầm xiên
        ''' <summary>
        ''' Filled in order of appearance, then sorted along the beam by GetBeamGroups.
        ''' </summary>
        Public Property Spans As New List(Of Member)
    End Class

End Namespace
