Partial Class frm_Tuong_Khoi_Luong
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frm_Tuong_Khoi_Luong))
        Dim DataGridViewCellStyle1 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle2 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle3 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle4 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle5 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle6 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Me.txt_tong_gia_tri_cong_trinh = New System.Windows.Forms.TextBox()
        Me.Data123 = New System.Windows.Forms.DataGridView()
        Me.btn_Ex_Espro = New System.Windows.Forms.Button()
        Me.btn_copy_excel = New System.Windows.Forms.Button()
        Me.btn_lay_khoi_luong = New System.Windows.Forms.Button()
        Me.btn_xuat_excel = New System.Windows.Forms.Button()
        Me.ToolStrip1 = New System.Windows.Forms.ToolStrip()
        Me.ts_Open = New System.Windows.Forms.ToolStripLabel()
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.ts_Save = New System.Windows.Forms.ToolStripLabel()
        Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator()
        Me.tsb_zalo = New System.Windows.Forms.ToolStripLabel()
        Me.ToolStripSeparator4 = New System.Windows.Forms.ToolStripSeparator()
        Me.tsb_facebook = New System.Windows.Forms.ToolStripLabel()
        Me.ToolStripSeparator6 = New System.Windows.Forms.ToolStripSeparator()
        Me.tsb_youtube = New System.Windows.Forms.ToolStripLabel()
        Me.ToolStripSeparator3 = New System.Windows.Forms.ToolStripSeparator()
        Me.tsb_web = New System.Windows.Forms.ToolStripLabel()
        Me.ToolStripSeparator8 = New System.Windows.Forms.ToolStripSeparator()
        Me.tsb_link_video = New System.Windows.Forms.ToolStripLabel()
        Me.btn_excel_Link = New System.Windows.Forms.Button()
        Me.STT = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Mahieu = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.NoiDung = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DonVi = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Cong = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.dongia = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.thanhtien = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ten = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.sl = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Dai = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.rong = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.cao = New System.Windows.Forms.DataGridViewTextBoxColumn()
        CType(Me.Data123, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.ToolStrip1.SuspendLayout()
        Me.SuspendLayout()
        '
        'txt_tong_gia_tri_cong_trinh
        '
        Me.txt_tong_gia_tri_cong_trinh.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txt_tong_gia_tri_cong_trinh.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_tong_gia_tri_cong_trinh.ForeColor = System.Drawing.Color.Tomato
        Me.txt_tong_gia_tri_cong_trinh.Location = New System.Drawing.Point(12, 486)
        Me.txt_tong_gia_tri_cong_trinh.Name = "txt_tong_gia_tri_cong_trinh"
        Me.txt_tong_gia_tri_cong_trinh.Size = New System.Drawing.Size(1196, 21)
        Me.txt_tong_gia_tri_cong_trinh.TabIndex = 257
        Me.txt_tong_gia_tri_cong_trinh.Text = "Tổng giá trị phần móng là:"
        Me.txt_tong_gia_tri_cong_trinh.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Data123
        '
        Me.Data123.AllowUserToAddRows = False
        Me.Data123.AllowUserToDeleteRows = False
        Me.Data123.AllowUserToOrderColumns = True
        Me.Data123.AllowUserToResizeRows = False
        Me.Data123.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Data123.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.Data123.ColumnHeadersVisible = False
        Me.Data123.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.STT, Me.Mahieu, Me.NoiDung, Me.DonVi, Me.Cong, Me.dongia, Me.thanhtien, Me.ten, Me.sl, Me.Dai, Me.rong, Me.cao})
        Me.Data123.Location = New System.Drawing.Point(11, 47)
        Me.Data123.Margin = New System.Windows.Forms.Padding(2)
        Me.Data123.Name = "Data123"
        Me.Data123.RowHeadersVisible = False
        Me.Data123.RowHeadersWidth = 62
        Me.Data123.RowTemplate.Height = 28
        Me.Data123.Size = New System.Drawing.Size(1198, 434)
        Me.Data123.TabIndex = 256
        '
        'btn_Ex_Espro
        '
        Me.btn_Ex_Espro.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btn_Ex_Espro.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.btn_Ex_Espro.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btn_Ex_Espro.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btn_Ex_Espro.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btn_Ex_Espro.ForeColor = System.Drawing.Color.Black
        Me.btn_Ex_Espro.Image = CType(resources.GetObject("btn_Ex_Espro.Image"), System.Drawing.Image)
        Me.btn_Ex_Espro.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btn_Ex_Espro.Location = New System.Drawing.Point(1105, 513)
        Me.btn_Ex_Espro.Name = "btn_Ex_Espro"
        Me.btn_Ex_Espro.Size = New System.Drawing.Size(102, 40)
        Me.btn_Ex_Espro.TabIndex = 255
        Me.btn_Ex_Espro.Text = "Xuất ESPro"
        Me.btn_Ex_Espro.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.btn_Ex_Espro.UseVisualStyleBackColor = False
        '
        'btn_copy_excel
        '
        Me.btn_copy_excel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btn_copy_excel.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.btn_copy_excel.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btn_copy_excel.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btn_copy_excel.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btn_copy_excel.ForeColor = System.Drawing.Color.Black
        Me.btn_copy_excel.Image = CType(resources.GetObject("btn_copy_excel.Image"), System.Drawing.Image)
        Me.btn_copy_excel.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btn_copy_excel.Location = New System.Drawing.Point(955, 513)
        Me.btn_copy_excel.Name = "btn_copy_excel"
        Me.btn_copy_excel.Size = New System.Drawing.Size(113, 40)
        Me.btn_copy_excel.TabIndex = 254
        Me.btn_copy_excel.Text = "Copy to Excel"
        Me.btn_copy_excel.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.btn_copy_excel.UseVisualStyleBackColor = False
        '
        'btn_lay_khoi_luong
        '
        Me.btn_lay_khoi_luong.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btn_lay_khoi_luong.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.btn_lay_khoi_luong.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btn_lay_khoi_luong.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btn_lay_khoi_luong.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btn_lay_khoi_luong.ForeColor = System.Drawing.Color.Black
        Me.btn_lay_khoi_luong.Image = CType(resources.GetObject("btn_lay_khoi_luong.Image"), System.Drawing.Image)
        Me.btn_lay_khoi_luong.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btn_lay_khoi_luong.Location = New System.Drawing.Point(668, 513)
        Me.btn_lay_khoi_luong.Name = "btn_lay_khoi_luong"
        Me.btn_lay_khoi_luong.Size = New System.Drawing.Size(118, 40)
        Me.btn_lay_khoi_luong.TabIndex = 253
        Me.btn_lay_khoi_luong.Text = "        Lấy khối lượng từ bản vẽ"
        Me.btn_lay_khoi_luong.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.btn_lay_khoi_luong.UseVisualStyleBackColor = False
        '
        'btn_xuat_excel
        '
        Me.btn_xuat_excel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btn_xuat_excel.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.btn_xuat_excel.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btn_xuat_excel.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btn_xuat_excel.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btn_xuat_excel.ForeColor = System.Drawing.Color.Black
        Me.btn_xuat_excel.Image = CType(resources.GetObject("btn_xuat_excel.Image"), System.Drawing.Image)
        Me.btn_xuat_excel.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btn_xuat_excel.Location = New System.Drawing.Point(823, 513)
        Me.btn_xuat_excel.Name = "btn_xuat_excel"
        Me.btn_xuat_excel.Size = New System.Drawing.Size(95, 40)
        Me.btn_xuat_excel.TabIndex = 252
        Me.btn_xuat_excel.Text = "Xuất ra Excel"
        Me.btn_xuat_excel.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.btn_xuat_excel.UseVisualStyleBackColor = False
        '
        'ToolStrip1
        '
        Me.ToolStrip1.ImageScalingSize = New System.Drawing.Size(30, 30)
        Me.ToolStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ts_Open, Me.ToolStripSeparator1, Me.ts_Save, Me.ToolStripSeparator2, Me.tsb_zalo, Me.ToolStripSeparator4, Me.tsb_facebook, Me.ToolStripSeparator6, Me.tsb_youtube, Me.ToolStripSeparator3, Me.tsb_web, Me.ToolStripSeparator8, Me.tsb_link_video})
        Me.ToolStrip1.Location = New System.Drawing.Point(0, 0)
        Me.ToolStrip1.Name = "ToolStrip1"
        Me.ToolStrip1.Size = New System.Drawing.Size(1220, 33)
        Me.ToolStrip1.TabIndex = 251
        Me.ToolStrip1.Text = "ToolStrip1"
        '
        'ts_Open
        '
        Me.ts_Open.ForeColor = System.Drawing.Color.Black
        Me.ts_Open.Image = CType(resources.GetObject("ts_Open.Image"), System.Drawing.Image)
        Me.ts_Open.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.ts_Open.Name = "ts_Open"
        Me.ts_Open.Size = New System.Drawing.Size(61, 30)
        Me.ts_Open.Text = "Open"
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(6, 33)
        '
        'ts_Save
        '
        Me.ts_Save.ForeColor = System.Drawing.Color.Black
        Me.ts_Save.Image = CType(resources.GetObject("ts_Save.Image"), System.Drawing.Image)
        Me.ts_Save.Name = "ts_Save"
        Me.ts_Save.Size = New System.Drawing.Size(61, 30)
        Me.ts_Save.Text = "Save"
        '
        'ToolStripSeparator2
        '
        Me.ToolStripSeparator2.Name = "ToolStripSeparator2"
        Me.ToolStripSeparator2.Size = New System.Drawing.Size(6, 33)
        '
        'tsb_zalo
        '
        Me.tsb_zalo.ForeColor = System.Drawing.Color.Black
        Me.tsb_zalo.Image = CType(resources.GetObject("tsb_zalo.Image"), System.Drawing.Image)
        Me.tsb_zalo.Name = "tsb_zalo"
        Me.tsb_zalo.Size = New System.Drawing.Size(60, 30)
        Me.tsb_zalo.Text = "Zalo"
        '
        'ToolStripSeparator4
        '
        Me.ToolStripSeparator4.Name = "ToolStripSeparator4"
        Me.ToolStripSeparator4.Size = New System.Drawing.Size(6, 33)
        '
        'tsb_facebook
        '
        Me.tsb_facebook.ForeColor = System.Drawing.Color.Black
        Me.tsb_facebook.Image = CType(resources.GetObject("tsb_facebook.Image"), System.Drawing.Image)
        Me.tsb_facebook.Name = "tsb_facebook"
        Me.tsb_facebook.Size = New System.Drawing.Size(88, 30)
        Me.tsb_facebook.Text = "Facebook"
        '
        'ToolStripSeparator6
        '
        Me.ToolStripSeparator6.Name = "ToolStripSeparator6"
        Me.ToolStripSeparator6.Size = New System.Drawing.Size(6, 33)
        '
        'tsb_youtube
        '
        Me.tsb_youtube.ForeColor = System.Drawing.Color.Black
        Me.tsb_youtube.Image = CType(resources.GetObject("tsb_youtube.Image"), System.Drawing.Image)
        Me.tsb_youtube.Name = "tsb_youtube"
        Me.tsb_youtube.Size = New System.Drawing.Size(114, 30)
        Me.tsb_youtube.Text = "Video Youtube"
        '
        'ToolStripSeparator3
        '
        Me.ToolStripSeparator3.Name = "ToolStripSeparator3"
        Me.ToolStripSeparator3.Size = New System.Drawing.Size(6, 33)
        '
        'tsb_web
        '
        Me.tsb_web.ForeColor = System.Drawing.Color.Black
        Me.tsb_web.Image = CType(resources.GetObject("tsb_web.Image"), System.Drawing.Image)
        Me.tsb_web.Name = "tsb_web"
        Me.tsb_web.Size = New System.Drawing.Size(99, 30)
        Me.tsb_web.Text = "Web vallaVan"
        '
        'ToolStripSeparator8
        '
        Me.ToolStripSeparator8.Name = "ToolStripSeparator8"
        Me.ToolStripSeparator8.Size = New System.Drawing.Size(6, 33)
        '
        'tsb_link_video
        '
        Me.tsb_link_video.Font = New System.Drawing.Font("Segoe UI Semibold", 12.0!, CType((System.Drawing.FontStyle.Bold Or System.Drawing.FontStyle.Italic), System.Drawing.FontStyle), System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tsb_link_video.ForeColor = System.Drawing.Color.Blue
        Me.tsb_link_video.Image = CType(resources.GetObject("tsb_link_video.Image"), System.Drawing.Image)
        Me.tsb_link_video.Name = "tsb_link_video"
        Me.tsb_link_video.Size = New System.Drawing.Size(214, 30)
        Me.tsb_link_video.Text = "Link video hướng dẫn  ..."
        '
        'btn_excel_Link
        '
        Me.btn_excel_Link.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btn_excel_Link.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.btn_excel_Link.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btn_excel_Link.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btn_excel_Link.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btn_excel_Link.ForeColor = System.Drawing.Color.Black
        Me.btn_excel_Link.Image = CType(resources.GetObject("btn_excel_Link.Image"), System.Drawing.Image)
        Me.btn_excel_Link.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btn_excel_Link.Location = New System.Drawing.Point(12, 513)
        Me.btn_excel_Link.Name = "btn_excel_Link"
        Me.btn_excel_Link.Size = New System.Drawing.Size(176, 40)
        Me.btn_excel_Link.TabIndex = 258
        Me.btn_excel_Link.Text = "Xuất ra Excel có liên kết"
        Me.btn_excel_Link.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.btn_excel_Link.UseVisualStyleBackColor = False
        '
        'STT
        '
        DataGridViewCellStyle1.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        Me.STT.DefaultCellStyle = DataGridViewCellStyle1
        Me.STT.HeaderText = "STT"
        Me.STT.MinimumWidth = 8
        Me.STT.Name = "STT"
        Me.STT.Width = 50
        '
        'Mahieu
        '
        Me.Mahieu.HeaderText = "Mã hiệu"
        Me.Mahieu.Name = "Mahieu"
        Me.Mahieu.Width = 80
        '
        'NoiDung
        '
        Me.NoiDung.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        DataGridViewCellStyle2.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        Me.NoiDung.DefaultCellStyle = DataGridViewCellStyle2
        Me.NoiDung.HeaderText = "Nội Dung"
        Me.NoiDung.MinimumWidth = 8
        Me.NoiDung.Name = "NoiDung"
        '
        'DonVi
        '
        DataGridViewCellStyle3.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        Me.DonVi.DefaultCellStyle = DataGridViewCellStyle3
        Me.DonVi.HeaderText = "Đơn vị"
        Me.DonVi.MinimumWidth = 8
        Me.DonVi.Name = "DonVi"
        Me.DonVi.Width = 60
        '
        'Cong
        '
        DataGridViewCellStyle4.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        Me.Cong.DefaultCellStyle = DataGridViewCellStyle4
        Me.Cong.HeaderText = "Cộng"
        Me.Cong.MinimumWidth = 8
        Me.Cong.Name = "Cong"
        Me.Cong.Width = 80
        '
        'dongia
        '
        DataGridViewCellStyle5.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        Me.dongia.DefaultCellStyle = DataGridViewCellStyle5
        Me.dongia.HeaderText = "Đơn giá"
        Me.dongia.Name = "dongia"
        Me.dongia.Width = 80
        '
        'thanhtien
        '
        DataGridViewCellStyle6.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        Me.thanhtien.DefaultCellStyle = DataGridViewCellStyle6
        Me.thanhtien.HeaderText = "Thành tiền"
        Me.thanhtien.Name = "thanhtien"
        '
        'ten
        '
        Me.ten.HeaderText = "Tên"
        Me.ten.Name = "ten"
        '
        'sl
        '
        Me.sl.HeaderText = "Số lượng"
        Me.sl.Name = "sl"
        Me.sl.Width = 80
        '
        'Dai
        '
        Me.Dai.HeaderText = "Dài"
        Me.Dai.Name = "Dai"
        Me.Dai.Width = 80
        '
        'rong
        '
        Me.rong.HeaderText = "Rộng"
        Me.rong.Name = "rong"
        Me.rong.Width = 80
        '
        'cao
        '
        Me.cao.HeaderText = "Cao"
        Me.cao.Name = "cao"
        Me.cao.Width = 80
        '
        'frm_Tuong_Khoi_Luong
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(59, Byte), Integer), CType(CType(68, Byte), Integer), CType(CType(83, Byte), Integer))
        Me.ClientSize = New System.Drawing.Size(1220, 564)
        Me.Controls.Add(Me.btn_excel_Link)
        Me.Controls.Add(Me.txt_tong_gia_tri_cong_trinh)
        Me.Controls.Add(Me.Data123)
        Me.Controls.Add(Me.btn_Ex_Espro)
        Me.Controls.Add(Me.btn_copy_excel)
        Me.Controls.Add(Me.btn_lay_khoi_luong)
        Me.Controls.Add(Me.btn_xuat_excel)
        Me.Controls.Add(Me.ToolStrip1)
        Me.Name = "frm_Tuong_Khoi_Luong"
        Me.Text = "vallaVan-Khối lượng xây, trát, sơn tường, trần, sàn,... | www.cadtools.example"
        CType(Me.Data123, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ToolStrip1.ResumeLayout(False)
        Me.ToolStrip1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents txt_tong_gia_tri_cong_trinh As TextBox
    Friend WithEvents Data123 As DataGridView
    Friend WithEvents btn_Ex_Espro As Button
    Friend WithEvents btn_copy_excel As Button
End Class
