Imports Autodesk.AutoCAD.Geometry
Imports vallavan.DuToan

Namespace BE_NUOC_3D
    ''' <summary>
    ''' The 3D water tank's quantities (BE_NUOC_3D_WPF's "Xuất khối lượng" button): formwork, concrete and steel of the
    ''' walls, base and lid, taken off the tank model and shown as the frame's KL_Main_3D shows its own. The tank
    ''' files name no estimate items, so each part takes the frame's items for its kind: walls as columns (57
    ''' formwork, 58 concrete, 59 steel), the base as footings (21, 23, 22), the lid as slabs (67, 68, 69).
    ''' The model is in mm; quantities are in m, steel in kg as the frame's steel rows.
    ''' </summary>
    Friend Module KL_Main_Be3D
        Private Class Dong
            Public Ten, DienGiai As String
            Public KL As Double
            Public Cot As List(Of String)
        End Class

        Private Const F3 As String = "0.###"

        ''' <summary>Entry point: the table, shown modeless in KL_du_anWPF so the drawing stays usable.</summary>
        Friend Sub TinhVaHienThi(grid As TankGridSystem)
            Try
                Dim listcv = TinhKhoiLuong(grid)
                KHUNG_BTCT_3D.KL_Main_3D.HienThi(listcv, "Tổng giá trị bể nước: " & mdll_TKL.TinhTongCong(listcv).ToString("#,###") & " VNĐ")
            Catch ex As Exception
                System.Windows.MessageBox.Show("Lỗi tính khối lượng: " & ex.Message,
                                "BE_NUOC_3D", System.Windows.MessageBoxButton.OK, System.Windows.MessageBoxImage.Error)
            End Try
        End Sub

        ''' <summary>The table's rows (row 0 the header), priced by KL_Main_3D.TaiDonGiaDemo.</summary>
        Friend Function TinhKhoiLuong(grid As TankGridSystem) As List(Of List(Of String))
            Dim dkl = KHUNG_BTCT_3D.KL_Main_3D.TaiDonGiaDemo()
            Dim lm = dkl.Select(Function(x) x.MaHieu).ToList, lt = dkl.Select(Function(x) x.TenCongViec).ToList
            Dim ldv = dkl.Select(Function(x) x.DonVi).ToList, ld = dkl.Select(Function(x) x.DonGia).ToList

            Dim listcv As New List(Of List(Of String)) From {New List(Of String) From {
                "STT", "Mã hiệu", "Nội dung công việc", "Đơn vị", "Khối lượng", "Đơn giá", "Thành tiền",
                "Tên", "Số lượng", "Dài", "Rộng", "Cao"}}
            Dim stt As Integer = 1
            Dim them = Sub(idx As Integer, dongs As List(Of Dong))
                           If dongs.Count = 0 OrElse dkl.Count <= idx Then Return
                           mdll_TKL.ThemHangMuc(listcv, stt, idx, idx, lm, lt, ldv, ld, dkl, dongs,
                                                Function(d) d.Ten, Function(d) d.DienGiai, Function(d) d.KL, Function(d) d.Cot, "BỂ NƯỚC")
                       End Sub

            ' ---- Vách ----
            Dim vk As New List(Of Dong), bt As New List(Of Dong), thep As New List(Of Dong)
            Dim matVach As Double = 0   ' plan area of every wall (m2): no lid formwork under it
            For Each huong In {"X", "Y"}
                Dim perp = If(huong = "X", grid.AxesY, grid.AxesX)
                For Each ax In If(huong = "X", grid.AxesX, grid.AxesY)
                    For Each seg In grid.GetWallSegments(huong, ax.Id)
                        Dim wd As WallDesignData = Nothing
                        grid.WallDesigns.TryGetValue(huong & "_" & ax.Id & "_" & seg.StartId & "_" & seg.EndId, wd)
                        Dim i1 = perp.FindIndex(Function(a) a.Id = seg.StartId), i2 = perp.FindIndex(Function(a) a.Id = seg.EndId)
                        ' X walls run through the joints to the outer faces of the Y walls at their ends; Y walls stop
                        ' at the faces of the X walls they meet, so no joint is counted twice.
                        Dim L = seg.Length + (perp(i1).SectionB + perp(i2).SectionB) / 2
                        If huong = "Y" Then L -= perp.Skip(i1).Take(i2 - i1 + 1).Sum(Function(a) a.SectionB)
                        Dim B = If(wd Is Nothing, ax.SectionB, wd.B_THANH_V)
                        Dim H = If(wd Is Nothing, grid.TankHeight - grid.DefaultBaseThickness - If(grid.HasLid, grid.DefaultLidThickness, 0),
                                   wd.CDD_V - wd.H_DAY_V - If(wd.cH_NAP_V, wd.H_NAP_V, 0))
                        L *= 0.001 : B *= 0.001 : H *= 0.001
                        matVach += L * B
                        If wd IsNot Nothing AndAlso wd.VatLieu = "Gạch" Then Continue For
                        Dim ten = If(wd IsNot Nothing, wd.Ten_V, "Tường T" & ax.Id & If(seg.TotalSegCount > 1, "-" & seg.SegIndex, ""))
                        Dim lo = If(wd Is Nothing, 0, wd.WallOpenings.Sum(Function(o) o.Width * o.Height) * 0.000001)
                        Dim tru = If(lo > 0, "-" & lo.ToString(F3), "")
                        Dim cot = New List(Of String) From {ten, "1", L.ToString(F3), B.ToString(F3), H.ToString(F3)}
                        vk.Add(New Dong With {.Ten = ten, .DienGiai = $"2×({L.ToString(F3)}×{H.ToString(F3)}{tru})", .KL = 2 * (L * H - lo), .Cot = cot})
                        bt.Add(New Dong With {.Ten = ten, .DienGiai = $"({L.ToString(F3)}×{H.ToString(F3)}{tru})×{B.ToString(F3)}", .KL = (L * H - lo) * B, .Cot = cot})
                        If wd IsNot Nothing AndAlso wd.IsDesigned Then thep.Add(New Dong With {.Ten = ten, .DienGiai = "bảng thép vách", .KL = ThepVach(wd, grid), .Cot = cot})
                    Next
                Next
            Next
            them(57, vk) : them(58, bt) : them(59, thep)

            ' ---- Đáy, nắp ----
            For Each loai In {SlabBeType.Base, SlabBeType.Lid}
                If loai = SlabBeType.Lid AndAlso Not grid.HasLid Then Continue For
                Dim laDay = loai = SlabBeType.Base
                Dim ten = If(laDay, "Đáy bể", "Nắp bể")
                Dim t = 0.001 * If(laDay, grid.DefaultBaseThickness, grid.DefaultLidThickness)
                Dim chuVi As Double
                Dim S = DienTichBan(grid, loai, chuVi)
                Dim lo = If(laDay, 0, grid.LidOpenings.Sum(Function(o) o.Width * o.Height) * 0.000001)
                Dim tru = If(lo > 0, "-" & lo.ToString(F3), "")
                Dim cot = New List(Of String) From {ten, "1", S.ToString(F3), "", t.ToString(F3)}
                ' Formwork: the slab's edges; the lid adds its underside less its openings and the walls it rests on.
                Dim dVk = New Dong With {.Ten = ten, .DienGiai = $"{chuVi.ToString(F3)}×{t.ToString(F3)}", .KL = chuVi * t, .Cot = cot}
                If Not laDay Then
                    dVk.DienGiai &= $"+{S.ToString(F3)}{tru}-{matVach.ToString(F3)}"
                    dVk.KL += S - lo - matVach
                End If
                Dim sl = If(laDay, SlabDrawModule_Be3D.SlabBeType.Base, SlabDrawModule_Be3D.SlabBeType.Lid)
                them(If(laDay, 21, 67), New List(Of Dong) From {dVk})
                them(If(laDay, 23, 68), New List(Of Dong) From {New Dong With {.Ten = ten, .DienGiai = $"({S.ToString(F3)}{tru})×{t.ToString(F3)}", .KL = (S - lo) * t, .Cot = cot}})
                them(If(laDay, 22, 69), New List(Of Dong) From {New Dong With {.Ten = ten, .DienGiai = "bảng thép bản",
                    .KL = SlabDrawModule_Be3D.TinhKhoiLuongThepSlab(If(laDay, grid.SteelBase, grid.SteelLid), grid, sl), .Cot = cot}})
            Next
            Return listcv
        End Function

        ''' <summary>
        ''' Slab area (m2) over the cells still in use, its outer edges at the edge walls' outer faces plus the
        ''' extra width (as SlabDrawModule_Be3D lays the slab bars); chuVi gets the slab's edge length (m).
        ''' </summary>
        Private Function DienTichBan(grid As TankGridSystem, loai As SlabBeType, ByRef chuVi As Double) As Double
            Dim ext = If(loai = SlabBeType.Base, grid.BaseExtraWidth, grid.LidExtraWidth)
            Dim ax = grid.AxesX, ay = grid.AxesY
            Dim nx = ax.Count - 1, ny = ay.Count - 1
            Dim bo = If(grid.SlabBePanels?.Panels, New List(Of SlabBePanel)).Where(Function(p) p.SlabType = loai AndAlso Not p.IsActive).Select(Function(p) p.Id).ToList()
            Dim pfx = If(loai = SlabBeType.Base, "BASE_", "LID_")
            ' Outside the grid, or a panel left out: the slab ends there.
            Dim ngoai = Function(i As Integer, j As Integer) i < 0 OrElse j < 0 OrElse i >= nx OrElse j >= ny OrElse
                            bo.Contains(pfx & ax(i).Id & "_" & ax(i + 1).Id & "_" & ay(j).Id & "_" & ay(j + 1).Id)
            Dim xs = Enumerable.Range(0, nx + 1).Select(Function(i) ax(i).Coordinate + If(i = 0, -ax(0).SectionB / 2 - ext, If(i = nx, ax(nx).SectionB / 2 + ext, 0))).ToArray()
            Dim ys = Enumerable.Range(0, ny + 1).Select(Function(j) ay(j).Coordinate + If(j = 0, -ay(0).SectionB / 2 - ext, If(j = ny, ay(ny).SectionB / 2 + ext, 0))).ToArray()
            ' Next to a panel left out inside the grid, the slab runs on to the wall's outer face: half its thickness more.
            Dim boTrong = Function(i As Integer, j As Integer) i >= 0 AndAlso j >= 0 AndAlso i < nx AndAlso j < ny AndAlso ngoai(i, j)
            Dim S As Double = 0
            chuVi = 0
            For i = 0 To nx - 1
                For j = 0 To ny - 1
                    If ngoai(i, j) Then Continue For
                    Dim dx = xs(i + 1) - xs(i) + If(boTrong(i - 1, j), ax(i).SectionB / 2, 0) + If(boTrong(i + 1, j), ax(i + 1).SectionB / 2, 0)
                    Dim dy = ys(j + 1) - ys(j) + If(boTrong(i, j - 1), ay(j).SectionB / 2, 0) + If(boTrong(i, j + 1), ay(j + 1).SectionB / 2, 0)
                    S += dx * dy
                    chuVi += If(ngoai(i - 1, j), dy, 0) + If(ngoai(i + 1, j), dy, 0) + If(ngoai(i, j - 1), dx, 0) + If(ngoai(i, j + 1), dx, 0)
                Next
            Next
            chuVi *= 0.001
            Return S * 0.000001
        End Function

        ''' <summary>
        ''' Steel of a designed wall (kg): as for the shop drawing, DrawWall builds the section in a transaction that
        ''' is never committed, and only its bar list is kept.
        ''' </summary>
        Private Function ThepVach(wd As WallDesignData, grid As TankGridSystem) As Double
            Dim doc = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
            Using lk = doc.LockDocument(), tr = doc.Database.TransactionManager.StartTransaction()
                Khoi_Tao_sxcad()
                Dim ck = WallDrawModule_Be3D.DrawWall(wd, Point3d.Origin, grid.NorlazoVeThep, grid.TyLeBanVe)
                Return ck.Steels.Sum(Function(s) Mat_Bang_Dam.Maths.CDouble(s.TL, 0))
            End Using
        End Function
    End Module
End Namespace
