Partial Class main_Vach_Be
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer. 
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.Picture_2 = New System.Windows.Forms.PictureBox()
        Me.Label34 = New System.Windows.Forms.Label()
        Me.txt_TY_LE_HINH = New System.Windows.Forms.TextBox()
        Me.Label35 = New System.Windows.Forms.Label()
        Me.txt_Norlazo_Ve_V = New System.Windows.Forms.TextBox()
        Me.GroupBox4 = New System.Windows.Forms.GroupBox()
        Me.Label36 = New System.Windows.Forms.Label()
        Me.Label31 = New System.Windows.Forms.Label()
        Me.cob_FA4_V = New System.Windows.Forms.ComboBox()
        Me.Label32 = New System.Windows.Forms.Label()
        Me.cob_FA4_V_a = New System.Windows.Forms.TextBox()
        Me.Label28 = New System.Windows.Forms.Label()
        Me.Label29 = New System.Windows.Forms.Label()
        Me.cob_FA3_V = New System.Windows.Forms.ComboBox()
        Me.Label30 = New System.Windows.Forms.Label()
        Me.cob_FA3_V_a = New System.Windows.Forms.TextBox()
        Me.Label25 = New System.Windows.Forms.Label()
        Me.Label26 = New System.Windows.Forms.Label()
        Me.cob_FA2_V = New System.Windows.Forms.ComboBox()
        Me.Label27 = New System.Windows.Forms.Label()
        Me.cob_FA2_V_a = New System.Windows.Forms.TextBox()
        Me.Label79 = New System.Windows.Forms.Label()
        Me.Label24 = New System.Windows.Forms.Label()
        Me.cob_FA1_V = New System.Windows.Forms.ComboBox()
        Me.Label33 = New System.Windows.Forms.Label()
        Me.cob_FA1_V_a = New System.Windows.Forms.TextBox()
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.Label20 = New System.Windows.Forms.Label()
        Me.chb_TAI_DAY = New System.Windows.Forms.CheckBox()
        Me.Label23 = New System.Windows.Forms.Label()
        Me.chv_V_DAY_NGOAI = New System.Windows.Forms.CheckBox()
        Me.txt_Mach_Ngung_duoi = New System.Windows.Forms.TextBox()
        Me.chb_V_DAY_TRONG = New System.Windows.Forms.CheckBox()
        Me.Label15 = New System.Windows.Forms.Label()
        Me.txt_TAI_DAY = New System.Windows.Forms.TextBox()
        Me.Label16 = New System.Windows.Forms.Label()
        Me.Label17 = New System.Windows.Forms.Label()
        Me.txt_V_DAY_NGOAI = New System.Windows.Forms.TextBox()
        Me.txt_V_DAY_TRONG = New System.Windows.Forms.TextBox()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.Label18 = New System.Windows.Forms.Label()
        Me.chb_V_NAP_NGOAI = New System.Windows.Forms.CheckBox()
        Me.Label19 = New System.Windows.Forms.Label()
        Me.chb_V_NAP_TRONG = New System.Windows.Forms.CheckBox()
        Me.txt_Mach_Ngung_tren = New System.Windows.Forms.TextBox()
        Me.Label21 = New System.Windows.Forms.Label()
        Me.Label22 = New System.Windows.Forms.Label()
        Me.txt_V_NAP_NGOAI = New System.Windows.Forms.TextBox()
        Me.txt_V_NAP_TRONG = New System.Windows.Forms.TextBox()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.txt_SL_V = New System.Windows.Forms.TextBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.txt_L_V = New System.Windows.Forms.TextBox()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.Label14 = New System.Windows.Forms.Label()
        Me.txt_B_THANH_V = New System.Windows.Forms.TextBox()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.txt_H_DAY_V = New System.Windows.Forms.TextBox()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.txt_H_NAP_V = New System.Windows.Forms.TextBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.txt_CDD_V = New System.Windows.Forms.TextBox()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.txt_CDN_V = New System.Windows.Forms.TextBox()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.txt_Ten_V = New System.Windows.Forms.TextBox()
        Me.btn_new_project = New System.Windows.Forms.Button()
        Me.cob_LOAI_VACH = New System.Windows.Forms.ComboBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.LinkLabel111 = New System.Windows.Forms.LinkLabel()
        Me.GroupBox6 = New System.Windows.Forms.GroupBox()
        Me.pic_vallaVan = New System.Windows.Forms.PictureBox()
        Me.pic_youtube = New System.Windows.Forms.PictureBox()
        Me.pic_zalo = New System.Windows.Forms.PictureBox()
        Me.Pic_facebook = New System.Windows.Forms.PictureBox()
        Me.btn_save = New System.Windows.Forms.Button()
        Me.btn_Open = New System.Windows.Forms.Button()
        Me.btn_Autocad = New System.Windows.Forms.Button()
        CType(Me.Picture_2, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox4.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox6.SuspendLayout()
        CType(Me.pic_vallaVan, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.pic_youtube, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.pic_zalo, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Pic_facebook, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'Picture_2
        '
        Me.Picture_2.BackColor = System.Drawing.Color.FromArgb(CType(CType(33, Byte), Integer), CType(CType(40, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.Picture_2.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.Picture_2.Cursor = System.Windows.Forms.Cursors.Cross
        Me.Picture_2.Location = New System.Drawing.Point(546, 9)
        Me.Picture_2.Margin = New System.Windows.Forms.Padding(2)
        Me.Picture_2.Name = "Picture_2"
        Me.Picture_2.Size = New System.Drawing.Size(400, 650)
        Me.Picture_2.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.Picture_2.TabIndex = 130
        Me.Picture_2.TabStop = False
        '
        'Label34
        '
        Me.Label34.AutoSize = True
        Me.Label34.BackColor = System.Drawing.Color.FromArgb(CType(CType(59, Byte), Integer), CType(CType(68, Byte), Integer), CType(CType(83, Byte), Integer))
        Me.Label34.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label34.ForeColor = System.Drawing.Color.White
        Me.Label34.Location = New System.Drawing.Point(291, 123)
        Me.Label34.Name = "Label34"
        Me.Label34.Size = New System.Drawing.Size(77, 13)
        Me.Label34.TabIndex = 129
        Me.Label34.Text = "- Tỷ lệ hình vẽ:"
        '
        'txt_TY_LE_HINH
        '
        Me.txt_TY_LE_HINH.BackColor = System.Drawing.Color.White
        Me.txt_TY_LE_HINH.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_TY_LE_HINH.ForeColor = System.Drawing.Color.Black
        Me.txt_TY_LE_HINH.Location = New System.Drawing.Point(435, 119)
        Me.txt_TY_LE_HINH.Name = "txt_TY_LE_HINH"
        Me.txt_TY_LE_HINH.Size = New System.Drawing.Size(86, 20)
        Me.txt_TY_LE_HINH.TabIndex = 128
        Me.txt_TY_LE_HINH.Text = "5"
        Me.txt_TY_LE_HINH.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label35
        '
        Me.Label35.AutoSize = True
        Me.Label35.BackColor = System.Drawing.Color.FromArgb(CType(CType(59, Byte), Integer), CType(CType(68, Byte), Integer), CType(CType(83, Byte), Integer))
        Me.Label35.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label35.ForeColor = System.Drawing.Color.White
        Me.Label35.Location = New System.Drawing.Point(291, 94)
        Me.Label35.Name = "Label35"
        Me.Label35.Size = New System.Drawing.Size(88, 13)
        Me.Label35.TabIndex = 127
        Me.Label35.Text = "- Dày lớp bảo vệ:"
        '
        'txt_Norlazo_Ve_V
        '
        Me.txt_Norlazo_Ve_V.BackColor = System.Drawing.Color.White
        Me.txt_Norlazo_Ve_V.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_Norlazo_Ve_V.ForeColor = System.Drawing.Color.Black
        Me.txt_Norlazo_Ve_V.Location = New System.Drawing.Point(435, 92)
        Me.txt_Norlazo_Ve_V.Name = "txt_Norlazo_Ve_V"
        Me.txt_Norlazo_Ve_V.Size = New System.Drawing.Size(86, 20)
        Me.txt_Norlazo_Ve_V.TabIndex = 126
        Me.txt_Norlazo_Ve_V.Text = "50"
        Me.txt_Norlazo_Ve_V.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'GroupBox4
        '
        Me.GroupBox4.BackColor = System.Drawing.Color.FromArgb(CType(CType(59, Byte), Integer), CType(CType(68, Byte), Integer), CType(CType(83, Byte), Integer))
        Me.GroupBox4.Controls.Add(Me.Label36)
        Me.GroupBox4.Controls.Add(Me.Label31)
        Me.GroupBox4.Controls.Add(Me.cob_FA4_V)
        Me.GroupBox4.Controls.Add(Me.Label32)
        Me.GroupBox4.Controls.Add(Me.cob_FA4_V_a)
        Me.GroupBox4.Controls.Add(Me.Label28)
        Me.GroupBox4.Controls.Add(Me.Label29)
        Me.GroupBox4.Controls.Add(Me.cob_FA3_V)
        Me.GroupBox4.Controls.Add(Me.Label30)
        Me.GroupBox4.Controls.Add(Me.cob_FA3_V_a)
        Me.GroupBox4.Controls.Add(Me.Label25)
        Me.GroupBox4.Controls.Add(Me.Label26)
        Me.GroupBox4.Controls.Add(Me.cob_FA2_V)
        Me.GroupBox4.Controls.Add(Me.Label27)
        Me.GroupBox4.Controls.Add(Me.cob_FA2_V_a)
        Me.GroupBox4.Controls.Add(Me.Label79)
        Me.GroupBox4.Controls.Add(Me.Label24)
        Me.GroupBox4.Controls.Add(Me.cob_FA1_V)
        Me.GroupBox4.Controls.Add(Me.Label33)
        Me.GroupBox4.Controls.Add(Me.cob_FA1_V_a)
        Me.GroupBox4.ForeColor = System.Drawing.Color.White
        Me.GroupBox4.Location = New System.Drawing.Point(280, 151)
        Me.GroupBox4.Name = "GroupBox4"
        Me.GroupBox4.Size = New System.Drawing.Size(251, 155)
        Me.GroupBox4.TabIndex = 125
        Me.GroupBox4.TabStop = False
        Me.GroupBox4.Text = "Bố trí thép vách"
        '
        'Label36
        '
        Me.Label36.AutoSize = True
        Me.Label36.BackColor = System.Drawing.Color.FromArgb(CType(CType(59, Byte), Integer), CType(CType(68, Byte), Integer), CType(CType(83, Byte), Integer))
        Me.Label36.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label36.ForeColor = System.Drawing.Color.White
        Me.Label36.Location = New System.Drawing.Point(165, 120)
        Me.Label36.Name = "Label36"
        Me.Label36.Size = New System.Drawing.Size(13, 13)
        Me.Label36.TabIndex = 99
        Me.Label36.Text = "a"
        '
        'Label31
        '
        Me.Label31.AutoSize = True
        Me.Label31.Font = New System.Drawing.Font("Symbol", 7.8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(2, Byte))
        Me.Label31.Location = New System.Drawing.Point(86, 122)
        Me.Label31.Name = "Label31"
        Me.Label31.Size = New System.Drawing.Size(12, 13)
        Me.Label31.TabIndex = 98
        Me.Label31.Text = "f"
        '
        'cob_FA4_V
        '
        Me.cob_FA4_V.BackColor = System.Drawing.Color.White
        Me.cob_FA4_V.ForeColor = System.Drawing.Color.Black
        Me.cob_FA4_V.FormattingEnabled = True
        Me.cob_FA4_V.Items.AddRange(New Object() {"6", "8", "10", "12", "14", "16", "18", "20", "22", "25", "28", "30", "32"})
        Me.cob_FA4_V.Location = New System.Drawing.Point(108, 119)
        Me.cob_FA4_V.Name = "cob_FA4_V"
        Me.cob_FA4_V.Size = New System.Drawing.Size(48, 21)
        Me.cob_FA4_V.TabIndex = 97
        Me.cob_FA4_V.Text = "12"
        '
        'Label32
        '
        Me.Label32.AutoSize = True
        Me.Label32.BackColor = System.Drawing.Color.FromArgb(CType(CType(59, Byte), Integer), CType(CType(68, Byte), Integer), CType(CType(83, Byte), Integer))
        Me.Label32.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label32.ForeColor = System.Drawing.Color.White
        Me.Label32.Location = New System.Drawing.Point(13, 122)
        Me.Label32.Name = "Label32"
        Me.Label32.Size = New System.Drawing.Size(53, 13)
        Me.Label32.TabIndex = 96
        Me.Label32.Text = "- Vát góc:"
        '
        'cob_FA4_V_a
        '
        Me.cob_FA4_V_a.BackColor = System.Drawing.Color.White
        Me.cob_FA4_V_a.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cob_FA4_V_a.ForeColor = System.Drawing.Color.Black
        Me.cob_FA4_V_a.Location = New System.Drawing.Point(184, 119)
        Me.cob_FA4_V_a.Name = "cob_FA4_V_a"
        Me.cob_FA4_V_a.Size = New System.Drawing.Size(57, 20)
        Me.cob_FA4_V_a.TabIndex = 95
        Me.cob_FA4_V_a.Text = "300"
        Me.cob_FA4_V_a.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label28
        '
        Me.Label28.AutoSize = True
        Me.Label28.Font = New System.Drawing.Font("Symbol", 7.8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(2, Byte))
        Me.Label28.Location = New System.Drawing.Point(86, 91)
        Me.Label28.Name = "Label28"
        Me.Label28.Size = New System.Drawing.Size(12, 13)
        Me.Label28.TabIndex = 94
        Me.Label28.Text = "f"
        '
        'Label29
        '
        Me.Label29.AutoSize = True
        Me.Label29.BackColor = System.Drawing.Color.FromArgb(CType(CType(59, Byte), Integer), CType(CType(68, Byte), Integer), CType(CType(83, Byte), Integer))
        Me.Label29.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label29.ForeColor = System.Drawing.Color.White
        Me.Label29.Location = New System.Drawing.Point(165, 86)
        Me.Label29.Name = "Label29"
        Me.Label29.Size = New System.Drawing.Size(13, 13)
        Me.Label29.TabIndex = 93
        Me.Label29.Text = "a"
        '
        'cob_FA3_V
        '
        Me.cob_FA3_V.BackColor = System.Drawing.Color.White
        Me.cob_FA3_V.ForeColor = System.Drawing.Color.Black
        Me.cob_FA3_V.FormattingEnabled = True
        Me.cob_FA3_V.Items.AddRange(New Object() {"6", "8", "10", "12", "14", "16", "18", "20", "22", "25", "28", "30", "32"})
        Me.cob_FA3_V.Location = New System.Drawing.Point(108, 88)
        Me.cob_FA3_V.Name = "cob_FA3_V"
        Me.cob_FA3_V.Size = New System.Drawing.Size(48, 21)
        Me.cob_FA3_V.TabIndex = 92
        Me.cob_FA3_V.Text = "6"
        '
        'Label30
        '
        Me.Label30.AutoSize = True
        Me.Label30.BackColor = System.Drawing.Color.FromArgb(CType(CType(59, Byte), Integer), CType(CType(68, Byte), Integer), CType(CType(83, Byte), Integer))
        Me.Label30.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label30.ForeColor = System.Drawing.Color.White
        Me.Label30.Location = New System.Drawing.Point(13, 91)
        Me.Label30.Name = "Label30"
        Me.Label30.Size = New System.Drawing.Size(53, 13)
        Me.Label30.TabIndex = 91
        Me.Label30.Text = "- Cấu tạo:"
        '
        'cob_FA3_V_a
        '
        Me.cob_FA3_V_a.BackColor = System.Drawing.Color.White
        Me.cob_FA3_V_a.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cob_FA3_V_a.ForeColor = System.Drawing.Color.Black
        Me.cob_FA3_V_a.Location = New System.Drawing.Point(184, 88)
        Me.cob_FA3_V_a.Name = "cob_FA3_V_a"
        Me.cob_FA3_V_a.Size = New System.Drawing.Size(57, 20)
        Me.cob_FA3_V_a.TabIndex = 90
        Me.cob_FA3_V_a.Text = "400"
        Me.cob_FA3_V_a.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label25
        '
        Me.Label25.AutoSize = True
        Me.Label25.Font = New System.Drawing.Font("Symbol", 7.8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(2, Byte))
        Me.Label25.Location = New System.Drawing.Point(86, 60)
        Me.Label25.Name = "Label25"
        Me.Label25.Size = New System.Drawing.Size(12, 13)
        Me.Label25.TabIndex = 89
        Me.Label25.Text = "f"
        '
        'Label26
        '
        Me.Label26.AutoSize = True
        Me.Label26.BackColor = System.Drawing.Color.FromArgb(CType(CType(59, Byte), Integer), CType(CType(68, Byte), Integer), CType(CType(83, Byte), Integer))
        Me.Label26.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label26.ForeColor = System.Drawing.Color.White
        Me.Label26.Location = New System.Drawing.Point(165, 58)
        Me.Label26.Name = "Label26"
        Me.Label26.Size = New System.Drawing.Size(13, 13)
        Me.Label26.TabIndex = 88
        Me.Label26.Text = "a"
        '
        'cob_FA2_V
        '
        Me.cob_FA2_V.BackColor = System.Drawing.Color.White
        Me.cob_FA2_V.ForeColor = System.Drawing.Color.Black
        Me.cob_FA2_V.FormattingEnabled = True
        Me.cob_FA2_V.Items.AddRange(New Object() {"6", "8", "10", "12", "14", "16", "18", "20", "22", "25", "28", "30", "32"})
        Me.cob_FA2_V.Location = New System.Drawing.Point(108, 57)
        Me.cob_FA2_V.Name = "cob_FA2_V"
        Me.cob_FA2_V.Size = New System.Drawing.Size(48, 21)
        Me.cob_FA2_V.TabIndex = 87
        Me.cob_FA2_V.Text = "12"
        '
        'Label27
        '
        Me.Label27.AutoSize = True
        Me.Label27.BackColor = System.Drawing.Color.FromArgb(CType(CType(59, Byte), Integer), CType(CType(68, Byte), Integer), CType(CType(83, Byte), Integer))
        Me.Label27.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label27.ForeColor = System.Drawing.Color.White
        Me.Label27.Location = New System.Drawing.Point(13, 60)
        Me.Label27.Name = "Label27"
        Me.Label27.Size = New System.Drawing.Size(74, 13)
        Me.Label27.TabIndex = 86
        Me.Label27.Text = "- Thép ngang:"
        '
        'cob_FA2_V_a
        '
        Me.cob_FA2_V_a.BackColor = System.Drawing.Color.White
        Me.cob_FA2_V_a.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cob_FA2_V_a.ForeColor = System.Drawing.Color.Black
        Me.cob_FA2_V_a.Location = New System.Drawing.Point(184, 57)
        Me.cob_FA2_V_a.Name = "cob_FA2_V_a"
        Me.cob_FA2_V_a.Size = New System.Drawing.Size(57, 20)
        Me.cob_FA2_V_a.TabIndex = 85
        Me.cob_FA2_V_a.Text = "200"
        Me.cob_FA2_V_a.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label79
        '
        Me.Label79.AutoSize = True
        Me.Label79.Font = New System.Drawing.Font("Symbol", 7.8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(2, Byte))
        Me.Label79.Location = New System.Drawing.Point(86, 29)
        Me.Label79.Name = "Label79"
        Me.Label79.Size = New System.Drawing.Size(12, 13)
        Me.Label79.TabIndex = 84
        Me.Label79.Text = "f"
        '
        'Label24
        '
        Me.Label24.AutoSize = True
        Me.Label24.BackColor = System.Drawing.Color.FromArgb(CType(CType(59, Byte), Integer), CType(CType(68, Byte), Integer), CType(CType(83, Byte), Integer))
        Me.Label24.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label24.ForeColor = System.Drawing.Color.White
        Me.Label24.Location = New System.Drawing.Point(165, 28)
        Me.Label24.Name = "Label24"
        Me.Label24.Size = New System.Drawing.Size(13, 13)
        Me.Label24.TabIndex = 83
        Me.Label24.Text = "a"
        '
        'cob_FA1_V
        '
        Me.cob_FA1_V.BackColor = System.Drawing.Color.White
        Me.cob_FA1_V.ForeColor = System.Drawing.Color.Black
        Me.cob_FA1_V.FormattingEnabled = True
        Me.cob_FA1_V.Items.AddRange(New Object() {"6", "8", "10", "12", "14", "16", "18", "20", "22", "25", "28", "30", "32"})
        Me.cob_FA1_V.Location = New System.Drawing.Point(108, 26)
        Me.cob_FA1_V.Name = "cob_FA1_V"
        Me.cob_FA1_V.Size = New System.Drawing.Size(48, 21)
        Me.cob_FA1_V.TabIndex = 82
        Me.cob_FA1_V.Text = "12"
        '
        'Label33
        '
        Me.Label33.AutoSize = True
        Me.Label33.BackColor = System.Drawing.Color.FromArgb(CType(CType(59, Byte), Integer), CType(CType(68, Byte), Integer), CType(CType(83, Byte), Integer))
        Me.Label33.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label33.ForeColor = System.Drawing.Color.White
        Me.Label33.Location = New System.Drawing.Point(13, 29)
        Me.Label33.Name = "Label33"
        Me.Label33.Size = New System.Drawing.Size(62, 13)
        Me.Label33.TabIndex = 70
        Me.Label33.Text = "- Thép dọc:"
        '
        'cob_FA1_V_a
        '
        Me.cob_FA1_V_a.BackColor = System.Drawing.Color.White
        Me.cob_FA1_V_a.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cob_FA1_V_a.ForeColor = System.Drawing.Color.Black
        Me.cob_FA1_V_a.Location = New System.Drawing.Point(184, 26)
        Me.cob_FA1_V_a.Name = "cob_FA1_V_a"
        Me.cob_FA1_V_a.Size = New System.Drawing.Size(57, 20)
        Me.cob_FA1_V_a.TabIndex = 69
        Me.cob_FA1_V_a.Text = "150"
        Me.cob_FA1_V_a.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'GroupBox3
        '
        Me.GroupBox3.BackColor = System.Drawing.Color.FromArgb(CType(CType(59, Byte), Integer), CType(CType(68, Byte), Integer), CType(CType(83, Byte), Integer))
        Me.GroupBox3.Controls.Add(Me.Label20)
        Me.GroupBox3.Controls.Add(Me.chb_TAI_DAY)
        Me.GroupBox3.Controls.Add(Me.Label23)
        Me.GroupBox3.Controls.Add(Me.chv_V_DAY_NGOAI)
        Me.GroupBox3.Controls.Add(Me.txt_Mach_Ngung_duoi)
        Me.GroupBox3.Controls.Add(Me.chb_V_DAY_TRONG)
        Me.GroupBox3.Controls.Add(Me.Label15)
        Me.GroupBox3.Controls.Add(Me.txt_TAI_DAY)
        Me.GroupBox3.Controls.Add(Me.Label16)
        Me.GroupBox3.Controls.Add(Me.Label17)
        Me.GroupBox3.Controls.Add(Me.txt_V_DAY_NGOAI)
        Me.GroupBox3.Controls.Add(Me.txt_V_DAY_TRONG)
        Me.GroupBox3.ForeColor = System.Drawing.Color.White
        Me.GroupBox3.Location = New System.Drawing.Point(15, 426)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(251, 139)
        Me.GroupBox3.TabIndex = 124
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "Tùy chọn đáy bể"
        '
        'Label20
        '
        Me.Label20.AutoSize = True
        Me.Label20.BackColor = System.Drawing.Color.FromArgb(CType(CType(59, Byte), Integer), CType(CType(68, Byte), Integer), CType(CType(83, Byte), Integer))
        Me.Label20.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label20.ForeColor = System.Drawing.Color.White
        Me.Label20.Location = New System.Drawing.Point(206, 111)
        Me.Label20.Name = "Label20"
        Me.Label20.Size = New System.Drawing.Size(29, 13)
        Me.Label20.TabIndex = 112
        Me.Label20.Text = "(mm)"
        '
        'chb_TAI_DAY
        '
        Me.chb_TAI_DAY.AutoSize = True
        Me.chb_TAI_DAY.BackColor = System.Drawing.Color.FromArgb(CType(CType(59, Byte), Integer), CType(CType(68, Byte), Integer), CType(CType(83, Byte), Integer))
        Me.chb_TAI_DAY.ForeColor = System.Drawing.Color.White
        Me.chb_TAI_DAY.Location = New System.Drawing.Point(15, 83)
        Me.chb_TAI_DAY.Margin = New System.Windows.Forms.Padding(2)
        Me.chb_TAI_DAY.Name = "chb_TAI_DAY"
        Me.chb_TAI_DAY.Size = New System.Drawing.Size(80, 17)
        Me.chb_TAI_DAY.TabIndex = 104
        Me.chb_TAI_DAY.Text = "Tai đáy bể:"
        Me.chb_TAI_DAY.UseVisualStyleBackColor = False
        '
        'Label23
        '
        Me.Label23.AutoSize = True
        Me.Label23.BackColor = System.Drawing.Color.FromArgb(CType(CType(59, Byte), Integer), CType(CType(68, Byte), Integer), CType(CType(83, Byte), Integer))
        Me.Label23.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label23.ForeColor = System.Drawing.Color.White
        Me.Label23.Location = New System.Drawing.Point(13, 109)
        Me.Label23.Name = "Label23"
        Me.Label23.Size = New System.Drawing.Size(123, 13)
        Me.Label23.TabIndex = 111
        Me.Label23.Text = "- Vị trí mạch ngưng dưới:"
        '
        'chv_V_DAY_NGOAI
        '
        Me.chv_V_DAY_NGOAI.AutoSize = True
        Me.chv_V_DAY_NGOAI.BackColor = System.Drawing.Color.FromArgb(CType(CType(59, Byte), Integer), CType(CType(68, Byte), Integer), CType(CType(83, Byte), Integer))
        Me.chv_V_DAY_NGOAI.ForeColor = System.Drawing.Color.White
        Me.chv_V_DAY_NGOAI.Location = New System.Drawing.Point(15, 53)
        Me.chv_V_DAY_NGOAI.Margin = New System.Windows.Forms.Padding(2)
        Me.chv_V_DAY_NGOAI.Name = "chv_V_DAY_NGOAI"
        Me.chv_V_DAY_NGOAI.Size = New System.Drawing.Size(110, 17)
        Me.chv_V_DAY_NGOAI.TabIndex = 103
        Me.chv_V_DAY_NGOAI.Text = "Vát ngoài đáy bể:"
        Me.chv_V_DAY_NGOAI.UseVisualStyleBackColor = False
        '
        'txt_Mach_Ngung_duoi
        '
        Me.txt_Mach_Ngung_duoi.BackColor = System.Drawing.Color.White
        Me.txt_Mach_Ngung_duoi.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_Mach_Ngung_duoi.ForeColor = System.Drawing.Color.Black
        Me.txt_Mach_Ngung_duoi.Location = New System.Drawing.Point(138, 107)
        Me.txt_Mach_Ngung_duoi.Name = "txt_Mach_Ngung_duoi"
        Me.txt_Mach_Ngung_duoi.Size = New System.Drawing.Size(57, 20)
        Me.txt_Mach_Ngung_duoi.TabIndex = 110
        Me.txt_Mach_Ngung_duoi.Text = "400"
        Me.txt_Mach_Ngung_duoi.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'chb_V_DAY_TRONG
        '
        Me.chb_V_DAY_TRONG.AutoSize = True
        Me.chb_V_DAY_TRONG.BackColor = System.Drawing.Color.FromArgb(CType(CType(59, Byte), Integer), CType(CType(68, Byte), Integer), CType(CType(83, Byte), Integer))
        Me.chb_V_DAY_TRONG.ForeColor = System.Drawing.Color.White
        Me.chb_V_DAY_TRONG.Location = New System.Drawing.Point(15, 24)
        Me.chb_V_DAY_TRONG.Margin = New System.Windows.Forms.Padding(2)
        Me.chb_V_DAY_TRONG.Name = "chb_V_DAY_TRONG"
        Me.chb_V_DAY_TRONG.Size = New System.Drawing.Size(108, 17)
        Me.chb_V_DAY_TRONG.TabIndex = 102
        Me.chb_V_DAY_TRONG.Text = "Vát trong đáy bể:"
        Me.chb_V_DAY_TRONG.UseVisualStyleBackColor = False
        '
        'Label15
        '
        Me.Label15.AutoSize = True
        Me.Label15.BackColor = System.Drawing.Color.FromArgb(CType(CType(59, Byte), Integer), CType(CType(68, Byte), Integer), CType(CType(83, Byte), Integer))
        Me.Label15.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label15.ForeColor = System.Drawing.Color.White
        Me.Label15.Location = New System.Drawing.Point(206, 86)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New System.Drawing.Size(29, 13)
        Me.Label15.TabIndex = 100
        Me.Label15.Text = "(mm)"
        '
        'txt_TAI_DAY
        '
        Me.txt_TAI_DAY.BackColor = System.Drawing.Color.White
        Me.txt_TAI_DAY.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_TAI_DAY.ForeColor = System.Drawing.Color.Black
        Me.txt_TAI_DAY.Location = New System.Drawing.Point(138, 82)
        Me.txt_TAI_DAY.Name = "txt_TAI_DAY"
        Me.txt_TAI_DAY.Size = New System.Drawing.Size(57, 20)
        Me.txt_TAI_DAY.TabIndex = 98
        Me.txt_TAI_DAY.Text = "0"
        Me.txt_TAI_DAY.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label16
        '
        Me.Label16.AutoSize = True
        Me.Label16.BackColor = System.Drawing.Color.FromArgb(CType(CType(59, Byte), Integer), CType(CType(68, Byte), Integer), CType(CType(83, Byte), Integer))
        Me.Label16.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label16.ForeColor = System.Drawing.Color.White
        Me.Label16.Location = New System.Drawing.Point(206, 57)
        Me.Label16.Name = "Label16"
        Me.Label16.Size = New System.Drawing.Size(29, 13)
        Me.Label16.TabIndex = 97
        Me.Label16.Text = "(mm)"
        '
        'Label17
        '
        Me.Label17.AutoSize = True
        Me.Label17.BackColor = System.Drawing.Color.FromArgb(CType(CType(59, Byte), Integer), CType(CType(68, Byte), Integer), CType(CType(83, Byte), Integer))
        Me.Label17.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label17.ForeColor = System.Drawing.Color.White
        Me.Label17.Location = New System.Drawing.Point(206, 28)
        Me.Label17.Name = "Label17"
        Me.Label17.Size = New System.Drawing.Size(29, 13)
        Me.Label17.TabIndex = 96
        Me.Label17.Text = "(mm)"
        '
        'txt_V_DAY_NGOAI
        '
        Me.txt_V_DAY_NGOAI.BackColor = System.Drawing.Color.White
        Me.txt_V_DAY_NGOAI.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_V_DAY_NGOAI.ForeColor = System.Drawing.Color.Black
        Me.txt_V_DAY_NGOAI.Location = New System.Drawing.Point(138, 53)
        Me.txt_V_DAY_NGOAI.Name = "txt_V_DAY_NGOAI"
        Me.txt_V_DAY_NGOAI.Size = New System.Drawing.Size(57, 20)
        Me.txt_V_DAY_NGOAI.TabIndex = 94
        Me.txt_V_DAY_NGOAI.Text = "0"
        Me.txt_V_DAY_NGOAI.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'txt_V_DAY_TRONG
        '
        Me.txt_V_DAY_TRONG.BackColor = System.Drawing.Color.White
        Me.txt_V_DAY_TRONG.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_V_DAY_TRONG.ForeColor = System.Drawing.Color.Black
        Me.txt_V_DAY_TRONG.Location = New System.Drawing.Point(138, 24)
        Me.txt_V_DAY_TRONG.Name = "txt_V_DAY_TRONG"
        Me.txt_V_DAY_TRONG.Size = New System.Drawing.Size(57, 20)
        Me.txt_V_DAY_TRONG.TabIndex = 69
        Me.txt_V_DAY_TRONG.Text = "0"
        Me.txt_V_DAY_TRONG.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'GroupBox2
        '
        Me.GroupBox2.BackColor = System.Drawing.Color.FromArgb(CType(CType(59, Byte), Integer), CType(CType(68, Byte), Integer), CType(CType(83, Byte), Integer))
        Me.GroupBox2.Controls.Add(Me.Label18)
        Me.GroupBox2.Controls.Add(Me.chb_V_NAP_NGOAI)
        Me.GroupBox2.Controls.Add(Me.Label19)
        Me.GroupBox2.Controls.Add(Me.chb_V_NAP_TRONG)
        Me.GroupBox2.Controls.Add(Me.txt_Mach_Ngung_tren)
        Me.GroupBox2.Controls.Add(Me.Label21)
        Me.GroupBox2.Controls.Add(Me.Label22)
        Me.GroupBox2.Controls.Add(Me.txt_V_NAP_NGOAI)
        Me.GroupBox2.Controls.Add(Me.txt_V_NAP_TRONG)
        Me.GroupBox2.ForeColor = System.Drawing.Color.White
        Me.GroupBox2.Location = New System.Drawing.Point(15, 313)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(251, 106)
        Me.GroupBox2.TabIndex = 123
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Tùy chọn nắp bể"
        '
        'Label18
        '
        Me.Label18.AutoSize = True
        Me.Label18.BackColor = System.Drawing.Color.FromArgb(CType(CType(59, Byte), Integer), CType(CType(68, Byte), Integer), CType(CType(83, Byte), Integer))
        Me.Label18.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label18.ForeColor = System.Drawing.Color.White
        Me.Label18.Location = New System.Drawing.Point(206, 80)
        Me.Label18.Name = "Label18"
        Me.Label18.Size = New System.Drawing.Size(29, 13)
        Me.Label18.TabIndex = 109
        Me.Label18.Text = "(mm)"
        '
        'chb_V_NAP_NGOAI
        '
        Me.chb_V_NAP_NGOAI.AutoSize = True
        Me.chb_V_NAP_NGOAI.BackColor = System.Drawing.Color.FromArgb(CType(CType(59, Byte), Integer), CType(CType(68, Byte), Integer), CType(CType(83, Byte), Integer))
        Me.chb_V_NAP_NGOAI.ForeColor = System.Drawing.Color.White
        Me.chb_V_NAP_NGOAI.Location = New System.Drawing.Point(15, 50)
        Me.chb_V_NAP_NGOAI.Margin = New System.Windows.Forms.Padding(2)
        Me.chb_V_NAP_NGOAI.Name = "chb_V_NAP_NGOAI"
        Me.chb_V_NAP_NGOAI.Size = New System.Drawing.Size(110, 17)
        Me.chb_V_NAP_NGOAI.TabIndex = 103
        Me.chb_V_NAP_NGOAI.Text = "Vát ngoài nắp bể:"
        Me.chb_V_NAP_NGOAI.UseVisualStyleBackColor = False
        '
        'Label19
        '
        Me.Label19.AutoSize = True
        Me.Label19.BackColor = System.Drawing.Color.FromArgb(CType(CType(59, Byte), Integer), CType(CType(68, Byte), Integer), CType(CType(83, Byte), Integer))
        Me.Label19.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label19.ForeColor = System.Drawing.Color.White
        Me.Label19.Location = New System.Drawing.Point(13, 78)
        Me.Label19.Name = "Label19"
        Me.Label19.Size = New System.Drawing.Size(121, 13)
        Me.Label19.TabIndex = 108
        Me.Label19.Text = "- Vị trí mạch ngưng trên:"
        '
        'chb_V_NAP_TRONG
        '
        Me.chb_V_NAP_TRONG.AutoSize = True
        Me.chb_V_NAP_TRONG.BackColor = System.Drawing.Color.FromArgb(CType(CType(59, Byte), Integer), CType(CType(68, Byte), Integer), CType(CType(83, Byte), Integer))
        Me.chb_V_NAP_TRONG.ForeColor = System.Drawing.Color.White
        Me.chb_V_NAP_TRONG.Location = New System.Drawing.Point(15, 23)
        Me.chb_V_NAP_TRONG.Margin = New System.Windows.Forms.Padding(2)
        Me.chb_V_NAP_TRONG.Name = "chb_V_NAP_TRONG"
        Me.chb_V_NAP_TRONG.Size = New System.Drawing.Size(108, 17)
        Me.chb_V_NAP_TRONG.TabIndex = 102
        Me.chb_V_NAP_TRONG.Text = "Vát trong nắp bể:"
        Me.chb_V_NAP_TRONG.UseVisualStyleBackColor = False
        '
        'txt_Mach_Ngung_tren
        '
        Me.txt_Mach_Ngung_tren.BackColor = System.Drawing.Color.White
        Me.txt_Mach_Ngung_tren.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_Mach_Ngung_tren.ForeColor = System.Drawing.Color.Black
        Me.txt_Mach_Ngung_tren.Location = New System.Drawing.Point(138, 76)
        Me.txt_Mach_Ngung_tren.Name = "txt_Mach_Ngung_tren"
        Me.txt_Mach_Ngung_tren.Size = New System.Drawing.Size(57, 20)
        Me.txt_Mach_Ngung_tren.TabIndex = 107
        Me.txt_Mach_Ngung_tren.Text = "400"
        Me.txt_Mach_Ngung_tren.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label21
        '
        Me.Label21.AutoSize = True
        Me.Label21.BackColor = System.Drawing.Color.FromArgb(CType(CType(59, Byte), Integer), CType(CType(68, Byte), Integer), CType(CType(83, Byte), Integer))
        Me.Label21.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label21.ForeColor = System.Drawing.Color.White
        Me.Label21.Location = New System.Drawing.Point(206, 54)
        Me.Label21.Name = "Label21"
        Me.Label21.Size = New System.Drawing.Size(29, 13)
        Me.Label21.TabIndex = 97
        Me.Label21.Text = "(mm)"
        '
        'Label22
        '
        Me.Label22.AutoSize = True
        Me.Label22.BackColor = System.Drawing.Color.FromArgb(CType(CType(59, Byte), Integer), CType(CType(68, Byte), Integer), CType(CType(83, Byte), Integer))
        Me.Label22.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label22.ForeColor = System.Drawing.Color.White
        Me.Label22.Location = New System.Drawing.Point(206, 27)
        Me.Label22.Name = "Label22"
        Me.Label22.Size = New System.Drawing.Size(29, 13)
        Me.Label22.TabIndex = 96
        Me.Label22.Text = "(mm)"
        '
        'txt_V_NAP_NGOAI
        '
        Me.txt_V_NAP_NGOAI.BackColor = System.Drawing.Color.White
        Me.txt_V_NAP_NGOAI.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_V_NAP_NGOAI.ForeColor = System.Drawing.Color.Black
        Me.txt_V_NAP_NGOAI.Location = New System.Drawing.Point(138, 50)
        Me.txt_V_NAP_NGOAI.Name = "txt_V_NAP_NGOAI"
        Me.txt_V_NAP_NGOAI.Size = New System.Drawing.Size(57, 20)
        Me.txt_V_NAP_NGOAI.TabIndex = 94
        Me.txt_V_NAP_NGOAI.Text = "0"
        Me.txt_V_NAP_NGOAI.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'txt_V_NAP_TRONG
        '
        Me.txt_V_NAP_TRONG.BackColor = System.Drawing.Color.White
        Me.txt_V_NAP_TRONG.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_V_NAP_TRONG.ForeColor = System.Drawing.Color.Black
        Me.txt_V_NAP_TRONG.Location = New System.Drawing.Point(138, 23)
        Me.txt_V_NAP_TRONG.Name = "txt_V_NAP_TRONG"
        Me.txt_V_NAP_TRONG.Size = New System.Drawing.Size(57, 20)
        Me.txt_V_NAP_TRONG.TabIndex = 69
        Me.txt_V_NAP_TRONG.Text = "0"
        Me.txt_V_NAP_TRONG.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.BackColor = System.Drawing.Color.FromArgb(CType(CType(59, Byte), Integer), CType(CType(68, Byte), Integer), CType(CType(83, Byte), Integer))
        Me.Label6.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label6.ForeColor = System.Drawing.Color.White
        Me.Label6.Location = New System.Drawing.Point(26, 123)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(85, 13)
        Me.Label6.TabIndex = 122
        Me.Label6.Text = "- Số lượng vách:"
        '
        'txt_SL_V
        '
        Me.txt_SL_V.BackColor = System.Drawing.Color.White
        Me.txt_SL_V.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_SL_V.ForeColor = System.Drawing.Color.Black
        Me.txt_SL_V.Location = New System.Drawing.Point(153, 118)
        Me.txt_SL_V.Name = "txt_SL_V"
        Me.txt_SL_V.Size = New System.Drawing.Size(57, 20)
        Me.txt_SL_V.TabIndex = 121
        Me.txt_SL_V.Text = "1"
        Me.txt_SL_V.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.BackColor = System.Drawing.Color.FromArgb(CType(CType(59, Byte), Integer), CType(CType(68, Byte), Integer), CType(CType(83, Byte), Integer))
        Me.Label5.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label5.ForeColor = System.Drawing.Color.White
        Me.Label5.Location = New System.Drawing.Point(26, 94)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(99, 13)
        Me.Label5.TabIndex = 120
        Me.Label5.Text = "- Dài vách bể (mm):"
        '
        'txt_L_V
        '
        Me.txt_L_V.BackColor = System.Drawing.Color.White
        Me.txt_L_V.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_L_V.ForeColor = System.Drawing.Color.Black
        Me.txt_L_V.Location = New System.Drawing.Point(153, 91)
        Me.txt_L_V.Name = "txt_L_V"
        Me.txt_L_V.Size = New System.Drawing.Size(57, 20)
        Me.txt_L_V.TabIndex = 119
        Me.txt_L_V.Text = "6000"
        Me.txt_L_V.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'GroupBox1
        '
        Me.GroupBox1.BackColor = System.Drawing.Color.FromArgb(CType(CType(59, Byte), Integer), CType(CType(68, Byte), Integer), CType(CType(83, Byte), Integer))
        Me.GroupBox1.Controls.Add(Me.Label13)
        Me.GroupBox1.Controls.Add(Me.Label14)
        Me.GroupBox1.Controls.Add(Me.txt_B_THANH_V)
        Me.GroupBox1.Controls.Add(Me.Label10)
        Me.GroupBox1.Controls.Add(Me.Label11)
        Me.GroupBox1.Controls.Add(Me.txt_H_DAY_V)
        Me.GroupBox1.Controls.Add(Me.Label7)
        Me.GroupBox1.Controls.Add(Me.Label9)
        Me.GroupBox1.Controls.Add(Me.txt_H_NAP_V)
        Me.GroupBox1.Controls.Add(Me.Label4)
        Me.GroupBox1.Controls.Add(Me.Label3)
        Me.GroupBox1.Controls.Add(Me.Label2)
        Me.GroupBox1.Controls.Add(Me.txt_CDD_V)
        Me.GroupBox1.Controls.Add(Me.Label12)
        Me.GroupBox1.Controls.Add(Me.txt_CDN_V)
        Me.GroupBox1.ForeColor = System.Drawing.Color.White
        Me.GroupBox1.Location = New System.Drawing.Point(15, 151)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(251, 155)
        Me.GroupBox1.TabIndex = 118
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Thông tin vách bể"
        '
        'Label13
        '
        Me.Label13.AutoSize = True
        Me.Label13.BackColor = System.Drawing.Color.FromArgb(CType(CType(59, Byte), Integer), CType(CType(68, Byte), Integer), CType(CType(83, Byte), Integer))
        Me.Label13.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label13.ForeColor = System.Drawing.Color.White
        Me.Label13.Location = New System.Drawing.Point(206, 131)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(29, 13)
        Me.Label13.TabIndex = 106
        Me.Label13.Text = "(mm)"
        '
        'Label14
        '
        Me.Label14.AutoSize = True
        Me.Label14.BackColor = System.Drawing.Color.FromArgb(CType(CType(59, Byte), Integer), CType(CType(68, Byte), Integer), CType(CType(83, Byte), Integer))
        Me.Label14.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label14.ForeColor = System.Drawing.Color.White
        Me.Label14.Location = New System.Drawing.Point(13, 130)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(65, 13)
        Me.Label14.TabIndex = 105
        Me.Label14.Text = "- Dày thành:"
        '
        'txt_B_THANH_V
        '
        Me.txt_B_THANH_V.BackColor = System.Drawing.Color.White
        Me.txt_B_THANH_V.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_B_THANH_V.ForeColor = System.Drawing.Color.Black
        Me.txt_B_THANH_V.Location = New System.Drawing.Point(138, 128)
        Me.txt_B_THANH_V.Name = "txt_B_THANH_V"
        Me.txt_B_THANH_V.Size = New System.Drawing.Size(57, 20)
        Me.txt_B_THANH_V.TabIndex = 104
        Me.txt_B_THANH_V.Text = "300"
        Me.txt_B_THANH_V.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.BackColor = System.Drawing.Color.FromArgb(CType(CType(59, Byte), Integer), CType(CType(68, Byte), Integer), CType(CType(83, Byte), Integer))
        Me.Label10.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label10.ForeColor = System.Drawing.Color.White
        Me.Label10.Location = New System.Drawing.Point(206, 104)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(29, 13)
        Me.Label10.TabIndex = 103
        Me.Label10.Text = "(mm)"
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.BackColor = System.Drawing.Color.FromArgb(CType(CType(59, Byte), Integer), CType(CType(68, Byte), Integer), CType(CType(83, Byte), Integer))
        Me.Label11.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label11.ForeColor = System.Drawing.Color.White
        Me.Label11.Location = New System.Drawing.Point(13, 103)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(56, 13)
        Me.Label11.TabIndex = 102
        Me.Label11.Text = "- Dày đáy:"
        '
        'txt_H_DAY_V
        '
        Me.txt_H_DAY_V.BackColor = System.Drawing.Color.White
        Me.txt_H_DAY_V.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_H_DAY_V.ForeColor = System.Drawing.Color.Black
        Me.txt_H_DAY_V.Location = New System.Drawing.Point(138, 101)
        Me.txt_H_DAY_V.Name = "txt_H_DAY_V"
        Me.txt_H_DAY_V.Size = New System.Drawing.Size(57, 20)
        Me.txt_H_DAY_V.TabIndex = 101
        Me.txt_H_DAY_V.Text = "350"
        Me.txt_H_DAY_V.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.BackColor = System.Drawing.Color.FromArgb(CType(CType(59, Byte), Integer), CType(CType(68, Byte), Integer), CType(CType(83, Byte), Integer))
        Me.Label7.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label7.ForeColor = System.Drawing.Color.White
        Me.Label7.Location = New System.Drawing.Point(206, 77)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(29, 13)
        Me.Label7.TabIndex = 100
        Me.Label7.Text = "(mm)"
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.BackColor = System.Drawing.Color.FromArgb(CType(CType(59, Byte), Integer), CType(CType(68, Byte), Integer), CType(CType(83, Byte), Integer))
        Me.Label9.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label9.ForeColor = System.Drawing.Color.White
        Me.Label9.Location = New System.Drawing.Point(13, 76)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(56, 13)
        Me.Label9.TabIndex = 99
        Me.Label9.Text = "- Dày nắp:"
        '
        'txt_H_NAP_V
        '
        Me.txt_H_NAP_V.BackColor = System.Drawing.Color.White
        Me.txt_H_NAP_V.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_H_NAP_V.ForeColor = System.Drawing.Color.Black
        Me.txt_H_NAP_V.Location = New System.Drawing.Point(138, 74)
        Me.txt_H_NAP_V.Name = "txt_H_NAP_V"
        Me.txt_H_NAP_V.Size = New System.Drawing.Size(57, 20)
        Me.txt_H_NAP_V.TabIndex = 98
        Me.txt_H_NAP_V.Text = "200"
        Me.txt_H_NAP_V.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.BackColor = System.Drawing.Color.FromArgb(CType(CType(59, Byte), Integer), CType(CType(68, Byte), Integer), CType(CType(83, Byte), Integer))
        Me.Label4.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label4.ForeColor = System.Drawing.Color.White
        Me.Label4.Location = New System.Drawing.Point(206, 50)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(29, 13)
        Me.Label4.TabIndex = 97
        Me.Label4.Text = "(mm)"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.BackColor = System.Drawing.Color.FromArgb(CType(CType(59, Byte), Integer), CType(CType(68, Byte), Integer), CType(CType(83, Byte), Integer))
        Me.Label3.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3.ForeColor = System.Drawing.Color.White
        Me.Label3.Location = New System.Drawing.Point(206, 24)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(29, 13)
        Me.Label3.TabIndex = 96
        Me.Label3.Text = "(mm)"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.BackColor = System.Drawing.Color.FromArgb(CType(CType(59, Byte), Integer), CType(CType(68, Byte), Integer), CType(CType(83, Byte), Integer))
        Me.Label2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.ForeColor = System.Drawing.Color.White
        Me.Label2.Location = New System.Drawing.Point(13, 50)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(99, 13)
        Me.Label2.TabIndex = 95
        Me.Label2.Text = "- Cao độ đáy bể:   -"
        '
        'txt_CDD_V
        '
        Me.txt_CDD_V.BackColor = System.Drawing.Color.White
        Me.txt_CDD_V.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_CDD_V.ForeColor = System.Drawing.Color.Black
        Me.txt_CDD_V.Location = New System.Drawing.Point(138, 47)
        Me.txt_CDD_V.Name = "txt_CDD_V"
        Me.txt_CDD_V.Size = New System.Drawing.Size(57, 20)
        Me.txt_CDD_V.TabIndex = 94
        Me.txt_CDD_V.Text = "3500"
        Me.txt_CDD_V.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label12
        '
        Me.Label12.AutoSize = True
        Me.Label12.BackColor = System.Drawing.Color.FromArgb(CType(CType(59, Byte), Integer), CType(CType(68, Byte), Integer), CType(CType(83, Byte), Integer))
        Me.Label12.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label12.ForeColor = System.Drawing.Color.White
        Me.Label12.Location = New System.Drawing.Point(13, 23)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(87, 13)
        Me.Label12.TabIndex = 70
        Me.Label12.Text = "- Cao độ nắp bể:"
        '
        'txt_CDN_V
        '
        Me.txt_CDN_V.BackColor = System.Drawing.Color.White
        Me.txt_CDN_V.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_CDN_V.ForeColor = System.Drawing.Color.Black
        Me.txt_CDN_V.Location = New System.Drawing.Point(138, 20)
        Me.txt_CDN_V.Name = "txt_CDN_V"
        Me.txt_CDN_V.Size = New System.Drawing.Size(57, 20)
        Me.txt_CDN_V.TabIndex = 69
        Me.txt_CDN_V.Text = "0"
        Me.txt_CDN_V.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.BackColor = System.Drawing.Color.FromArgb(CType(CType(59, Byte), Integer), CType(CType(68, Byte), Integer), CType(CType(83, Byte), Integer))
        Me.Label8.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label8.ForeColor = System.Drawing.Color.White
        Me.Label8.Location = New System.Drawing.Point(26, 65)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(77, 13)
        Me.Label8.TabIndex = 117
        Me.Label8.Text = "- Tên vách bể:"
        '
        'txt_Ten_V
        '
        Me.txt_Ten_V.BackColor = System.Drawing.Color.White
        Me.txt_Ten_V.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_Ten_V.ForeColor = System.Drawing.Color.Black
        Me.txt_Ten_V.Location = New System.Drawing.Point(153, 65)
        Me.txt_Ten_V.Name = "txt_Ten_V"
        Me.txt_Ten_V.Size = New System.Drawing.Size(57, 20)
        Me.txt_Ten_V.TabIndex = 116
        Me.txt_Ten_V.Text = "VB1"
        Me.txt_Ten_V.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'btn_new_project
        '
        Me.btn_new_project.BackColor = System.Drawing.Color.FromArgb(CType(CType(33, Byte), Integer), CType(CType(40, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.btn_new_project.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btn_new_project.ForeColor = System.Drawing.Color.White
        Me.btn_new_project.Image = My.Resources.Resources.dwg
        Me.btn_new_project.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btn_new_project.Location = New System.Drawing.Point(446, 510)
        Me.btn_new_project.Name = "btn_new_project"
        Me.btn_new_project.Size = New System.Drawing.Size(84, 55)
        Me.btn_new_project.TabIndex = 115
        Me.btn_new_project.Text = "        Xuất bản vẽ"
        Me.btn_new_project.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.btn_new_project.UseVisualStyleBackColor = False
        '
        'cob_LOAI_VACH
        '
        Me.cob_LOAI_VACH.BackColor = System.Drawing.Color.White
        Me.cob_LOAI_VACH.ForeColor = System.Drawing.Color.Black
        Me.cob_LOAI_VACH.FormattingEnabled = True
        Me.cob_LOAI_VACH.Items.AddRange(New Object() {"Vách biên", "Vách giữa"})
        Me.cob_LOAI_VACH.Location = New System.Drawing.Point(435, 65)
        Me.cob_LOAI_VACH.Name = "cob_LOAI_VACH"
        Me.cob_LOAI_VACH.Size = New System.Drawing.Size(86, 21)
        Me.cob_LOAI_VACH.TabIndex = 114
        Me.cob_LOAI_VACH.Text = "Vách giữa"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.BackColor = System.Drawing.Color.FromArgb(CType(CType(59, Byte), Integer), CType(CType(68, Byte), Integer), CType(CType(83, Byte), Integer))
        Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.ForeColor = System.Drawing.Color.White
        Me.Label1.Location = New System.Drawing.Point(291, 65)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(99, 13)
        Me.Label1.TabIndex = 113
        Me.Label1.Text = "- Chọn loại vách bể"
        '
        'LinkLabel111
        '
        Me.LinkLabel111.AutoSize = True
        Me.LinkLabel111.BackColor = System.Drawing.Color.FromArgb(CType(CType(59, Byte), Integer), CType(CType(68, Byte), Integer), CType(CType(83, Byte), Integer))
        Me.LinkLabel111.DisabledLinkColor = System.Drawing.Color.Orange
        Me.LinkLabel111.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.2!, CType((System.Drawing.FontStyle.Bold Or System.Drawing.FontStyle.Italic), System.Drawing.FontStyle), System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LinkLabel111.ForeColor = System.Drawing.SystemColors.ActiveCaptionText
        Me.LinkLabel111.LinkColor = System.Drawing.Color.Yellow
        Me.LinkLabel111.Location = New System.Drawing.Point(122, 9)
        Me.LinkLabel111.Name = "LinkLabel111"
        Me.LinkLabel111.Size = New System.Drawing.Size(268, 17)
        Me.LinkLabel111.TabIndex = 135
        Me.LinkLabel111.TabStop = True
        Me.LinkLabel111.Text = "Link video hướng dẫn vẽ vách bể ..."
        Me.LinkLabel111.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.LinkLabel111.VisitedLinkColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(0, Byte), Integer))
        '
        'GroupBox6
        '
        Me.GroupBox6.Controls.Add(Me.pic_vallaVan)
        Me.GroupBox6.Controls.Add(Me.pic_youtube)
        Me.GroupBox6.Controls.Add(Me.pic_zalo)
        Me.GroupBox6.Controls.Add(Me.Pic_facebook)
        Me.GroupBox6.ForeColor = System.Drawing.Color.White
        Me.GroupBox6.Location = New System.Drawing.Point(280, 313)
        Me.GroupBox6.Margin = New System.Windows.Forms.Padding(2)
        Me.GroupBox6.Name = "GroupBox6"
        Me.GroupBox6.Padding = New System.Windows.Forms.Padding(2)
        Me.GroupBox6.Size = New System.Drawing.Size(156, 252)
        Me.GroupBox6.TabIndex = 134
        Me.GroupBox6.TabStop = False
        Me.GroupBox6.Text = "vallaVan"
        '
        'pic_vallaVan
        '
        Me.pic_vallaVan.Image = My.Resources.Resources.Logo2
        Me.pic_vallaVan.Location = New System.Drawing.Point(18, 26)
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
        Me.pic_youtube.Location = New System.Drawing.Point(89, 87)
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
        Me.pic_zalo.Location = New System.Drawing.Point(89, 26)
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
        Me.Pic_facebook.Location = New System.Drawing.Point(18, 87)
        Me.Pic_facebook.Margin = New System.Windows.Forms.Padding(2)
        Me.Pic_facebook.Name = "Pic_facebook"
        Me.Pic_facebook.Size = New System.Drawing.Size(50, 50)
        Me.Pic_facebook.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.Pic_facebook.TabIndex = 95
        Me.Pic_facebook.TabStop = False
        '
        'btn_save
        '
        Me.btn_save.BackColor = System.Drawing.Color.FromArgb(CType(CType(33, Byte), Integer), CType(CType(40, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.btn_save.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btn_save.ForeColor = System.Drawing.Color.White
        Me.btn_save.Image = My.Resources.Resources.save
        Me.btn_save.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btn_save.Location = New System.Drawing.Point(447, 382)
        Me.btn_save.Name = "btn_save"
        Me.btn_save.Size = New System.Drawing.Size(84, 55)
        Me.btn_save.TabIndex = 132
        Me.btn_save.Text = "Save"
        Me.btn_save.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.btn_save.UseVisualStyleBackColor = False
        '
        'btn_Open
        '
        Me.btn_Open.BackColor = System.Drawing.Color.FromArgb(CType(CType(33, Byte), Integer), CType(CType(40, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.btn_Open.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btn_Open.ForeColor = System.Drawing.Color.White
        Me.btn_Open.Image = My.Resources.Resources.Open
        Me.btn_Open.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btn_Open.Location = New System.Drawing.Point(447, 318)
        Me.btn_Open.Name = "btn_Open"
        Me.btn_Open.Size = New System.Drawing.Size(84, 55)
        Me.btn_Open.TabIndex = 131
        Me.btn_Open.Text = "Open"
        Me.btn_Open.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.btn_Open.UseVisualStyleBackColor = False
        '
        'btn_Autocad
        '
        Me.btn_Autocad.BackColor = System.Drawing.Color.FromArgb(CType(CType(33, Byte), Integer), CType(CType(40, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.btn_Autocad.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btn_Autocad.ForeColor = System.Drawing.Color.White
        Me.btn_Autocad.Image = My.Resources.Resources.Autocad35
        Me.btn_Autocad.ImageAlign = System.Drawing.ContentAlignment.TopCenter
        Me.btn_Autocad.Location = New System.Drawing.Point(447, 446)
        Me.btn_Autocad.Name = "btn_Autocad"
        Me.btn_Autocad.Size = New System.Drawing.Size(84, 55)
        Me.btn_Autocad.TabIndex = 133
        Me.btn_Autocad.Text = "Vào màn hình AutoCAD"
        Me.btn_Autocad.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.btn_Autocad.UseVisualStyleBackColor = False
        '
        'main_Vach_Be
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(59, Byte), Integer), CType(CType(68, Byte), Integer), CType(CType(83, Byte), Integer))
        Me.ClientSize = New System.Drawing.Size(963, 672)
        Me.Controls.Add(Me.LinkLabel111)
        Me.Controls.Add(Me.GroupBox6)
        Me.Controls.Add(Me.btn_save)
        Me.Controls.Add(Me.btn_Open)
        Me.Controls.Add(Me.btn_Autocad)
        Me.Controls.Add(Me.Picture_2)
        Me.Controls.Add(Me.Label34)
        Me.Controls.Add(Me.txt_TY_LE_HINH)
        Me.Controls.Add(Me.Label35)
        Me.Controls.Add(Me.txt_Norlazo_Ve_V)
        Me.Controls.Add(Me.GroupBox4)
        Me.Controls.Add(Me.GroupBox3)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.txt_SL_V)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.txt_L_V)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.Label8)
        Me.Controls.Add(Me.txt_Ten_V)
        Me.Controls.Add(Me.btn_new_project)
        Me.Controls.Add(Me.cob_LOAI_VACH)
        Me.Controls.Add(Me.Label1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Name = "main_Vach_Be"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "vallaVan-Thiết kế vách bể | www.tankdesign.example"
        CType(Me.Picture_2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox4.ResumeLayout(False)
        Me.GroupBox4.PerformLayout()
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox3.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.GroupBox6.ResumeLayout(False)
        CType(Me.pic_vallaVan, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.pic_youtube, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.pic_zalo, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Pic_facebook, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
End Class
