Partial Class main_thang
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(main_thang))
        Me.Label2 = New System.Windows.Forms.Label()
        Me.txt_so_luong = New System.Windows.Forms.TextBox()
        Me.GroupBox6 = New System.Windows.Forms.GroupBox()
        Me.pic_vallaVan = New System.Windows.Forms.PictureBox()
        Me.pic_youtube = New System.Windows.Forms.PictureBox()
        Me.pic_zalo = New System.Windows.Forms.PictureBox()
        Me.Pic_facebook = New System.Windows.Forms.PictureBox()
        Me.LinkLabel111 = New System.Windows.Forms.LinkLabel()
        Me.Cao_bac_B1 = New System.Windows.Forms.TextBox()
        Me.Label54 = New System.Windows.Forms.Label()
        Me.so_bac_doan_B2 = New System.Windows.Forms.TextBox()
        Me.Label51 = New System.Windows.Forms.Label()
        Me.so_bac_doan_L2 = New System.Windows.Forms.TextBox()
        Me.Label48 = New System.Windows.Forms.Label()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.thang_loai4 = New System.Windows.Forms.RadioButton()
        Me.Ziczac1 = New System.Windows.Forms.RadioButton()
        Me.Ziczac2 = New System.Windows.Forms.RadioButton()
        Me.thang_loai1 = New System.Windows.Forms.RadioButton()
        Me.thang_loai3 = New System.Windows.Forms.RadioButton()
        Me.thang_loai2 = New System.Windows.Forms.RadioButton()
        Me.Label46 = New System.Windows.Forms.Label()
        Me.Ten_Thang = New System.Windows.Forms.TextBox()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.cb_dai = New System.Windows.Forms.CheckBox()
        Me.Label38 = New System.Windows.Forms.Label()
        Me.fa88 = New System.Windows.Forms.TextBox()
        Me.Label39 = New System.Windows.Forms.Label()
        Me.fa8 = New System.Windows.Forms.ComboBox()
        Me.Label43 = New System.Windows.Forms.Label()
        Me.Label45 = New System.Windows.Forms.Label()
        Me.Label34 = New System.Windows.Forms.Label()
        Me.fa77 = New System.Windows.Forms.TextBox()
        Me.Label35 = New System.Windows.Forms.Label()
        Me.fa7 = New System.Windows.Forms.ComboBox()
        Me.Label36 = New System.Windows.Forms.Label()
        Me.Label37 = New System.Windows.Forms.Label()
        Me.Label30 = New System.Windows.Forms.Label()
        Me.fa66 = New System.Windows.Forms.TextBox()
        Me.Label31 = New System.Windows.Forms.Label()
        Me.fa6 = New System.Windows.Forms.ComboBox()
        Me.Label32 = New System.Windows.Forms.Label()
        Me.Label33 = New System.Windows.Forms.Label()
        Me.Label26 = New System.Windows.Forms.Label()
        Me.fa55 = New System.Windows.Forms.TextBox()
        Me.Label27 = New System.Windows.Forms.Label()
        Me.fa5 = New System.Windows.Forms.ComboBox()
        Me.Label28 = New System.Windows.Forms.Label()
        Me.Label29 = New System.Windows.Forms.Label()
        Me.Label21 = New System.Windows.Forms.Label()
        Me.fa44 = New System.Windows.Forms.TextBox()
        Me.Label22 = New System.Windows.Forms.Label()
        Me.fa4 = New System.Windows.Forms.ComboBox()
        Me.Label23 = New System.Windows.Forms.Label()
        Me.Label25 = New System.Windows.Forms.Label()
        Me.Label17 = New System.Windows.Forms.Label()
        Me.fa33 = New System.Windows.Forms.TextBox()
        Me.Label18 = New System.Windows.Forms.Label()
        Me.fa3 = New System.Windows.Forms.ComboBox()
        Me.Label19 = New System.Windows.Forms.Label()
        Me.Label20 = New System.Windows.Forms.Label()
        Me.fa1 = New System.Windows.Forms.ComboBox()
        Me.Label70 = New System.Windows.Forms.Label()
        Me.Label73 = New System.Windows.Forms.Label()
        Me.Label67 = New System.Windows.Forms.Label()
        Me.Label40 = New System.Windows.Forms.Label()
        Me.fa22 = New System.Windows.Forms.TextBox()
        Me.Label41 = New System.Windows.Forms.Label()
        Me.Label42 = New System.Windows.Forms.Label()
        Me.fa11 = New System.Windows.Forms.TextBox()
        Me.fa2 = New System.Windows.Forms.ComboBox()
        Me.Label66 = New System.Windows.Forms.Label()
        Me.Label44 = New System.Windows.Forms.Label()
        Me.GroupBox12 = New System.Windows.Forms.GroupBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Thang_Hbc = New System.Windows.Forms.TextBox()
        Me.Label58 = New System.Windows.Forms.Label()
        Me.Label56 = New System.Windows.Forms.Label()
        Me.Thang_B3 = New System.Windows.Forms.TextBox()
        Me.Label57 = New System.Windows.Forms.Label()
        Me.Label55 = New System.Windows.Forms.Label()
        Me.Label24 = New System.Windows.Forms.Label()
        Me.Thang_L22 = New System.Windows.Forms.TextBox()
        Me.Label47 = New System.Windows.Forms.Label()
        Me.Thang_H3 = New System.Windows.Forms.TextBox()
        Me.lblh3 = New System.Windows.Forms.Label()
        Me.Label15 = New System.Windows.Forms.Label()
        Me.Thang_Hbn = New System.Windows.Forms.TextBox()
        Me.Label16 = New System.Windows.Forms.Label()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.Thang_H2 = New System.Windows.Forms.TextBox()
        Me.Thang_L3 = New System.Windows.Forms.TextBox()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.Thang_H1 = New System.Windows.Forms.TextBox()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Thang_B2 = New System.Windows.Forms.TextBox()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Thang_B1 = New System.Windows.Forms.TextBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label53 = New System.Windows.Forms.Label()
        Me.Label52 = New System.Windows.Forms.Label()
        Me.Label49 = New System.Windows.Forms.Label()
        Me.Thang_L1 = New System.Windows.Forms.TextBox()
        Me.Thang_L2 = New System.Windows.Forms.TextBox()
        Me.Label50 = New System.Windows.Forms.Label()
        Me.Button9 = New System.Windows.Forms.Button()
        Me.Button8 = New System.Windows.Forms.Button()
        Me.Button7 = New System.Windows.Forms.Button()
        Me.btnVe = New System.Windows.Forms.Button()
        Me.thang_loai_3 = New System.Windows.Forms.PictureBox()
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.txt_fa1_dam_ban = New System.Windows.Forms.ComboBox()
        Me.Label69 = New System.Windows.Forms.Label()
        Me.txt_fa2_dam_ban = New System.Windows.Forms.ComboBox()
        Me.Label65 = New System.Windows.Forms.Label()
        Me.Label68 = New System.Windows.Forms.Label()
        Me.txt_fa22_dam_ban = New System.Windows.Forms.TextBox()
        Me.txt_fa11_dam_ban = New System.Windows.Forms.ComboBox()
        Me.Label63 = New System.Windows.Forms.Label()
        Me.Label64 = New System.Windows.Forms.Label()
        Me.Label61 = New System.Windows.Forms.Label()
        Me.Label62 = New System.Windows.Forms.Label()
        Me.txt_h_dam_ban = New System.Windows.Forms.TextBox()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.dam_nghi_ban = New System.Windows.Forms.CheckBox()
        Me.Label14 = New System.Windows.Forms.Label()
        Me.txt_b_dam_ban = New System.Windows.Forms.TextBox()
        Me.dam_nghi_tuong = New System.Windows.Forms.CheckBox()
        Me.GroupBox4 = New System.Windows.Forms.GroupBox()
        Me.txt_fa1_dam_tuong = New System.Windows.Forms.ComboBox()
        Me.Label71 = New System.Windows.Forms.Label()
        Me.txt_fa2_dam_tuong = New System.Windows.Forms.ComboBox()
        Me.Label72 = New System.Windows.Forms.Label()
        Me.Label74 = New System.Windows.Forms.Label()
        Me.txt_fa22_dam_tuong = New System.Windows.Forms.TextBox()
        Me.txt_fa11_dam_tuong = New System.Windows.Forms.ComboBox()
        Me.Label75 = New System.Windows.Forms.Label()
        Me.Label76 = New System.Windows.Forms.Label()
        Me.Label77 = New System.Windows.Forms.Label()
        Me.Label78 = New System.Windows.Forms.Label()
        Me.txt_h_dam_tuong = New System.Windows.Forms.TextBox()
        Me.Label79 = New System.Windows.Forms.Label()
        Me.Label80 = New System.Windows.Forms.Label()
        Me.txt_b_dam_tuong = New System.Windows.Forms.TextBox()
        Me.thang_loai_2 = New System.Windows.Forms.PictureBox()
        Me.thang_loai_1 = New System.Windows.Forms.PictureBox()
        Me.thang_loai_4 = New System.Windows.Forms.PictureBox()
        Me.loai_zic_1 = New System.Windows.Forms.PictureBox()
        Me.loai_zic_2 = New System.Windows.Forms.PictureBox()
        Me.GroupBox6.SuspendLayout()
        CType(Me.pic_vallaVan, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.pic_youtube, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.pic_zalo, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Pic_facebook, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.GroupBox12.SuspendLayout()
        CType(Me.thang_loai_3, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox3.SuspendLayout()
        Me.GroupBox4.SuspendLayout()
        CType(Me.thang_loai_2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.thang_loai_1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.thang_loai_4, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.loai_zic_1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.loai_zic_2, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.ForeColor = System.Drawing.Color.White
        Me.Label2.Location = New System.Drawing.Point(162, 82)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(52, 13)
        Me.Label2.TabIndex = 163
        Me.Label2.Text = "Số lượng:"
        '
        'txt_so_luong
        '
        Me.txt_so_luong.Location = New System.Drawing.Point(227, 78)
        Me.txt_so_luong.Name = "txt_so_luong"
        Me.txt_so_luong.Size = New System.Drawing.Size(45, 20)
        Me.txt_so_luong.TabIndex = 162
        Me.txt_so_luong.Text = "1"
        '
        'GroupBox6
        '
        Me.GroupBox6.Controls.Add(Me.pic_vallaVan)
        Me.GroupBox6.Controls.Add(Me.pic_youtube)
        Me.GroupBox6.Controls.Add(Me.pic_zalo)
        Me.GroupBox6.Controls.Add(Me.Pic_facebook)
        Me.GroupBox6.ForeColor = System.Drawing.Color.White
        Me.GroupBox6.Location = New System.Drawing.Point(782, 29)
        Me.GroupBox6.Margin = New System.Windows.Forms.Padding(2)
        Me.GroupBox6.Name = "GroupBox6"
        Me.GroupBox6.Padding = New System.Windows.Forms.Padding(2)
        Me.GroupBox6.Size = New System.Drawing.Size(176, 357)
        Me.GroupBox6.TabIndex = 161
        Me.GroupBox6.TabStop = False
        Me.GroupBox6.Text = "Kết nối với vallaVan qua các kênh"
        '
        'pic_vallaVan
        '
        Me.pic_vallaVan.Image = My.Resources.Resources.Logo2
        Me.pic_vallaVan.Location = New System.Drawing.Point(9, 70)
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
        Me.pic_youtube.Location = New System.Drawing.Point(92, 169)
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
        Me.pic_zalo.Location = New System.Drawing.Point(92, 68)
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
        Me.Pic_facebook.Location = New System.Drawing.Point(9, 169)
        Me.Pic_facebook.Margin = New System.Windows.Forms.Padding(2)
        Me.Pic_facebook.Name = "Pic_facebook"
        Me.Pic_facebook.Size = New System.Drawing.Size(75, 81)
        Me.Pic_facebook.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.Pic_facebook.TabIndex = 95
        Me.Pic_facebook.TabStop = False
        '
        'LinkLabel111
        '
        Me.LinkLabel111.AutoSize = True
        Me.LinkLabel111.BackColor = System.Drawing.Color.FromArgb(CType(CType(59, Byte), Integer), CType(CType(68, Byte), Integer), CType(CType(83, Byte), Integer))
        Me.LinkLabel111.DisabledLinkColor = System.Drawing.Color.Orange
        Me.LinkLabel111.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.2!, CType((System.Drawing.FontStyle.Bold Or System.Drawing.FontStyle.Italic), System.Drawing.FontStyle), System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LinkLabel111.ForeColor = System.Drawing.SystemColors.ActiveCaptionText
        Me.LinkLabel111.LinkColor = System.Drawing.Color.Yellow
        Me.LinkLabel111.Location = New System.Drawing.Point(458, 7)
        Me.LinkLabel111.Name = "LinkLabel111"
        Me.LinkLabel111.Size = New System.Drawing.Size(242, 17)
        Me.LinkLabel111.TabIndex = 160
        Me.LinkLabel111.TabStop = True
        Me.LinkLabel111.Text = "Video hướng dẫn vẽ thang bộ ..."
        Me.LinkLabel111.VisitedLinkColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(0, Byte), Integer))
        '
        'Cao_bac_B1
        '
        Me.Cao_bac_B1.Location = New System.Drawing.Point(1112, 155)
        Me.Cao_bac_B1.Name = "Cao_bac_B1"
        Me.Cao_bac_B1.Size = New System.Drawing.Size(41, 20)
        Me.Cao_bac_B1.TabIndex = 158
        Me.Cao_bac_B1.Text = "0"
        '
        'Label54
        '
        Me.Label54.AutoSize = True
        Me.Label54.ForeColor = System.Drawing.Color.White
        Me.Label54.Location = New System.Drawing.Point(984, 159)
        Me.Label54.Name = "Label54"
        Me.Label54.Size = New System.Drawing.Size(122, 13)
        Me.Label54.TabIndex = 159
        Me.Label54.Text = "- Cao bậc đầu đoạn B1:"
        '
        'so_bac_doan_B2
        '
        Me.so_bac_doan_B2.Location = New System.Drawing.Point(1127, 188)
        Me.so_bac_doan_B2.Name = "so_bac_doan_B2"
        Me.so_bac_doan_B2.Size = New System.Drawing.Size(35, 20)
        Me.so_bac_doan_B2.TabIndex = 156
        Me.so_bac_doan_B2.Text = "3"
        '
        'Label51
        '
        Me.Label51.AutoSize = True
        Me.Label51.ForeColor = System.Drawing.Color.White
        Me.Label51.Location = New System.Drawing.Point(1026, 192)
        Me.Label51.Name = "Label51"
        Me.Label51.Size = New System.Drawing.Size(97, 13)
        Me.Label51.TabIndex = 157
        Me.Label51.Text = "- Số bậc đoạn B2 :"
        '
        'so_bac_doan_L2
        '
        Me.so_bac_doan_L2.Location = New System.Drawing.Point(1128, 225)
        Me.so_bac_doan_L2.Name = "so_bac_doan_L2"
        Me.so_bac_doan_L2.Size = New System.Drawing.Size(33, 20)
        Me.so_bac_doan_L2.TabIndex = 140
        Me.so_bac_doan_L2.Text = "10"
        '
        'Label48
        '
        Me.Label48.AutoSize = True
        Me.Label48.ForeColor = System.Drawing.Color.White
        Me.Label48.Location = New System.Drawing.Point(1030, 229)
        Me.Label48.Name = "Label48"
        Me.Label48.Size = New System.Drawing.Size(96, 13)
        Me.Label48.TabIndex = 155
        Me.Label48.Text = "- Số bậc đoạn L2 :"
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.thang_loai4)
        Me.GroupBox1.Controls.Add(Me.Ziczac1)
        Me.GroupBox1.Controls.Add(Me.Ziczac2)
        Me.GroupBox1.Controls.Add(Me.thang_loai1)
        Me.GroupBox1.Controls.Add(Me.thang_loai3)
        Me.GroupBox1.Controls.Add(Me.thang_loai2)
        Me.GroupBox1.ForeColor = System.Drawing.Color.White
        Me.GroupBox1.Location = New System.Drawing.Point(12, 27)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(730, 44)
        Me.GroupBox1.TabIndex = 148
        Me.GroupBox1.TabStop = False
        '
        'thang_loai4
        '
        Me.thang_loai4.AutoSize = True
        Me.thang_loai4.ForeColor = System.Drawing.Color.Yellow
        Me.thang_loai4.Location = New System.Drawing.Point(349, 17)
        Me.thang_loai4.Name = "thang_loai4"
        Me.thang_loai4.Size = New System.Drawing.Size(88, 17)
        Me.thang_loai4.TabIndex = 119
        Me.thang_loai4.Text = "Thang Loại 4"
        Me.thang_loai4.UseVisualStyleBackColor = True
        '
        'Ziczac1
        '
        Me.Ziczac1.AutoSize = True
        Me.Ziczac1.ForeColor = System.Drawing.Color.Yellow
        Me.Ziczac1.Location = New System.Drawing.Point(460, 17)
        Me.Ziczac1.Name = "Ziczac1"
        Me.Ziczac1.Size = New System.Drawing.Size(119, 17)
        Me.Ziczac1.TabIndex = 118
        Me.Ziczac1.Text = "Thang Ziczac loại 1"
        Me.Ziczac1.UseVisualStyleBackColor = True
        '
        'Ziczac2
        '
        Me.Ziczac2.AutoSize = True
        Me.Ziczac2.ForeColor = System.Drawing.Color.Yellow
        Me.Ziczac2.Location = New System.Drawing.Point(602, 17)
        Me.Ziczac2.Name = "Ziczac2"
        Me.Ziczac2.Size = New System.Drawing.Size(119, 17)
        Me.Ziczac2.TabIndex = 117
        Me.Ziczac2.Text = "Thang Ziczac loại 2"
        Me.Ziczac2.UseVisualStyleBackColor = True
        '
        'thang_loai1
        '
        Me.thang_loai1.AutoSize = True
        Me.thang_loai1.ForeColor = System.Drawing.Color.Yellow
        Me.thang_loai1.Location = New System.Drawing.Point(21, 17)
        Me.thang_loai1.Name = "thang_loai1"
        Me.thang_loai1.Size = New System.Drawing.Size(84, 17)
        Me.thang_loai1.TabIndex = 114
        Me.thang_loai1.Text = "Thang loại 1"
        Me.thang_loai1.UseVisualStyleBackColor = True
        '
        'thang_loai3
        '
        Me.thang_loai3.AutoSize = True
        Me.thang_loai3.Checked = True
        Me.thang_loai3.ForeColor = System.Drawing.Color.Yellow
        Me.thang_loai3.Location = New System.Drawing.Point(233, 17)
        Me.thang_loai3.Name = "thang_loai3"
        Me.thang_loai3.Size = New System.Drawing.Size(88, 17)
        Me.thang_loai3.TabIndex = 116
        Me.thang_loai3.TabStop = True
        Me.thang_loai3.Text = "Thang Loại 3"
        Me.thang_loai3.UseVisualStyleBackColor = True
        '
        'thang_loai2
        '
        Me.thang_loai2.AutoSize = True
        Me.thang_loai2.ForeColor = System.Drawing.Color.Yellow
        Me.thang_loai2.Location = New System.Drawing.Point(126, 17)
        Me.thang_loai2.Name = "thang_loai2"
        Me.thang_loai2.Size = New System.Drawing.Size(84, 17)
        Me.thang_loai2.TabIndex = 115
        Me.thang_loai2.Text = "Thang loại 2"
        Me.thang_loai2.UseVisualStyleBackColor = True
        '
        'Label46
        '
        Me.Label46.AutoSize = True
        Me.Label46.ForeColor = System.Drawing.Color.White
        Me.Label46.Location = New System.Drawing.Point(18, 83)
        Me.Label46.Name = "Label46"
        Me.Label46.Size = New System.Drawing.Size(59, 13)
        Me.Label46.TabIndex = 139
        Me.Label46.Text = "Tên thang:"
        '
        'Ten_Thang
        '
        Me.Ten_Thang.Location = New System.Drawing.Point(80, 79)
        Me.Ten_Thang.Name = "Ten_Thang"
        Me.Ten_Thang.Size = New System.Drawing.Size(76, 20)
        Me.Ten_Thang.TabIndex = 138
        Me.Ten_Thang.Text = "TB-02"
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.cb_dai)
        Me.GroupBox2.Controls.Add(Me.Label38)
        Me.GroupBox2.Controls.Add(Me.fa88)
        Me.GroupBox2.Controls.Add(Me.Label39)
        Me.GroupBox2.Controls.Add(Me.fa8)
        Me.GroupBox2.Controls.Add(Me.Label43)
        Me.GroupBox2.Controls.Add(Me.Label45)
        Me.GroupBox2.Controls.Add(Me.Label34)
        Me.GroupBox2.Controls.Add(Me.fa77)
        Me.GroupBox2.Controls.Add(Me.Label35)
        Me.GroupBox2.Controls.Add(Me.fa7)
        Me.GroupBox2.Controls.Add(Me.Label36)
        Me.GroupBox2.Controls.Add(Me.Label37)
        Me.GroupBox2.Controls.Add(Me.Label30)
        Me.GroupBox2.Controls.Add(Me.fa66)
        Me.GroupBox2.Controls.Add(Me.Label31)
        Me.GroupBox2.Controls.Add(Me.fa6)
        Me.GroupBox2.Controls.Add(Me.Label32)
        Me.GroupBox2.Controls.Add(Me.Label33)
        Me.GroupBox2.Controls.Add(Me.Label26)
        Me.GroupBox2.Controls.Add(Me.fa55)
        Me.GroupBox2.Controls.Add(Me.Label27)
        Me.GroupBox2.Controls.Add(Me.fa5)
        Me.GroupBox2.Controls.Add(Me.Label28)
        Me.GroupBox2.Controls.Add(Me.Label29)
        Me.GroupBox2.Controls.Add(Me.Label21)
        Me.GroupBox2.Controls.Add(Me.fa44)
        Me.GroupBox2.Controls.Add(Me.Label22)
        Me.GroupBox2.Controls.Add(Me.fa4)
        Me.GroupBox2.Controls.Add(Me.Label23)
        Me.GroupBox2.Controls.Add(Me.Label25)
        Me.GroupBox2.Controls.Add(Me.Label17)
        Me.GroupBox2.Controls.Add(Me.fa33)
        Me.GroupBox2.Controls.Add(Me.Label18)
        Me.GroupBox2.Controls.Add(Me.fa3)
        Me.GroupBox2.Controls.Add(Me.Label19)
        Me.GroupBox2.Controls.Add(Me.Label20)
        Me.GroupBox2.Controls.Add(Me.fa1)
        Me.GroupBox2.Controls.Add(Me.Label70)
        Me.GroupBox2.Controls.Add(Me.Label73)
        Me.GroupBox2.Controls.Add(Me.Label67)
        Me.GroupBox2.Controls.Add(Me.Label40)
        Me.GroupBox2.Controls.Add(Me.fa22)
        Me.GroupBox2.Controls.Add(Me.Label41)
        Me.GroupBox2.Controls.Add(Me.Label42)
        Me.GroupBox2.Controls.Add(Me.fa11)
        Me.GroupBox2.Controls.Add(Me.fa2)
        Me.GroupBox2.Controls.Add(Me.Label66)
        Me.GroupBox2.Controls.Add(Me.Label44)
        Me.GroupBox2.ForeColor = System.Drawing.Color.White
        Me.GroupBox2.Location = New System.Drawing.Point(12, 487)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(260, 335)
        Me.GroupBox2.TabIndex = 141
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Thông số thép"
        '
        'cb_dai
        '
        Me.cb_dai.AutoSize = True
        Me.cb_dai.Location = New System.Drawing.Point(12, 232)
        Me.cb_dai.Margin = New System.Windows.Forms.Padding(2)
        Me.cb_dai.Name = "cb_dai"
        Me.cb_dai.Size = New System.Drawing.Size(180, 17)
        Me.cb_dai.TabIndex = 100
        Me.cb_dai.Text = "Thép bản thang ziczac dạng đai"
        Me.cb_dai.UseVisualStyleBackColor = True
        '
        'Label38
        '
        Me.Label38.AutoSize = True
        Me.Label38.Location = New System.Drawing.Point(225, 210)
        Me.Label38.Name = "Label38"
        Me.Label38.Size = New System.Drawing.Size(29, 13)
        Me.Label38.TabIndex = 99
        Me.Label38.Text = "(mm)"
        '
        'fa88
        '
        Me.fa88.Location = New System.Drawing.Point(178, 206)
        Me.fa88.Name = "fa88"
        Me.fa88.Size = New System.Drawing.Size(38, 20)
        Me.fa88.TabIndex = 95
        Me.fa88.Text = "150"
        '
        'Label39
        '
        Me.Label39.AutoSize = True
        Me.Label39.Location = New System.Drawing.Point(161, 208)
        Me.Label39.Name = "Label39"
        Me.Label39.Size = New System.Drawing.Size(13, 13)
        Me.Label39.TabIndex = 98
        Me.Label39.Text = "a"
        '
        'fa8
        '
        Me.fa8.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.fa8.FormattingEnabled = True
        Me.fa8.Items.AddRange(New Object() {"6", "8", "10", "12", "14", "16", "18", "20", "22", "25", "28"})
        Me.fa8.Location = New System.Drawing.Point(120, 204)
        Me.fa8.Name = "fa8"
        Me.fa8.Size = New System.Drawing.Size(37, 21)
        Me.fa8.TabIndex = 94
        Me.fa8.Text = "10"
        '
        'Label43
        '
        Me.Label43.AutoSize = True
        Me.Label43.Location = New System.Drawing.Point(10, 208)
        Me.Label43.Name = "Label43"
        Me.Label43.Size = New System.Drawing.Size(54, 13)
        Me.Label43.TabIndex = 96
        Me.Label43.Text = "- Fa số 8 :"
        '
        'Label45
        '
        Me.Label45.AutoSize = True
        Me.Label45.Font = New System.Drawing.Font("Symbol", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(2, Byte))
        Me.Label45.Location = New System.Drawing.Point(98, 204)
        Me.Label45.Name = "Label45"
        Me.Label45.Size = New System.Drawing.Size(18, 19)
        Me.Label45.TabIndex = 97
        Me.Label45.Text = "f"
        '
        'Label34
        '
        Me.Label34.AutoSize = True
        Me.Label34.Location = New System.Drawing.Point(225, 182)
        Me.Label34.Name = "Label34"
        Me.Label34.Size = New System.Drawing.Size(29, 13)
        Me.Label34.TabIndex = 93
        Me.Label34.Text = "(mm)"
        '
        'fa77
        '
        Me.fa77.Location = New System.Drawing.Point(178, 178)
        Me.fa77.Name = "fa77"
        Me.fa77.Size = New System.Drawing.Size(38, 20)
        Me.fa77.TabIndex = 89
        Me.fa77.Text = "150"
        '
        'Label35
        '
        Me.Label35.AutoSize = True
        Me.Label35.Location = New System.Drawing.Point(161, 181)
        Me.Label35.Name = "Label35"
        Me.Label35.Size = New System.Drawing.Size(13, 13)
        Me.Label35.TabIndex = 92
        Me.Label35.Text = "a"
        '
        'fa7
        '
        Me.fa7.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.fa7.FormattingEnabled = True
        Me.fa7.Items.AddRange(New Object() {"6", "8", "10", "12", "14", "16", "18", "20", "22", "25", "28"})
        Me.fa7.Location = New System.Drawing.Point(120, 177)
        Me.fa7.Name = "fa7"
        Me.fa7.Size = New System.Drawing.Size(37, 21)
        Me.fa7.TabIndex = 88
        Me.fa7.Text = "10"
        '
        'Label36
        '
        Me.Label36.AutoSize = True
        Me.Label36.Location = New System.Drawing.Point(10, 181)
        Me.Label36.Name = "Label36"
        Me.Label36.Size = New System.Drawing.Size(54, 13)
        Me.Label36.TabIndex = 90
        Me.Label36.Text = "- Fa số 7 :"
        '
        'Label37
        '
        Me.Label37.AutoSize = True
        Me.Label37.Font = New System.Drawing.Font("Symbol", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(2, Byte))
        Me.Label37.Location = New System.Drawing.Point(98, 177)
        Me.Label37.Name = "Label37"
        Me.Label37.Size = New System.Drawing.Size(18, 19)
        Me.Label37.TabIndex = 91
        Me.Label37.Text = "f"
        '
        'Label30
        '
        Me.Label30.AutoSize = True
        Me.Label30.Location = New System.Drawing.Point(225, 155)
        Me.Label30.Name = "Label30"
        Me.Label30.Size = New System.Drawing.Size(29, 13)
        Me.Label30.TabIndex = 87
        Me.Label30.Text = "(mm)"
        '
        'fa66
        '
        Me.fa66.Location = New System.Drawing.Point(178, 151)
        Me.fa66.Name = "fa66"
        Me.fa66.Size = New System.Drawing.Size(38, 20)
        Me.fa66.TabIndex = 83
        Me.fa66.Text = "150"
        '
        'Label31
        '
        Me.Label31.AutoSize = True
        Me.Label31.Location = New System.Drawing.Point(161, 154)
        Me.Label31.Name = "Label31"
        Me.Label31.Size = New System.Drawing.Size(13, 13)
        Me.Label31.TabIndex = 86
        Me.Label31.Text = "a"
        '
        'fa6
        '
        Me.fa6.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.fa6.FormattingEnabled = True
        Me.fa6.Items.AddRange(New Object() {"6", "8", "10", "12", "14", "16", "18", "20", "22", "25", "28"})
        Me.fa6.Location = New System.Drawing.Point(120, 150)
        Me.fa6.Name = "fa6"
        Me.fa6.Size = New System.Drawing.Size(37, 21)
        Me.fa6.TabIndex = 82
        Me.fa6.Text = "12"
        '
        'Label32
        '
        Me.Label32.AutoSize = True
        Me.Label32.Location = New System.Drawing.Point(10, 154)
        Me.Label32.Name = "Label32"
        Me.Label32.Size = New System.Drawing.Size(54, 13)
        Me.Label32.TabIndex = 84
        Me.Label32.Text = "- Fa số 6 :"
        '
        'Label33
        '
        Me.Label33.AutoSize = True
        Me.Label33.Font = New System.Drawing.Font("Symbol", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(2, Byte))
        Me.Label33.Location = New System.Drawing.Point(98, 150)
        Me.Label33.Name = "Label33"
        Me.Label33.Size = New System.Drawing.Size(18, 19)
        Me.Label33.TabIndex = 85
        Me.Label33.Text = "f"
        '
        'Label26
        '
        Me.Label26.AutoSize = True
        Me.Label26.Location = New System.Drawing.Point(225, 128)
        Me.Label26.Name = "Label26"
        Me.Label26.Size = New System.Drawing.Size(29, 13)
        Me.Label26.TabIndex = 81
        Me.Label26.Text = "(mm)"
        '
        'fa55
        '
        Me.fa55.Location = New System.Drawing.Point(178, 124)
        Me.fa55.Name = "fa55"
        Me.fa55.Size = New System.Drawing.Size(38, 20)
        Me.fa55.TabIndex = 77
        Me.fa55.Text = "150"
        '
        'Label27
        '
        Me.Label27.AutoSize = True
        Me.Label27.Location = New System.Drawing.Point(161, 128)
        Me.Label27.Name = "Label27"
        Me.Label27.Size = New System.Drawing.Size(13, 13)
        Me.Label27.TabIndex = 80
        Me.Label27.Text = "a"
        '
        'fa5
        '
        Me.fa5.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.fa5.FormattingEnabled = True
        Me.fa5.Items.AddRange(New Object() {"6", "8", "10", "12", "14", "16", "18", "20", "22", "25", "28"})
        Me.fa5.Location = New System.Drawing.Point(120, 124)
        Me.fa5.Name = "fa5"
        Me.fa5.Size = New System.Drawing.Size(37, 21)
        Me.fa5.TabIndex = 76
        Me.fa5.Text = "12"
        '
        'Label28
        '
        Me.Label28.AutoSize = True
        Me.Label28.Location = New System.Drawing.Point(10, 128)
        Me.Label28.Name = "Label28"
        Me.Label28.Size = New System.Drawing.Size(54, 13)
        Me.Label28.TabIndex = 78
        Me.Label28.Text = "- Fa số 5 :"
        '
        'Label29
        '
        Me.Label29.AutoSize = True
        Me.Label29.Font = New System.Drawing.Font("Symbol", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(2, Byte))
        Me.Label29.Location = New System.Drawing.Point(98, 124)
        Me.Label29.Name = "Label29"
        Me.Label29.Size = New System.Drawing.Size(18, 19)
        Me.Label29.TabIndex = 79
        Me.Label29.Text = "f"
        '
        'Label21
        '
        Me.Label21.AutoSize = True
        Me.Label21.Location = New System.Drawing.Point(225, 102)
        Me.Label21.Name = "Label21"
        Me.Label21.Size = New System.Drawing.Size(29, 13)
        Me.Label21.TabIndex = 75
        Me.Label21.Text = "(mm)"
        '
        'fa44
        '
        Me.fa44.Location = New System.Drawing.Point(178, 98)
        Me.fa44.Name = "fa44"
        Me.fa44.Size = New System.Drawing.Size(38, 20)
        Me.fa44.TabIndex = 71
        Me.fa44.Text = "150"
        '
        'Label22
        '
        Me.Label22.AutoSize = True
        Me.Label22.Location = New System.Drawing.Point(161, 100)
        Me.Label22.Name = "Label22"
        Me.Label22.Size = New System.Drawing.Size(13, 13)
        Me.Label22.TabIndex = 74
        Me.Label22.Text = "a"
        '
        'fa4
        '
        Me.fa4.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.fa4.FormattingEnabled = True
        Me.fa4.Items.AddRange(New Object() {"6", "8", "10", "12", "14", "16", "18", "20", "22", "25", "28"})
        Me.fa4.Location = New System.Drawing.Point(120, 96)
        Me.fa4.Name = "fa4"
        Me.fa4.Size = New System.Drawing.Size(37, 21)
        Me.fa4.TabIndex = 70
        Me.fa4.Text = "12"
        '
        'Label23
        '
        Me.Label23.AutoSize = True
        Me.Label23.Location = New System.Drawing.Point(10, 100)
        Me.Label23.Name = "Label23"
        Me.Label23.Size = New System.Drawing.Size(54, 13)
        Me.Label23.TabIndex = 72
        Me.Label23.Text = "- Fa số 4 :"
        '
        'Label25
        '
        Me.Label25.AutoSize = True
        Me.Label25.Font = New System.Drawing.Font("Symbol", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(2, Byte))
        Me.Label25.Location = New System.Drawing.Point(98, 96)
        Me.Label25.Name = "Label25"
        Me.Label25.Size = New System.Drawing.Size(18, 19)
        Me.Label25.TabIndex = 73
        Me.Label25.Text = "f"
        '
        'Label17
        '
        Me.Label17.AutoSize = True
        Me.Label17.Location = New System.Drawing.Point(225, 74)
        Me.Label17.Name = "Label17"
        Me.Label17.Size = New System.Drawing.Size(29, 13)
        Me.Label17.TabIndex = 69
        Me.Label17.Text = "(mm)"
        '
        'fa33
        '
        Me.fa33.Location = New System.Drawing.Point(178, 70)
        Me.fa33.Name = "fa33"
        Me.fa33.Size = New System.Drawing.Size(38, 20)
        Me.fa33.TabIndex = 65
        Me.fa33.Text = "150"
        '
        'Label18
        '
        Me.Label18.AutoSize = True
        Me.Label18.Location = New System.Drawing.Point(161, 73)
        Me.Label18.Name = "Label18"
        Me.Label18.Size = New System.Drawing.Size(13, 13)
        Me.Label18.TabIndex = 68
        Me.Label18.Text = "a"
        '
        'fa3
        '
        Me.fa3.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.fa3.FormattingEnabled = True
        Me.fa3.Items.AddRange(New Object() {"6", "8", "10", "12", "14", "16", "18", "20", "22", "25", "28"})
        Me.fa3.Location = New System.Drawing.Point(120, 69)
        Me.fa3.Name = "fa3"
        Me.fa3.Size = New System.Drawing.Size(37, 21)
        Me.fa3.TabIndex = 64
        Me.fa3.Text = "12"
        '
        'Label19
        '
        Me.Label19.AutoSize = True
        Me.Label19.Location = New System.Drawing.Point(10, 73)
        Me.Label19.Name = "Label19"
        Me.Label19.Size = New System.Drawing.Size(54, 13)
        Me.Label19.TabIndex = 66
        Me.Label19.Text = "- Fa số 3 :"
        '
        'Label20
        '
        Me.Label20.AutoSize = True
        Me.Label20.Font = New System.Drawing.Font("Symbol", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(2, Byte))
        Me.Label20.Location = New System.Drawing.Point(98, 69)
        Me.Label20.Name = "Label20"
        Me.Label20.Size = New System.Drawing.Size(18, 19)
        Me.Label20.TabIndex = 67
        Me.Label20.Text = "f"
        '
        'fa1
        '
        Me.fa1.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.fa1.FormattingEnabled = True
        Me.fa1.Items.AddRange(New Object() {"6", "8", "10", "12", "14", "16", "18", "20", "22", "25", "28"})
        Me.fa1.Location = New System.Drawing.Point(120, 15)
        Me.fa1.Name = "fa1"
        Me.fa1.Size = New System.Drawing.Size(37, 21)
        Me.fa1.TabIndex = 0
        Me.fa1.Text = "10"
        '
        'Label70
        '
        Me.Label70.AutoSize = True
        Me.Label70.Location = New System.Drawing.Point(225, 47)
        Me.Label70.Name = "Label70"
        Me.Label70.Size = New System.Drawing.Size(29, 13)
        Me.Label70.TabIndex = 63
        Me.Label70.Text = "(mm)"
        '
        'Label73
        '
        Me.Label73.AutoSize = True
        Me.Label73.Location = New System.Drawing.Point(10, 20)
        Me.Label73.Name = "Label73"
        Me.Label73.Size = New System.Drawing.Size(51, 13)
        Me.Label73.TabIndex = 52
        Me.Label73.Text = "- Fa số 1:"
        '
        'Label67
        '
        Me.Label67.AutoSize = True
        Me.Label67.Location = New System.Drawing.Point(225, 20)
        Me.Label67.Name = "Label67"
        Me.Label67.Size = New System.Drawing.Size(29, 13)
        Me.Label67.TabIndex = 62
        Me.Label67.Text = "(mm)"
        '
        'Label40
        '
        Me.Label40.AutoSize = True
        Me.Label40.Font = New System.Drawing.Font("Symbol", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(2, Byte))
        Me.Label40.Location = New System.Drawing.Point(98, 15)
        Me.Label40.Name = "Label40"
        Me.Label40.Size = New System.Drawing.Size(18, 19)
        Me.Label40.TabIndex = 53
        Me.Label40.Text = "f"
        '
        'fa22
        '
        Me.fa22.Location = New System.Drawing.Point(178, 43)
        Me.fa22.Name = "fa22"
        Me.fa22.Size = New System.Drawing.Size(38, 20)
        Me.fa22.TabIndex = 3
        Me.fa22.Text = "150"
        '
        'Label41
        '
        Me.Label41.AutoSize = True
        Me.Label41.Location = New System.Drawing.Point(161, 20)
        Me.Label41.Name = "Label41"
        Me.Label41.Size = New System.Drawing.Size(13, 13)
        Me.Label41.TabIndex = 2
        Me.Label41.Text = "a"
        '
        'Label42
        '
        Me.Label42.AutoSize = True
        Me.Label42.Location = New System.Drawing.Point(161, 46)
        Me.Label42.Name = "Label42"
        Me.Label42.Size = New System.Drawing.Size(13, 13)
        Me.Label42.TabIndex = 60
        Me.Label42.Text = "a"
        '
        'fa11
        '
        Me.fa11.Location = New System.Drawing.Point(178, 16)
        Me.fa11.Name = "fa11"
        Me.fa11.Size = New System.Drawing.Size(38, 20)
        Me.fa11.TabIndex = 56
        Me.fa11.Text = "150"
        '
        'fa2
        '
        Me.fa2.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.fa2.FormattingEnabled = True
        Me.fa2.Items.AddRange(New Object() {"6", "8", "10", "12", "14", "16", "18", "20", "22", "25", "28"})
        Me.fa2.Location = New System.Drawing.Point(120, 42)
        Me.fa2.Name = "fa2"
        Me.fa2.Size = New System.Drawing.Size(37, 21)
        Me.fa2.TabIndex = 1
        Me.fa2.Text = "10"
        '
        'Label66
        '
        Me.Label66.AutoSize = True
        Me.Label66.Location = New System.Drawing.Point(10, 46)
        Me.Label66.Name = "Label66"
        Me.Label66.Size = New System.Drawing.Size(54, 13)
        Me.Label66.TabIndex = 57
        Me.Label66.Text = "- Fa số 2 :"
        '
        'Label44
        '
        Me.Label44.AutoSize = True
        Me.Label44.Font = New System.Drawing.Font("Symbol", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(2, Byte))
        Me.Label44.Location = New System.Drawing.Point(98, 42)
        Me.Label44.Name = "Label44"
        Me.Label44.Size = New System.Drawing.Size(18, 19)
        Me.Label44.TabIndex = 58
        Me.Label44.Text = "f"
        '
        'GroupBox12
        '
        Me.GroupBox12.Controls.Add(Me.Label1)
        Me.GroupBox12.Controls.Add(Me.Thang_Hbc)
        Me.GroupBox12.Controls.Add(Me.Label58)
        Me.GroupBox12.Controls.Add(Me.Label56)
        Me.GroupBox12.Controls.Add(Me.Thang_B3)
        Me.GroupBox12.Controls.Add(Me.Label57)
        Me.GroupBox12.Controls.Add(Me.Label55)
        Me.GroupBox12.Controls.Add(Me.Label24)
        Me.GroupBox12.Controls.Add(Me.Thang_L22)
        Me.GroupBox12.Controls.Add(Me.Label47)
        Me.GroupBox12.Controls.Add(Me.Thang_H3)
        Me.GroupBox12.Controls.Add(Me.lblh3)
        Me.GroupBox12.Controls.Add(Me.Label15)
        Me.GroupBox12.Controls.Add(Me.Thang_Hbn)
        Me.GroupBox12.Controls.Add(Me.Label16)
        Me.GroupBox12.Controls.Add(Me.Label11)
        Me.GroupBox12.Controls.Add(Me.Label9)
        Me.GroupBox12.Controls.Add(Me.Thang_H2)
        Me.GroupBox12.Controls.Add(Me.Thang_L3)
        Me.GroupBox12.Controls.Add(Me.Label12)
        Me.GroupBox12.Controls.Add(Me.Label10)
        Me.GroupBox12.Controls.Add(Me.Label7)
        Me.GroupBox12.Controls.Add(Me.Thang_H1)
        Me.GroupBox12.Controls.Add(Me.Label8)
        Me.GroupBox12.Controls.Add(Me.Label5)
        Me.GroupBox12.Controls.Add(Me.Thang_B2)
        Me.GroupBox12.Controls.Add(Me.Label6)
        Me.GroupBox12.Controls.Add(Me.Label3)
        Me.GroupBox12.Controls.Add(Me.Thang_B1)
        Me.GroupBox12.Controls.Add(Me.Label4)
        Me.GroupBox12.Controls.Add(Me.Label53)
        Me.GroupBox12.Controls.Add(Me.Label52)
        Me.GroupBox12.Controls.Add(Me.Label49)
        Me.GroupBox12.Controls.Add(Me.Thang_L1)
        Me.GroupBox12.Controls.Add(Me.Thang_L2)
        Me.GroupBox12.Controls.Add(Me.Label50)
        Me.GroupBox12.ForeColor = System.Drawing.Color.White
        Me.GroupBox12.Location = New System.Drawing.Point(12, 105)
        Me.GroupBox12.Name = "GroupBox12"
        Me.GroupBox12.Size = New System.Drawing.Size(260, 376)
        Me.GroupBox12.TabIndex = 137
        Me.GroupBox12.TabStop = False
        Me.GroupBox12.Text = "Thông số kích thước"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(223, 318)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(29, 13)
        Me.Label1.TabIndex = 61
        Me.Label1.Text = "(mm)"
        '
        'Thang_Hbc
        '
        Me.Thang_Hbc.Location = New System.Drawing.Point(153, 315)
        Me.Thang_Hbc.Name = "Thang_Hbc"
        Me.Thang_Hbc.Size = New System.Drawing.Size(63, 20)
        Me.Thang_Hbc.TabIndex = 59
        Me.Thang_Hbc.Text = "150"
        '
        'Label58
        '
        Me.Label58.AutoSize = True
        Me.Label58.Location = New System.Drawing.Point(6, 319)
        Me.Label58.Name = "Label58"
        Me.Label58.Size = New System.Drawing.Size(111, 13)
        Me.Label58.TabIndex = 60
        Me.Label58.Text = "- Chiều cao bậc Hbc :"
        '
        'Label56
        '
        Me.Label56.AutoSize = True
        Me.Label56.Location = New System.Drawing.Point(223, 202)
        Me.Label56.Name = "Label56"
        Me.Label56.Size = New System.Drawing.Size(29, 13)
        Me.Label56.TabIndex = 58
        Me.Label56.Text = "(mm)"
        '
        'Thang_B3
        '
        Me.Thang_B3.Location = New System.Drawing.Point(153, 199)
        Me.Thang_B3.Name = "Thang_B3"
        Me.Thang_B3.Size = New System.Drawing.Size(63, 20)
        Me.Thang_B3.TabIndex = 56
        Me.Thang_B3.Text = "1500"
        '
        'Label57
        '
        Me.Label57.AutoSize = True
        Me.Label57.Location = New System.Drawing.Point(6, 203)
        Me.Label57.Name = "Label57"
        Me.Label57.Size = New System.Drawing.Size(88, 13)
        Me.Label57.TabIndex = 57
        Me.Label57.Text = "- Kích thước B3 :"
        '
        'Label55
        '
        Me.Label55.AutoSize = True
        Me.Label55.Location = New System.Drawing.Point(223, 86)
        Me.Label55.Name = "Label55"
        Me.Label55.Size = New System.Drawing.Size(29, 13)
        Me.Label55.TabIndex = 55
        Me.Label55.Text = "(mm)"
        '
        'Label24
        '
        Me.Label24.AutoSize = True
        Me.Label24.Location = New System.Drawing.Point(6, 87)
        Me.Label24.Name = "Label24"
        Me.Label24.Size = New System.Drawing.Size(91, 13)
        Me.Label24.TabIndex = 54
        Me.Label24.Text = "- Kích thước L2* :"
        '
        'Thang_L22
        '
        Me.Thang_L22.Location = New System.Drawing.Point(153, 83)
        Me.Thang_L22.Name = "Thang_L22"
        Me.Thang_L22.Size = New System.Drawing.Size(63, 20)
        Me.Thang_L22.TabIndex = 4
        Me.Thang_L22.Text = "2500"
        '
        'Label47
        '
        Me.Label47.AutoSize = True
        Me.Label47.Location = New System.Drawing.Point(223, 289)
        Me.Label47.Name = "Label47"
        Me.Label47.Size = New System.Drawing.Size(29, 13)
        Me.Label47.TabIndex = 53
        Me.Label47.Text = "(mm)"
        '
        'Thang_H3
        '
        Me.Thang_H3.Location = New System.Drawing.Point(153, 286)
        Me.Thang_H3.Name = "Thang_H3"
        Me.Thang_H3.Size = New System.Drawing.Size(63, 20)
        Me.Thang_H3.TabIndex = 51
        Me.Thang_H3.Text = "1200"
        '
        'lblh3
        '
        Me.lblh3.AutoSize = True
        Me.lblh3.Location = New System.Drawing.Point(6, 290)
        Me.lblh3.Name = "lblh3"
        Me.lblh3.Size = New System.Drawing.Size(89, 13)
        Me.lblh3.TabIndex = 52
        Me.lblh3.Text = "- Kích thước H3 :"
        '
        'Label15
        '
        Me.Label15.AutoSize = True
        Me.Label15.Location = New System.Drawing.Point(226, 347)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New System.Drawing.Size(29, 13)
        Me.Label15.TabIndex = 50
        Me.Label15.Text = "(mm)"
        '
        'Thang_Hbn
        '
        Me.Thang_Hbn.Location = New System.Drawing.Point(153, 344)
        Me.Thang_Hbn.Name = "Thang_Hbn"
        Me.Thang_Hbn.Size = New System.Drawing.Size(63, 20)
        Me.Thang_Hbn.TabIndex = 48
        Me.Thang_Hbn.Text = "120"
        '
        'Label16
        '
        Me.Label16.AutoSize = True
        Me.Label16.Location = New System.Drawing.Point(6, 348)
        Me.Label16.Name = "Label16"
        Me.Label16.Size = New System.Drawing.Size(112, 13)
        Me.Label16.TabIndex = 49
        Me.Label16.Text = "- Dày bản thang Hbn :"
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.Location = New System.Drawing.Point(225, 115)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(29, 13)
        Me.Label11.TabIndex = 44
        Me.Label11.Text = "(mm)"
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Location = New System.Drawing.Point(223, 260)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(29, 13)
        Me.Label9.TabIndex = 41
        Me.Label9.Text = "(mm)"
        '
        'Thang_H2
        '
        Me.Thang_H2.Location = New System.Drawing.Point(153, 257)
        Me.Thang_H2.Name = "Thang_H2"
        Me.Thang_H2.Size = New System.Drawing.Size(63, 20)
        Me.Thang_H2.TabIndex = 8
        Me.Thang_H2.Text = "900"
        '
        'Thang_L3
        '
        Me.Thang_L3.Location = New System.Drawing.Point(153, 112)
        Me.Thang_L3.Name = "Thang_L3"
        Me.Thang_L3.Size = New System.Drawing.Size(63, 20)
        Me.Thang_L3.TabIndex = 2
        Me.Thang_L3.Text = "1200"
        '
        'Label12
        '
        Me.Label12.AutoSize = True
        Me.Label12.Location = New System.Drawing.Point(6, 116)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(87, 13)
        Me.Label12.TabIndex = 43
        Me.Label12.Text = "- Kích thước L3 :"
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Location = New System.Drawing.Point(6, 261)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(89, 13)
        Me.Label10.TabIndex = 40
        Me.Label10.Text = "- Kích thước H2 :"
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(223, 231)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(29, 13)
        Me.Label7.TabIndex = 38
        Me.Label7.Text = "(mm)"
        '
        'Thang_H1
        '
        Me.Thang_H1.Location = New System.Drawing.Point(153, 228)
        Me.Thang_H1.Name = "Thang_H1"
        Me.Thang_H1.Size = New System.Drawing.Size(63, 20)
        Me.Thang_H1.TabIndex = 7
        Me.Thang_H1.Text = "1500"
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(6, 232)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(92, 13)
        Me.Label8.TabIndex = 37
        Me.Label8.Text = "- Kích thước H1 : "
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(223, 173)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(29, 13)
        Me.Label5.TabIndex = 35
        Me.Label5.Text = "(mm)"
        '
        'Thang_B2
        '
        Me.Thang_B2.Location = New System.Drawing.Point(153, 170)
        Me.Thang_B2.Name = "Thang_B2"
        Me.Thang_B2.Size = New System.Drawing.Size(63, 20)
        Me.Thang_B2.TabIndex = 6
        Me.Thang_B2.Text = "900"
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(6, 174)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(88, 13)
        Me.Label6.TabIndex = 34
        Me.Label6.Text = "- Kích thước B2 :"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(223, 144)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(29, 13)
        Me.Label3.TabIndex = 32
        Me.Label3.Text = "(mm)"
        '
        'Thang_B1
        '
        Me.Thang_B1.Location = New System.Drawing.Point(153, 141)
        Me.Thang_B1.Name = "Thang_B1"
        Me.Thang_B1.Size = New System.Drawing.Size(63, 20)
        Me.Thang_B1.TabIndex = 5
        Me.Thang_B1.Text = "1200"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(6, 145)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(88, 13)
        Me.Label4.TabIndex = 31
        Me.Label4.Text = "- Kích thước B1 :"
        '
        'Label53
        '
        Me.Label53.AutoSize = True
        Me.Label53.Location = New System.Drawing.Point(223, 28)
        Me.Label53.Name = "Label53"
        Me.Label53.Size = New System.Drawing.Size(29, 13)
        Me.Label53.TabIndex = 19
        Me.Label53.Text = "(mm)"
        '
        'Label52
        '
        Me.Label52.AutoSize = True
        Me.Label52.Location = New System.Drawing.Point(225, 57)
        Me.Label52.Name = "Label52"
        Me.Label52.Size = New System.Drawing.Size(29, 13)
        Me.Label52.TabIndex = 18
        Me.Label52.Text = "(mm)"
        '
        'Label49
        '
        Me.Label49.AutoSize = True
        Me.Label49.Location = New System.Drawing.Point(6, 29)
        Me.Label49.Name = "Label49"
        Me.Label49.Size = New System.Drawing.Size(87, 13)
        Me.Label49.TabIndex = 12
        Me.Label49.Text = "- Kích thước L1 :"
        '
        'Thang_L1
        '
        Me.Thang_L1.Location = New System.Drawing.Point(153, 25)
        Me.Thang_L1.Name = "Thang_L1"
        Me.Thang_L1.Size = New System.Drawing.Size(63, 20)
        Me.Thang_L1.TabIndex = 0
        Me.Thang_L1.Text = "1500"
        '
        'Thang_L2
        '
        Me.Thang_L2.Location = New System.Drawing.Point(153, 54)
        Me.Thang_L2.Name = "Thang_L2"
        Me.Thang_L2.Size = New System.Drawing.Size(63, 20)
        Me.Thang_L2.TabIndex = 1
        Me.Thang_L2.Text = "2700"
        '
        'Label50
        '
        Me.Label50.AutoSize = True
        Me.Label50.Location = New System.Drawing.Point(6, 58)
        Me.Label50.Name = "Label50"
        Me.Label50.Size = New System.Drawing.Size(87, 13)
        Me.Label50.TabIndex = 14
        Me.Label50.Text = "- Kích thước L2 :"
        '
        'Button9
        '
        Me.Button9.BackColor = System.Drawing.Color.FromArgb(CType(CType(33, Byte), Integer), CType(CType(40, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.Button9.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Button9.ForeColor = System.Drawing.Color.White
        Me.Button9.Image = My.Resources.Resources.save
        Me.Button9.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.Button9.Location = New System.Drawing.Point(874, 505)
        Me.Button9.Name = "Button9"
        Me.Button9.Size = New System.Drawing.Size(89, 44)
        Me.Button9.TabIndex = 147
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
        Me.Button8.Location = New System.Drawing.Point(874, 437)
        Me.Button8.Name = "Button8"
        Me.Button8.Size = New System.Drawing.Size(89, 44)
        Me.Button8.TabIndex = 146
        Me.Button8.Text = "Open"
        Me.Button8.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.Button8.UseVisualStyleBackColor = False
        '
        'Button7
        '
        Me.Button7.BackColor = System.Drawing.Color.FromArgb(CType(CType(33, Byte), Integer), CType(CType(40, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.Button7.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Button7.ForeColor = System.Drawing.Color.White
        Me.Button7.Image = My.Resources.Resources.Autocad35
        Me.Button7.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.Button7.Location = New System.Drawing.Point(653, 621)
        Me.Button7.Name = "Button7"
        Me.Button7.Size = New System.Drawing.Size(89, 44)
        Me.Button7.TabIndex = 145
        Me.Button7.Text = "Vào màn hình AutoCAD"
        Me.Button7.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.Button7.UseVisualStyleBackColor = False
        '
        'btnVe
        '
        Me.btnVe.BackColor = System.Drawing.Color.FromArgb(CType(CType(33, Byte), Integer), CType(CType(40, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.btnVe.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnVe.ForeColor = System.Drawing.Color.White
        Me.btnVe.Image = CType(resources.GetObject("btnVe.Image"), System.Drawing.Image)
        Me.btnVe.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnVe.Location = New System.Drawing.Point(874, 571)
        Me.btnVe.Name = "btnVe"
        Me.btnVe.Size = New System.Drawing.Size(89, 44)
        Me.btnVe.TabIndex = 142
        Me.btnVe.Text = "Xuất bản vẽ"
        Me.btnVe.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.btnVe.UseVisualStyleBackColor = False
        '
        'thang_loai_3
        '
        Me.thang_loai_3.Image = CType(resources.GetObject("thang_loai_3.Image"), System.Drawing.Image)
        Me.thang_loai_3.Location = New System.Drawing.Point(278, 110)
        Me.thang_loai_3.Name = "thang_loai_3"
        Me.thang_loai_3.Size = New System.Drawing.Size(464, 555)
        Me.thang_loai_3.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.thang_loai_3.TabIndex = 150
        Me.thang_loai_3.TabStop = False
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.txt_fa1_dam_ban)
        Me.GroupBox3.Controls.Add(Me.Label69)
        Me.GroupBox3.Controls.Add(Me.txt_fa2_dam_ban)
        Me.GroupBox3.Controls.Add(Me.Label65)
        Me.GroupBox3.Controls.Add(Me.Label68)
        Me.GroupBox3.Controls.Add(Me.txt_fa22_dam_ban)
        Me.GroupBox3.Controls.Add(Me.txt_fa11_dam_ban)
        Me.GroupBox3.Controls.Add(Me.Label63)
        Me.GroupBox3.Controls.Add(Me.Label64)
        Me.GroupBox3.Controls.Add(Me.Label61)
        Me.GroupBox3.Controls.Add(Me.Label62)
        Me.GroupBox3.Controls.Add(Me.txt_h_dam_ban)
        Me.GroupBox3.Controls.Add(Me.Label13)
        Me.GroupBox3.Controls.Add(Me.dam_nghi_ban)
        Me.GroupBox3.Controls.Add(Me.Label14)
        Me.GroupBox3.Controls.Add(Me.txt_b_dam_ban)
        Me.GroupBox3.ForeColor = System.Drawing.Color.White
        Me.GroupBox3.Location = New System.Drawing.Point(278, 671)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(205, 151)
        Me.GroupBox3.TabIndex = 167
        Me.GroupBox3.TabStop = False
        '
        'txt_fa1_dam_ban
        '
        Me.txt_fa1_dam_ban.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.txt_fa1_dam_ban.FormattingEnabled = True
        Me.txt_fa1_dam_ban.Items.AddRange(New Object() {"4", "6", "8"})
        Me.txt_fa1_dam_ban.Location = New System.Drawing.Point(89, 87)
        Me.txt_fa1_dam_ban.Name = "txt_fa1_dam_ban"
        Me.txt_fa1_dam_ban.Size = New System.Drawing.Size(37, 21)
        Me.txt_fa1_dam_ban.TabIndex = 114
        Me.txt_fa1_dam_ban.Text = "4"
        '
        'Label69
        '
        Me.Label69.AutoSize = True
        Me.Label69.Location = New System.Drawing.Point(6, 123)
        Me.Label69.Name = "Label69"
        Me.Label69.Size = New System.Drawing.Size(59, 13)
        Me.Label69.TabIndex = 113
        Me.Label69.Text = "- Thép đai:"
        '
        'txt_fa2_dam_ban
        '
        Me.txt_fa2_dam_ban.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.txt_fa2_dam_ban.FormattingEnabled = True
        Me.txt_fa2_dam_ban.Items.AddRange(New Object() {"6", "8", "10", "12", "14", "16", "18", "20", "22", "25", "28"})
        Me.txt_fa2_dam_ban.Location = New System.Drawing.Point(89, 119)
        Me.txt_fa2_dam_ban.Name = "txt_fa2_dam_ban"
        Me.txt_fa2_dam_ban.Size = New System.Drawing.Size(37, 21)
        Me.txt_fa2_dam_ban.TabIndex = 109
        Me.txt_fa2_dam_ban.Text = "6"
        '
        'Label65
        '
        Me.Label65.AutoSize = True
        Me.Label65.Font = New System.Drawing.Font("Symbol", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(2, Byte))
        Me.Label65.Location = New System.Drawing.Point(67, 119)
        Me.Label65.Name = "Label65"
        Me.Label65.Size = New System.Drawing.Size(18, 19)
        Me.Label65.TabIndex = 111
        Me.Label65.Text = "f"
        '
        'Label68
        '
        Me.Label68.AutoSize = True
        Me.Label68.Location = New System.Drawing.Point(131, 124)
        Me.Label68.Name = "Label68"
        Me.Label68.Size = New System.Drawing.Size(13, 13)
        Me.Label68.TabIndex = 110
        Me.Label68.Text = "a"
        '
        'txt_fa22_dam_ban
        '
        Me.txt_fa22_dam_ban.Location = New System.Drawing.Point(150, 120)
        Me.txt_fa22_dam_ban.Name = "txt_fa22_dam_ban"
        Me.txt_fa22_dam_ban.Size = New System.Drawing.Size(38, 20)
        Me.txt_fa22_dam_ban.TabIndex = 112
        Me.txt_fa22_dam_ban.Text = "200"
        '
        'txt_fa11_dam_ban
        '
        Me.txt_fa11_dam_ban.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.txt_fa11_dam_ban.FormattingEnabled = True
        Me.txt_fa11_dam_ban.Items.AddRange(New Object() {"6", "8", "10", "12", "14", "16", "18", "20", "22", "25", "28"})
        Me.txt_fa11_dam_ban.Location = New System.Drawing.Point(151, 88)
        Me.txt_fa11_dam_ban.Name = "txt_fa11_dam_ban"
        Me.txt_fa11_dam_ban.Size = New System.Drawing.Size(37, 21)
        Me.txt_fa11_dam_ban.TabIndex = 106
        Me.txt_fa11_dam_ban.Text = "20"
        '
        'Label63
        '
        Me.Label63.AutoSize = True
        Me.Label63.Location = New System.Drawing.Point(6, 92)
        Me.Label63.Name = "Label63"
        Me.Label63.Size = New System.Drawing.Size(72, 13)
        Me.Label63.TabIndex = 107
        Me.Label63.Text = "- Thép chính:"
        '
        'Label64
        '
        Me.Label64.AutoSize = True
        Me.Label64.Font = New System.Drawing.Font("Symbol", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(2, Byte))
        Me.Label64.Location = New System.Drawing.Point(130, 87)
        Me.Label64.Name = "Label64"
        Me.Label64.Size = New System.Drawing.Size(18, 19)
        Me.Label64.TabIndex = 108
        Me.Label64.Text = "f"
        '
        'Label61
        '
        Me.Label61.AutoSize = True
        Me.Label61.Location = New System.Drawing.Point(159, 60)
        Me.Label61.Name = "Label61"
        Me.Label61.Size = New System.Drawing.Size(29, 13)
        Me.Label61.TabIndex = 105
        Me.Label61.Text = "(mm)"
        '
        'Label62
        '
        Me.Label62.AutoSize = True
        Me.Label62.Location = New System.Drawing.Point(6, 60)
        Me.Label62.Name = "Label62"
        Me.Label62.Size = New System.Drawing.Size(35, 13)
        Me.Label62.TabIndex = 104
        Me.Label62.Text = "- Cao:"
        '
        'txt_h_dam_ban
        '
        Me.txt_h_dam_ban.Location = New System.Drawing.Point(89, 57)
        Me.txt_h_dam_ban.Name = "txt_h_dam_ban"
        Me.txt_h_dam_ban.Size = New System.Drawing.Size(63, 20)
        Me.txt_h_dam_ban.TabIndex = 103
        Me.txt_h_dam_ban.Text = "300"
        '
        'Label13
        '
        Me.Label13.AutoSize = True
        Me.Label13.Location = New System.Drawing.Point(159, 28)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(29, 13)
        Me.Label13.TabIndex = 64
        Me.Label13.Text = "(mm)"
        '
        'dam_nghi_ban
        '
        Me.dam_nghi_ban.AutoSize = True
        Me.dam_nghi_ban.Location = New System.Drawing.Point(5, 0)
        Me.dam_nghi_ban.Margin = New System.Windows.Forms.Padding(2)
        Me.dam_nghi_ban.Name = "dam_nghi_ban"
        Me.dam_nghi_ban.Size = New System.Drawing.Size(121, 17)
        Me.dam_nghi_ban.TabIndex = 102
        Me.dam_nghi_ban.Text = "Dầm chiếu nghỉ bản"
        Me.dam_nghi_ban.UseVisualStyleBackColor = True
        '
        'Label14
        '
        Me.Label14.AutoSize = True
        Me.Label14.Location = New System.Drawing.Point(6, 28)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(42, 13)
        Me.Label14.TabIndex = 63
        Me.Label14.Text = "- Rộng:"
        '
        'txt_b_dam_ban
        '
        Me.txt_b_dam_ban.Location = New System.Drawing.Point(89, 25)
        Me.txt_b_dam_ban.Name = "txt_b_dam_ban"
        Me.txt_b_dam_ban.Size = New System.Drawing.Size(63, 20)
        Me.txt_b_dam_ban.TabIndex = 62
        Me.txt_b_dam_ban.Text = "220"
        '
        'dam_nghi_tuong
        '
        Me.dam_nghi_tuong.AutoSize = True
        Me.dam_nghi_tuong.Checked = True
        Me.dam_nghi_tuong.CheckState = System.Windows.Forms.CheckState.Checked
        Me.dam_nghi_tuong.Location = New System.Drawing.Point(5, 0)
        Me.dam_nghi_tuong.Margin = New System.Windows.Forms.Padding(2)
        Me.dam_nghi_tuong.Name = "dam_nghi_tuong"
        Me.dam_nghi_tuong.Size = New System.Drawing.Size(130, 17)
        Me.dam_nghi_tuong.TabIndex = 102
        Me.dam_nghi_tuong.Text = "Dầm chiếu nghỉ tường"
        Me.dam_nghi_tuong.UseVisualStyleBackColor = True
        '
        'GroupBox4
        '
        Me.GroupBox4.Controls.Add(Me.txt_fa1_dam_tuong)
        Me.GroupBox4.Controls.Add(Me.Label71)
        Me.GroupBox4.Controls.Add(Me.txt_fa2_dam_tuong)
        Me.GroupBox4.Controls.Add(Me.Label72)
        Me.GroupBox4.Controls.Add(Me.Label74)
        Me.GroupBox4.Controls.Add(Me.txt_fa22_dam_tuong)
        Me.GroupBox4.Controls.Add(Me.txt_fa11_dam_tuong)
        Me.GroupBox4.Controls.Add(Me.Label75)
        Me.GroupBox4.Controls.Add(Me.Label76)
        Me.GroupBox4.Controls.Add(Me.Label77)
        Me.GroupBox4.Controls.Add(Me.Label78)
        Me.GroupBox4.Controls.Add(Me.txt_h_dam_tuong)
        Me.GroupBox4.Controls.Add(Me.Label79)
        Me.GroupBox4.Controls.Add(Me.dam_nghi_tuong)
        Me.GroupBox4.Controls.Add(Me.Label80)
        Me.GroupBox4.Controls.Add(Me.txt_b_dam_tuong)
        Me.GroupBox4.ForeColor = System.Drawing.Color.White
        Me.GroupBox4.Location = New System.Drawing.Point(495, 671)
        Me.GroupBox4.Name = "GroupBox4"
        Me.GroupBox4.Size = New System.Drawing.Size(205, 151)
        Me.GroupBox4.TabIndex = 168
        Me.GroupBox4.TabStop = False
        '
        'txt_fa1_dam_tuong
        '
        Me.txt_fa1_dam_tuong.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.txt_fa1_dam_tuong.FormattingEnabled = True
        Me.txt_fa1_dam_tuong.Items.AddRange(New Object() {"4", "6", "8"})
        Me.txt_fa1_dam_tuong.Location = New System.Drawing.Point(89, 87)
        Me.txt_fa1_dam_tuong.Name = "txt_fa1_dam_tuong"
        Me.txt_fa1_dam_tuong.Size = New System.Drawing.Size(37, 21)
        Me.txt_fa1_dam_tuong.TabIndex = 114
        Me.txt_fa1_dam_tuong.Text = "4"
        '
        'Label71
        '
        Me.Label71.AutoSize = True
        Me.Label71.Location = New System.Drawing.Point(6, 123)
        Me.Label71.Name = "Label71"
        Me.Label71.Size = New System.Drawing.Size(59, 13)
        Me.Label71.TabIndex = 113
        Me.Label71.Text = "- Thép đai:"
        '
        'txt_fa2_dam_tuong
        '
        Me.txt_fa2_dam_tuong.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.txt_fa2_dam_tuong.FormattingEnabled = True
        Me.txt_fa2_dam_tuong.Items.AddRange(New Object() {"6", "8", "10", "12", "14", "16", "18", "20", "22", "25", "28"})
        Me.txt_fa2_dam_tuong.Location = New System.Drawing.Point(89, 119)
        Me.txt_fa2_dam_tuong.Name = "txt_fa2_dam_tuong"
        Me.txt_fa2_dam_tuong.Size = New System.Drawing.Size(37, 21)
        Me.txt_fa2_dam_tuong.TabIndex = 109
        Me.txt_fa2_dam_tuong.Text = "6"
        '
        'Label72
        '
        Me.Label72.AutoSize = True
        Me.Label72.Font = New System.Drawing.Font("Symbol", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(2, Byte))
        Me.Label72.Location = New System.Drawing.Point(67, 119)
        Me.Label72.Name = "Label72"
        Me.Label72.Size = New System.Drawing.Size(18, 19)
        Me.Label72.TabIndex = 111
        Me.Label72.Text = "f"
        '
        'Label74
        '
        Me.Label74.AutoSize = True
        Me.Label74.Location = New System.Drawing.Point(131, 124)
        Me.Label74.Name = "Label74"
        Me.Label74.Size = New System.Drawing.Size(13, 13)
        Me.Label74.TabIndex = 110
        Me.Label74.Text = "a"
        '
        'txt_fa22_dam_tuong
        '
        Me.txt_fa22_dam_tuong.Location = New System.Drawing.Point(150, 120)
        Me.txt_fa22_dam_tuong.Name = "txt_fa22_dam_tuong"
        Me.txt_fa22_dam_tuong.Size = New System.Drawing.Size(38, 20)
        Me.txt_fa22_dam_tuong.TabIndex = 112
        Me.txt_fa22_dam_tuong.Text = "200"
        '
        'txt_fa11_dam_tuong
        '
        Me.txt_fa11_dam_tuong.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.txt_fa11_dam_tuong.FormattingEnabled = True
        Me.txt_fa11_dam_tuong.Items.AddRange(New Object() {"6", "8", "10", "12", "14", "16", "18", "20", "22", "25", "28"})
        Me.txt_fa11_dam_tuong.Location = New System.Drawing.Point(151, 88)
        Me.txt_fa11_dam_tuong.Name = "txt_fa11_dam_tuong"
        Me.txt_fa11_dam_tuong.Size = New System.Drawing.Size(37, 21)
        Me.txt_fa11_dam_tuong.TabIndex = 106
        Me.txt_fa11_dam_tuong.Text = "20"
        '
        'Label75
        '
        Me.Label75.AutoSize = True
        Me.Label75.Location = New System.Drawing.Point(6, 92)
        Me.Label75.Name = "Label75"
        Me.Label75.Size = New System.Drawing.Size(72, 13)
        Me.Label75.TabIndex = 107
        Me.Label75.Text = "- Thép chính:"
        '
        'Label76
        '
        Me.Label76.AutoSize = True
        Me.Label76.Font = New System.Drawing.Font("Symbol", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(2, Byte))
        Me.Label76.Location = New System.Drawing.Point(130, 87)
        Me.Label76.Name = "Label76"
        Me.Label76.Size = New System.Drawing.Size(18, 19)
        Me.Label76.TabIndex = 108
        Me.Label76.Text = "f"
        '
        'Label77
        '
        Me.Label77.AutoSize = True
        Me.Label77.Location = New System.Drawing.Point(159, 60)
        Me.Label77.Name = "Label77"
        Me.Label77.Size = New System.Drawing.Size(29, 13)
        Me.Label77.TabIndex = 105
        Me.Label77.Text = "(mm)"
        '
        'Label78
        '
        Me.Label78.AutoSize = True
        Me.Label78.Location = New System.Drawing.Point(6, 60)
        Me.Label78.Name = "Label78"
        Me.Label78.Size = New System.Drawing.Size(35, 13)
        Me.Label78.TabIndex = 104
        Me.Label78.Text = "- Cao:"
        '
        'txt_h_dam_tuong
        '
        Me.txt_h_dam_tuong.Location = New System.Drawing.Point(89, 57)
        Me.txt_h_dam_tuong.Name = "txt_h_dam_tuong"
        Me.txt_h_dam_tuong.Size = New System.Drawing.Size(63, 20)
        Me.txt_h_dam_tuong.TabIndex = 103
        Me.txt_h_dam_tuong.Text = "300"
        '
        'Label79
        '
        Me.Label79.AutoSize = True
        Me.Label79.Location = New System.Drawing.Point(159, 28)
        Me.Label79.Name = "Label79"
        Me.Label79.Size = New System.Drawing.Size(29, 13)
        Me.Label79.TabIndex = 64
        Me.Label79.Text = "(mm)"
        '
        'Label80
        '
        Me.Label80.AutoSize = True
        Me.Label80.Location = New System.Drawing.Point(6, 28)
        Me.Label80.Name = "Label80"
        Me.Label80.Size = New System.Drawing.Size(42, 13)
        Me.Label80.TabIndex = 63
        Me.Label80.Text = "- Rộng:"
        '
        'txt_b_dam_tuong
        '
        Me.txt_b_dam_tuong.Location = New System.Drawing.Point(89, 25)
        Me.txt_b_dam_tuong.Name = "txt_b_dam_tuong"
        Me.txt_b_dam_tuong.Size = New System.Drawing.Size(63, 20)
        Me.txt_b_dam_tuong.TabIndex = 62
        Me.txt_b_dam_tuong.Text = "220"
        '
        'thang_loai_2
        '
        Me.thang_loai_2.Image = CType(resources.GetObject("thang_loai_2.Image"), System.Drawing.Image)
        Me.thang_loai_2.Location = New System.Drawing.Point(278, 110)
        Me.thang_loai_2.Name = "thang_loai_2"
        Me.thang_loai_2.Size = New System.Drawing.Size(464, 555)
        Me.thang_loai_2.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.thang_loai_2.TabIndex = 169
        Me.thang_loai_2.TabStop = False
        '
        'thang_loai_1
        '
        Me.thang_loai_1.Image = CType(resources.GetObject("thang_loai_1.Image"), System.Drawing.Image)
        Me.thang_loai_1.Location = New System.Drawing.Point(278, 110)
        Me.thang_loai_1.Name = "thang_loai_1"
        Me.thang_loai_1.Size = New System.Drawing.Size(464, 555)
        Me.thang_loai_1.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.thang_loai_1.TabIndex = 170
        Me.thang_loai_1.TabStop = False
        '
        'thang_loai_4
        '
        Me.thang_loai_4.Image = CType(resources.GetObject("thang_loai_4.Image"), System.Drawing.Image)
        Me.thang_loai_4.Location = New System.Drawing.Point(278, 110)
        Me.thang_loai_4.Name = "thang_loai_4"
        Me.thang_loai_4.Size = New System.Drawing.Size(464, 555)
        Me.thang_loai_4.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.thang_loai_4.TabIndex = 171
        Me.thang_loai_4.TabStop = False
        '
        'loai_zic_1
        '
        Me.loai_zic_1.Image = CType(resources.GetObject("loai_zic_1.Image"), System.Drawing.Image)
        Me.loai_zic_1.Location = New System.Drawing.Point(278, 110)
        Me.loai_zic_1.Name = "loai_zic_1"
        Me.loai_zic_1.Size = New System.Drawing.Size(464, 555)
        Me.loai_zic_1.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.loai_zic_1.TabIndex = 172
        Me.loai_zic_1.TabStop = False
        '
        'loai_zic_2
        '
        Me.loai_zic_2.Image = CType(resources.GetObject("loai_zic_2.Image"), System.Drawing.Image)
        Me.loai_zic_2.Location = New System.Drawing.Point(278, 110)
        Me.loai_zic_2.Name = "loai_zic_2"
        Me.loai_zic_2.Size = New System.Drawing.Size(464, 555)
        Me.loai_zic_2.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.loai_zic_2.TabIndex = 173
        Me.loai_zic_2.TabStop = False
        '
        'main_thang
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(59, Byte), Integer), CType(CType(68, Byte), Integer), CType(CType(83, Byte), Integer))
        Me.ClientSize = New System.Drawing.Size(1194, 875)
        Me.Controls.Add(Me.Button7)
        Me.Controls.Add(Me.loai_zic_2)
        Me.Controls.Add(Me.loai_zic_1)
        Me.Controls.Add(Me.thang_loai_4)
        Me.Controls.Add(Me.thang_loai_1)
        Me.Controls.Add(Me.thang_loai_2)
        Me.Controls.Add(Me.GroupBox4)
        Me.Controls.Add(Me.GroupBox3)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.txt_so_luong)
        Me.Controls.Add(Me.GroupBox6)
        Me.Controls.Add(Me.LinkLabel111)
        Me.Controls.Add(Me.Cao_bac_B1)
        Me.Controls.Add(Me.Label54)
        Me.Controls.Add(Me.so_bac_doan_B2)
        Me.Controls.Add(Me.Label51)
        Me.Controls.Add(Me.so_bac_doan_L2)
        Me.Controls.Add(Me.Label48)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.Button9)
        Me.Controls.Add(Me.Button8)
        Me.Controls.Add(Me.Label46)
        Me.Controls.Add(Me.Ten_Thang)
        Me.Controls.Add(Me.btnVe)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.GroupBox12)
        Me.Controls.Add(Me.thang_loai_3)
        Me.Name = "main_thang"
        Me.Text = "main_thang"
        Me.GroupBox6.ResumeLayout(False)
        CType(Me.pic_vallaVan, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.pic_youtube, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.pic_zalo, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Pic_facebook, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.GroupBox12.ResumeLayout(False)
        Me.GroupBox12.PerformLayout()
        CType(Me.thang_loai_3, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox3.PerformLayout()
        Me.GroupBox4.ResumeLayout(False)
        Me.GroupBox4.PerformLayout()
        CType(Me.thang_loai_2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.thang_loai_1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.thang_loai_4, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.loai_zic_1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.loai_zic_2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
