Partial Class Main_be
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Main_be))
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.RDO_be_1_ngan = New System.Windows.Forms.RadioButton()
        Me.RDO_be_3_ngan_2 = New System.Windows.Forms.RadioButton()
        Me.RDO_be_3_ngan = New System.Windows.Forms.RadioButton()
        Me.RDO_be_2_ngan = New System.Windows.Forms.RadioButton()
        Me.Labelthep3 = New System.Windows.Forms.Label()
        Me.Labelthep2 = New System.Windows.Forms.Label()
        Me.Labelthep1 = New System.Windows.Forms.Label()
        Me.txtH1 = New System.Windows.Forms.TextBox()
        Me.txtL2 = New System.Windows.Forms.TextBox()
        Me.txtL1 = New System.Windows.Forms.TextBox()
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.Label23 = New System.Windows.Forms.Label()
        Me.Label22 = New System.Windows.Forms.Label()
        Me.Label21 = New System.Windows.Forms.Label()
        Me.Label20 = New System.Windows.Forms.Label()
        Me.Label19 = New System.Windows.Forms.Label()
        Me.Label18 = New System.Windows.Forms.Label()
        Me.Label17 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.txtH3 = New System.Windows.Forms.TextBox()
        Me.txtH4 = New System.Windows.Forms.TextBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.txtH2 = New System.Windows.Forms.TextBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.txtB = New System.Windows.Forms.TextBox()
        Me.GroupBox4 = New System.Windows.Forms.GroupBox()
        Me.RDO_co_thep_1_lop = New System.Windows.Forms.RadioButton()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.Fa_44 = New System.Windows.Forms.TextBox()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.Fa_4 = New System.Windows.Forms.ComboBox()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.Fa_33 = New System.Windows.Forms.TextBox()
        Me.Label14 = New System.Windows.Forms.Label()
        Me.Fa_3 = New System.Windows.Forms.ComboBox()
        Me.Label15 = New System.Windows.Forms.Label()
        Me.Label16 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Fa_22 = New System.Windows.Forms.TextBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Fa_2 = New System.Windows.Forms.ComboBox()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.Label31 = New System.Windows.Forms.Label()
        Me.Fa_11 = New System.Windows.Forms.TextBox()
        Me.Label32 = New System.Windows.Forms.Label()
        Me.Fa_1 = New System.Windows.Forms.ComboBox()
        Me.Label33 = New System.Windows.Forms.Label()
        Me.Label88 = New System.Windows.Forms.Label()
        Me.RDO_khong_thep = New System.Windows.Forms.RadioButton()
        Me.RDO_co_thep_2_LOP = New System.Windows.Forms.RadioButton()
        Me.hatch_be = New System.Windows.Forms.CheckBox()
        Me.RDO_Thep_tam_dan = New System.Windows.Forms.RadioButton()
        Me.RDO_Thep_nap_be = New System.Windows.Forms.RadioButton()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.Label29 = New System.Windows.Forms.Label()
        Me.Fa_66 = New System.Windows.Forms.TextBox()
        Me.Label30 = New System.Windows.Forms.Label()
        Me.Fa_6 = New System.Windows.Forms.ComboBox()
        Me.Label34 = New System.Windows.Forms.Label()
        Me.Label26 = New System.Windows.Forms.Label()
        Me.Fa_55 = New System.Windows.Forms.TextBox()
        Me.Label27 = New System.Windows.Forms.Label()
        Me.Fa_5 = New System.Windows.Forms.ComboBox()
        Me.Label28 = New System.Windows.Forms.Label()
        Me.Label24 = New System.Windows.Forms.Label()
        Me.Label25 = New System.Windows.Forms.Label()
        Me.TabControl1 = New System.Windows.Forms.TabControl()
        Me.TabPage1 = New System.Windows.Forms.TabPage()
        Me.TabPage2 = New System.Windows.Forms.TabPage()
        Me.PictureBox9 = New System.Windows.Forms.PictureBox()
        Me.GroupBox8 = New System.Windows.Forms.GroupBox()
        Me.txt_L_noi = New System.Windows.Forms.TextBox()
        Me.Label45 = New System.Windows.Forms.Label()
        Me.cb_noi_thep_duoi = New System.Windows.Forms.CheckBox()
        Me.cb_noi_thep_tren = New System.Windows.Forms.CheckBox()
        Me.txt_L_be_moc = New System.Windows.Forms.TextBox()
        Me.Label53 = New System.Windows.Forms.Label()
        Me.GroupBox6 = New System.Windows.Forms.GroupBox()
        Me.txt_T_fa33 = New System.Windows.Forms.TextBox()
        Me.Label38 = New System.Windows.Forms.Label()
        Me.txt_T_fa3 = New System.Windows.Forms.ComboBox()
        Me.Label39 = New System.Windows.Forms.Label()
        Me.Label40 = New System.Windows.Forms.Label()
        Me.txt_T_fa22 = New System.Windows.Forms.TextBox()
        Me.Label35 = New System.Windows.Forms.Label()
        Me.txt_T_fa2 = New System.Windows.Forms.ComboBox()
        Me.Label36 = New System.Windows.Forms.Label()
        Me.Label37 = New System.Windows.Forms.Label()
        Me.txt_T_fa11 = New System.Windows.Forms.TextBox()
        Me.Label48 = New System.Windows.Forms.Label()
        Me.txt_T_fa1 = New System.Windows.Forms.ComboBox()
        Me.Label49 = New System.Windows.Forms.Label()
        Me.Label50 = New System.Windows.Forms.Label()
        Me.GroupBox5 = New System.Windows.Forms.GroupBox()
        Me.rdo_bo_tri_thep_tuong = New System.Windows.Forms.RadioButton()
        Me.rdo_Khong_bo_tri_thep_tuong = New System.Windows.Forms.RadioButton()
        Me.TabPage3 = New System.Windows.Forms.TabPage()
        Me.btnVe = New System.Windows.Forms.Button()
        Me.Pic_be_1_ngan_1 = New System.Windows.Forms.PictureBox()
        Me.Pic_be_1_ngan = New System.Windows.Forms.PictureBox()
        Me.Pic_be_2_ngan_2 = New System.Windows.Forms.PictureBox()
        Me.Pic_be_3_ngan2_2 = New System.Windows.Forms.PictureBox()
        Me.Pic_be_3_ngan1_2 = New System.Windows.Forms.PictureBox()
        Me.Pic_be_2_ngan = New System.Windows.Forms.PictureBox()
        Me.Pic_be_3_ngan2 = New System.Windows.Forms.PictureBox()
        Me.Pic_be_3_ngan1 = New System.Windows.Forms.PictureBox()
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
        Me.tsb_cad = New System.Windows.Forms.ToolStripLabel()
        Me.ToolStripSeparator7 = New System.Windows.Forms.ToolStripSeparator()
        Me.tsb_link_video = New System.Windows.Forms.ToolStripLabel()
        Me.LinkLabel1 = New System.Windows.Forms.LinkLabel()
        Me.Label41 = New System.Windows.Forms.Label()
        Me.bTKL_cad = New System.Windows.Forms.Button()
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        Me.GroupBox4.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.TabControl1.SuspendLayout()
        Me.TabPage1.SuspendLayout()
        Me.TabPage2.SuspendLayout()
        CType(Me.PictureBox9, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox8.SuspendLayout()
        Me.GroupBox6.SuspendLayout()
        Me.GroupBox5.SuspendLayout()
        Me.TabPage3.SuspendLayout()
        CType(Me.Pic_be_1_ngan_1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Pic_be_1_ngan, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Pic_be_2_ngan_2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Pic_be_3_ngan2_2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Pic_be_3_ngan1_2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Pic_be_2_ngan, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Pic_be_3_ngan2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Pic_be_3_ngan1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.ToolStrip1.SuspendLayout()
        Me.SuspendLayout()
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.RDO_be_1_ngan)
        Me.GroupBox1.Controls.Add(Me.RDO_be_3_ngan_2)
        Me.GroupBox1.Controls.Add(Me.RDO_be_3_ngan)
        Me.GroupBox1.Controls.Add(Me.RDO_be_2_ngan)
        Me.GroupBox1.ForeColor = System.Drawing.Color.White
        Me.GroupBox1.Location = New System.Drawing.Point(4, 6)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(403, 50)
        Me.GroupBox1.TabIndex = 0
        Me.GroupBox1.TabStop = False
        '
        'RDO_be_1_ngan
        '
        Me.RDO_be_1_ngan.AutoSize = True
        Me.RDO_be_1_ngan.Location = New System.Drawing.Point(10, 19)
        Me.RDO_be_1_ngan.Name = "RDO_be_1_ngan"
        Me.RDO_be_1_ngan.Size = New System.Drawing.Size(74, 17)
        Me.RDO_be_1_ngan.TabIndex = 3
        Me.RDO_be_1_ngan.Text = "Bể 1 ngăn"
        Me.RDO_be_1_ngan.UseVisualStyleBackColor = True
        '
        'RDO_be_3_ngan_2
        '
        Me.RDO_be_3_ngan_2.AutoSize = True
        Me.RDO_be_3_ngan_2.Location = New System.Drawing.Point(283, 20)
        Me.RDO_be_3_ngan_2.Name = "RDO_be_3_ngan_2"
        Me.RDO_be_3_ngan_2.Size = New System.Drawing.Size(102, 17)
        Me.RDO_be_3_ngan_2.TabIndex = 2
        Me.RDO_be_3_ngan_2.Text = "Bể 3 ngăn loại 2"
        Me.RDO_be_3_ngan_2.UseVisualStyleBackColor = True
        '
        'RDO_be_3_ngan
        '
        Me.RDO_be_3_ngan.AutoSize = True
        Me.RDO_be_3_ngan.Checked = True
        Me.RDO_be_3_ngan.Location = New System.Drawing.Point(176, 19)
        Me.RDO_be_3_ngan.Name = "RDO_be_3_ngan"
        Me.RDO_be_3_ngan.Size = New System.Drawing.Size(102, 17)
        Me.RDO_be_3_ngan.TabIndex = 1
        Me.RDO_be_3_ngan.TabStop = True
        Me.RDO_be_3_ngan.Text = "Bể 3 ngăn loại 1"
        Me.RDO_be_3_ngan.UseVisualStyleBackColor = True
        '
        'RDO_be_2_ngan
        '
        Me.RDO_be_2_ngan.AutoSize = True
        Me.RDO_be_2_ngan.Location = New System.Drawing.Point(95, 20)
        Me.RDO_be_2_ngan.Name = "RDO_be_2_ngan"
        Me.RDO_be_2_ngan.Size = New System.Drawing.Size(74, 17)
        Me.RDO_be_2_ngan.TabIndex = 0
        Me.RDO_be_2_ngan.Text = "Bể 2 ngăn"
        Me.RDO_be_2_ngan.UseVisualStyleBackColor = True
        '
        'Labelthep3
        '
        Me.Labelthep3.AutoSize = True
        Me.Labelthep3.ForeColor = System.Drawing.Color.White
        Me.Labelthep3.Location = New System.Drawing.Point(6, 130)
        Me.Labelthep3.Name = "Labelthep3"
        Me.Labelthep3.Size = New System.Drawing.Size(131, 13)
        Me.Labelthep3.TabIndex = 136
        Me.Labelthep3.Text = "- Chiều cao bể tự hoại H1:"
        '
        'Labelthep2
        '
        Me.Labelthep2.AutoSize = True
        Me.Labelthep2.ForeColor = System.Drawing.Color.White
        Me.Labelthep2.Location = New System.Drawing.Point(6, 62)
        Me.Labelthep2.Name = "Labelthep2"
        Me.Labelthep2.Size = New System.Drawing.Size(129, 13)
        Me.Labelthep2.TabIndex = 135
        Me.Labelthep2.Text = "- Chiều dọc bể tự hoại L2:"
        '
        'Labelthep1
        '
        Me.Labelthep1.AutoSize = True
        Me.Labelthep1.ForeColor = System.Drawing.Color.White
        Me.Labelthep1.Location = New System.Drawing.Point(6, 28)
        Me.Labelthep1.Name = "Labelthep1"
        Me.Labelthep1.Size = New System.Drawing.Size(141, 13)
        Me.Labelthep1.TabIndex = 134
        Me.Labelthep1.Text = "- Chiều ngang bể tự hoại L1:"
        '
        'txtH1
        '
        Me.txtH1.Location = New System.Drawing.Point(198, 127)
        Me.txtH1.Name = "txtH1"
        Me.txtH1.Size = New System.Drawing.Size(124, 20)
        Me.txtH1.TabIndex = 133
        Me.txtH1.Text = "1350"
        '
        'txtL2
        '
        Me.txtL2.Location = New System.Drawing.Point(198, 59)
        Me.txtL2.Name = "txtL2"
        Me.txtL2.Size = New System.Drawing.Size(124, 20)
        Me.txtL2.TabIndex = 132
        Me.txtL2.Text = "3000"
        '
        'txtL1
        '
        Me.txtL1.Location = New System.Drawing.Point(198, 25)
        Me.txtL1.Name = "txtL1"
        Me.txtL1.Size = New System.Drawing.Size(124, 20)
        Me.txtL1.TabIndex = 131
        Me.txtL1.Text = "3600"
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.Label23)
        Me.GroupBox3.Controls.Add(Me.Label22)
        Me.GroupBox3.Controls.Add(Me.Label21)
        Me.GroupBox3.Controls.Add(Me.Label20)
        Me.GroupBox3.Controls.Add(Me.Label19)
        Me.GroupBox3.Controls.Add(Me.Label18)
        Me.GroupBox3.Controls.Add(Me.Label17)
        Me.GroupBox3.Controls.Add(Me.Label5)
        Me.GroupBox3.Controls.Add(Me.Label6)
        Me.GroupBox3.Controls.Add(Me.txtH3)
        Me.GroupBox3.Controls.Add(Me.txtH4)
        Me.GroupBox3.Controls.Add(Me.Label2)
        Me.GroupBox3.Controls.Add(Me.txtH2)
        Me.GroupBox3.Controls.Add(Me.Label1)
        Me.GroupBox3.Controls.Add(Me.txtB)
        Me.GroupBox3.Controls.Add(Me.Labelthep1)
        Me.GroupBox3.Controls.Add(Me.Labelthep3)
        Me.GroupBox3.Controls.Add(Me.txtL1)
        Me.GroupBox3.Controls.Add(Me.Labelthep2)
        Me.GroupBox3.Controls.Add(Me.txtL2)
        Me.GroupBox3.Controls.Add(Me.txtH1)
        Me.GroupBox3.ForeColor = System.Drawing.Color.White
        Me.GroupBox3.Location = New System.Drawing.Point(5, 58)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(402, 266)
        Me.GroupBox3.TabIndex = 137
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "Thông tin bể"
        '
        'Label23
        '
        Me.Label23.AutoSize = True
        Me.Label23.Location = New System.Drawing.Point(335, 232)
        Me.Label23.Name = "Label23"
        Me.Label23.Size = New System.Drawing.Size(29, 13)
        Me.Label23.TabIndex = 151
        Me.Label23.Text = "(mm)"
        '
        'Label22
        '
        Me.Label22.AutoSize = True
        Me.Label22.Location = New System.Drawing.Point(335, 198)
        Me.Label22.Name = "Label22"
        Me.Label22.Size = New System.Drawing.Size(29, 13)
        Me.Label22.TabIndex = 150
        Me.Label22.Text = "(mm)"
        '
        'Label21
        '
        Me.Label21.AutoSize = True
        Me.Label21.Location = New System.Drawing.Point(335, 164)
        Me.Label21.Name = "Label21"
        Me.Label21.Size = New System.Drawing.Size(29, 13)
        Me.Label21.TabIndex = 149
        Me.Label21.Text = "(mm)"
        '
        'Label20
        '
        Me.Label20.AutoSize = True
        Me.Label20.Location = New System.Drawing.Point(335, 130)
        Me.Label20.Name = "Label20"
        Me.Label20.Size = New System.Drawing.Size(29, 13)
        Me.Label20.TabIndex = 148
        Me.Label20.Text = "(mm)"
        '
        'Label19
        '
        Me.Label19.AutoSize = True
        Me.Label19.Location = New System.Drawing.Point(335, 96)
        Me.Label19.Name = "Label19"
        Me.Label19.Size = New System.Drawing.Size(29, 13)
        Me.Label19.TabIndex = 147
        Me.Label19.Text = "(mm)"
        '
        'Label18
        '
        Me.Label18.AutoSize = True
        Me.Label18.Location = New System.Drawing.Point(335, 62)
        Me.Label18.Name = "Label18"
        Me.Label18.Size = New System.Drawing.Size(29, 13)
        Me.Label18.TabIndex = 146
        Me.Label18.Text = "(mm)"
        '
        'Label17
        '
        Me.Label17.AutoSize = True
        Me.Label17.Location = New System.Drawing.Point(335, 28)
        Me.Label17.Name = "Label17"
        Me.Label17.Size = New System.Drawing.Size(29, 13)
        Me.Label17.TabIndex = 145
        Me.Label17.Text = "(mm)"
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.ForeColor = System.Drawing.Color.White
        Me.Label5.Location = New System.Drawing.Point(4, 232)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(169, 13)
        Me.Label5.TabIndex = 144
        Me.Label5.Text = "- Chiều dày bê tông lót đáy bể H4:"
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.ForeColor = System.Drawing.Color.White
        Me.Label6.Location = New System.Drawing.Point(6, 198)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(155, 13)
        Me.Label6.TabIndex = 143
        Me.Label6.Text = "- Chiều dày bê tông đáy bể H3:"
        '
        'txtH3
        '
        Me.txtH3.Location = New System.Drawing.Point(198, 195)
        Me.txtH3.Name = "txtH3"
        Me.txtH3.Size = New System.Drawing.Size(124, 20)
        Me.txtH3.TabIndex = 141
        Me.txtH3.Text = "300"
        '
        'txtH4
        '
        Me.txtH4.Location = New System.Drawing.Point(198, 229)
        Me.txtH4.Name = "txtH4"
        Me.txtH4.Size = New System.Drawing.Size(124, 20)
        Me.txtH4.TabIndex = 142
        Me.txtH4.Text = "100"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.ForeColor = System.Drawing.Color.White
        Me.Label2.Location = New System.Drawing.Point(6, 164)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(155, 13)
        Me.Label2.TabIndex = 140
        Me.Label2.Text = "- Chiều dày bê tông nắp bể H2:"
        '
        'txtH2
        '
        Me.txtH2.Location = New System.Drawing.Point(198, 161)
        Me.txtH2.Name = "txtH2"
        Me.txtH2.Size = New System.Drawing.Size(124, 20)
        Me.txtH2.TabIndex = 139
        Me.txtH2.Text = "150"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.ForeColor = System.Drawing.Color.White
        Me.Label1.Location = New System.Drawing.Point(6, 96)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(118, 13)
        Me.Label1.TabIndex = 138
        Me.Label1.Text = "- Chiều dày tường bể B:"
        '
        'txtB
        '
        Me.txtB.Location = New System.Drawing.Point(198, 93)
        Me.txtB.Name = "txtB"
        Me.txtB.Size = New System.Drawing.Size(124, 20)
        Me.txtB.TabIndex = 137
        Me.txtB.Text = "200"
        '
        'GroupBox4
        '
        Me.GroupBox4.Controls.Add(Me.RDO_co_thep_1_lop)
        Me.GroupBox4.Controls.Add(Me.Label9)
        Me.GroupBox4.Controls.Add(Me.Fa_44)
        Me.GroupBox4.Controls.Add(Me.Label10)
        Me.GroupBox4.Controls.Add(Me.Fa_4)
        Me.GroupBox4.Controls.Add(Me.Label11)
        Me.GroupBox4.Controls.Add(Me.Label12)
        Me.GroupBox4.Controls.Add(Me.Label13)
        Me.GroupBox4.Controls.Add(Me.Fa_33)
        Me.GroupBox4.Controls.Add(Me.Label14)
        Me.GroupBox4.Controls.Add(Me.Fa_3)
        Me.GroupBox4.Controls.Add(Me.Label15)
        Me.GroupBox4.Controls.Add(Me.Label16)
        Me.GroupBox4.Controls.Add(Me.Label3)
        Me.GroupBox4.Controls.Add(Me.Fa_22)
        Me.GroupBox4.Controls.Add(Me.Label4)
        Me.GroupBox4.Controls.Add(Me.Fa_2)
        Me.GroupBox4.Controls.Add(Me.Label7)
        Me.GroupBox4.Controls.Add(Me.Label8)
        Me.GroupBox4.Controls.Add(Me.Label31)
        Me.GroupBox4.Controls.Add(Me.Fa_11)
        Me.GroupBox4.Controls.Add(Me.Label32)
        Me.GroupBox4.Controls.Add(Me.Fa_1)
        Me.GroupBox4.Controls.Add(Me.Label33)
        Me.GroupBox4.Controls.Add(Me.Label88)
        Me.GroupBox4.Controls.Add(Me.RDO_khong_thep)
        Me.GroupBox4.Controls.Add(Me.RDO_co_thep_2_LOP)
        Me.GroupBox4.ForeColor = System.Drawing.Color.White
        Me.GroupBox4.Location = New System.Drawing.Point(5, 329)
        Me.GroupBox4.Name = "GroupBox4"
        Me.GroupBox4.Size = New System.Drawing.Size(402, 183)
        Me.GroupBox4.TabIndex = 138
        Me.GroupBox4.TabStop = False
        Me.GroupBox4.Text = "Thép đáy bể"
        '
        'RDO_co_thep_1_lop
        '
        Me.RDO_co_thep_1_lop.AutoSize = True
        Me.RDO_co_thep_1_lop.Location = New System.Drawing.Point(135, 20)
        Me.RDO_co_thep_1_lop.Name = "RDO_co_thep_1_lop"
        Me.RDO_co_thep_1_lop.Size = New System.Drawing.Size(101, 17)
        Me.RDO_co_thep_1_lop.TabIndex = 122
        Me.RDO_co_thep_1_lop.Text = "Bố trí thép 1 lớp"
        Me.RDO_co_thep_1_lop.UseVisualStyleBackColor = True
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Location = New System.Drawing.Point(334, 149)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(29, 13)
        Me.Label9.TabIndex = 121
        Me.Label9.Text = "(mm)"
        '
        'Fa_44
        '
        Me.Fa_44.Location = New System.Drawing.Point(280, 145)
        Me.Fa_44.Name = "Fa_44"
        Me.Fa_44.Size = New System.Drawing.Size(43, 20)
        Me.Fa_44.TabIndex = 116
        Me.Fa_44.Text = "200"
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Location = New System.Drawing.Point(254, 149)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(13, 13)
        Me.Label10.TabIndex = 120
        Me.Label10.Text = "a"
        '
        'Fa_4
        '
        Me.Fa_4.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.Fa_4.FormattingEnabled = True
        Me.Fa_4.Items.AddRange(New Object() {"6", "8", "10", "12", "14", "16", "18", "20", "22", "25", "28"})
        Me.Fa_4.Location = New System.Drawing.Point(206, 144)
        Me.Fa_4.Name = "Fa_4"
        Me.Fa_4.Size = New System.Drawing.Size(37, 21)
        Me.Fa_4.TabIndex = 119
        Me.Fa_4.Text = "12"
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.Font = New System.Drawing.Font("Symbol", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(2, Byte))
        Me.Label11.Location = New System.Drawing.Point(177, 144)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(18, 19)
        Me.Label11.TabIndex = 118
        Me.Label11.Text = "f"
        '
        'Label12
        '
        Me.Label12.AutoSize = True
        Me.Label12.Location = New System.Drawing.Point(8, 150)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(89, 13)
        Me.Label12.TabIndex = 117
        Me.Label12.Text = "- Bố trí thép số 4:"
        '
        'Label13
        '
        Me.Label13.AutoSize = True
        Me.Label13.Location = New System.Drawing.Point(334, 117)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(29, 13)
        Me.Label13.TabIndex = 115
        Me.Label13.Text = "(mm)"
        '
        'Fa_33
        '
        Me.Fa_33.Location = New System.Drawing.Point(280, 113)
        Me.Fa_33.Name = "Fa_33"
        Me.Fa_33.Size = New System.Drawing.Size(43, 20)
        Me.Fa_33.TabIndex = 110
        Me.Fa_33.Text = "200"
        '
        'Label14
        '
        Me.Label14.AutoSize = True
        Me.Label14.Location = New System.Drawing.Point(254, 117)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(13, 13)
        Me.Label14.TabIndex = 114
        Me.Label14.Text = "a"
        '
        'Fa_3
        '
        Me.Fa_3.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.Fa_3.FormattingEnabled = True
        Me.Fa_3.Items.AddRange(New Object() {"6", "8", "10", "12", "14", "16", "18", "20", "22", "25", "28"})
        Me.Fa_3.Location = New System.Drawing.Point(206, 112)
        Me.Fa_3.Name = "Fa_3"
        Me.Fa_3.Size = New System.Drawing.Size(37, 21)
        Me.Fa_3.TabIndex = 113
        Me.Fa_3.Text = "12"
        '
        'Label15
        '
        Me.Label15.AutoSize = True
        Me.Label15.Font = New System.Drawing.Font("Symbol", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(2, Byte))
        Me.Label15.Location = New System.Drawing.Point(177, 112)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New System.Drawing.Size(18, 19)
        Me.Label15.TabIndex = 112
        Me.Label15.Text = "f"
        '
        'Label16
        '
        Me.Label16.AutoSize = True
        Me.Label16.Location = New System.Drawing.Point(8, 118)
        Me.Label16.Name = "Label16"
        Me.Label16.Size = New System.Drawing.Size(89, 13)
        Me.Label16.TabIndex = 111
        Me.Label16.Text = "- Bố trí thép số 3:"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(334, 87)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(29, 13)
        Me.Label3.TabIndex = 109
        Me.Label3.Text = "(mm)"
        '
        'Fa_22
        '
        Me.Fa_22.Location = New System.Drawing.Point(280, 83)
        Me.Fa_22.Name = "Fa_22"
        Me.Fa_22.Size = New System.Drawing.Size(43, 20)
        Me.Fa_22.TabIndex = 104
        Me.Fa_22.Text = "200"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(254, 87)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(13, 13)
        Me.Label4.TabIndex = 108
        Me.Label4.Text = "a"
        '
        'Fa_2
        '
        Me.Fa_2.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.Fa_2.FormattingEnabled = True
        Me.Fa_2.Items.AddRange(New Object() {"6", "8", "10", "12", "14", "16", "18", "20", "22", "25", "28"})
        Me.Fa_2.Location = New System.Drawing.Point(206, 82)
        Me.Fa_2.Name = "Fa_2"
        Me.Fa_2.Size = New System.Drawing.Size(37, 21)
        Me.Fa_2.TabIndex = 107
        Me.Fa_2.Text = "12"
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Font = New System.Drawing.Font("Symbol", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(2, Byte))
        Me.Label7.Location = New System.Drawing.Point(177, 82)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(18, 19)
        Me.Label7.TabIndex = 106
        Me.Label7.Text = "f"
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(8, 88)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(89, 13)
        Me.Label8.TabIndex = 105
        Me.Label8.Text = "- Bố trí thép số 2:"
        '
        'Label31
        '
        Me.Label31.AutoSize = True
        Me.Label31.Location = New System.Drawing.Point(334, 55)
        Me.Label31.Name = "Label31"
        Me.Label31.Size = New System.Drawing.Size(29, 13)
        Me.Label31.TabIndex = 103
        Me.Label31.Text = "(mm)"
        '
        'Fa_11
        '
        Me.Fa_11.Location = New System.Drawing.Point(280, 51)
        Me.Fa_11.Name = "Fa_11"
        Me.Fa_11.Size = New System.Drawing.Size(43, 20)
        Me.Fa_11.TabIndex = 98
        Me.Fa_11.Text = "200"
        '
        'Label32
        '
        Me.Label32.AutoSize = True
        Me.Label32.Location = New System.Drawing.Point(254, 55)
        Me.Label32.Name = "Label32"
        Me.Label32.Size = New System.Drawing.Size(13, 13)
        Me.Label32.TabIndex = 102
        Me.Label32.Text = "a"
        '
        'Fa_1
        '
        Me.Fa_1.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.Fa_1.FormattingEnabled = True
        Me.Fa_1.Items.AddRange(New Object() {"6", "8", "10", "12", "14", "16", "18", "20", "22", "25", "28"})
        Me.Fa_1.Location = New System.Drawing.Point(206, 50)
        Me.Fa_1.Name = "Fa_1"
        Me.Fa_1.Size = New System.Drawing.Size(37, 21)
        Me.Fa_1.TabIndex = 101
        Me.Fa_1.Text = "12"
        '
        'Label33
        '
        Me.Label33.AutoSize = True
        Me.Label33.Font = New System.Drawing.Font("Symbol", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(2, Byte))
        Me.Label33.Location = New System.Drawing.Point(177, 50)
        Me.Label33.Name = "Label33"
        Me.Label33.Size = New System.Drawing.Size(18, 19)
        Me.Label33.TabIndex = 100
        Me.Label33.Text = "f"
        '
        'Label88
        '
        Me.Label88.AutoSize = True
        Me.Label88.Location = New System.Drawing.Point(8, 56)
        Me.Label88.Name = "Label88"
        Me.Label88.Size = New System.Drawing.Size(89, 13)
        Me.Label88.TabIndex = 99
        Me.Label88.Text = "- Bố trí thép số 1:"
        '
        'RDO_khong_thep
        '
        Me.RDO_khong_thep.AutoSize = True
        Me.RDO_khong_thep.Location = New System.Drawing.Point(276, 20)
        Me.RDO_khong_thep.Name = "RDO_khong_thep"
        Me.RDO_khong_thep.Size = New System.Drawing.Size(108, 17)
        Me.RDO_khong_thep.TabIndex = 1
        Me.RDO_khong_thep.Text = "Không bố trí thép"
        Me.RDO_khong_thep.UseVisualStyleBackColor = True
        '
        'RDO_co_thep_2_LOP
        '
        Me.RDO_co_thep_2_LOP.AutoSize = True
        Me.RDO_co_thep_2_LOP.Checked = True
        Me.RDO_co_thep_2_LOP.Location = New System.Drawing.Point(11, 20)
        Me.RDO_co_thep_2_LOP.Name = "RDO_co_thep_2_LOP"
        Me.RDO_co_thep_2_LOP.Size = New System.Drawing.Size(101, 17)
        Me.RDO_co_thep_2_LOP.TabIndex = 0
        Me.RDO_co_thep_2_LOP.TabStop = True
        Me.RDO_co_thep_2_LOP.Text = "Bố trí thép 2 lớp"
        Me.RDO_co_thep_2_LOP.UseVisualStyleBackColor = True
        '
        'hatch_be
        '
        Me.hatch_be.AutoSize = True
        Me.hatch_be.Checked = True
        Me.hatch_be.CheckState = System.Windows.Forms.CheckState.Checked
        Me.hatch_be.ForeColor = System.Drawing.Color.White
        Me.hatch_be.Location = New System.Drawing.Point(441, 44)
        Me.hatch_be.Name = "hatch_be"
        Me.hatch_be.Size = New System.Drawing.Size(154, 17)
        Me.hatch_be.TabIndex = 148
        Me.hatch_be.Text = "Hatch tường và bê tông bể"
        Me.hatch_be.UseVisualStyleBackColor = True
        '
        'RDO_Thep_tam_dan
        '
        Me.RDO_Thep_tam_dan.AutoSize = True
        Me.RDO_Thep_tam_dan.Checked = True
        Me.RDO_Thep_tam_dan.ForeColor = System.Drawing.Color.White
        Me.RDO_Thep_tam_dan.Location = New System.Drawing.Point(8, -2)
        Me.RDO_Thep_tam_dan.Name = "RDO_Thep_tam_dan"
        Me.RDO_Thep_tam_dan.Size = New System.Drawing.Size(92, 17)
        Me.RDO_Thep_tam_dan.TabIndex = 152
        Me.RDO_Thep_tam_dan.TabStop = True
        Me.RDO_Thep_tam_dan.Text = "Thép tấm đan"
        Me.RDO_Thep_tam_dan.UseVisualStyleBackColor = True
        '
        'RDO_Thep_nap_be
        '
        Me.RDO_Thep_nap_be.AutoSize = True
        Me.RDO_Thep_nap_be.ForeColor = System.Drawing.Color.White
        Me.RDO_Thep_nap_be.Location = New System.Drawing.Point(207, -2)
        Me.RDO_Thep_nap_be.Name = "RDO_Thep_nap_be"
        Me.RDO_Thep_nap_be.Size = New System.Drawing.Size(86, 17)
        Me.RDO_Thep_nap_be.TabIndex = 153
        Me.RDO_Thep_nap_be.Text = "Thép nắp bể"
        Me.RDO_Thep_nap_be.UseVisualStyleBackColor = True
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.Label29)
        Me.GroupBox2.Controls.Add(Me.Fa_66)
        Me.GroupBox2.Controls.Add(Me.Label30)
        Me.GroupBox2.Controls.Add(Me.Fa_6)
        Me.GroupBox2.Controls.Add(Me.Label34)
        Me.GroupBox2.Controls.Add(Me.Label26)
        Me.GroupBox2.Controls.Add(Me.Fa_55)
        Me.GroupBox2.Controls.Add(Me.Label27)
        Me.GroupBox2.Controls.Add(Me.Fa_5)
        Me.GroupBox2.Controls.Add(Me.Label28)
        Me.GroupBox2.Controls.Add(Me.Label24)
        Me.GroupBox2.Controls.Add(Me.Label25)
        Me.GroupBox2.Controls.Add(Me.RDO_Thep_tam_dan)
        Me.GroupBox2.Controls.Add(Me.RDO_Thep_nap_be)
        Me.GroupBox2.ForeColor = System.Drawing.Color.White
        Me.GroupBox2.Location = New System.Drawing.Point(4, 515)
        Me.GroupBox2.Margin = New System.Windows.Forms.Padding(2)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Padding = New System.Windows.Forms.Padding(2)
        Me.GroupBox2.Size = New System.Drawing.Size(403, 98)
        Me.GroupBox2.TabIndex = 154
        Me.GroupBox2.TabStop = False
        '
        'Label29
        '
        Me.Label29.AutoSize = True
        Me.Label29.Location = New System.Drawing.Point(336, 70)
        Me.Label29.Name = "Label29"
        Me.Label29.Size = New System.Drawing.Size(29, 13)
        Me.Label29.TabIndex = 165
        Me.Label29.Text = "(mm)"
        '
        'Fa_66
        '
        Me.Fa_66.Location = New System.Drawing.Point(283, 66)
        Me.Fa_66.Name = "Fa_66"
        Me.Fa_66.Size = New System.Drawing.Size(43, 20)
        Me.Fa_66.TabIndex = 161
        Me.Fa_66.Text = "150"
        '
        'Label30
        '
        Me.Label30.AutoSize = True
        Me.Label30.Location = New System.Drawing.Point(255, 68)
        Me.Label30.Name = "Label30"
        Me.Label30.Size = New System.Drawing.Size(13, 13)
        Me.Label30.TabIndex = 164
        Me.Label30.Text = "a"
        '
        'Fa_6
        '
        Me.Fa_6.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.Fa_6.FormattingEnabled = True
        Me.Fa_6.Items.AddRange(New Object() {"6", "8", "10", "12", "14", "16", "18", "20", "22", "25", "28"})
        Me.Fa_6.Location = New System.Drawing.Point(207, 66)
        Me.Fa_6.Name = "Fa_6"
        Me.Fa_6.Size = New System.Drawing.Size(37, 21)
        Me.Fa_6.TabIndex = 163
        Me.Fa_6.Text = "10"
        '
        'Label34
        '
        Me.Label34.AutoSize = True
        Me.Label34.Font = New System.Drawing.Font("Symbol", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(2, Byte))
        Me.Label34.Location = New System.Drawing.Point(178, 65)
        Me.Label34.Name = "Label34"
        Me.Label34.Size = New System.Drawing.Size(18, 19)
        Me.Label34.TabIndex = 162
        Me.Label34.Text = "f"
        '
        'Label26
        '
        Me.Label26.AutoSize = True
        Me.Label26.Location = New System.Drawing.Point(336, 40)
        Me.Label26.Name = "Label26"
        Me.Label26.Size = New System.Drawing.Size(29, 13)
        Me.Label26.TabIndex = 160
        Me.Label26.Text = "(mm)"
        '
        'Fa_55
        '
        Me.Fa_55.Location = New System.Drawing.Point(283, 36)
        Me.Fa_55.Name = "Fa_55"
        Me.Fa_55.Size = New System.Drawing.Size(43, 20)
        Me.Fa_55.TabIndex = 156
        Me.Fa_55.Text = "150"
        '
        'Label27
        '
        Me.Label27.AutoSize = True
        Me.Label27.Location = New System.Drawing.Point(255, 38)
        Me.Label27.Name = "Label27"
        Me.Label27.Size = New System.Drawing.Size(13, 13)
        Me.Label27.TabIndex = 159
        Me.Label27.Text = "a"
        '
        'Fa_5
        '
        Me.Fa_5.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.Fa_5.FormattingEnabled = True
        Me.Fa_5.Items.AddRange(New Object() {"6", "8", "10", "12", "14", "16", "18", "20", "22", "25", "28"})
        Me.Fa_5.Location = New System.Drawing.Point(207, 36)
        Me.Fa_5.Name = "Fa_5"
        Me.Fa_5.Size = New System.Drawing.Size(37, 21)
        Me.Fa_5.TabIndex = 158
        Me.Fa_5.Text = "10"
        '
        'Label28
        '
        Me.Label28.AutoSize = True
        Me.Label28.Font = New System.Drawing.Font("Symbol", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(2, Byte))
        Me.Label28.Location = New System.Drawing.Point(178, 35)
        Me.Label28.Name = "Label28"
        Me.Label28.Size = New System.Drawing.Size(18, 19)
        Me.Label28.TabIndex = 157
        Me.Label28.Text = "f"
        '
        'Label24
        '
        Me.Label24.AutoSize = True
        Me.Label24.Location = New System.Drawing.Point(9, 67)
        Me.Label24.Name = "Label24"
        Me.Label24.Size = New System.Drawing.Size(89, 13)
        Me.Label24.TabIndex = 155
        Me.Label24.Text = "- Bố trí thép số 6:"
        '
        'Label25
        '
        Me.Label25.AutoSize = True
        Me.Label25.Location = New System.Drawing.Point(9, 36)
        Me.Label25.Name = "Label25"
        Me.Label25.Size = New System.Drawing.Size(89, 13)
        Me.Label25.TabIndex = 154
        Me.Label25.Text = "- Bố trí thép số 5:"
        '
        'TabControl1
        '
        Me.TabControl1.Controls.Add(Me.TabPage1)
        Me.TabControl1.Controls.Add(Me.TabPage2)
        Me.TabControl1.Controls.Add(Me.TabPage3)
        Me.TabControl1.Location = New System.Drawing.Point(11, 44)
        Me.TabControl1.Margin = New System.Windows.Forms.Padding(2)
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.SelectedIndex = 0
        Me.TabControl1.Size = New System.Drawing.Size(425, 644)
        Me.TabControl1.TabIndex = 4
        '
        'TabPage1
        '
        Me.TabPage1.BackColor = System.Drawing.Color.FromArgb(CType(CType(59, Byte), Integer), CType(CType(68, Byte), Integer), CType(CType(83, Byte), Integer))
        Me.TabPage1.Controls.Add(Me.GroupBox4)
        Me.TabPage1.Controls.Add(Me.GroupBox1)
        Me.TabPage1.Controls.Add(Me.GroupBox2)
        Me.TabPage1.Controls.Add(Me.GroupBox3)
        Me.TabPage1.Location = New System.Drawing.Point(4, 22)
        Me.TabPage1.Margin = New System.Windows.Forms.Padding(2)
        Me.TabPage1.Name = "TabPage1"
        Me.TabPage1.Padding = New System.Windows.Forms.Padding(2)
        Me.TabPage1.Size = New System.Drawing.Size(417, 618)
        Me.TabPage1.TabIndex = 0
        Me.TabPage1.Text = "Thông tin bể"
        '
        'TabPage2
        '
        Me.TabPage2.BackColor = System.Drawing.Color.FromArgb(CType(CType(59, Byte), Integer), CType(CType(68, Byte), Integer), CType(CType(83, Byte), Integer))
        Me.TabPage2.Controls.Add(Me.PictureBox9)
        Me.TabPage2.Controls.Add(Me.GroupBox8)
        Me.TabPage2.Controls.Add(Me.GroupBox6)
        Me.TabPage2.Controls.Add(Me.GroupBox5)
        Me.TabPage2.Location = New System.Drawing.Point(4, 22)
        Me.TabPage2.Margin = New System.Windows.Forms.Padding(2)
        Me.TabPage2.Name = "TabPage2"
        Me.TabPage2.Padding = New System.Windows.Forms.Padding(2)
        Me.TabPage2.Size = New System.Drawing.Size(417, 618)
        Me.TabPage2.TabIndex = 1
        Me.TabPage2.Text = "Tường bể"
        '
        'PictureBox9
        '
        Me.PictureBox9.BackColor = System.Drawing.Color.FromArgb(CType(CType(33, Byte), Integer), CType(CType(40, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.PictureBox9.Image = My.Resources.Resources.Untitled1
        Me.PictureBox9.Location = New System.Drawing.Point(158, 11)
        Me.PictureBox9.Margin = New System.Windows.Forms.Padding(2)
        Me.PictureBox9.Name = "PictureBox9"
        Me.PictureBox9.Size = New System.Drawing.Size(232, 547)
        Me.PictureBox9.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.PictureBox9.TabIndex = 142
        Me.PictureBox9.TabStop = False
        '
        'GroupBox8
        '
        Me.GroupBox8.Controls.Add(Me.txt_L_noi)
        Me.GroupBox8.Controls.Add(Me.Label45)
        Me.GroupBox8.Controls.Add(Me.cb_noi_thep_duoi)
        Me.GroupBox8.Controls.Add(Me.cb_noi_thep_tren)
        Me.GroupBox8.Controls.Add(Me.txt_L_be_moc)
        Me.GroupBox8.Controls.Add(Me.Label53)
        Me.GroupBox8.ForeColor = System.Drawing.Color.White
        Me.GroupBox8.Location = New System.Drawing.Point(5, 288)
        Me.GroupBox8.Name = "GroupBox8"
        Me.GroupBox8.Size = New System.Drawing.Size(143, 132)
        Me.GroupBox8.TabIndex = 141
        Me.GroupBox8.TabStop = False
        Me.GroupBox8.Text = "Thông tin khác"
        '
        'txt_L_noi
        '
        Me.txt_L_noi.Location = New System.Drawing.Point(94, 102)
        Me.txt_L_noi.Name = "txt_L_noi"
        Me.txt_L_noi.Size = New System.Drawing.Size(37, 20)
        Me.txt_L_noi.TabIndex = 102
        Me.txt_L_noi.Text = "200"
        '
        'Label45
        '
        Me.Label45.AutoSize = True
        Me.Label45.Location = New System.Drawing.Point(8, 102)
        Me.Label45.Name = "Label45"
        Me.Label45.Size = New System.Drawing.Size(77, 13)
        Me.Label45.TabIndex = 103
        Me.Label45.Text = "- Dài đoạn nối:"
        '
        'cb_noi_thep_duoi
        '
        Me.cb_noi_thep_duoi.AutoSize = True
        Me.cb_noi_thep_duoi.Location = New System.Drawing.Point(9, 76)
        Me.cb_noi_thep_duoi.Margin = New System.Windows.Forms.Padding(2)
        Me.cb_noi_thep_duoi.Name = "cb_noi_thep_duoi"
        Me.cb_noi_thep_duoi.Size = New System.Drawing.Size(89, 17)
        Me.cb_noi_thep_duoi.TabIndex = 101
        Me.cb_noi_thep_duoi.Text = "Nối thép dưới"
        Me.cb_noi_thep_duoi.UseVisualStyleBackColor = True
        '
        'cb_noi_thep_tren
        '
        Me.cb_noi_thep_tren.AutoSize = True
        Me.cb_noi_thep_tren.Location = New System.Drawing.Point(9, 50)
        Me.cb_noi_thep_tren.Margin = New System.Windows.Forms.Padding(2)
        Me.cb_noi_thep_tren.Name = "cb_noi_thep_tren"
        Me.cb_noi_thep_tren.Size = New System.Drawing.Size(87, 17)
        Me.cb_noi_thep_tren.TabIndex = 100
        Me.cb_noi_thep_tren.Text = "Nối thép trên"
        Me.cb_noi_thep_tren.UseVisualStyleBackColor = True
        '
        'txt_L_be_moc
        '
        Me.txt_L_be_moc.Location = New System.Drawing.Point(94, 26)
        Me.txt_L_be_moc.Name = "txt_L_be_moc"
        Me.txt_L_be_moc.Size = New System.Drawing.Size(37, 20)
        Me.txt_L_be_moc.TabIndex = 98
        Me.txt_L_be_moc.Text = "200"
        '
        'Label53
        '
        Me.Label53.AutoSize = True
        Me.Label53.Location = New System.Drawing.Point(8, 26)
        Me.Label53.Name = "Label53"
        Me.Label53.Size = New System.Drawing.Size(70, 13)
        Me.Label53.TabIndex = 99
        Me.Label53.Text = "- Dài bẻ móc:"
        '
        'GroupBox6
        '
        Me.GroupBox6.Controls.Add(Me.txt_T_fa33)
        Me.GroupBox6.Controls.Add(Me.Label38)
        Me.GroupBox6.Controls.Add(Me.txt_T_fa3)
        Me.GroupBox6.Controls.Add(Me.Label39)
        Me.GroupBox6.Controls.Add(Me.Label40)
        Me.GroupBox6.Controls.Add(Me.txt_T_fa22)
        Me.GroupBox6.Controls.Add(Me.Label35)
        Me.GroupBox6.Controls.Add(Me.txt_T_fa2)
        Me.GroupBox6.Controls.Add(Me.Label36)
        Me.GroupBox6.Controls.Add(Me.Label37)
        Me.GroupBox6.Controls.Add(Me.txt_T_fa11)
        Me.GroupBox6.Controls.Add(Me.Label48)
        Me.GroupBox6.Controls.Add(Me.txt_T_fa1)
        Me.GroupBox6.Controls.Add(Me.Label49)
        Me.GroupBox6.Controls.Add(Me.Label50)
        Me.GroupBox6.ForeColor = System.Drawing.Color.White
        Me.GroupBox6.Location = New System.Drawing.Point(5, 89)
        Me.GroupBox6.Name = "GroupBox6"
        Me.GroupBox6.Size = New System.Drawing.Size(143, 181)
        Me.GroupBox6.TabIndex = 139
        Me.GroupBox6.TabStop = False
        Me.GroupBox6.Text = "Thép tường bể"
        '
        'txt_T_fa33
        '
        Me.txt_T_fa33.Location = New System.Drawing.Point(95, 149)
        Me.txt_T_fa33.Name = "txt_T_fa33"
        Me.txt_T_fa33.Size = New System.Drawing.Size(37, 20)
        Me.txt_T_fa33.TabIndex = 108
        Me.txt_T_fa33.Text = "400"
        '
        'Label38
        '
        Me.Label38.AutoSize = True
        Me.Label38.Location = New System.Drawing.Point(71, 152)
        Me.Label38.Name = "Label38"
        Me.Label38.Size = New System.Drawing.Size(13, 13)
        Me.Label38.TabIndex = 112
        Me.Label38.Text = "a"
        '
        'txt_T_fa3
        '
        Me.txt_T_fa3.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.txt_T_fa3.FormattingEnabled = True
        Me.txt_T_fa3.Items.AddRange(New Object() {"6", "8", "10", "12", "14", "16", "18", "20", "22", "25", "28"})
        Me.txt_T_fa3.Location = New System.Drawing.Point(95, 123)
        Me.txt_T_fa3.Name = "txt_T_fa3"
        Me.txt_T_fa3.Size = New System.Drawing.Size(37, 21)
        Me.txt_T_fa3.TabIndex = 111
        Me.txt_T_fa3.Text = "6"
        '
        'Label39
        '
        Me.Label39.AutoSize = True
        Me.Label39.Font = New System.Drawing.Font("Symbol", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(2, Byte))
        Me.Label39.Location = New System.Drawing.Point(71, 123)
        Me.Label39.Name = "Label39"
        Me.Label39.Size = New System.Drawing.Size(18, 19)
        Me.Label39.TabIndex = 110
        Me.Label39.Text = "f"
        '
        'Label40
        '
        Me.Label40.AutoSize = True
        Me.Label40.Location = New System.Drawing.Point(8, 127)
        Me.Label40.Name = "Label40"
        Me.Label40.Size = New System.Drawing.Size(64, 13)
        Me.Label40.TabIndex = 109
        Me.Label40.Text = "- Thép số 3:"
        '
        'txt_T_fa22
        '
        Me.txt_T_fa22.Location = New System.Drawing.Point(95, 98)
        Me.txt_T_fa22.Name = "txt_T_fa22"
        Me.txt_T_fa22.Size = New System.Drawing.Size(37, 20)
        Me.txt_T_fa22.TabIndex = 103
        Me.txt_T_fa22.Text = "200"
        '
        'Label35
        '
        Me.Label35.AutoSize = True
        Me.Label35.Location = New System.Drawing.Point(71, 102)
        Me.Label35.Name = "Label35"
        Me.Label35.Size = New System.Drawing.Size(13, 13)
        Me.Label35.TabIndex = 107
        Me.Label35.Text = "a"
        '
        'txt_T_fa2
        '
        Me.txt_T_fa2.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.txt_T_fa2.FormattingEnabled = True
        Me.txt_T_fa2.Items.AddRange(New Object() {"6", "8", "10", "12", "14", "16", "18", "20", "22", "25", "28"})
        Me.txt_T_fa2.Location = New System.Drawing.Point(95, 72)
        Me.txt_T_fa2.Name = "txt_T_fa2"
        Me.txt_T_fa2.Size = New System.Drawing.Size(37, 21)
        Me.txt_T_fa2.TabIndex = 106
        Me.txt_T_fa2.Text = "12"
        '
        'Label36
        '
        Me.Label36.AutoSize = True
        Me.Label36.Font = New System.Drawing.Font("Symbol", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(2, Byte))
        Me.Label36.Location = New System.Drawing.Point(71, 72)
        Me.Label36.Name = "Label36"
        Me.Label36.Size = New System.Drawing.Size(18, 19)
        Me.Label36.TabIndex = 105
        Me.Label36.Text = "f"
        '
        'Label37
        '
        Me.Label37.AutoSize = True
        Me.Label37.Location = New System.Drawing.Point(8, 76)
        Me.Label37.Name = "Label37"
        Me.Label37.Size = New System.Drawing.Size(64, 13)
        Me.Label37.TabIndex = 104
        Me.Label37.Text = "- Thép số 2:"
        '
        'txt_T_fa11
        '
        Me.txt_T_fa11.Location = New System.Drawing.Point(95, 48)
        Me.txt_T_fa11.Name = "txt_T_fa11"
        Me.txt_T_fa11.Size = New System.Drawing.Size(37, 20)
        Me.txt_T_fa11.TabIndex = 98
        Me.txt_T_fa11.Text = "200"
        '
        'Label48
        '
        Me.Label48.AutoSize = True
        Me.Label48.Location = New System.Drawing.Point(71, 51)
        Me.Label48.Name = "Label48"
        Me.Label48.Size = New System.Drawing.Size(13, 13)
        Me.Label48.TabIndex = 102
        Me.Label48.Text = "a"
        '
        'txt_T_fa1
        '
        Me.txt_T_fa1.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.txt_T_fa1.FormattingEnabled = True
        Me.txt_T_fa1.Items.AddRange(New Object() {"6", "8", "10", "12", "14", "16", "18", "20", "22", "25", "28"})
        Me.txt_T_fa1.Location = New System.Drawing.Point(95, 22)
        Me.txt_T_fa1.Name = "txt_T_fa1"
        Me.txt_T_fa1.Size = New System.Drawing.Size(37, 21)
        Me.txt_T_fa1.TabIndex = 101
        Me.txt_T_fa1.Text = "12"
        '
        'Label49
        '
        Me.Label49.AutoSize = True
        Me.Label49.Font = New System.Drawing.Font("Symbol", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(2, Byte))
        Me.Label49.Location = New System.Drawing.Point(71, 22)
        Me.Label49.Name = "Label49"
        Me.Label49.Size = New System.Drawing.Size(18, 19)
        Me.Label49.TabIndex = 100
        Me.Label49.Text = "f"
        '
        'Label50
        '
        Me.Label50.AutoSize = True
        Me.Label50.Location = New System.Drawing.Point(8, 26)
        Me.Label50.Name = "Label50"
        Me.Label50.Size = New System.Drawing.Size(64, 13)
        Me.Label50.TabIndex = 99
        Me.Label50.Text = "- Thép số 1:"
        '
        'GroupBox5
        '
        Me.GroupBox5.Controls.Add(Me.rdo_bo_tri_thep_tuong)
        Me.GroupBox5.Controls.Add(Me.rdo_Khong_bo_tri_thep_tuong)
        Me.GroupBox5.ForeColor = System.Drawing.Color.White
        Me.GroupBox5.Location = New System.Drawing.Point(4, 6)
        Me.GroupBox5.Name = "GroupBox5"
        Me.GroupBox5.Size = New System.Drawing.Size(144, 69)
        Me.GroupBox5.TabIndex = 1
        Me.GroupBox5.TabStop = False
        '
        'rdo_bo_tri_thep_tuong
        '
        Me.rdo_bo_tri_thep_tuong.AutoSize = True
        Me.rdo_bo_tri_thep_tuong.Checked = True
        Me.rdo_bo_tri_thep_tuong.Location = New System.Drawing.Point(10, 19)
        Me.rdo_bo_tri_thep_tuong.Name = "rdo_bo_tri_thep_tuong"
        Me.rdo_bo_tri_thep_tuong.Size = New System.Drawing.Size(120, 17)
        Me.rdo_bo_tri_thep_tuong.TabIndex = 3
        Me.rdo_bo_tri_thep_tuong.TabStop = True
        Me.rdo_bo_tri_thep_tuong.Text = "Bố trí thép tường bể"
        Me.rdo_bo_tri_thep_tuong.UseVisualStyleBackColor = True
        '
        'rdo_Khong_bo_tri_thep_tuong
        '
        Me.rdo_Khong_bo_tri_thep_tuong.AutoSize = True
        Me.rdo_Khong_bo_tri_thep_tuong.Location = New System.Drawing.Point(10, 42)
        Me.rdo_Khong_bo_tri_thep_tuong.Name = "rdo_Khong_bo_tri_thep_tuong"
        Me.rdo_Khong_bo_tri_thep_tuong.Size = New System.Drawing.Size(138, 17)
        Me.rdo_Khong_bo_tri_thep_tuong.TabIndex = 1
        Me.rdo_Khong_bo_tri_thep_tuong.Text = "Không bố trí thép tường"
        Me.rdo_Khong_bo_tri_thep_tuong.UseVisualStyleBackColor = True
        '
        'TabPage3
        '
        Me.TabPage3.BackColor = System.Drawing.Color.White
        Me.TabPage3.Controls.Add(Me.LinkLabel1)
        Me.TabPage3.Controls.Add(Me.Label41)
        Me.TabPage3.Controls.Add(Me.bTKL_cad)
        Me.TabPage3.Location = New System.Drawing.Point(4, 22)
        Me.TabPage3.Name = "TabPage3"
        Me.TabPage3.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage3.Size = New System.Drawing.Size(417, 618)
        Me.TabPage3.TabIndex = 2
        Me.TabPage3.Text = "Khối lượng"
        '
        'btnVe
        '
        Me.btnVe.BackColor = System.Drawing.Color.FromArgb(CType(CType(33, Byte), Integer), CType(CType(40, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.btnVe.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnVe.ForeColor = System.Drawing.Color.White
        Me.btnVe.Image = My.Resources.Resources.dwg
        Me.btnVe.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnVe.Location = New System.Drawing.Point(994, 632)
        Me.btnVe.Name = "btnVe"
        Me.btnVe.Size = New System.Drawing.Size(73, 58)
        Me.btnVe.TabIndex = 145
        Me.btnVe.Text = "         Xuất            bản          vẽ"
        Me.btnVe.UseVisualStyleBackColor = False
        '
        'Pic_be_1_ngan_1
        '
        Me.Pic_be_1_ngan_1.Image = My.Resources.Resources._222
        Me.Pic_be_1_ngan_1.Location = New System.Drawing.Point(441, 64)
        Me.Pic_be_1_ngan_1.Name = "Pic_be_1_ngan_1"
        Me.Pic_be_1_ngan_1.Size = New System.Drawing.Size(548, 626)
        Me.Pic_be_1_ngan_1.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.Pic_be_1_ngan_1.TabIndex = 150
        Me.Pic_be_1_ngan_1.TabStop = False
        '
        'Pic_be_1_ngan
        '
        Me.Pic_be_1_ngan.Image = My.Resources.Resources._111
        Me.Pic_be_1_ngan.Location = New System.Drawing.Point(441, 64)
        Me.Pic_be_1_ngan.Name = "Pic_be_1_ngan"
        Me.Pic_be_1_ngan.Size = New System.Drawing.Size(548, 626)
        Me.Pic_be_1_ngan.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.Pic_be_1_ngan.TabIndex = 149
        Me.Pic_be_1_ngan.TabStop = False
        '
        'Pic_be_2_ngan_2
        '
        Me.Pic_be_2_ngan_2.BackColor = System.Drawing.Color.FromArgb(CType(CType(33, Byte), Integer), CType(CType(40, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.Pic_be_2_ngan_2.Image = My.Resources.Resources._33
        Me.Pic_be_2_ngan_2.Location = New System.Drawing.Point(441, 64)
        Me.Pic_be_2_ngan_2.Name = "Pic_be_2_ngan_2"
        Me.Pic_be_2_ngan_2.Size = New System.Drawing.Size(548, 626)
        Me.Pic_be_2_ngan_2.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.Pic_be_2_ngan_2.TabIndex = 144
        Me.Pic_be_2_ngan_2.TabStop = False
        '
        'Pic_be_3_ngan2_2
        '
        Me.Pic_be_3_ngan2_2.Image = My.Resources.Resources._22
        Me.Pic_be_3_ngan2_2.Location = New System.Drawing.Point(441, 64)
        Me.Pic_be_3_ngan2_2.Name = "Pic_be_3_ngan2_2"
        Me.Pic_be_3_ngan2_2.Size = New System.Drawing.Size(548, 626)
        Me.Pic_be_3_ngan2_2.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.Pic_be_3_ngan2_2.TabIndex = 143
        Me.Pic_be_3_ngan2_2.TabStop = False
        '
        'Pic_be_3_ngan1_2
        '
        Me.Pic_be_3_ngan1_2.Image = My.Resources.Resources._11
        Me.Pic_be_3_ngan1_2.Location = New System.Drawing.Point(441, 64)
        Me.Pic_be_3_ngan1_2.Name = "Pic_be_3_ngan1_2"
        Me.Pic_be_3_ngan1_2.Size = New System.Drawing.Size(548, 626)
        Me.Pic_be_3_ngan1_2.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.Pic_be_3_ngan1_2.TabIndex = 142
        Me.Pic_be_3_ngan1_2.TabStop = False
        '
        'Pic_be_2_ngan
        '
        Me.Pic_be_2_ngan.Image = My.Resources.Resources._3
        Me.Pic_be_2_ngan.Location = New System.Drawing.Point(441, 64)
        Me.Pic_be_2_ngan.Name = "Pic_be_2_ngan"
        Me.Pic_be_2_ngan.Size = New System.Drawing.Size(548, 626)
        Me.Pic_be_2_ngan.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.Pic_be_2_ngan.TabIndex = 141
        Me.Pic_be_2_ngan.TabStop = False
        '
        'Pic_be_3_ngan2
        '
        Me.Pic_be_3_ngan2.Image = My.Resources.Resources._2
        Me.Pic_be_3_ngan2.Location = New System.Drawing.Point(441, 64)
        Me.Pic_be_3_ngan2.Name = "Pic_be_3_ngan2"
        Me.Pic_be_3_ngan2.Size = New System.Drawing.Size(548, 626)
        Me.Pic_be_3_ngan2.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.Pic_be_3_ngan2.TabIndex = 140
        Me.Pic_be_3_ngan2.TabStop = False
        '
        'Pic_be_3_ngan1
        '
        Me.Pic_be_3_ngan1.Image = My.Resources.Resources._1
        Me.Pic_be_3_ngan1.Location = New System.Drawing.Point(441, 64)
        Me.Pic_be_3_ngan1.Name = "Pic_be_3_ngan1"
        Me.Pic_be_3_ngan1.Size = New System.Drawing.Size(548, 626)
        Me.Pic_be_3_ngan1.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.Pic_be_3_ngan1.TabIndex = 139
        Me.Pic_be_3_ngan1.TabStop = False
        '
        'ToolStrip1
        '
        Me.ToolStrip1.ImageScalingSize = New System.Drawing.Size(30, 30)
        Me.ToolStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ts_Open, Me.ToolStripSeparator1, Me.ts_Save, Me.ToolStripSeparator2, Me.tsb_zalo, Me.ToolStripSeparator4, Me.tsb_facebook, Me.ToolStripSeparator6, Me.tsb_youtube, Me.ToolStripSeparator3, Me.tsb_web, Me.ToolStripSeparator8, Me.tsb_cad, Me.ToolStripSeparator7, Me.tsb_link_video})
        Me.ToolStrip1.Location = New System.Drawing.Point(0, 0)
        Me.ToolStrip1.Name = "ToolStrip1"
        Me.ToolStrip1.Size = New System.Drawing.Size(1077, 33)
        Me.ToolStrip1.TabIndex = 199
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
        Me.tsb_web.Size = New System.Drawing.Size(98, 30)
        Me.tsb_web.Text = "Web sxCAD"
        '
        'ToolStripSeparator8
        '
        Me.ToolStripSeparator8.Name = "ToolStripSeparator8"
        Me.ToolStripSeparator8.Size = New System.Drawing.Size(6, 33)
        '
        'tsb_cad
        '
        Me.tsb_cad.ForeColor = System.Drawing.Color.Black
        Me.tsb_cad.Image = CType(resources.GetObject("tsb_cad.Image"), System.Drawing.Image)
        Me.tsb_cad.Name = "tsb_cad"
        Me.tsb_cad.Size = New System.Drawing.Size(87, 30)
        Me.tsb_cad.Text = "AutoCAD"
        '
        'ToolStripSeparator7
        '
        Me.ToolStripSeparator7.Name = "ToolStripSeparator7"
        Me.ToolStripSeparator7.Size = New System.Drawing.Size(6, 33)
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
        'LinkLabel1
        '
        Me.LinkLabel1.AutoSize = True
        Me.LinkLabel1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Italic, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LinkLabel1.Location = New System.Drawing.Point(93, 265)
        Me.LinkLabel1.Name = "LinkLabel1"
        Me.LinkLabel1.Size = New System.Drawing.Size(256, 13)
        Me.LinkLabel1.TabIndex = 248
        Me.LinkLabel1.TabStop = True
        Me.LinkLabel1.Text = "Xem video hướng dẫn xuất khối lượng theo cách mới"
        '
        'Label41
        '
        Me.Label41.AutoSize = True
        Me.Label41.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label41.ForeColor = System.Drawing.Color.Black
        Me.Label41.Location = New System.Drawing.Point(59, 232)
        Me.Label41.Name = "Label41"
        Me.Label41.Size = New System.Drawing.Size(323, 16)
        Me.Label41.TabIndex = 247
        Me.Label41.Text = "Click vào nút dưới để chuyển sang form lấy khối lượng"
        '
        'bTKL_cad
        '
        Me.bTKL_cad.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.bTKL_cad.Cursor = System.Windows.Forms.Cursors.Hand
        Me.bTKL_cad.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.bTKL_cad.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.bTKL_cad.ForeColor = System.Drawing.Color.Black
        Me.bTKL_cad.Image = My.Resources.Resources.MMU_201_CE6E016x16
        Me.bTKL_cad.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.bTKL_cad.Location = New System.Drawing.Point(150, 301)
        Me.bTKL_cad.Name = "bTKL_cad"
        Me.bTKL_cad.Size = New System.Drawing.Size(115, 40)
        Me.bTKL_cad.TabIndex = 246
        Me.bTKL_cad.Text = "        Lấy khối lượng từ bản vẽ"
        Me.bTKL_cad.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.bTKL_cad.UseVisualStyleBackColor = False
        '
        'Main_be
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(59, Byte), Integer), CType(CType(68, Byte), Integer), CType(CType(83, Byte), Integer))
        Me.ClientSize = New System.Drawing.Size(1077, 699)
        Me.Controls.Add(Me.ToolStrip1)
        Me.Controls.Add(Me.btnVe)
        Me.Controls.Add(Me.TabControl1)
        Me.Controls.Add(Me.hatch_be)
        Me.Controls.Add(Me.Pic_be_3_ngan2_2)
        Me.Controls.Add(Me.Pic_be_3_ngan1_2)
        Me.Controls.Add(Me.Pic_be_2_ngan)
        Me.Controls.Add(Me.Pic_be_3_ngan2)
        Me.Controls.Add(Me.Pic_be_3_ngan1)
        Me.Controls.Add(Me.Pic_be_1_ngan_1)
        Me.Controls.Add(Me.Pic_be_2_ngan_2)
        Me.Controls.Add(Me.Pic_be_1_ngan)
        Me.ForeColor = System.Drawing.Color.Black
        Me.Name = "Main_be"
        Me.Text = "sxCAD-Thiết kế bể nước, bể tự hoại | www.tankdesign.example"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox3.PerformLayout()
        Me.GroupBox4.ResumeLayout(False)
        Me.GroupBox4.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.TabControl1.ResumeLayout(False)
        Me.TabPage1.ResumeLayout(False)
        Me.TabPage2.ResumeLayout(False)
        CType(Me.PictureBox9, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox8.ResumeLayout(False)
        Me.GroupBox8.PerformLayout()
        Me.GroupBox6.ResumeLayout(False)
        Me.GroupBox6.PerformLayout()
        Me.GroupBox5.ResumeLayout(False)
        Me.GroupBox5.PerformLayout()
        Me.TabPage3.ResumeLayout(False)
        Me.TabPage3.PerformLayout()
        CType(Me.Pic_be_1_ngan_1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Pic_be_1_ngan, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Pic_be_2_ngan_2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Pic_be_3_ngan2_2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Pic_be_3_ngan1_2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Pic_be_2_ngan, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Pic_be_3_ngan2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Pic_be_3_ngan1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ToolStrip1.ResumeLayout(False)
        Me.ToolStrip1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
