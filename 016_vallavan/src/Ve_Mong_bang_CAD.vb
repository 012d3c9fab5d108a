' Draws strip footings (beam plus column necks) into the AutoCAD drawing and adds steel schedule
' tables for them. Ve_Mot_MongBang draws the single footing held in MBNew at a picked point,
' places its schedule to the right, and writes a take-off line. Ve_Nhieu_MongBang draws each
' footing in SYS_LIST_MB, stacked downward, and collects their schedules into one table at a
' second picked point. Both read the picked point back from the shared pt and return at once when
' SYS_GET_OUT2 is set after a pick.
#Region "Imports"
Imports ACETYPE = Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.Geometry
Imports vallavan.mdl_ve
Imports vallavan.mdl_MongBangNew
Imports vallavan.Mat_Bang_Dam
#End Region

Partial Public Class Ve_Mong_bang_CAD
    ''' <summary>
    ''' Command that draws the footing currently held in MBNew, then its steel schedule table, then
    ''' a take-off line for it.
    ''' </summary>
    <ACETYPE.CommandMethod("VEMONGBANG_VALLAVAN")>
    Public Sub Ve_Mot_MongBang()
        ' The pick is written into pt, and the drawing, column necks and take-off line all use it
        ' as their origin.
        Call ChonDiemChen(Point3d.Origin, pt, New String() {"Chọn vị trí đặt móng..."})
        If SYS_GET_OUT2 Then Return
        ' The beam is drawn before the necks and the schedule, all with the same pt and the same
        ' span list, so the pieces line up.
        Call Ve_MongBang(MBNew.TenCK, MBNew.SL, MBNew.MepTrai, MBNew.MepPhai, MBNew.LoaiMCD, MBNew.DamBangMep, MBNew.B, MBNew.B1, MBNew.H1, MBNew.H2, MBNew.HD, MBNew.BD, MBNew.CDCC, MBNew.CDTN, MBNew.CDM, MBNew.Xcc, MBNew.X1cc, MBNew.Ycc, MBNew.HCC, MBNew.Fi1, MBNew.a1, MBNew.Fi2, MBNew.a2, MBNew.sl3, MBNew.Fi3, MBNew.sl4, MBNew.Fi4, MBNew.sl5, MBNew.Fi5, MBNew.sl6, MBNew.Fi6, MBNew.sl7, MBNew.Fi7, MBNew.Fi8, MBNew.a8, MBNew.FiDai, MBNew.aDai, MBNew.Nhom5, MBNew.Nhom6, MBNew.Nhom78, MBNew.DaiKep, MBNew.TietKiem3, MBNew.TietKiem4, MBNew.TietKiem5, MBNew.TietKiem6, MBNew.LoaiMCN, MBNew.Loai_DamLatNguoc, MBNew.BoSungGoi, MBNew.BoSungNhip, MBNew.Moc_thep_de, MBNew.Kieu_bo_tri_dai, MBNew.DanhSachListView, pt)
        Call Ve_1_Co_Cot(MBNew.TenCK, MBNew.SL, MBNew.MepTrai, MBNew.MepPhai, MBNew.LoaiMCD, MBNew.DamBangMep, MBNew.B, MBNew.B1, MBNew.H1, MBNew.H2, MBNew.HD, MBNew.BD, MBNew.CDCC, MBNew.CDTN, MBNew.CDM, MBNew.LoaiMCN, MBNew.DanhSachListView, pt, MBNew.NoiSoLeCC)
        Dim tableblc As New List(Of CauKienInfor)
        ' The schedule is built from the same MBNew values as the drawing. Its steel total covers
        ' all SL footings.
        Dim blc As CauKienInfor = Thong_Ke_Thep(MBNew.TenCK, MBNew.SL,
                                             MBNew.MepTrai, MBNew.MepPhai, MBNew.LoaiMCD, MBNew.DamBangMep,
                                             MBNew.B, MBNew.B1, MBNew.H1, MBNew.H2, MBNew.HD, MBNew.BD,
                                             MBNew.CDCC, MBNew.CDTN, MBNew.CDM,
                                             MBNew.Xcc, MBNew.X1cc, MBNew.Ycc, MBNew.HCC,
                                             MBNew.Fi1, MBNew.a1, MBNew.Fi2, MBNew.a2,
                                             MBNew.sl3, MBNew.Fi3, MBNew.sl4, MBNew.Fi4,
                                             MBNew.sl5, MBNew.Fi5, MBNew.sl6, MBNew.Fi6,
                                             MBNew.sl7, MBNew.Fi7, MBNew.Fi8, MBNew.a8, MBNew.FiDai, MBNew.aDai,
                                             MBNew.Nhom5, MBNew.Nhom6, MBNew.Nhom78, MBNew.DaiKep,
                                             MBNew.TietKiem3, MBNew.TietKiem4, MBNew.TietKiem5, MBNew.TietKiem6,
                                             MBNew.LoaiMCN, MBNew.Loai_DamLatNguoc, MBNew.BoSungGoi, MBNew.BoSungNhip,
                                             MBNew.Moc_thep_de, MBNew.Kieu_bo_tri_dai, MBNew.DanhSachListView, pt, MBNew.NoiSoLeCC, Nothing)
        tableblc.Add(blc)
        ' The footing's full length is the left overhang, plus the summed spans, plus the right
        ' overhang. For example, 500 + (3000 + 4000) + 500 = 8000 mm.
        Dim ztong As Double = MBNew.MepTrai + TrucHelper.TongLphu(MBNew.DanhSachListView) + MBNew.MepPhai
        ' The table starts 2000 mm past the footing's right end. With pt.X = 0 and a length of
        ' 8000, it lands at X = 10000.
        Dim pt_bl As New Point3d(pt.X + ztong + 2000, pt.Y, 0)
        TongHopBlockSteels.DrawTable(tableblc, pt_bl)
        ' The take-off line XUATTLMONGBANG1 reads, in mm, for one footing (field 9 the number of column necks, 16 the
        ' steel in kg: the schedule's, which counts SL footings, over SL): the beam's core (its width less a neck's) and
        ' the base on each side of it, the length, lean concrete, base, slope and total heights, the beam's length, a
        ' neck across, along and high, and no tie beam.
        Dim c0 = TrucHelper.DauTruc(MBNew.DanhSachListView), c1 = TrucHelper.MaxToaDo(MBNew.DanhSachListView), lc = MBNew.BD - c0.RongCCotY
        ' The beam length is the full footing length when DamBangMep is 1. Otherwise it runs from
        ' the first column's near edge to the last column's far edge: the spans, plus the first
        ' column's offset to its axis, plus the last column's width less its offset.
        Add_Line_Xdata_MONGBANG(0, 0, 10, 0, String.Join("^", New Double() {lc, (MBNew.B - lc) / 2, (MBNew.B - lc) / 2, ztong, 100, MBNew.H1, MBNew.H2, MBNew.HD,
            If(MBNew.DamBangMep = 1, ztong, TrucHelper.TongLphu(MBNew.DanhSachListView) + c0.MepTraiDenTimX + c1.RongCCotX - c1.MepTraiDenTimX),
            MBNew.DanhSachListView.Count, c0.RongCCotY, c0.RongCCotX, c0.CaoCCot, 0, 0, 0, Math.Round(blc.Steels.Sum(Function(s) CDbl(s.TL)) / MBNew.SL, 2)}), pt.X, pt.Y)
    End Sub
    ''' <summary>
    ''' Draws every footing in SYS_LIST_MB from one picked point and gathers all their schedules
    ''' into a single table.
    ''' </summary>
    Public Sub Ve_Nhieu_MongBang()
        Call ChonDiemChen(Point3d.Origin, pt, New String() {"Chọn vị trí đặt bản vẽ..."})
        If SYS_GET_OUT2 Then Return
        ' pt_i walks down the drawing, one footing at a time, starting from the picked point.
        Dim pt_i As Point3d = pt
        Dim tableblc As New List(Of CauKienInfor)
        Dim pt_tb As Point3d
        For Each mb As TrucHelper.MongBangNew In SYS_LIST_MB
            ' Unlike the single command, this passes each footing's own axis list and the footing
            ' object itself.
            Call Ve_MongBang(mb.TenCK, mb.SL, mb.MepTrai, mb.MepPhai, mb.LoaiMCD, mb.DamBangMep, mb.B, mb.B1, mb.H1, mb.H2, mb.HD, mb.BD, mb.CDCC, mb.CDTN, mb.CDM, mb.Xcc, mb.X1cc, mb.Ycc, mb.HCC, mb.Fi1, mb.a1, mb.Fi2, mb.a2, mb.sl3, mb.Fi3, mb.sl4, mb.Fi4, mb.sl5, mb.Fi5, mb.sl6, mb.Fi6, mb.sl7, mb.Fi7, mb.Fi8, mb.a8, mb.FiDai, mb.aDai, mb.Nhom5, mb.Nhom6, mb.Nhom78, mb.DaiKep, mb.TietKiem3, mb.TietKiem4, mb.TietKiem5, mb.TietKiem6, mb.LoaiMCN, mb.Loai_DamLatNguoc, mb.BoSungGoi, mb.BoSungNhip, mb.Moc_thep_de, mb.Kieu_bo_tri_dai, mb.DanhSachTruc, pt_i, mb)
            Call Ve_Nhieu_Co_Cot(mb, pt_i)
            ' Each footing is placed 6000 mm below the previous one. Starting at Y = 0, the third
            ' footing sits at Y = -12000.
            pt_i = New Point3d(pt_i.X, pt_i.Y - 6000, pt_i.Z)
            ' The schedule is built at the origin rather than pt_i, because only its contents are
            ' used, through the combined table.
            Dim blc As CauKienInfor = Thong_Ke_Thep(mb.TenCK, mb.SL,
                                               mb.MepTrai, mb.MepPhai, mb.LoaiMCD, mb.DamBangMep,
                                               mb.B, mb.B1, mb.H1, mb.H2, mb.HD, mb.BD,
                                               mb.CDCC, mb.CDTN, mb.CDM,
                                               mb.Xcc, mb.X1cc, mb.Ycc, mb.HCC,
                                               mb.Fi1, mb.a1, mb.Fi2, mb.a2,
                                               mb.sl3, mb.Fi3, mb.sl4, mb.Fi4,
                                               mb.sl5, mb.Fi5, mb.sl6, mb.Fi6,
                                               mb.sl7, mb.Fi7, mb.Fi8, mb.a8, mb.FiDai, mb.aDai,
                                               mb.Nhom5, mb.Nhom6, mb.Nhom78, mb.DaiKep,
                                               mb.TietKiem3, mb.TietKiem4, mb.TietKiem5, mb.TietKiem6,
                                               mb.LoaiMCN, mb.Loai_DamLatNguoc, mb.BoSungGoi, mb.BoSungNhip,
                                               mb.Moc_thep_de, mb.Kieu_bo_tri_dai, mb.DanhSachTruc, Point3d.Origin, mb.NoiSoLeCC, mb)
            tableblc.Add(blc)
        Next
        ' A second pick places the table. If it is cancelled, the footings drawn in the loop stay,
        ' but no table is drawn.
        Call ChonDiemChen(Point3d.Origin, pt_tb, New String() {"Chọn vị trí đặt bảng thống kê..."})
        If SYS_GET_OUT2 Then Return
        TongHopBlockSteels.DrawTable(tableblc, pt_tb)
    End Sub
End Class
