Partial Class main_coc_khoan_nhoi
    ' The form's designer layout stands in no file of the tree: this is its plainest form, written from the
    ' controls that its code declares and uses (named as the code names them, laid out in a scrolling flow;
    ' the grid holds the six declared columns its rows fill).
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        components = New System.ComponentModel.Container()
        Me.ToolStrip1 = New ToolStrip()
        Me.txt_cdc = New TextBox()
        Me.txt_cdd = New TextBox()
        Me.txt_ctn = New TextBox()
        Me.txt_dk_coc = New TextBox()
        Me.txt_sl = New TextBox()
        Me.txt_ten = New TextBox()
        Me.txt_a_con_ke = New TextBox()
        Me.txt_bv = New TextBox()
        Me.txt_noi_thep_coc = New TextBox()
        Me.txt_ngam_coc_dai = New TextBox()
        Me.txt_dk_thep_11 = New ComboBox()
        Me.txt_sl_thep_11 = New ComboBox()
        Me.txt_sl_thep_22 = New ComboBox()
        Me.txt_dk_thep_22 = New ComboBox()
        Me.txt_a_dai_tron = New TextBox()
        Me.txt_dk_dai_tron = New ComboBox()
        Me.txt_dk_dai_xoan = New ComboBox()
        Me.txt_a_dai_xoan = New TextBox()
        Me.txt_dk_thep_33 = New ComboBox()
        Me.txt_sl_thep_33 = New ComboBox()
        Me.txt_a_xoan_noi = New TextBox()
        Me.btnVe = New Button()
        Me.txt_D_lay_loi = New TextBox()
        Me.txt_day_lay_loi = New TextBox()
        Me.txt_D_sieu_am = New TextBox()
        Me.txt_day_sieu_am = New TextBox()
        Me.txt_tong_gia_tri_cong_trinh = New TextBox()
        Me.btn_copy_excel = New Button()
        Me.Button2 = New Button()
        Me.btn_xuat_excel = New Button()
        Me.Data123 = New DataGridView()
        Me.Button1 = New Button()
        Me.picDetail = New PictureBox()
        Dim flow As New FlowLayoutPanel With {.Dock = DockStyle.Fill, .AutoScroll = True}
        Me.ToolStrip1.Name = "ToolStrip1"
        Me.txt_cdc.Name = "txt_cdc"
        Me.txt_cdd.Name = "txt_cdd"
        Me.txt_ctn.Name = "txt_ctn"
        Me.txt_dk_coc.Name = "txt_dk_coc"
        Me.txt_sl.Name = "txt_sl"
        Me.txt_ten.Name = "txt_ten"
        Me.txt_a_con_ke.Name = "txt_a_con_ke"
        Me.txt_bv.Name = "txt_bv"
        Me.txt_noi_thep_coc.Name = "txt_noi_thep_coc"
        Me.txt_ngam_coc_dai.Name = "txt_ngam_coc_dai"
        Me.txt_dk_thep_11.Name = "txt_dk_thep_11"
        Me.txt_sl_thep_11.Name = "txt_sl_thep_11"
        Me.txt_sl_thep_22.Name = "txt_sl_thep_22"
        Me.txt_dk_thep_22.Name = "txt_dk_thep_22"
        Me.txt_a_dai_tron.Name = "txt_a_dai_tron"
        Me.txt_dk_dai_tron.Name = "txt_dk_dai_tron"
        Me.txt_dk_dai_xoan.Name = "txt_dk_dai_xoan"
        Me.txt_a_dai_xoan.Name = "txt_a_dai_xoan"
        Me.txt_dk_thep_33.Name = "txt_dk_thep_33"
        Me.txt_sl_thep_33.Name = "txt_sl_thep_33"
        Me.txt_a_xoan_noi.Name = "txt_a_xoan_noi"
        Me.btnVe.Name = "btnVe" : Me.btnVe.Text = "btnVe" : Me.btnVe.AutoSize = True
        Me.txt_D_lay_loi.Name = "txt_D_lay_loi"
        Me.txt_day_lay_loi.Name = "txt_day_lay_loi"
        Me.txt_D_sieu_am.Name = "txt_D_sieu_am"
        Me.txt_day_sieu_am.Name = "txt_day_sieu_am"
        Me.txt_tong_gia_tri_cong_trinh.Name = "txt_tong_gia_tri_cong_trinh"
        Me.btn_copy_excel.Name = "btn_copy_excel" : Me.btn_copy_excel.Text = "btn_copy_excel" : Me.btn_copy_excel.AutoSize = True
        Me.Button2.Name = "Button2" : Me.Button2.Text = "Button2" : Me.Button2.AutoSize = True
        Me.btn_xuat_excel.Name = "btn_xuat_excel" : Me.btn_xuat_excel.Text = "btn_xuat_excel" : Me.btn_xuat_excel.AutoSize = True
        Me.Data123.Name = "Data123"
        Me.STT = New DataGridViewTextBoxColumn() : Me.NoiDung = New DataGridViewTextBoxColumn() : Me.DonVi = New DataGridViewTextBoxColumn()
        Me.Cong = New DataGridViewTextBoxColumn() : Me.dongia = New DataGridViewTextBoxColumn() : Me.thanhtien = New DataGridViewTextBoxColumn()
        Me.Data123.Columns.AddRange(New DataGridViewColumn() {Me.STT, Me.NoiDung, Me.DonVi, Me.Cong, Me.dongia, Me.thanhtien})
        Me.Button1.Name = "Button1" : Me.Button1.Text = "Button1" : Me.Button1.AutoSize = True
        Me.picDetail.Name = "picDetail"
        flow.Controls.Add(Me.txt_cdc)
        flow.Controls.Add(Me.txt_cdd)
        flow.Controls.Add(Me.txt_ctn)
        flow.Controls.Add(Me.txt_dk_coc)
        flow.Controls.Add(Me.txt_sl)
        flow.Controls.Add(Me.txt_ten)
        flow.Controls.Add(Me.txt_a_con_ke)
        flow.Controls.Add(Me.txt_bv)
        flow.Controls.Add(Me.txt_noi_thep_coc)
        flow.Controls.Add(Me.txt_ngam_coc_dai)
        flow.Controls.Add(Me.txt_dk_thep_11)
        flow.Controls.Add(Me.txt_sl_thep_11)
        flow.Controls.Add(Me.txt_sl_thep_22)
        flow.Controls.Add(Me.txt_dk_thep_22)
        flow.Controls.Add(Me.txt_a_dai_tron)
        flow.Controls.Add(Me.txt_dk_dai_tron)
        flow.Controls.Add(Me.txt_dk_dai_xoan)
        flow.Controls.Add(Me.txt_a_dai_xoan)
        flow.Controls.Add(Me.txt_dk_thep_33)
        flow.Controls.Add(Me.txt_sl_thep_33)
        flow.Controls.Add(Me.txt_a_xoan_noi)
        flow.Controls.Add(Me.btnVe)
        flow.Controls.Add(Me.txt_D_lay_loi)
        flow.Controls.Add(Me.txt_day_lay_loi)
        flow.Controls.Add(Me.txt_D_sieu_am)
        flow.Controls.Add(Me.txt_day_sieu_am)
        flow.Controls.Add(Me.txt_tong_gia_tri_cong_trinh)
        flow.Controls.Add(Me.btn_copy_excel)
        flow.Controls.Add(Me.Button2)
        flow.Controls.Add(Me.btn_xuat_excel)
        flow.Controls.Add(Me.Data123)
        flow.Controls.Add(Me.Button1)
        flow.Controls.Add(Me.picDetail)
        Me.Controls.Add(flow)
        Me.Controls.Add(Me.ToolStrip1)
        Me.ClientSize = New Size(900, 650)
        Me.Name = "main_coc_khoan_nhoi"
        Me.Text = "Cọc khoan nhồi"
    End Sub
End Class
