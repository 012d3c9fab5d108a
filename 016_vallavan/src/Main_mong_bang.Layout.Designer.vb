Partial Class Main_mong_bang
    ' The form's designer layout stands in no file of the tree: this is its plainest form, written from the
    ' controls that its code declares and uses (named as the code names them, laid out in a scrolling flow).
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        components = New System.ComponentModel.Container()
        Me.ToolStrip1 = New ToolStrip()
        Me.tsb_zalo = New ToolStripLabel()
        Me.tsb_facebook = New ToolStripLabel()
        Me.tsb_youtube = New ToolStripLabel()
        Me.tsb_web = New ToolStripLabel()
        Me.TS_sl_excel = New ToolStripLabel()
        Me.tsb_cad = New ToolStripLabel()
        Me.tsb_link_video = New ToolStripLabel()
        Me.txtL = New TextBox()
        Me.CheckBox1 = New CheckBox()
        Me.pic_mb_trai = New PictureBox()
        Me.pic_mb_phai = New PictureBox()
        Me.PictureBox1 = New PictureBox()
        Me.txt_B1 = New TextBox()
        Me.txtCDM = New TextBox()
        Me.txtBD = New TextBox()
        Me.txtHD = New TextBox()
        Me.txtH2 = New TextBox()
        Me.txtH1 = New TextBox()
        Me.txtB = New TextBox()
        Me.pic_mb_ok = New PictureBox()
        Me.txtSL_3_2 = New TextBox()
        Me.Label23 = New Label()
        Me.txtFi_3_2 = New ComboBox()
        Me.COB_5 = New CheckBox()
        Me.txtSL_4_2 = New TextBox()
        Me.Label24 = New Label()
        Me.txtFi_4_2 = New ComboBox()
        Me.txtSL_4_1 = New TextBox()
        Me.COB_6 = New CheckBox()
        Me.txtSL_3_1 = New TextBox()
        Me.mc_lech_phai = New RadioButton()
        Me.mc_lech_trai = New RadioButton()
        Me.mc_thuong = New RadioButton()
        Me.txtA_7 = New TextBox()
        Me.Label34 = New Label()
        Me.Label35 = New Label()
        Me.txtFi_7 = New ComboBox()
        Me.Label36 = New Label()
        Me.txtSL_6 = New TextBox()
        Me.Label32 = New Label()
        Me.txtFi_6 = New ComboBox()
        Me.Label33 = New Label()
        Me.COB_7_8 = New CheckBox()
        Me.btnVe = New Button()
        Me.txtSoLuong = New TextBox()
        Me.txtTenCauKien = New TextBox()
        Me.Pic_tuong_gach = New PictureBox()
        Me.R_tuong_gach = New RadioButton()
        Me.R_mong_da = New RadioButton()
        Me.Pic_mong_da = New PictureBox()
        Me.fa6 = New ComboBox()
        Me.fa77 = New TextBox()
        Me.la6 = New Label()
        Me.la66 = New Label()
        Me.la777 = New Label()
        Me.fa66 = New ComboBox()
        Me.cob_thep_BS = New CheckBox()
        Me.fa7 = New ComboBox()
        Me.la77 = New Label()
        Me.la7 = New Label()
        Me.txtSL1 = New ComboBox()
        Me.txt_Btuong = New TextBox()
        Me.cob_thep_bo_sung = New CheckBox()
        Me.Ycc = New TextBox()
        Me.Xcc = New TextBox()
        Me.btn_Get_data = New Button()
        Me.btnSua = New Button()
        Me.btnXoa = New Button()
        Me.btnThem = New Button()
        Me.txt_L_phu = New TextBox()
        Me.txt_MepTraiDenTim = New TextBox()
        Me.txt_TrucMB = New TextBox()
        Me.txt_Phai = New TextBox()
        Me.txt_Trai = New TextBox()
        Me.txt_RongCotMB = New TextBox()
        Me.Lech_2_ben = New RadioButton()
        Me.Lech_TRAI1 = New RadioButton()
        Me.Lech_PHAI1 = New RadioButton()
        Me.Thong_thuong = New RadioButton()
        Me.Liv_MB = New ListView()
        Me.Button1 = New Button()
        Me.lvVersion = New ListView()
        Me.btn_add_file = New Button()
        Me.btn_open_file = New Button()
        Me.btn_save_file = New Button()
        Me.PicMB = New PictureBox()
        Me.bt_delete_file = New Button()
        Me.btn_del_all = New Button()
        Me.Button3 = New Button()
        Me.lb_MB = New ListBox()
        Me.btn_ve_toan_bo_mong = New Button()
        Me.btn_Ex_Espro = New Button()
        Me.btn_copy_excel = New Button()
        Me.btn_lay_khoi_luong = New Button()
        Me.btn_xuat_excel = New Button()
        Me.Data123 = New DataGridView()
        Dim flow As New FlowLayoutPanel With {.Dock = DockStyle.Fill, .AutoScroll = True}
        Me.ToolStrip1.Name = "ToolStrip1"
        Me.tsb_zalo.Name = "tsb_zalo" : Me.tsb_zalo.Text = "tsb_zalo"
        Me.tsb_facebook.Name = "tsb_facebook" : Me.tsb_facebook.Text = "tsb_facebook"
        Me.tsb_youtube.Name = "tsb_youtube" : Me.tsb_youtube.Text = "tsb_youtube"
        Me.tsb_web.Name = "tsb_web" : Me.tsb_web.Text = "tsb_web"
        Me.TS_sl_excel.Name = "TS_sl_excel" : Me.TS_sl_excel.Text = "TS_sl_excel"
        Me.tsb_cad.Name = "tsb_cad" : Me.tsb_cad.Text = "tsb_cad"
        Me.tsb_link_video.Name = "tsb_link_video" : Me.tsb_link_video.Text = "tsb_link_video"
        Me.txtL.Name = "txtL"
        Me.CheckBox1.Name = "CheckBox1" : Me.CheckBox1.Text = "CheckBox1" : Me.CheckBox1.AutoSize = True
        Me.pic_mb_trai.Name = "pic_mb_trai"
        Me.pic_mb_phai.Name = "pic_mb_phai"
        Me.PictureBox1.Name = "PictureBox1"
        Me.txt_B1.Name = "txt_B1"
        Me.txtCDM.Name = "txtCDM"
        Me.txtBD.Name = "txtBD"
        Me.txtHD.Name = "txtHD"
        Me.txtH2.Name = "txtH2"
        Me.txtH1.Name = "txtH1"
        Me.txtB.Name = "txtB"
        Me.pic_mb_ok.Name = "pic_mb_ok"
        Me.txtSL_3_2.Name = "txtSL_3_2"
        Me.Label23.Name = "Label23" : Me.Label23.Text = "Label23" : Me.Label23.AutoSize = True
        Me.txtFi_3_2.Name = "txtFi_3_2"
        Me.COB_5.Name = "COB_5" : Me.COB_5.Text = "COB_5" : Me.COB_5.AutoSize = True
        Me.txtSL_4_2.Name = "txtSL_4_2"
        Me.Label24.Name = "Label24" : Me.Label24.Text = "Label24" : Me.Label24.AutoSize = True
        Me.txtFi_4_2.Name = "txtFi_4_2"
        Me.txtSL_4_1.Name = "txtSL_4_1"
        Me.COB_6.Name = "COB_6" : Me.COB_6.Text = "COB_6" : Me.COB_6.AutoSize = True
        Me.txtSL_3_1.Name = "txtSL_3_1"
        Me.mc_lech_phai.Name = "mc_lech_phai" : Me.mc_lech_phai.Text = "mc_lech_phai" : Me.mc_lech_phai.AutoSize = True
        Me.mc_lech_trai.Name = "mc_lech_trai" : Me.mc_lech_trai.Text = "mc_lech_trai" : Me.mc_lech_trai.AutoSize = True
        Me.mc_thuong.Name = "mc_thuong" : Me.mc_thuong.Text = "mc_thuong" : Me.mc_thuong.AutoSize = True
        Me.txtA_7.Name = "txtA_7"
        Me.Label34.Name = "Label34" : Me.Label34.Text = "Label34" : Me.Label34.AutoSize = True
        Me.Label35.Name = "Label35" : Me.Label35.Text = "Label35" : Me.Label35.AutoSize = True
        Me.txtFi_7.Name = "txtFi_7"
        Me.Label36.Name = "Label36" : Me.Label36.Text = "Label36" : Me.Label36.AutoSize = True
        Me.txtSL_6.Name = "txtSL_6"
        Me.Label32.Name = "Label32" : Me.Label32.Text = "Label32" : Me.Label32.AutoSize = True
        Me.txtFi_6.Name = "txtFi_6"
        Me.Label33.Name = "Label33" : Me.Label33.Text = "Label33" : Me.Label33.AutoSize = True
        Me.COB_7_8.Name = "COB_7_8" : Me.COB_7_8.Text = "COB_7_8" : Me.COB_7_8.AutoSize = True
        Me.btnVe.Name = "btnVe" : Me.btnVe.Text = "btnVe" : Me.btnVe.AutoSize = True
        Me.txtSoLuong.Name = "txtSoLuong"
        Me.txtTenCauKien.Name = "txtTenCauKien"
        Me.Pic_tuong_gach.Name = "Pic_tuong_gach"
        Me.R_tuong_gach.Name = "R_tuong_gach" : Me.R_tuong_gach.Text = "R_tuong_gach" : Me.R_tuong_gach.AutoSize = True
        Me.R_mong_da.Name = "R_mong_da" : Me.R_mong_da.Text = "R_mong_da" : Me.R_mong_da.AutoSize = True
        Me.Pic_mong_da.Name = "Pic_mong_da"
        Me.fa6.Name = "fa6"
        Me.fa77.Name = "fa77"
        Me.la6.Name = "la6" : Me.la6.Text = "la6" : Me.la6.AutoSize = True
        Me.la66.Name = "la66" : Me.la66.Text = "la66" : Me.la66.AutoSize = True
        Me.la777.Name = "la777" : Me.la777.Text = "la777" : Me.la777.AutoSize = True
        Me.fa66.Name = "fa66"
        Me.cob_thep_BS.Name = "cob_thep_BS" : Me.cob_thep_BS.Text = "cob_thep_BS" : Me.cob_thep_BS.AutoSize = True
        Me.fa7.Name = "fa7"
        Me.la77.Name = "la77" : Me.la77.Text = "la77" : Me.la77.AutoSize = True
        Me.la7.Name = "la7" : Me.la7.Text = "la7" : Me.la7.AutoSize = True
        Me.txtSL1.Name = "txtSL1"
        Me.txt_Btuong.Name = "txt_Btuong"
        Me.cob_thep_bo_sung.Name = "cob_thep_bo_sung" : Me.cob_thep_bo_sung.Text = "cob_thep_bo_sung" : Me.cob_thep_bo_sung.AutoSize = True
        Me.Ycc.Name = "Ycc"
        Me.Xcc.Name = "Xcc"
        Me.btn_Get_data.Name = "btn_Get_data" : Me.btn_Get_data.Text = "btn_Get_data" : Me.btn_Get_data.AutoSize = True
        Me.btnSua.Name = "btnSua" : Me.btnSua.Text = "btnSua" : Me.btnSua.AutoSize = True
        Me.btnXoa.Name = "btnXoa" : Me.btnXoa.Text = "btnXoa" : Me.btnXoa.AutoSize = True
        Me.btnThem.Name = "btnThem" : Me.btnThem.Text = "btnThem" : Me.btnThem.AutoSize = True
        Me.txt_L_phu.Name = "txt_L_phu"
        Me.txt_MepTraiDenTim.Name = "txt_MepTraiDenTim"
        Me.txt_TrucMB.Name = "txt_TrucMB"
        Me.txt_Phai.Name = "txt_Phai"
        Me.txt_Trai.Name = "txt_Trai"
        Me.txt_RongCotMB.Name = "txt_RongCotMB"
        Me.Lech_2_ben.Name = "Lech_2_ben" : Me.Lech_2_ben.Text = "Lech_2_ben" : Me.Lech_2_ben.AutoSize = True
        Me.Lech_TRAI1.Name = "Lech_TRAI1" : Me.Lech_TRAI1.Text = "Lech_TRAI1" : Me.Lech_TRAI1.AutoSize = True
        Me.Lech_PHAI1.Name = "Lech_PHAI1" : Me.Lech_PHAI1.Text = "Lech_PHAI1" : Me.Lech_PHAI1.AutoSize = True
        Me.Thong_thuong.Name = "Thong_thuong" : Me.Thong_thuong.Text = "Thong_thuong" : Me.Thong_thuong.AutoSize = True
        Me.Liv_MB.Name = "Liv_MB"
        Me.Button1.Name = "Button1" : Me.Button1.Text = "Button1" : Me.Button1.AutoSize = True
        Me.lvVersion.Name = "lvVersion"
        Me.btn_add_file.Name = "btn_add_file" : Me.btn_add_file.Text = "btn_add_file" : Me.btn_add_file.AutoSize = True
        Me.btn_open_file.Name = "btn_open_file" : Me.btn_open_file.Text = "btn_open_file" : Me.btn_open_file.AutoSize = True
        Me.btn_save_file.Name = "btn_save_file" : Me.btn_save_file.Text = "btn_save_file" : Me.btn_save_file.AutoSize = True
        Me.PicMB.Name = "PicMB"
        Me.bt_delete_file.Name = "bt_delete_file" : Me.bt_delete_file.Text = "bt_delete_file" : Me.bt_delete_file.AutoSize = True
        Me.btn_del_all.Name = "btn_del_all" : Me.btn_del_all.Text = "btn_del_all" : Me.btn_del_all.AutoSize = True
        Me.Button3.Name = "Button3" : Me.Button3.Text = "Button3" : Me.Button3.AutoSize = True
        Me.lb_MB.Name = "lb_MB"
        Me.btn_ve_toan_bo_mong.Name = "btn_ve_toan_bo_mong" : Me.btn_ve_toan_bo_mong.Text = "btn_ve_toan_bo_mong" : Me.btn_ve_toan_bo_mong.AutoSize = True
        Me.btn_Ex_Espro.Name = "btn_Ex_Espro" : Me.btn_Ex_Espro.Text = "btn_Ex_Espro" : Me.btn_Ex_Espro.AutoSize = True
        Me.btn_copy_excel.Name = "btn_copy_excel" : Me.btn_copy_excel.Text = "btn_copy_excel" : Me.btn_copy_excel.AutoSize = True
        Me.btn_lay_khoi_luong.Name = "btn_lay_khoi_luong" : Me.btn_lay_khoi_luong.Text = "btn_lay_khoi_luong" : Me.btn_lay_khoi_luong.AutoSize = True
        Me.btn_xuat_excel.Name = "btn_xuat_excel" : Me.btn_xuat_excel.Text = "btn_xuat_excel" : Me.btn_xuat_excel.AutoSize = True
        Me.Data123.Name = "Data123"
        Me.ToolStrip1.Items.AddRange(New ToolStripItem() {Me.tsb_zalo, Me.tsb_facebook, Me.tsb_youtube, Me.tsb_web, Me.TS_sl_excel, Me.tsb_cad, Me.tsb_link_video})
        Me.Liv_MB.View = View.Details : Me.Liv_MB.FullRowSelect = True
        Me.lvVersion.View = View.Details : Me.lvVersion.FullRowSelect = True
        flow.Controls.Add(Me.txtL)
        flow.Controls.Add(Me.CheckBox1)
        flow.Controls.Add(Me.pic_mb_trai)
        flow.Controls.Add(Me.pic_mb_phai)
        flow.Controls.Add(Me.PictureBox1)
        flow.Controls.Add(Me.txt_B1)
        flow.Controls.Add(Me.txtCDM)
        flow.Controls.Add(Me.txtBD)
        flow.Controls.Add(Me.txtHD)
        flow.Controls.Add(Me.txtH2)
        flow.Controls.Add(Me.txtH1)
        flow.Controls.Add(Me.txtB)
        flow.Controls.Add(Me.pic_mb_ok)
        flow.Controls.Add(Me.txtSL_3_2)
        flow.Controls.Add(Me.Label23)
        flow.Controls.Add(Me.txtFi_3_2)
        flow.Controls.Add(Me.COB_5)
        flow.Controls.Add(Me.txtSL_4_2)
        flow.Controls.Add(Me.Label24)
        flow.Controls.Add(Me.txtFi_4_2)
        flow.Controls.Add(Me.txtSL_4_1)
        flow.Controls.Add(Me.COB_6)
        flow.Controls.Add(Me.txtSL_3_1)
        flow.Controls.Add(Me.txtA_7)
        flow.Controls.Add(Me.Label34)
        flow.Controls.Add(Me.Label35)
        flow.Controls.Add(Me.txtFi_7)
        flow.Controls.Add(Me.Label36)
        flow.Controls.Add(Me.txtSL_6)
        flow.Controls.Add(Me.Label32)
        flow.Controls.Add(Me.txtFi_6)
        flow.Controls.Add(Me.Label33)
        flow.Controls.Add(Me.COB_7_8)
        flow.Controls.Add(Me.btnVe)
        flow.Controls.Add(Me.txtSoLuong)
        flow.Controls.Add(Me.txtTenCauKien)
        flow.Controls.Add(Me.Pic_tuong_gach)
        flow.Controls.Add(Me.Pic_mong_da)
        flow.Controls.Add(Me.fa6)
        flow.Controls.Add(Me.fa77)
        flow.Controls.Add(Me.la6)
        flow.Controls.Add(Me.la66)
        flow.Controls.Add(Me.la777)
        flow.Controls.Add(Me.fa66)
        flow.Controls.Add(Me.cob_thep_BS)
        flow.Controls.Add(Me.fa7)
        flow.Controls.Add(Me.la77)
        flow.Controls.Add(Me.la7)
        flow.Controls.Add(Me.txtSL1)
        flow.Controls.Add(Me.txt_Btuong)
        flow.Controls.Add(Me.cob_thep_bo_sung)
        flow.Controls.Add(Me.Ycc)
        flow.Controls.Add(Me.Xcc)
        flow.Controls.Add(Me.btn_Get_data)
        flow.Controls.Add(Me.btnSua)
        flow.Controls.Add(Me.btnXoa)
        flow.Controls.Add(Me.btnThem)
        flow.Controls.Add(Me.txt_L_phu)
        flow.Controls.Add(Me.txt_MepTraiDenTim)
        flow.Controls.Add(Me.txt_TrucMB)
        flow.Controls.Add(Me.txt_Phai)
        flow.Controls.Add(Me.txt_Trai)
        flow.Controls.Add(Me.txt_RongCotMB)
        flow.Controls.Add(Me.Liv_MB)
        flow.Controls.Add(Me.Button1)
        flow.Controls.Add(Me.lvVersion)
        flow.Controls.Add(Me.btn_add_file)
        flow.Controls.Add(Me.btn_open_file)
        flow.Controls.Add(Me.btn_save_file)
        flow.Controls.Add(Me.PicMB)
        flow.Controls.Add(Me.bt_delete_file)
        flow.Controls.Add(Me.btn_del_all)
        flow.Controls.Add(Me.Button3)
        flow.Controls.Add(Me.lb_MB)
        flow.Controls.Add(Me.btn_ve_toan_bo_mong)
        flow.Controls.Add(Me.btn_Ex_Espro)
        flow.Controls.Add(Me.btn_copy_excel)
        flow.Controls.Add(Me.btn_lay_khoi_luong)
        flow.Controls.Add(Me.btn_xuat_excel)
        flow.Controls.Add(Me.Data123)
        Dim group1 As New FlowLayoutPanel With {.AutoSize = True, .BorderStyle = BorderStyle.FixedSingle}
        group1.Controls.AddRange(New Control() {Me.R_tuong_gach, Me.R_mong_da})
        flow.Controls.Add(group1)
        Dim group2 As New FlowLayoutPanel With {.AutoSize = True, .BorderStyle = BorderStyle.FixedSingle}
        group2.Controls.AddRange(New Control() {Me.Lech_2_ben, Me.Lech_TRAI1, Me.Lech_PHAI1, Me.Thong_thuong})
        flow.Controls.Add(group2)
        Dim group3 As New FlowLayoutPanel With {.AutoSize = True, .BorderStyle = BorderStyle.FixedSingle}
        group3.Controls.AddRange(New Control() {Me.mc_lech_phai, Me.mc_lech_trai, Me.mc_thuong})
        flow.Controls.Add(group3)
        Me.Controls.Add(flow)
        Me.Controls.Add(Me.ToolStrip1)
        Me.ClientSize = New Size(900, 650)
        Me.Name = "Main_mong_bang"
        Me.Text = "Móng băng"
    End Sub
End Class
