Partial Class MongDonNew
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(MongDonNew))
        Me.ToolStrip1 = New System.Windows.Forms.ToolStrip()
        Me.TS_OpenAI = New System.Windows.Forms.ToolStripLabel()
        Me.ToolStripSeparator5 = New System.Windows.Forms.ToolStripSeparator()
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
        Me.TabControl1 = New System.Windows.Forms.TabControl()
        Me.TabPage1 = New System.Windows.Forms.TabPage()
        Me.bDraw3dthep = New System.Windows.Forms.Button()
        Me.btn_EN_VN = New System.Windows.Forms.Button()
        Me.Button1 = New System.Windows.Forms.Button()
        Me.txtSL_md = New System.Windows.Forms.TextBox()
        Me.Pic1 = New System.Windows.Forms.PictureBox()
        Me.lib_list = New System.Windows.Forms.ListBox()
        Me.bt_delete_All_file = New System.Windows.Forms.Button()
        Me.btn_edit_file = New System.Windows.Forms.Button()
        Me.btn_ve_nhieu_mong = New System.Windows.Forms.Button()
        Me.btn_del = New System.Windows.Forms.Button()
        Me.btn_3D = New System.Windows.Forms.Button()
        Me.bt_delete_file = New System.Windows.Forms.Button()
        Me.btn_top = New System.Windows.Forms.Button()
        Me.Label17 = New System.Windows.Forms.Label()
        Me.btn_view = New System.Windows.Forms.Button()
        Me.txtName_md = New System.Windows.Forms.TextBox()
        Me.btnGetKhoiLuong1 = New System.Windows.Forms.Button()
        Me.btn_add_file = New System.Windows.Forms.Button()
        Me.GroupBox5 = New System.Windows.Forms.GroupBox()
        Me.txt_Ycot = New System.Windows.Forms.TextBox()
        Me.txt_Xcot = New System.Windows.Forms.TextBox()
        Me.rdo_Dung_Tam = New System.Windows.Forms.RadioButton()
        Me.rdo_Lech_X_Y = New System.Windows.Forms.RadioButton()
        Me.rdo_Lech_Y = New System.Windows.Forms.RadioButton()
        Me.rdo_Lech_X = New System.Windows.Forms.RadioButton()
        Me.txt_Xmong = New System.Windows.Forms.TextBox()
        Me.Label52 = New System.Windows.Forms.Label()
        Me.txt_Ymong = New System.Windows.Forms.TextBox()
        Me.Label53 = New System.Windows.Forms.Label()
        Me.Label28 = New System.Windows.Forms.Label()
        Me.txt_Yccot = New System.Windows.Forms.TextBox()
        Me.Label27 = New System.Windows.Forms.Label()
        Me.txt_Xccot = New System.Windows.Forms.TextBox()
        Me.Label29 = New System.Windows.Forms.Label()
        Me.Label26 = New System.Windows.Forms.Label()
        Me.GroupBox12 = New System.Windows.Forms.GroupBox()
        Me.Label21 = New System.Windows.Forms.Label()
        Me.txt_Y1 = New System.Windows.Forms.TextBox()
        Me.Label22 = New System.Windows.Forms.Label()
        Me.Label25 = New System.Windows.Forms.Label()
        Me.txt_X1 = New System.Windows.Forms.TextBox()
        Me.Label30 = New System.Windows.Forms.Label()
        Me.Label18 = New System.Windows.Forms.Label()
        Me.Label19 = New System.Windows.Forms.Label()
        Me.txt_CDN = New System.Windows.Forms.TextBox()
        Me.Label20 = New System.Windows.Forms.Label()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.txt_CDG = New System.Windows.Forms.TextBox()
        Me.Label16 = New System.Windows.Forms.Label()
        Me.Label24 = New System.Windows.Forms.Label()
        Me.Label60 = New System.Windows.Forms.Label()
        Me.Label62 = New System.Windows.Forms.Label()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.txt_CDTN = New System.Windows.Forms.TextBox()
        Me.txt_Ycc = New System.Windows.Forms.TextBox()
        Me.Label63 = New System.Windows.Forms.Label()
        Me.txt_Hcom = New System.Windows.Forms.TextBox()
        Me.Label14 = New System.Windows.Forms.Label()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.txt_Hdm = New System.Windows.Forms.TextBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.txt_Xcc = New System.Windows.Forms.TextBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.txt_Hcm = New System.Windows.Forms.TextBox()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.btn_XuatMatCat = New System.Windows.Forms.Button()
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.lbl_hamluong = New System.Windows.Forms.Label()
        Me.txt_SL_Thep_Cy = New System.Windows.Forms.TextBox()
        Me.lbl_dientich = New System.Windows.Forms.Label()
        Me.txt_SL_Thep_Cx = New System.Windows.Forms.TextBox()
        Me.lbl_SL = New System.Windows.Forms.Label()
        Me.Label31 = New System.Windows.Forms.Label()
        Me.txt_aDai = New System.Windows.Forms.TextBox()
        Me.Label32 = New System.Windows.Forms.Label()
        Me.txt_FaDai = New System.Windows.Forms.ComboBox()
        Me.Label33 = New System.Windows.Forms.Label()
        Me.Label88 = New System.Windows.Forms.Label()
        Me.txt_DK_Thep = New System.Windows.Forms.ComboBox()
        Me.Label79 = New System.Windows.Forms.Label()
        Me.Label82 = New System.Windows.Forms.Label()
        Me.Label84 = New System.Windows.Forms.Label()
        Me.Label85 = New System.Windows.Forms.Label()
        Me.btn_vemong = New System.Windows.Forms.Button()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.cob_lop_duoi_x = New System.Windows.Forms.CheckBox()
        Me.txt_FaX = New System.Windows.Forms.ComboBox()
        Me.Label70 = New System.Windows.Forms.Label()
        Me.Label73 = New System.Windows.Forms.Label()
        Me.Label67 = New System.Windows.Forms.Label()
        Me.Label40 = New System.Windows.Forms.Label()
        Me.txt_a_Y = New System.Windows.Forms.TextBox()
        Me.Label41 = New System.Windows.Forms.Label()
        Me.Label42 = New System.Windows.Forms.Label()
        Me.txt_a_X = New System.Windows.Forms.TextBox()
        Me.txt_FaY = New System.Windows.Forms.ComboBox()
        Me.Label66 = New System.Windows.Forms.Label()
        Me.Label44 = New System.Windows.Forms.Label()
        Me.md_dung_tam = New System.Windows.Forms.PictureBox()
        Me.md_lech_XY = New System.Windows.Forms.PictureBox()
        Me.md_lech_Y = New System.Windows.Forms.PictureBox()
        Me.md_lech_X = New System.Windows.Forms.PictureBox()
        Me.Tab_tien_luong = New System.Windows.Forms.TabPage()
        Me.LinkLabel1 = New System.Windows.Forms.LinkLabel()
        Me.Label49 = New System.Windows.Forms.Label()
        Me.bTKL_cad = New System.Windows.Forms.Button()
        Me.TabPage2 = New System.Windows.Forms.TabPage()
        Me.grCuTram = New System.Windows.Forms.GroupBox()
        Me.Label46 = New System.Windows.Forms.Label()
        Me.txt_DayDemCat = New System.Windows.Forms.TextBox()
        Me.Label47 = New System.Windows.Forms.Label()
        Me.Label45 = New System.Windows.Forms.Label()
        Me.Label43 = New System.Windows.Forms.Label()
        Me.Label39 = New System.Windows.Forms.Label()
        Me.txt_MatdoCu = New System.Windows.Forms.TextBox()
        Me.Label38 = New System.Windows.Forms.Label()
        Me.txt_DKcu = New System.Windows.Forms.TextBox()
        Me.Label36 = New System.Windows.Forms.Label()
        Me.txt_Lcu = New System.Windows.Forms.TextBox()
        Me.Label37 = New System.Windows.Forms.Label()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.Label34 = New System.Windows.Forms.Label()
        Me.txt_bvc = New System.Windows.Forms.TextBox()
        Me.Label35 = New System.Windows.Forms.Label()
        Me.cob_ThepDeCoNeo = New System.Windows.Forms.CheckBox()
        Me.cob_MongNhaCongNghiep = New System.Windows.Forms.CheckBox()
        Me.cob_ThepCotSoLe = New System.Windows.Forms.CheckBox()
        Me.Label15 = New System.Windows.Forms.Label()
        Me.txt_bv = New System.Windows.Forms.TextBox()
        Me.Label23 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.txt_btl = New System.Windows.Forms.TextBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.cob_Giang = New System.Windows.Forms.CheckBox()
        Me.txt_Hgiang = New System.Windows.Forms.TextBox()
        Me.cob_HaiLopThepDe = New System.Windows.Forms.CheckBox()
        Me.rdb_MongCuTram = New System.Windows.Forms.RadioButton()
        Me.rdb_MongDemCat = New System.Windows.Forms.RadioButton()
        Me.rdb_MongThuong = New System.Windows.Forms.RadioButton()
        Me.ErrorProvider1 = New System.Windows.Forms.ErrorProvider(Me.components)
        Me.ColorDialog1 = New System.Windows.Forms.ColorDialog()
        Me.GroupBox6 = New System.Windows.Forms.GroupBox()
        Me.txtSLCx1 = New System.Windows.Forms.ComboBox()
        Me.txtSLCy1 = New System.Windows.Forms.ComboBox()
        Me.Label48 = New System.Windows.Forms.Label()
        Me.CheckBox1 = New System.Windows.Forms.CheckBox()
        Me.txtdktruc = New System.Windows.Forms.TextBox()
        Me.CheckBox2 = New System.Windows.Forms.CheckBox()
        Me.cThepDaiShop = New System.Windows.Forms.CheckBox()
        Me.btn_VeMongDon = New System.Windows.Forms.Button()
        Me.ToolStrip1.SuspendLayout()
        Me.TabControl1.SuspendLayout()
        Me.TabPage1.SuspendLayout()
        CType(Me.Pic1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox5.SuspendLayout()
        Me.GroupBox12.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        CType(Me.md_dung_tam, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.md_lech_XY, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.md_lech_Y, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.md_lech_X, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Tab_tien_luong.SuspendLayout()
        Me.TabPage2.SuspendLayout()
        Me.grCuTram.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        CType(Me.ErrorProvider1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox6.SuspendLayout()
        Me.SuspendLayout()
        '
        'ToolStrip1
        '
        Me.ToolStrip1.ImageScalingSize = New System.Drawing.Size(30, 30)
        Me.ToolStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.TS_OpenAI, Me.ToolStripSeparator5, Me.ts_Open, Me.ToolStripSeparator1, Me.ts_Save, Me.ToolStripSeparator2, Me.tsb_zalo, Me.ToolStripSeparator4, Me.tsb_facebook, Me.ToolStripSeparator6, Me.tsb_youtube, Me.ToolStripSeparator3, Me.tsb_web, Me.ToolStripSeparator8, Me.tsb_cad, Me.ToolStripSeparator7, Me.tsb_link_video})
        Me.ToolStrip1.Location = New System.Drawing.Point(0, 0)
        Me.ToolStrip1.Name = "ToolStrip1"
        Me.ToolStrip1.Size = New System.Drawing.Size(989, 33)
        Me.ToolStrip1.TabIndex = 116
        Me.ToolStrip1.Text = "ToolStrip1"
        '
        'TS_OpenAI
        '
        Me.TS_OpenAI.Image = CType(resources.GetObject("TS_OpenAI.Image"), System.Drawing.Image)
        Me.TS_OpenAI.Name = "TS_OpenAI"
        Me.TS_OpenAI.Size = New System.Drawing.Size(101, 30)
        Me.TS_OpenAI.Text = "Open File AI"
        '
        'ToolStripSeparator5
        '
        Me.ToolStripSeparator5.Name = "ToolStripSeparator5"
        Me.ToolStripSeparator5.Size = New System.Drawing.Size(6, 33)
        '
        'ts_Open
        '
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
        'TabControl1
        '
        Me.TabControl1.Controls.Add(Me.TabPage1)
        Me.TabControl1.Controls.Add(Me.Tab_tien_luong)
        Me.TabControl1.Controls.Add(Me.TabPage2)
        Me.TabControl1.Location = New System.Drawing.Point(0, 37)
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.SelectedIndex = 0
        Me.TabControl1.Size = New System.Drawing.Size(989, 636)
        Me.TabControl1.TabIndex = 115
        '
        'TabPage1
        '
        Me.TabPage1.BackColor = System.Drawing.Color.FromArgb(CType(CType(59, Byte), Integer), CType(CType(68, Byte), Integer), CType(CType(83, Byte), Integer))
        Me.TabPage1.Controls.Add(Me.btn_VeMongDon)
        Me.TabPage1.Controls.Add(Me.bDraw3dthep)
        Me.TabPage1.Controls.Add(Me.btn_EN_VN)
        Me.TabPage1.Controls.Add(Me.Button1)
        Me.TabPage1.Controls.Add(Me.txtSL_md)
        Me.TabPage1.Controls.Add(Me.Pic1)
        Me.TabPage1.Controls.Add(Me.lib_list)
        Me.TabPage1.Controls.Add(Me.bt_delete_All_file)
        Me.TabPage1.Controls.Add(Me.btn_edit_file)
        Me.TabPage1.Controls.Add(Me.btn_ve_nhieu_mong)
        Me.TabPage1.Controls.Add(Me.btn_del)
        Me.TabPage1.Controls.Add(Me.btn_3D)
        Me.TabPage1.Controls.Add(Me.bt_delete_file)
        Me.TabPage1.Controls.Add(Me.btn_top)
        Me.TabPage1.Controls.Add(Me.Label17)
        Me.TabPage1.Controls.Add(Me.btn_view)
        Me.TabPage1.Controls.Add(Me.txtName_md)
        Me.TabPage1.Controls.Add(Me.btnGetKhoiLuong1)
        Me.TabPage1.Controls.Add(Me.btn_add_file)
        Me.TabPage1.Controls.Add(Me.GroupBox5)
        Me.TabPage1.Controls.Add(Me.GroupBox12)
        Me.TabPage1.Controls.Add(Me.btn_XuatMatCat)
        Me.TabPage1.Controls.Add(Me.GroupBox3)
        Me.TabPage1.Controls.Add(Me.btn_vemong)
        Me.TabPage1.Controls.Add(Me.GroupBox2)
        Me.TabPage1.Controls.Add(Me.md_dung_tam)
        Me.TabPage1.Controls.Add(Me.md_lech_XY)
        Me.TabPage1.Controls.Add(Me.md_lech_Y)
        Me.TabPage1.Controls.Add(Me.md_lech_X)
        Me.TabPage1.ForeColor = System.Drawing.Color.White
        Me.TabPage1.Location = New System.Drawing.Point(4, 22)
        Me.TabPage1.Name = "TabPage1"
        Me.TabPage1.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage1.Size = New System.Drawing.Size(981, 610)
        Me.TabPage1.TabIndex = 0
        Me.TabPage1.Text = "Kích thước móng - Cổ cột - Bố trí thép"
        '
        'bDraw3dthep
        '
        Me.bDraw3dthep.BackColor = System.Drawing.Color.FromArgb(CType(CType(33, Byte), Integer), CType(CType(40, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.bDraw3dthep.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.bDraw3dthep.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.bDraw3dthep.ForeColor = System.Drawing.Color.White
        Me.bDraw3dthep.Location = New System.Drawing.Point(320, 550)
        Me.bDraw3dthep.Name = "bDraw3dthep"
        Me.bDraw3dthep.Size = New System.Drawing.Size(63, 30)
        Me.bDraw3dthep.TabIndex = 261
        Me.bDraw3dthep.Text = "3D thép"
        Me.bDraw3dthep.UseVisualStyleBackColor = False
        '
        'btn_EN_VN
        '
        Me.btn_EN_VN.BackColor = System.Drawing.Color.FromArgb(CType(CType(33, Byte), Integer), CType(CType(40, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.btn_EN_VN.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btn_EN_VN.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btn_EN_VN.ForeColor = System.Drawing.Color.White
        Me.btn_EN_VN.Location = New System.Drawing.Point(522, 340)
        Me.btn_EN_VN.Name = "btn_EN_VN"
        Me.btn_EN_VN.Size = New System.Drawing.Size(63, 30)
        Me.btn_EN_VN.TabIndex = 260
        Me.btn_EN_VN.Text = "EN"
        Me.btn_EN_VN.UseVisualStyleBackColor = False
        '
        'Button1
        '
        Me.Button1.BackColor = System.Drawing.Color.FromArgb(CType(CType(33, Byte), Integer), CType(CType(40, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.Button1.Cursor = System.Windows.Forms.Cursors.Hand
        Me.Button1.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Button1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Button1.ForeColor = System.Drawing.Color.White
        Me.Button1.Location = New System.Drawing.Point(407, 547)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(93, 53)
        Me.Button1.TabIndex = 259
        Me.Button1.Text = "Lấy kích thước từ autoCAD"
        Me.Button1.UseVisualStyleBackColor = False
        '
        'txtSL_md
        '
        Me.txtSL_md.Location = New System.Drawing.Point(465, 343)
        Me.txtSL_md.Name = "txtSL_md"
        Me.txtSL_md.Size = New System.Drawing.Size(35, 20)
        Me.txtSL_md.TabIndex = 200
        Me.txtSL_md.Tag = ""
        Me.txtSL_md.Text = "1"
        '
        'Pic1
        '
        Me.Pic1.BackColor = System.Drawing.Color.FromArgb(CType(CType(33, Byte), Integer), CType(CType(40, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.Pic1.BackgroundImage = CType(resources.GetObject("Pic1.BackgroundImage"), System.Drawing.Image)
        Me.Pic1.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.Pic1.Image = CType(resources.GetObject("Pic1.Image"), System.Drawing.Image)
        Me.Pic1.Location = New System.Drawing.Point(767, 366)
        Me.Pic1.Name = "Pic1"
        Me.Pic1.Size = New System.Drawing.Size(57, 50)
        Me.Pic1.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.Pic1.TabIndex = 106
        Me.Pic1.TabStop = False
        '
        'lib_list
        '
        Me.lib_list.FormattingEnabled = True
        Me.lib_list.Location = New System.Drawing.Point(406, 377)
        Me.lib_list.Name = "lib_list"
        Me.lib_list.Size = New System.Drawing.Size(94, 147)
        Me.lib_list.TabIndex = 196
        '
        'bt_delete_All_file
        '
        Me.bt_delete_All_file.BackColor = System.Drawing.Color.FromArgb(CType(CType(33, Byte), Integer), CType(CType(40, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.bt_delete_All_file.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.bt_delete_All_file.ForeColor = System.Drawing.Color.White
        Me.bt_delete_All_file.Image = CType(resources.GetObject("bt_delete_All_file.Image"), System.Drawing.Image)
        Me.bt_delete_All_file.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.bt_delete_All_file.Location = New System.Drawing.Point(522, 496)
        Me.bt_delete_All_file.Name = "bt_delete_All_file"
        Me.bt_delete_All_file.Size = New System.Drawing.Size(63, 30)
        Me.bt_delete_All_file.TabIndex = 195
        Me.bt_delete_All_file.Text = "Xóa hết"
        Me.bt_delete_All_file.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.bt_delete_All_file.UseVisualStyleBackColor = False
        '
        'btn_edit_file
        '
        Me.btn_edit_file.BackColor = System.Drawing.Color.FromArgb(CType(CType(33, Byte), Integer), CType(CType(40, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.btn_edit_file.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btn_edit_file.ForeColor = System.Drawing.Color.White
        Me.btn_edit_file.Image = CType(resources.GetObject("btn_edit_file.Image"), System.Drawing.Image)
        Me.btn_edit_file.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btn_edit_file.Location = New System.Drawing.Point(522, 416)
        Me.btn_edit_file.Name = "btn_edit_file"
        Me.btn_edit_file.Size = New System.Drawing.Size(63, 30)
        Me.btn_edit_file.TabIndex = 194
        Me.btn_edit_file.Text = "Sửa"
        Me.btn_edit_file.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.btn_edit_file.UseVisualStyleBackColor = False
        '
        'btn_ve_nhieu_mong
        '
        Me.btn_ve_nhieu_mong.BackColor = System.Drawing.Color.FromArgb(CType(CType(33, Byte), Integer), CType(CType(40, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.btn_ve_nhieu_mong.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btn_ve_nhieu_mong.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btn_ve_nhieu_mong.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btn_ve_nhieu_mong.ForeColor = System.Drawing.Color.White
        Me.btn_ve_nhieu_mong.Location = New System.Drawing.Point(802, 547)
        Me.btn_ve_nhieu_mong.Name = "btn_ve_nhieu_mong"
        Me.btn_ve_nhieu_mong.Size = New System.Drawing.Size(70, 53)
        Me.btn_ve_nhieu_mong.TabIndex = 176
        Me.btn_ve_nhieu_mong.Text = "&Vẽ nhiều móng"
        Me.btn_ve_nhieu_mong.UseVisualStyleBackColor = False
        '
        'btn_del
        '
        Me.btn_del.BackColor = System.Drawing.Color.FromArgb(CType(CType(33, Byte), Integer), CType(CType(40, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.btn_del.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btn_del.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btn_del.ForeColor = System.Drawing.Color.White
        Me.btn_del.Location = New System.Drawing.Point(320, 496)
        Me.btn_del.Name = "btn_del"
        Me.btn_del.Size = New System.Drawing.Size(63, 30)
        Me.btn_del.TabIndex = 193
        Me.btn_del.Text = "Del"
        Me.btn_del.UseVisualStyleBackColor = False
        '
        'btn_3D
        '
        Me.btn_3D.BackColor = System.Drawing.Color.FromArgb(CType(CType(33, Byte), Integer), CType(CType(40, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.btn_3D.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btn_3D.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btn_3D.ForeColor = System.Drawing.Color.White
        Me.btn_3D.Image = CType(resources.GetObject("btn_3D.Image"), System.Drawing.Image)
        Me.btn_3D.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btn_3D.Location = New System.Drawing.Point(320, 376)
        Me.btn_3D.Name = "btn_3D"
        Me.btn_3D.Size = New System.Drawing.Size(63, 30)
        Me.btn_3D.TabIndex = 190
        Me.btn_3D.Text = "Tạo 3D"
        Me.btn_3D.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.btn_3D.UseVisualStyleBackColor = False
        '
        'bt_delete_file
        '
        Me.bt_delete_file.BackColor = System.Drawing.Color.FromArgb(CType(CType(33, Byte), Integer), CType(CType(40, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.bt_delete_file.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.bt_delete_file.ForeColor = System.Drawing.Color.White
        Me.bt_delete_file.Image = My.Resources.Resources.delete
        Me.bt_delete_file.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.bt_delete_file.Location = New System.Drawing.Point(522, 456)
        Me.bt_delete_file.Name = "bt_delete_file"
        Me.bt_delete_file.Size = New System.Drawing.Size(63, 30)
        Me.bt_delete_file.TabIndex = 175
        Me.bt_delete_file.Text = "Xóa"
        Me.bt_delete_file.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.bt_delete_file.UseVisualStyleBackColor = False
        '
        'btn_top
        '
        Me.btn_top.BackColor = System.Drawing.Color.FromArgb(CType(CType(33, Byte), Integer), CType(CType(40, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.btn_top.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btn_top.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btn_top.ForeColor = System.Drawing.Color.White
        Me.btn_top.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btn_top.Location = New System.Drawing.Point(320, 456)
        Me.btn_top.Name = "btn_top"
        Me.btn_top.Size = New System.Drawing.Size(63, 30)
        Me.btn_top.TabIndex = 192
        Me.btn_top.Text = "Top"
        Me.btn_top.UseVisualStyleBackColor = False
        '
        'Label17
        '
        Me.Label17.AutoSize = True
        Me.Label17.Location = New System.Drawing.Point(317, 346)
        Me.Label17.Name = "Label17"
        Me.Label17.Size = New System.Drawing.Size(80, 13)
        Me.Label17.TabIndex = 65
        Me.Label17.Text = "Tên / số lượng:"
        '
        'btn_view
        '
        Me.btn_view.BackColor = System.Drawing.Color.FromArgb(CType(CType(33, Byte), Integer), CType(CType(40, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.btn_view.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btn_view.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btn_view.ForeColor = System.Drawing.Color.White
        Me.btn_view.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btn_view.Location = New System.Drawing.Point(320, 416)
        Me.btn_view.Name = "btn_view"
        Me.btn_view.Size = New System.Drawing.Size(63, 30)
        Me.btn_view.TabIndex = 191
        Me.btn_view.Text = "View"
        Me.btn_view.UseVisualStyleBackColor = False
        '
        'txtName_md
        '
        Me.txtName_md.Location = New System.Drawing.Point(406, 343)
        Me.txtName_md.Name = "txtName_md"
        Me.txtName_md.Size = New System.Drawing.Size(53, 20)
        Me.txtName_md.TabIndex = 174
        Me.txtName_md.Tag = "NOTSAVE"
        Me.txtName_md.Text = "MD1"
        '
        'btnGetKhoiLuong1
        '
        Me.btnGetKhoiLuong1.BackColor = System.Drawing.Color.FromArgb(CType(CType(33, Byte), Integer), CType(CType(40, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.btnGetKhoiLuong1.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnGetKhoiLuong1.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnGetKhoiLuong1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnGetKhoiLuong1.ForeColor = System.Drawing.Color.LightCoral
        Me.btnGetKhoiLuong1.Location = New System.Drawing.Point(608, 547)
        Me.btnGetKhoiLuong1.Name = "btnGetKhoiLuong1"
        Me.btnGetKhoiLuong1.Size = New System.Drawing.Size(70, 53)
        Me.btnGetKhoiLuong1.TabIndex = 113
        Me.btnGetKhoiLuong1.Text = "Lấy khối lượng"
        Me.btnGetKhoiLuong1.UseVisualStyleBackColor = False
        '
        'btn_add_file
        '
        Me.btn_add_file.BackColor = System.Drawing.Color.FromArgb(CType(CType(33, Byte), Integer), CType(CType(40, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.btn_add_file.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btn_add_file.ForeColor = System.Drawing.Color.White
        Me.btn_add_file.Image = CType(resources.GetObject("btn_add_file.Image"), System.Drawing.Image)
        Me.btn_add_file.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btn_add_file.Location = New System.Drawing.Point(522, 376)
        Me.btn_add_file.Name = "btn_add_file"
        Me.btn_add_file.Size = New System.Drawing.Size(63, 30)
        Me.btn_add_file.TabIndex = 109
        Me.btn_add_file.Text = "Thêm"
        Me.btn_add_file.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.btn_add_file.UseVisualStyleBackColor = False
        '
        'GroupBox5
        '
        Me.GroupBox5.Controls.Add(Me.txt_Ycot)
        Me.GroupBox5.Controls.Add(Me.txt_Xcot)
        Me.GroupBox5.Controls.Add(Me.rdo_Dung_Tam)
        Me.GroupBox5.Controls.Add(Me.rdo_Lech_X_Y)
        Me.GroupBox5.Controls.Add(Me.rdo_Lech_Y)
        Me.GroupBox5.Controls.Add(Me.rdo_Lech_X)
        Me.GroupBox5.Controls.Add(Me.txt_Xmong)
        Me.GroupBox5.Controls.Add(Me.Label52)
        Me.GroupBox5.Controls.Add(Me.txt_Ymong)
        Me.GroupBox5.Controls.Add(Me.Label53)
        Me.GroupBox5.Controls.Add(Me.Label28)
        Me.GroupBox5.Controls.Add(Me.txt_Yccot)
        Me.GroupBox5.Controls.Add(Me.Label27)
        Me.GroupBox5.Controls.Add(Me.txt_Xccot)
        Me.GroupBox5.Controls.Add(Me.Label29)
        Me.GroupBox5.Controls.Add(Me.Label26)
        Me.GroupBox5.ForeColor = System.Drawing.Color.White
        Me.GroupBox5.Location = New System.Drawing.Point(11, 5)
        Me.GroupBox5.Margin = New System.Windows.Forms.Padding(2)
        Me.GroupBox5.Name = "GroupBox5"
        Me.GroupBox5.Padding = New System.Windows.Forms.Padding(2)
        Me.GroupBox5.Size = New System.Drawing.Size(293, 215)
        Me.GroupBox5.TabIndex = 61
        Me.GroupBox5.TabStop = False
        Me.GroupBox5.Text = "Cài đặt nhanh móng"
        '
        'txt_Ycot
        '
        Me.txt_Ycot.Location = New System.Drawing.Point(237, 179)
        Me.txt_Ycot.Name = "txt_Ycot"
        Me.txt_Ycot.Size = New System.Drawing.Size(42, 20)
        Me.txt_Ycot.TabIndex = 75
        Me.txt_Ycot.Text = "220"
        '
        'txt_Xcot
        '
        Me.txt_Xcot.Location = New System.Drawing.Point(237, 149)
        Me.txt_Xcot.Name = "txt_Xcot"
        Me.txt_Xcot.Size = New System.Drawing.Size(42, 20)
        Me.txt_Xcot.TabIndex = 74
        Me.txt_Xcot.Text = "220"
        '
        'rdo_Dung_Tam
        '
        Me.rdo_Dung_Tam.AutoSize = True
        Me.rdo_Dung_Tam.Checked = True
        Me.rdo_Dung_Tam.Location = New System.Drawing.Point(149, 56)
        Me.rdo_Dung_Tam.Margin = New System.Windows.Forms.Padding(2)
        Me.rdo_Dung_Tam.Name = "rdo_Dung_Tam"
        Me.rdo_Dung_Tam.Size = New System.Drawing.Size(71, 17)
        Me.rdo_Dung_Tam.TabIndex = 73
        Me.rdo_Dung_Tam.TabStop = True
        Me.rdo_Dung_Tam.Text = "Đúng tâm"
        Me.rdo_Dung_Tam.UseVisualStyleBackColor = True
        '
        'rdo_Lech_X_Y
        '
        Me.rdo_Lech_X_Y.AutoSize = True
        Me.rdo_Lech_X_Y.Location = New System.Drawing.Point(15, 56)
        Me.rdo_Lech_X_Y.Margin = New System.Windows.Forms.Padding(2)
        Me.rdo_Lech_X_Y.Name = "rdo_Lech_X_Y"
        Me.rdo_Lech_X_Y.Size = New System.Drawing.Size(97, 17)
        Me.rdo_Lech_X_Y.TabIndex = 72
        Me.rdo_Lech_X_Y.Text = "Lệch 2 phương"
        Me.rdo_Lech_X_Y.UseVisualStyleBackColor = True
        '
        'rdo_Lech_Y
        '
        Me.rdo_Lech_Y.AutoSize = True
        Me.rdo_Lech_Y.Location = New System.Drawing.Point(149, 25)
        Me.rdo_Lech_Y.Margin = New System.Windows.Forms.Padding(2)
        Me.rdo_Lech_Y.Name = "rdo_Lech_Y"
        Me.rdo_Lech_Y.Size = New System.Drawing.Size(118, 17)
        Me.rdo_Lech_Y.TabIndex = 62
        Me.rdo_Lech_Y.Text = "Lệch tâm phương Y"
        Me.rdo_Lech_Y.UseVisualStyleBackColor = True
        '
        'rdo_Lech_X
        '
        Me.rdo_Lech_X.AutoSize = True
        Me.rdo_Lech_X.Location = New System.Drawing.Point(15, 25)
        Me.rdo_Lech_X.Margin = New System.Windows.Forms.Padding(2)
        Me.rdo_Lech_X.Name = "rdo_Lech_X"
        Me.rdo_Lech_X.Size = New System.Drawing.Size(118, 17)
        Me.rdo_Lech_X.TabIndex = 61
        Me.rdo_Lech_X.Text = "Lệch tâm phương X"
        Me.rdo_Lech_X.UseVisualStyleBackColor = True
        '
        'txt_Xmong
        '
        Me.txt_Xmong.Location = New System.Drawing.Point(175, 88)
        Me.txt_Xmong.Name = "txt_Xmong"
        Me.txt_Xmong.Size = New System.Drawing.Size(50, 20)
        Me.txt_Xmong.TabIndex = 0
        Me.txt_Xmong.Text = "1500"
        '
        'Label52
        '
        Me.Label52.AutoSize = True
        Me.Label52.Location = New System.Drawing.Point(234, 121)
        Me.Label52.Name = "Label52"
        Me.Label52.Size = New System.Drawing.Size(29, 13)
        Me.Label52.TabIndex = 18
        Me.Label52.Text = "(mm)"
        '
        'txt_Ymong
        '
        Me.txt_Ymong.Location = New System.Drawing.Point(175, 118)
        Me.txt_Ymong.Name = "txt_Ymong"
        Me.txt_Ymong.Size = New System.Drawing.Size(50, 20)
        Me.txt_Ymong.TabIndex = 1
        Me.txt_Ymong.Text = "1600"
        '
        'Label53
        '
        Me.Label53.AutoSize = True
        Me.Label53.Location = New System.Drawing.Point(234, 91)
        Me.Label53.Name = "Label53"
        Me.Label53.Size = New System.Drawing.Size(29, 13)
        Me.Label53.TabIndex = 19
        Me.Label53.Text = "(mm)"
        '
        'Label28
        '
        Me.Label28.AutoSize = True
        Me.Label28.Location = New System.Drawing.Point(17, 179)
        Me.Label28.Name = "Label28"
        Me.Label28.Size = New System.Drawing.Size(96, 13)
        Me.Label28.TabIndex = 60
        Me.Label28.Text = "- Cao Cổ cột / Cột:"
        '
        'txt_Yccot
        '
        Me.txt_Yccot.Location = New System.Drawing.Point(175, 178)
        Me.txt_Yccot.Name = "txt_Yccot"
        Me.txt_Yccot.Size = New System.Drawing.Size(50, 20)
        Me.txt_Yccot.TabIndex = 56
        Me.txt_Yccot.Text = "300"
        '
        'Label27
        '
        Me.Label27.AutoSize = True
        Me.Label27.Location = New System.Drawing.Point(17, 123)
        Me.Label27.Name = "Label27"
        Me.Label27.Size = New System.Drawing.Size(143, 13)
        Me.Label27.TabIndex = 58
        Me.Label27.Text = "- Kích thước móng (Ymong) :"
        '
        'txt_Xccot
        '
        Me.txt_Xccot.Location = New System.Drawing.Point(175, 148)
        Me.txt_Xccot.Name = "txt_Xccot"
        Me.txt_Xccot.Size = New System.Drawing.Size(50, 20)
        Me.txt_Xccot.TabIndex = 54
        Me.txt_Xccot.Text = "300"
        '
        'Label29
        '
        Me.Label29.AutoSize = True
        Me.Label29.Location = New System.Drawing.Point(17, 152)
        Me.Label29.Name = "Label29"
        Me.Label29.Size = New System.Drawing.Size(103, 13)
        Me.Label29.TabIndex = 59
        Me.Label29.Text = "- Rộng Cổ cột / Cột:"
        '
        'Label26
        '
        Me.Label26.AutoSize = True
        Me.Label26.Location = New System.Drawing.Point(17, 93)
        Me.Label26.Name = "Label26"
        Me.Label26.Size = New System.Drawing.Size(143, 13)
        Me.Label26.TabIndex = 57
        Me.Label26.Text = "- Kích thước móng (Xmong) :"
        '
        'GroupBox12
        '
        Me.GroupBox12.Controls.Add(Me.Label21)
        Me.GroupBox12.Controls.Add(Me.txt_Y1)
        Me.GroupBox12.Controls.Add(Me.Label22)
        Me.GroupBox12.Controls.Add(Me.Label25)
        Me.GroupBox12.Controls.Add(Me.txt_X1)
        Me.GroupBox12.Controls.Add(Me.Label30)
        Me.GroupBox12.Controls.Add(Me.Label18)
        Me.GroupBox12.Controls.Add(Me.Label19)
        Me.GroupBox12.Controls.Add(Me.txt_CDN)
        Me.GroupBox12.Controls.Add(Me.Label20)
        Me.GroupBox12.Controls.Add(Me.Label7)
        Me.GroupBox12.Controls.Add(Me.Label10)
        Me.GroupBox12.Controls.Add(Me.txt_CDG)
        Me.GroupBox12.Controls.Add(Me.Label16)
        Me.GroupBox12.Controls.Add(Me.Label24)
        Me.GroupBox12.Controls.Add(Me.Label60)
        Me.GroupBox12.Controls.Add(Me.Label62)
        Me.GroupBox12.Controls.Add(Me.Label13)
        Me.GroupBox12.Controls.Add(Me.txt_CDTN)
        Me.GroupBox12.Controls.Add(Me.txt_Ycc)
        Me.GroupBox12.Controls.Add(Me.Label63)
        Me.GroupBox12.Controls.Add(Me.txt_Hcom)
        Me.GroupBox12.Controls.Add(Me.Label14)
        Me.GroupBox12.Controls.Add(Me.Label11)
        Me.GroupBox12.Controls.Add(Me.txt_Hdm)
        Me.GroupBox12.Controls.Add(Me.Label4)
        Me.GroupBox12.Controls.Add(Me.txt_Xcc)
        Me.GroupBox12.Controls.Add(Me.Label3)
        Me.GroupBox12.Controls.Add(Me.Label12)
        Me.GroupBox12.Controls.Add(Me.Label8)
        Me.GroupBox12.Controls.Add(Me.Label5)
        Me.GroupBox12.Controls.Add(Me.txt_Hcm)
        Me.GroupBox12.Controls.Add(Me.Label6)
        Me.GroupBox12.ForeColor = System.Drawing.Color.White
        Me.GroupBox12.Location = New System.Drawing.Point(11, 225)
        Me.GroupBox12.Name = "GroupBox12"
        Me.GroupBox12.Size = New System.Drawing.Size(295, 374)
        Me.GroupBox12.TabIndex = 30
        Me.GroupBox12.TabStop = False
        Me.GroupBox12.Text = "Kích thước khác"
        '
        'Label21
        '
        Me.Label21.AutoSize = True
        Me.Label21.Location = New System.Drawing.Point(239, 233)
        Me.Label21.Name = "Label21"
        Me.Label21.Size = New System.Drawing.Size(29, 13)
        Me.Label21.TabIndex = 114
        Me.Label21.Text = "(mm)"
        '
        'txt_Y1
        '
        Me.txt_Y1.Location = New System.Drawing.Point(175, 229)
        Me.txt_Y1.Name = "txt_Y1"
        Me.txt_Y1.Size = New System.Drawing.Size(50, 20)
        Me.txt_Y1.TabIndex = 110
        Me.txt_Y1.Text = "650"
        '
        'Label22
        '
        Me.Label22.AutoSize = True
        Me.Label22.Location = New System.Drawing.Point(17, 233)
        Me.Label22.Name = "Label22"
        Me.Label22.Size = New System.Drawing.Size(99, 13)
        Me.Label22.TabIndex = 113
        Me.Label22.Text = "- Khoảng cách Y1 :"
        '
        'Label25
        '
        Me.Label25.AutoSize = True
        Me.Label25.Location = New System.Drawing.Point(239, 199)
        Me.Label25.Name = "Label25"
        Me.Label25.Size = New System.Drawing.Size(29, 13)
        Me.Label25.TabIndex = 112
        Me.Label25.Text = "(mm)"
        '
        'txt_X1
        '
        Me.txt_X1.Location = New System.Drawing.Point(175, 195)
        Me.txt_X1.Name = "txt_X1"
        Me.txt_X1.Size = New System.Drawing.Size(50, 20)
        Me.txt_X1.TabIndex = 109
        Me.txt_X1.Text = "600"
        '
        'Label30
        '
        Me.Label30.AutoSize = True
        Me.Label30.Location = New System.Drawing.Point(17, 199)
        Me.Label30.Name = "Label30"
        Me.Label30.Size = New System.Drawing.Size(99, 13)
        Me.Label30.TabIndex = 111
        Me.Label30.Text = "- Khoảng cách X1 :"
        '
        'Label18
        '
        Me.Label18.AutoSize = True
        Me.Label18.Location = New System.Drawing.Point(158, 266)
        Me.Label18.Name = "Label18"
        Me.Label18.Size = New System.Drawing.Size(10, 13)
        Me.Label18.TabIndex = 108
        Me.Label18.Text = "-"
        '
        'Label19
        '
        Me.Label19.AutoSize = True
        Me.Label19.Location = New System.Drawing.Point(239, 267)
        Me.Label19.Name = "Label19"
        Me.Label19.Size = New System.Drawing.Size(29, 13)
        Me.Label19.TabIndex = 107
        Me.Label19.Text = "(mm)"
        '
        'txt_CDN
        '
        Me.txt_CDN.Location = New System.Drawing.Point(175, 263)
        Me.txt_CDN.Name = "txt_CDN"
        Me.txt_CDN.Size = New System.Drawing.Size(50, 20)
        Me.txt_CDN.TabIndex = 105
        Me.txt_CDN.Text = "50"
        '
        'Label20
        '
        Me.Label20.AutoSize = True
        Me.Label20.Location = New System.Drawing.Point(17, 267)
        Me.Label20.Name = "Label20"
        Me.Label20.Size = New System.Drawing.Size(72, 13)
        Me.Label20.TabIndex = 106
        Me.Label20.Text = "- Cao độ nền:"
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(158, 334)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(10, 13)
        Me.Label7.TabIndex = 104
        Me.Label7.Text = "-"
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Location = New System.Drawing.Point(239, 335)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(29, 13)
        Me.Label10.TabIndex = 103
        Me.Label10.Text = "(mm)"
        '
        'txt_CDG
        '
        Me.txt_CDG.Location = New System.Drawing.Point(175, 331)
        Me.txt_CDG.Name = "txt_CDG"
        Me.txt_CDG.Size = New System.Drawing.Size(50, 20)
        Me.txt_CDG.TabIndex = 101
        Me.txt_CDG.Text = "50"
        '
        'Label16
        '
        Me.Label16.AutoSize = True
        Me.Label16.Location = New System.Drawing.Point(17, 335)
        Me.Label16.Name = "Label16"
        Me.Label16.Size = New System.Drawing.Size(80, 13)
        Me.Label16.TabIndex = 102
        Me.Label16.Text = "- Cao độ giằng:"
        '
        'Label24
        '
        Me.Label24.AutoSize = True
        Me.Label24.Location = New System.Drawing.Point(239, 29)
        Me.Label24.Name = "Label24"
        Me.Label24.Size = New System.Drawing.Size(29, 13)
        Me.Label24.TabIndex = 50
        Me.Label24.Text = "(mm)"
        '
        'Label60
        '
        Me.Label60.AutoSize = True
        Me.Label60.Location = New System.Drawing.Point(158, 300)
        Me.Label60.Name = "Label60"
        Me.Label60.Size = New System.Drawing.Size(10, 13)
        Me.Label60.TabIndex = 99
        Me.Label60.Text = "-"
        '
        'Label62
        '
        Me.Label62.AutoSize = True
        Me.Label62.Location = New System.Drawing.Point(239, 301)
        Me.Label62.Name = "Label62"
        Me.Label62.Size = New System.Drawing.Size(29, 13)
        Me.Label62.TabIndex = 53
        Me.Label62.Text = "(mm)"
        '
        'Label13
        '
        Me.Label13.AutoSize = True
        Me.Label13.Location = New System.Drawing.Point(239, 165)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(29, 13)
        Me.Label13.TabIndex = 47
        Me.Label13.Text = "(mm)"
        '
        'txt_CDTN
        '
        Me.txt_CDTN.Location = New System.Drawing.Point(175, 297)
        Me.txt_CDTN.Name = "txt_CDTN"
        Me.txt_CDTN.Size = New System.Drawing.Size(50, 20)
        Me.txt_CDTN.TabIndex = 51
        Me.txt_CDTN.Text = "600"
        '
        'txt_Ycc
        '
        Me.txt_Ycc.Location = New System.Drawing.Point(175, 161)
        Me.txt_Ycc.Name = "txt_Ycc"
        Me.txt_Ycc.Size = New System.Drawing.Size(50, 20)
        Me.txt_Ycc.TabIndex = 3
        Me.txt_Ycc.Text = "800"
        '
        'Label63
        '
        Me.Label63.AutoSize = True
        Me.Label63.Location = New System.Drawing.Point(17, 301)
        Me.Label63.Name = "Label63"
        Me.Label63.Size = New System.Drawing.Size(92, 13)
        Me.Label63.TabIndex = 52
        Me.Label63.Text = "- Cao độ tự nhiên:"
        '
        'txt_Hcom
        '
        Me.txt_Hcom.Location = New System.Drawing.Point(175, 25)
        Me.txt_Hcom.Name = "txt_Hcom"
        Me.txt_Hcom.Size = New System.Drawing.Size(50, 20)
        Me.txt_Hcom.TabIndex = 7
        Me.txt_Hcom.Text = "1250"
        '
        'Label14
        '
        Me.Label14.AutoSize = True
        Me.Label14.Location = New System.Drawing.Point(17, 165)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(84, 13)
        Me.Label14.TabIndex = 46
        Me.Label14.Text = "- Vị trí trục Ycc :"
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.Location = New System.Drawing.Point(239, 131)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(29, 13)
        Me.Label11.TabIndex = 44
        Me.Label11.Text = "(mm)"
        '
        'txt_Hdm
        '
        Me.txt_Hdm.Location = New System.Drawing.Point(175, 93)
        Me.txt_Hdm.Name = "txt_Hdm"
        Me.txt_Hdm.Size = New System.Drawing.Size(50, 20)
        Me.txt_Hdm.TabIndex = 5
        Me.txt_Hdm.Text = "300"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(17, 97)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(114, 13)
        Me.Label4.TabIndex = 31
        Me.Label4.Text = "- Cao đế móng(HDM) :"
        '
        'txt_Xcc
        '
        Me.txt_Xcc.Location = New System.Drawing.Point(175, 127)
        Me.txt_Xcc.Name = "txt_Xcc"
        Me.txt_Xcc.Size = New System.Drawing.Size(50, 20)
        Me.txt_Xcc.TabIndex = 2
        Me.txt_Xcc.Text = "750"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(239, 97)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(29, 13)
        Me.Label3.TabIndex = 32
        Me.Label3.Text = "(mm)"
        '
        'Label12
        '
        Me.Label12.AutoSize = True
        Me.Label12.Location = New System.Drawing.Point(17, 131)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(84, 13)
        Me.Label12.TabIndex = 43
        Me.Label12.Text = "- Vị trí trục Xcc :"
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(17, 29)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(120, 13)
        Me.Label8.TabIndex = 37
        Me.Label8.Text = "- Cao cổ móng(HCOM) :"
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(239, 63)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(29, 13)
        Me.Label5.TabIndex = 35
        Me.Label5.Text = "(mm)"
        '
        'txt_Hcm
        '
        Me.txt_Hcm.Location = New System.Drawing.Point(175, 59)
        Me.txt_Hcm.Name = "txt_Hcm"
        Me.txt_Hcm.Size = New System.Drawing.Size(50, 20)
        Me.txt_Hcm.TabIndex = 6
        Me.txt_Hcm.Text = "250"
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(17, 63)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(124, 13)
        Me.Label6.TabIndex = 34
        Me.Label6.Text = "- Cao cánh móng(HCM) :"
        '
        'btn_XuatMatCat
        '
        Me.btn_XuatMatCat.BackColor = System.Drawing.Color.FromArgb(CType(CType(33, Byte), Integer), CType(CType(40, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.btn_XuatMatCat.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btn_XuatMatCat.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btn_XuatMatCat.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btn_XuatMatCat.ForeColor = System.Drawing.Color.PaleGreen
        Me.btn_XuatMatCat.Image = My.Resources.Resources.dwg
        Me.btn_XuatMatCat.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btn_XuatMatCat.Location = New System.Drawing.Point(899, 547)
        Me.btn_XuatMatCat.Name = "btn_XuatMatCat"
        Me.btn_XuatMatCat.Size = New System.Drawing.Size(70, 53)
        Me.btn_XuatMatCat.TabIndex = 103
        Me.btn_XuatMatCat.Text = "Vẽ mặt cắt"
        Me.btn_XuatMatCat.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.btn_XuatMatCat.UseVisualStyleBackColor = False
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.lbl_hamluong)
        Me.GroupBox3.Controls.Add(Me.txt_SL_Thep_Cy)
        Me.GroupBox3.Controls.Add(Me.lbl_dientich)
        Me.GroupBox3.Controls.Add(Me.txt_SL_Thep_Cx)
        Me.GroupBox3.Controls.Add(Me.lbl_SL)
        Me.GroupBox3.Controls.Add(Me.Label31)
        Me.GroupBox3.Controls.Add(Me.txt_aDai)
        Me.GroupBox3.Controls.Add(Me.Label32)
        Me.GroupBox3.Controls.Add(Me.txt_FaDai)
        Me.GroupBox3.Controls.Add(Me.Label33)
        Me.GroupBox3.Controls.Add(Me.Label88)
        Me.GroupBox3.Controls.Add(Me.txt_DK_Thep)
        Me.GroupBox3.Controls.Add(Me.Label79)
        Me.GroupBox3.Controls.Add(Me.Label82)
        Me.GroupBox3.Controls.Add(Me.Label84)
        Me.GroupBox3.Controls.Add(Me.Label85)
        Me.GroupBox3.ForeColor = System.Drawing.Color.White
        Me.GroupBox3.Location = New System.Drawing.Point(320, 6)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(274, 204)
        Me.GroupBox3.TabIndex = 65
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "Bố trí thép cổ cột"
        '
        'lbl_hamluong
        '
        Me.lbl_hamluong.AutoSize = True
        Me.lbl_hamluong.ForeColor = System.Drawing.Color.White
        Me.lbl_hamluong.Location = New System.Drawing.Point(8, 179)
        Me.lbl_hamluong.Name = "lbl_hamluong"
        Me.lbl_hamluong.Size = New System.Drawing.Size(140, 13)
        Me.lbl_hamluong.TabIndex = 92
        Me.lbl_hamluong.Text = "- Hàm lượng cốt thép là : 0%"
        '
        'txt_SL_Thep_Cy
        '
        Me.txt_SL_Thep_Cy.Location = New System.Drawing.Point(176, 51)
        Me.txt_SL_Thep_Cy.Name = "txt_SL_Thep_Cy"
        Me.txt_SL_Thep_Cy.Size = New System.Drawing.Size(50, 20)
        Me.txt_SL_Thep_Cy.TabIndex = 1
        Me.txt_SL_Thep_Cy.Text = "0"
        '
        'lbl_dientich
        '
        Me.lbl_dientich.AutoSize = True
        Me.lbl_dientich.ForeColor = System.Drawing.Color.White
        Me.lbl_dientich.Location = New System.Drawing.Point(8, 160)
        Me.lbl_dientich.Name = "lbl_dientich"
        Me.lbl_dientich.Size = New System.Drawing.Size(243, 13)
        Me.lbl_dientich.TabIndex = 91
        Me.lbl_dientich.Text = "- Tổng diện tích cốt thép đang sử dụng là : 0 cm2"
        '
        'txt_SL_Thep_Cx
        '
        Me.txt_SL_Thep_Cx.Location = New System.Drawing.Point(176, 19)
        Me.txt_SL_Thep_Cx.Name = "txt_SL_Thep_Cx"
        Me.txt_SL_Thep_Cx.Size = New System.Drawing.Size(50, 20)
        Me.txt_SL_Thep_Cx.TabIndex = 0
        Me.txt_SL_Thep_Cx.Text = "4"
        '
        'lbl_SL
        '
        Me.lbl_SL.AutoSize = True
        Me.lbl_SL.ForeColor = System.Drawing.Color.White
        Me.lbl_SL.Location = New System.Drawing.Point(8, 140)
        Me.lbl_SL.Name = "lbl_SL"
        Me.lbl_SL.Size = New System.Drawing.Size(201, 13)
        Me.lbl_SL.TabIndex = 90
        Me.lbl_SL.Text = "- Đang sử dụng : 0 thanh đường kính D0"
        '
        'Label31
        '
        Me.Label31.AutoSize = True
        Me.Label31.Location = New System.Drawing.Point(232, 113)
        Me.Label31.Name = "Label31"
        Me.Label31.Size = New System.Drawing.Size(29, 13)
        Me.Label31.TabIndex = 97
        Me.Label31.Text = "(mm)"
        '
        'txt_aDai
        '
        Me.txt_aDai.Location = New System.Drawing.Point(176, 111)
        Me.txt_aDai.Name = "txt_aDai"
        Me.txt_aDai.Size = New System.Drawing.Size(50, 20)
        Me.txt_aDai.TabIndex = 3
        Me.txt_aDai.Text = "150"
        '
        'Label32
        '
        Me.Label32.AutoSize = True
        Me.Label32.Location = New System.Drawing.Point(160, 115)
        Me.Label32.Name = "Label32"
        Me.Label32.Size = New System.Drawing.Size(13, 13)
        Me.Label32.TabIndex = 95
        Me.Label32.Text = "a"
        '
        'txt_FaDai
        '
        Me.txt_FaDai.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.txt_FaDai.FormattingEnabled = True
        Me.txt_FaDai.Items.AddRange(New Object() {"6", "8", "10", "12", "14", "16", "18", "20", "22", "25", "28", "30"})
        Me.txt_FaDai.Location = New System.Drawing.Point(120, 110)
        Me.txt_FaDai.Name = "txt_FaDai"
        Me.txt_FaDai.Size = New System.Drawing.Size(37, 21)
        Me.txt_FaDai.TabIndex = 94
        Me.txt_FaDai.Text = "6"
        '
        'Label33
        '
        Me.Label33.AutoSize = True
        Me.Label33.Font = New System.Drawing.Font("Symbol", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(2, Byte))
        Me.Label33.Location = New System.Drawing.Point(98, 110)
        Me.Label33.Name = "Label33"
        Me.Label33.Size = New System.Drawing.Size(18, 19)
        Me.Label33.TabIndex = 93
        Me.Label33.Text = "f"
        '
        'Label88
        '
        Me.Label88.AutoSize = True
        Me.Label88.Location = New System.Drawing.Point(8, 113)
        Me.Label88.Name = "Label88"
        Me.Label88.Size = New System.Drawing.Size(94, 13)
        Me.Label88.TabIndex = 84
        Me.Label88.Text = "- Đường kính đai :"
        '
        'txt_DK_Thep
        '
        Me.txt_DK_Thep.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.txt_DK_Thep.FormattingEnabled = True
        Me.txt_DK_Thep.Items.AddRange(New Object() {"6", "8", "10", "12", "14", "16", "18", "20", "22", "25", "28", "30"})
        Me.txt_DK_Thep.Location = New System.Drawing.Point(176, 80)
        Me.txt_DK_Thep.Name = "txt_DK_Thep"
        Me.txt_DK_Thep.Size = New System.Drawing.Size(50, 21)
        Me.txt_DK_Thep.TabIndex = 2
        Me.txt_DK_Thep.Text = "18"
        '
        'Label79
        '
        Me.Label79.AutoSize = True
        Me.Label79.Font = New System.Drawing.Font("Symbol", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(2, Byte))
        Me.Label79.Location = New System.Drawing.Point(141, 81)
        Me.Label79.Name = "Label79"
        Me.Label79.Size = New System.Drawing.Size(18, 19)
        Me.Label79.TabIndex = 81
        Me.Label79.Text = "f"
        '
        'Label82
        '
        Me.Label82.AutoSize = True
        Me.Label82.Location = New System.Drawing.Point(8, 85)
        Me.Label82.Name = "Label82"
        Me.Label82.Size = New System.Drawing.Size(131, 13)
        Me.Label82.TabIndex = 80
        Me.Label82.Text = "- Đường kính thép chính :"
        '
        'Label84
        '
        Me.Label84.AutoSize = True
        Me.Label84.Location = New System.Drawing.Point(8, 55)
        Me.Label84.Name = "Label84"
        Me.Label84.Size = New System.Drawing.Size(139, 13)
        Me.Label84.TabIndex = 77
        Me.Label84.Text = "- Số lượng thép phương Cy :"
        '
        'Label85
        '
        Me.Label85.AutoSize = True
        Me.Label85.Location = New System.Drawing.Point(8, 22)
        Me.Label85.Name = "Label85"
        Me.Label85.Size = New System.Drawing.Size(139, 13)
        Me.Label85.TabIndex = 76
        Me.Label85.Text = "- Số lượng thép phương Cx :"
        '
        'btn_vemong
        '
        Me.btn_vemong.BackColor = System.Drawing.Color.FromArgb(CType(CType(33, Byte), Integer), CType(CType(40, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.btn_vemong.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btn_vemong.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btn_vemong.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btn_vemong.ForeColor = System.Drawing.Color.PaleGoldenrod
        Me.btn_vemong.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btn_vemong.Location = New System.Drawing.Point(705, 547)
        Me.btn_vemong.Name = "btn_vemong"
        Me.btn_vemong.Size = New System.Drawing.Size(70, 53)
        Me.btn_vemong.TabIndex = 102
        Me.btn_vemong.Text = "&Vẽ MB 1 móng"
        Me.btn_vemong.UseVisualStyleBackColor = False
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.cob_lop_duoi_x)
        Me.GroupBox2.Controls.Add(Me.txt_FaX)
        Me.GroupBox2.Controls.Add(Me.Label70)
        Me.GroupBox2.Controls.Add(Me.Label73)
        Me.GroupBox2.Controls.Add(Me.Label67)
        Me.GroupBox2.Controls.Add(Me.Label40)
        Me.GroupBox2.Controls.Add(Me.txt_a_Y)
        Me.GroupBox2.Controls.Add(Me.Label41)
        Me.GroupBox2.Controls.Add(Me.Label42)
        Me.GroupBox2.Controls.Add(Me.txt_a_X)
        Me.GroupBox2.Controls.Add(Me.txt_FaY)
        Me.GroupBox2.Controls.Add(Me.Label66)
        Me.GroupBox2.Controls.Add(Me.Label44)
        Me.GroupBox2.ForeColor = System.Drawing.Color.White
        Me.GroupBox2.Location = New System.Drawing.Point(320, 220)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(274, 111)
        Me.GroupBox2.TabIndex = 64
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = " Bố trí thép đế móng"
        '
        'cob_lop_duoi_x
        '
        Me.cob_lop_duoi_x.AutoSize = True
        Me.cob_lop_duoi_x.Checked = True
        Me.cob_lop_duoi_x.CheckState = System.Windows.Forms.CheckState.Checked
        Me.cob_lop_duoi_x.Location = New System.Drawing.Point(13, 83)
        Me.cob_lop_duoi_x.Name = "cob_lop_duoi_x"
        Me.cob_lop_duoi_x.Size = New System.Drawing.Size(164, 17)
        Me.cob_lop_duoi_x.TabIndex = 64
        Me.cob_lop_duoi_x.Text = "Thép lớp dưới theo phương X"
        Me.cob_lop_duoi_x.UseVisualStyleBackColor = True
        '
        'txt_FaX
        '
        Me.txt_FaX.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.txt_FaX.FormattingEnabled = True
        Me.txt_FaX.Items.AddRange(New Object() {"6", "8", "10", "12", "14", "16", "18", "20", "22", "25", "28", "30"})
        Me.txt_FaX.Location = New System.Drawing.Point(120, 19)
        Me.txt_FaX.Name = "txt_FaX"
        Me.txt_FaX.Size = New System.Drawing.Size(37, 21)
        Me.txt_FaX.TabIndex = 0
        Me.txt_FaX.Text = "10"
        '
        'Label70
        '
        Me.Label70.AutoSize = True
        Me.Label70.Location = New System.Drawing.Point(225, 54)
        Me.Label70.Name = "Label70"
        Me.Label70.Size = New System.Drawing.Size(29, 13)
        Me.Label70.TabIndex = 63
        Me.Label70.Text = "(mm)"
        '
        'Label73
        '
        Me.Label73.AutoSize = True
        Me.Label73.Location = New System.Drawing.Point(10, 23)
        Me.Label73.Name = "Label73"
        Me.Label73.Size = New System.Drawing.Size(80, 13)
        Me.Label73.TabIndex = 52
        Me.Label73.Text = "- Fa phương X :"
        '
        'Label67
        '
        Me.Label67.AutoSize = True
        Me.Label67.Location = New System.Drawing.Point(225, 23)
        Me.Label67.Name = "Label67"
        Me.Label67.Size = New System.Drawing.Size(29, 13)
        Me.Label67.TabIndex = 62
        Me.Label67.Text = "(mm)"
        '
        'Label40
        '
        Me.Label40.AutoSize = True
        Me.Label40.Font = New System.Drawing.Font("Symbol", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(2, Byte))
        Me.Label40.Location = New System.Drawing.Point(98, 19)
        Me.Label40.Name = "Label40"
        Me.Label40.Size = New System.Drawing.Size(18, 19)
        Me.Label40.TabIndex = 53
        Me.Label40.Text = "f"
        '
        'txt_a_Y
        '
        Me.txt_a_Y.Location = New System.Drawing.Point(178, 50)
        Me.txt_a_Y.Name = "txt_a_Y"
        Me.txt_a_Y.Size = New System.Drawing.Size(38, 20)
        Me.txt_a_Y.TabIndex = 3
        Me.txt_a_Y.Text = "150"
        '
        'Label41
        '
        Me.Label41.AutoSize = True
        Me.Label41.Location = New System.Drawing.Point(161, 23)
        Me.Label41.Name = "Label41"
        Me.Label41.Size = New System.Drawing.Size(13, 13)
        Me.Label41.TabIndex = 2
        Me.Label41.Text = "a"
        '
        'Label42
        '
        Me.Label42.AutoSize = True
        Me.Label42.Location = New System.Drawing.Point(161, 53)
        Me.Label42.Name = "Label42"
        Me.Label42.Size = New System.Drawing.Size(13, 13)
        Me.Label42.TabIndex = 60
        Me.Label42.Text = "a"
        '
        'txt_a_X
        '
        Me.txt_a_X.Location = New System.Drawing.Point(178, 20)
        Me.txt_a_X.Name = "txt_a_X"
        Me.txt_a_X.Size = New System.Drawing.Size(38, 20)
        Me.txt_a_X.TabIndex = 56
        Me.txt_a_X.Text = "150"
        '
        'txt_FaY
        '
        Me.txt_FaY.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.txt_FaY.FormattingEnabled = True
        Me.txt_FaY.Items.AddRange(New Object() {"6", "8", "10", "12", "14", "16", "18", "20", "22", "25", "28", "30"})
        Me.txt_FaY.Location = New System.Drawing.Point(120, 49)
        Me.txt_FaY.Name = "txt_FaY"
        Me.txt_FaY.Size = New System.Drawing.Size(37, 21)
        Me.txt_FaY.TabIndex = 1
        Me.txt_FaY.Text = "10"
        '
        'Label66
        '
        Me.Label66.AutoSize = True
        Me.Label66.Location = New System.Drawing.Point(10, 53)
        Me.Label66.Name = "Label66"
        Me.Label66.Size = New System.Drawing.Size(80, 13)
        Me.Label66.TabIndex = 57
        Me.Label66.Text = "- Fa phương Y :"
        '
        'Label44
        '
        Me.Label44.AutoSize = True
        Me.Label44.Font = New System.Drawing.Font("Symbol", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(2, Byte))
        Me.Label44.Location = New System.Drawing.Point(98, 49)
        Me.Label44.Name = "Label44"
        Me.Label44.Size = New System.Drawing.Size(18, 19)
        Me.Label44.TabIndex = 58
        Me.Label44.Text = "f"
        '
        'md_dung_tam
        '
        Me.md_dung_tam.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.md_dung_tam.Image = CType(resources.GetObject("md_dung_tam.Image"), System.Drawing.Image)
        Me.md_dung_tam.Location = New System.Drawing.Point(608, 12)
        Me.md_dung_tam.Name = "md_dung_tam"
        Me.md_dung_tam.Size = New System.Drawing.Size(363, 524)
        Me.md_dung_tam.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.md_dung_tam.TabIndex = 107
        Me.md_dung_tam.TabStop = False
        '
        'md_lech_XY
        '
        Me.md_lech_XY.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.md_lech_XY.Image = CType(resources.GetObject("md_lech_XY.Image"), System.Drawing.Image)
        Me.md_lech_XY.Location = New System.Drawing.Point(608, 12)
        Me.md_lech_XY.Name = "md_lech_XY"
        Me.md_lech_XY.Size = New System.Drawing.Size(363, 524)
        Me.md_lech_XY.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.md_lech_XY.TabIndex = 199
        Me.md_lech_XY.TabStop = False
        '
        'md_lech_Y
        '
        Me.md_lech_Y.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.md_lech_Y.Image = CType(resources.GetObject("md_lech_Y.Image"), System.Drawing.Image)
        Me.md_lech_Y.Location = New System.Drawing.Point(608, 12)
        Me.md_lech_Y.Name = "md_lech_Y"
        Me.md_lech_Y.Size = New System.Drawing.Size(363, 524)
        Me.md_lech_Y.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.md_lech_Y.TabIndex = 198
        Me.md_lech_Y.TabStop = False
        '
        'md_lech_X
        '
        Me.md_lech_X.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.md_lech_X.Image = CType(resources.GetObject("md_lech_X.Image"), System.Drawing.Image)
        Me.md_lech_X.Location = New System.Drawing.Point(608, 12)
        Me.md_lech_X.Name = "md_lech_X"
        Me.md_lech_X.Size = New System.Drawing.Size(363, 524)
        Me.md_lech_X.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.md_lech_X.TabIndex = 197
        Me.md_lech_X.TabStop = False
        '
        'Tab_tien_luong
        '
        Me.Tab_tien_luong.BackColor = System.Drawing.Color.White
        Me.Tab_tien_luong.Controls.Add(Me.LinkLabel1)
        Me.Tab_tien_luong.Controls.Add(Me.Label49)
        Me.Tab_tien_luong.Controls.Add(Me.bTKL_cad)
        Me.Tab_tien_luong.Location = New System.Drawing.Point(4, 22)
        Me.Tab_tien_luong.Name = "Tab_tien_luong"
        Me.Tab_tien_luong.Size = New System.Drawing.Size(981, 610)
        Me.Tab_tien_luong.TabIndex = 2
        Me.Tab_tien_luong.Text = "Xuất khối lượng"
        '
        'LinkLabel1
        '
        Me.LinkLabel1.AutoSize = True
        Me.LinkLabel1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Italic, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LinkLabel1.Location = New System.Drawing.Point(361, 241)
        Me.LinkLabel1.Name = "LinkLabel1"
        Me.LinkLabel1.Size = New System.Drawing.Size(256, 13)
        Me.LinkLabel1.TabIndex = 245
        Me.LinkLabel1.TabStop = True
        Me.LinkLabel1.Text = "Xem video hướng dẫn xuất khối lượng theo cách mới"
        '
        'Label49
        '
        Me.Label49.AutoSize = True
        Me.Label49.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label49.ForeColor = System.Drawing.Color.Black
        Me.Label49.Location = New System.Drawing.Point(327, 208)
        Me.Label49.Name = "Label49"
        Me.Label49.Size = New System.Drawing.Size(323, 16)
        Me.Label49.TabIndex = 244
        Me.Label49.Text = "Click vào nút dưới để chuyển sang form lấy khối lượng"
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
        Me.bTKL_cad.Location = New System.Drawing.Point(418, 277)
        Me.bTKL_cad.Name = "bTKL_cad"
        Me.bTKL_cad.Size = New System.Drawing.Size(115, 40)
        Me.bTKL_cad.TabIndex = 243
        Me.bTKL_cad.Text = "        Lấy khối lượng từ bản vẽ"
        Me.bTKL_cad.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.bTKL_cad.UseVisualStyleBackColor = False
        '
        'TabPage2
        '
        Me.TabPage2.BackColor = System.Drawing.Color.FromArgb(CType(CType(59, Byte), Integer), CType(CType(68, Byte), Integer), CType(CType(83, Byte), Integer))
        Me.TabPage2.Controls.Add(Me.cThepDaiShop)
        Me.TabPage2.Controls.Add(Me.grCuTram)
        Me.TabPage2.Controls.Add(Me.GroupBox1)
        Me.TabPage2.Location = New System.Drawing.Point(4, 22)
        Me.TabPage2.Name = "TabPage2"
        Me.TabPage2.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage2.Size = New System.Drawing.Size(981, 610)
        Me.TabPage2.TabIndex = 3
        Me.TabPage2.Text = "Cài đặt"
        '
        'grCuTram
        '
        Me.grCuTram.Controls.Add(Me.Label46)
        Me.grCuTram.Controls.Add(Me.txt_DayDemCat)
        Me.grCuTram.Controls.Add(Me.Label47)
        Me.grCuTram.Controls.Add(Me.Label45)
        Me.grCuTram.Controls.Add(Me.Label43)
        Me.grCuTram.Controls.Add(Me.Label39)
        Me.grCuTram.Controls.Add(Me.txt_MatdoCu)
        Me.grCuTram.Controls.Add(Me.Label38)
        Me.grCuTram.Controls.Add(Me.txt_DKcu)
        Me.grCuTram.Controls.Add(Me.Label36)
        Me.grCuTram.Controls.Add(Me.txt_Lcu)
        Me.grCuTram.Controls.Add(Me.Label37)
        Me.grCuTram.ForeColor = System.Drawing.Color.White
        Me.grCuTram.Location = New System.Drawing.Point(399, 18)
        Me.grCuTram.Name = "grCuTram"
        Me.grCuTram.Size = New System.Drawing.Size(284, 339)
        Me.grCuTram.TabIndex = 116
        Me.grCuTram.TabStop = False
        Me.grCuTram.Text = "Thông tin cừ tràm"
        '
        'Label46
        '
        Me.Label46.AutoSize = True
        Me.Label46.Location = New System.Drawing.Point(212, 132)
        Me.Label46.Name = "Label46"
        Me.Label46.Size = New System.Drawing.Size(29, 13)
        Me.Label46.TabIndex = 127
        Me.Label46.Text = "(mm)"
        '
        'txt_DayDemCat
        '
        Me.txt_DayDemCat.Location = New System.Drawing.Point(144, 129)
        Me.txt_DayDemCat.Name = "txt_DayDemCat"
        Me.txt_DayDemCat.Size = New System.Drawing.Size(50, 20)
        Me.txt_DayDemCat.TabIndex = 126
        Me.txt_DayDemCat.Text = "200"
        '
        'Label47
        '
        Me.Label47.AutoSize = True
        Me.Label47.Location = New System.Drawing.Point(10, 132)
        Me.Label47.Name = "Label47"
        Me.Label47.Size = New System.Drawing.Size(94, 13)
        Me.Label47.TabIndex = 125
        Me.Label47.Text = "- Dày lớp đệm cát:"
        '
        'Label45
        '
        Me.Label45.AutoSize = True
        Me.Label45.Location = New System.Drawing.Point(212, 96)
        Me.Label45.Name = "Label45"
        Me.Label45.Size = New System.Drawing.Size(55, 13)
        Me.Label45.TabIndex = 124
        Me.Label45.Text = "(cây / m2)"
        '
        'Label43
        '
        Me.Label43.AutoSize = True
        Me.Label43.Location = New System.Drawing.Point(212, 62)
        Me.Label43.Name = "Label43"
        Me.Label43.Size = New System.Drawing.Size(29, 13)
        Me.Label43.TabIndex = 124
        Me.Label43.Text = "(mm)"
        '
        'Label39
        '
        Me.Label39.AutoSize = True
        Me.Label39.Location = New System.Drawing.Point(212, 26)
        Me.Label39.Name = "Label39"
        Me.Label39.Size = New System.Drawing.Size(29, 13)
        Me.Label39.TabIndex = 123
        Me.Label39.Text = "(mm)"
        '
        'txt_MatdoCu
        '
        Me.txt_MatdoCu.Location = New System.Drawing.Point(144, 93)
        Me.txt_MatdoCu.Name = "txt_MatdoCu"
        Me.txt_MatdoCu.Size = New System.Drawing.Size(50, 20)
        Me.txt_MatdoCu.TabIndex = 122
        Me.txt_MatdoCu.Text = "30"
        '
        'Label38
        '
        Me.Label38.AutoSize = True
        Me.Label38.Location = New System.Drawing.Point(10, 96)
        Me.Label38.Name = "Label38"
        Me.Label38.Size = New System.Drawing.Size(88, 13)
        Me.Label38.TabIndex = 121
        Me.Label38.Text = "- Mật độ cừ tràm:"
        '
        'txt_DKcu
        '
        Me.txt_DKcu.Location = New System.Drawing.Point(144, 59)
        Me.txt_DKcu.Name = "txt_DKcu"
        Me.txt_DKcu.Size = New System.Drawing.Size(50, 20)
        Me.txt_DKcu.TabIndex = 120
        Me.txt_DKcu.Text = "50"
        '
        'Label36
        '
        Me.Label36.AutoSize = True
        Me.Label36.Location = New System.Drawing.Point(10, 62)
        Me.Label36.Name = "Label36"
        Me.Label36.Size = New System.Drawing.Size(111, 13)
        Me.Label36.TabIndex = 119
        Me.Label36.Text = "- Đường kính cừ tràm:"
        '
        'txt_Lcu
        '
        Me.txt_Lcu.Location = New System.Drawing.Point(144, 24)
        Me.txt_Lcu.Name = "txt_Lcu"
        Me.txt_Lcu.Size = New System.Drawing.Size(50, 20)
        Me.txt_Lcu.TabIndex = 118
        Me.txt_Lcu.Text = "5000"
        '
        'Label37
        '
        Me.Label37.AutoSize = True
        Me.Label37.Location = New System.Drawing.Point(10, 27)
        Me.Label37.Name = "Label37"
        Me.Label37.Size = New System.Drawing.Size(98, 13)
        Me.Label37.TabIndex = 52
        Me.Label37.Text = "- Chiều dài cừ tràm:"
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.Label34)
        Me.GroupBox1.Controls.Add(Me.txt_bvc)
        Me.GroupBox1.Controls.Add(Me.Label35)
        Me.GroupBox1.Controls.Add(Me.cob_ThepDeCoNeo)
        Me.GroupBox1.Controls.Add(Me.cob_MongNhaCongNghiep)
        Me.GroupBox1.Controls.Add(Me.cob_ThepCotSoLe)
        Me.GroupBox1.Controls.Add(Me.Label15)
        Me.GroupBox1.Controls.Add(Me.txt_bv)
        Me.GroupBox1.Controls.Add(Me.Label23)
        Me.GroupBox1.Controls.Add(Me.Label1)
        Me.GroupBox1.Controls.Add(Me.Label9)
        Me.GroupBox1.Controls.Add(Me.txt_btl)
        Me.GroupBox1.Controls.Add(Me.Label2)
        Me.GroupBox1.Controls.Add(Me.cob_Giang)
        Me.GroupBox1.Controls.Add(Me.txt_Hgiang)
        Me.GroupBox1.Controls.Add(Me.cob_HaiLopThepDe)
        Me.GroupBox1.Controls.Add(Me.rdb_MongCuTram)
        Me.GroupBox1.Controls.Add(Me.rdb_MongDemCat)
        Me.GroupBox1.Controls.Add(Me.rdb_MongThuong)
        Me.GroupBox1.ForeColor = System.Drawing.Color.White
        Me.GroupBox1.Location = New System.Drawing.Point(7, 18)
        Me.GroupBox1.Margin = New System.Windows.Forms.Padding(2)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Padding = New System.Windows.Forms.Padding(2)
        Me.GroupBox1.Size = New System.Drawing.Size(371, 339)
        Me.GroupBox1.TabIndex = 62
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Cài đặt móng"
        '
        'Label34
        '
        Me.Label34.AutoSize = True
        Me.Label34.Location = New System.Drawing.Point(233, 286)
        Me.Label34.Name = "Label34"
        Me.Label34.Size = New System.Drawing.Size(29, 13)
        Me.Label34.TabIndex = 130
        Me.Label34.Text = "(mm)"
        '
        'txt_bvc
        '
        Me.txt_bvc.Location = New System.Drawing.Point(169, 282)
        Me.txt_bvc.Name = "txt_bvc"
        Me.txt_bvc.Size = New System.Drawing.Size(50, 20)
        Me.txt_bvc.TabIndex = 128
        Me.txt_bvc.Text = "25"
        '
        'Label35
        '
        Me.Label35.AutoSize = True
        Me.Label35.Location = New System.Drawing.Point(14, 281)
        Me.Label35.Name = "Label35"
        Me.Label35.Size = New System.Drawing.Size(112, 13)
        Me.Label35.TabIndex = 129
        Me.Label35.Text = "- Lớp bảo vệ thép cột:"
        '
        'cob_ThepDeCoNeo
        '
        Me.cob_ThepDeCoNeo.AutoSize = True
        Me.cob_ThepDeCoNeo.Location = New System.Drawing.Point(14, 157)
        Me.cob_ThepDeCoNeo.Name = "cob_ThepDeCoNeo"
        Me.cob_ThepDeCoNeo.Size = New System.Drawing.Size(155, 17)
        Me.cob_ThepDeCoNeo.TabIndex = 127
        Me.cob_ThepDeCoNeo.Text = "Thép đế móng có móc neo"
        Me.cob_ThepDeCoNeo.UseVisualStyleBackColor = True
        '
        'cob_MongNhaCongNghiep
        '
        Me.cob_MongNhaCongNghiep.AutoSize = True
        Me.cob_MongNhaCongNghiep.Location = New System.Drawing.Point(14, 190)
        Me.cob_MongNhaCongNghiep.Name = "cob_MongNhaCongNghiep"
        Me.cob_MongNhaCongNghiep.Size = New System.Drawing.Size(136, 17)
        Me.cob_MongNhaCongNghiep.TabIndex = 126
        Me.cob_MongNhaCongNghiep.Text = "Móng nhà công nghiệp"
        Me.cob_MongNhaCongNghiep.UseVisualStyleBackColor = True
        '
        'cob_ThepCotSoLe
        '
        Me.cob_ThepCotSoLe.AutoSize = True
        Me.cob_ThepCotSoLe.Location = New System.Drawing.Point(14, 91)
        Me.cob_ThepCotSoLe.Name = "cob_ThepCotSoLe"
        Me.cob_ThepCotSoLe.Size = New System.Drawing.Size(111, 17)
        Me.cob_ThepCotSoLe.TabIndex = 125
        Me.cob_ThepCotSoLe.Text = "Thép cột nối so le"
        Me.cob_ThepCotSoLe.UseVisualStyleBackColor = True
        '
        'Label15
        '
        Me.Label15.AutoSize = True
        Me.Label15.Location = New System.Drawing.Point(233, 254)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New System.Drawing.Size(29, 13)
        Me.Label15.TabIndex = 124
        Me.Label15.Text = "(mm)"
        '
        'txt_bv
        '
        Me.txt_bv.Location = New System.Drawing.Point(169, 250)
        Me.txt_bv.Name = "txt_bv"
        Me.txt_bv.Size = New System.Drawing.Size(50, 20)
        Me.txt_bv.TabIndex = 122
        Me.txt_bv.Text = "50"
        '
        'Label23
        '
        Me.Label23.AutoSize = True
        Me.Label23.Location = New System.Drawing.Point(14, 252)
        Me.Label23.Name = "Label23"
        Me.Label23.Size = New System.Drawing.Size(142, 13)
        Me.Label23.TabIndex = 123
        Me.Label23.Text = "- Lớp bảo vệ thép đế móng :"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(233, 221)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(29, 13)
        Me.Label1.TabIndex = 119
        Me.Label1.Text = "(mm)"
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Location = New System.Drawing.Point(233, 60)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(29, 13)
        Me.Label9.TabIndex = 121
        Me.Label9.Text = "(mm)"
        '
        'txt_btl
        '
        Me.txt_btl.Location = New System.Drawing.Point(169, 217)
        Me.txt_btl.Name = "txt_btl"
        Me.txt_btl.Size = New System.Drawing.Size(50, 20)
        Me.txt_btl.TabIndex = 116
        Me.txt_btl.Text = "100"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(14, 223)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(87, 13)
        Me.Label2.TabIndex = 118
        Me.Label2.Text = "- Lớp bê tông lót:"
        '
        'cob_Giang
        '
        Me.cob_Giang.AutoSize = True
        Me.cob_Giang.Checked = True
        Me.cob_Giang.CheckState = System.Windows.Forms.CheckState.Checked
        Me.cob_Giang.Location = New System.Drawing.Point(14, 58)
        Me.cob_Giang.Name = "cob_Giang"
        Me.cob_Giang.Size = New System.Drawing.Size(139, 17)
        Me.cob_Giang.TabIndex = 75
        Me.cob_Giang.Text = "Bố trí giằng / cao giằng"
        Me.cob_Giang.UseVisualStyleBackColor = True
        '
        'txt_Hgiang
        '
        Me.txt_Hgiang.Location = New System.Drawing.Point(169, 56)
        Me.txt_Hgiang.Name = "txt_Hgiang"
        Me.txt_Hgiang.Size = New System.Drawing.Size(50, 20)
        Me.txt_Hgiang.TabIndex = 117
        Me.txt_Hgiang.Text = "300"
        '
        'cob_HaiLopThepDe
        '
        Me.cob_HaiLopThepDe.AutoSize = True
        Me.cob_HaiLopThepDe.Location = New System.Drawing.Point(14, 124)
        Me.cob_HaiLopThepDe.Name = "cob_HaiLopThepDe"
        Me.cob_HaiLopThepDe.Size = New System.Drawing.Size(119, 17)
        Me.cob_HaiLopThepDe.TabIndex = 74
        Me.cob_HaiLopThepDe.Text = "Đế móng thép 2 lớp"
        Me.cob_HaiLopThepDe.UseVisualStyleBackColor = True
        '
        'rdb_MongCuTram
        '
        Me.rdb_MongCuTram.AutoSize = True
        Me.rdb_MongCuTram.Location = New System.Drawing.Point(251, 25)
        Me.rdb_MongCuTram.Margin = New System.Windows.Forms.Padding(2)
        Me.rdb_MongCuTram.Name = "rdb_MongCuTram"
        Me.rdb_MongCuTram.Size = New System.Drawing.Size(105, 17)
        Me.rdb_MongCuTram.TabIndex = 72
        Me.rdb_MongCuTram.Text = "Móng có cừ tràm"
        Me.rdb_MongCuTram.UseVisualStyleBackColor = True
        '
        'rdb_MongDemCat
        '
        Me.rdb_MongDemCat.AutoSize = True
        Me.rdb_MongDemCat.Location = New System.Drawing.Point(127, 25)
        Me.rdb_MongDemCat.Margin = New System.Windows.Forms.Padding(2)
        Me.rdb_MongDemCat.Name = "rdb_MongDemCat"
        Me.rdb_MongDemCat.Size = New System.Drawing.Size(94, 17)
        Me.rdb_MongDemCat.TabIndex = 62
        Me.rdb_MongDemCat.Text = "Móng đệm cát"
        Me.rdb_MongDemCat.UseVisualStyleBackColor = True
        '
        'rdb_MongThuong
        '
        Me.rdb_MongThuong.AutoSize = True
        Me.rdb_MongThuong.Checked = True
        Me.rdb_MongThuong.Location = New System.Drawing.Point(14, 25)
        Me.rdb_MongThuong.Margin = New System.Windows.Forms.Padding(2)
        Me.rdb_MongThuong.Name = "rdb_MongThuong"
        Me.rdb_MongThuong.Size = New System.Drawing.Size(88, 17)
        Me.rdb_MongThuong.TabIndex = 61
        Me.rdb_MongThuong.TabStop = True
        Me.rdb_MongThuong.Text = "Móng thường"
        Me.rdb_MongThuong.UseVisualStyleBackColor = True
        '
        'ErrorProvider1
        '
        Me.ErrorProvider1.ContainerControl = Me
        '
        'GroupBox6
        '
        Me.GroupBox6.Controls.Add(Me.txtSLCx1)
        Me.GroupBox6.Controls.Add(Me.txtSLCy1)
        Me.GroupBox6.Controls.Add(Me.Label48)
        Me.GroupBox6.Controls.Add(Me.CheckBox1)
        Me.GroupBox6.Controls.Add(Me.txtdktruc)
        Me.GroupBox6.Controls.Add(Me.CheckBox2)
        Me.GroupBox6.ForeColor = System.Drawing.Color.White
        Me.GroupBox6.Location = New System.Drawing.Point(1088, 261)
        Me.GroupBox6.Margin = New System.Windows.Forms.Padding(2)
        Me.GroupBox6.Name = "GroupBox6"
        Me.GroupBox6.Padding = New System.Windows.Forms.Padding(2)
        Me.GroupBox6.Size = New System.Drawing.Size(302, 88)
        Me.GroupBox6.TabIndex = 117
        Me.GroupBox6.TabStop = False
        '
        'txtSLCx1
        '
        Me.txtSLCx1.FormattingEnabled = True
        Me.txtSLCx1.Location = New System.Drawing.Point(13, 18)
        Me.txtSLCx1.Name = "txtSLCx1"
        Me.txtSLCx1.Size = New System.Drawing.Size(46, 21)
        Me.txtSLCx1.TabIndex = 92
        '
        'txtSLCy1
        '
        Me.txtSLCy1.FormattingEnabled = True
        Me.txtSLCy1.Location = New System.Drawing.Point(13, 45)
        Me.txtSLCy1.Name = "txtSLCy1"
        Me.txtSLCy1.Size = New System.Drawing.Size(46, 21)
        Me.txtSLCy1.TabIndex = 93
        '
        'Label48
        '
        Me.Label48.AutoSize = True
        Me.Label48.Location = New System.Drawing.Point(118, 18)
        Me.Label48.Name = "Label48"
        Me.Label48.Size = New System.Drawing.Size(85, 13)
        Me.Label48.TabIndex = 88
        Me.Label48.Text = "Đường kính trục"
        '
        'CheckBox1
        '
        Me.CheckBox1.AutoSize = True
        Me.CheckBox1.Location = New System.Drawing.Point(121, 40)
        Me.CheckBox1.Name = "CheckBox1"
        Me.CheckBox1.Size = New System.Drawing.Size(151, 17)
        Me.CheckBox1.TabIndex = 87
        Me.CheckBox1.Text = "Số lượng có tính cả trục X"
        Me.CheckBox1.UseVisualStyleBackColor = True
        '
        'txtdktruc
        '
        Me.txtdktruc.Location = New System.Drawing.Point(218, 15)
        Me.txtdktruc.Name = "txtdktruc"
        Me.txtdktruc.Size = New System.Drawing.Size(48, 20)
        Me.txtdktruc.TabIndex = 89
        Me.txtdktruc.Text = "6"
        '
        'CheckBox2
        '
        Me.CheckBox2.AutoSize = True
        Me.CheckBox2.Location = New System.Drawing.Point(121, 62)
        Me.CheckBox2.Name = "CheckBox2"
        Me.CheckBox2.Size = New System.Drawing.Size(154, 17)
        Me.CheckBox2.TabIndex = 90
        Me.CheckBox2.Text = "Auto resize diameter of axis"
        Me.CheckBox2.UseVisualStyleBackColor = True
        '
        'cThepDaiShop
        '
        Me.cThepDaiShop.AutoSize = True
        Me.cThepDaiShop.ForeColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.cThepDaiShop.Location = New System.Drawing.Point(21, 382)
        Me.cThepDaiShop.Name = "cThepDaiShop"
        Me.cThepDaiShop.Size = New System.Drawing.Size(198, 17)
        Me.cThepDaiShop.TabIndex = 118
        Me.cThepDaiShop.Text = "Bố trí thép móng kiểu Shop Drawing"
        Me.cThepDaiShop.UseVisualStyleBackColor = True
        '
        'btn_VeMongDon
        '
        Me.btn_VeMongDon.BackColor = System.Drawing.Color.FromArgb(CType(CType(33, Byte), Integer), CType(CType(40, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.btn_VeMongDon.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btn_VeMongDon.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btn_VeMongDon.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btn_VeMongDon.ForeColor = System.Drawing.Color.PaleGoldenrod
        Me.btn_VeMongDon.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btn_VeMongDon.Location = New System.Drawing.Point(522, 547)
        Me.btn_VeMongDon.Name = "btn_VeMongDon"
        Me.btn_VeMongDon.Size = New System.Drawing.Size(63, 53)
        Me.btn_VeMongDon.TabIndex = 263
        Me.btn_VeMongDon.Text = "Vẽ móng"
        Me.btn_VeMongDon.UseVisualStyleBackColor = False
        '
        'MongDonNew
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(59, Byte), Integer), CType(CType(68, Byte), Integer), CType(CType(83, Byte), Integer))
        Me.ClientSize = New System.Drawing.Size(989, 674)
        Me.Controls.Add(Me.GroupBox6)
        Me.Controls.Add(Me.ToolStrip1)
        Me.Controls.Add(Me.TabControl1)
        Me.Name = "MongDonNew"
        Me.Text = "sxCAD-Thiết kế móng đơn | www.cad-tools.example"
        Me.ToolStrip1.ResumeLayout(False)
        Me.ToolStrip1.PerformLayout()
        Me.TabControl1.ResumeLayout(False)
        Me.TabPage1.ResumeLayout(False)
        Me.TabPage1.PerformLayout()
        CType(Me.Pic1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox5.ResumeLayout(False)
        Me.GroupBox5.PerformLayout()
        Me.GroupBox12.ResumeLayout(False)
        Me.GroupBox12.PerformLayout()
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox3.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        CType(Me.md_dung_tam, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.md_lech_XY, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.md_lech_Y, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.md_lech_X, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Tab_tien_luong.ResumeLayout(False)
        Me.Tab_tien_luong.PerformLayout()
        Me.TabPage2.ResumeLayout(False)
        Me.TabPage2.PerformLayout()
        Me.grCuTram.ResumeLayout(False)
        Me.grCuTram.PerformLayout()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        CType(Me.ErrorProvider1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox6.ResumeLayout(False)
        Me.GroupBox6.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
