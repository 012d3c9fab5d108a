Partial Class Main_Dam_Mat_Cat
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Main_Dam_Mat_Cat))
        Me.Label46 = New System.Windows.Forms.Label()
        Me.Ten_Dam = New System.Windows.Forms.TextBox()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.Label24 = New System.Windows.Forms.Label()
        Me.btnThuNho = New System.Windows.Forms.Button()
        Me.btnDong = New System.Windows.Forms.Button()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.Check_thep4 = New System.Windows.Forms.CheckBox()
        Me.Check_thep3 = New System.Windows.Forms.CheckBox()
        Me.fa555 = New System.Windows.Forms.TextBox()
        Me.fa44 = New System.Windows.Forms.ComboBox()
        Me.La44 = New System.Windows.Forms.Label()
        Me.fa33 = New System.Windows.Forms.ComboBox()
        Me.la33 = New System.Windows.Forms.Label()
        Me.fa11 = New System.Windows.Forms.ComboBox()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.fa22 = New System.Windows.Forms.ComboBox()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.fa55 = New System.Windows.Forms.TextBox()
        Me.Label27 = New System.Windows.Forms.Label()
        Me.fa5 = New System.Windows.Forms.ComboBox()
        Me.Label28 = New System.Windows.Forms.Label()
        Me.Label29 = New System.Windows.Forms.Label()
        Me.fa4 = New System.Windows.Forms.ComboBox()
        Me.La4 = New System.Windows.Forms.Label()
        Me.fa3 = New System.Windows.Forms.ComboBox()
        Me.La3 = New System.Windows.Forms.Label()
        Me.fa1 = New System.Windows.Forms.ComboBox()
        Me.Label73 = New System.Windows.Forms.Label()
        Me.fa2 = New System.Windows.Forms.ComboBox()
        Me.Label66 = New System.Windows.Forms.Label()
        Me.GroupBox12 = New System.Windows.Forms.GroupBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.btn_lay_KT = New System.Windows.Forms.Button()
        Me.Label15 = New System.Windows.Forms.Label()
        Me.Lahss = New System.Windows.Forms.Label()
        Me.Hs_Dam = New System.Windows.Forms.TextBox()
        Me.Lahs = New System.Windows.Forms.Label()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.betongbaove_Dam = New System.Windows.Forms.TextBox()
        Me.H_Dam = New System.Windows.Forms.TextBox()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.Label16 = New System.Windows.Forms.Label()
        Me.Lah22 = New System.Windows.Forms.Label()
        Me.H2_Dam = New System.Windows.Forms.TextBox()
        Me.L_Dam = New System.Windows.Forms.TextBox()
        Me.Lah2 = New System.Windows.Forms.Label()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.Lah11 = New System.Windows.Forms.Label()
        Me.H1_Dam = New System.Windows.Forms.TextBox()
        Me.Lah1 = New System.Windows.Forms.Label()
        Me.Label53 = New System.Windows.Forms.Label()
        Me.Label52 = New System.Windows.Forms.Label()
        Me.Label49 = New System.Windows.Forms.Label()
        Me.B_Dam = New System.Windows.Forms.TextBox()
        Me.B1_Dam = New System.Windows.Forms.TextBox()
        Me.Label50 = New System.Windows.Forms.Label()
        Me.Hai_ben_san = New System.Windows.Forms.RadioButton()
        Me.Mot_ben_san = New System.Windows.Forms.RadioButton()
        Me.Khong_san = New System.Windows.Forms.RadioButton()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label17 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.so_luong_dam = New System.Windows.Forms.TextBox()
        Me.Check_thep6 = New System.Windows.Forms.CheckBox()
        Me.fa66 = New System.Windows.Forms.ComboBox()
        Me.la66 = New System.Windows.Forms.Label()
        Me.fa6 = New System.Windows.Forms.ComboBox()
        Me.la6 = New System.Windows.Forms.Label()
        Me.fa77 = New System.Windows.Forms.TextBox()
        Me.la777 = New System.Windows.Forms.Label()
        Me.fa7 = New System.Windows.Forms.ComboBox()
        Me.la7 = New System.Windows.Forms.Label()
        Me.la77 = New System.Windows.Forms.Label()
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.Pic34 = New System.Windows.Forms.PictureBox()
        Me.Pic334 = New System.Windows.Forms.PictureBox()
        Me.Pic33 = New System.Windows.Forms.PictureBox()
        Me.Pic3 = New System.Windows.Forms.PictureBox()
        Me.Pic234 = New System.Windows.Forms.PictureBox()
        Me.Pic24 = New System.Windows.Forms.PictureBox()
        Me.Pic23 = New System.Windows.Forms.PictureBox()
        Me.Pic2 = New System.Windows.Forms.PictureBox()
        Me.Pic1 = New System.Windows.Forms.PictureBox()
        Me.Pic14 = New System.Windows.Forms.PictureBox()
        Me.pic13 = New System.Windows.Forms.PictureBox()
        Me.pic134 = New System.Windows.Forms.PictureBox()
        Me.Button9 = New System.Windows.Forms.Button()
        Me.Button8 = New System.Windows.Forms.Button()
        Me.Button7 = New System.Windows.Forms.Button()
        Me.btnVe = New System.Windows.Forms.Button()
        Me.tongcheck = New System.Windows.Forms.TextBox()
        Me.LinkLabel111 = New System.Windows.Forms.LinkLabel()
        Me.GroupBox6 = New System.Windows.Forms.GroupBox()
        Me.pic_vallaVan = New System.Windows.Forms.PictureBox()
        Me.pic_youtube = New System.Windows.Forms.PictureBox()
        Me.pic_zalo = New System.Windows.Forms.PictureBox()
        Me.Pic_facebook = New System.Windows.Forms.PictureBox()
        Me.Panel1.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.GroupBox12.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        CType(Me.Pic34, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Pic334, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Pic33, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Pic3, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Pic234, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Pic24, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Pic23, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Pic2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Pic1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Pic14, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.pic13, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.pic134, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox6.SuspendLayout()
        CType(Me.pic_vallaVan, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.pic_youtube, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.pic_zalo, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Pic_facebook, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'Label46
        '
        Me.Label46.AutoSize = True
        Me.Label46.ForeColor = System.Drawing.Color.White
        Me.Label46.Location = New System.Drawing.Point(18, 55)
        Me.Label46.Name = "Label46"
        Me.Label46.Size = New System.Drawing.Size(52, 13)
        Me.Label46.TabIndex = 105
        Me.Label46.Text = "Tên dầm:"
        '
        'Ten_Dam
        '
        Me.Ten_Dam.Location = New System.Drawing.Point(169, 51)
        Me.Ten_Dam.Name = "Ten_Dam"
        Me.Ten_Dam.Size = New System.Drawing.Size(146, 20)
        Me.Ten_Dam.TabIndex = 104
        Me.Ten_Dam.Text = "D2-1"
        '
        'Panel1
        '
        Me.Panel1.BackColor = System.Drawing.Color.FromArgb(CType(CType(33, Byte), Integer), CType(CType(40, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.Panel1.Controls.Add(Me.Label24)
        Me.Panel1.Controls.Add(Me.btnThuNho)
        Me.Panel1.Controls.Add(Me.btnDong)
        Me.Panel1.Location = New System.Drawing.Point(12, 12)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(865, 30)
        Me.Panel1.TabIndex = 106
        '
        'Label24
        '
        Me.Label24.AutoSize = True
        Me.Label24.ForeColor = System.Drawing.Color.White
        Me.Label24.Location = New System.Drawing.Point(4, 7)
        Me.Label24.Name = "Label24"
        Me.Label24.Size = New System.Drawing.Size(179, 13)
        Me.Label24.TabIndex = 39
        Me.Label24.Text = "Vẽ và thống kê thép Dầm mặt cắt ..."
        '
        'btnThuNho
        '
        Me.btnThuNho.BackColor = System.Drawing.Color.DarkGreen
        Me.btnThuNho.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnThuNho.ForeColor = System.Drawing.Color.Olive
        Me.btnThuNho.Location = New System.Drawing.Point(792, 3)
        Me.btnThuNho.Name = "btnThuNho"
        Me.btnThuNho.Size = New System.Drawing.Size(30, 25)
        Me.btnThuNho.TabIndex = 38
        Me.btnThuNho.Text = "-"
        Me.btnThuNho.UseVisualStyleBackColor = False
        '
        'btnDong
        '
        Me.btnDong.BackColor = System.Drawing.Color.Maroon
        Me.btnDong.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnDong.ForeColor = System.Drawing.Color.Olive
        Me.btnDong.Location = New System.Drawing.Point(827, 3)
        Me.btnDong.Name = "btnDong"
        Me.btnDong.Size = New System.Drawing.Size(30, 25)
        Me.btnDong.TabIndex = 37
        Me.btnDong.Text = "x"
        Me.btnDong.UseVisualStyleBackColor = False
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.Check_thep4)
        Me.GroupBox2.Controls.Add(Me.Check_thep3)
        Me.GroupBox2.Controls.Add(Me.fa555)
        Me.GroupBox2.Controls.Add(Me.fa44)
        Me.GroupBox2.Controls.Add(Me.La44)
        Me.GroupBox2.Controls.Add(Me.fa33)
        Me.GroupBox2.Controls.Add(Me.la33)
        Me.GroupBox2.Controls.Add(Me.fa11)
        Me.GroupBox2.Controls.Add(Me.Label7)
        Me.GroupBox2.Controls.Add(Me.fa22)
        Me.GroupBox2.Controls.Add(Me.Label8)
        Me.GroupBox2.Controls.Add(Me.fa55)
        Me.GroupBox2.Controls.Add(Me.Label27)
        Me.GroupBox2.Controls.Add(Me.fa5)
        Me.GroupBox2.Controls.Add(Me.Label28)
        Me.GroupBox2.Controls.Add(Me.Label29)
        Me.GroupBox2.Controls.Add(Me.fa4)
        Me.GroupBox2.Controls.Add(Me.La4)
        Me.GroupBox2.Controls.Add(Me.fa3)
        Me.GroupBox2.Controls.Add(Me.La3)
        Me.GroupBox2.Controls.Add(Me.fa1)
        Me.GroupBox2.Controls.Add(Me.Label73)
        Me.GroupBox2.Controls.Add(Me.fa2)
        Me.GroupBox2.Controls.Add(Me.Label66)
        Me.GroupBox2.ForeColor = System.Drawing.Color.White
        Me.GroupBox2.Location = New System.Drawing.Point(12, 345)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(303, 165)
        Me.GroupBox2.TabIndex = 113
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Thông số thép"
        '
        'Check_thep4
        '
        Me.Check_thep4.AutoSize = True
        Me.Check_thep4.Checked = True
        Me.Check_thep4.CheckState = System.Windows.Forms.CheckState.Checked
        Me.Check_thep4.ForeColor = System.Drawing.Color.PaleGreen
        Me.Check_thep4.Location = New System.Drawing.Point(222, 108)
        Me.Check_thep4.Name = "Check_thep4"
        Me.Check_thep4.Size = New System.Drawing.Size(75, 17)
        Me.Check_thep4.TabIndex = 115
        Me.Check_thep4.Text = "Có/Không"
        Me.Check_thep4.UseVisualStyleBackColor = True
        '
        'Check_thep3
        '
        Me.Check_thep3.AutoSize = True
        Me.Check_thep3.Checked = True
        Me.Check_thep3.CheckState = System.Windows.Forms.CheckState.Checked
        Me.Check_thep3.ForeColor = System.Drawing.Color.PaleGreen
        Me.Check_thep3.Location = New System.Drawing.Point(222, 82)
        Me.Check_thep3.Name = "Check_thep3"
        Me.Check_thep3.Size = New System.Drawing.Size(75, 17)
        Me.Check_thep3.TabIndex = 114
        Me.Check_thep3.Text = "Có/Không"
        Me.Check_thep3.UseVisualStyleBackColor = True
        '
        'fa555
        '
        Me.fa555.Location = New System.Drawing.Point(222, 134)
        Me.fa555.Name = "fa555"
        Me.fa555.Size = New System.Drawing.Size(38, 20)
        Me.fa555.TabIndex = 89
        Me.fa555.Text = "200"
        '
        'fa44
        '
        Me.fa44.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.fa44.FormattingEnabled = True
        Me.fa44.Items.AddRange(New Object() {"12", "14", "16", "18", "20", "22", "25", "28", "32"})
        Me.fa44.Location = New System.Drawing.Point(179, 106)
        Me.fa44.Name = "fa44"
        Me.fa44.Size = New System.Drawing.Size(37, 21)
        Me.fa44.TabIndex = 87
        Me.fa44.Text = "18"
        '
        'La44
        '
        Me.La44.AutoSize = True
        Me.La44.Font = New System.Drawing.Font("Symbol", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(2, Byte))
        Me.La44.Location = New System.Drawing.Point(153, 106)
        Me.La44.Name = "La44"
        Me.La44.Size = New System.Drawing.Size(18, 19)
        Me.La44.TabIndex = 88
        Me.La44.Text = "f"
        '
        'fa33
        '
        Me.fa33.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.fa33.FormattingEnabled = True
        Me.fa33.Items.AddRange(New Object() {"12", "14", "16", "18", "20", "22", "25", "28", "32"})
        Me.fa33.Location = New System.Drawing.Point(179, 79)
        Me.fa33.Name = "fa33"
        Me.fa33.Size = New System.Drawing.Size(37, 21)
        Me.fa33.TabIndex = 85
        Me.fa33.Text = "18"
        '
        'la33
        '
        Me.la33.AutoSize = True
        Me.la33.Font = New System.Drawing.Font("Symbol", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(2, Byte))
        Me.la33.Location = New System.Drawing.Point(153, 79)
        Me.la33.Name = "la33"
        Me.la33.Size = New System.Drawing.Size(18, 19)
        Me.la33.TabIndex = 86
        Me.la33.Text = "f"
        '
        'fa11
        '
        Me.fa11.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.fa11.FormattingEnabled = True
        Me.fa11.Items.AddRange(New Object() {"12", "14", "16", "18", "20", "22", "25", "28", "32"})
        Me.fa11.Location = New System.Drawing.Point(179, 25)
        Me.fa11.Name = "fa11"
        Me.fa11.Size = New System.Drawing.Size(37, 21)
        Me.fa11.TabIndex = 81
        Me.fa11.Text = "20"
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Font = New System.Drawing.Font("Symbol", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(2, Byte))
        Me.Label7.Location = New System.Drawing.Point(153, 25)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(18, 19)
        Me.Label7.TabIndex = 83
        Me.Label7.Text = "f"
        '
        'fa22
        '
        Me.fa22.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.fa22.FormattingEnabled = True
        Me.fa22.Items.AddRange(New Object() {"12", "14", "16", "18", "20", "22", "25", "28", "32"})
        Me.fa22.Location = New System.Drawing.Point(179, 52)
        Me.fa22.Name = "fa22"
        Me.fa22.Size = New System.Drawing.Size(37, 21)
        Me.fa22.TabIndex = 82
        Me.fa22.Text = "20"
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Font = New System.Drawing.Font("Symbol", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(2, Byte))
        Me.Label8.Location = New System.Drawing.Point(153, 52)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(18, 19)
        Me.Label8.TabIndex = 84
        Me.Label8.Text = "f"
        '
        'fa55
        '
        Me.fa55.Location = New System.Drawing.Point(178, 134)
        Me.fa55.Name = "fa55"
        Me.fa55.Size = New System.Drawing.Size(38, 20)
        Me.fa55.TabIndex = 77
        Me.fa55.Text = "150"
        '
        'Label27
        '
        Me.Label27.AutoSize = True
        Me.Label27.Location = New System.Drawing.Point(157, 137)
        Me.Label27.Name = "Label27"
        Me.Label27.Size = New System.Drawing.Size(13, 13)
        Me.Label27.TabIndex = 80
        Me.Label27.Text = "a"
        '
        'fa5
        '
        Me.fa5.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.fa5.FormattingEnabled = True
        Me.fa5.Items.AddRange(New Object() {"6", "8", "10", "12"})
        Me.fa5.Location = New System.Drawing.Point(107, 133)
        Me.fa5.Name = "fa5"
        Me.fa5.Size = New System.Drawing.Size(37, 21)
        Me.fa5.TabIndex = 76
        Me.fa5.Text = "6"
        '
        'Label28
        '
        Me.Label28.AutoSize = True
        Me.Label28.Location = New System.Drawing.Point(10, 137)
        Me.Label28.Name = "Label28"
        Me.Label28.Size = New System.Drawing.Size(59, 13)
        Me.Label28.TabIndex = 78
        Me.Label28.Text = "- Thép đai:"
        '
        'Label29
        '
        Me.Label29.AutoSize = True
        Me.Label29.Font = New System.Drawing.Font("Symbol", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(2, Byte))
        Me.Label29.Location = New System.Drawing.Point(85, 133)
        Me.Label29.Name = "Label29"
        Me.Label29.Size = New System.Drawing.Size(18, 19)
        Me.Label29.TabIndex = 79
        Me.Label29.Text = "f"
        '
        'fa4
        '
        Me.fa4.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.fa4.FormattingEnabled = True
        Me.fa4.Items.AddRange(New Object() {"2", "3", "4"})
        Me.fa4.Location = New System.Drawing.Point(107, 106)
        Me.fa4.Name = "fa4"
        Me.fa4.Size = New System.Drawing.Size(37, 21)
        Me.fa4.TabIndex = 70
        Me.fa4.Text = "2"
        '
        'La4
        '
        Me.La4.AutoSize = True
        Me.La4.Location = New System.Drawing.Point(10, 110)
        Me.La4.Name = "La4"
        Me.La4.Size = New System.Drawing.Size(72, 13)
        Me.La4.TabIndex = 72
        Me.La4.Text = "- Lớp Fa số 4:"
        '
        'fa3
        '
        Me.fa3.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.fa3.FormattingEnabled = True
        Me.fa3.Items.AddRange(New Object() {"2", "3", "4"})
        Me.fa3.Location = New System.Drawing.Point(107, 79)
        Me.fa3.Name = "fa3"
        Me.fa3.Size = New System.Drawing.Size(37, 21)
        Me.fa3.TabIndex = 64
        Me.fa3.Text = "2"
        '
        'La3
        '
        Me.La3.AutoSize = True
        Me.La3.Location = New System.Drawing.Point(10, 83)
        Me.La3.Name = "La3"
        Me.La3.Size = New System.Drawing.Size(72, 13)
        Me.La3.TabIndex = 66
        Me.La3.Text = "- Lớp Fa số 3:"
        '
        'fa1
        '
        Me.fa1.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.fa1.FormattingEnabled = True
        Me.fa1.Items.AddRange(New Object() {"2", "3", "4"})
        Me.fa1.Location = New System.Drawing.Point(107, 25)
        Me.fa1.Name = "fa1"
        Me.fa1.Size = New System.Drawing.Size(37, 21)
        Me.fa1.TabIndex = 0
        Me.fa1.Text = "3"
        '
        'Label73
        '
        Me.Label73.AutoSize = True
        Me.Label73.Location = New System.Drawing.Point(10, 29)
        Me.Label73.Name = "Label73"
        Me.Label73.Size = New System.Drawing.Size(72, 13)
        Me.Label73.TabIndex = 52
        Me.Label73.Text = "- Lớp Fa số 1:"
        '
        'fa2
        '
        Me.fa2.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.fa2.FormattingEnabled = True
        Me.fa2.Items.AddRange(New Object() {"2", "3", "4"})
        Me.fa2.Location = New System.Drawing.Point(107, 52)
        Me.fa2.Name = "fa2"
        Me.fa2.Size = New System.Drawing.Size(37, 21)
        Me.fa2.TabIndex = 1
        Me.fa2.Text = "3"
        '
        'Label66
        '
        Me.Label66.AutoSize = True
        Me.Label66.Location = New System.Drawing.Point(10, 56)
        Me.Label66.Name = "Label66"
        Me.Label66.Size = New System.Drawing.Size(72, 13)
        Me.Label66.TabIndex = 57
        Me.Label66.Text = "- Lớp Fa số 2:"
        '
        'GroupBox12
        '
        Me.GroupBox12.Controls.Add(Me.Label4)
        Me.GroupBox12.Controls.Add(Me.btn_lay_KT)
        Me.GroupBox12.Controls.Add(Me.Label15)
        Me.GroupBox12.Controls.Add(Me.Lahss)
        Me.GroupBox12.Controls.Add(Me.Hs_Dam)
        Me.GroupBox12.Controls.Add(Me.Lahs)
        Me.GroupBox12.Controls.Add(Me.Label11)
        Me.GroupBox12.Controls.Add(Me.betongbaove_Dam)
        Me.GroupBox12.Controls.Add(Me.H_Dam)
        Me.GroupBox12.Controls.Add(Me.Label12)
        Me.GroupBox12.Controls.Add(Me.Label16)
        Me.GroupBox12.Controls.Add(Me.Lah22)
        Me.GroupBox12.Controls.Add(Me.H2_Dam)
        Me.GroupBox12.Controls.Add(Me.L_Dam)
        Me.GroupBox12.Controls.Add(Me.Lah2)
        Me.GroupBox12.Controls.Add(Me.Label10)
        Me.GroupBox12.Controls.Add(Me.Lah11)
        Me.GroupBox12.Controls.Add(Me.H1_Dam)
        Me.GroupBox12.Controls.Add(Me.Lah1)
        Me.GroupBox12.Controls.Add(Me.Label53)
        Me.GroupBox12.Controls.Add(Me.Label52)
        Me.GroupBox12.Controls.Add(Me.Label49)
        Me.GroupBox12.Controls.Add(Me.B_Dam)
        Me.GroupBox12.Controls.Add(Me.B1_Dam)
        Me.GroupBox12.Controls.Add(Me.Label50)
        Me.GroupBox12.ForeColor = System.Drawing.Color.White
        Me.GroupBox12.Location = New System.Drawing.Point(12, 103)
        Me.GroupBox12.Name = "GroupBox12"
        Me.GroupBox12.Size = New System.Drawing.Size(303, 236)
        Me.GroupBox12.TabIndex = 112
        Me.GroupBox12.TabStop = False
        Me.GroupBox12.Text = "Thông số kích thước"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(255, 21)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(29, 13)
        Me.Label4.TabIndex = 111
        Me.Label4.Text = "(mm)"
        '
        'btn_lay_KT
        '
        Me.btn_lay_KT.BackColor = System.Drawing.Color.FromArgb(CType(CType(33, Byte), Integer), CType(CType(40, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.btn_lay_KT.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btn_lay_KT.ForeColor = System.Drawing.Color.White
        Me.btn_lay_KT.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btn_lay_KT.Location = New System.Drawing.Point(205, 17)
        Me.btn_lay_KT.Name = "btn_lay_KT"
        Me.btn_lay_KT.Size = New System.Drawing.Size(36, 25)
        Me.btn_lay_KT.TabIndex = 110
        Me.btn_lay_KT.Text = "..."
        Me.btn_lay_KT.UseVisualStyleBackColor = False
        '
        'Label15
        '
        Me.Label15.AutoSize = True
        Me.Label15.Location = New System.Drawing.Point(255, 205)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New System.Drawing.Size(29, 13)
        Me.Label15.TabIndex = 53
        Me.Label15.Text = "(mm)"
        '
        'Lahss
        '
        Me.Lahss.AutoSize = True
        Me.Lahss.Location = New System.Drawing.Point(255, 127)
        Me.Lahss.Name = "Lahss"
        Me.Lahss.Size = New System.Drawing.Size(29, 13)
        Me.Lahss.TabIndex = 47
        Me.Lahss.Text = "(mm)"
        '
        'Hs_Dam
        '
        Me.Hs_Dam.Location = New System.Drawing.Point(157, 124)
        Me.Hs_Dam.Name = "Hs_Dam"
        Me.Hs_Dam.Size = New System.Drawing.Size(84, 20)
        Me.Hs_Dam.TabIndex = 3
        Me.Hs_Dam.Text = "120"
        '
        'Lahs
        '
        Me.Lahs.AutoSize = True
        Me.Lahs.Location = New System.Drawing.Point(5, 126)
        Me.Lahs.Name = "Lahs"
        Me.Lahs.Size = New System.Drawing.Size(99, 13)
        Me.Lahs.TabIndex = 46
        Me.Lahs.Text = "- Chiều dày sàn Hs:"
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.Location = New System.Drawing.Point(255, 101)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(29, 13)
        Me.Label11.TabIndex = 44
        Me.Label11.Text = "(mm)"
        '
        'betongbaove_Dam
        '
        Me.betongbaove_Dam.Location = New System.Drawing.Point(157, 202)
        Me.betongbaove_Dam.Name = "betongbaove_Dam"
        Me.betongbaove_Dam.Size = New System.Drawing.Size(84, 20)
        Me.betongbaove_Dam.TabIndex = 51
        Me.betongbaove_Dam.Text = "25"
        '
        'H_Dam
        '
        Me.H_Dam.Location = New System.Drawing.Point(157, 98)
        Me.H_Dam.Name = "H_Dam"
        Me.H_Dam.Size = New System.Drawing.Size(84, 20)
        Me.H_Dam.TabIndex = 2
        Me.H_Dam.Text = "400"
        '
        'Label12
        '
        Me.Label12.AutoSize = True
        Me.Label12.Location = New System.Drawing.Point(5, 100)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(98, 13)
        Me.Label12.TabIndex = 43
        Me.Label12.Text = "- Chiều cao dầm H:"
        '
        'Label16
        '
        Me.Label16.AutoSize = True
        Me.Label16.Location = New System.Drawing.Point(5, 204)
        Me.Label16.Name = "Label16"
        Me.Label16.Size = New System.Drawing.Size(109, 13)
        Me.Label16.TabIndex = 52
        Me.Label16.Text = "- Lớp bê tông bảo vệ:"
        '
        'Lah22
        '
        Me.Lah22.AutoSize = True
        Me.Lah22.Location = New System.Drawing.Point(255, 179)
        Me.Lah22.Name = "Lah22"
        Me.Lah22.Size = New System.Drawing.Size(29, 13)
        Me.Lah22.TabIndex = 35
        Me.Lah22.Text = "(mm)"
        '
        'H2_Dam
        '
        Me.H2_Dam.Location = New System.Drawing.Point(157, 176)
        Me.H2_Dam.Name = "H2_Dam"
        Me.H2_Dam.Size = New System.Drawing.Size(84, 20)
        Me.H2_Dam.TabIndex = 6
        Me.H2_Dam.Text = "0"
        '
        'L_Dam
        '
        Me.L_Dam.Location = New System.Drawing.Point(157, 20)
        Me.L_Dam.Name = "L_Dam"
        Me.L_Dam.Size = New System.Drawing.Size(42, 20)
        Me.L_Dam.TabIndex = 48
        Me.L_Dam.Text = "3900"
        '
        'Lah2
        '
        Me.Lah2.AutoSize = True
        Me.Lah2.Location = New System.Drawing.Point(5, 178)
        Me.Lah2.Name = "Lah2"
        Me.Lah2.Size = New System.Drawing.Size(86, 13)
        Me.Lah2.TabIndex = 34
        Me.Lah2.Text = "- Kích thước H2:"
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Location = New System.Drawing.Point(5, 22)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(92, 13)
        Me.Label10.TabIndex = 49
        Me.Label10.Text = "- Chiều dài dầm L:"
        '
        'Lah11
        '
        Me.Lah11.AutoSize = True
        Me.Lah11.Location = New System.Drawing.Point(255, 153)
        Me.Lah11.Name = "Lah11"
        Me.Lah11.Size = New System.Drawing.Size(29, 13)
        Me.Lah11.TabIndex = 32
        Me.Lah11.Text = "(mm)"
        '
        'H1_Dam
        '
        Me.H1_Dam.Location = New System.Drawing.Point(157, 150)
        Me.H1_Dam.Name = "H1_Dam"
        Me.H1_Dam.Size = New System.Drawing.Size(84, 20)
        Me.H1_Dam.TabIndex = 5
        Me.H1_Dam.Text = "0"
        '
        'Lah1
        '
        Me.Lah1.AutoSize = True
        Me.Lah1.Location = New System.Drawing.Point(4, 152)
        Me.Lah1.Name = "Lah1"
        Me.Lah1.Size = New System.Drawing.Size(86, 13)
        Me.Lah1.TabIndex = 31
        Me.Lah1.Text = "- Kích thước H1:"
        '
        'Label53
        '
        Me.Label53.AutoSize = True
        Me.Label53.Location = New System.Drawing.Point(255, 49)
        Me.Label53.Name = "Label53"
        Me.Label53.Size = New System.Drawing.Size(29, 13)
        Me.Label53.TabIndex = 19
        Me.Label53.Text = "(mm)"
        '
        'Label52
        '
        Me.Label52.AutoSize = True
        Me.Label52.Location = New System.Drawing.Point(255, 75)
        Me.Label52.Name = "Label52"
        Me.Label52.Size = New System.Drawing.Size(29, 13)
        Me.Label52.TabIndex = 18
        Me.Label52.Text = "(mm)"
        '
        'Label49
        '
        Me.Label49.AutoSize = True
        Me.Label49.Location = New System.Drawing.Point(5, 48)
        Me.Label49.Name = "Label49"
        Me.Label49.Size = New System.Drawing.Size(86, 13)
        Me.Label49.TabIndex = 12
        Me.Label49.Text = "- Bề rộng dầm B:"
        '
        'B_Dam
        '
        Me.B_Dam.Location = New System.Drawing.Point(157, 46)
        Me.B_Dam.Name = "B_Dam"
        Me.B_Dam.Size = New System.Drawing.Size(84, 20)
        Me.B_Dam.TabIndex = 0
        Me.B_Dam.Text = "220"
        '
        'B1_Dam
        '
        Me.B1_Dam.Location = New System.Drawing.Point(157, 72)
        Me.B1_Dam.Name = "B1_Dam"
        Me.B1_Dam.Size = New System.Drawing.Size(84, 20)
        Me.B1_Dam.TabIndex = 1
        Me.B1_Dam.Text = "110"
        '
        'Label50
        '
        Me.Label50.AutoSize = True
        Me.Label50.Location = New System.Drawing.Point(5, 74)
        Me.Label50.Name = "Label50"
        Me.Label50.Size = New System.Drawing.Size(113, 13)
        Me.Label50.TabIndex = 14
        Me.Label50.Text = "- Khoảng lệch trục B1:"
        '
        'Hai_ben_san
        '
        Me.Hai_ben_san.AutoSize = True
        Me.Hai_ben_san.Checked = True
        Me.Hai_ben_san.ForeColor = System.Drawing.Color.PaleGreen
        Me.Hai_ben_san.Location = New System.Drawing.Point(21, 17)
        Me.Hai_ben_san.Name = "Hai_ben_san"
        Me.Hai_ben_san.Size = New System.Drawing.Size(82, 17)
        Me.Hai_ben_san.TabIndex = 114
        Me.Hai_ben_san.TabStop = True
        Me.Hai_ben_san.Text = "Dầm có sàn"
        Me.Hai_ben_san.UseVisualStyleBackColor = True
        '
        'Mot_ben_san
        '
        Me.Mot_ben_san.AutoSize = True
        Me.Mot_ben_san.ForeColor = System.Drawing.Color.PaleGreen
        Me.Mot_ben_san.Location = New System.Drawing.Point(133, 17)
        Me.Mot_ben_san.Name = "Mot_ben_san"
        Me.Mot_ben_san.Size = New System.Drawing.Size(97, 17)
        Me.Mot_ben_san.TabIndex = 115
        Me.Mot_ben_san.Text = "Dầm 1 bên sàn"
        Me.Mot_ben_san.UseVisualStyleBackColor = True
        '
        'Khong_san
        '
        Me.Khong_san.AutoSize = True
        Me.Khong_san.ForeColor = System.Drawing.Color.PaleGreen
        Me.Khong_san.Location = New System.Drawing.Point(255, 17)
        Me.Khong_san.Name = "Khong_san"
        Me.Khong_san.Size = New System.Drawing.Size(100, 17)
        Me.Khong_san.TabIndex = 116
        Me.Khong_san.Text = "Dầm không sàn"
        Me.Khong_san.UseVisualStyleBackColor = True
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.Hai_ben_san)
        Me.GroupBox1.Controls.Add(Me.Khong_san)
        Me.GroupBox1.Controls.Add(Me.Mot_ben_san)
        Me.GroupBox1.ForeColor = System.Drawing.Color.White
        Me.GroupBox1.Location = New System.Drawing.Point(321, 408)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(374, 44)
        Me.GroupBox1.TabIndex = 117
        Me.GroupBox1.TabStop = False
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(956, 371)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(43, 13)
        Me.Label1.TabIndex = 119
        Me.Label1.Text = "321; 51"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(956, 417)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(49, 13)
        Me.Label2.TabIndex = 120
        Me.Label2.Text = "374; 326"
        '
        'Label17
        '
        Me.Label17.AutoSize = True
        Me.Label17.Location = New System.Drawing.Point(956, 345)
        Me.Label17.Name = "Label17"
        Me.Label17.Size = New System.Drawing.Size(29, 13)
        Me.Label17.TabIndex = 121
        Me.Label17.Text = "Vị trí"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.ForeColor = System.Drawing.Color.White
        Me.Label3.Location = New System.Drawing.Point(18, 81)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(75, 13)
        Me.Label3.TabIndex = 134
        Me.Label3.Text = "Số lượng dầm:"
        '
        'so_luong_dam
        '
        Me.so_luong_dam.Location = New System.Drawing.Point(169, 77)
        Me.so_luong_dam.Name = "so_luong_dam"
        Me.so_luong_dam.Size = New System.Drawing.Size(146, 20)
        Me.so_luong_dam.TabIndex = 133
        Me.so_luong_dam.Text = "5"
        '
        'Check_thep6
        '
        Me.Check_thep6.AutoSize = True
        Me.Check_thep6.Checked = True
        Me.Check_thep6.CheckState = System.Windows.Forms.CheckState.Checked
        Me.Check_thep6.ForeColor = System.Drawing.Color.PaleGreen
        Me.Check_thep6.Location = New System.Drawing.Point(221, 25)
        Me.Check_thep6.Name = "Check_thep6"
        Me.Check_thep6.Size = New System.Drawing.Size(75, 17)
        Me.Check_thep6.TabIndex = 120
        Me.Check_thep6.Text = "Có/Không"
        Me.Check_thep6.UseVisualStyleBackColor = True
        '
        'fa66
        '
        Me.fa66.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.fa66.FormattingEnabled = True
        Me.fa66.Items.AddRange(New Object() {"12", "14", "16", "18", "20", "22", "25", "28", "32"})
        Me.fa66.Location = New System.Drawing.Point(178, 23)
        Me.fa66.Name = "fa66"
        Me.fa66.Size = New System.Drawing.Size(37, 21)
        Me.fa66.TabIndex = 118
        Me.fa66.Text = "16"
        '
        'la66
        '
        Me.la66.AutoSize = True
        Me.la66.Font = New System.Drawing.Font("Symbol", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(2, Byte))
        Me.la66.Location = New System.Drawing.Point(152, 23)
        Me.la66.Name = "la66"
        Me.la66.Size = New System.Drawing.Size(18, 19)
        Me.la66.TabIndex = 119
        Me.la66.Text = "f"
        '
        'fa6
        '
        Me.fa6.Enabled = False
        Me.fa6.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.fa6.FormattingEnabled = True
        Me.fa6.Items.AddRange(New Object() {"2", "3", "4"})
        Me.fa6.Location = New System.Drawing.Point(106, 23)
        Me.fa6.Name = "fa6"
        Me.fa6.Size = New System.Drawing.Size(37, 21)
        Me.fa6.TabIndex = 116
        Me.fa6.Text = "2"
        '
        'la6
        '
        Me.la6.AutoSize = True
        Me.la6.Location = New System.Drawing.Point(9, 27)
        Me.la6.Name = "la6"
        Me.la6.Size = New System.Drawing.Size(91, 13)
        Me.la6.TabIndex = 117
        Me.la6.Text = "- Fa Chống phình:"
        '
        'fa77
        '
        Me.fa77.Location = New System.Drawing.Point(177, 53)
        Me.fa77.Name = "fa77"
        Me.fa77.Size = New System.Drawing.Size(38, 20)
        Me.fa77.TabIndex = 122
        Me.fa77.Text = "400"
        '
        'la777
        '
        Me.la777.AutoSize = True
        Me.la777.Location = New System.Drawing.Point(156, 56)
        Me.la777.Name = "la777"
        Me.la777.Size = New System.Drawing.Size(13, 13)
        Me.la777.TabIndex = 125
        Me.la777.Text = "a"
        '
        'fa7
        '
        Me.fa7.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.fa7.FormattingEnabled = True
        Me.fa7.Items.AddRange(New Object() {"6", "8", "10", "12"})
        Me.fa7.Location = New System.Drawing.Point(106, 52)
        Me.fa7.Name = "fa7"
        Me.fa7.Size = New System.Drawing.Size(37, 21)
        Me.fa7.TabIndex = 121
        Me.fa7.Text = "6"
        '
        'la7
        '
        Me.la7.AutoSize = True
        Me.la7.Location = New System.Drawing.Point(9, 56)
        Me.la7.Name = "la7"
        Me.la7.Size = New System.Drawing.Size(59, 13)
        Me.la7.TabIndex = 123
        Me.la7.Text = "- Thép đai:"
        '
        'la77
        '
        Me.la77.AutoSize = True
        Me.la77.Font = New System.Drawing.Font("Symbol", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(2, Byte))
        Me.la77.Location = New System.Drawing.Point(84, 52)
        Me.la77.Name = "la77"
        Me.la77.Size = New System.Drawing.Size(18, 19)
        Me.la77.TabIndex = 124
        Me.la77.Text = "f"
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.fa6)
        Me.GroupBox3.Controls.Add(Me.fa77)
        Me.GroupBox3.Controls.Add(Me.la6)
        Me.GroupBox3.Controls.Add(Me.la66)
        Me.GroupBox3.Controls.Add(Me.la777)
        Me.GroupBox3.Controls.Add(Me.fa66)
        Me.GroupBox3.Controls.Add(Me.Check_thep6)
        Me.GroupBox3.Controls.Add(Me.fa7)
        Me.GroupBox3.Controls.Add(Me.la77)
        Me.GroupBox3.Controls.Add(Me.la7)
        Me.GroupBox3.ForeColor = System.Drawing.Color.White
        Me.GroupBox3.Location = New System.Drawing.Point(13, 517)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(302, 86)
        Me.GroupBox3.TabIndex = 135
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "Thép tăng cường"
        '
        'Pic34
        '
        Me.Pic34.Image = CType(resources.GetObject("Pic34.Image"), System.Drawing.Image)
        Me.Pic34.Location = New System.Drawing.Point(321, 51)
        Me.Pic34.Name = "Pic34"
        Me.Pic34.Size = New System.Drawing.Size(374, 326)
        Me.Pic34.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.Pic34.TabIndex = 132
        Me.Pic34.TabStop = False
        '
        'Pic334
        '
        Me.Pic334.Image = CType(resources.GetObject("Pic334.Image"), System.Drawing.Image)
        Me.Pic334.Location = New System.Drawing.Point(321, 51)
        Me.Pic334.Name = "Pic334"
        Me.Pic334.Size = New System.Drawing.Size(374, 326)
        Me.Pic334.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.Pic334.TabIndex = 131
        Me.Pic334.TabStop = False
        '
        'Pic33
        '
        Me.Pic33.Image = CType(resources.GetObject("Pic33.Image"), System.Drawing.Image)
        Me.Pic33.Location = New System.Drawing.Point(321, 51)
        Me.Pic33.Name = "Pic33"
        Me.Pic33.Size = New System.Drawing.Size(374, 326)
        Me.Pic33.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.Pic33.TabIndex = 130
        Me.Pic33.TabStop = False
        '
        'Pic3
        '
        Me.Pic3.Image = CType(resources.GetObject("Pic3.Image"), System.Drawing.Image)
        Me.Pic3.Location = New System.Drawing.Point(321, 51)
        Me.Pic3.Name = "Pic3"
        Me.Pic3.Size = New System.Drawing.Size(374, 326)
        Me.Pic3.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.Pic3.TabIndex = 129
        Me.Pic3.TabStop = False
        '
        'Pic234
        '
        Me.Pic234.Image = CType(resources.GetObject("Pic234.Image"), System.Drawing.Image)
        Me.Pic234.Location = New System.Drawing.Point(321, 51)
        Me.Pic234.Name = "Pic234"
        Me.Pic234.Size = New System.Drawing.Size(374, 326)
        Me.Pic234.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.Pic234.TabIndex = 128
        Me.Pic234.TabStop = False
        '
        'Pic24
        '
        Me.Pic24.Image = CType(resources.GetObject("Pic24.Image"), System.Drawing.Image)
        Me.Pic24.Location = New System.Drawing.Point(321, 51)
        Me.Pic24.Name = "Pic24"
        Me.Pic24.Size = New System.Drawing.Size(374, 326)
        Me.Pic24.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.Pic24.TabIndex = 127
        Me.Pic24.TabStop = False
        '
        'Pic23
        '
        Me.Pic23.Image = CType(resources.GetObject("Pic23.Image"), System.Drawing.Image)
        Me.Pic23.Location = New System.Drawing.Point(321, 51)
        Me.Pic23.Name = "Pic23"
        Me.Pic23.Size = New System.Drawing.Size(374, 326)
        Me.Pic23.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.Pic23.TabIndex = 126
        Me.Pic23.TabStop = False
        '
        'Pic2
        '
        Me.Pic2.Image = CType(resources.GetObject("Pic2.Image"), System.Drawing.Image)
        Me.Pic2.Location = New System.Drawing.Point(321, 51)
        Me.Pic2.Name = "Pic2"
        Me.Pic2.Size = New System.Drawing.Size(374, 326)
        Me.Pic2.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.Pic2.TabIndex = 125
        Me.Pic2.TabStop = False
        '
        'Pic1
        '
        Me.Pic1.Image = CType(resources.GetObject("Pic1.Image"), System.Drawing.Image)
        Me.Pic1.Location = New System.Drawing.Point(321, 51)
        Me.Pic1.Name = "Pic1"
        Me.Pic1.Size = New System.Drawing.Size(374, 326)
        Me.Pic1.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.Pic1.TabIndex = 124
        Me.Pic1.TabStop = False
        '
        'Pic14
        '
        Me.Pic14.Image = CType(resources.GetObject("Pic14.Image"), System.Drawing.Image)
        Me.Pic14.Location = New System.Drawing.Point(321, 51)
        Me.Pic14.Name = "Pic14"
        Me.Pic14.Size = New System.Drawing.Size(374, 326)
        Me.Pic14.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.Pic14.TabIndex = 123
        Me.Pic14.TabStop = False
        '
        'pic13
        '
        Me.pic13.Image = CType(resources.GetObject("pic13.Image"), System.Drawing.Image)
        Me.pic13.Location = New System.Drawing.Point(321, 51)
        Me.pic13.Name = "pic13"
        Me.pic13.Size = New System.Drawing.Size(374, 326)
        Me.pic13.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.pic13.TabIndex = 122
        Me.pic13.TabStop = False
        '
        'pic134
        '
        Me.pic134.Image = CType(resources.GetObject("pic134.Image"), System.Drawing.Image)
        Me.pic134.Location = New System.Drawing.Point(321, 51)
        Me.pic134.Name = "pic134"
        Me.pic134.Size = New System.Drawing.Size(374, 326)
        Me.pic134.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.pic134.TabIndex = 118
        Me.pic134.TabStop = False
        '
        'Button9
        '
        Me.Button9.BackColor = System.Drawing.Color.FromArgb(CType(CType(33, Byte), Integer), CType(CType(40, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.Button9.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Button9.ForeColor = System.Drawing.Color.White
        Me.Button9.Image = My.Resources.Resources.save
        Me.Button9.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.Button9.Location = New System.Drawing.Point(527, 470)
        Me.Button9.Name = "Button9"
        Me.Button9.Size = New System.Drawing.Size(118, 46)
        Me.Button9.TabIndex = 110
        Me.Button9.Text = "Save"
        Me.Button9.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.Button9.UseVisualStyleBackColor = False
        '
        'Button8
        '
        Me.Button8.BackColor = System.Drawing.Color.FromArgb(CType(CType(33, Byte), Integer), CType(CType(40, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.Button8.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Button8.ForeColor = System.Drawing.Color.White
        Me.Button8.Image = My.Resources.Resources.Open
        Me.Button8.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.Button8.Location = New System.Drawing.Point(373, 470)
        Me.Button8.Name = "Button8"
        Me.Button8.Size = New System.Drawing.Size(118, 46)
        Me.Button8.TabIndex = 109
        Me.Button8.Text = "Open"
        Me.Button8.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.Button8.UseVisualStyleBackColor = False
        '
        'Button7
        '
        Me.Button7.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Button7.ForeColor = System.Drawing.Color.White
        Me.Button7.Image = My.Resources.Resources.Autocad35
        Me.Button7.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.Button7.Location = New System.Drawing.Point(942, 544)
        Me.Button7.Name = "Button7"
        Me.Button7.Size = New System.Drawing.Size(118, 46)
        Me.Button7.TabIndex = 108
        Me.Button7.Text = "Xuất bảng thống kê"
        Me.Button7.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.Button7.UseVisualStyleBackColor = True
        '
        'btnVe
        '
        Me.btnVe.BackColor = System.Drawing.Color.FromArgb(CType(CType(33, Byte), Integer), CType(CType(40, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.btnVe.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnVe.ForeColor = System.Drawing.Color.White
        Me.btnVe.Image = My.Resources.Resources.dwg
        Me.btnVe.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnVe.Location = New System.Drawing.Point(373, 528)
        Me.btnVe.Name = "btnVe"
        Me.btnVe.Size = New System.Drawing.Size(272, 46)
        Me.btnVe.TabIndex = 107
        Me.btnVe.Text = "Xuất mặt cắt dầm, bảng thống kê"
        Me.btnVe.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.btnVe.UseVisualStyleBackColor = False
        '
        'tongcheck
        '
        Me.tongcheck.Location = New System.Drawing.Point(234, 644)
        Me.tongcheck.Name = "tongcheck"
        Me.tongcheck.Size = New System.Drawing.Size(63, 20)
        Me.tongcheck.TabIndex = 136
        '
        'LinkLabel111
        '
        Me.LinkLabel111.AutoSize = True
        Me.LinkLabel111.BackColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.LinkLabel111.DisabledLinkColor = System.Drawing.Color.Orange
        Me.LinkLabel111.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.2!, CType((System.Drawing.FontStyle.Bold Or System.Drawing.FontStyle.Italic), System.Drawing.FontStyle), System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LinkLabel111.ForeColor = System.Drawing.SystemColors.ActiveCaptionText
        Me.LinkLabel111.LinkColor = System.Drawing.Color.Yellow
        Me.LinkLabel111.Location = New System.Drawing.Point(388, 587)
        Me.LinkLabel111.Name = "LinkLabel111"
        Me.LinkLabel111.Size = New System.Drawing.Size(299, 17)
        Me.LinkLabel111.TabIndex = 137
        Me.LinkLabel111.TabStop = True
        Me.LinkLabel111.Text = "Link video hướng dẫn vẽ dầm mặt cắt ..."
        Me.LinkLabel111.VisitedLinkColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(0, Byte), Integer))
        '
        'GroupBox6
        '
        Me.GroupBox6.Controls.Add(Me.pic_vallaVan)
        Me.GroupBox6.Controls.Add(Me.pic_youtube)
        Me.GroupBox6.Controls.Add(Me.pic_zalo)
        Me.GroupBox6.Controls.Add(Me.Pic_facebook)
        Me.GroupBox6.ForeColor = System.Drawing.Color.White
        Me.GroupBox6.Location = New System.Drawing.Point(700, 46)
        Me.GroupBox6.Margin = New System.Windows.Forms.Padding(2)
        Me.GroupBox6.Name = "GroupBox6"
        Me.GroupBox6.Padding = New System.Windows.Forms.Padding(2)
        Me.GroupBox6.Size = New System.Drawing.Size(176, 331)
        Me.GroupBox6.TabIndex = 138
        Me.GroupBox6.TabStop = False
        Me.GroupBox6.Text = "Kết nối với vallaVan qua các kênh"
        '
        'pic_vallaVan
        '
        Me.pic_vallaVan.Image = My.Resources.Resources.Logo2
        Me.pic_vallaVan.Location = New System.Drawing.Point(9, 31)
        Me.pic_vallaVan.Margin = New System.Windows.Forms.Padding(2)
        Me.pic_vallaVan.Name = "pic_vallaVan"
        Me.pic_vallaVan.Size = New System.Drawing.Size(75, 81)
        Me.pic_vallaVan.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.pic_vallaVan.TabIndex = 97
        Me.pic_vallaVan.TabStop = False
        '
        'pic_youtube
        '
        Me.pic_youtube.Image = My.Resources.Resources.youtube1
        Me.pic_youtube.Location = New System.Drawing.Point(92, 130)
        Me.pic_youtube.Margin = New System.Windows.Forms.Padding(2)
        Me.pic_youtube.Name = "pic_youtube"
        Me.pic_youtube.Size = New System.Drawing.Size(75, 81)
        Me.pic_youtube.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.pic_youtube.TabIndex = 96
        Me.pic_youtube.TabStop = False
        '
        'pic_zalo
        '
        Me.pic_zalo.Image = My.Resources.Resources._65d9beda2498cdc69489
        Me.pic_zalo.Location = New System.Drawing.Point(92, 29)
        Me.pic_zalo.Margin = New System.Windows.Forms.Padding(2)
        Me.pic_zalo.Name = "pic_zalo"
        Me.pic_zalo.Size = New System.Drawing.Size(75, 81)
        Me.pic_zalo.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.pic_zalo.TabIndex = 98
        Me.pic_zalo.TabStop = False
        '
        'Pic_facebook
        '
        Me.Pic_facebook.Image = My.Resources.Resources.Facebook_Logo__2019_
        Me.Pic_facebook.Location = New System.Drawing.Point(9, 130)
        Me.Pic_facebook.Margin = New System.Windows.Forms.Padding(2)
        Me.Pic_facebook.Name = "Pic_facebook"
        Me.Pic_facebook.Size = New System.Drawing.Size(75, 81)
        Me.Pic_facebook.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.Pic_facebook.TabIndex = 95
        Me.Pic_facebook.TabStop = False
        '
        'Main_Dam_Mat_Cat
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(59, Byte), Integer), CType(CType(68, Byte), Integer), CType(CType(83, Byte), Integer))
        Me.ClientSize = New System.Drawing.Size(886, 616)
        Me.Controls.Add(Me.GroupBox6)
        Me.Controls.Add(Me.LinkLabel111)
        Me.Controls.Add(Me.tongcheck)
        Me.Controls.Add(Me.GroupBox3)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.so_luong_dam)
        Me.Controls.Add(Me.Pic34)
        Me.Controls.Add(Me.Pic334)
        Me.Controls.Add(Me.Pic33)
        Me.Controls.Add(Me.Pic3)
        Me.Controls.Add(Me.Pic234)
        Me.Controls.Add(Me.Pic24)
        Me.Controls.Add(Me.Pic23)
        Me.Controls.Add(Me.Pic2)
        Me.Controls.Add(Me.Pic1)
        Me.Controls.Add(Me.Pic14)
        Me.Controls.Add(Me.pic13)
        Me.Controls.Add(Me.Label17)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.pic134)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.GroupBox12)
        Me.Controls.Add(Me.Label46)
        Me.Controls.Add(Me.Ten_Dam)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.Button9)
        Me.Controls.Add(Me.Button8)
        Me.Controls.Add(Me.Button7)
        Me.Controls.Add(Me.btnVe)
        Me.ForeColor = System.Drawing.Color.White
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.Name = "Main_Dam_Mat_Cat"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Main_Dam_Mat_Cat"
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.GroupBox12.ResumeLayout(False)
        Me.GroupBox12.PerformLayout()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox3.PerformLayout()
        CType(Me.Pic34, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Pic334, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Pic33, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Pic3, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Pic234, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Pic24, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Pic23, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Pic2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Pic1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Pic14, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.pic13, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.pic134, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox6.ResumeLayout(False)
        CType(Me.pic_vallaVan, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.pic_youtube, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.pic_zalo, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Pic_facebook, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
