' Builds per-story column quantity rows for a 3D frame estimate. For each Z axis it collects
' active columns on that story and takes each column's height as the story height minus the depth
' of the beam found above its head, using beams stored on the next axis up. It then converts sizes
' to metres and merges columns of identical size and height into one counted item. The merged list
' goes to mdll_TKL.ThemHangMuc twice, once with a four-face surface area formula at index 57 and
' once with a volume formula at index 58, each only when DKL holds that index.
Namespace KHUNG_BTCT_3D
    Module KL_Cot_3D

        ' ═══════════════════════════════════════════════════════════════════════
        ' HELPER: class gom thông tin 1 loại cột (tầng + tiết diện)
        ' ═══════════════════════════════════════════════════════════════════════
        Private Class KLCotItem
            Public TenTang As String
            Public B As Double                  ' m
            Public H As Double                  ' m
            ''' <summary>
            ''' Net height, never negative, rounded to 4 decimals.
            ''' </summary>
            Public ChieuCao As Double           ' m = tầng - dầm
            Public SoCot As Integer
            ''' <summary>
            ''' Turns B and H back into whole thousandths for the row label, so 0.3 and 0.5 give
            ''' "300x500".
            ''' </summary>
            Public ReadOnly Property BxHStr As String
                Get
                    Return CStr(CInt(Math.Round(B * 1000))) & "x" & CStr(CInt(Math.Round(H * 1000)))
                End Get
            End Property
        End Class

        ' ═══════════════════════════════════════════════════════════════════════
        ' HÀM CHÍNH: Tính khối lượng cột
        '
        ' Quy tắc chiều cao cột trong KL:
        '   = Chiều cao tầng - Chiều cao dầm phía trên đầu cột
        ' ═══════════════════════════════════════════════════════════════════════
        Friend Sub TinhKLCot(
            ByVal grid As GridSystem,
            ByVal members As MemberCollection,
            ByVal strs As List(Of List(Of String)),
            ByRef stt As Integer,
            ByVal MaHieu_dt As List(Of String),
            ByVal NoiDung_dt As List(Of String),
            ByVal DonVi_dt As List(Of String),
            ByVal DonGia_dt As List(Of Double),
            ByVal DKL As List(Of DuToan.DinhMuc))


            ' Prints up to three decimals and drops trailing zeros; every printed formula and
            ' detail column uses it.
            Dim F3 As String = "0.###"
            Dim KhoiluongCot As New List(Of KLCotItem)

            ' Each story axis is handled on its own, and the results from all stories pile up in
            ' KhoiluongCot.
            For Each z As GridAxis In grid.AxesZ

                ' ── Tìm dầm trên tầng này để có chiều cao dầm ──────────────────────
                ' Lấy z tầng trên (k+1) để biết dầm thuộc tầng này
                Dim zTren As String = If(grid.AxesZ.IndexOf(z) + 1 < grid.AxesZ.Count,
                                         grid.AxesZ(grid.AxesZ.IndexOf(z) + 1).Id, "Mái")
                ' Beams come from the axis above, because the beam over this story's column heads
                ' is stored under that story; the topmost axis looks up StoryId "Mái" instead.
                Dim beamsTang = members.Members.Where(Function(m) m.StoryId = zTren AndAlso
                                                      m.Type = MemberType.Beam AndAlso m.IsActive).ToList()

                ' ── Lọc cột thuộc cùng tầng ────────────────────────────────────────
                Dim columns = members.Members.Where(Function(m) m.IsActive AndAlso
                                                    m.Type = MemberType.Column AndAlso
                                                    m.StoryId = z.Id AndAlso
                                                    m.B >= 1.0 AndAlso m.H >= 1.0).ToList()
                ' The filter above drops columns with B or H below 1, so a story left with none
                ' adds no rows.
                If columns.Count = 0 Then Continue For

                Dim tempCot As New List(Of KLCotItem)

                For Each col As Member In columns

                    ' ── Tìm chiều cao dầm phía trên đầu cột ───────────────────────
                    Dim H_dam As Double = KL_Helper_3D.GetColumnBeamH(col, beamsTang, grid)

                    ' ── Chiều cao cột trong KL = tầng - dầm top (m) ───────────────
                    Dim chieuCaoCot As Double = Math.Round(
                        Math.Max(0, z.StoryHeight - H_dam) * 0.001, 4)

                    ' Sizes arrive in thousandths and are scaled by 0.001: a story height of 3600
                    ' with a 500 beam gives 3.1 m, and a 300x500 column becomes 0.3 x 0.5.
                    tempCot.Add(New KLCotItem With {
                        .TenTang = z.Name,
                        .B = Math.Round(col.B * 0.001, 4),
                        .H = Math.Round(col.H * 0.001, 4),
                        .ChieuCao = chieuCaoCot,
                        .SoCot = 1
                    })
                Next

                ' ── Gộp theo (B×H+chiều cao) cùng tầng ────────────────────────────
                For Each g In tempCot.GroupBy(Function(c) CInt(Math.Round(c.B * 1000)) & "|" &
                                                               CInt(Math.Round(c.H * 1000)) & "|" &
                                                               CInt(Math.Round(c.ChieuCao * 1000)))
                    ' Group keys use values rounded back to thousandths, so tiny floating
                    ' differences still merge; the first member supplies the sizes and the group
                    ' size becomes SoCot.
                    KhoiluongCot.Add(New KLCotItem With {
                        .TenTang = z.Name,
                        .B = g.First.B,
                        .H = g.First.H,
                        .ChieuCao = g.First.ChieuCao,
                        .SoCot = g.Count
                    })
                Next

            Next

            ' ── Ghi ra bảng ───────────────────────────────────────────────────────
            If KhoiluongCot.Count = 0 Then Exit Sub

            ' Area row is count × 2 × (B+H) × height, the four side faces; four 0.3x0.5 columns at
            ' 3.1 m give 4×2×0.8×3.1 = 19.84.
            If DKL.Count > 57 Then
                mdll_TKL.ThemHangMuc(
                Of KLCotItem)(strs, stt,
                              57, 57, MaHieu_dt, NoiDung_dt, DonVi_dt, DonGia_dt, DKL,
                              KhoiluongCot,
                              Function(c) c.TenTang & " - " & c.BxHStr,
                              Function(c) CStr(c.SoCot) & "×2×(" & c.B.ToString(F3) & "+" & c.H.ToString(F3) & ")×" & c.ChieuCao.ToString(F3),
                              Function(c) c.SoCot * 2 * (c.B + c.H) * c.ChieuCao,
                              Function(c) New List(Of String) From {
                                  c.TenTang & "." & c.BxHStr, c.SoCot.ToString(),
                                  c.B.ToString(F3), c.H.ToString(F3), c.ChieuCao.ToString(F3)},
                              "CỘT")
            End If

            ' Volume row is count × B × H × height; the same four columns give 4×0.3×0.5×3.1 =
            ' 1.86.
            If DKL.Count > 58 Then
                mdll_TKL.ThemHangMuc(
                Of KLCotItem)(strs, stt,
                              58, 58, MaHieu_dt, NoiDung_dt, DonVi_dt, DonGia_dt, DKL,
                              KhoiluongCot,
                              Function(c) c.TenTang & " - " & c.BxHStr,
                              Function(c) CStr(c.SoCot) & "×" & c.B.ToString(F3) & "×" & c.H.ToString(F3) & "×" & c.ChieuCao.ToString(F3),
                              Function(c) c.SoCot * c.B * c.H * c.ChieuCao,
                              Function(c) New List(Of String) From {
                                  c.TenTang & "." & c.BxHStr, c.SoCot.ToString(),
                                  c.B.ToString(F3), c.H.ToString(F3), c.ChieuCao.ToString(F3)},
                              "CỘT")
            End If

        End Sub

    End Module
End Namespace
