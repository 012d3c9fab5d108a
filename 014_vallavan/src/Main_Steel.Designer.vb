Partial Class Main_Steel
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Main_Steel))
        Me.TabControl2 = New System.Windows.Forms.TabControl()
        Me.TabPage10 = New System.Windows.Forms.TabPage()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.L = New System.Windows.Forms.RadioButton()
        Me.I = New System.Windows.Forms.RadioButton()
        Me.U = New System.Windows.Forms.RadioButton()
        Me.H = New System.Windows.Forms.RadioButton()
        Me.TabPage1 = New System.Windows.Forms.TabPage()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.txtth_TF = New System.Windows.Forms.TextBox()
        Me.txtth_TW = New System.Windows.Forms.TextBox()
        Me.txtth_H = New System.Windows.Forms.TextBox()
        Me.txtth_B = New System.Windows.Forms.TextBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Cob_LoaiToHop = New System.Windows.Forms.ComboBox()
        Me.TabPage2 = New System.Windows.Forms.TabPage()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.Cob_ThepKhac = New System.Windows.Forms.ComboBox()
        Me.Panel_ThepTron = New System.Windows.Forms.Panel()
        Me.Label16 = New System.Windows.Forms.Label()
        Me.Label24 = New System.Windows.Forms.Label()
        Me.Label27 = New System.Windows.Forms.Label()
        Me.txtDkTron = New System.Windows.Forms.TextBox()
        Me.Panel_ThepOng = New System.Windows.Forms.Panel()
        Me.Label15 = New System.Windows.Forms.Label()
        Me.Label14 = New System.Windows.Forms.Label()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.txtDKOng = New System.Windows.Forms.TextBox()
        Me.txtDayOng = New System.Windows.Forms.TextBox()
        Me.Panel_ThepBan = New System.Windows.Forms.Panel()
        Me.Label21 = New System.Windows.Forms.Label()
        Me.Label22 = New System.Windows.Forms.Label()
        Me.txt_DayBan = New System.Windows.Forms.TextBox()
        Me.Label17 = New System.Windows.Forms.Label()
        Me.Label18 = New System.Windows.Forms.Label()
        Me.Label19 = New System.Windows.Forms.Label()
        Me.Label20 = New System.Windows.Forms.Label()
        Me.txt_RongBan = New System.Windows.Forms.TextBox()
        Me.txt_daiBan = New System.Windows.Forms.TextBox()
        Me.btnExport = New System.Windows.Forms.Button()
        Me.btnImport = New System.Windows.Forms.Button()
        Me.btnExit = New System.Windows.Forms.Button()
        Me.btnVe = New System.Windows.Forms.Button()
        Me.btnDelete = New System.Windows.Forms.Button()
        Me.btnEdit = New System.Windows.Forms.Button()
        Me.btnAdd = New System.Windows.Forms.Button()
        Me.ListView1 = New System.Windows.Forms.ListView()
        Me.ColumnHeader1 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ColumnHeader2 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ColumnHeader3 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ColumnHeader4 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ColumnHeader5 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ColumnHeader6 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ColumnHeader7 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ColumnHeader8 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ColumnHeader9 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.txtSoLuongCauKien = New System.Windows.Forms.TextBox()
        Me.GroupBox6 = New System.Windows.Forms.GroupBox()
        Me.txtSoLuongThanh = New System.Windows.Forms.TextBox()
        Me.GroupBox4 = New System.Windows.Forms.GroupBox()
        Me.txtSoHieu = New System.Windows.Forms.TextBox()
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.CobQuyCach = New System.Windows.Forms.ComboBox()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.txtTenCauKien = New System.Windows.Forms.TextBox()
        Me.GroupBox8 = New System.Windows.Forms.GroupBox()
        Me.txtTrongLuongM = New System.Windows.Forms.TextBox()
        Me.GroupBox10 = New System.Windows.Forms.GroupBox()
        Me.txtTongChieuDai = New System.Windows.Forms.TextBox()
        Me.GroupBox9 = New System.Windows.Forms.GroupBox()
        Me.txtTrongLuongCK = New System.Windows.Forms.TextBox()
        Me.GroupBox5 = New System.Windows.Forms.GroupBox()
        Me.txtChieuDaiThanh = New System.Windows.Forms.TextBox()
        Me.GroupBox11 = New System.Windows.Forms.GroupBox()
        Me.Picth_L = New System.Windows.Forms.PictureBox()
        Me.PicL = New System.Windows.Forms.PictureBox()
        Me.PicH = New System.Windows.Forms.PictureBox()
        Me.PicI = New System.Windows.Forms.PictureBox()
        Me.PicU = New System.Windows.Forms.PictureBox()
        Me.PicThepTron = New System.Windows.Forms.PictureBox()
        Me.PicThepBan = New System.Windows.Forms.PictureBox()
        Me.PicThepOng = New System.Windows.Forms.PictureBox()
        Me.Picth_Hop = New System.Windows.Forms.PictureBox()
        Me.Picth_CU = New System.Windows.Forms.PictureBox()
        Me.Picth_T = New System.Windows.Forms.PictureBox()
        Me.Picth_H = New System.Windows.Forms.PictureBox()
        Me.LinkLabel1 = New System.Windows.Forms.LinkLabel()
        Me.GroupBox7 = New System.Windows.Forms.GroupBox()
        Me.SaveFileDialog1 = New System.Windows.Forms.SaveFileDialog()
        Me.OpenFileDialog1 = New System.Windows.Forms.OpenFileDialog()
        Me.Button7 = New System.Windows.Forms.Button()
        Me.GroupBox12 = New System.Windows.Forms.GroupBox()
        Me.pic_vallaVan = New System.Windows.Forms.PictureBox()
        Me.pic_youtube = New System.Windows.Forms.PictureBox()
        Me.pic_zalo = New System.Windows.Forms.PictureBox()
        Me.Pic_facebook = New System.Windows.Forms.PictureBox()
        Me.TabControl2.SuspendLayout()
        Me.TabPage10.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.TabPage1.SuspendLayout()
        Me.TabPage2.SuspendLayout()
        Me.Panel_ThepTron.SuspendLayout()
        Me.Panel_ThepOng.SuspendLayout()
        Me.Panel_ThepBan.SuspendLayout()
        Me.GroupBox6.SuspendLayout()
        Me.GroupBox4.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.GroupBox8.SuspendLayout()
        Me.GroupBox10.SuspendLayout()
        Me.GroupBox9.SuspendLayout()
        Me.GroupBox5.SuspendLayout()
        Me.GroupBox11.SuspendLayout()
        CType(Me.Picth_L, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PicL, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PicH, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PicI, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PicU, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PicThepTron, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PicThepBan, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PicThepOng, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Picth_Hop, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Picth_CU, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Picth_T, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Picth_H, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox7.SuspendLayout()
        Me.GroupBox12.SuspendLayout()
        CType(Me.pic_vallaVan, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.pic_youtube, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.pic_zalo, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Pic_facebook, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'TabControl2
        '
        Me.TabControl2.Controls.Add(Me.TabPage10)
        Me.TabControl2.Controls.Add(Me.TabPage1)
        Me.TabControl2.Controls.Add(Me.TabPage2)
        Me.TabControl2.Location = New System.Drawing.Point(3, 2)
        Me.TabControl2.Margin = New System.Windows.Forms.Padding(4)
        Me.TabControl2.Name = "TabControl2"
        Me.TabControl2.SelectedIndex = 0
        Me.TabControl2.Size = New System.Drawing.Size(573, 116)
        Me.TabControl2.TabIndex = 2
        '
        'TabPage10
        '
        Me.TabPage10.BackColor = System.Drawing.SystemColors.Control
        Me.TabPage10.Controls.Add(Me.GroupBox1)
        Me.TabPage10.Location = New System.Drawing.Point(4, 25)
        Me.TabPage10.Margin = New System.Windows.Forms.Padding(4)
        Me.TabPage10.Name = "TabPage10"
        Me.TabPage10.Padding = New System.Windows.Forms.Padding(4)
        Me.TabPage10.Size = New System.Drawing.Size(565, 87)
        Me.TabPage10.TabIndex = 0
        Me.TabPage10.Text = "Thép hình TCVN 7571-1 : 2006"
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.L)
        Me.GroupBox1.Controls.Add(Me.I)
        Me.GroupBox1.Controls.Add(Me.U)
        Me.GroupBox1.Controls.Add(Me.H)
        Me.GroupBox1.Location = New System.Drawing.Point(4, 1)
        Me.GroupBox1.Margin = New System.Windows.Forms.Padding(4)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Padding = New System.Windows.Forms.Padding(4)
        Me.GroupBox1.Size = New System.Drawing.Size(556, 80)
        Me.GroupBox1.TabIndex = 9
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Loại thép"
        '
        'L
        '
        Me.L.AutoSize = True
        Me.L.Checked = True
        Me.L.Location = New System.Drawing.Point(29, 21)
        Me.L.Margin = New System.Windows.Forms.Padding(4)
        Me.L.Name = "L"
        Me.L.Size = New System.Drawing.Size(137, 21)
        Me.L.TabIndex = 1
        Me.L.TabStop = True
        Me.L.Text = "Thép cán nóng L"
        Me.L.UseVisualStyleBackColor = True
        '
        'I
        '
        Me.I.AutoSize = True
        Me.I.Location = New System.Drawing.Point(235, 21)
        Me.I.Margin = New System.Windows.Forms.Padding(4)
        Me.I.Name = "I"
        Me.I.Size = New System.Drawing.Size(132, 21)
        Me.I.TabIndex = 3
        Me.I.TabStop = True
        Me.I.Text = "Thép cán nóng I"
        Me.I.UseVisualStyleBackColor = True
        '
        'U
        '
        Me.U.AutoSize = True
        Me.U.Location = New System.Drawing.Point(29, 49)
        Me.U.Margin = New System.Windows.Forms.Padding(4)
        Me.U.Name = "U"
        Me.U.Size = New System.Drawing.Size(139, 21)
        Me.U.TabIndex = 4
        Me.U.TabStop = True
        Me.U.Text = "Thép cán nóng U"
        Me.U.UseVisualStyleBackColor = True
        '
        'H
        '
        Me.H.AutoSize = True
        Me.H.Location = New System.Drawing.Point(235, 49)
        Me.H.Margin = New System.Windows.Forms.Padding(4)
        Me.H.Name = "H"
        Me.H.Size = New System.Drawing.Size(139, 21)
        Me.H.TabIndex = 5
        Me.H.TabStop = True
        Me.H.Text = "Thép cán nóng H"
        Me.H.UseVisualStyleBackColor = True
        '
        'TabPage1
        '
        Me.TabPage1.BackColor = System.Drawing.SystemColors.Control
        Me.TabPage1.Controls.Add(Me.Label8)
        Me.TabPage1.Controls.Add(Me.Label9)
        Me.TabPage1.Controls.Add(Me.Label7)
        Me.TabPage1.Controls.Add(Me.Label6)
        Me.TabPage1.Controls.Add(Me.txtth_TF)
        Me.TabPage1.Controls.Add(Me.txtth_TW)
        Me.TabPage1.Controls.Add(Me.txtth_H)
        Me.TabPage1.Controls.Add(Me.txtth_B)
        Me.TabPage1.Controls.Add(Me.Label4)
        Me.TabPage1.Controls.Add(Me.Label3)
        Me.TabPage1.Controls.Add(Me.Label5)
        Me.TabPage1.Controls.Add(Me.Label2)
        Me.TabPage1.Controls.Add(Me.Label1)
        Me.TabPage1.Controls.Add(Me.Cob_LoaiToHop)
        Me.TabPage1.Location = New System.Drawing.Point(4, 25)
        Me.TabPage1.Margin = New System.Windows.Forms.Padding(4)
        Me.TabPage1.Name = "TabPage1"
        Me.TabPage1.Padding = New System.Windows.Forms.Padding(4)
        Me.TabPage1.Size = New System.Drawing.Size(565, 87)
        Me.TabPage1.TabIndex = 1
        Me.TabPage1.Text = "  Thép tổ hợp  "
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(527, 52)
        Me.Label8.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(30, 17)
        Me.Label8.TabIndex = 24
        Me.Label8.Text = "mm"
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Location = New System.Drawing.Point(527, 20)
        Me.Label9.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(30, 17)
        Me.Label9.TabIndex = 23
        Me.Label9.Text = "mm"
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(307, 50)
        Me.Label7.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(30, 17)
        Me.Label7.TabIndex = 22
        Me.Label7.Text = "mm"
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(307, 18)
        Me.Label6.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(30, 17)
        Me.Label6.TabIndex = 21
        Me.Label6.Text = "mm"
        '
        'txtth_TF
        '
        Me.txtth_TF.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.txtth_TF.Location = New System.Drawing.Point(456, 15)
        Me.txtth_TF.Margin = New System.Windows.Forms.Padding(4)
        Me.txtth_TF.Name = "txtth_TF"
        Me.txtth_TF.Size = New System.Drawing.Size(65, 22)
        Me.txtth_TF.TabIndex = 20
        '
        'txtth_TW
        '
        Me.txtth_TW.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.txtth_TW.Location = New System.Drawing.Point(456, 48)
        Me.txtth_TW.Margin = New System.Windows.Forms.Padding(4)
        Me.txtth_TW.Name = "txtth_TW"
        Me.txtth_TW.Size = New System.Drawing.Size(65, 22)
        Me.txtth_TW.TabIndex = 19
        '
        'txtth_H
        '
        Me.txtth_H.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.txtth_H.Location = New System.Drawing.Point(236, 47)
        Me.txtth_H.Margin = New System.Windows.Forms.Padding(4)
        Me.txtth_H.Name = "txtth_H"
        Me.txtth_H.Size = New System.Drawing.Size(65, 22)
        Me.txtth_H.TabIndex = 18
        '
        'txtth_B
        '
        Me.txtth_B.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.txtth_B.Location = New System.Drawing.Point(236, 15)
        Me.txtth_B.Margin = New System.Windows.Forms.Padding(4)
        Me.txtth_B.Name = "txtth_B"
        Me.txtth_B.Size = New System.Drawing.Size(65, 22)
        Me.txtth_B.TabIndex = 17
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(364, 53)
        Me.Label4.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(88, 17)
        Me.Label4.TabIndex = 15
        Me.Label4.Text = "Dày thân(tw)"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(143, 52)
        Me.Label3.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(89, 17)
        Me.Label3.TabIndex = 14
        Me.Label3.Text = "Chiều cao(h)"
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(364, 18)
        Me.Label5.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(86, 17)
        Me.Label5.TabIndex = 16
        Me.Label5.Text = "Dày cánh(tf)"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(143, 18)
        Me.Label2.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(95, 17)
        Me.Label2.TabIndex = 13
        Me.Label2.Text = "Chiều rộng(b)"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(12, 18)
        Me.Label1.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(115, 17)
        Me.Label1.TabIndex = 12
        Me.Label1.Text = "Loại thép tổ hợp:"
        '
        'Cob_LoaiToHop
        '
        Me.Cob_LoaiToHop.ForeColor = System.Drawing.Color.Blue
        Me.Cob_LoaiToHop.FormattingEnabled = True
        Me.Cob_LoaiToHop.Items.AddRange(New Object() {"Tổ hợp chữ L", "Tổ hợp chữ H", "Tổ hợp chữ T", "Tổ hợp chữ C/U", "Tổ hợp hộp"})
        Me.Cob_LoaiToHop.Location = New System.Drawing.Point(13, 43)
        Me.Cob_LoaiToHop.Margin = New System.Windows.Forms.Padding(4)
        Me.Cob_LoaiToHop.Name = "Cob_LoaiToHop"
        Me.Cob_LoaiToHop.Size = New System.Drawing.Size(117, 24)
        Me.Cob_LoaiToHop.TabIndex = 11
        Me.Cob_LoaiToHop.Text = "Tổ hợp chữ L"
        '
        'TabPage2
        '
        Me.TabPage2.BackColor = System.Drawing.SystemColors.Control
        Me.TabPage2.Controls.Add(Me.Label10)
        Me.TabPage2.Controls.Add(Me.Cob_ThepKhac)
        Me.TabPage2.Controls.Add(Me.Panel_ThepTron)
        Me.TabPage2.Controls.Add(Me.Panel_ThepOng)
        Me.TabPage2.Controls.Add(Me.Panel_ThepBan)
        Me.TabPage2.Location = New System.Drawing.Point(4, 25)
        Me.TabPage2.Margin = New System.Windows.Forms.Padding(4)
        Me.TabPage2.Name = "TabPage2"
        Me.TabPage2.Size = New System.Drawing.Size(565, 87)
        Me.TabPage2.TabIndex = 2
        Me.TabPage2.Text = "  Thép khác  "
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Location = New System.Drawing.Point(23, 16)
        Me.Label10.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(71, 17)
        Me.Label10.TabIndex = 14
        Me.Label10.Text = "Loại thép:"
        '
        'Cob_ThepKhac
        '
        Me.Cob_ThepKhac.ForeColor = System.Drawing.Color.Blue
        Me.Cob_ThepKhac.FormattingEnabled = True
        Me.Cob_ThepKhac.Items.AddRange(New Object() {"Thép ống", "Thép bản", "Thép tròn"})
        Me.Cob_ThepKhac.Location = New System.Drawing.Point(7, 46)
        Me.Cob_ThepKhac.Margin = New System.Windows.Forms.Padding(4)
        Me.Cob_ThepKhac.Name = "Cob_ThepKhac"
        Me.Cob_ThepKhac.Size = New System.Drawing.Size(117, 24)
        Me.Cob_ThepKhac.TabIndex = 13
        Me.Cob_ThepKhac.Text = "Thép ống"
        '
        'Panel_ThepTron
        '
        Me.Panel_ThepTron.Controls.Add(Me.Label16)
        Me.Panel_ThepTron.Controls.Add(Me.Label24)
        Me.Panel_ThepTron.Controls.Add(Me.Label27)
        Me.Panel_ThepTron.Controls.Add(Me.txtDkTron)
        Me.Panel_ThepTron.Location = New System.Drawing.Point(132, 4)
        Me.Panel_ThepTron.Margin = New System.Windows.Forms.Padding(4)
        Me.Panel_ThepTron.Name = "Panel_ThepTron"
        Me.Panel_ThepTron.Size = New System.Drawing.Size(427, 76)
        Me.Panel_ThepTron.TabIndex = 95
        '
        'Label16
        '
        Me.Label16.AutoSize = True
        Me.Label16.Font = New System.Drawing.Font("Symbol", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(2, Byte))
        Me.Label16.Location = New System.Drawing.Point(96, 11)
        Me.Label16.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label16.Name = "Label16"
        Me.Label16.Size = New System.Drawing.Size(19, 21)
        Me.Label16.TabIndex = 30
        Me.Label16.Text = "f"
        '
        'Label24
        '
        Me.Label24.AutoSize = True
        Me.Label24.Location = New System.Drawing.Point(9, 14)
        Me.Label24.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label24.Name = "Label24"
        Me.Label24.Size = New System.Drawing.Size(80, 17)
        Me.Label24.TabIndex = 23
        Me.Label24.Text = "Đường kính"
        '
        'Label27
        '
        Me.Label27.AutoSize = True
        Me.Label27.Location = New System.Drawing.Point(192, 14)
        Me.Label27.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label27.Name = "Label27"
        Me.Label27.Size = New System.Drawing.Size(30, 17)
        Me.Label27.TabIndex = 27
        Me.Label27.Text = "mm"
        '
        'txtDkTron
        '
        Me.txtDkTron.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.txtDkTron.Location = New System.Drawing.Point(121, 10)
        Me.txtDkTron.Margin = New System.Windows.Forms.Padding(4)
        Me.txtDkTron.Name = "txtDkTron"
        Me.txtDkTron.Size = New System.Drawing.Size(65, 22)
        Me.txtDkTron.TabIndex = 25
        '
        'Panel_ThepOng
        '
        Me.Panel_ThepOng.Controls.Add(Me.Label15)
        Me.Panel_ThepOng.Controls.Add(Me.Label14)
        Me.Panel_ThepOng.Controls.Add(Me.Label11)
        Me.Panel_ThepOng.Controls.Add(Me.Label13)
        Me.Panel_ThepOng.Controls.Add(Me.Label12)
        Me.Panel_ThepOng.Controls.Add(Me.txtDKOng)
        Me.Panel_ThepOng.Controls.Add(Me.txtDayOng)
        Me.Panel_ThepOng.Location = New System.Drawing.Point(132, 4)
        Me.Panel_ThepOng.Margin = New System.Windows.Forms.Padding(4)
        Me.Panel_ThepOng.Name = "Panel_ThepOng"
        Me.Panel_ThepOng.Size = New System.Drawing.Size(427, 76)
        Me.Panel_ThepOng.TabIndex = 93
        '
        'Label15
        '
        Me.Label15.AutoSize = True
        Me.Label15.Font = New System.Drawing.Font("Symbol", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(2, Byte))
        Me.Label15.Location = New System.Drawing.Point(100, 11)
        Me.Label15.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New System.Drawing.Size(19, 21)
        Me.Label15.TabIndex = 29
        Me.Label15.Text = "f"
        '
        'Label14
        '
        Me.Label14.AutoSize = True
        Me.Label14.Location = New System.Drawing.Point(9, 14)
        Me.Label14.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(80, 17)
        Me.Label14.TabIndex = 23
        Me.Label14.Text = "Đường kính"
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.Location = New System.Drawing.Point(192, 46)
        Me.Label11.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(30, 17)
        Me.Label11.TabIndex = 28
        Me.Label11.Text = "mm"
        '
        'Label13
        '
        Me.Label13.AutoSize = True
        Me.Label13.Location = New System.Drawing.Point(9, 47)
        Me.Label13.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(89, 17)
        Me.Label13.TabIndex = 24
        Me.Label13.Text = "Chiều dày(d)"
        '
        'Label12
        '
        Me.Label12.AutoSize = True
        Me.Label12.Location = New System.Drawing.Point(192, 14)
        Me.Label12.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(30, 17)
        Me.Label12.TabIndex = 27
        Me.Label12.Text = "mm"
        '
        'txtDKOng
        '
        Me.txtDKOng.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.txtDKOng.Location = New System.Drawing.Point(121, 10)
        Me.txtDKOng.Margin = New System.Windows.Forms.Padding(4)
        Me.txtDKOng.Name = "txtDKOng"
        Me.txtDKOng.Size = New System.Drawing.Size(65, 22)
        Me.txtDKOng.TabIndex = 25
        '
        'txtDayOng
        '
        Me.txtDayOng.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.txtDayOng.Location = New System.Drawing.Point(121, 42)
        Me.txtDayOng.Margin = New System.Windows.Forms.Padding(4)
        Me.txtDayOng.Name = "txtDayOng"
        Me.txtDayOng.Size = New System.Drawing.Size(65, 22)
        Me.txtDayOng.TabIndex = 26
        '
        'Panel_ThepBan
        '
        Me.Panel_ThepBan.Controls.Add(Me.Label21)
        Me.Panel_ThepBan.Controls.Add(Me.Label22)
        Me.Panel_ThepBan.Controls.Add(Me.txt_DayBan)
        Me.Panel_ThepBan.Controls.Add(Me.Label17)
        Me.Panel_ThepBan.Controls.Add(Me.Label18)
        Me.Panel_ThepBan.Controls.Add(Me.Label19)
        Me.Panel_ThepBan.Controls.Add(Me.Label20)
        Me.Panel_ThepBan.Controls.Add(Me.txt_RongBan)
        Me.Panel_ThepBan.Controls.Add(Me.txt_daiBan)
        Me.Panel_ThepBan.Location = New System.Drawing.Point(132, 4)
        Me.Panel_ThepBan.Margin = New System.Windows.Forms.Padding(4)
        Me.Panel_ThepBan.Name = "Panel_ThepBan"
        Me.Panel_ThepBan.Size = New System.Drawing.Size(427, 76)
        Me.Panel_ThepBan.TabIndex = 94
        '
        'Label21
        '
        Me.Label21.AutoSize = True
        Me.Label21.Location = New System.Drawing.Point(388, 15)
        Me.Label21.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label21.Name = "Label21"
        Me.Label21.Size = New System.Drawing.Size(30, 17)
        Me.Label21.TabIndex = 32
        Me.Label21.Text = "mm"
        '
        'Label22
        '
        Me.Label22.AutoSize = True
        Me.Label22.Location = New System.Drawing.Point(228, 16)
        Me.Label22.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label22.Name = "Label22"
        Me.Label22.Size = New System.Drawing.Size(89, 17)
        Me.Label22.TabIndex = 30
        Me.Label22.Text = "Chiều dày(d)"
        '
        'txt_DayBan
        '
        Me.txt_DayBan.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.txt_DayBan.Location = New System.Drawing.Point(319, 11)
        Me.txt_DayBan.Margin = New System.Windows.Forms.Padding(4)
        Me.txt_DayBan.Name = "txt_DayBan"
        Me.txt_DayBan.Size = New System.Drawing.Size(65, 22)
        Me.txt_DayBan.TabIndex = 31
        '
        'Label17
        '
        Me.Label17.AutoSize = True
        Me.Label17.Location = New System.Drawing.Point(9, 14)
        Me.Label17.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label17.Name = "Label17"
        Me.Label17.Size = New System.Drawing.Size(60, 17)
        Me.Label17.TabIndex = 23
        Me.Label17.Text = "Rộng(b)"
        '
        'Label18
        '
        Me.Label18.AutoSize = True
        Me.Label18.Location = New System.Drawing.Point(192, 46)
        Me.Label18.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label18.Name = "Label18"
        Me.Label18.Size = New System.Drawing.Size(30, 17)
        Me.Label18.TabIndex = 28
        Me.Label18.Text = "mm"
        '
        'Label19
        '
        Me.Label19.AutoSize = True
        Me.Label19.Location = New System.Drawing.Point(9, 47)
        Me.Label19.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label19.Name = "Label19"
        Me.Label19.Size = New System.Drawing.Size(42, 17)
        Me.Label19.TabIndex = 24
        Me.Label19.Text = "Dài(l)"
        '
        'Label20
        '
        Me.Label20.AutoSize = True
        Me.Label20.Location = New System.Drawing.Point(192, 14)
        Me.Label20.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label20.Name = "Label20"
        Me.Label20.Size = New System.Drawing.Size(30, 17)
        Me.Label20.TabIndex = 27
        Me.Label20.Text = "mm"
        '
        'txt_RongBan
        '
        Me.txt_RongBan.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.txt_RongBan.Location = New System.Drawing.Point(121, 10)
        Me.txt_RongBan.Margin = New System.Windows.Forms.Padding(4)
        Me.txt_RongBan.Name = "txt_RongBan"
        Me.txt_RongBan.Size = New System.Drawing.Size(65, 22)
        Me.txt_RongBan.TabIndex = 25
        '
        'txt_daiBan
        '
        Me.txt_daiBan.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.txt_daiBan.Location = New System.Drawing.Point(121, 42)
        Me.txt_daiBan.Margin = New System.Windows.Forms.Padding(4)
        Me.txt_daiBan.Name = "txt_daiBan"
        Me.txt_daiBan.Size = New System.Drawing.Size(65, 22)
        Me.txt_daiBan.TabIndex = 26
        '
        'btnExport
        '
        Me.btnExport.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnExport.Location = New System.Drawing.Point(608, 190)
        Me.btnExport.Margin = New System.Windows.Forms.Padding(4)
        Me.btnExport.Name = "btnExport"
        Me.btnExport.Size = New System.Drawing.Size(111, 37)
        Me.btnExport.TabIndex = 90
        Me.btnExport.Text = "Save"
        Me.btnExport.UseVisualStyleBackColor = True
        '
        'btnImport
        '
        Me.btnImport.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnImport.Location = New System.Drawing.Point(3, 191)
        Me.btnImport.Margin = New System.Windows.Forms.Padding(4)
        Me.btnImport.Name = "btnImport"
        Me.btnImport.Size = New System.Drawing.Size(111, 37)
        Me.btnImport.TabIndex = 89
        Me.btnImport.Text = "Open"
        Me.btnImport.UseVisualStyleBackColor = True
        '
        'btnExit
        '
        Me.btnExit.ForeColor = System.Drawing.Color.Black
        Me.btnExit.Image = CType(resources.GetObject("btnExit.Image"), System.Drawing.Image)
        Me.btnExit.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnExit.Location = New System.Drawing.Point(747, 303)
        Me.btnExit.Margin = New System.Windows.Forms.Padding(4)
        Me.btnExit.Name = "btnExit"
        Me.btnExit.Size = New System.Drawing.Size(108, 46)
        Me.btnExit.TabIndex = 85
        Me.btnExit.Text = "E&xit"
        Me.btnExit.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.btnExit.UseVisualStyleBackColor = True
        '
        'btnVe
        '
        Me.btnVe.ForeColor = System.Drawing.Color.Black
        Me.btnVe.Image = CType(resources.GetObject("btnVe.Image"), System.Drawing.Image)
        Me.btnVe.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnVe.Location = New System.Drawing.Point(747, 374)
        Me.btnVe.Margin = New System.Windows.Forms.Padding(4)
        Me.btnVe.Name = "btnVe"
        Me.btnVe.Size = New System.Drawing.Size(238, 46)
        Me.btnVe.TabIndex = 84
        Me.btnVe.Text = "Xuất bảng thống kê"
        Me.btnVe.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.btnVe.UseVisualStyleBackColor = True
        '
        'btnDelete
        '
        Me.btnDelete.Image = CType(resources.GetObject("btnDelete.Image"), System.Drawing.Image)
        Me.btnDelete.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnDelete.Location = New System.Drawing.Point(461, 191)
        Me.btnDelete.Margin = New System.Windows.Forms.Padding(4)
        Me.btnDelete.Name = "btnDelete"
        Me.btnDelete.Size = New System.Drawing.Size(111, 37)
        Me.btnDelete.TabIndex = 83
        Me.btnDelete.Text = "Xóa"
        Me.btnDelete.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.btnDelete.UseVisualStyleBackColor = True
        '
        'btnEdit
        '
        Me.btnEdit.Image = CType(resources.GetObject("btnEdit.Image"), System.Drawing.Image)
        Me.btnEdit.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnEdit.Location = New System.Drawing.Point(308, 191)
        Me.btnEdit.Margin = New System.Windows.Forms.Padding(4)
        Me.btnEdit.Name = "btnEdit"
        Me.btnEdit.Size = New System.Drawing.Size(111, 37)
        Me.btnEdit.TabIndex = 82
        Me.btnEdit.Text = "Sửa"
        Me.btnEdit.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.btnEdit.UseVisualStyleBackColor = True
        '
        'btnAdd
        '
        Me.btnAdd.Image = CType(resources.GetObject("btnAdd.Image"), System.Drawing.Image)
        Me.btnAdd.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnAdd.Location = New System.Drawing.Point(157, 191)
        Me.btnAdd.Margin = New System.Windows.Forms.Padding(4)
        Me.btnAdd.Name = "btnAdd"
        Me.btnAdd.Size = New System.Drawing.Size(111, 37)
        Me.btnAdd.TabIndex = 81
        Me.btnAdd.Text = "Thêm"
        Me.btnAdd.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.btnAdd.UseVisualStyleBackColor = True
        '
        'ListView1
        '
        Me.ListView1.BackColor = System.Drawing.Color.White
        Me.ListView1.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader1, Me.ColumnHeader2, Me.ColumnHeader3, Me.ColumnHeader4, Me.ColumnHeader5, Me.ColumnHeader6, Me.ColumnHeader7, Me.ColumnHeader8, Me.ColumnHeader9})
        Me.ListView1.ForeColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.ListView1.FullRowSelect = True
        Me.ListView1.GridLines = True
        Me.ListView1.Location = New System.Drawing.Point(3, 235)
        Me.ListView1.Margin = New System.Windows.Forms.Padding(4)
        Me.ListView1.Name = "ListView1"
        Me.ListView1.Size = New System.Drawing.Size(715, 198)
        Me.ListView1.TabIndex = 18
        Me.ListView1.UseCompatibleStateImageBehavior = False
        Me.ListView1.View = System.Windows.Forms.View.Details
        '
        'ColumnHeader1
        '
        Me.ColumnHeader1.Text = "SH"
        Me.ColumnHeader1.Width = 32
        '
        'ColumnHeader2
        '
        Me.ColumnHeader2.Text = "Quy cách"
        Me.ColumnHeader2.Width = 117
        '
        'ColumnHeader3
        '
        Me.ColumnHeader3.Text = "Chiều dài (mm)"
        Me.ColumnHeader3.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.ColumnHeader3.Width = 92
        '
        'ColumnHeader4
        '
        Me.ColumnHeader4.Text = "SL"
        Me.ColumnHeader4.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.ColumnHeader4.Width = 46
        '
        'ColumnHeader5
        '
        Me.ColumnHeader5.Text = "SLCK"
        Me.ColumnHeader5.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.ColumnHeader5.Width = 50
        '
        'ColumnHeader6
        '
        Me.ColumnHeader6.Text = "Tổng CD(m)"
        Me.ColumnHeader6.Width = 71
        '
        'ColumnHeader7
        '
        Me.ColumnHeader7.Text = "Tổng TL(kg)"
        Me.ColumnHeader7.Width = 84
        '
        'ColumnHeader8
        '
        Me.ColumnHeader8.Text = "KH"
        Me.ColumnHeader8.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.ColumnHeader8.Width = 40
        '
        'ColumnHeader9
        '
        Me.ColumnHeader9.Text = "Hình dạng"
        '
        'txtSoLuongCauKien
        '
        Me.txtSoLuongCauKien.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.txtSoLuongCauKien.Location = New System.Drawing.Point(17, 21)
        Me.txtSoLuongCauKien.Margin = New System.Windows.Forms.Padding(4)
        Me.txtSoLuongCauKien.Name = "txtSoLuongCauKien"
        Me.txtSoLuongCauKien.Size = New System.Drawing.Size(96, 22)
        Me.txtSoLuongCauKien.TabIndex = 0
        Me.txtSoLuongCauKien.Text = "1"
        '
        'GroupBox6
        '
        Me.GroupBox6.Controls.Add(Me.txtSoLuongThanh)
        Me.GroupBox6.Location = New System.Drawing.Point(587, 121)
        Me.GroupBox6.Margin = New System.Windows.Forms.Padding(4)
        Me.GroupBox6.Name = "GroupBox6"
        Me.GroupBox6.Padding = New System.Windows.Forms.Padding(4)
        Me.GroupBox6.Size = New System.Drawing.Size(132, 62)
        Me.GroupBox6.TabIndex = 15
        Me.GroupBox6.TabStop = False
        Me.GroupBox6.Text = "Số lượng thanh"
        '
        'txtSoLuongThanh
        '
        Me.txtSoLuongThanh.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.txtSoLuongThanh.Location = New System.Drawing.Point(16, 25)
        Me.txtSoLuongThanh.Margin = New System.Windows.Forms.Padding(4)
        Me.txtSoLuongThanh.Name = "txtSoLuongThanh"
        Me.txtSoLuongThanh.Size = New System.Drawing.Size(96, 22)
        Me.txtSoLuongThanh.TabIndex = 0
        Me.txtSoLuongThanh.Text = "1"
        '
        'GroupBox4
        '
        Me.GroupBox4.Controls.Add(Me.txtSoHieu)
        Me.GroupBox4.Location = New System.Drawing.Point(3, 121)
        Me.GroupBox4.Margin = New System.Windows.Forms.Padding(4)
        Me.GroupBox4.Name = "GroupBox4"
        Me.GroupBox4.Padding = New System.Windows.Forms.Padding(4)
        Me.GroupBox4.Size = New System.Drawing.Size(132, 62)
        Me.GroupBox4.TabIndex = 13
        Me.GroupBox4.TabStop = False
        Me.GroupBox4.Text = "Số hiệu"
        '
        'txtSoHieu
        '
        Me.txtSoHieu.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.txtSoHieu.Location = New System.Drawing.Point(9, 25)
        Me.txtSoHieu.Margin = New System.Windows.Forms.Padding(4)
        Me.txtSoHieu.Name = "txtSoHieu"
        Me.txtSoHieu.Size = New System.Drawing.Size(96, 22)
        Me.txtSoHieu.TabIndex = 0
        Me.txtSoHieu.Text = "1"
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.CobQuyCach)
        Me.GroupBox3.Location = New System.Drawing.Point(152, 121)
        Me.GroupBox3.Margin = New System.Windows.Forms.Padding(4)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Padding = New System.Windows.Forms.Padding(4)
        Me.GroupBox3.Size = New System.Drawing.Size(132, 62)
        Me.GroupBox3.TabIndex = 12
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "Quy cách"
        '
        'CobQuyCach
        '
        Me.CobQuyCach.ForeColor = System.Drawing.Color.Blue
        Me.CobQuyCach.FormattingEnabled = True
        Me.CobQuyCach.Location = New System.Drawing.Point(8, 23)
        Me.CobQuyCach.Margin = New System.Windows.Forms.Padding(4)
        Me.CobQuyCach.Name = "CobQuyCach"
        Me.CobQuyCach.Size = New System.Drawing.Size(108, 24)
        Me.CobQuyCach.TabIndex = 10
        Me.CobQuyCach.Text = "L 20x20x3"
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.txtTenCauKien)
        Me.GroupBox2.Location = New System.Drawing.Point(587, 2)
        Me.GroupBox2.Margin = New System.Windows.Forms.Padding(4)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Padding = New System.Windows.Forms.Padding(4)
        Me.GroupBox2.Size = New System.Drawing.Size(132, 57)
        Me.GroupBox2.TabIndex = 11
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Tên cấu kiện"
        '
        'txtTenCauKien
        '
        Me.txtTenCauKien.Font = New System.Drawing.Font("Times New Roman", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtTenCauKien.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.txtTenCauKien.Location = New System.Drawing.Point(17, 20)
        Me.txtTenCauKien.Margin = New System.Windows.Forms.Padding(4)
        Me.txtTenCauKien.Name = "txtTenCauKien"
        Me.txtTenCauKien.Size = New System.Drawing.Size(96, 26)
        Me.txtTenCauKien.TabIndex = 0
        Me.txtTenCauKien.Text = "KÈO"
        '
        'GroupBox8
        '
        Me.GroupBox8.Controls.Add(Me.txtTrongLuongM)
        Me.GroupBox8.Location = New System.Drawing.Point(296, 121)
        Me.GroupBox8.Margin = New System.Windows.Forms.Padding(4)
        Me.GroupBox8.Name = "GroupBox8"
        Me.GroupBox8.Padding = New System.Windows.Forms.Padding(4)
        Me.GroupBox8.Size = New System.Drawing.Size(132, 62)
        Me.GroupBox8.TabIndex = 88
        Me.GroupBox8.TabStop = False
        Me.GroupBox8.Text = "Kg/m"
        '
        'txtTrongLuongM
        '
        Me.txtTrongLuongM.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.txtTrongLuongM.Location = New System.Drawing.Point(17, 23)
        Me.txtTrongLuongM.Margin = New System.Windows.Forms.Padding(4)
        Me.txtTrongLuongM.Name = "txtTrongLuongM"
        Me.txtTrongLuongM.Size = New System.Drawing.Size(96, 22)
        Me.txtTrongLuongM.TabIndex = 0
        Me.txtTrongLuongM.Text = "0.882"
        '
        'GroupBox10
        '
        Me.GroupBox10.Controls.Add(Me.txtTongChieuDai)
        Me.GroupBox10.Location = New System.Drawing.Point(1362, 288)
        Me.GroupBox10.Margin = New System.Windows.Forms.Padding(4)
        Me.GroupBox10.Name = "GroupBox10"
        Me.GroupBox10.Padding = New System.Windows.Forms.Padding(4)
        Me.GroupBox10.Size = New System.Drawing.Size(100, 43)
        Me.GroupBox10.TabIndex = 18
        Me.GroupBox10.TabStop = False
        Me.GroupBox10.Text = "Tổng chiều dài"
        '
        'txtTongChieuDai
        '
        Me.txtTongChieuDai.Location = New System.Drawing.Point(16, 25)
        Me.txtTongChieuDai.Margin = New System.Windows.Forms.Padding(4)
        Me.txtTongChieuDai.Name = "txtTongChieuDai"
        Me.txtTongChieuDai.Size = New System.Drawing.Size(96, 22)
        Me.txtTongChieuDai.TabIndex = 0
        '
        'GroupBox9
        '
        Me.GroupBox9.Controls.Add(Me.txtTrongLuongCK)
        Me.GroupBox9.Location = New System.Drawing.Point(1362, 367)
        Me.GroupBox9.Margin = New System.Windows.Forms.Padding(4)
        Me.GroupBox9.Name = "GroupBox9"
        Me.GroupBox9.Padding = New System.Windows.Forms.Padding(4)
        Me.GroupBox9.Size = New System.Drawing.Size(100, 43)
        Me.GroupBox9.TabIndex = 17
        Me.GroupBox9.TabStop = False
        Me.GroupBox9.Text = "Trọng lượng ck"
        '
        'txtTrongLuongCK
        '
        Me.txtTrongLuongCK.Location = New System.Drawing.Point(16, 25)
        Me.txtTrongLuongCK.Margin = New System.Windows.Forms.Padding(4)
        Me.txtTrongLuongCK.Name = "txtTrongLuongCK"
        Me.txtTrongLuongCK.Size = New System.Drawing.Size(96, 22)
        Me.txtTrongLuongCK.TabIndex = 0
        '
        'GroupBox5
        '
        Me.GroupBox5.Controls.Add(Me.txtChieuDaiThanh)
        Me.GroupBox5.Location = New System.Drawing.Point(440, 121)
        Me.GroupBox5.Margin = New System.Windows.Forms.Padding(4)
        Me.GroupBox5.Name = "GroupBox5"
        Me.GroupBox5.Padding = New System.Windows.Forms.Padding(4)
        Me.GroupBox5.Size = New System.Drawing.Size(132, 62)
        Me.GroupBox5.TabIndex = 14
        Me.GroupBox5.TabStop = False
        Me.GroupBox5.Text = "Chiều dài thanh"
        '
        'txtChieuDaiThanh
        '
        Me.txtChieuDaiThanh.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.txtChieuDaiThanh.Location = New System.Drawing.Point(16, 25)
        Me.txtChieuDaiThanh.Margin = New System.Windows.Forms.Padding(4)
        Me.txtChieuDaiThanh.Name = "txtChieuDaiThanh"
        Me.txtChieuDaiThanh.Size = New System.Drawing.Size(96, 22)
        Me.txtChieuDaiThanh.TabIndex = 0
        Me.txtChieuDaiThanh.Text = "1000"
        '
        'GroupBox11
        '
        Me.GroupBox11.Controls.Add(Me.Picth_L)
        Me.GroupBox11.Controls.Add(Me.PicL)
        Me.GroupBox11.Controls.Add(Me.PicH)
        Me.GroupBox11.Controls.Add(Me.PicI)
        Me.GroupBox11.Controls.Add(Me.PicU)
        Me.GroupBox11.Controls.Add(Me.PicThepTron)
        Me.GroupBox11.Controls.Add(Me.PicThepBan)
        Me.GroupBox11.Controls.Add(Me.PicThepOng)
        Me.GroupBox11.Controls.Add(Me.Picth_Hop)
        Me.GroupBox11.Controls.Add(Me.Picth_CU)
        Me.GroupBox11.Controls.Add(Me.Picth_T)
        Me.GroupBox11.Controls.Add(Me.Picth_H)
        Me.GroupBox11.Location = New System.Drawing.Point(723, 2)
        Me.GroupBox11.Margin = New System.Windows.Forms.Padding(4)
        Me.GroupBox11.Name = "GroupBox11"
        Me.GroupBox11.Padding = New System.Windows.Forms.Padding(4)
        Me.GroupBox11.Size = New System.Drawing.Size(297, 293)
        Me.GroupBox11.TabIndex = 91
        Me.GroupBox11.TabStop = False
        Me.GroupBox11.Text = "Hình dạng"
        '
        'Picth_L
        '
        Me.Picth_L.Image = CType(resources.GetObject("Picth_L.Image"), System.Drawing.Image)
        Me.Picth_L.Location = New System.Drawing.Point(5, 18)
        Me.Picth_L.Margin = New System.Windows.Forms.Padding(4)
        Me.Picth_L.Name = "Picth_L"
        Me.Picth_L.Size = New System.Drawing.Size(283, 267)
        Me.Picth_L.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.Picth_L.TabIndex = 4
        Me.Picth_L.TabStop = False
        '
        'PicL
        '
        Me.PicL.Image = CType(resources.GetObject("PicL.Image"), System.Drawing.Image)
        Me.PicL.Location = New System.Drawing.Point(5, 18)
        Me.PicL.Margin = New System.Windows.Forms.Padding(4)
        Me.PicL.Name = "PicL"
        Me.PicL.Size = New System.Drawing.Size(283, 267)
        Me.PicL.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.PicL.TabIndex = 0
        Me.PicL.TabStop = False
        '
        'PicH
        '
        Me.PicH.Image = CType(resources.GetObject("PicH.Image"), System.Drawing.Image)
        Me.PicH.Location = New System.Drawing.Point(5, 18)
        Me.PicH.Margin = New System.Windows.Forms.Padding(4)
        Me.PicH.Name = "PicH"
        Me.PicH.Size = New System.Drawing.Size(283, 267)
        Me.PicH.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.PicH.TabIndex = 3
        Me.PicH.TabStop = False
        '
        'PicI
        '
        Me.PicI.Image = CType(resources.GetObject("PicI.Image"), System.Drawing.Image)
        Me.PicI.Location = New System.Drawing.Point(5, 18)
        Me.PicI.Margin = New System.Windows.Forms.Padding(4)
        Me.PicI.Name = "PicI"
        Me.PicI.Size = New System.Drawing.Size(283, 267)
        Me.PicI.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.PicI.TabIndex = 2
        Me.PicI.TabStop = False
        '
        'PicU
        '
        Me.PicU.Image = CType(resources.GetObject("PicU.Image"), System.Drawing.Image)
        Me.PicU.Location = New System.Drawing.Point(5, 18)
        Me.PicU.Margin = New System.Windows.Forms.Padding(4)
        Me.PicU.Name = "PicU"
        Me.PicU.Size = New System.Drawing.Size(283, 267)
        Me.PicU.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.PicU.TabIndex = 1
        Me.PicU.TabStop = False
        '
        'PicThepTron
        '
        Me.PicThepTron.Image = CType(resources.GetObject("PicThepTron.Image"), System.Drawing.Image)
        Me.PicThepTron.Location = New System.Drawing.Point(5, 18)
        Me.PicThepTron.Margin = New System.Windows.Forms.Padding(4)
        Me.PicThepTron.Name = "PicThepTron"
        Me.PicThepTron.Size = New System.Drawing.Size(283, 267)
        Me.PicThepTron.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.PicThepTron.TabIndex = 11
        Me.PicThepTron.TabStop = False
        '
        'PicThepBan
        '
        Me.PicThepBan.Image = CType(resources.GetObject("PicThepBan.Image"), System.Drawing.Image)
        Me.PicThepBan.Location = New System.Drawing.Point(7, 18)
        Me.PicThepBan.Margin = New System.Windows.Forms.Padding(4)
        Me.PicThepBan.Name = "PicThepBan"
        Me.PicThepBan.Size = New System.Drawing.Size(283, 267)
        Me.PicThepBan.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.PicThepBan.TabIndex = 10
        Me.PicThepBan.TabStop = False
        '
        'PicThepOng
        '
        Me.PicThepOng.Image = CType(resources.GetObject("PicThepOng.Image"), System.Drawing.Image)
        Me.PicThepOng.Location = New System.Drawing.Point(7, 18)
        Me.PicThepOng.Margin = New System.Windows.Forms.Padding(4)
        Me.PicThepOng.Name = "PicThepOng"
        Me.PicThepOng.Size = New System.Drawing.Size(283, 267)
        Me.PicThepOng.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.PicThepOng.TabIndex = 9
        Me.PicThepOng.TabStop = False
        '
        'Picth_Hop
        '
        Me.Picth_Hop.Image = CType(resources.GetObject("Picth_Hop.Image"), System.Drawing.Image)
        Me.Picth_Hop.Location = New System.Drawing.Point(5, 18)
        Me.Picth_Hop.Margin = New System.Windows.Forms.Padding(4)
        Me.Picth_Hop.Name = "Picth_Hop"
        Me.Picth_Hop.Size = New System.Drawing.Size(283, 267)
        Me.Picth_Hop.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.Picth_Hop.TabIndex = 8
        Me.Picth_Hop.TabStop = False
        '
        'Picth_CU
        '
        Me.Picth_CU.Image = CType(resources.GetObject("Picth_CU.Image"), System.Drawing.Image)
        Me.Picth_CU.Location = New System.Drawing.Point(7, 18)
        Me.Picth_CU.Margin = New System.Windows.Forms.Padding(4)
        Me.Picth_CU.Name = "Picth_CU"
        Me.Picth_CU.Size = New System.Drawing.Size(283, 267)
        Me.Picth_CU.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.Picth_CU.TabIndex = 7
        Me.Picth_CU.TabStop = False
        '
        'Picth_T
        '
        Me.Picth_T.Image = CType(resources.GetObject("Picth_T.Image"), System.Drawing.Image)
        Me.Picth_T.Location = New System.Drawing.Point(5, 18)
        Me.Picth_T.Margin = New System.Windows.Forms.Padding(4)
        Me.Picth_T.Name = "Picth_T"
        Me.Picth_T.Size = New System.Drawing.Size(283, 267)
        Me.Picth_T.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.Picth_T.TabIndex = 6
        Me.Picth_T.TabStop = False
        '
        'Picth_H
        '
        Me.Picth_H.Image = CType(resources.GetObject("Picth_H.Image"), System.Drawing.Image)
        Me.Picth_H.Location = New System.Drawing.Point(5, 18)
        Me.Picth_H.Margin = New System.Windows.Forms.Padding(4)
        Me.Picth_H.Name = "Picth_H"
        Me.Picth_H.Size = New System.Drawing.Size(283, 267)
        Me.Picth_H.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.Picth_H.TabIndex = 5
        Me.Picth_H.TabStop = False
        '
        'LinkLabel1
        '
        Me.LinkLabel1.AutoSize = True
        Me.LinkLabel1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Italic, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LinkLabel1.Location = New System.Drawing.Point(1082, 332)
        Me.LinkLabel1.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.LinkLabel1.Name = "LinkLabel1"
        Me.LinkLabel1.Size = New System.Drawing.Size(137, 17)
        Me.LinkLabel1.TabIndex = 92
        Me.LinkLabel1.TabStop = True
        Me.LinkLabel1.Text = "http://steeltools.example"
        '
        'GroupBox7
        '
        Me.GroupBox7.Controls.Add(Me.txtSoLuongCauKien)
        Me.GroupBox7.Location = New System.Drawing.Point(587, 62)
        Me.GroupBox7.Margin = New System.Windows.Forms.Padding(4)
        Me.GroupBox7.Name = "GroupBox7"
        Me.GroupBox7.Padding = New System.Windows.Forms.Padding(4)
        Me.GroupBox7.Size = New System.Drawing.Size(132, 57)
        Me.GroupBox7.TabIndex = 12
        Me.GroupBox7.TabStop = False
        Me.GroupBox7.Text = "SL cấu kiện"
        '
        'OpenFileDialog1
        '
        Me.OpenFileDialog1.FileName = "OpenFileDialog1"
        '
        'Button7
        '
        Me.Button7.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Button7.ForeColor = System.Drawing.Color.Black
        Me.Button7.Image = My.Resources.Resources.Autocad35
        Me.Button7.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.Button7.Location = New System.Drawing.Point(877, 303)
        Me.Button7.Margin = New System.Windows.Forms.Padding(4)
        Me.Button7.Name = "Button7"
        Me.Button7.Size = New System.Drawing.Size(108, 46)
        Me.Button7.TabIndex = 93
        Me.Button7.Text = "Vào AutoCAD"
        Me.Button7.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.Button7.UseVisualStyleBackColor = True
        '
        'GroupBox12
        '
        Me.GroupBox12.Controls.Add(Me.pic_vallaVan)
        Me.GroupBox12.Controls.Add(Me.pic_youtube)
        Me.GroupBox12.Controls.Add(Me.pic_zalo)
        Me.GroupBox12.Controls.Add(Me.Pic_facebook)
        Me.GroupBox12.ForeColor = System.Drawing.Color.White
        Me.GroupBox12.Location = New System.Drawing.Point(1027, 2)
        Me.GroupBox12.Name = "GroupBox12"
        Me.GroupBox12.Size = New System.Drawing.Size(235, 293)
        Me.GroupBox12.TabIndex = 100
        Me.GroupBox12.TabStop = False
        Me.GroupBox12.Text = "Kết nối với vallaVan qua các kênh"
        '
        'pic_vallaVan
        '
        Me.pic_vallaVan.Image = My.Resources.Resources.Logo2
        Me.pic_vallaVan.Location = New System.Drawing.Point(12, 38)
        Me.pic_vallaVan.Name = "pic_vallaVan"
        Me.pic_vallaVan.Size = New System.Drawing.Size(100, 100)
        Me.pic_vallaVan.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.pic_vallaVan.TabIndex = 97
        Me.pic_vallaVan.TabStop = False
        '
        'pic_youtube
        '
        Me.pic_youtube.Image = My.Resources.Resources.youtube1
        Me.pic_youtube.Location = New System.Drawing.Point(123, 160)
        Me.pic_youtube.Name = "pic_youtube"
        Me.pic_youtube.Size = New System.Drawing.Size(100, 100)
        Me.pic_youtube.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.pic_youtube.TabIndex = 96
        Me.pic_youtube.TabStop = False
        '
        'pic_zalo
        '
        Me.pic_zalo.Image = My.Resources.Resources._65d9beda2498cdc69489
        Me.pic_zalo.Location = New System.Drawing.Point(123, 36)
        Me.pic_zalo.Name = "pic_zalo"
        Me.pic_zalo.Size = New System.Drawing.Size(100, 100)
        Me.pic_zalo.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.pic_zalo.TabIndex = 98
        Me.pic_zalo.TabStop = False
        '
        'Pic_facebook
        '
        Me.Pic_facebook.Image = My.Resources.Resources.Facebook_Logo__2019_
        Me.Pic_facebook.Location = New System.Drawing.Point(12, 160)
        Me.Pic_facebook.Name = "Pic_facebook"
        Me.Pic_facebook.Size = New System.Drawing.Size(100, 100)
        Me.Pic_facebook.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.Pic_facebook.TabIndex = 95
        Me.Pic_facebook.TabStop = False
        '
        'Main_Steel
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 16.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.ClientSize = New System.Drawing.Size(1272, 437)
        Me.Controls.Add(Me.GroupBox12)
        Me.Controls.Add(Me.Button7)
        Me.Controls.Add(Me.GroupBox7)
        Me.Controls.Add(Me.LinkLabel1)
        Me.Controls.Add(Me.GroupBox11)
        Me.Controls.Add(Me.GroupBox8)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.btnExport)
        Me.Controls.Add(Me.GroupBox5)
        Me.Controls.Add(Me.GroupBox10)
        Me.Controls.Add(Me.btnDelete)
        Me.Controls.Add(Me.GroupBox9)
        Me.Controls.Add(Me.btnEdit)
        Me.Controls.Add(Me.TabControl2)
        Me.Controls.Add(Me.btnAdd)
        Me.Controls.Add(Me.btnImport)
        Me.Controls.Add(Me.btnExit)
        Me.Controls.Add(Me.GroupBox6)
        Me.Controls.Add(Me.ListView1)
        Me.Controls.Add(Me.GroupBox4)
        Me.Controls.Add(Me.btnVe)
        Me.Controls.Add(Me.GroupBox3)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Margin = New System.Windows.Forms.Padding(4)
        Me.MaximizeBox = False
        Me.Name = "Main_Steel"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Thống kê thép hình .."
        Me.TabControl2.ResumeLayout(False)
        Me.TabPage10.ResumeLayout(False)
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.TabPage1.ResumeLayout(False)
        Me.TabPage1.PerformLayout()
        Me.TabPage2.ResumeLayout(False)
        Me.TabPage2.PerformLayout()
        Me.Panel_ThepTron.ResumeLayout(False)
        Me.Panel_ThepTron.PerformLayout()
        Me.Panel_ThepOng.ResumeLayout(False)
        Me.Panel_ThepOng.PerformLayout()
        Me.Panel_ThepBan.ResumeLayout(False)
        Me.Panel_ThepBan.PerformLayout()
        Me.GroupBox6.ResumeLayout(False)
        Me.GroupBox6.PerformLayout()
        Me.GroupBox4.ResumeLayout(False)
        Me.GroupBox4.PerformLayout()
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.GroupBox8.ResumeLayout(False)
        Me.GroupBox8.PerformLayout()
        Me.GroupBox10.ResumeLayout(False)
        Me.GroupBox10.PerformLayout()
        Me.GroupBox9.ResumeLayout(False)
        Me.GroupBox9.PerformLayout()
        Me.GroupBox5.ResumeLayout(False)
        Me.GroupBox5.PerformLayout()
        Me.GroupBox11.ResumeLayout(False)
        CType(Me.Picth_L, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PicL, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PicH, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PicI, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PicU, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PicThepTron, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PicThepBan, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PicThepOng, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Picth_Hop, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Picth_CU, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Picth_T, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Picth_H, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox7.ResumeLayout(False)
        Me.GroupBox7.PerformLayout()
        Me.GroupBox12.ResumeLayout(False)
        CType(Me.pic_vallaVan, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.pic_youtube, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.pic_zalo, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Pic_facebook, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
