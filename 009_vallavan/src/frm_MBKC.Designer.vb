Partial Class frm_MBKC
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.PictureBox1 = New System.Windows.Forms.PictureBox
        Me.GroupBox3 = New System.Windows.Forms.GroupBox
        Me.TrackBar1 = New System.Windows.Forms.TrackBar
        Me.btn_Restore = New System.Windows.Forms.Button
        Me.btn_ThuNho = New System.Windows.Forms.Button
        Me.lb_pixel = New System.Windows.Forms.Label
        Me.btn_PhongTo = New System.Windows.Forms.Button
        Me.GroupBox2 = New System.Windows.Forms.GroupBox
        Me.btn_Get_data_y = New System.Windows.Forms.Button
        Me.txt_B1Y = New System.Windows.Forms.TextBox
        Me.Label2 = New System.Windows.Forms.Label
        Me.txt_HY = New System.Windows.Forms.TextBox
        Me.Label5 = New System.Windows.Forms.Label
        Me.txt_BY = New System.Windows.Forms.TextBox
        Me.Label7 = New System.Windows.Forms.Label
        Me.btnSuaY = New System.Windows.Forms.Button
        Me.Liv_Y = New System.Windows.Forms.ListView
        Me.ColumnHeader1 = CType(New System.Windows.Forms.ColumnHeader, System.Windows.Forms.ColumnHeader)
        Me.ColumnHeader2 = CType(New System.Windows.Forms.ColumnHeader, System.Windows.Forms.ColumnHeader)
        Me.ColumnHeader3 = CType(New System.Windows.Forms.ColumnHeader, System.Windows.Forms.ColumnHeader)
        Me.ColumnHeader10 = CType(New System.Windows.Forms.ColumnHeader, System.Windows.Forms.ColumnHeader)
        Me.ColumnHeader11 = CType(New System.Windows.Forms.ColumnHeader, System.Windows.Forms.ColumnHeader)
        Me.ColumnHeader12 = CType(New System.Windows.Forms.ColumnHeader, System.Windows.Forms.ColumnHeader)
        Me.txt_kcY = New System.Windows.Forms.TextBox
        Me.btnXoaY = New System.Windows.Forms.Button
        Me.Label8 = New System.Windows.Forms.Label
        Me.btnThemY = New System.Windows.Forms.Button
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.btn_Get_data_x = New System.Windows.Forms.Button
        Me.txt_B1X = New System.Windows.Forms.TextBox
        Me.Label4 = New System.Windows.Forms.Label
        Me.txt_HX = New System.Windows.Forms.TextBox
        Me.Label3 = New System.Windows.Forms.Label
        Me.txt_BX = New System.Windows.Forms.TextBox
        Me.Label1 = New System.Windows.Forms.Label
        Me.btnSuaX = New System.Windows.Forms.Button
        Me.Liv_X = New System.Windows.Forms.ListView
        Me.ColumnHeader5 = CType(New System.Windows.Forms.ColumnHeader, System.Windows.Forms.ColumnHeader)
        Me.ColumnHeader6 = CType(New System.Windows.Forms.ColumnHeader, System.Windows.Forms.ColumnHeader)
        Me.ColumnHeader7 = CType(New System.Windows.Forms.ColumnHeader, System.Windows.Forms.ColumnHeader)
        Me.ColumnHeader4 = CType(New System.Windows.Forms.ColumnHeader, System.Windows.Forms.ColumnHeader)
        Me.ColumnHeader8 = CType(New System.Windows.Forms.ColumnHeader, System.Windows.Forms.ColumnHeader)
        Me.ColumnHeader9 = CType(New System.Windows.Forms.ColumnHeader, System.Windows.Forms.ColumnHeader)
        Me.txt_kcX = New System.Windows.Forms.TextBox
        Me.btnXoaX = New System.Windows.Forms.Button
        Me.Label6 = New System.Windows.Forms.Label
        Me.btnThemX = New System.Windows.Forms.Button
        Me.btn_xuat_ban_ve = New System.Windows.Forms.Button
        Me.CB_Xuat_dam = New System.Windows.Forms.CheckBox
        Me.CB_Ten_dam = New System.Windows.Forms.CheckBox
        Me.btn_vao_cad = New System.Windows.Forms.Button
        Me.TabControl1 = New System.Windows.Forms.TabControl
        Me.Tab_MB = New System.Windows.Forms.TabPage
        Me.Tab_mat_dung = New System.Windows.Forms.TabPage
        Me.GroupBox5 = New System.Windows.Forms.GroupBox
        Me.txt_Y1_Cot = New System.Windows.Forms.TextBox
        Me.Label9 = New System.Windows.Forms.Label
        Me.btn_lay_cao_do_cot = New System.Windows.Forms.Button
        Me.txt_X1_Cot = New System.Windows.Forms.TextBox
        Me.Label13 = New System.Windows.Forms.Label
        Me.txt_Y_Cot = New System.Windows.Forms.TextBox
        Me.Label14 = New System.Windows.Forms.Label
        Me.txt_X_Cot = New System.Windows.Forms.TextBox
        Me.Label15 = New System.Windows.Forms.Label
        Me.btn_Sua_tang = New System.Windows.Forms.Button
        Me.Liv_H = New System.Windows.Forms.ListView
        Me.ColumnHeader19 = CType(New System.Windows.Forms.ColumnHeader, System.Windows.Forms.ColumnHeader)
        Me.ColumnHeader20 = CType(New System.Windows.Forms.ColumnHeader, System.Windows.Forms.ColumnHeader)
        Me.ColumnHeader21 = CType(New System.Windows.Forms.ColumnHeader, System.Windows.Forms.ColumnHeader)
        Me.ColumnHeader22 = CType(New System.Windows.Forms.ColumnHeader, System.Windows.Forms.ColumnHeader)
        Me.ColumnHeader23 = CType(New System.Windows.Forms.ColumnHeader, System.Windows.Forms.ColumnHeader)
        Me.ColumnHeader24 = CType(New System.Windows.Forms.ColumnHeader, System.Windows.Forms.ColumnHeader)
        Me.ColumnHeader13 = CType(New System.Windows.Forms.ColumnHeader, System.Windows.Forms.ColumnHeader)
        Me.txt_Cao_Cot = New System.Windows.Forms.TextBox
        Me.btn_Xoa_tang = New System.Windows.Forms.Button
        Me.Label16 = New System.Windows.Forms.Label
        Me.btn_Them_tang = New System.Windows.Forms.Button
        Me.PictureBox2 = New System.Windows.Forms.PictureBox
        Me.Tab_tien_luong = New System.Windows.Forms.TabPage
        Me.btn_copy_excel = New System.Windows.Forms.Button
        Me.btn_layKL = New System.Windows.Forms.Button
        Me.btn_xuat_excel = New System.Windows.Forms.Button
        Me.Data123 = New System.Windows.Forms.DataGridView
        Me.STT = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.NoiDung = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.DonVi = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.Cong = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.tab_mb_cot = New System.Windows.Forms.TabPage
        Me.brn_copy_ra_excel = New System.Windows.Forms.Button
        Me.btn_xuat_mb_cot = New System.Windows.Forms.Button
        Me.Data = New System.Windows.Forms.DataGridView
        Me.DataGridViewTextBoxColumn1 = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.Column1 = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.Column2 = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.Column3 = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.Column4 = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.btn_tk_mb_cot = New System.Windows.Forms.Button
        Me.GroupBox7 = New System.Windows.Forms.GroupBox
        Me.btn_Y1cot = New System.Windows.Forms.Button
        Me.btn_Ycot = New System.Windows.Forms.Button
        Me.btn_X1cot = New System.Windows.Forms.Button
        Me.btn_Xcot = New System.Windows.Forms.Button
        Me.btn_hoan_thien_MB_cot = New System.Windows.Forms.Button
        Me.btn_chuyen_MB_vallavan = New System.Windows.Forms.Button
        Me.tbTienTo = New System.Windows.Forms.TextBox
        Me.Label19 = New System.Windows.Forms.Label
        Me.Label20 = New System.Windows.Forms.Label
        Me.txt_Y1cot = New System.Windows.Forms.TextBox
        Me.btn_chen_cot = New System.Windows.Forms.Button
        Me.btn_chen_nhieu_cot = New System.Windows.Forms.Button
        Me.txt_X1cot = New System.Windows.Forms.TextBox
        Me.Label21 = New System.Windows.Forms.Label
        Me.txt_Xcot = New System.Windows.Forms.TextBox
        Me.Label22 = New System.Windows.Forms.Label
        Me.Label23 = New System.Windows.Forms.Label
        Me.txt_Ycot = New System.Windows.Forms.TextBox
        Me.LinkLabel111 = New System.Windows.Forms.LinkLabel
        Me.txtVersionName = New System.Windows.Forms.TextBox
        Me.GroupBox4 = New System.Windows.Forms.GroupBox
        Me.pic_vallaVan = New System.Windows.Forms.PictureBox
        Me.pic_youtube = New System.Windows.Forms.PictureBox
        Me.pic_zalo = New System.Windows.Forms.PictureBox
        Me.Pic_facebook = New System.Windows.Forms.PictureBox
        Me.Label55 = New System.Windows.Forms.Label
        Me.lvVersion = New System.Windows.Forms.ListView
        Me.ColumnHeader14 = CType(New System.Windows.Forms.ColumnHeader, System.Windows.Forms.ColumnHeader)
        Me.btn_add_file = New System.Windows.Forms.Button
        Me.btn_open_file = New System.Windows.Forms.Button
        Me.btn_save_file = New System.Windows.Forms.Button
        Me.bt_delete_file = New System.Windows.Forms.Button
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox3.SuspendLayout()
        CType(Me.TrackBar1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox2.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.TabControl1.SuspendLayout()
        Me.Tab_MB.SuspendLayout()
        Me.Tab_mat_dung.SuspendLayout()
        Me.GroupBox5.SuspendLayout()
        CType(Me.PictureBox2, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Tab_tien_luong.SuspendLayout()
        CType(Me.Data123, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.tab_mb_cot.SuspendLayout()
        CType(Me.Data, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox7.SuspendLayout()
        Me.GroupBox4.SuspendLayout()
        CType(Me.pic_vallaVan, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.pic_youtube, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.pic_zalo, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Pic_facebook, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'PictureBox1
        '
        Me.PictureBox1.BackColor = System.Drawing.Color.FromArgb(CType(CType(33, Byte), Integer), CType(CType(40, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.PictureBox1.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.PictureBox1.Cursor = System.Windows.Forms.Cursors.Cross
        Me.PictureBox1.Location = New System.Drawing.Point(428, 11)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(512, 499)
        Me.PictureBox1.TabIndex = 104
        Me.PictureBox1.TabStop = False
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.TrackBar1)
        Me.GroupBox3.Controls.Add(Me.btn_Restore)
        Me.GroupBox3.Controls.Add(Me.btn_ThuNho)
        Me.GroupBox3.Controls.Add(Me.lb_pixel)
        Me.GroupBox3.Controls.Add(Me.btn_PhongTo)
        Me.GroupBox3.Location = New System.Drawing.Point(1093, 509)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(37, 26)
        Me.GroupBox3.TabIndex = 105
        Me.GroupBox3.TabStop = False
        '
        'TrackBar1
        '
        Me.TrackBar1.Cursor = System.Windows.Forms.Cursors.UpArrow
        Me.TrackBar1.Location = New System.Drawing.Point(40, 27)
        Me.TrackBar1.Name = "TrackBar1"
        Me.TrackBar1.Size = New System.Drawing.Size(245, 45)
        Me.TrackBar1.TabIndex = 50
        '
        'btn_Restore
        '
        Me.btn_Restore.BackColor = System.Drawing.SystemColors.Control
        Me.btn_Restore.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btn_Restore.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btn_Restore.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btn_Restore.ForeColor = System.Drawing.Color.Black
        Me.btn_Restore.Location = New System.Drawing.Point(327, 35)
        Me.btn_Restore.Name = "btn_Restore"
        Me.btn_Restore.Size = New System.Drawing.Size(67, 32)
        Me.btn_Restore.TabIndex = 48
        Me.btn_Restore.Text = "Restore"
        Me.btn_Restore.UseVisualStyleBackColor = False
        '
        'btn_ThuNho
        '
        Me.btn_ThuNho.BackColor = System.Drawing.SystemColors.Control
        Me.btn_ThuNho.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btn_ThuNho.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btn_ThuNho.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btn_ThuNho.ForeColor = System.Drawing.Color.Black
        Me.btn_ThuNho.Location = New System.Drawing.Point(4, 35)
        Me.btn_ThuNho.Name = "btn_ThuNho"
        Me.btn_ThuNho.Size = New System.Drawing.Size(30, 31)
        Me.btn_ThuNho.TabIndex = 44
        Me.btn_ThuNho.Text = "-"
        Me.btn_ThuNho.UseVisualStyleBackColor = False
        '
        'lb_pixel
        '
        Me.lb_pixel.AutoSize = True
        Me.lb_pixel.ForeColor = System.Drawing.Color.White
        Me.lb_pixel.Location = New System.Drawing.Point(397, 45)
        Me.lb_pixel.Name = "lb_pixel"
        Me.lb_pixel.Size = New System.Drawing.Size(96, 13)
        Me.lb_pixel.TabIndex = 47
        Me.lb_pixel.Text = "Tọa độ : (000,000)"
        '
        'btn_PhongTo
        '
        Me.btn_PhongTo.BackColor = System.Drawing.SystemColors.Control
        Me.btn_PhongTo.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btn_PhongTo.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btn_PhongTo.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btn_PhongTo.ForeColor = System.Drawing.Color.Black
        Me.btn_PhongTo.Location = New System.Drawing.Point(291, 33)
        Me.btn_PhongTo.Name = "btn_PhongTo"
        Me.btn_PhongTo.Size = New System.Drawing.Size(30, 32)
        Me.btn_PhongTo.TabIndex = 45
        Me.btn_PhongTo.Text = "+"
        Me.btn_PhongTo.UseVisualStyleBackColor = False
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.btn_Get_data_y)
        Me.GroupBox2.Controls.Add(Me.txt_B1Y)
        Me.GroupBox2.Controls.Add(Me.Label2)
        Me.GroupBox2.Controls.Add(Me.txt_HY)
        Me.GroupBox2.Controls.Add(Me.Label5)
        Me.GroupBox2.Controls.Add(Me.txt_BY)
        Me.GroupBox2.Controls.Add(Me.Label7)
        Me.GroupBox2.Controls.Add(Me.btnSuaY)
        Me.GroupBox2.Controls.Add(Me.Liv_Y)
        Me.GroupBox2.Controls.Add(Me.txt_kcY)
        Me.GroupBox2.Controls.Add(Me.btnXoaY)
        Me.GroupBox2.Controls.Add(Me.Label8)
        Me.GroupBox2.Controls.Add(Me.btnThemY)
        Me.GroupBox2.ForeColor = System.Drawing.Color.White
        Me.GroupBox2.Location = New System.Drawing.Point(5, 261)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(414, 249)
        Me.GroupBox2.TabIndex = 103
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Hệ trục theo phương Y"
        '
        'btn_Get_data_y
        '
        Me.btn_Get_data_y.BackColor = System.Drawing.SystemColors.Control
        Me.btn_Get_data_y.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btn_Get_data_y.ForeColor = System.Drawing.Color.Black
        Me.btn_Get_data_y.Location = New System.Drawing.Point(8, 208)
        Me.btn_Get_data_y.Name = "btn_Get_data_y"
        Me.btn_Get_data_y.Size = New System.Drawing.Size(92, 30)
        Me.btn_Get_data_y.TabIndex = 42
        Me.btn_Get_data_y.Text = "Lấy tim trục Y"
        Me.btn_Get_data_y.UseVisualStyleBackColor = False
        '
        'txt_B1Y
        '
        Me.txt_B1Y.Location = New System.Drawing.Point(367, 20)
        Me.txt_B1Y.Name = "txt_B1Y"
        Me.txt_B1Y.Size = New System.Drawing.Size(42, 20)
        Me.txt_B1Y.TabIndex = 40
        Me.txt_B1Y.Text = "100"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(333, 23)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(29, 13)
        Me.Label2.TabIndex = 39
        Me.Label2.Text = "- B1:"
        '
        'txt_HY
        '
        Me.txt_HY.Location = New System.Drawing.Point(284, 20)
        Me.txt_HY.Name = "txt_HY"
        Me.txt_HY.Size = New System.Drawing.Size(42, 20)
        Me.txt_HY.TabIndex = 38
        Me.txt_HY.Text = "400"
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(241, 23)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(44, 13)
        Me.Label5.TabIndex = 37
        Me.Label5.Text = "- Hdầm:"
        '
        'txt_BY
        '
        Me.txt_BY.Location = New System.Drawing.Point(191, 20)
        Me.txt_BY.Name = "txt_BY"
        Me.txt_BY.Size = New System.Drawing.Size(42, 20)
        Me.txt_BY.TabIndex = 36
        Me.txt_BY.Text = "200"
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(148, 23)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(43, 13)
        Me.Label7.TabIndex = 35
        Me.Label7.Text = "- Bdầm:"
        '
        'btnSuaY
        '
        Me.btnSuaY.BackColor = System.Drawing.SystemColors.Control
        Me.btnSuaY.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnSuaY.ForeColor = System.Drawing.Color.Black
        Me.btnSuaY.Location = New System.Drawing.Point(274, 208)
        Me.btnSuaY.Name = "btnSuaY"
        Me.btnSuaY.Size = New System.Drawing.Size(60, 30)
        Me.btnSuaY.TabIndex = 34
        Me.btnSuaY.Text = "Sửa"
        Me.btnSuaY.UseVisualStyleBackColor = False
        '
        'Liv_Y
        '
        Me.Liv_Y.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader1, Me.ColumnHeader2, Me.ColumnHeader3, Me.ColumnHeader10, Me.ColumnHeader11, Me.ColumnHeader12})
        Me.Liv_Y.FullRowSelect = True
        Me.Liv_Y.GridLines = True
        Me.Liv_Y.Location = New System.Drawing.Point(6, 46)
        Me.Liv_Y.Name = "Liv_Y"
        Me.Liv_Y.Size = New System.Drawing.Size(403, 157)
        Me.Liv_Y.TabIndex = 29
        Me.Liv_Y.UseCompatibleStateImageBehavior = False
        Me.Liv_Y.View = System.Windows.Forms.View.Details
        '
        'ColumnHeader1
        '
        Me.ColumnHeader1.Text = "Trục"
        Me.ColumnHeader1.Width = 35
        '
        'ColumnHeader2
        '
        Me.ColumnHeader2.Text = "Khoảng cách"
        Me.ColumnHeader2.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.ColumnHeader2.Width = 80
        '
        'ColumnHeader3
        '
        Me.ColumnHeader3.Text = "Tọa độ"
        Me.ColumnHeader3.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.ColumnHeader3.Width = 95
        '
        'ColumnHeader10
        '
        Me.ColumnHeader10.Text = "Bdầm"
        '
        'ColumnHeader11
        '
        Me.ColumnHeader11.Text = "Hdầm"
        '
        'ColumnHeader12
        '
        Me.ColumnHeader12.Text = "B1"
        '
        'txt_kcY
        '
        Me.txt_kcY.Location = New System.Drawing.Point(100, 20)
        Me.txt_kcY.Name = "txt_kcY"
        Me.txt_kcY.Size = New System.Drawing.Size(42, 20)
        Me.txt_kcY.TabIndex = 33
        Me.txt_kcY.Text = "4000"
        '
        'btnXoaY
        '
        Me.btnXoaY.BackColor = System.Drawing.SystemColors.Control
        Me.btnXoaY.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnXoaY.ForeColor = System.Drawing.Color.Black
        Me.btnXoaY.Location = New System.Drawing.Point(348, 208)
        Me.btnXoaY.Name = "btnXoaY"
        Me.btnXoaY.Size = New System.Drawing.Size(60, 30)
        Me.btnXoaY.TabIndex = 27
        Me.btnXoaY.Text = "Xóa"
        Me.btnXoaY.UseVisualStyleBackColor = False
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(5, 23)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(95, 13)
        Me.Label8.TabIndex = 32
        Me.Label8.Text = "Khoảng cách trục:"
        '
        'btnThemY
        '
        Me.btnThemY.BackColor = System.Drawing.SystemColors.Control
        Me.btnThemY.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnThemY.ForeColor = System.Drawing.Color.Black
        Me.btnThemY.Location = New System.Drawing.Point(201, 208)
        Me.btnThemY.Name = "btnThemY"
        Me.btnThemY.Size = New System.Drawing.Size(60, 30)
        Me.btnThemY.TabIndex = 17
        Me.btnThemY.Text = "Thêm"
        Me.btnThemY.UseVisualStyleBackColor = False
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.btn_Get_data_x)
        Me.GroupBox1.Controls.Add(Me.txt_B1X)
        Me.GroupBox1.Controls.Add(Me.Label4)
        Me.GroupBox1.Controls.Add(Me.txt_HX)
        Me.GroupBox1.Controls.Add(Me.Label3)
        Me.GroupBox1.Controls.Add(Me.txt_BX)
        Me.GroupBox1.Controls.Add(Me.Label1)
        Me.GroupBox1.Controls.Add(Me.btnSuaX)
        Me.GroupBox1.Controls.Add(Me.Liv_X)
        Me.GroupBox1.Controls.Add(Me.txt_kcX)
        Me.GroupBox1.Controls.Add(Me.btnXoaX)
        Me.GroupBox1.Controls.Add(Me.Label6)
        Me.GroupBox1.Controls.Add(Me.btnThemX)
        Me.GroupBox1.ForeColor = System.Drawing.Color.White
        Me.GroupBox1.Location = New System.Drawing.Point(5, 6)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(414, 249)
        Me.GroupBox1.TabIndex = 102
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Hệ trục theo phương X"
        '
        'btn_Get_data_x
        '
        Me.btn_Get_data_x.BackColor = System.Drawing.SystemColors.Control
        Me.btn_Get_data_x.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btn_Get_data_x.ForeColor = System.Drawing.Color.Black
        Me.btn_Get_data_x.Location = New System.Drawing.Point(6, 208)
        Me.btn_Get_data_x.Name = "btn_Get_data_x"
        Me.btn_Get_data_x.Size = New System.Drawing.Size(92, 30)
        Me.btn_Get_data_x.TabIndex = 41
        Me.btn_Get_data_x.Text = "Lấy tim trục X"
        Me.btn_Get_data_x.UseVisualStyleBackColor = False
        '
        'txt_B1X
        '
        Me.txt_B1X.Location = New System.Drawing.Point(367, 20)
        Me.txt_B1X.Name = "txt_B1X"
        Me.txt_B1X.Size = New System.Drawing.Size(42, 20)
        Me.txt_B1X.TabIndex = 40
        Me.txt_B1X.Text = "125"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(333, 23)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(29, 13)
        Me.Label4.TabIndex = 39
        Me.Label4.Text = "- B1:"
        '
        'txt_HX
        '
        Me.txt_HX.Location = New System.Drawing.Point(284, 20)
        Me.txt_HX.Name = "txt_HX"
        Me.txt_HX.Size = New System.Drawing.Size(42, 20)
        Me.txt_HX.TabIndex = 38
        Me.txt_HX.Text = "500"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(241, 23)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(44, 13)
        Me.Label3.TabIndex = 37
        Me.Label3.Text = "- Hdầm:"
        '
        'txt_BX
        '
        Me.txt_BX.Location = New System.Drawing.Point(191, 20)
        Me.txt_BX.Name = "txt_BX"
        Me.txt_BX.Size = New System.Drawing.Size(42, 20)
        Me.txt_BX.TabIndex = 36
        Me.txt_BX.Text = "250"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(148, 23)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(43, 13)
        Me.Label1.TabIndex = 35
        Me.Label1.Text = "- Bdầm:"
        '
        'btnSuaX
        '
        Me.btnSuaX.BackColor = System.Drawing.SystemColors.Control
        Me.btnSuaX.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnSuaX.ForeColor = System.Drawing.Color.Black
        Me.btnSuaX.Location = New System.Drawing.Point(274, 208)
        Me.btnSuaX.Name = "btnSuaX"
        Me.btnSuaX.Size = New System.Drawing.Size(60, 30)
        Me.btnSuaX.TabIndex = 34
        Me.btnSuaX.Text = "Sửa"
        Me.btnSuaX.UseVisualStyleBackColor = False
        '
        'Liv_X
        '
        Me.Liv_X.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader5, Me.ColumnHeader6, Me.ColumnHeader7, Me.ColumnHeader4, Me.ColumnHeader8, Me.ColumnHeader9})
        Me.Liv_X.FullRowSelect = True
        Me.Liv_X.GridLines = True
        Me.Liv_X.Location = New System.Drawing.Point(6, 46)
        Me.Liv_X.Name = "Liv_X"
        Me.Liv_X.Size = New System.Drawing.Size(403, 157)
        Me.Liv_X.TabIndex = 29
        Me.Liv_X.UseCompatibleStateImageBehavior = False
        Me.Liv_X.View = System.Windows.Forms.View.Details
        '
        'ColumnHeader5
        '
        Me.ColumnHeader5.Text = "Trục"
        Me.ColumnHeader5.Width = 35
        '
        'ColumnHeader6
        '
        Me.ColumnHeader6.Text = "Khoảng cách"
        Me.ColumnHeader6.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.ColumnHeader6.Width = 80
        '
        'ColumnHeader7
        '
        Me.ColumnHeader7.Text = "Tọa độ"
        Me.ColumnHeader7.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.ColumnHeader7.Width = 95
        '
        'ColumnHeader4
        '
        Me.ColumnHeader4.Text = "Bdầm"
        '
        'ColumnHeader8
        '
        Me.ColumnHeader8.Text = "Hdầm"
        '
        'ColumnHeader9
        '
        Me.ColumnHeader9.Text = "B1"
        '
        'txt_kcX
        '
        Me.txt_kcX.Location = New System.Drawing.Point(100, 20)
        Me.txt_kcX.Name = "txt_kcX"
        Me.txt_kcX.Size = New System.Drawing.Size(42, 20)
        Me.txt_kcX.TabIndex = 33
        Me.txt_kcX.Text = "3600"
        '
        'btnXoaX
        '
        Me.btnXoaX.BackColor = System.Drawing.SystemColors.Control
        Me.btnXoaX.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnXoaX.ForeColor = System.Drawing.Color.Black
        Me.btnXoaX.Location = New System.Drawing.Point(348, 208)
        Me.btnXoaX.Name = "btnXoaX"
        Me.btnXoaX.Size = New System.Drawing.Size(60, 30)
        Me.btnXoaX.TabIndex = 27
        Me.btnXoaX.Text = "Xóa"
        Me.btnXoaX.UseVisualStyleBackColor = False
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(5, 23)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(95, 13)
        Me.Label6.TabIndex = 32
        Me.Label6.Text = "Khoảng cách trục:"
        '
        'btnThemX
        '
        Me.btnThemX.BackColor = System.Drawing.SystemColors.Control
        Me.btnThemX.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnThemX.ForeColor = System.Drawing.Color.Black
        Me.btnThemX.Location = New System.Drawing.Point(201, 208)
        Me.btnThemX.Name = "btnThemX"
        Me.btnThemX.Size = New System.Drawing.Size(60, 30)
        Me.btnThemX.TabIndex = 17
        Me.btnThemX.Text = "Thêm"
        Me.btnThemX.UseVisualStyleBackColor = False
        '
        'btn_xuat_ban_ve
        '
        Me.btn_xuat_ban_ve.BackColor = System.Drawing.SystemColors.Control
        Me.btn_xuat_ban_ve.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btn_xuat_ban_ve.ForeColor = System.Drawing.Color.Black
        Me.btn_xuat_ban_ve.Location = New System.Drawing.Point(1062, 482)
        Me.btn_xuat_ban_ve.Name = "btn_xuat_ban_ve"
        Me.btn_xuat_ban_ve.Size = New System.Drawing.Size(84, 74)
        Me.btn_xuat_ban_ve.TabIndex = 106
        Me.btn_xuat_ban_ve.Text = "Xuất bản vẽ"
        Me.btn_xuat_ban_ve.UseVisualStyleBackColor = False
        '
        'CB_Xuat_dam
        '
        Me.CB_Xuat_dam.AutoSize = True
        Me.CB_Xuat_dam.Checked = True
        Me.CB_Xuat_dam.CheckState = System.Windows.Forms.CheckState.Checked
        Me.CB_Xuat_dam.ForeColor = System.Drawing.Color.Yellow
        Me.CB_Xuat_dam.Location = New System.Drawing.Point(44, 569)
        Me.CB_Xuat_dam.Margin = New System.Windows.Forms.Padding(2)
        Me.CB_Xuat_dam.Name = "CB_Xuat_dam"
        Me.CB_Xuat_dam.Size = New System.Drawing.Size(144, 17)
        Me.CB_Xuat_dam.TabIndex = 107
        Me.CB_Xuat_dam.Text = "Có xuất dầm ra mặt bằng"
        Me.CB_Xuat_dam.UseVisualStyleBackColor = True
        '
        'CB_Ten_dam
        '
        Me.CB_Ten_dam.AutoSize = True
        Me.CB_Ten_dam.Checked = True
        Me.CB_Ten_dam.CheckState = System.Windows.Forms.CheckState.Checked
        Me.CB_Ten_dam.ForeColor = System.Drawing.Color.Yellow
        Me.CB_Ten_dam.Location = New System.Drawing.Point(220, 569)
        Me.CB_Ten_dam.Margin = New System.Windows.Forms.Padding(2)
        Me.CB_Ten_dam.Name = "CB_Ten_dam"
        Me.CB_Ten_dam.Size = New System.Drawing.Size(103, 17)
        Me.CB_Ten_dam.TabIndex = 108
        Me.CB_Ten_dam.Text = "Có xuất tên dầm"
        Me.CB_Ten_dam.UseVisualStyleBackColor = True
        '
        'btn_vao_cad
        '
        Me.btn_vao_cad.BackColor = System.Drawing.SystemColors.Control
        Me.btn_vao_cad.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btn_vao_cad.ForeColor = System.Drawing.Color.Black
        Me.btn_vao_cad.Image = My.Resources.Resources.Autocad35
        Me.btn_vao_cad.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btn_vao_cad.Location = New System.Drawing.Point(969, 482)
        Me.btn_vao_cad.Name = "btn_vao_cad"
        Me.btn_vao_cad.Size = New System.Drawing.Size(84, 74)
        Me.btn_vao_cad.TabIndex = 122
        Me.btn_vao_cad.Text = "Vào AutoCAD"
        Me.btn_vao_cad.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.btn_vao_cad.UseVisualStyleBackColor = False
        '
        'TabControl1
        '
        Me.TabControl1.Controls.Add(Me.Tab_MB)
        Me.TabControl1.Controls.Add(Me.Tab_mat_dung)
        Me.TabControl1.Controls.Add(Me.Tab_tien_luong)
        Me.TabControl1.Controls.Add(Me.tab_mb_cot)
        Me.TabControl1.Location = New System.Drawing.Point(10, 18)
        Me.TabControl1.Margin = New System.Windows.Forms.Padding(2)
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.SelectedIndex = 0
        Me.TabControl1.Size = New System.Drawing.Size(950, 538)
        Me.TabControl1.TabIndex = 123
        '
        'Tab_MB
        '
        Me.Tab_MB.BackColor = System.Drawing.Color.FromArgb(CType(CType(59, Byte), Integer), CType(CType(68, Byte), Integer), CType(CType(83, Byte), Integer))
        Me.Tab_MB.Controls.Add(Me.GroupBox1)
        Me.Tab_MB.Controls.Add(Me.GroupBox2)
        Me.Tab_MB.Controls.Add(Me.PictureBox1)
        Me.Tab_MB.Location = New System.Drawing.Point(4, 22)
        Me.Tab_MB.Margin = New System.Windows.Forms.Padding(2)
        Me.Tab_MB.Name = "Tab_MB"
        Me.Tab_MB.Padding = New System.Windows.Forms.Padding(2)
        Me.Tab_MB.Size = New System.Drawing.Size(942, 512)
        Me.Tab_MB.TabIndex = 0
        Me.Tab_MB.Text = "Mặt bằng kết cấu"
        '
        'Tab_mat_dung
        '
        Me.Tab_mat_dung.BackColor = System.Drawing.Color.FromArgb(CType(CType(59, Byte), Integer), CType(CType(68, Byte), Integer), CType(CType(83, Byte), Integer))
        Me.Tab_mat_dung.Controls.Add(Me.GroupBox5)
        Me.Tab_mat_dung.Controls.Add(Me.PictureBox2)
        Me.Tab_mat_dung.Location = New System.Drawing.Point(4, 22)
        Me.Tab_mat_dung.Margin = New System.Windows.Forms.Padding(2)
        Me.Tab_mat_dung.Name = "Tab_mat_dung"
        Me.Tab_mat_dung.Padding = New System.Windows.Forms.Padding(2)
        Me.Tab_mat_dung.Size = New System.Drawing.Size(942, 512)
        Me.Tab_mat_dung.TabIndex = 1
        Me.Tab_mat_dung.Text = "Mặt dứng kết cấu"
        '
        'GroupBox5
        '
        Me.GroupBox5.Controls.Add(Me.txt_Y1_Cot)
        Me.GroupBox5.Controls.Add(Me.Label9)
        Me.GroupBox5.Controls.Add(Me.btn_lay_cao_do_cot)
        Me.GroupBox5.Controls.Add(Me.txt_X1_Cot)
        Me.GroupBox5.Controls.Add(Me.Label13)
        Me.GroupBox5.Controls.Add(Me.txt_Y_Cot)
        Me.GroupBox5.Controls.Add(Me.Label14)
        Me.GroupBox5.Controls.Add(Me.txt_X_Cot)
        Me.GroupBox5.Controls.Add(Me.Label15)
        Me.GroupBox5.Controls.Add(Me.btn_Sua_tang)
        Me.GroupBox5.Controls.Add(Me.Liv_H)
        Me.GroupBox5.Controls.Add(Me.txt_Cao_Cot)
        Me.GroupBox5.Controls.Add(Me.btn_Xoa_tang)
        Me.GroupBox5.Controls.Add(Me.Label16)
        Me.GroupBox5.Controls.Add(Me.btn_Them_tang)
        Me.GroupBox5.ForeColor = System.Drawing.Color.White
        Me.GroupBox5.Location = New System.Drawing.Point(5, 6)
        Me.GroupBox5.Name = "GroupBox5"
        Me.GroupBox5.Size = New System.Drawing.Size(414, 249)
        Me.GroupBox5.TabIndex = 107
        Me.GroupBox5.TabStop = False
        Me.GroupBox5.Text = "Chiều cao tầng"
        '
        'txt_Y1_Cot
        '
        Me.txt_Y1_Cot.Location = New System.Drawing.Point(381, 21)
        Me.txt_Y1_Cot.Name = "txt_Y1_Cot"
        Me.txt_Y1_Cot.Size = New System.Drawing.Size(28, 20)
        Me.txt_Y1_Cot.TabIndex = 44
        Me.txt_Y1_Cot.Text = "125"
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Location = New System.Drawing.Point(347, 24)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(29, 13)
        Me.Label9.TabIndex = 43
        Me.Label9.Text = "- Y1:"
        '
        'btn_lay_cao_do_cot
        '
        Me.btn_lay_cao_do_cot.BackColor = System.Drawing.SystemColors.Control
        Me.btn_lay_cao_do_cot.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btn_lay_cao_do_cot.ForeColor = System.Drawing.Color.Black
        Me.btn_lay_cao_do_cot.Location = New System.Drawing.Point(8, 208)
        Me.btn_lay_cao_do_cot.Name = "btn_lay_cao_do_cot"
        Me.btn_lay_cao_do_cot.Size = New System.Drawing.Size(92, 30)
        Me.btn_lay_cao_do_cot.TabIndex = 42
        Me.btn_lay_cao_do_cot.Text = "Lấy cao độ tầng"
        Me.btn_lay_cao_do_cot.UseVisualStyleBackColor = False
        '
        'txt_X1_Cot
        '
        Me.txt_X1_Cot.Location = New System.Drawing.Point(314, 20)
        Me.txt_X1_Cot.Name = "txt_X1_Cot"
        Me.txt_X1_Cot.Size = New System.Drawing.Size(28, 20)
        Me.txt_X1_Cot.TabIndex = 40
        Me.txt_X1_Cot.Text = "150"
        '
        'Label13
        '
        Me.Label13.AutoSize = True
        Me.Label13.Location = New System.Drawing.Point(280, 23)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(29, 13)
        Me.Label13.TabIndex = 39
        Me.Label13.Text = "- X1:"
        '
        'txt_Y_Cot
        '
        Me.txt_Y_Cot.Location = New System.Drawing.Point(246, 20)
        Me.txt_Y_Cot.Name = "txt_Y_Cot"
        Me.txt_Y_Cot.Size = New System.Drawing.Size(28, 20)
        Me.txt_Y_Cot.TabIndex = 38
        Me.txt_Y_Cot.Text = "250"
        '
        'Label14
        '
        Me.Label14.AutoSize = True
        Me.Label14.Location = New System.Drawing.Point(206, 23)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(38, 13)
        Me.Label14.TabIndex = 37
        Me.Label14.Text = "- Ycột:"
        '
        'txt_X_Cot
        '
        Me.txt_X_Cot.Location = New System.Drawing.Point(175, 20)
        Me.txt_X_Cot.Name = "txt_X_Cot"
        Me.txt_X_Cot.Size = New System.Drawing.Size(28, 20)
        Me.txt_X_Cot.TabIndex = 36
        Me.txt_X_Cot.Text = "300"
        '
        'Label15
        '
        Me.Label15.AutoSize = True
        Me.Label15.Location = New System.Drawing.Point(134, 23)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New System.Drawing.Size(38, 13)
        Me.Label15.TabIndex = 35
        Me.Label15.Text = "- Xcột:"
        '
        'btn_Sua_tang
        '
        Me.btn_Sua_tang.BackColor = System.Drawing.SystemColors.Control
        Me.btn_Sua_tang.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btn_Sua_tang.ForeColor = System.Drawing.Color.Black
        Me.btn_Sua_tang.Location = New System.Drawing.Point(274, 208)
        Me.btn_Sua_tang.Name = "btn_Sua_tang"
        Me.btn_Sua_tang.Size = New System.Drawing.Size(60, 30)
        Me.btn_Sua_tang.TabIndex = 34
        Me.btn_Sua_tang.Text = "Sửa"
        Me.btn_Sua_tang.UseVisualStyleBackColor = False
        '
        'Liv_H
        '
        Me.Liv_H.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader19, Me.ColumnHeader20, Me.ColumnHeader21, Me.ColumnHeader22, Me.ColumnHeader23, Me.ColumnHeader24, Me.ColumnHeader13})
        Me.Liv_H.FullRowSelect = True
        Me.Liv_H.GridLines = True
        Me.Liv_H.Location = New System.Drawing.Point(6, 46)
        Me.Liv_H.Name = "Liv_H"
        Me.Liv_H.Size = New System.Drawing.Size(403, 157)
        Me.Liv_H.TabIndex = 29
        Me.Liv_H.UseCompatibleStateImageBehavior = False
        Me.Liv_H.View = System.Windows.Forms.View.Details
        '
        'ColumnHeader19
        '
        Me.ColumnHeader19.Text = "Tầng"
        Me.ColumnHeader19.Width = 35
        '
        'ColumnHeader20
        '
        Me.ColumnHeader20.Text = "Cao tầng"
        Me.ColumnHeader20.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.ColumnHeader20.Width = 80
        '
        'ColumnHeader21
        '
        Me.ColumnHeader21.Text = "Cao độ"
        Me.ColumnHeader21.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.ColumnHeader21.Width = 95
        '
        'ColumnHeader22
        '
        Me.ColumnHeader22.Text = "Xcột"
        '
        'ColumnHeader23
        '
        Me.ColumnHeader23.Text = "Ycột"
        '
        'ColumnHeader24
        '
        Me.ColumnHeader24.Text = "X1"
        '
        'ColumnHeader13
        '
        Me.ColumnHeader13.Text = "Y1"
        '
        'txt_Cao_Cot
        '
        Me.txt_Cao_Cot.Location = New System.Drawing.Point(88, 20)
        Me.txt_Cao_Cot.Name = "txt_Cao_Cot"
        Me.txt_Cao_Cot.Size = New System.Drawing.Size(42, 20)
        Me.txt_Cao_Cot.TabIndex = 33
        Me.txt_Cao_Cot.Text = "3900"
        '
        'btn_Xoa_tang
        '
        Me.btn_Xoa_tang.BackColor = System.Drawing.SystemColors.Control
        Me.btn_Xoa_tang.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btn_Xoa_tang.ForeColor = System.Drawing.Color.Black
        Me.btn_Xoa_tang.Location = New System.Drawing.Point(348, 208)
        Me.btn_Xoa_tang.Name = "btn_Xoa_tang"
        Me.btn_Xoa_tang.Size = New System.Drawing.Size(60, 30)
        Me.btn_Xoa_tang.TabIndex = 27
        Me.btn_Xoa_tang.Text = "Xóa"
        Me.btn_Xoa_tang.UseVisualStyleBackColor = False
        '
        'Label16
        '
        Me.Label16.AutoSize = True
        Me.Label16.Location = New System.Drawing.Point(5, 23)
        Me.Label16.Name = "Label16"
        Me.Label16.Size = New System.Drawing.Size(79, 13)
        Me.Label16.TabIndex = 32
        Me.Label16.Text = "Chiều cao tầng"
        '
        'btn_Them_tang
        '
        Me.btn_Them_tang.BackColor = System.Drawing.SystemColors.Control
        Me.btn_Them_tang.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btn_Them_tang.ForeColor = System.Drawing.Color.Black
        Me.btn_Them_tang.Location = New System.Drawing.Point(201, 208)
        Me.btn_Them_tang.Name = "btn_Them_tang"
        Me.btn_Them_tang.Size = New System.Drawing.Size(60, 30)
        Me.btn_Them_tang.TabIndex = 17
        Me.btn_Them_tang.Text = "Thêm"
        Me.btn_Them_tang.UseVisualStyleBackColor = False
        '
        'PictureBox2
        '
        Me.PictureBox2.BackColor = System.Drawing.Color.FromArgb(CType(CType(33, Byte), Integer), CType(CType(40, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.PictureBox2.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.PictureBox2.Cursor = System.Windows.Forms.Cursors.Cross
        Me.PictureBox2.Location = New System.Drawing.Point(428, 11)
        Me.PictureBox2.Name = "PictureBox2"
        Me.PictureBox2.Size = New System.Drawing.Size(512, 499)
        Me.PictureBox2.TabIndex = 105
        Me.PictureBox2.TabStop = False
        '
        'Tab_tien_luong
        '
        Me.Tab_tien_luong.BackColor = System.Drawing.Color.FromArgb(CType(CType(59, Byte), Integer), CType(CType(68, Byte), Integer), CType(CType(83, Byte), Integer))
        Me.Tab_tien_luong.Controls.Add(Me.btn_copy_excel)
        Me.Tab_tien_luong.Controls.Add(Me.btn_layKL)
        Me.Tab_tien_luong.Controls.Add(Me.btn_xuat_excel)
        Me.Tab_tien_luong.Controls.Add(Me.Data123)
        Me.Tab_tien_luong.Location = New System.Drawing.Point(4, 22)
        Me.Tab_tien_luong.Margin = New System.Windows.Forms.Padding(2)
        Me.Tab_tien_luong.Name = "Tab_tien_luong"
        Me.Tab_tien_luong.Padding = New System.Windows.Forms.Padding(2)
        Me.Tab_tien_luong.Size = New System.Drawing.Size(942, 512)
        Me.Tab_tien_luong.TabIndex = 2
        Me.Tab_tien_luong.Text = "Xuất tiên lượng"
        '
        'btn_copy_excel
        '
        Me.btn_copy_excel.BackColor = System.Drawing.Color.FromArgb(CType(CType(33, Byte), Integer), CType(CType(40, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.btn_copy_excel.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btn_copy_excel.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btn_copy_excel.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btn_copy_excel.ForeColor = System.Drawing.Color.White
        Me.btn_copy_excel.Location = New System.Drawing.Point(805, 459)
        Me.btn_copy_excel.Name = "btn_copy_excel"
        Me.btn_copy_excel.Size = New System.Drawing.Size(115, 40)
        Me.btn_copy_excel.TabIndex = 111
        Me.btn_copy_excel.Text = "Copy to Excel"
        Me.btn_copy_excel.UseVisualStyleBackColor = False
        '
        'btn_layKL
        '
        Me.btn_layKL.BackColor = System.Drawing.Color.FromArgb(CType(CType(33, Byte), Integer), CType(CType(40, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.btn_layKL.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btn_layKL.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btn_layKL.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btn_layKL.ForeColor = System.Drawing.Color.White
        Me.btn_layKL.Location = New System.Drawing.Point(515, 459)
        Me.btn_layKL.Name = "btn_layKL"
        Me.btn_layKL.Size = New System.Drawing.Size(115, 40)
        Me.btn_layKL.TabIndex = 110
        Me.btn_layKL.Text = "Lấy khối lượng từ bản vẽ"
        Me.btn_layKL.UseVisualStyleBackColor = False
        '
        'btn_xuat_excel
        '
        Me.btn_xuat_excel.BackColor = System.Drawing.Color.FromArgb(CType(CType(33, Byte), Integer), CType(CType(40, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.btn_xuat_excel.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btn_xuat_excel.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btn_xuat_excel.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btn_xuat_excel.ForeColor = System.Drawing.Color.White
        Me.btn_xuat_excel.Location = New System.Drawing.Point(660, 459)
        Me.btn_xuat_excel.Name = "btn_xuat_excel"
        Me.btn_xuat_excel.Size = New System.Drawing.Size(115, 40)
        Me.btn_xuat_excel.TabIndex = 109
        Me.btn_xuat_excel.Text = "Xuất ra Excel"
        Me.btn_xuat_excel.UseVisualStyleBackColor = False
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
        Me.Data123.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.STT, Me.NoiDung, Me.DonVi, Me.Cong})
        Me.Data123.Location = New System.Drawing.Point(15, 16)
        Me.Data123.Margin = New System.Windows.Forms.Padding(2)
        Me.Data123.Name = "Data123"
        Me.Data123.RowHeadersVisible = False
        Me.Data123.RowHeadersWidth = 62
        Me.Data123.RowTemplate.Height = 28
        Me.Data123.Size = New System.Drawing.Size(908, 429)
        Me.Data123.TabIndex = 108
        '
        'STT
        '
        Me.STT.HeaderText = "STT"
        Me.STT.MinimumWidth = 8
        Me.STT.Name = "STT"
        Me.STT.Width = 150
        '
        'NoiDung
        '
        Me.NoiDung.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.NoiDung.HeaderText = "Nội Dung"
        Me.NoiDung.MinimumWidth = 8
        Me.NoiDung.Name = "NoiDung"
        '
        'DonVi
        '
        Me.DonVi.HeaderText = "Đơn vị"
        Me.DonVi.MinimumWidth = 8
        Me.DonVi.Name = "DonVi"
        Me.DonVi.Width = 150
        '
        'Cong
        '
        Me.Cong.HeaderText = "Cộng"
        Me.Cong.MinimumWidth = 8
        Me.Cong.Name = "Cong"
        Me.Cong.Width = 150
        '
        'tab_mb_cot
        '
        Me.tab_mb_cot.BackColor = System.Drawing.Color.FromArgb(CType(CType(59, Byte), Integer), CType(CType(68, Byte), Integer), CType(CType(83, Byte), Integer))
        Me.tab_mb_cot.Controls.Add(Me.brn_copy_ra_excel)
        Me.tab_mb_cot.Controls.Add(Me.btn_xuat_mb_cot)
        Me.tab_mb_cot.Controls.Add(Me.Data)
        Me.tab_mb_cot.Controls.Add(Me.btn_tk_mb_cot)
        Me.tab_mb_cot.Controls.Add(Me.GroupBox7)
        Me.tab_mb_cot.Location = New System.Drawing.Point(4, 22)
        Me.tab_mb_cot.Name = "tab_mb_cot"
        Me.tab_mb_cot.Size = New System.Drawing.Size(942, 512)
        Me.tab_mb_cot.TabIndex = 3
        Me.tab_mb_cot.Text = "Mặt bằng cột"
        '
        'brn_copy_ra_excel
        '
        Me.brn_copy_ra_excel.BackColor = System.Drawing.SystemColors.Control
        Me.brn_copy_ra_excel.Cursor = System.Windows.Forms.Cursors.Hand
        Me.brn_copy_ra_excel.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.brn_copy_ra_excel.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.brn_copy_ra_excel.ForeColor = System.Drawing.Color.Black
        Me.brn_copy_ra_excel.Location = New System.Drawing.Point(802, 386)
        Me.brn_copy_ra_excel.Name = "brn_copy_ra_excel"
        Me.brn_copy_ra_excel.Size = New System.Drawing.Size(124, 42)
        Me.brn_copy_ra_excel.TabIndex = 122
        Me.brn_copy_ra_excel.Text = "(5)Copy ra Excel"
        Me.brn_copy_ra_excel.UseVisualStyleBackColor = False
        '
        'btn_xuat_mb_cot
        '
        Me.btn_xuat_mb_cot.BackColor = System.Drawing.SystemColors.Control
        Me.btn_xuat_mb_cot.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btn_xuat_mb_cot.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btn_xuat_mb_cot.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btn_xuat_mb_cot.ForeColor = System.Drawing.Color.Black
        Me.btn_xuat_mb_cot.Location = New System.Drawing.Point(802, 325)
        Me.btn_xuat_mb_cot.Name = "btn_xuat_mb_cot"
        Me.btn_xuat_mb_cot.Size = New System.Drawing.Size(124, 42)
        Me.btn_xuat_mb_cot.TabIndex = 121
        Me.btn_xuat_mb_cot.Text = "(4)Xuất bảng thống kê ra AutoCAD"
        Me.btn_xuat_mb_cot.UseVisualStyleBackColor = False
        '
        'Data
        '
        Me.Data.AllowUserToAddRows = False
        Me.Data.AllowUserToDeleteRows = False
        Me.Data.AllowUserToOrderColumns = True
        Me.Data.AllowUserToResizeRows = False
        Me.Data.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Data.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.AllCells
        Me.Data.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.Data.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.DataGridViewTextBoxColumn1, Me.Column1, Me.Column2, Me.Column3, Me.Column4})
        Me.Data.Location = New System.Drawing.Point(11, 164)
        Me.Data.Margin = New System.Windows.Forms.Padding(2)
        Me.Data.Name = "Data"
        Me.Data.RowHeadersVisible = False
        Me.Data.RowHeadersWidth = 62
        Me.Data.RowTemplate.Height = 28
        Me.Data.Size = New System.Drawing.Size(775, 341)
        Me.Data.TabIndex = 115
        '
        'DataGridViewTextBoxColumn1
        '
        Me.DataGridViewTextBoxColumn1.HeaderText = "STT"
        Me.DataGridViewTextBoxColumn1.MinimumWidth = 8
        Me.DataGridViewTextBoxColumn1.Name = "DataGridViewTextBoxColumn1"
        Me.DataGridViewTextBoxColumn1.Width = 53
        '
        'Column1
        '
        Me.Column1.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.Column1.HeaderText = "Tên Cấu kiện"
        Me.Column1.MinimumWidth = 8
        Me.Column1.Name = "Column1"
        '
        'Column2
        '
        Me.Column2.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.Column2.HeaderText = "Dài"
        Me.Column2.MinimumWidth = 8
        Me.Column2.Name = "Column2"
        '
        'Column3
        '
        Me.Column3.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.Column3.HeaderText = "Rộng"
        Me.Column3.MinimumWidth = 8
        Me.Column3.Name = "Column3"
        '
        'Column4
        '
        Me.Column4.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.Column4.HeaderText = "Số lượng"
        Me.Column4.MinimumWidth = 8
        Me.Column4.Name = "Column4"
        '
        'btn_tk_mb_cot
        '
        Me.btn_tk_mb_cot.BackColor = System.Drawing.SystemColors.Control
        Me.btn_tk_mb_cot.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btn_tk_mb_cot.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btn_tk_mb_cot.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btn_tk_mb_cot.ForeColor = System.Drawing.Color.Black
        Me.btn_tk_mb_cot.Location = New System.Drawing.Point(802, 264)
        Me.btn_tk_mb_cot.Name = "btn_tk_mb_cot"
        Me.btn_tk_mb_cot.Size = New System.Drawing.Size(124, 42)
        Me.btn_tk_mb_cot.TabIndex = 120
        Me.btn_tk_mb_cot.Text = "(3)Thống kê MB cột"
        Me.btn_tk_mb_cot.UseVisualStyleBackColor = False
        '
        'GroupBox7
        '
        Me.GroupBox7.Controls.Add(Me.btn_Y1cot)
        Me.GroupBox7.Controls.Add(Me.btn_Ycot)
        Me.GroupBox7.Controls.Add(Me.btn_X1cot)
        Me.GroupBox7.Controls.Add(Me.btn_Xcot)
        Me.GroupBox7.Controls.Add(Me.btn_hoan_thien_MB_cot)
        Me.GroupBox7.Controls.Add(Me.btn_chuyen_MB_vallavan)
        Me.GroupBox7.Controls.Add(Me.tbTienTo)
        Me.GroupBox7.Controls.Add(Me.Label19)
        Me.GroupBox7.Controls.Add(Me.Label20)
        Me.GroupBox7.Controls.Add(Me.txt_Y1cot)
        Me.GroupBox7.Controls.Add(Me.btn_chen_cot)
        Me.GroupBox7.Controls.Add(Me.btn_chen_nhieu_cot)
        Me.GroupBox7.Controls.Add(Me.txt_X1cot)
        Me.GroupBox7.Controls.Add(Me.Label21)
        Me.GroupBox7.Controls.Add(Me.txt_Xcot)
        Me.GroupBox7.Controls.Add(Me.Label22)
        Me.GroupBox7.Controls.Add(Me.Label23)
        Me.GroupBox7.Controls.Add(Me.txt_Ycot)
        Me.GroupBox7.ForeColor = System.Drawing.Color.White
        Me.GroupBox7.Location = New System.Drawing.Point(11, 16)
        Me.GroupBox7.Name = "GroupBox7"
        Me.GroupBox7.Size = New System.Drawing.Size(920, 136)
        Me.GroupBox7.TabIndex = 114
        Me.GroupBox7.TabStop = False
        Me.GroupBox7.Text = "Bố trí cột"
        '
        'btn_Y1cot
        '
        Me.btn_Y1cot.BackColor = System.Drawing.SystemColors.Control
        Me.btn_Y1cot.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btn_Y1cot.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btn_Y1cot.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btn_Y1cot.ForeColor = System.Drawing.Color.Black
        Me.btn_Y1cot.Location = New System.Drawing.Point(552, 97)
        Me.btn_Y1cot.Name = "btn_Y1cot"
        Me.btn_Y1cot.Size = New System.Drawing.Size(30, 23)
        Me.btn_Y1cot.TabIndex = 126
        Me.btn_Y1cot.Text = "..."
        Me.btn_Y1cot.UseVisualStyleBackColor = False
        '
        'btn_Ycot
        '
        Me.btn_Ycot.BackColor = System.Drawing.SystemColors.Control
        Me.btn_Ycot.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btn_Ycot.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btn_Ycot.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btn_Ycot.ForeColor = System.Drawing.Color.Black
        Me.btn_Ycot.Location = New System.Drawing.Point(552, 62)
        Me.btn_Ycot.Name = "btn_Ycot"
        Me.btn_Ycot.Size = New System.Drawing.Size(30, 23)
        Me.btn_Ycot.TabIndex = 125
        Me.btn_Ycot.Text = "..."
        Me.btn_Ycot.UseVisualStyleBackColor = False
        '
        'btn_X1cot
        '
        Me.btn_X1cot.BackColor = System.Drawing.SystemColors.Control
        Me.btn_X1cot.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btn_X1cot.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btn_X1cot.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btn_X1cot.ForeColor = System.Drawing.Color.Black
        Me.btn_X1cot.Location = New System.Drawing.Point(250, 97)
        Me.btn_X1cot.Name = "btn_X1cot"
        Me.btn_X1cot.Size = New System.Drawing.Size(30, 23)
        Me.btn_X1cot.TabIndex = 124
        Me.btn_X1cot.Text = "..."
        Me.btn_X1cot.UseVisualStyleBackColor = False
        '
        'btn_Xcot
        '
        Me.btn_Xcot.BackColor = System.Drawing.SystemColors.Control
        Me.btn_Xcot.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btn_Xcot.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btn_Xcot.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btn_Xcot.ForeColor = System.Drawing.Color.Black
        Me.btn_Xcot.Location = New System.Drawing.Point(250, 62)
        Me.btn_Xcot.Name = "btn_Xcot"
        Me.btn_Xcot.Size = New System.Drawing.Size(30, 23)
        Me.btn_Xcot.TabIndex = 123
        Me.btn_Xcot.Text = "..."
        Me.btn_Xcot.UseVisualStyleBackColor = False
        '
        'btn_hoan_thien_MB_cot
        '
        Me.btn_hoan_thien_MB_cot.BackColor = System.Drawing.SystemColors.Control
        Me.btn_hoan_thien_MB_cot.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btn_hoan_thien_MB_cot.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btn_hoan_thien_MB_cot.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btn_hoan_thien_MB_cot.ForeColor = System.Drawing.Color.Black
        Me.btn_hoan_thien_MB_cot.Location = New System.Drawing.Point(796, 78)
        Me.btn_hoan_thien_MB_cot.Name = "btn_hoan_thien_MB_cot"
        Me.btn_hoan_thien_MB_cot.Size = New System.Drawing.Size(110, 42)
        Me.btn_hoan_thien_MB_cot.TabIndex = 122
        Me.btn_hoan_thien_MB_cot.Text = "(2) Hoàn thiện mặt bằng cột"
        Me.btn_hoan_thien_MB_cot.UseVisualStyleBackColor = False
        '
        'btn_chuyen_MB_vallavan
        '
        Me.btn_chuyen_MB_vallavan.BackColor = System.Drawing.SystemColors.Control
        Me.btn_chuyen_MB_vallavan.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btn_chuyen_MB_vallavan.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btn_chuyen_MB_vallavan.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btn_chuyen_MB_vallavan.ForeColor = System.Drawing.Color.Black
        Me.btn_chuyen_MB_vallavan.Location = New System.Drawing.Point(796, 22)
        Me.btn_chuyen_MB_vallavan.Name = "btn_chuyen_MB_vallavan"
        Me.btn_chuyen_MB_vallavan.Size = New System.Drawing.Size(110, 42)
        Me.btn_chuyen_MB_vallavan.TabIndex = 121
        Me.btn_chuyen_MB_vallavan.Text = "(1) Chuyển MB cột sang sxCAD"
        Me.btn_chuyen_MB_vallavan.UseVisualStyleBackColor = False
        '
        'tbTienTo
        '
        Me.tbTienTo.Location = New System.Drawing.Point(165, 30)
        Me.tbTienTo.Name = "tbTienTo"
        Me.tbTienTo.Size = New System.Drawing.Size(79, 20)
        Me.tbTienTo.TabIndex = 118
        Me.tbTienTo.Text = "C"
        '
        'Label19
        '
        Me.Label19.AutoSize = True
        Me.Label19.Location = New System.Drawing.Point(28, 33)
        Me.Label19.Name = "Label19"
        Me.Label19.Size = New System.Drawing.Size(70, 13)
        Me.Label19.TabIndex = 119
        Me.Label19.Text = "- Tên tiền tố :"
        '
        'Label20
        '
        Me.Label20.AutoSize = True
        Me.Label20.Location = New System.Drawing.Point(330, 103)
        Me.Label20.Name = "Label20"
        Me.Label20.Size = New System.Drawing.Size(113, 13)
        Me.Label20.TabIndex = 115
        Me.Label20.Text = "- Mép dưới đến trục Y:"
        '
        'txt_Y1cot
        '
        Me.txt_Y1cot.Location = New System.Drawing.Point(467, 99)
        Me.txt_Y1cot.Name = "txt_Y1cot"
        Me.txt_Y1cot.Size = New System.Drawing.Size(79, 20)
        Me.txt_Y1cot.TabIndex = 114
        Me.txt_Y1cot.Text = "200"
        '
        'btn_chen_cot
        '
        Me.btn_chen_cot.BackColor = System.Drawing.SystemColors.Control
        Me.btn_chen_cot.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btn_chen_cot.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btn_chen_cot.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btn_chen_cot.ForeColor = System.Drawing.Color.Black
        Me.btn_chen_cot.Location = New System.Drawing.Point(665, 78)
        Me.btn_chen_cot.Name = "btn_chen_cot"
        Me.btn_chen_cot.Size = New System.Drawing.Size(110, 42)
        Me.btn_chen_cot.TabIndex = 117
        Me.btn_chen_cot.Text = "Chèn từng cột"
        Me.btn_chen_cot.UseVisualStyleBackColor = False
        '
        'btn_chen_nhieu_cot
        '
        Me.btn_chen_nhieu_cot.BackColor = System.Drawing.SystemColors.Control
        Me.btn_chen_nhieu_cot.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btn_chen_nhieu_cot.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btn_chen_nhieu_cot.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btn_chen_nhieu_cot.ForeColor = System.Drawing.Color.Black
        Me.btn_chen_nhieu_cot.Location = New System.Drawing.Point(665, 22)
        Me.btn_chen_nhieu_cot.Name = "btn_chen_nhieu_cot"
        Me.btn_chen_nhieu_cot.Size = New System.Drawing.Size(110, 42)
        Me.btn_chen_nhieu_cot.TabIndex = 116
        Me.btn_chen_nhieu_cot.Text = "Chèn nhiều cột"
        Me.btn_chen_nhieu_cot.UseVisualStyleBackColor = False
        '
        'txt_X1cot
        '
        Me.txt_X1cot.Location = New System.Drawing.Point(165, 99)
        Me.txt_X1cot.Name = "txt_X1cot"
        Me.txt_X1cot.Size = New System.Drawing.Size(79, 20)
        Me.txt_X1cot.TabIndex = 112
        Me.txt_X1cot.Text = "150"
        '
        'Label21
        '
        Me.Label21.AutoSize = True
        Me.Label21.Location = New System.Drawing.Point(28, 102)
        Me.Label21.Name = "Label21"
        Me.Label21.Size = New System.Drawing.Size(107, 13)
        Me.Label21.TabIndex = 113
        Me.Label21.Text = "- Mép trái đến trục X:"
        '
        'txt_Xcot
        '
        Me.txt_Xcot.Location = New System.Drawing.Point(165, 65)
        Me.txt_Xcot.Name = "txt_Xcot"
        Me.txt_Xcot.Size = New System.Drawing.Size(79, 20)
        Me.txt_Xcot.TabIndex = 108
        Me.txt_Xcot.Text = "300"
        '
        'Label22
        '
        Me.Label22.AutoSize = True
        Me.Label22.Location = New System.Drawing.Point(330, 69)
        Me.Label22.Name = "Label22"
        Me.Label22.Size = New System.Drawing.Size(119, 13)
        Me.Label22.TabIndex = 111
        Me.Label22.Text = "- Chiều rộng cạnh Ycột:"
        '
        'Label23
        '
        Me.Label23.AutoSize = True
        Me.Label23.Location = New System.Drawing.Point(28, 68)
        Me.Label23.Name = "Label23"
        Me.Label23.Size = New System.Drawing.Size(122, 13)
        Me.Label23.TabIndex = 109
        Me.Label23.Text = "- Chiều rộng cạnh Xcột :"
        '
        'txt_Ycot
        '
        Me.txt_Ycot.Location = New System.Drawing.Point(467, 65)
        Me.txt_Ycot.Name = "txt_Ycot"
        Me.txt_Ycot.Size = New System.Drawing.Size(79, 20)
        Me.txt_Ycot.TabIndex = 110
        Me.txt_Ycot.Text = "400"
        '
        'LinkLabel111
        '
        Me.LinkLabel111.AutoSize = True
        Me.LinkLabel111.BackColor = System.Drawing.Color.FromArgb(CType(CType(59, Byte), Integer), CType(CType(68, Byte), Integer), CType(CType(83, Byte), Integer))
        Me.LinkLabel111.DisabledLinkColor = System.Drawing.Color.Orange
        Me.LinkLabel111.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.2!, CType((System.Drawing.FontStyle.Bold Or System.Drawing.FontStyle.Italic), System.Drawing.FontStyle), System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LinkLabel111.ForeColor = System.Drawing.SystemColors.ActiveCaptionText
        Me.LinkLabel111.LinkColor = System.Drawing.Color.Yellow
        Me.LinkLabel111.Location = New System.Drawing.Point(556, 11)
        Me.LinkLabel111.Name = "LinkLabel111"
        Me.LinkLabel111.Size = New System.Drawing.Size(336, 17)
        Me.LinkLabel111.TabIndex = 152
        Me.LinkLabel111.TabStop = True
        Me.LinkLabel111.Text = "Link video hướng dẫn vẽ mặt bằng kết cấu ..."
        Me.LinkLabel111.VisitedLinkColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(0, Byte), Integer))
        '
        'txtVersionName
        '
        Me.txtVersionName.Location = New System.Drawing.Point(1031, 39)
        Me.txtVersionName.Name = "txtVersionName"
        Me.txtVersionName.Size = New System.Drawing.Size(115, 20)
        Me.txtVersionName.TabIndex = 195
        Me.txtVersionName.Tag = "NOTSAVE"
        Me.txtVersionName.Text = "MBKC"
        '
        'GroupBox4
        '
        Me.GroupBox4.Controls.Add(Me.pic_vallaVan)
        Me.GroupBox4.Controls.Add(Me.pic_youtube)
        Me.GroupBox4.Controls.Add(Me.pic_zalo)
        Me.GroupBox4.Controls.Add(Me.Pic_facebook)
        Me.GroupBox4.ForeColor = System.Drawing.Color.White
        Me.GroupBox4.Location = New System.Drawing.Point(1151, 34)
        Me.GroupBox4.Margin = New System.Windows.Forms.Padding(2)
        Me.GroupBox4.Name = "GroupBox4"
        Me.GroupBox4.Padding = New System.Windows.Forms.Padding(2)
        Me.GroupBox4.Size = New System.Drawing.Size(62, 522)
        Me.GroupBox4.TabIndex = 194
        Me.GroupBox4.TabStop = False
        Me.GroupBox4.Text = "sxCAD"
        '
        'pic_vallaVan
        '
        Me.pic_vallaVan.Image = My.Resources.Resources.Logo2
        Me.pic_vallaVan.Location = New System.Drawing.Point(6, 24)
        Me.pic_vallaVan.Margin = New System.Windows.Forms.Padding(2)
        Me.pic_vallaVan.Name = "pic_vallaVan"
        Me.pic_vallaVan.Size = New System.Drawing.Size(50, 50)
        Me.pic_vallaVan.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.pic_vallaVan.TabIndex = 97
        Me.pic_vallaVan.TabStop = False
        '
        'pic_youtube
        '
        Me.pic_youtube.Image = My.Resources.Resources.youtube1
        Me.pic_youtube.Location = New System.Drawing.Point(6, 210)
        Me.pic_youtube.Margin = New System.Windows.Forms.Padding(2)
        Me.pic_youtube.Name = "pic_youtube"
        Me.pic_youtube.Size = New System.Drawing.Size(50, 50)
        Me.pic_youtube.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.pic_youtube.TabIndex = 96
        Me.pic_youtube.TabStop = False
        '
        'pic_zalo
        '
        Me.pic_zalo.Image = My.Resources.Resources._65d9beda2498cdc69489
        Me.pic_zalo.Location = New System.Drawing.Point(6, 148)
        Me.pic_zalo.Margin = New System.Windows.Forms.Padding(2)
        Me.pic_zalo.Name = "pic_zalo"
        Me.pic_zalo.Size = New System.Drawing.Size(50, 50)
        Me.pic_zalo.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.pic_zalo.TabIndex = 98
        Me.pic_zalo.TabStop = False
        '
        'Pic_facebook
        '
        Me.Pic_facebook.Image = My.Resources.Resources.Facebook_Logo__2019_
        Me.Pic_facebook.Location = New System.Drawing.Point(6, 86)
        Me.Pic_facebook.Margin = New System.Windows.Forms.Padding(2)
        Me.Pic_facebook.Name = "Pic_facebook"
        Me.Pic_facebook.Size = New System.Drawing.Size(50, 50)
        Me.Pic_facebook.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.Pic_facebook.TabIndex = 95
        Me.Pic_facebook.TabStop = False
        '
        'Label55
        '
        Me.Label55.AutoSize = True
        Me.Label55.ForeColor = System.Drawing.Color.White
        Me.Label55.Location = New System.Drawing.Point(966, 42)
        Me.Label55.Name = "Label55"
        Me.Label55.Size = New System.Drawing.Size(48, 13)
        Me.Label55.TabIndex = 189
        Me.Label55.Text = "Tên MB:"
        '
        'lvVersion
        '
        Me.lvVersion.Activation = System.Windows.Forms.ItemActivation.OneClick
        Me.lvVersion.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader14})
        Me.lvVersion.FullRowSelect = True
        Me.lvVersion.GridLines = True
        Me.lvVersion.HideSelection = False
        Me.lvVersion.Location = New System.Drawing.Point(969, 73)
        Me.lvVersion.MultiSelect = False
        Me.lvVersion.Name = "lvVersion"
        Me.lvVersion.Size = New System.Drawing.Size(177, 264)
        Me.lvVersion.TabIndex = 193
        Me.lvVersion.Tag = "NOTSAVE"
        Me.lvVersion.UseCompatibleStateImageBehavior = False
        Me.lvVersion.View = System.Windows.Forms.View.Details
        '
        'ColumnHeader14
        '
        Me.ColumnHeader14.Text = "Tên móng"
        Me.ColumnHeader14.Width = 200
        '
        'btn_add_file
        '
        Me.btn_add_file.BackColor = System.Drawing.Color.FromArgb(CType(CType(33, Byte), Integer), CType(CType(40, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.btn_add_file.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btn_add_file.ForeColor = System.Drawing.Color.White
        Me.btn_add_file.Image = My.Resources.Resources.add35
        Me.btn_add_file.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btn_add_file.Location = New System.Drawing.Point(969, 416)
        Me.btn_add_file.Name = "btn_add_file"
        Me.btn_add_file.Size = New System.Drawing.Size(84, 53)
        Me.btn_add_file.TabIndex = 192
        Me.btn_add_file.Text = "Add"
        Me.btn_add_file.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.btn_add_file.UseVisualStyleBackColor = False
        '
        'btn_open_file
        '
        Me.btn_open_file.BackColor = System.Drawing.Color.FromArgb(CType(CType(33, Byte), Integer), CType(CType(40, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.btn_open_file.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btn_open_file.ForeColor = System.Drawing.Color.White
        Me.btn_open_file.Image = My.Resources.Resources.Open
        Me.btn_open_file.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btn_open_file.Location = New System.Drawing.Point(969, 351)
        Me.btn_open_file.Name = "btn_open_file"
        Me.btn_open_file.Size = New System.Drawing.Size(84, 53)
        Me.btn_open_file.TabIndex = 191
        Me.btn_open_file.Text = "Open"
        Me.btn_open_file.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.btn_open_file.UseVisualStyleBackColor = False
        '
        'btn_save_file
        '
        Me.btn_save_file.BackColor = System.Drawing.Color.FromArgb(CType(CType(33, Byte), Integer), CType(CType(40, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.btn_save_file.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btn_save_file.ForeColor = System.Drawing.Color.White
        Me.btn_save_file.Image = My.Resources.Resources.save
        Me.btn_save_file.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btn_save_file.Location = New System.Drawing.Point(1062, 351)
        Me.btn_save_file.Name = "btn_save_file"
        Me.btn_save_file.Size = New System.Drawing.Size(84, 52)
        Me.btn_save_file.TabIndex = 190
        Me.btn_save_file.Text = "Save"
        Me.btn_save_file.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.btn_save_file.UseVisualStyleBackColor = False
        '
        'bt_delete_file
        '
        Me.bt_delete_file.BackColor = System.Drawing.Color.FromArgb(CType(CType(33, Byte), Integer), CType(CType(40, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.bt_delete_file.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.bt_delete_file.ForeColor = System.Drawing.Color.White
        Me.bt_delete_file.Image = My.Resources.Resources.delete
        Me.bt_delete_file.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.bt_delete_file.Location = New System.Drawing.Point(1062, 416)
        Me.bt_delete_file.Name = "bt_delete_file"
        Me.bt_delete_file.Size = New System.Drawing.Size(84, 53)
        Me.bt_delete_file.TabIndex = 196
        Me.bt_delete_file.Text = "Delete"
        Me.bt_delete_file.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.bt_delete_file.UseVisualStyleBackColor = False
        '
        'frm_MBKC
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(59, Byte), Integer), CType(CType(68, Byte), Integer), CType(CType(83, Byte), Integer))
        Me.ClientSize = New System.Drawing.Size(1222, 596)
        Me.Controls.Add(Me.bt_delete_file)
        Me.Controls.Add(Me.btn_vao_cad)
        Me.Controls.Add(Me.txtVersionName)
        Me.Controls.Add(Me.GroupBox4)
        Me.Controls.Add(Me.Label55)
        Me.Controls.Add(Me.lvVersion)
        Me.Controls.Add(Me.btn_add_file)
        Me.Controls.Add(Me.btn_open_file)
        Me.Controls.Add(Me.btn_save_file)
        Me.Controls.Add(Me.LinkLabel111)
        Me.Controls.Add(Me.TabControl1)
        Me.Controls.Add(Me.CB_Ten_dam)
        Me.Controls.Add(Me.CB_Xuat_dam)
        Me.Controls.Add(Me.btn_xuat_ban_ve)
        Me.Controls.Add(Me.GroupBox3)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Margin = New System.Windows.Forms.Padding(2)
        Me.Name = "frm_MBKC"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "sxCAD-Thiết kế mặt bằng kết cấu  | www.cadsupport.example"
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox3.PerformLayout()
        CType(Me.TrackBar1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.TabControl1.ResumeLayout(False)
        Me.Tab_MB.ResumeLayout(False)
        Me.Tab_mat_dung.ResumeLayout(False)
        Me.GroupBox5.ResumeLayout(False)
        Me.GroupBox5.PerformLayout()
        CType(Me.PictureBox2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Tab_tien_luong.ResumeLayout(False)
        CType(Me.Data123, System.ComponentModel.ISupportInitialize).EndInit()
        Me.tab_mb_cot.ResumeLayout(False)
        CType(Me.Data, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox7.ResumeLayout(False)
        Me.GroupBox7.PerformLayout()
        Me.GroupBox4.ResumeLayout(False)
        CType(Me.pic_vallaVan, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.pic_youtube, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.pic_zalo, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Pic_facebook, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
End Class
