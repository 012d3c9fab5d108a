' Manages a form's list of footings in lb_MB and their column entries in lib_cc, backed by the
' shared lists SYS_LIST_MB and SYS_LIST_CC. Add and edit read every text box through CDbl, turn
' each check box into a 1/0 Double and each option group into a numeric code, and pass them with a
' snapshot of the Liv_MB grid to TrucHelper. Selecting a footing reverses that path: its stored
' fields and codes are written back into the controls, and Liv_MB and lib_cc are rebuilt from its
' lists. Most actions end by redrawing PicMB through Ve_form_MongBang, which reads Liv_MB,
' txt_Trai, txt_Phai and cob_dam_mep, so those controls must be filled first.
Partial Public Class Mong_bang_new
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Hide and show control
    ''' </summary>
    Public Sub An_hien_MC_mong()
        ' Exactly one of pic_mb_ok, pic_mb_trai and pic_mb_phai is shown, matching the checked
        ' option, and PictureBox1 is shown in every branch; if none of the three options is
        ' checked, visibility is left as it was.
        If mc_thuong.Checked = True Then
            PictureBox1.Visible = True
            pic_mb_ok.Visible = True
            pic_mb_phai.Visible = False
            pic_mb_trai.Visible = False
        ElseIf mc_lech_trai.Checked = True Then
            PictureBox1.Visible = True
            pic_mb_ok.Visible = False
            pic_mb_phai.Visible = False
            pic_mb_trai.Visible = True
        ElseIf mc_lech_phai.Checked = True Then
            PictureBox1.Visible = True
            pic_mb_ok.Visible = False
            pic_mb_phai.Visible = True
            pic_mb_trai.Visible = False
        End If
    End Sub


    ''' <summary>
    ''' Kiểm tra checkbox, và ẩn hiện không khai báo nhóm thép
    ''' </summary>
    Public Sub Checkbox_ok()
        '---Kiểm tra checkbox cob_78
        If COB_7_8.Checked = True Then
            ' Checking COB_7_8 shows its bar inputs and puts 2 into SL7; unchecking hides them and
            ' puts 0, so a hidden group always reaches ThemMB/SuaMB as a count of zero. Any count
            ' the user typed is overwritten whenever this runs, and the integer is turned into
            ' text by implicit conversion.
            Me.Label33.Show()
            Me.SL7.Show()
            Me.Label32.Show()
            Me.Fi7.Show()
            Me.Label36.Show()
            Me.Label35.Show()
            Me.Fi8.Show()
            Me.Label34.Show()
            Me.A8.Show()
            SL7.Text = 2
        Else
            Me.Label33.Hide()
            Me.SL7.Hide()
            Me.Label32.Hide()
            Me.Fi7.Hide()
            Me.Label36.Hide()
            Me.Label35.Hide()
            Me.Fi8.Hide()
            Me.Label34.Hide()
            Me.A8.Hide()
            SL7.Text = 0
        End If
        '------------------------------------------------------------
        '---Kiểm tra checkbox cob_6
        If COB_6.Checked = True Then
            ' Same rule for COB_6: shown with a default count of 2, hidden with a count of 0.
            Me.SL6.Show()
            Me.Label24.Show()
            Me.Fi6.Show()
            SL6.Text = 2
        Else
            Me.SL6.Hide()
            Me.Label24.Hide()
            Me.Fi6.Hide()
            SL6.Text = 0
        End If
        ''-------------------------------------------------------------
        '---Kiểm tra checkbox cob_5
        If COB_5.Checked = True Then
            ' Same rule for COB_5: shown with a default count of 2, hidden with a count of 0.
            Me.SL5.Show()
            Me.Label23.Show()
            Me.Fi5.Show()
            SL5.Text = 2
        Else
            Me.SL5.Hide()
            Me.Label23.Hide()
            Me.Fi5.Hide()
            SL5.Text = 0
        End If
        '--------------------------------------------------------------
    End Sub

#Region "Mong băng"
    '----Thêm xoa sửa mong băng
    Private Sub ThemMB_Click(sender As Object, e As EventArgs) Handles ThemMB.Click
        ' Each check box becomes a Double 1 or 0 so it fits the all-Double argument list of
        ' Them_MB. Every text box is passed through CDbl, so an empty or non-numeric entry throws
        ' before Them_MB is called and nothing is added.
        Dim COB_5_e As Double = If(COB_5.Checked, 1, 0)
        Dim COB_6_e As Double = If(COB_6.Checked, 1, 0)
        Dim COB_7_8_e As Double = If(COB_7_8.Checked, 1, 0)
        Dim COB_Dai_kep_E As Double = If(cob_dai_Kep.Checked, 1, 0)
        Dim cb_TietKiem3_e As Double = If(cb_TietKiem3.Checked, 1, 0)
        Dim cb_TietKiem4_e As Double = If(cb_TietKiem4.Checked, 1, 0)
        Dim cb_TietKiem5_e As Double = If(cb_TietKiem5.Checked, 1, 0)
        Dim cb_TietKiem6_e As Double = If(cb_TietKiem6.Checked, 1, 0)
        ' Option groups are packed into one code by nested If: mc_thuong gives 1, mc_lech_trai 2,
        ' mc_lech_phai 3, and 0 when none is checked. The first checked option in this order wins.
        Dim MC_Loai_e As Double = If(mc_thuong.Checked, 1, If(mc_lech_trai.Checked, 2, If(mc_lech_phai.Checked, 3, 0)))
        Dim thep_lat_nguoc_e As Double = If(cb_Thep_Lat_Nguoc.Checked, 1, 0)
        Dim moc_thep_de_e As Double = If(cb_Moc_thep_de.Checked, 1, 0)
        Dim kieu_dai_e As Double = If(cb_Kieu_bo_tri_dai.Checked, 1, 0)
        Dim lap_thep_le_e As Double = If(cb_NoiSoLeCC.Checked, 1, 0)
        ' Same packing for the second option group: Thong_thuong 1, Lech_PHAI1 2, Lech_TRAI1 3,
        ' Lech_2_ben 4, else 0. For example, with only Lech_TRAI1 checked the first two tests fail
        ' and the code is 3.
        Dim LoaiMCD As Double = If(Thong_thuong.Checked, 1, If(Lech_PHAI1.Checked, 2, If(Lech_TRAI1.Checked, 3, If(Lech_2_ben.Checked, 4, 0))))
        ' The result is passed with the Liv_MB rows, which ChuyenListViewThanhDanhSach turns into
        ' a list of DanhSachInfo so they can be stored with the footing.
        Dim cob_dam_da_mep_cd As Double = If(cob_dam_mep.Checked, 1, 0)
        '----Them liv list----
        Dim danhsachListView As List(Of DanhSachInfo) = TrucHelper.ChuyenListViewThanhDanhSach(Liv_MB)
        'Gọi về hàm tạo mới trong module
        TrucHelper.Them_MB(lb_MB, lib_cc, txtTenCauKien.Text, CDbl(txtSoLuong.Text), CDbl(txt_Trai.Text), CDbl(txt_Phai.Text), LoaiMCD, cob_dam_da_mep_cd, CDbl(txtB.Text), CDbl(txt_B1.Text), CDbl(txtH1.Text), CDbl(txtH2.Text), CDbl(txtHD.Text), CDbl(txtBD.Text), CDbl(txtCDCC.Text), CDbl(txtCDTN.Text), CDbl(txtCDM.Text), CDbl(txt_RongXcc.Text), CDbl(txt_MepTraiDenTim.Text), CDbl(txt_RongYcc.Text), CDbl(txt_CaoHcc.Text), CDbl(Fi1.Text), CDbl(A1.Text), CDbl(Fi2.Text), CDbl(A2.Text), CDbl(SL3.Text), CDbl(Fi3.Text), CDbl(SL4.Text), CDbl(Fi4.Text), CDbl(SL5.Text), CDbl(Fi5.Text), CDbl(SL6.Text), CDbl(Fi6.Text), CDbl(SL7.Text), CDbl(Fi7.Text), CDbl(Fi8.Text), CDbl(A8.Text), CDbl(FiDai.Text), CDbl(ADai.Text), COB_5_e, COB_6_e, COB_7_8_e, COB_Dai_kep_E, cb_TietKiem3_e, cb_TietKiem4_e, cb_TietKiem5_e, cb_TietKiem6_e, MC_Loai_e, thep_lat_nguoc_e, CDbl(BoSungGoi.Text), CDbl(BoSungNhip.Text), moc_thep_de_e, kieu_dai_e, lap_thep_le_e, danhsachListView)
    End Sub

    '1.XOA MONG BANG
    Private Sub XoaMB_Click(sender As Object, e As EventArgs) Handles XoaMB.Click
        ' Xoa_MB works on the selected footing, and the plan is drawn from the current grid before
        ' the grid is emptied. Later the image is replaced by a blank bitmap of the same size.
        Xoa_MB(lb_MB, lib_cc)
        Dim mb_hieuChinh As New Ve_form_MongBang
        mb_hieuChinh.Ve_Form_MongBang(PicMB, Liv_MB, txt_Trai, txt_Phai, cob_dam_mep.Checked)
        '------ Cập nhật hiển thị listbox
        TrucHelper.HienThiDanhSach_CC(lib_cc)
        'Xoa het toa do cot
        ' -----1. Xóa dữ liệu trong ListView (Liv_MB)
        For i As Integer = Liv_MB.Items.Count - 1 To 0 Step -1
            ' Removing from the last index down keeps the indices of the remaining items valid
            ' while the loop runs.
            Liv_MB.Items.RemoveAt(i)
        Next
        '--- 2. Xóa hình của PictureBox (PicMB)
        PicMB.Image = New Bitmap(PicMB.Width, PicMB.Height)
        ' HienThiDanhSach_CC has just refilled lib_cc, so this leaves the column list box empty on
        ' screen. SYS_LIST_CC itself is not cleared in this handler.
        lib_cc.Items.Clear()
    End Sub

    'Xoa het
    Private Sub XoaHetMB_Click(sender As Object, e As EventArgs) Handles XoaHetMB.Click
        ' Same sequence as XoaMB_Click, except that SYS_LIST_CC is also emptied before lib_cc is
        ' refreshed, so no column data is left in memory.
        XoaHet_MB(lb_MB, lib_cc)
        Dim mb_hieuChinh As New Ve_form_MongBang
        mb_hieuChinh.Ve_Form_MongBang(PicMB, Liv_MB, txt_Trai, txt_Phai, cob_dam_mep.Checked)
        ' ---- XÓA SẠCH SAU CÙNG (QUAN TRỌNG NHẤT) ----
        SYS_LIST_CC.Clear()
        '------ Cập nhật hiển thị listbox
        TrucHelper.HienThiDanhSach_CC(lib_cc)
        'Xoa het toa do cot
        ' -----1. Xóa dữ liệu trong ListView (Liv_MB)
        For i As Integer = Liv_MB.Items.Count - 1 To 0 Step -1
            ' Reverse order for the same reason as in XoaMB_Click.
            Liv_MB.Items.RemoveAt(i)
        Next
        '--- 2. Xóa hình của PictureBox (PicMB)
        PicMB.Image = New Bitmap(PicMB.Width, PicMB.Height)
        ' Empties the list box again after the refresh, so lib_cc ends empty either way.
        lib_cc.Items.Clear()
    End Sub

    '2.SUA MONG BANG
    Private Sub SuaMB_Click(sender As Object, e As EventArgs) Handles SuaMB.Click

        ' Same encoding as ThemMB_Click, with identical codes, so Sua_MB stores values that
        ' lb_MB_SelectedIndexChanged can decode. Sua_MB also receives Liv_MB itself next to the
        ' converted row list.
        Dim LoaiMCD As Double = If(Thong_thuong.Checked, 1, If(Lech_PHAI1.Checked, 2, If(Lech_TRAI1.Checked, 3, If(Lech_2_ben.Checked, 4, 0))))
        Dim cob_dam_da_mep_cd As Double = If(cob_dam_mep.Checked, 1, 0)
        Dim COB_5_e As Double = If(COB_5.Checked, 1, 0)
        Dim COB_6_e As Double = If(COB_6.Checked, 1, 0)
        Dim COB_7_8_e As Double = If(COB_7_8.Checked, 1, 0)
        Dim COB_Dai_kep_E As Double = If(cob_dai_Kep.Checked, 1, 0)
        Dim cb_TietKiem3_e As Double = If(cb_TietKiem3.Checked, 1, 0)
        Dim cb_TietKiem4_e As Double = If(cb_TietKiem4.Checked, 1, 0)
        Dim cb_TietKiem5_e As Double = If(cb_TietKiem5.Checked, 1, 0)
        Dim cb_TietKiem6_e As Double = If(cb_TietKiem6.Checked, 1, 0)
        Dim MC_Loai_e As Double = If(mc_thuong.Checked, 1, If(mc_lech_trai.Checked, 2, If(mc_lech_phai.Checked, 3, 0)))
        Dim thep_lat_nguoc_e As Double = If(cb_Thep_Lat_Nguoc.Checked, 1, 0)
        Dim moc_thep_de As Double = If(cb_Moc_thep_de.Checked, 1, 0)
        Dim kieu_dai_e As Double = If(cb_Kieu_bo_tri_dai.Checked, 1, 0)
        Dim lap_thep_le_e As Double = If(cb_NoiSoLeCC.Checked, 1, 0)

        '----Them liv list----
        Dim danhsachListView As List(Of DanhSachInfo) = TrucHelper.ChuyenListViewThanhDanhSach(Liv_MB)
        'Gọi về hàm sửa trong module
        TrucHelper.Sua_MB(lb_MB, lib_cc, txtTenCauKien.Text, CDbl(txtSoLuong.Text), CDbl(txt_Trai.Text), CDbl(txt_Phai.Text), LoaiMCD, cob_dam_da_mep_cd, CDbl(txtB.Text), CDbl(txt_B1.Text), CDbl(txtH1.Text), CDbl(txtH2.Text), CDbl(txtHD.Text), CDbl(txtBD.Text), CDbl(txtCDCC.Text), CDbl(txtCDTN.Text), CDbl(txtCDM.Text), CDbl(txt_RongXcc.Text), CDbl(txt_MepTraiDenTim.Text), CDbl(txt_RongYcc.Text), CDbl(txt_CaoHcc.Text), CDbl(Fi1.Text), CDbl(A1.Text), CDbl(Fi2.Text), CDbl(A2.Text), CDbl(SL3.Text), CDbl(Fi3.Text), CDbl(SL4.Text), CDbl(Fi4.Text), CDbl(SL5.Text), CDbl(Fi5.Text), CDbl(SL6.Text), CDbl(Fi6.Text), CDbl(SL7.Text), CDbl(Fi7.Text), CDbl(Fi8.Text), CDbl(A8.Text), CDbl(FiDai.Text), CDbl(ADai.Text), COB_5_e, COB_6_e, COB_7_8_e, COB_Dai_kep_E, cb_TietKiem3_e, cb_TietKiem4_e, cb_TietKiem5_e, cb_TietKiem6_e, MC_Loai_e, thep_lat_nguoc_e, CDbl(BoSungGoi.Text), CDbl(BoSungNhip.Text), moc_thep_de, kieu_dai_e, lap_thep_le_e, Liv_MB, danhsachListView)
        'Mong thuong
        If LoaiMCD = 1.0 Then
            ' The codes are written back into the controls after Sua_MB returns. A code of 0
            ' matches no branch, so the option group is left unchanged.
            Thong_thuong.Checked = True
            'Mong lech phai 1
        ElseIf LoaiMCD = 2.0 Then
            Lech_PHAI1.Checked = True
            'Mong lech trai 1
        ElseIf LoaiMCD = 3.0 Then
            Lech_TRAI1.Checked = True
            'Mong lech 2 ben
        ElseIf LoaiMCD = 4.0 Then
            Lech_2_ben.Checked = True
        End If
        'mong ben mep
        If cob_dam_da_mep_cd = 1.0 Then
            ' Each flag follows the same rule: exactly 1.0 checks the box, and any other value
            ' clears it.
            cob_dam_mep.Checked = True
        Else
            cob_dam_mep.Checked = False
        End If
        If COB_5_e = 1.0 Then
            COB_5.Checked = True
        Else
            COB_5.Checked = False
        End If
        If COB_6_e = 1.0 Then
            COB_6.Checked = True
        Else
            COB_6.Checked = False
        End If
        If COB_7_8_e = 1.0 Then
            COB_7_8.Checked = True
        Else
            COB_7_8.Checked = False
        End If
        If COB_Dai_kep_E = 1.0 Then
            cob_dai_Kep.Checked = True
        Else
            cob_dai_Kep.Checked = False
        End If
        If cb_TietKiem3_e = 1.0 Then
            cb_TietKiem3.Checked = True
        Else
            cb_TietKiem3.Checked = False
        End If
        If cb_TietKiem4_e = 1.0 Then
            cb_TietKiem4.Checked = True
        Else
            cb_TietKiem4.Checked = False
        End If
        If cb_TietKiem5_e = 1.0 Then
            cb_TietKiem5.Checked = True
        Else
            cb_TietKiem5.Checked = False
        End If
        If cb_TietKiem6_e = 1.0 Then
            cb_TietKiem6.Checked = True
        Else
            cb_TietKiem6.Checked = False
        End If
        ' A code of 0 leaves the current choice in this option group as it is.
        If MC_Loai_e = 1.0 Then
            mc_thuong.Checked = True
        ElseIf MC_Loai_e = 2.0 Then
            mc_lech_trai.Checked = True
        ElseIf MC_Loai_e = 3.0 Then
            mc_lech_phai.Checked = True
        End If

        If thep_lat_nguoc_e = 1.0 Then
            cb_Thep_Lat_Nguoc.Checked = True
        Else
            cb_Thep_Lat_Nguoc.Checked = False
        End If
        If moc_thep_de = 1.0 Then
            cb_Moc_thep_de.Checked = True
        Else
            cb_Moc_thep_de.Checked = False
        End If

        If kieu_dai_e = 1.0 Then
            cb_Kieu_bo_tri_dai.Checked = True
        Else
            cb_Kieu_bo_tri_dai.Checked = False
        End If
        ' The redraw runs last so that it reads the cob_dam_mep state set above.
        Dim mb_hieuChinh As New Ve_form_MongBang
        mb_hieuChinh.Ve_Form_MongBang(PicMB, Liv_MB, txt_Trai, txt_Phai, cob_dam_mep.Checked)
    End Sub

    ''' <summary>
    ''' Nhấn vào đâu thì show thông tin lên
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    Private Sub lb_MB_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles lb_MB.SelectedIndexChanged
        '------1. Khai báo biến
        Dim tenMongDangchon As String = lb_MB.SelectedItem
        ' The footing is found by a linear search on TenCK, and the first match wins, so two
        ' footings with the same name always load the first one.
        Dim mongCanTim As MongBangNew = Nothing

        '     Hiển thị thông tin lên các control
        For Each mong In SYS_LIST_MB
            If mong.TenCK = tenMongDangchon Then
                mongCanTim = mong
                Exit For
            End If
        Next
        ' Exits when the selection matches no footing. SelectedItem is Nothing when the selection
        ' is cleared, and VB's string = treats Nothing as equal to "", so a footing with an empty
        ' name would still be loaded.
        If mongCanTim Is Nothing Then Exit Sub
        With mongCanTim
            txtTenCauKien.Text = .TenCK
            ' Numeric fields are turned into text by implicit conversion, which gives the text
            ' that ThemMB/SuaMB later read back with CDbl.
            txtSoLuong.Text = .SL
            txt_Trai.Text = .MepTrai
            txt_Phai.Text = .MepPhai

            ' Decodes the 1–4 code written by ThemMB_Click and SuaMB_Click. Any other value leaves
            ' the option group untouched.
            If .LoaiMCD = 1 Then
                Thong_thuong.Checked = True
            ElseIf .LoaiMCD = 2 Then
                Lech_PHAI1.Checked = True
            ElseIf .LoaiMCD = 3 Then
                Lech_TRAI1.Checked = True
            ElseIf .LoaiMCD = 4 Then
                Lech_2_ben.Checked = True
            End If

            ' Every stored flag is decoded the same way: 1 checks the box, and anything else
            ' clears it.
            If .DamBangMep = 1 Then
                cob_dam_mep.Checked = True
            Else
                cob_dam_mep.Checked = False
            End If

            txtB.Text = .B
            txt_B1.Text = .B1
            txtH1.Text = .H1
            txtH2.Text = .H2
            txtHD.Text = .HD
            txtBD.Text = .BD
            txtCDCC.Text = .CDCC
            txtCDTN.Text = .CDTN
            txtCDM.Text = .CDM

            ' Column size fields share the text boxes that btn_them_cc and btn_sua_cc read.
            txt_RongXcc.Text = .Xcc
            txt_MepTraiDenTim.Text = .X1cc
            txt_RongYcc.Text = .Ycc
            txt_CaoHcc.Text = .HCC

            ' Thép móng
            Fi1.Text = .Fi1
            ' Bar fields are loaded whatever the group flags say. If toggling COB_5/6/7_8 runs
            ' Checkbox_ok, the counts loaded here could be replaced by 2 or 0.
            A1.Text = .a1
            Fi2.Text = .Fi2
            A2.Text = .a2
            SL3.Text = .sl3
            Fi3.Text = .Fi3
            SL4.Text = .sl4
            Fi4.Text = .Fi4
            SL5.Text = .sl5
            Fi5.Text = .Fi5
            SL6.Text = .sl6
            Fi6.Text = .Fi6
            SL7.Text = .sl7
            Fi7.Text = .Fi7
            Fi8.Text = .Fi8
            A8.Text = .a8
            FiDai.Text = .FiDai
            ADai.Text = .aDai

            ' Bổ sung
            BoSungGoi.Text = .BoSungGoi
            BoSungNhip.Text = .BoSungNhip

            ' --- Dí checkbox
            If .Nhom5 = 1 Then
                ' Stored Nhom5 restores the group 5 check box.
                COB_5.Checked = True
            Else
                COB_5.Checked = False
            End If
            If .Nhom6 = 1 Then
                COB_6.Checked = True
            Else
                COB_6.Checked = False
            End If
            If .Nhom78 = 1 Then
                COB_7_8.Checked = True
            Else
                COB_7_8.Checked = False
            End If
            If .DaiKep = 1 Then
                cob_dai_Kep.Checked = True
            Else
                cob_dai_Kep.Checked = False
            End If

            If .TietKiem3 = 1 Then
                cb_TietKiem3.Checked = True
            Else
                cb_TietKiem3.Checked = False
            End If
            If .TietKiem4 = 1 Then
                cb_TietKiem4.Checked = True
            Else
                cb_TietKiem4.Checked = False
            End If
            If .TietKiem5 = 1 Then
                cb_TietKiem5.Checked = True
            Else
                cb_TietKiem5.Checked = False
            End If
            If .TietKiem6 = 1 Then
                cb_TietKiem6.Checked = True
            Else
                cb_TietKiem6.Checked = False
            End If

            ' LoaiMCN uses the same 1–3 code as MC_Loai_e, and other values leave the options as
            ' they are.
            If .LoaiMCN = 1 Then
                mc_thuong.Checked = True
            ElseIf .LoaiMCN = 2 Then
                mc_lech_trai.Checked = True
            ElseIf .LoaiMCN = 3 Then
                mc_lech_phai.Checked = True
            End If

            If .Loai_DamLatNguoc = 1 Then
                cb_Thep_Lat_Nguoc.Checked = True
            Else
                cb_Thep_Lat_Nguoc.Checked = False
            End If
            If .Moc_thep_de = 1 Then
                cb_Moc_thep_de.Checked = True
            Else
                cb_Moc_thep_de.Checked = False
            End If
            If .Kieu_bo_tri_dai = 1 Then
                cb_Kieu_bo_tri_dai.Checked = True
            Else
                cb_Kieu_bo_tri_dai.Checked = False
            End If

            ' Unlike SuaMB_Click, this handler also restores cb_NoiSoLeCC.
            If .NoiSoLeCC = 1 Then
                cb_NoiSoLeCC.Checked = True
            Else
                cb_NoiSoLeCC.Checked = False
            End If

            ' --- TẢI DỮ LIỆU TỪ DANH SÁCH TRỤC (KHUNG RẮN)
            'Xoa het toa do cot
            ' -----1. Xóa dữ liệu trong ListView (Liv_MB)
            Liv_MB.Items.Clear()

            ' Rebuilds the grid with a fixed column order: STT, L, ToaDo, RongCCotX,
            ' MepTraiDenTimX, RongCCotY, CaoCCot. btn_sua_cc_Click relies on this, since it writes
            ' subitems 3, 5 and 6.
            For Each rowData In .DanhSachTruc
                Dim item As New ListViewItem(rowData.STT.ToString)
                item.SubItems.Add(rowData.L.ToString)
                item.SubItems.Add(rowData.ToaDo.ToString)
                item.SubItems.Add(rowData.RongCCotX.ToString)
                item.SubItems.Add(rowData.MepTraiDenTimX.ToString)
                item.SubItems.Add(rowData.RongCCotY.ToString)
                item.SubItems.Add(rowData.CaoCCot.ToString)
                Liv_MB.Items.Add(item)
            Next


            ' --- TẢI DỮ LIỆU CỘT
            ' -- KIỂM TRA NULL (tức là chọn phải biện cũ)
            'Xoá trong gốc trước
            SYS_LIST_CC.Clear()
            ' The shared list and the list box are emptied first so that columns of the previously
            ' selected footing never remain when the new one has none.
            lib_cc.Items.Clear()

            Dim i As Integer = 1

            ' A null or empty DanhSachCoCot takes the empty branch, leaving SYS_LIST_CC and lib_cc
            ' empty.
            If .DanhSachCoCot Is Nothing OrElse .DanhSachCoCot.Count = 0 Then

            Else

                ' gán lại
                SYS_LIST_CC = .DanhSachCoCot.ToList()

                ' ToList gives SYS_LIST_CC a new list object, so later additions to or removals
                ' from SYS_LIST_CC do not change the footing's own DanhSachCoCot list. The list
                ' box is then filled from SYS_LIST_CC.
                TrucHelper.HienThiDanhSach_CC(lib_cc)

            End If
            '----- Vẽ lại mặt bằng
            Dim vmb_HieuChinh As New Ve_form_MongBang
            ' Redraws with the grid and the margin fields just loaded for this footing.
            vmb_HieuChinh.Ve_Form_MongBang(Me.PicMB, Me.Liv_MB, Me.txt_Trai, Me.txt_Phai, cob_dam_mep.Checked)
        End With
    End Sub

    ''------Thêm sửa xoá cột nhưng mà chung cho mọi cột, nên thay vì thay là 6 form, thì chỉ coa 1 chỗ dí thông số, cứ f5 cái lưới nhận đúng cột đc dí thôi.
    '----2.1 THEM COT
    Private Sub btn_them_cc_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btn_them_cc.Click
        ' Column inputs are converted with CDbl in argument order, so one bad field throws before
        ' Them_CC runs. The size values come from the same text boxes used by the footing forms.
        Call Them_CC(lib_cc, lb_MB, Ten_CC.Text, CDbl(SL_CC.Text), CDbl(txt_RongXcc.Text), CDbl(txt_RongYcc.Text), CDbl(txt_CaoHcc.Text), CDbl(SL_fa1.Text), CDbl(DK_fa1.Text), CDbl(SL_fa2.Text), CDbl(SL_fa3.Text), CDbl(DK_dai.Text), CDbl(A_dai.Text))
    End Sub

    '----2.2 SUA COT
    Private Sub btn_sua_cc_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btn_sua_cc.Click
        ' The index is read before Sua_CC runs, and the same value addresses the lib_cc item, the
        ' Liv_MB row and the DanhSachTruc entry, so the three lists are treated as parallel. With
        ' no selection it is -1, and the grid update below is skipped.
        Dim index As Integer = lib_cc.SelectedIndex
        Call Sua_CC(lib_cc, Ten_CC.Text, CDbl(SL_CC.Text), CDbl(txt_RongXcc.Text), CDbl(txt_RongYcc.Text), CDbl(txt_CaoHcc.Text), CDbl(SL_fa1.Text), CDbl(DK_fa1.Text), CDbl(SL_fa2.Text), CDbl(SL_fa3.Text), CDbl(DK_dai.Text), CDbl(A_dai.Text))

        ' Cập nhật lại bảng hiển thị ở giao diện
        If index >= 0 AndAlso index < Liv_MB.Items.Count Then
            ' Subitems 3, 5 and 6 hold RongCCotX, RongCCotY and CaoCCot in the layout built by
            ' lb_MB_SelectedIndexChanged. The stored footing is then found by the name in
            ' txtTenCauKien, not by the lb_MB selection.
            Dim item As ListViewItem = Liv_MB.Items(index)
            item.SubItems(3).Text = txt_RongXcc.Text
            item.SubItems(5).Text = txt_RongYcc.Text
            item.SubItems(6).Text = txt_CaoHcc.Text

            ' === PHẦN SỬA QUAN TRỌNG ===
            ' 1. Tìm đối tượng trong List theo tên
            Dim mb As MongBangNew = SYS_LIST_MB.FirstOrDefault(Function(x) x.TenCK = txtTenCauKien.Text)

            ' 2. Kiểm tra và cập nhật dữ liệu thủ công
            If mb IsNot Nothing Then

                ' Kiểm tra index còn nằm trong giới hạn của List DanhSachTruc
                If index < mb.DanhSachTruc.Count Then

                    ' 3. Lấy object dòng dữ liệu từ List
                    Dim row As DanhSachInfo = mb.DanhSachTruc(index)

                    ' 4. Thay đổi giá trị thuộc tính mới với giá trị trên TextBox
                    row.RongCCotX = CDbl(txt_RongXcc.Text)
                    ' The text boxes are parsed again here, so a value accepted by Sua_CC above is
                    ' the same one stored in the row.
                    row.RongCCotY = CDbl(txt_RongYcc.Text)
                    row.CaoCCot = CDbl(txt_CaoHcc.Text)

                    ' 5. Gán ngược lại vào List 
                    ' Với class: không cần vì đã thay đổi giá trị thuộc tính
                    ' Với struct thì dòng này bắt buộc phải có nếu đã thay đổi dữ liệu
                    mb.DanhSachTruc(index) = row
                End If
            End If
        End If

        ' The redraw reads Liv_MB, so the edited subitems show in the plan at once.
        Dim mb_hieuChinh As New Ve_form_MongBang
        mb_hieuChinh.Ve_Form_MongBang(PicMB, Liv_MB, txt_Trai, txt_Phai, cob_dam_mep.Checked)
    End Sub

    '----2.3 xoa cot
    Private Sub btn_xoa_cc_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btn_xoa_cc.Click
        ' Removal is left to Xoa_CC, which gets both list boxes. No redraw follows in this
        ' handler.
        Xoa_CC(lib_cc, lb_MB)
    End Sub

    '----2.4 XoaHet COT
    Private Sub btn_XoaHet_cc_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btn_XoaHet_cc.Click
        ' Clearing all columns is left to XoaHet_CC, with the same two list boxes and no redraw.
        XoaHet_CC(lib_cc, lb_MB)
    End Sub
#End Region
End Class
