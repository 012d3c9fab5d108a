' Works out beam and slab quantities storey by storey for a 3D grid frame and passes them to
' mdll_TKL.ThemHangMuc as estimate items. For each Z axis, the beams and slab cells of the
' matching storey are collected. Beams become AxisBeam records that each hold a list of SpanInfo
' spans, and slab cells become KLSanItem records. After all storeys are read, identical AxisBeam
' records are merged by Fingerprint into KLDamItem rows, each with a count SoTruc. Beam formwork
' and concrete go to DKL entries 64 and 65, and slab formwork and concrete go to entries 67 and
' 68. Input sizes are in millimetres and are scaled by 0.001 to metres, rounded to 4 decimals.
Namespace KHUNG_BTCT_3D
Module KL_DamSan_3D

    ' =========================================================
    ' DẦM + SÀN - 3D
    ' =========================================================

    Friend Sub TinhKLDamSan(grid As GridSystem,
                             members As MemberCollection,
                             slabCells As SlabCellCollection,
                             strs As List(Of List(Of String)),
                             ByRef stt As Integer,
                             MaHieu_dt As List(Of String),
                             NoiDung_dt As List(Of String),
                             DonVi_dt As List(Of String),
                             DonGia_dt As List(Of Double),
                             DKL As List(Of vallavan.DuToan.DinhMuc))

        ' The format shows at most three decimals and drops trailing zeros, so 2.0 prints as "2"
        ' and 1.2345 prints as "1.235".
        Dim fmtKL = "0.###"

        ' ── DẦM ─────────────────────────────────────────────
        Dim dictDam As New List(Of AxisBeam)
        ' ── SÀN ─────────────────────────────────────────────
        Dim klSan As New List(Of KLSanItem)

        For Each zAxis In grid.AxesZ
            Dim zId = zAxis.Id
            ' Members are matched to the id of the next Z axis above the current one, and the top
            ' Z axis gets "Mái". For example, with axes Z0, Z1 and Z2, level Z0 reads members of
            ' Z1's id, and Z2 reads "Mái".
            Dim storyId = If(grid.AxesZ.IndexOf(zAxis) + 1 < grid.AxesZ.Count,
                         grid.AxesZ(grid.AxesZ.IndexOf(zAxis) + 1).Id, "Mái")

            Dim sList = members.Members.Where(Function(m)
                                                  Return m.IsActive AndAlso
                                                      m.Type = MemberType.Beam AndAlso
                                                      m.StoryId = storyId
                                              End Function).ToList()
            Dim slabList = slabCells.Cells.Where(Function(c)
                                                     Return c.IsActive AndAlso
                                                         c.StoryId = storyId AndAlso
                                                         c.Thickness > 0
                                                 End Function).ToList()

            ' A storey with no active beams and no slab cell thicker than zero adds nothing.
            If sList.Count = 0 AndAlso slabList.Count = 0 Then Continue For

            Dim sListX = sList.Where(Function(m) KL_Helper_3D.IsDamX(m, grid)).ToList()
            ' Every beam that IsDamX does not class as X-direction is treated as a Y beam.
            Dim sListY = sList.Where(Function(m) Not KL_Helper_3D.IsDamX(m, grid)).ToList()

            Dim tang = If(grid.AxesZ.IndexOf(zAxis) + 1 < grid.AxesZ.Count,
                         grid.AxesZ(grid.AxesZ.IndexOf(zAxis) + 1).Name, "Mái")
            ' This storey-wide slab thickness, from the Z axis, is only used to reduce beam side
            ' formwork; slab volumes use each cell's own Thickness.
            Dim tSan = Math.Round(zAxis.SlabThickness * 0.001, 4)

            ' =========================================================
            ' DẦM - THEO TRỤC
            ' =========================================================

            Dim axisDict As New Dictionary(Of String, AxisBeam)

            ' ── Nhóm 1: Dầm giữa (cả 2 đầu nối) ───────────────
            ' Tạo 1 AxisBeam mỗi trục ngang, mỗi dầm giữa = 1 span
            For Each m In sListX.Where(Function(bm) Not bm.UseAbsolutePos)

                ' The key joins the perpendicular axis and the width in whole mm, so all
                ' relative-position X beams on one line with one width become the spans of one
                ' AxisBeam.
                Dim fingerprint = $"{m.AxisIdPerp}|{CInt(m.B)}"

                If Not axisDict.ContainsKey(fingerprint) Then
                    axisDict(fingerprint) = New AxisBeam With {
                        .TenTang = tang,
                        .B = Math.Round(m.B * 0.001, 4),
                        .TSan = tSan
                    }
                End If

                ' An end with no X beam continuing from it gets half the beam width added. hasSL
                ' looks for a beam ending at this start, and hasSR for one starting at this end.
                ' For example, a 6000 mm beam with B = 300 and no neighbours gives 6 + 0.15 + 0.15
                ' = 6.3 m.
                Dim lenDam = KL_Helper_3D.GetBeamTotalLength(m, grid) * 0.001
                Dim hasSL = sListX.Any(Function(m2) m2.AxisIdPerp = m.AxisIdPerp AndAlso
                                               CInt(m2.B) = CInt(m.B) AndAlso
                                               m2.AxisIdEnd = m.AxisIdStart)
                Dim hasSR = sListX.Any(Function(m2) m2.AxisIdPerp = m.AxisIdPerp AndAlso
                                               CInt(m2.B) = CInt(m.B) AndAlso
                                               m2.AxisIdStart = m.AxisIdEnd)
                If Not hasSL Then lenDam += m.B * 0.001 / 2
                If Not hasSR Then lenDam += m.B * 0.001 / 2
                lenDam = Math.Round(lenDam, 4)
                ' Spans shorter than 1 mm are dropped, and an axis left with no spans is not added
                ' below.
                If lenDam >= 0.001 Then
                    axisDict(fingerprint).Spans.Add(New SpanInfo With {
                        .H = Math.Round(m.H * 0.001, 4),
                        .NetL = lenDam
                    })
                End If

            Next
            For Each ax In axisDict.Values
                If ax.Spans.Count > 0 Then dictDam.Add(ax)
            Next

            ' ── Nhóm 2: Dầm biên, không có sàn nào → nhân bản + thêm nửa cạnh ──
            For Each m In sListX.Where(Function(bm) bm.UseAbsolutePos)
                ' Each absolute-position X beam is its own AxisBeam with one span; its length is
                ' taken from GetBeamTotalLength with no half-width added at either end.
                Dim lenDam = Math.Round(KL_Helper_3D.GetBeamTotalLength(m, grid) * 0.001, 4)
                If lenDam < 0.001 Then Continue For
                Dim ax As New AxisBeam With {
                    .TenTang = tang,
                    .B = Math.Round(m.B * 0.001, 4),
                    .TSan = tSan
                }
                ax.Spans.Add(New SpanInfo With {
                    .H = Math.Round(m.H * 0.001, 4),
                    .NetL = lenDam
                })
                dictDam.Add(ax)
            Next

            ' ── DẦM Y: theo trục AxisIdPerp, cộng sang bay từng đoạn ─
            Dim axisDictY As New Dictionary(Of String, AxisBeam)

            For Each m In sListY.Where(Function(bm) Not bm.UseAbsolutePos)
                ' Relative Y beams are grouped by the same axis-and-width key as the X beams.
                Dim fingerprint = $"{m.AxisIdPerp}|{CInt(m.B)}"
                If Not axisDictY.ContainsKey(fingerprint) Then
                    axisDictY(fingerprint) = New AxisBeam With {
        .TenTang = tang,
        .B = Math.Round(m.B * 0.001, 4),
        .TSan = tSan
    }
                End If
                ' The Y beam length comes from GetNetDamYLength, which is given the storey's X
                ' beams. No half-width is added here.
                Dim netLen = Math.Round(KL_Helper_3D.GetNetDamYLength(m, sListX, grid) * 0.001, 4)
                If netLen >= 0.001 Then
                    axisDictY(fingerprint).Spans.Add(New SpanInfo With {
                                                     .H = Math.Round(m.H * 0.001, 4),
                                                     .NetL = netLen
                                                })
                End If
            Next
            For Each ax In axisDictY.Values
                If ax.Spans.Count > 0 Then dictDam.Add(ax)
            Next

            ' ── DẦM Y biên UseAbsolute ────────────────────────────────
            For Each m In sListY.Where(Function(bm) bm.UseAbsolutePos)
                ' Each absolute-position Y beam becomes its own single-span AxisBeam, and beams
                ' shorter than 1 mm are skipped.
                Dim netLen = Math.Round(KL_Helper_3D.GetNetDamYLength(m, sListX, grid) * 0.001, 4)
                If netLen < 0.001 Then Continue For
                Dim ax As New AxisBeam With {
                    .TenTang = tang,
                    .B = Math.Round(m.B * 0.001, 4),
                    .TSan = tSan
                }
                ax.Spans.Add(New SpanInfo With {.H = Math.Round(m.H * 0.001, 4), .NetL = netLen})
                dictDam.Add(ax)
            Next

            ' =========================================================
            ' SÀN THEO Ô SÀN (Slab Cell)
            ' =========================================================
            Dim listSan As New List(Of KLSanItem)

            ' All cells are scanned again with this storey's filter; any cell thinner than 1 mm is
            ' skipped.
            For Each sc In slabCells.Cells
                If Not sc.IsActive OrElse sc.StoryId <> storyId Then Continue For
                If sc.Thickness < 1 Then Continue For
                Dim tdyn = Math.Round(sc.Thickness * 0.001, 4)

                ' ── Ô méo → tính diện tích từ polygon ──────────────────────
                If sc.PolyX.Count >= 3 Then
                    ' Cells with a polygon of at least three points use the shoelace area,
                    ' converted from mm² to m² by dividing by 1,000,000. Each one goes straight
                    ' into klSan as a single ungrouped item.
                    Dim area = Math.Round(KL_Helper_3D.ShoelaceArea(sc.PolyX, sc.PolyY) / 1000000, 4)
                    If area >= 0.001 Then
                        klSan.Add(New KLSanItem With {
                        .TenTang = tang,
                        .Thickness = tdyn,
                        .IsOblique = True,
                        .SoO = 1,
                        .Area = area
                    })
                    End If
                    ' Polygon cells never reach the grid-bay sizing below.
                    Continue For
                End If
                ' A rectangular cell spans from its X1 and Y1 axes to the next axes in the lists.
                ' The cell is skipped if either axis is not found or is the last one in its list.
                Dim xa1 = grid.AxesX.FirstOrDefault(Function(a) a.Id = sc.AxisX1Id)
                Dim ya1 = grid.AxesY.FirstOrDefault(Function(a) a.Id = sc.AxisY1Id)
                If xa1 Is Nothing OrElse ya1 Is Nothing Then Continue For

                Dim ix = grid.AxesX.IndexOf(xa1)
                Dim iy = grid.AxesY.IndexOf(ya1)
                If ix + 1 >= grid.AxesX.Count OrElse iy + 1 >= grid.AxesY.Count Then Continue For

                ' For example, X coordinates of 0 and 4500 give lx = 4.5. If the next axis has a
                ' smaller coordinate, the size is negative and the cell is skipped below.
                Dim lx = Math.Round((grid.AxesX(ix + 1).Coordinate - xa1.Coordinate) * 0.001, 4)
                Dim ly = Math.Round((grid.AxesY(iy + 1).Coordinate - ya1.Coordinate) * 0.001, 4)
                If lx < 0.001 OrElse ly < 0.001 Then Continue For

                listSan.Add(New KLSanItem With {
                    .TenTang = tang,
                    .Thickness = tdyn,
                    .IsOblique = False,   ' ô chuẩn
                    .Lx = lx,
                    .Ly = ly,
                    .SoO = 1
                })
            Next

            ' ── Gộp ô sàn CÙNG kích thước + cùng tầng + cùng dày ─
            For Each grp In listSan.GroupBy(Function(s)
                                                ' The key uses whole millimetres. For example, 4.5 ×
                                                ' 3.6 with a thickness of 0.12 gives
                                                ' "4500|3600|120". Each group becomes one item with
                                                ' SoO equal to the group size and its sizes taken
                                                ' from the first cell.
                                                Return CInt(s.Lx * 1000) & "|" & CInt(s.Ly * 1000) & "|" & CInt(s.Thickness * 1000)
                                            End Function)
                klSan.Add(New KLSanItem With {
                    .TenTang = tang,
                    .Thickness = grp.First().Thickness,
                    .IsOblique = False,
                    .Lx = grp.First().Lx,
                    .Ly = grp.First().Ly,
                    .SoO = grp.Count()
                })
            Next

        Next ' z

        ' ── DẦM ──────────────────────────────────────────────
        ' Gộp trùng - cùng kích thước thì thành 1 hạng mục có SoTruc
        Dim res As List(Of KLDamItem) = dictDam _
            .GroupBy(Function(a) a.Fingerprint) _
            .Select(Function(g)
                        ' Beam records with equal Fingerprint merge into one row. SoTruc counts
                        ' them, and the first record stands in for its sizes and spans.
                        Dim item As New KLDamItem()
                        item.SoTruc = g.Count()
                        item.Rep = g.First()
                        Return item
                    End Function).ToList()

        If res.Count > 0 Then
            ' Each item is written only if DKL has that index. Entry 64 gets formwork (TotalVK and
            ' DienGiaiVK), and entry 65 gets concrete (TotalBT and DienGiaiBT). The lambdas supply
            ' the item label, the explanation text, the quantity and the detail row cells.
            If DKL.Count > 64 Then
                mdll_TKL.ThemHangMuc(strs, stt, 64, 64, MaHieu_dt, NoiDung_dt, DonVi_dt, DonGia_dt, DKL,
                            res, Function(d) $"{d.TenTang} - {d.BxHStr}", Function(d) d.DienGiaiVK, Function(d) d.TotalVK,
                             Function(d) New List(Of String) From {
                                 d.TenTang & "." & d.BxHStr, d.SoTruc.ToString(), d.Rep.VK.ToString(fmtKL), "", ""},
                                                          "DẦM")
            End If
            If DKL.Count > 65 Then
                mdll_TKL.ThemHangMuc(strs, stt, 65, 65, MaHieu_dt, NoiDung_dt, DonVi_dt, DonGia_dt, DKL,
                            res, Function(d) $"{d.TenTang} - {d.BxHStr}", Function(d) d.DienGiaiBT, Function(d) d.TotalBT,
                             Function(d) New List(Of String) From {
                            d.TenTang & "." & d.BxHStr, d.SoTruc.ToString(), d.Rep.BT.ToString(fmtKL), "", ""},
                                                          "DẦM")
            End If
        End If


        If klSan.Count > 0 Then
            '─MN3D
            If DKL.Count > 67 Then
                ' Slab formwork uses TotalArea. For example, three cells of 4.5 × 3.6 give 3 ×
                ' 16.2 = 48.6 m².
                mdll_TKL.ThemHangMuc(strs, stt, 67, 67, MaHieu_dt, NoiDung_dt, DonVi_dt, DonGia_dt, DKL,
                klSan, Function(s) If(s.IsOblique,
                                      $"{s.TenTang} - ô méo",
                                      $"{s.TenTang} - {CInt(s.Lx * 1000)}x{CInt(s.Ly * 1000)}"),
                Function(s) If(s.IsOblique,
                               s.Area.ToString(fmtKL),
                               s.SoO & "×" & s.Lx.ToString(fmtKL) & "×" & s.Ly.ToString(fmtKL)),
                Function(s) s.TotalArea,
                Function(s)
                    ' The cells of a rectangular row are label, count, Lx, Ly and thickness. An
                    ' oblique row puts its area in the third cell and leaves the fourth blank.
                    If Not s.IsOblique Then
                        Return New List(Of String) From {
                            $"{s.TenTang}.{CInt(s.Lx * 1000)}x{CInt(s.Ly * 1000)}",
                            s.SoO.ToString(), s.Lx.ToString(fmtKL), s.Ly.ToString(fmtKL), s.Thickness.ToString(fmtKL)}
                    Else
                        Return New List(Of String) From {
                            s.TenTang & " (méo)", "1", s.Area.ToString(fmtKL), "", s.Thickness.ToString(fmtKL)}
                    End If
                End Function,
                               "SÀN")
            End If
            ' ─VL22
            If DKL.Count > 68 Then
                ' Slab concrete is TotalArea × Thickness. For example, 48.6 m² at 0.12 m gives
                ' 5.832 m³.
                mdll_TKL.ThemHangMuc(strs, stt, 68, 68, MaHieu_dt, NoiDung_dt, DonVi_dt, DonGia_dt, DKL,
                klSan, Function(s) If(s.IsOblique,
                                      $"{s.TenTang} - ô méo",
                                      $"{s.TenTang} - {CInt(s.Lx * 1000)}x{CInt(s.Ly * 1000)}"),
                      Function(s) If(s.IsOblique,
                                     s.Area.ToString(fmtKL) & "×" & s.Thickness.ToString(fmtKL),
                                     s.SoO & "×" & s.Lx.ToString(fmtKL) & "×" & s.Ly.ToString(fmtKL) & "×" & s.Thickness.ToString(fmtKL)),
                      Function(s) s.TotalArea * s.Thickness,
                Function(s)
                    If Not s.IsOblique Then
                        Return New List(Of String) From {
                            $"{s.TenTang}.{CInt(s.Lx * 1000)}x{CInt(s.Ly * 1000)}",
                            s.SoO.ToString(), s.Lx.ToString(fmtKL), s.Ly.ToString(fmtKL), s.Thickness.ToString(fmtKL)}
                    Else
                        Return New List(Of String) From {
                            s.TenTang & " (méo)", "1", s.Area.ToString(fmtKL), "", s.Thickness.ToString(fmtKL)}
                    End If
                End Function,
                                       "SÀN")
            End If
        End If

    End Sub
    ' ─────────────────────────────────────────────────────
    ' Class data
    ' ─────────────────────────────────────────────────────
    Private Class SpanInfo
        ''' <summary>
        ''' H is the span depth and NetL its counted length, both in metres.
        ''' </summary>
        Public H As Double    ' m
        Public NetL As Double ' m
    End Class

    ''' <summary>
    ''' This class holds one beam line on a storey: one width B and the storey slab thickness TSan,
    ''' both in metres, plus its spans. Two lines with the same width can hold spans of different
    ''' depths.
    ''' </summary>
    Private Class AxisBeam
        Public TenTang As String
        Public B As Double
        Public TSan As Double
        Public Spans As New List(Of SpanInfo)

        ''' <summary>
        ''' Formwork for each span is the bottom plus two sides, (B + 2 × max(0, H − TSan)) × NetL.
        ''' The sides are cut by the slab thickness but never go below zero. For example, B = 0.3, H
        ''' = 0.6, TSan = 0.12 and L = 6.3 give (0.3 + 0.96) × 6.3 = 7.938.
        ''' </summary>
        Public ReadOnly Property VK As Double
            Get
                Return Spans.Sum(Function(s)
                                     Return (B + 2 * Math.Max(0, s.H - TSan)) * s.NetL
                                 End Function)
            End Get
        End Property

        Public ReadOnly Property BT As Double
            Get
                ' Concrete uses the full depth with no slab deduction. For example, 0.3 × (0.6 ×
                ' 6.3) = 1.134.
                Return B * Spans.Sum(Function(s) s.H * s.NetL)
            End Get
        End Property

        Public ReadOnly Property Fingerprint As String
            Get
                ' Spans are sorted by depth and then by length before joining, so two lines with
                ' the same spans in a different order give the same key. The key holds the storey
                ' name, the width in mm and each span as "H:L" in mm.
                Dim sigs = Spans.OrderBy(Function(s) s.H).ThenBy(Function(s) s.NetL) _
                                .Select(Function(s) CInt(s.H * 1000) & ":" & CInt(s.NetL * 1000)).ToList()
                Return TenTang & "|" & CInt(B * 1000) & "|" & String.Join("|", sigs)
            End Get
        End Property
    End Class
    ''' <summary>
    ''' This class is one output row standing for SoTruc identical beam lines, with Rep giving the
    ''' shared sizes.
    ''' </summary>
    Private Class KLDamItem
        Public SoTruc As Integer
        Public Rep As AxisBeam          ' đại diện (dùng để lấy data)
        Public ReadOnly Property TenTang As String
            Get
                Return Rep.TenTang
            End Get
        End Property

        Public ReadOnly Property BxHStr As String
            Get
                ' The label lists the distinct span depths in ascending order. For example, B =
                ' 300 with depths of 600 and 500 gives "300x500/600".
                Dim hs = Rep.Spans.Select(Function(s) CInt(s.H * 1000)).Distinct().OrderBy(Function(x) x)
                Return CInt(Rep.B * 1000) & "x" & String.Join("/", hs)
            End Get
        End Property

        Public ReadOnly Property TotalVK As Double
            Get
                ' Quantities are the single-line value times the count, rounded to 4 decimals.
                Return Math.Round(SoTruc * Rep.VK, 4)
            End Get
        End Property
        Public ReadOnly Property TotalBT As Double
            Get
                Return Math.Round(SoTruc * Rep.BT, 4)
            End Get
        End Property

        Public ReadOnly Property DienGiaiVK As String
            Get
                ' The explanation follows the VK formula term by term. For example, two lines of
                ' one span give "2×[(0.3+2×0.48)×6.3]".
                Dim terms = Rep.Spans.Select(Function(s)
                                                 Dim hVK = Math.Max(0, s.H - Rep.TSan)
                                                 Return "(" & Rep.B.ToString("0.###") & "+2×" &
                hVK.ToString("0.###") & ")×" &
                s.NetL.ToString("0.###")
                                             End Function)
                Return SoTruc & "×[" & String.Join("+", terms) & "]"
            End Get
        End Property

        Public ReadOnly Property DienGiaiBT As String
            Get
                ' For example, this gives "2×0.3×[0.6×6.3]", which matches TotalBT.
                Dim terms = Rep.Spans.Select(Function(s) s.H.ToString("0.###") & "×" & s.NetL.ToString("0.###"))
                Return SoTruc & "×" & Rep.B.ToString("0.###") & "×[" & String.Join("+", terms) & "]"
            End Get
        End Property
    End Class

    ''' <summary>
    ''' This class is one slab output row. It is either a group of SoO equal rectangular bays or one
    ''' polygon cell carried by Area.
    ''' </summary>
    Private Class KLSanItem
        Public TenTang As String
        Public Thickness As Double
        Public IsOblique As Boolean   ' True = ô méo
        Public Lx As Double
        Public Ly As Double
        Public SoO As Integer
        Public Area As Double         ' dùng khi IsOblique=True
        Public ReadOnly Property TotalArea As Double
            Get
                ' For polygon cells, SoO is ignored and Area is used directly; rectangular cells
                ' multiply the count by the bay size.
                Return If(IsOblique, Area, SoO * Lx * Ly)
            End Get
        End Property
    End Class


End Module
End Namespace
