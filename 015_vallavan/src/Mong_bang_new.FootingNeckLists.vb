' Event handlers for a Windows form that edits a list of footing records and their column entries,
' then previews them or draws them in AutoCAD. Each check box becomes a 1/0 flag and each radio
' group becomes a small integer code, and these go with the raw text boxes into TrucHelper's add,
' edit and delete routines. The two selection handlers work the other way: they look a record up
' by name in SYS_LIST_MB or SYS_LIST_CC and write its values back into the same controls. Liv_MB
' holds the axis rows, which are converted with ChuyenListViewThanhDanhSach before use and read by
' Ve_form_MongBang to redraw the PicMB preview. SYS_LIST_CC is module state that the footing and
' column handlers both replace, clear or refill.
Option Strict Off
Imports System.Runtime.InteropServices
Imports System.Runtime.InteropServices.Marshal
Imports System.Windows.Forms
Imports Microsoft.Win32
Imports Autodesk
Imports System.Drawing.Bitmap
Imports System.Drawing.Graphics
Imports System.Drawing
Imports System.Drawing.Drawing2D
Imports System.Data.OleDb
Imports acadApp = Autodesk.AutoCAD.ApplicationServices.Application
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry


Partial Public Class Mong_bang_new
    Inherits System.Windows.Forms.Form

    '***Thêm móng băng
    Private Sub ThemMB_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ThemMB.Click
        'Lấy giá trị cho các đối tượng truc
        Dim l_Thong_go = If(COB_5.Checked = True, 1, 0)
        ' Each check box becomes the integer 1 or 0, since TrucHelper stores these flags as
        ' numbers and the selection handler compares them with 1.
        Dim l_Thong_Nhip = If(COB_6.Checked = True, 1, 0)
        Dim l_Thong_Goi = If(COB_7_8.Checked = True, 1, 0)
        Dim l_Dai_Kep = If(cob_dai_Kep.Checked = True, 1, 0)
        Dim l_Tiet_kiem_Nhip3 = If(cb_TietKiem3.Checked = True, 1, 0)
        Dim l_Tiet_kiem_Nhip4 = If(cb_TietKiem4.Checked = True, 1, 0)
        Dim l_tiet_kiem_Nhip5 = If(cb_TietKiem5.Checked = True, 1, 0)
        Dim l_tiet_kiem_Nhip6 = If(cb_TietKiem6.Checked = True, 1, 0)
        ' The radio group becomes a code: mc_thuong gives 1, mc_lech_trai gives 2, mc_lech_phai
        ' gives 3, and 0 if none is checked.
        Dim l_moc_noi = If(mc_thuong.Checked = True, 1, If(mc_lech_trai.Checked = True, 2, If(mc_lech_phai.Checked = True, 3, 0)))
        Dim l_Loai_Dam_Lat_Nguoc = If(cb_Thep_Lat_Nguoc.Checked = True, 1, 0)
        Dim l_Moc_thep_de = If(cb_Moc_thep_de.Checked = True, 1, 0)
        Dim l_Kieu_bo_tri_dai = If(cb_Kieu_bo_tri_dai.Checked = True, 1, 0)
        Dim l_Noi_So_Le_CC = If(cb_NoiSoLeCC.Checked = True, 1, 0)
        '
        Dim l_Loai_Mong_Can = If(Thong_thuong.Checked = True, 1, If(Lech_PHAI1.Checked = True, 2, If(Lech_TRAI1.Checked = True, 3, If(Lech_2_ben.Checked = True, 4, 0))))
        ' The same check box is also passed as a Boolean to every preview redraw, so its state
        ' affects the picture as well as the stored record.
        Dim l_Dam_BangMep = If(cob_dam_mep.Checked = True, 1, 0)
        '
        Dim DSach = TrucHelper.ChuyenListViewThanhDanhSach(Liv_MB)
        ' The axis rows are taken from Liv_MB first and passed last. Every other value goes in as
        ' raw text or a flag, in the exact positional order of Them_MB's parameters, so inserting
        ' a field means changing both sides in step.
        TrucHelper.Them_MB(lb_MB, lib_cc, txtTenCauKien.Text, txtSoLuong.Text,
        txt_Trai.Text, txt_Phai.Text, l_Loai_Mong_Can, l_Dam_BangMep, txtB.Text, txt_B1.Text, txtH1.Text, txtH2.Text, txtHD.Text, txtBD.Text, txtCDCC.Text,
        txtCDTN.Text, txtCDM.Text, txt_RongXcc.Text, txt_MepTraiDenTim.Text, txt_RongYcc.Text, txt_CaoHcc.Text,
        Fi1.Text, A1.Text, Fi2.Text, A2.Text, SL3.Text, Fi3.Text, SL4.Text, Fi4.Text, SL5.Text, Fi5.Text, SL6.Text, Fi6.Text, SL7.Text, Fi7.Text,
        Fi8.Text, A8.Text, FiDai.Text, ADai.Text, l_Thong_go, l_Thong_Nhip, l_Thong_Goi, l_Dai_Kep, l_Tiet_kiem_Nhip3, l_Tiet_kiem_Nhip4, l_tiet_kiem_Nhip5, l_tiet_kiem_Nhip6, l_moc_noi, l_Loai_Dam_Lat_Nguoc,
        BoSungGoi.Text, BoSungNhip.Text, l_Moc_thep_de, l_Kieu_bo_tri_dai, l_Noi_So_Le_CC, DSach)
    End Sub
    '***Sửa móng băng
    Private Sub SuaMB_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SuaMB.Click
        ' Same codes as the add handler: Thong_thuong 1, Lech_PHAI1 2, Lech_TRAI1 3, Lech_2_ben 4,
        ' and 0 when none is checked.
        Dim l_Loai_Mong_Can = If(Thong_thuong.Checked = True, 1, If(Lech_PHAI1.Checked = True, 2, If(Lech_TRAI1.Checked = True, 3, If(Lech_2_ben.Checked = True, 4, 0))))
        Dim l_Dam_BangMep = If(cob_dam_mep.Checked = True, 1, 0)
        Dim l_Thong_go = If(COB_5.Checked = True, 1, 0)
        Dim l_Thong_Nhip = If(COB_6.Checked = True, 1, 0)
        Dim l_Thong_Goi = If(COB_7_8.Checked = True, 1, 0)
        Dim l_Dai_Kep = If(cob_dai_Kep.Checked = True, 1, 0)
        Dim l_Tiet_kiem_Nhip3 = If(cb_TietKiem3.Checked = True, 1, 0)
        Dim l_Tiet_kiem_Nhip4 = If(cb_TietKiem4.Checked = True, 1, 0)
        Dim l_tiet_kiem_Nhip5 = If(cb_TietKiem5.Checked = True, 1, 0)
        Dim l_tiet_kiem_Nhip6 = If(cb_TietKiem6.Checked = True, 1, 0)
        ' Same encoding as in the add handler, so a record saved here reads back identically in
        ' lb_MB_SelectedIndexChanged.
        Dim l_moc_noi = If(mc_thuong.Checked = True, 1, If(mc_lech_trai.Checked = True, 2, If(mc_lech_phai.Checked = True, 3, 0)))
        Dim l_Loai_Dam_Lat_Nguoc = If(cb_Thep_Lat_Nguoc.Checked = True, 1, 0)
        Dim l_Moc_thep_de = If(cb_Moc_thep_de.Checked = True, 1, 0)
        Dim l_Kieu_bo_tri_dai = If(cb_Kieu_bo_tri_dai.Checked = True, 1, 0)
        Dim l_Noi_So_Le_CC = If(cb_NoiSoLeCC.Checked = True, 1, 0)
        ' Built before Sua_MB runs, so the record receives the rows as they are at the moment of
        ' the click.
        Dim DSach = TrucHelper.ChuyenListViewThanhDanhSach(Liv_MB)
        ' Sua_MB gets the same argument list as Them_MB plus Liv_MB itself, placed before the
        ' converted row list.
        TrucHelper.Sua_MB(lb_MB, lib_cc, txtTenCauKien.Text, txtSoLuong.Text, txt_Trai.Text, txt_Phai.Text, l_Loai_Mong_Can, l_Dam_BangMep, txtB.Text, txt_B1.Text, txtH1.Text, txtH2.Text,
                          txtHD.Text, txtBD.Text, txtCDCC.Text, txtCDTN.Text, txtCDM.Text, txt_RongXcc.Text, txt_MepTraiDenTim.Text, txt_RongYcc.Text, txt_CaoHcc.Text,
                          Fi1.Text, A1.Text, Fi2.Text, A2.Text, SL3.Text, Fi3.Text, SL4.Text, Fi4.Text, SL5.Text, Fi5.Text, SL6.Text, Fi6.Text, SL7.Text, Fi7.Text,
                          Fi8.Text, A8.Text, FiDai.Text, ADai.Text, l_Thong_go, l_Thong_Nhip, l_Thong_Goi, l_Dai_Kep, l_Tiet_kiem_Nhip3, l_Tiet_kiem_Nhip4, l_tiet_kiem_Nhip5,
                          l_tiet_kiem_Nhip6, l_moc_noi, l_Loai_Dam_Lat_Nguoc, BoSungGoi.Text, BoSungNhip.Text, l_Moc_thep_de, l_Kieu_bo_tri_dai, l_Noi_So_Le_CC, Liv_MB, DSach)
        '
        If l_Loai_Mong_Can = 1 Then
            ' After Sua_MB, the controls are set again from the codes captured beforehand. A code
            ' of 0 matches no branch, so that radio group keeps whatever state it has.
            Thong_thuong.Checked = True
        ElseIf l_Loai_Mong_Can = 2 Then
            Lech_PHAI1.Checked = True
        ElseIf l_Loai_Mong_Can = 3 Then
            Lech_TRAI1.Checked = True
        ElseIf l_Loai_Mong_Can = 4 Then
            Lech_2_ben.Checked = True
        End If
        '
        If l_Dam_BangMep = 1 Then
            ' Each flag here maps 1 to checked and anything else to unchecked, mirroring how it
            ' was encoded above.
            cob_dam_mep.Checked = True
        Else : cob_dam_mep.Checked = False
        End If
        '
        If l_Thong_go = 1 Then
            COB_5.Checked = True
        Else : COB_5.Checked = False
        End If
        '
        If l_Thong_Nhip = 1 Then
            COB_6.Checked = True
        Else : COB_6.Checked = False
        End If
        '
        If l_Thong_Goi = 1 Then
            COB_7_8.Checked = True
        Else : COB_7_8.Checked = False
        End If
        '
        If l_Dai_Kep = 1 Then
            cob_dai_Kep.Checked = True
        Else : cob_dai_Kep.Checked = False
        End If
        '
        If l_Tiet_kiem_Nhip3 = 1 Then
            cb_TietKiem3.Checked = True
        Else : cb_TietKiem3.Checked = False
        End If
        '
        If l_Tiet_kiem_Nhip4 = 1 Then
            cb_TietKiem4.Checked = True
        Else : cb_TietKiem4.Checked = False
        End If
        '
        If l_tiet_kiem_Nhip5 = 1 Then
            cb_TietKiem5.Checked = True
        Else : cb_TietKiem5.Checked = False
        End If
        '
        If l_tiet_kiem_Nhip6 = 1 Then
            cb_TietKiem6.Checked = True
        Else : cb_TietKiem6.Checked = False
        End If
        '
        If l_moc_noi = 1 Then
            ' As with the footing type, a moc_noi code of 0 leaves all three radio buttons
            ' untouched.
            mc_thuong.Checked = True
        ElseIf l_moc_noi = 2 Then
            mc_lech_trai.Checked = True
        ElseIf l_moc_noi = 3 Then
            mc_lech_phai.Checked = True
        End If
        '
        If l_Loai_Dam_Lat_Nguoc = 1 Then
            cb_Thep_Lat_Nguoc.Checked = True
        Else : cb_Thep_Lat_Nguoc.Checked = False
        End If
        '
        If l_Moc_thep_de = 1 Then
            cb_Moc_thep_de.Checked = True
        Else : cb_Moc_thep_de.Checked = False
        End If
        '
        If l_Kieu_bo_tri_dai = 1 Then
            cb_Kieu_bo_tri_dai.Checked = True
        Else : cb_Kieu_bo_tri_dai.Checked = False
        End If
        '
        Dim _Ve As Ve_form_MongBang
        _Ve = New Ve_form_MongBang()
        ' Redraws the preview from the current Liv_MB rows, the two margin boxes and the
        ' cob_dam_mep state just restored above.
        _Ve.Ve_Form_MongBang(PicMB, Liv_MB, txt_Trai, txt_Phai, cob_dam_mep.Checked)
    End Sub
    '***Xóa móng băng
    Private Sub XoaMB_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles XoaMB.Click
        ' Xoa_MB works from the lb_MB selection. The preview is drawn while the axis rows still
        ' exist, and the rows and picture are cleared afterwards.
        TrucHelper.Xoa_MB(lb_MB, lib_cc)
        Dim _Ve As Ve_form_MongBang
        _Ve = New Ve_form_MongBang()
        _Ve.Ve_Form_MongBang(PicMB, Liv_MB, txt_Trai, txt_Phai, cob_dam_mep.Checked)
        ' lib_cc is refilled from SYS_LIST_CC here and emptied again at the end of the handler, so
        ' the box is left empty.
        TrucHelper.HienThiDanhSach_CC(lib_cc)
        ' Rows are removed from the highest index down so the remaining indexes don't shift. With
        ' 3 rows, indexes 2, 1 and 0 are removed in turn.
        For i = Liv_MB.Items.Count - 1 To 0 Step -1
            Liv_MB.Items.RemoveAt(i)
        Next
        ' A new blank bitmap the size of the picture box replaces the preview that was just drawn.
        PicMB.Image = New Bitmap(PicMB.Width, PicMB.Height)
        lib_cc.Items.Clear()
    End Sub
    Private Sub XoaHetMB_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles XoaHetMB.Click
        ' Clears every footing record. The module's column list is also cleared before lib_cc is
        ' refreshed, so no column entry survives.
        TrucHelper.XoaHet_MB(lb_MB, lib_cc)
        Dim _Ve As Ve_form_MongBang
        _Ve = New Ve_form_MongBang()
        _Ve.Ve_Form_MongBang(PicMB, Liv_MB, txt_Trai, txt_Phai, cob_dam_mep.Checked)
        mdl_MongBangNew.SYS_LIST_CC.Clear()
        TrucHelper.HienThiDanhSach_CC(lib_cc)
        For i = Liv_MB.Items.Count - 1 To 0 Step -1
            Liv_MB.Items.RemoveAt(i)
        Next
        PicMB.Image = New Bitmap(PicMB.Width, PicMB.Height)
        lib_cc.Items.Clear()
    End Sub
    '
    Private Sub lb_MB_SelectedIndexChanged(sender As Object, e As EventArgs) Handles lb_MB.SelectedIndexChanged
        ' The selected text is matched against TenCK, and the first record with that name is used,
        ' so a duplicate name always loads the earlier record.
        Dim tenMongBang As String = CStr(lb_MB.SelectedItem)
        Dim mongBang As TrucHelper.MongBangNew = Nothing
        For Each mb In SYS_LIST_MB
            If mb.TenCK = tenMongBang Then
                mongBang = mb
                Exit For
            End If
        Next

        ' When no record matches, the handler leaves every control unchanged.
        If mongBang Is Nothing Then Exit Sub

        With mongBang
            ' CStr formats the numbers with the current culture, which is the same culture CDbl
            ' uses when these boxes are read back.
            txtTenCauKien.Text = .TenCK
            txtSoLuong.Text = CStr(.SL)
            txt_Trai.Text = CStr(.MepTrai)
            txt_Phai.Text = CStr(.MepPhai)
            ' Reverses the footing-type encoding. A value outside 1–4 leaves the radio group as it
            ' was.
            If .LoaiMCD = 1 Then
                Thong_thuong.Checked = True
            ElseIf .LoaiMCD = 2 Then
                Lech_PHAI1.Checked = True
            ElseIf .LoaiMCD = 3 Then
                Lech_TRAI1.Checked = True
            ElseIf .LoaiMCD = 4 Then
                Lech_2_ben.Checked = True
            End If
            If .DamBangMep = 1 Then
                cob_dam_mep.Checked = True
            Else : cob_dam_mep.Checked = False
            End If
            txtB.Text = CStr(.B)
            txt_B1.Text = CStr(.B1)
            txtH1.Text = CStr(.H1)
            txtH2.Text = CStr(.H2)
            txtHD.Text = CStr(.HD)
            txtBD.Text = CStr(.BD)
            txtCDCC.Text = CStr(.CDCC)
            txtCDTN.Text = CStr(.CDTN)
            txtCDM.Text = CStr(.CDM)
            txt_RongXcc.Text = CStr(.Xcc)
            txt_MepTraiDenTim.Text = CStr(.X1cc)
            txt_RongYcc.Text = CStr(.Ycc)
            txt_CaoHcc.Text = CStr(.HCC)

            ' The bar fields are written back in the same order the add and edit handlers read
            ' them.
            Fi1.Text = CStr(.Fi1)
            A1.Text = CStr(.a1)
            Fi2.Text = CStr(.Fi2)
            A2.Text = CStr(.a2)
            SL3.Text = CStr(.sl3)
            Fi3.Text = CStr(.Fi3)
            SL4.Text = CStr(.sl4)
            Fi4.Text = CStr(.Fi4)
            SL5.Text = CStr(.sl5)
            Fi5.Text = CStr(.Fi5)
            SL6.Text = CStr(.sl6)
            Fi6.Text = CStr(.Fi6)
            SL7.Text = CStr(.sl7)
            Fi7.Text = CStr(.Fi7)
            Fi8.Text = CStr(.Fi8)
            A8.Text = CStr(.a8)
            FiDai.Text = CStr(.FiDai)
            ADai.Text = CStr(.aDai)
            BoSungGoi.Text = CStr(.BoSungGoi)
            BoSungNhip.Text = CStr(.BoSungNhip)
            ' Stored flags equal to 1 check their box, and any other value clears it.
            If .Nhom5 = 1 Then
                COB_5.Checked = True
            Else : COB_5.Checked = False
            End If

            If .Nhom6 = 1 Then
                COB_6.Checked = True
            Else : COB_6.Checked = False
            End If
            If .Nhom78 = 1 Then
                COB_7_8.Checked = True
            Else : COB_7_8.Checked = False
            End If
            If .DaiKep = 1 Then
                cob_dai_Kep.Checked = True
            Else : cob_dai_Kep.Checked = False
            End If
            If .TietKiem3 = 1 Then
                cb_TietKiem3.Checked = True
            Else : cb_TietKiem3.Checked = False
            End If
            If .TietKiem4 = 1 Then
                cb_TietKiem4.Checked = True
            Else : cb_TietKiem4.Checked = False
            End If
            If .TietKiem5 = 1 Then
                cb_TietKiem5.Checked = True
            Else : cb_TietKiem5.Checked = False
            End If
            If .TietKiem6 = 1 Then
                cb_TietKiem6.Checked = True
            Else : cb_TietKiem6.Checked = False
            End If

            ' Reverses the moc_noi code. A stored 0 leaves the three radio buttons unchanged.
            If .LoaiMCN = 1 Then
                mc_thuong.Checked = True
            ElseIf .LoaiMCN = 2 Then
                mc_lech_trai.Checked = True
            ElseIf .LoaiMCN = 3 Then
                mc_lech_phai.Checked = True
            End If

            If .Loai_DamLatNguoc = 1 Then
                cb_Thep_Lat_Nguoc.Checked = True
            Else : cb_Thep_Lat_Nguoc.Checked = False
            End If
            If .Moc_thep_de = 1 Then
                cb_Moc_thep_de.Checked = True
            Else : cb_Moc_thep_de.Checked = False
            End If
            If .Kieu_bo_tri_dai = 1 Then
                cb_Kieu_bo_tri_dai.Checked = True
            Else : cb_Kieu_bo_tri_dai.Checked = False
            End If
            If .NoiSoLeCC = 1 Then
                cb_NoiSoLeCC.Checked = True
            Else : cb_NoiSoLeCC.Checked = False
            End If
            'PIC
            Liv_MB.Items.Clear()
            ' Rows are rebuilt with sub-items in a fixed order: STT, L, ToaDo, RongCCotX,
            ' MepTraiDenTimX, RongCCotY, CaoCCot. btn_sua_cc_Click relies on this and writes to
            ' sub-items 3, 5 and 6.
            For Each d In .DanhSachTruc
                Dim x As New ListViewItem(d.STT.ToString())
                x.SubItems.Add(d.L.ToString())
                x.SubItems.Add(d.ToaDo.ToString())
                x.SubItems.Add(d.RongCCotX.ToString())
                x.SubItems.Add(d.MepTraiDenTimX.ToString())
                x.SubItems.Add(d.RongCCotY.ToString())
                x.SubItems.Add(d.CaoCCot.ToString())
                Liv_MB.Items.Add(x)
            Next
            ' The previous footing's column entries are dropped before the new ones are loaded.
            SYS_LIST_CC.Clear()
            lib_cc.Items.Clear()

            Dim index As Integer = 1
            ' A missing or empty column list leaves SYS_LIST_CC and lib_cc empty. Otherwise ToList
            ' gives SYS_LIST_CC a new list object, so adding to or removing from it doesn't change
            ' the record's own list.
            If .DanhSachCoCot Is Nothing OrElse .DanhSachCoCot.Count = 0 Then
            Else
                SYS_LIST_CC = .DanhSachCoCot.ToList()
                HienThiDanhSach_CC(lib_cc)
            End If

            Dim _Ve As Ve_form_MongBang
            _Ve = New Ve_form_MongBang()
            ' The preview is drawn only after Liv_MB has been rebuilt for the selected record.
            _Ve.Ve_Form_MongBang(PicMB, Liv_MB, txt_Trai, txt_Phai, cob_dam_mep.Checked)

        End With
    End Sub
    '
    Private Sub btn_them_cc_Click(sender As Object, e As EventArgs) Handles btn_them_cc.Click
        ' Column sizes come from the same txt_RongXcc, txt_RongYcc and txt_CaoHcc boxes that the
        ' footing form shows. Both list boxes are handed to Them_CC.
        TrucHelper.Them_CC(lib_cc, lb_MB, Ten_CC.Text, SL_CC.Text, txt_RongXcc.Text, txt_RongYcc.Text, txt_CaoHcc.Text, SL_fa1.Text, DK_fa1.Text, SL_fa2.Text, SL_fa3.Text, DK_dai.Text, A_dai.Text)
    End Sub

    Private Sub btn_sua_cc_Click(sender As Object, e As EventArgs) Handles btn_sua_cc.Click
        ' The index is read before Sua_CC runs and is reused as a Liv_MB row index, so the nth
        ' column entry is paired with the nth axis row.
        Dim selectedIndex As Integer = lib_cc.SelectedIndex
        TrucHelper.Sua_CC(lib_cc, Ten_CC.Text, SL_CC.Text, txt_RongXcc.Text, txt_RongYcc.Text, txt_CaoHcc.Text, SL_fa1.Text, DK_fa1.Text, SL_fa2.Text, SL_fa3.Text, DK_dai.Text, A_dai.Text)

        ' Cập nhật trực tiếp giá trị từ TextBox vào Liv_MB
        If selectedIndex >= 0 AndAlso selectedIndex < Liv_MB.Items.Count Then

            ' Cập nhật các giá trị trong ListView
            Liv_MB.Items(selectedIndex).SubItems(3).Text = txt_RongXcc.Text
            ' Sub-items 3, 5 and 6 are RongCCotX, RongCCotY and CaoCCot in the column order built
            ' by the footing selection handler.
            Liv_MB.Items(selectedIndex).SubItems(5).Text = txt_RongYcc.Text
            Liv_MB.Items(selectedIndex).SubItems(6).Text = txt_CaoHcc.Text

            ' Cập nhật thêm danh sách cột theo tên cấu kiện nếu cần đồng bộ với SYS_LIST_MB
            Dim mongBang = SYS_LIST_MB.FirstOrDefault(Function(x) x.TenCK = txtTenCauKien.Text)
            ' The record is found by the name in txtTenCauKien, not by the lb_MB selection. The
            ' count check keeps selectedIndex within DanhSachTruc as well as within Liv_MB.
            If mongBang IsNot Nothing AndAlso selectedIndex < mongBang.DanhSachTruc.Count Then
                Dim d = mongBang.DanhSachTruc(selectedIndex)
                ' Read with the current culture, as Sua_CC above reads them.
                d.RongCCotX = CDbl(txt_RongXcc.Text)
                ' CDbl throws InvalidCastException for text that isn't a number, such as an empty
                ' box, so all three boxes must hold numbers whenever this branch runs.
                d.RongCCotY = CDbl(txt_RongYcc.Text)
                d.CaoCCot = CDbl(txt_CaoHcc.Text)
                ' Writing d back keeps the change even when the list holds a value type, where d
                ' would only be a copy.
                mongBang.DanhSachTruc(selectedIndex) = d
            End If
        End If
        Dim _Ve As Ve_form_MongBang
        _Ve = New Ve_form_MongBang()
        ' Redraws with the edited Liv_MB sizes, whether or not a matching record was found.
        _Ve.Ve_Form_MongBang(PicMB, Liv_MB, txt_Trai, txt_Phai, cob_dam_mep.Checked)
    End Sub

    Private Sub btn_xoa_cc_Click(sender As Object, e As EventArgs) Handles btn_xoa_cc.Click
        ' Delete routines receive both list boxes, so they can act on the selected column within
        ' the selected footing.
        TrucHelper.Xoa_CC(lib_cc, lb_MB)
    End Sub

    Private Sub btn_XoaHet_cc_Click(sender As Object, e As EventArgs) Handles btn_XoaHet_cc.Click
        TrucHelper.XoaHet_CC(lib_cc, lb_MB)
    End Sub

    Private Sub lib_cc_SelectedIndexChanged(sender As Object, e As EventArgs) Handles lib_cc.SelectedIndexChanged
        ' Columns are matched by Ten_CC, and the first entry with that name wins.
        Dim tenCoCot As String = CStr(lib_cc.SelectedItem)
        Dim CoCot As TrucHelper.CoCot = Nothing
        For Each cc In SYS_LIST_CC
            If cc.Ten_CC = tenCoCot Then
                CoCot = cc
                Exit For
            End If
        Next
        '
        If CoCot Is Nothing Then Exit Sub
        ' Loading a column overwrites txt_RongXcc, txt_RongYcc and txt_CaoHcc, which the footing
        ' handlers also read.
        With CoCot
            Ten_CC.Text = .Ten_CC
            SL_CC.Text = CStr(.SL_CC)
            txt_RongXcc.Text = CStr(.Xcc)
            txt_RongYcc.Text = CStr(.Ycc)
            txt_CaoHcc.Text = CStr(.Hcc)

            SL_fa1.Text = CStr(.SL_fa1)
            DK_fa1.Text = CStr(.DK_fa1)
            SL_fa2.Text = CStr(.SL_fa2)
            SL_fa3.Text = CStr(.SL_fa3)
            DK_dai.Text = CStr(.DK_dai)
            A_dai.Text = CStr(.A_dai)
        End With
    End Sub
    '
    Private Sub bVe1CC_Click(sender As Object, e As EventArgs) Handles bVe1CC.Click
        ' The document lock covers the whole drawing step, and Using releases it on every exit,
        ' including the early return after a failed license check.
        Using docLock As Autodesk.AutoCAD.ApplicationServices.DocumentLock = EDs.DOC().LockDocument()

            'Tắt Form
            Me.Hide()
            '
            Dim l_Loai_Mong_Can = If(Thong_thuong.Checked = True, 1, If(Lech_PHAI1.Checked = True, 2, If(Lech_TRAI1.Checked = True, 3, If(Lech_2_ben.Checked = True, 4, 0))))
            Dim l_Dam_BangMep = If(cob_dam_mep.Checked = True, 1, 0)
            Dim l_moc_noi = If(mc_thuong.Checked = True, 1, If(mc_lech_trai.Checked = True, 2, If(mc_lech_phai.Checked = True, 3, 0)))
            ' These are the only codes recomputed here. All other values are read from the text
            ' boxes when Ve_Co_Cot is called.
            Dim l_noiSoLeCC = If(cb_NoiSoLeCC.Checked = True, 1, 0)
            '
            '
            Dim ACTIVE_LOCK_CJSC As Active_main = New Active_main
            '
            If ACTIVE_LOCK_CJSC.Kiem_Tra_Ban_Quyen99() = False Then
                '
                ' HIỆN FORM ACTIVE
                Autodesk.AutoCAD.ApplicationServices.Application.ShowModalDialog(ACTIVE_LOCK_CJSC)
                '
                Exit Sub
                '
            End If
            '
            mdl_ve.ChonDiemChen(Autodesk.AutoCAD.Geometry.Point3d.Origin, mdl_ve.pt, "Chọn vị trí đặt móng...")
            '
            Dim _Vecc = New Ve_Mong_bang_CAD()
            _Vecc.Ve_Co_Cot(txtTenCauKien.Text, mdl_MatBangLuoi.ToDouble(txtSoLuong.Text, 1), mdl_MatBangLuoi.ToDouble(txt_Trai.Text, 700), mdl_MatBangLuoi.ToDouble(txt_Phai.Text, 700),
                            l_Loai_Mong_Can, l_Dam_BangMep, mdl_MatBangLuoi.ToDouble(txtB.Text, 1400), mdl_MatBangLuoi.ToDouble(txt_B1.Text, 700), mdl_MatBangLuoi.ToDouble(txtH1.Text, 250), mdl_MatBangLuoi.ToDouble(txtH2.Text, 250),
                            mdl_MatBangLuoi.ToDouble(txtHD.Text, 700), mdl_MatBangLuoi.ToDouble(txtBD.Text, 440), mdl_MatBangLuoi.ToDouble(txtCDCC.Text, -50), mdl_MatBangLuoi.ToDouble(txtCDTN.Text, -600),
                            mdl_MatBangLuoi.ToDouble(txtCDM.Text, -1950), Ten_CC.Text, mdl_MatBangLuoi.ToDouble(SL_CC.Text, 1), mdl_MatBangLuoi.ToDouble(txt_RongXcc.Text, 300), mdl_MatBangLuoi.ToDouble(txt_RongYcc.Text, 300), mdl_MatBangLuoi.ToDouble(txt_CaoHcc.Text, 1000),
                            mdl_MatBangLuoi.ToDouble(SL_fa1.Text, 4), mdl_MatBangLuoi.ToDouble(DK_fa1.Text, 18), mdl_MatBangLuoi.ToDouble(SL_fa2.Text, 1), mdl_MatBangLuoi.ToDouble(SL_fa3.Text, 1), mdl_MatBangLuoi.ToDouble(DK_dai.Text, 6), mdl_MatBangLuoi.ToDouble(A_dai.Text, 150),
                            l_moc_noi, TrucHelper.ChuyenListViewThanhDanhSach(Liv_MB), mdl_ve.pt, l_noiSoLeCC)
            ' The form closes only on this path. If the license check fails, the form stays hidden
            ' and is not closed.
            Me.Close()
        End Using
    End Sub
End Class
