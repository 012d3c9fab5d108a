Partial Class MongDonNew
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        components = New ComponentModel.Container()
        Dim resources As ComponentModel.ComponentResourceManager = New ComponentModel.ComponentResourceManager(GetType(MongDonNew))
        ToolStrip1 = New ToolStrip()
        TS_OpenAI = New ToolStripLabel()
        ToolStripSeparator5 = New ToolStripSeparator()
        ts_Open = New ToolStripLabel()
        ToolStripSeparator1 = New ToolStripSeparator()
        ts_Save = New ToolStripLabel()
        ToolStripSeparator2 = New ToolStripSeparator()
        tsb_zalo = New ToolStripLabel()
        ToolStripSeparator4 = New ToolStripSeparator()
        tsb_facebook = New ToolStripLabel()
        ToolStripSeparator6 = New ToolStripSeparator()
        tsb_youtube = New ToolStripLabel()
        ToolStripSeparator3 = New ToolStripSeparator()
        tsb_web = New ToolStripLabel()
        ToolStripSeparator8 = New ToolStripSeparator()
        tsb_cad = New ToolStripLabel()
        ToolStripSeparator7 = New ToolStripSeparator()
        tsb_link_video = New ToolStripLabel()
        TabControl1 = New TabControl()
        TabPage1 = New TabPage()
        bDraw3dthep = New Button()
        btn_EN_VN = New Button()
        Button1 = New Button()
        txtSL_md = New TextBox()
        Pic1 = New PictureBox()
        lib_list = New ListBox()
        bt_delete_All_file = New Button()
        btn_edit_file = New Button()
        btn_ve_nhieu_mong = New Button()
        btn_del = New Button()
        btn_3D = New Button()
        bt_delete_file = New Button()
        btn_top = New Button()
        Label17 = New Label()
        btn_view = New Button()
        txtName_md = New TextBox()
        btnGetKhoiLuong1 = New Button()
        btn_add_file = New Button()
        GroupBox5 = New GroupBox()
        txt_Ycot = New TextBox()
        txt_Xcot = New TextBox()
        rdo_Dung_Tam = New RadioButton()
        rdo_Lech_X_Y = New RadioButton()
        rdo_Lech_Y = New RadioButton()
        rdo_Lech_X = New RadioButton()
        txt_Xmong = New TextBox()
        Label52 = New Label()
        txt_Ymong = New TextBox()
        Label53 = New Label()
        Label28 = New Label()
        txt_Yccot = New TextBox()
        Label27 = New Label()
        txt_Xccot = New TextBox()
        Label29 = New Label()
        Label26 = New Label()
        GroupBox12 = New GroupBox()
        Label21 = New Label()
        txt_Y1 = New TextBox()
        Label22 = New Label()
        Label25 = New Label()
        txt_X1 = New TextBox()
        Label30 = New Label()
        Label18 = New Label()
        Label19 = New Label()
        txt_CDN = New TextBox()
        Label20 = New Label()
        Label7 = New Label()
        Label10 = New Label()
        txt_CDG = New TextBox()
        Label16 = New Label()
        Label24 = New Label()
        Label60 = New Label()
        Label62 = New Label()
        Label13 = New Label()
        txt_CDTN = New TextBox()
        txt_Ycc = New TextBox()
        Label63 = New Label()
        txt_Hcom = New TextBox()
        Label14 = New Label()
        Label11 = New Label()
        txt_Hdm = New TextBox()
        Label4 = New Label()
        txt_Xcc = New TextBox()
        Label3 = New Label()
        Label12 = New Label()
        Label8 = New Label()
        Label5 = New Label()
        txt_Hcm = New TextBox()
        Label6 = New Label()
        btn_XuatMatCat = New Button()
        GroupBox3 = New GroupBox()
        lbl_hamluong = New Label()
        txt_SL_Thep_Cy = New TextBox()
        lbl_dientich = New Label()
        txt_SL_Thep_Cx = New TextBox()
        lbl_SL = New Label()
        Label31 = New Label()
        txt_aDai = New TextBox()
        Label32 = New Label()
        txt_FaDai = New ComboBox()
        Label33 = New Label()
        Label88 = New Label()
        txt_DK_Thep = New ComboBox()
        Label79 = New Label()
        Label82 = New Label()
        Label84 = New Label()
        Label85 = New Label()
        btn_vemong = New Button()
        GroupBox2 = New GroupBox()
        cob_lop_duoi_x = New CheckBox()
        txt_FaX = New ComboBox()
        Label70 = New Label()
        Label73 = New Label()
        Label67 = New Label()
        Label40 = New Label()
        txt_a_Y = New TextBox()
        Label41 = New Label()
        Label42 = New Label()
        txt_a_X = New TextBox()
        txt_FaY = New ComboBox()
        Label66 = New Label()
        Label44 = New Label()
        md_dung_tam = New PictureBox()
        md_lech_XY = New PictureBox()
        md_lech_Y = New PictureBox()
        md_lech_X = New PictureBox()
        Tab_tien_luong = New TabPage()
        LinkLabel1 = New LinkLabel()
        Label49 = New Label()
        bTKL_cad = New Button()
        TabPage2 = New TabPage()
        grCuTram = New GroupBox()
        Label46 = New Label()
        txt_DayDemCat = New TextBox()
        Label47 = New Label()
        Label45 = New Label()
        Label43 = New Label()
        Label39 = New Label()
        txt_MatdoCu = New TextBox()
        Label38 = New Label()
        txt_DKcu = New TextBox()
        Label36 = New Label()
        txt_Lcu = New TextBox()
        Label37 = New Label()
        GroupBox1 = New GroupBox()
        Label34 = New Label()
        txt_bvc = New TextBox()
        Label35 = New Label()
        cob_ThepDeCoNeo = New CheckBox()
        cob_MongNhaCongNghiep = New CheckBox()
        cob_ThepCotSoLe = New CheckBox()
        Label15 = New Label()
        txt_bv = New TextBox()
        Label23 = New Label()
        Label1 = New Label()
        Label9 = New Label()
        txt_btl = New TextBox()
        Label2 = New Label()
        cob_Giang = New CheckBox()
        txt_Hgiang = New TextBox()
        cob_HaiLopThepDe = New CheckBox()
        rdb_MongCuTram = New RadioButton()
        rdb_MongDemCat = New RadioButton()
        rdb_MongThuong = New RadioButton()
        ErrorProvider1 = New ErrorProvider(components)
        ColorDialog1 = New ColorDialog()
        GroupBox6 = New GroupBox()
        txtSLCx1 = New ComboBox()
        txtSLCy1 = New ComboBox()
        Label48 = New Label()
        CheckBox1 = New CheckBox()
        txtdktruc = New TextBox()
        CheckBox2 = New CheckBox()
        cThepDaiShop = New CheckBox()
        btn_VeMongDon = New Button()
        ToolStrip1.SuspendLayout()
        TabControl1.SuspendLayout()
        TabPage1.SuspendLayout()
        CType(Pic1, ComponentModel.ISupportInitialize).BeginInit()
        GroupBox5.SuspendLayout()
        GroupBox12.SuspendLayout()
        GroupBox3.SuspendLayout()
        GroupBox2.SuspendLayout()
        CType(md_dung_tam, ComponentModel.ISupportInitialize).BeginInit()
        CType(md_lech_XY, ComponentModel.ISupportInitialize).BeginInit()
        CType(md_lech_Y, ComponentModel.ISupportInitialize).BeginInit()
        CType(md_lech_X, ComponentModel.ISupportInitialize).BeginInit()
        Tab_tien_luong.SuspendLayout()
        TabPage2.SuspendLayout()
        grCuTram.SuspendLayout()
        GroupBox1.SuspendLayout()
        CType(ErrorProvider1, ComponentModel.ISupportInitialize).BeginInit()
        GroupBox6.SuspendLayout()
        SuspendLayout()
        ' 
        ' ToolStrip1
        ' 
        ToolStrip1.ImageScalingSize = New Size(30, 30)
        ToolStrip1.Items.AddRange(New ToolStripItem() {TS_OpenAI, ToolStripSeparator5, ts_Open, ToolStripSeparator1, ts_Save, ToolStripSeparator2, tsb_zalo, ToolStripSeparator4, tsb_facebook, ToolStripSeparator6, tsb_youtube, ToolStripSeparator3, tsb_web, ToolStripSeparator8, tsb_cad, ToolStripSeparator7, tsb_link_video})
        ToolStrip1.Location = New Point(0, 0)
        ToolStrip1.Name = "ToolStrip1"
        ToolStrip1.Size = New Size(989, 33)
        ToolStrip1.TabIndex = 116
        ToolStrip1.Text = "ToolStrip1"
        ' 
        ' TS_OpenAI
        ' 
        TS_OpenAI.Image = CType(resources.GetObject("TS_OpenAI.Image"), Image)
        TS_OpenAI.Name = "TS_OpenAI"
        TS_OpenAI.Size = New Size(101, 30)
        TS_OpenAI.Text = "Open File AI"
        ' 
        ' ToolStripSeparator5
        ' 
        ToolStripSeparator5.Name = "ToolStripSeparator5"
        ToolStripSeparator5.Size = New Size(6, 33)
        ' 
        ' ts_Open
        ' 
        ts_Open.Image = CType(resources.GetObject("ts_Open.Image"), Image)
        ts_Open.ImageScaling = ToolStripItemImageScaling.None
        ts_Open.Name = "ts_Open"
        ts_Open.Size = New Size(61, 30)
        ts_Open.Text = "Open"
        ' 
        ' ToolStripSeparator1
        ' 
        ToolStripSeparator1.Name = "ToolStripSeparator1"
        ToolStripSeparator1.Size = New Size(6, 33)
        ' 
        ' ts_Save
        ' 
        ts_Save.Image = CType(resources.GetObject("ts_Save.Image"), Image)
        ts_Save.Name = "ts_Save"
        ts_Save.Size = New Size(61, 30)
        ts_Save.Text = "Save"
        ' 
        ' ToolStripSeparator2
        ' 
        ToolStripSeparator2.Name = "ToolStripSeparator2"
        ToolStripSeparator2.Size = New Size(6, 33)
        ' 
        ' tsb_zalo
        ' 
        tsb_zalo.Image = CType(resources.GetObject("tsb_zalo.Image"), Image)
        tsb_zalo.Name = "tsb_zalo"
        tsb_zalo.Size = New Size(60, 30)
        tsb_zalo.Text = "Zalo"
        ' 
        ' ToolStripSeparator4
        ' 
        ToolStripSeparator4.Name = "ToolStripSeparator4"
        ToolStripSeparator4.Size = New Size(6, 33)
        ' 
        ' tsb_facebook
        ' 
        tsb_facebook.Image = CType(resources.GetObject("tsb_facebook.Image"), Image)
        tsb_facebook.Name = "tsb_facebook"
        tsb_facebook.Size = New Size(88, 30)
        tsb_facebook.Text = "Facebook"
        ' 
        ' ToolStripSeparator6
        ' 
        ToolStripSeparator6.Name = "ToolStripSeparator6"
        ToolStripSeparator6.Size = New Size(6, 33)
        ' 
        ' tsb_youtube
        ' 
        tsb_youtube.Image = CType(resources.GetObject("tsb_youtube.Image"), Image)
        tsb_youtube.Name = "tsb_youtube"
        tsb_youtube.Size = New Size(114, 30)
        tsb_youtube.Text = "Video Youtube"
        ' 
        ' ToolStripSeparator3
        ' 
        ToolStripSeparator3.Name = "ToolStripSeparator3"
        ToolStripSeparator3.Size = New Size(6, 33)
        ' 
        ' tsb_web
        ' 
        tsb_web.Image = CType(resources.GetObject("tsb_web.Image"), Image)
        tsb_web.Name = "tsb_web"
        tsb_web.Size = New Size(98, 30)
        tsb_web.Text = "Web sxCAD"
        ' 
        ' ToolStripSeparator8
        ' 
        ToolStripSeparator8.Name = "ToolStripSeparator8"
        ToolStripSeparator8.Size = New Size(6, 33)
        ' 
        ' tsb_cad
        ' 
        tsb_cad.Image = CType(resources.GetObject("tsb_cad.Image"), Image)
        tsb_cad.Name = "tsb_cad"
        tsb_cad.Size = New Size(87, 30)
        tsb_cad.Text = "AutoCAD"
        ' 
        ' ToolStripSeparator7
        ' 
        ToolStripSeparator7.Name = "ToolStripSeparator7"
        ToolStripSeparator7.Size = New Size(6, 33)
        ' 
        ' tsb_link_video
        ' 
        tsb_link_video.Font = New Font("Segoe UI Semibold", 12F, FontStyle.Bold Or FontStyle.Italic, GraphicsUnit.Point, CByte(0))
        tsb_link_video.ForeColor = Color.Blue
        tsb_link_video.Image = CType(resources.GetObject("tsb_link_video.Image"), Image)
        tsb_link_video.Name = "tsb_link_video"
        tsb_link_video.Size = New Size(214, 30)
        tsb_link_video.Text = "Link video hướng dẫn  ..."
        ' 
        ' TabControl1
        ' 
        TabControl1.Controls.Add(TabPage1)
        TabControl1.Controls.Add(Tab_tien_luong)
        TabControl1.Controls.Add(TabPage2)
        TabControl1.Location = New Point(0, 37)
        TabControl1.Name = "TabControl1"
        TabControl1.SelectedIndex = 0
        TabControl1.Size = New Size(989, 636)
        TabControl1.TabIndex = 115
        ' 
        ' TabPage1
        ' 
        TabPage1.BackColor = Color.FromArgb(CByte(59), CByte(68), CByte(83))
        TabPage1.Controls.Add(btn_VeMongDon)
        TabPage1.Controls.Add(bDraw3dthep)
        TabPage1.Controls.Add(btn_EN_VN)
        TabPage1.Controls.Add(Button1)
        TabPage1.Controls.Add(txtSL_md)
        TabPage1.Controls.Add(Pic1)
        TabPage1.Controls.Add(lib_list)
        TabPage1.Controls.Add(bt_delete_All_file)
        TabPage1.Controls.Add(btn_edit_file)
        TabPage1.Controls.Add(btn_ve_nhieu_mong)
        TabPage1.Controls.Add(btn_del)
        TabPage1.Controls.Add(btn_3D)
        TabPage1.Controls.Add(bt_delete_file)
        TabPage1.Controls.Add(btn_top)
        TabPage1.Controls.Add(Label17)
        TabPage1.Controls.Add(btn_view)
        TabPage1.Controls.Add(txtName_md)
        TabPage1.Controls.Add(btnGetKhoiLuong1)
        TabPage1.Controls.Add(btn_add_file)
        TabPage1.Controls.Add(GroupBox5)
        TabPage1.Controls.Add(GroupBox12)
        TabPage1.Controls.Add(btn_XuatMatCat)
        TabPage1.Controls.Add(GroupBox3)
        TabPage1.Controls.Add(btn_vemong)
        TabPage1.Controls.Add(GroupBox2)
        TabPage1.Controls.Add(md_dung_tam)
        TabPage1.Controls.Add(md_lech_XY)
        TabPage1.Controls.Add(md_lech_Y)
        TabPage1.Controls.Add(md_lech_X)
        TabPage1.ForeColor = Color.White
        TabPage1.Location = New Point(4, 22)
        TabPage1.Name = "TabPage1"
        TabPage1.Padding = New Padding(3)
        TabPage1.Size = New Size(981, 610)
        TabPage1.TabIndex = 0
        TabPage1.Text = "Kích thước móng - Cổ cột - Bố trí thép"
        ' 
        ' bDraw3dthep
        ' 
        bDraw3dthep.BackColor = Color.FromArgb(CByte(33), CByte(40), CByte(48))
        bDraw3dthep.FlatStyle = FlatStyle.Flat
        bDraw3dthep.Font = New Font("Microsoft Sans Serif", 8.25F, FontStyle.Bold, GraphicsUnit.Point, CByte(0))
        bDraw3dthep.ForeColor = Color.White
        bDraw3dthep.Location = New Point(320, 550)
        bDraw3dthep.Name = "bDraw3dthep"
        bDraw3dthep.Size = New Size(63, 30)
        bDraw3dthep.TabIndex = 261
        bDraw3dthep.Text = "3D thép"
        bDraw3dthep.UseVisualStyleBackColor = False
        ' 
        ' btn_EN_VN
        ' 
        btn_EN_VN.BackColor = Color.FromArgb(CByte(33), CByte(40), CByte(48))
        btn_EN_VN.FlatStyle = FlatStyle.Flat
        btn_EN_VN.Font = New Font("Microsoft Sans Serif", 8.25F, FontStyle.Bold, GraphicsUnit.Point, CByte(0))
        btn_EN_VN.ForeColor = Color.White
        btn_EN_VN.Location = New Point(522, 340)
        btn_EN_VN.Name = "btn_EN_VN"
        btn_EN_VN.Size = New Size(63, 30)
        btn_EN_VN.TabIndex = 260
        btn_EN_VN.Text = "EN"
        btn_EN_VN.UseVisualStyleBackColor = False
        ' 
        ' Button1
        ' 
        Button1.BackColor = Color.FromArgb(CByte(33), CByte(40), CByte(48))
        Button1.Cursor = Cursors.Hand
        Button1.FlatStyle = FlatStyle.Flat
        Button1.Font = New Font("Microsoft Sans Serif", 8.25F, FontStyle.Regular, GraphicsUnit.Point, CByte(0))
        Button1.ForeColor = Color.White
        Button1.Location = New Point(407, 547)
        Button1.Name = "Button1"
        Button1.Size = New Size(93, 53)
        Button1.TabIndex = 259
        Button1.Text = "Lấy kích thước từ autoCAD"
        Button1.UseVisualStyleBackColor = False
        ' 
        ' txtSL_md
        ' 
        txtSL_md.Location = New Point(465, 343)
        txtSL_md.Name = "txtSL_md"
        txtSL_md.Size = New Size(35, 20)
        txtSL_md.TabIndex = 200
        txtSL_md.Tag = ""
        txtSL_md.Text = "1"
        ' 
        ' Pic1
        ' 
        Pic1.BackColor = Color.FromArgb(CByte(33), CByte(40), CByte(48))
        Pic1.BackgroundImage = CType(resources.GetObject("Pic1.BackgroundImage"), Image)
        Pic1.BackgroundImageLayout = ImageLayout.Stretch
        Pic1.Image = CType(resources.GetObject("Pic1.Image"), Image)
        Pic1.Location = New Point(767, 366)
        Pic1.Name = "Pic1"
        Pic1.Size = New Size(57, 50)
        Pic1.SizeMode = PictureBoxSizeMode.StretchImage
        Pic1.TabIndex = 106
        Pic1.TabStop = False
        ' 
        ' lib_list
        ' 
        lib_list.FormattingEnabled = True
        lib_list.Location = New Point(406, 377)
        lib_list.Name = "lib_list"
        lib_list.Size = New Size(94, 147)
        lib_list.TabIndex = 196
        ' 
        ' bt_delete_All_file
        ' 
        bt_delete_All_file.BackColor = Color.FromArgb(CByte(33), CByte(40), CByte(48))
        bt_delete_All_file.FlatStyle = FlatStyle.Flat
        bt_delete_All_file.ForeColor = Color.White
        bt_delete_All_file.Image = CType(resources.GetObject("bt_delete_All_file.Image"), Image)
        bt_delete_All_file.ImageAlign = ContentAlignment.MiddleLeft
        bt_delete_All_file.Location = New Point(522, 496)
        bt_delete_All_file.Name = "bt_delete_All_file"
        bt_delete_All_file.Size = New Size(63, 30)
        bt_delete_All_file.TabIndex = 195
        bt_delete_All_file.Text = "Xóa hết"
        bt_delete_All_file.TextAlign = ContentAlignment.MiddleRight
        bt_delete_All_file.UseVisualStyleBackColor = False
        ' 
        ' btn_edit_file
        ' 
        btn_edit_file.BackColor = Color.FromArgb(CByte(33), CByte(40), CByte(48))
        btn_edit_file.FlatStyle = FlatStyle.Flat
        btn_edit_file.ForeColor = Color.White
        btn_edit_file.Image = CType(resources.GetObject("btn_edit_file.Image"), Image)
        btn_edit_file.ImageAlign = ContentAlignment.MiddleLeft
        btn_edit_file.Location = New Point(522, 416)
        btn_edit_file.Name = "btn_edit_file"
        btn_edit_file.Size = New Size(63, 30)
        btn_edit_file.TabIndex = 194
        btn_edit_file.Text = "Sửa"
        btn_edit_file.TextAlign = ContentAlignment.MiddleRight
        btn_edit_file.UseVisualStyleBackColor = False
        ' 
        ' btn_ve_nhieu_mong
        ' 
        btn_ve_nhieu_mong.BackColor = Color.FromArgb(CByte(33), CByte(40), CByte(48))
        btn_ve_nhieu_mong.Cursor = Cursors.Hand
        btn_ve_nhieu_mong.FlatStyle = FlatStyle.Flat
        btn_ve_nhieu_mong.Font = New Font("Microsoft Sans Serif", 8.25F, FontStyle.Bold, GraphicsUnit.Point, CByte(0))
        btn_ve_nhieu_mong.ForeColor = Color.White
        btn_ve_nhieu_mong.Location = New Point(802, 547)
        btn_ve_nhieu_mong.Name = "btn_ve_nhieu_mong"
        btn_ve_nhieu_mong.Size = New Size(70, 53)
        btn_ve_nhieu_mong.TabIndex = 176
        btn_ve_nhieu_mong.Text = "&Vẽ nhiều móng"
        btn_ve_nhieu_mong.UseVisualStyleBackColor = False
        ' 
        ' btn_del
        ' 
        btn_del.BackColor = Color.FromArgb(CByte(33), CByte(40), CByte(48))
        btn_del.FlatStyle = FlatStyle.Flat
        btn_del.Font = New Font("Microsoft Sans Serif", 8.25F, FontStyle.Bold, GraphicsUnit.Point, CByte(0))
        btn_del.ForeColor = Color.White
        btn_del.Location = New Point(320, 496)
        btn_del.Name = "btn_del"
        btn_del.Size = New Size(63, 30)
        btn_del.TabIndex = 193
        btn_del.Text = "Del"
        btn_del.UseVisualStyleBackColor = False
        ' 
        ' btn_3D
        ' 
        btn_3D.BackColor = Color.FromArgb(CByte(33), CByte(40), CByte(48))
        btn_3D.FlatStyle = FlatStyle.Flat
        btn_3D.Font = New Font("Microsoft Sans Serif", 8.25F, FontStyle.Bold, GraphicsUnit.Point, CByte(0))
        btn_3D.ForeColor = Color.White
        btn_3D.Image = CType(resources.GetObject("btn_3D.Image"), Image)
        btn_3D.ImageAlign = ContentAlignment.MiddleLeft
        btn_3D.Location = New Point(320, 376)
        btn_3D.Name = "btn_3D"
        btn_3D.Size = New Size(63, 30)
        btn_3D.TabIndex = 190
        btn_3D.Text = "Tạo 3D"
        btn_3D.TextAlign = ContentAlignment.MiddleRight
        btn_3D.UseVisualStyleBackColor = False
        ' 
        ' bt_delete_file
        ' 
        bt_delete_file.BackColor = Color.FromArgb(CByte(33), CByte(40), CByte(48))
        bt_delete_file.FlatStyle = FlatStyle.Flat
        bt_delete_file.ForeColor = Color.White
        bt_delete_file.Image = My.Resources.Resources.delete
        bt_delete_file.ImageAlign = ContentAlignment.MiddleLeft
        bt_delete_file.Location = New Point(522, 456)
        bt_delete_file.Name = "bt_delete_file"
        bt_delete_file.Size = New Size(63, 30)
        bt_delete_file.TabIndex = 175
        bt_delete_file.Text = "Xóa"
        bt_delete_file.TextAlign = ContentAlignment.MiddleRight
        bt_delete_file.UseVisualStyleBackColor = False
        ' 
        ' btn_top
        ' 
        btn_top.BackColor = Color.FromArgb(CByte(33), CByte(40), CByte(48))
        btn_top.FlatStyle = FlatStyle.Flat
        btn_top.Font = New Font("Microsoft Sans Serif", 8.25F, FontStyle.Bold, GraphicsUnit.Point, CByte(0))
        btn_top.ForeColor = Color.White
        btn_top.ImageAlign = ContentAlignment.MiddleLeft
        btn_top.Location = New Point(320, 456)
        btn_top.Name = "btn_top"
        btn_top.Size = New Size(63, 30)
        btn_top.TabIndex = 192
        btn_top.Text = "Top"
        btn_top.UseVisualStyleBackColor = False
        ' 
        ' Label17
        ' 
        Label17.AutoSize = True
        Label17.Location = New Point(317, 346)
        Label17.Name = "Label17"
        Label17.Size = New Size(80, 13)
        Label17.TabIndex = 65
        Label17.Text = "Tên / số lượng:"
        ' 
        ' btn_view
        ' 
        btn_view.BackColor = Color.FromArgb(CByte(33), CByte(40), CByte(48))
        btn_view.FlatStyle = FlatStyle.Flat
        btn_view.Font = New Font("Microsoft Sans Serif", 8.25F, FontStyle.Bold, GraphicsUnit.Point, CByte(0))
        btn_view.ForeColor = Color.White
        btn_view.ImageAlign = ContentAlignment.MiddleLeft
        btn_view.Location = New Point(320, 416)
        btn_view.Name = "btn_view"
        btn_view.Size = New Size(63, 30)
        btn_view.TabIndex = 191
        btn_view.Text = "View"
        btn_view.UseVisualStyleBackColor = False
        ' 
        ' txtName_md
        ' 
        txtName_md.Location = New Point(406, 343)
        txtName_md.Name = "txtName_md"
        txtName_md.Size = New Size(53, 20)
        txtName_md.TabIndex = 174
        txtName_md.Tag = "NOTSAVE"
        txtName_md.Text = "MD1"
        ' 
        ' btnGetKhoiLuong1
        ' 
        btnGetKhoiLuong1.BackColor = Color.FromArgb(CByte(33), CByte(40), CByte(48))
        btnGetKhoiLuong1.Cursor = Cursors.Hand
        btnGetKhoiLuong1.FlatStyle = FlatStyle.Flat
        btnGetKhoiLuong1.Font = New Font("Microsoft Sans Serif", 8.25F, FontStyle.Bold, GraphicsUnit.Point, CByte(0))
        btnGetKhoiLuong1.ForeColor = Color.LightCoral
        btnGetKhoiLuong1.Location = New Point(608, 547)
        btnGetKhoiLuong1.Name = "btnGetKhoiLuong1"
        btnGetKhoiLuong1.Size = New Size(70, 53)
        btnGetKhoiLuong1.TabIndex = 113
        btnGetKhoiLuong1.Text = "Lấy khối lượng"
        btnGetKhoiLuong1.UseVisualStyleBackColor = False
        ' 
        ' btn_add_file
        ' 
        btn_add_file.BackColor = Color.FromArgb(CByte(33), CByte(40), CByte(48))
        btn_add_file.FlatStyle = FlatStyle.Flat
        btn_add_file.ForeColor = Color.White
        btn_add_file.Image = CType(resources.GetObject("btn_add_file.Image"), Image)
        btn_add_file.ImageAlign = ContentAlignment.MiddleLeft
        btn_add_file.Location = New Point(522, 376)
        btn_add_file.Name = "btn_add_file"
        btn_add_file.Size = New Size(63, 30)
        btn_add_file.TabIndex = 109
        btn_add_file.Text = "Thêm"
        btn_add_file.TextAlign = ContentAlignment.MiddleRight
        btn_add_file.UseVisualStyleBackColor = False
        ' 
        ' GroupBox5
        ' 
        GroupBox5.Controls.Add(txt_Ycot)
        GroupBox5.Controls.Add(txt_Xcot)
        GroupBox5.Controls.Add(rdo_Dung_Tam)
        GroupBox5.Controls.Add(rdo_Lech_X_Y)
        GroupBox5.Controls.Add(rdo_Lech_Y)
        GroupBox5.Controls.Add(rdo_Lech_X)
        GroupBox5.Controls.Add(txt_Xmong)
        GroupBox5.Controls.Add(Label52)
        GroupBox5.Controls.Add(txt_Ymong)
        GroupBox5.Controls.Add(Label53)
        GroupBox5.Controls.Add(Label28)
        GroupBox5.Controls.Add(txt_Yccot)
        GroupBox5.Controls.Add(Label27)
        GroupBox5.Controls.Add(txt_Xccot)
        GroupBox5.Controls.Add(Label29)
        GroupBox5.Controls.Add(Label26)
        GroupBox5.ForeColor = Color.White
        GroupBox5.Location = New Point(11, 5)
        GroupBox5.Margin = New Padding(2)
        GroupBox5.Name = "GroupBox5"
        GroupBox5.Padding = New Padding(2)
        GroupBox5.Size = New Size(293, 215)
        GroupBox5.TabIndex = 61
        GroupBox5.TabStop = False
        GroupBox5.Text = "Cài đặt nhanh móng"
        ' 
        ' txt_Ycot
        ' 
        txt_Ycot.Location = New Point(237, 179)
        txt_Ycot.Name = "txt_Ycot"
        txt_Ycot.Size = New Size(42, 20)
        txt_Ycot.TabIndex = 75
        txt_Ycot.Text = "220"
        ' 
        ' txt_Xcot
        ' 
        txt_Xcot.Location = New Point(237, 149)
        txt_Xcot.Name = "txt_Xcot"
        txt_Xcot.Size = New Size(42, 20)
        txt_Xcot.TabIndex = 74
        txt_Xcot.Text = "220"
        ' 
        ' rdo_Dung_Tam
        ' 
        rdo_Dung_Tam.AutoSize = True
        rdo_Dung_Tam.Checked = True
        rdo_Dung_Tam.Location = New Point(149, 56)
        rdo_Dung_Tam.Margin = New Padding(2)
        rdo_Dung_Tam.Name = "rdo_Dung_Tam"
        rdo_Dung_Tam.Size = New Size(71, 17)
        rdo_Dung_Tam.TabIndex = 73
        rdo_Dung_Tam.TabStop = True
        rdo_Dung_Tam.Text = "Đúng tâm"
        rdo_Dung_Tam.UseVisualStyleBackColor = True
        ' 
        ' rdo_Lech_X_Y
        ' 
        rdo_Lech_X_Y.AutoSize = True
        rdo_Lech_X_Y.Location = New Point(15, 56)
        rdo_Lech_X_Y.Margin = New Padding(2)
        rdo_Lech_X_Y.Name = "rdo_Lech_X_Y"
        rdo_Lech_X_Y.Size = New Size(97, 17)
        rdo_Lech_X_Y.TabIndex = 72
        rdo_Lech_X_Y.Text = "Lệch 2 phương"
        rdo_Lech_X_Y.UseVisualStyleBackColor = True
        ' 
        ' rdo_Lech_Y
        ' 
        rdo_Lech_Y.AutoSize = True
        rdo_Lech_Y.Location = New Point(149, 25)
        rdo_Lech_Y.Margin = New Padding(2)
        rdo_Lech_Y.Name = "rdo_Lech_Y"
        rdo_Lech_Y.Size = New Size(118, 17)
        rdo_Lech_Y.TabIndex = 62
        rdo_Lech_Y.Text = "Lệch tâm phương Y"
        rdo_Lech_Y.UseVisualStyleBackColor = True
        ' 
        ' rdo_Lech_X
        ' 
        rdo_Lech_X.AutoSize = True
        rdo_Lech_X.Location = New Point(15, 25)
        rdo_Lech_X.Margin = New Padding(2)
        rdo_Lech_X.Name = "rdo_Lech_X"
        rdo_Lech_X.Size = New Size(118, 17)
        rdo_Lech_X.TabIndex = 61
        rdo_Lech_X.Text = "Lệch tâm phương X"
        rdo_Lech_X.UseVisualStyleBackColor = True
        ' 
        ' txt_Xmong
        ' 
        txt_Xmong.Location = New Point(175, 88)
        txt_Xmong.Name = "txt_Xmong"
        txt_Xmong.Size = New Size(50, 20)
        txt_Xmong.TabIndex = 0
        txt_Xmong.Text = "1500"
        ' 
        ' Label52
        ' 
        Label52.AutoSize = True
        Label52.Location = New Point(234, 121)
        Label52.Name = "Label52"
        Label52.Size = New Size(29, 13)
        Label52.TabIndex = 18
        Label52.Text = "(mm)"
        ' 
        ' txt_Ymong
        ' 
        txt_Ymong.Location = New Point(175, 118)
        txt_Ymong.Name = "txt_Ymong"
        txt_Ymong.Size = New Size(50, 20)
        txt_Ymong.TabIndex = 1
        txt_Ymong.Text = "1600"
        ' 
        ' Label53
        ' 
        Label53.AutoSize = True
        Label53.Location = New Point(234, 91)
        Label53.Name = "Label53"
        Label53.Size = New Size(29, 13)
        Label53.TabIndex = 19
        Label53.Text = "(mm)"
        ' 
        ' Label28
        ' 
        Label28.AutoSize = True
        Label28.Location = New Point(17, 179)
        Label28.Name = "Label28"
        Label28.Size = New Size(96, 13)
        Label28.TabIndex = 60
        Label28.Text = "- Cao Cổ cột / Cột:"
        ' 
        ' txt_Yccot
        ' 
        txt_Yccot.Location = New Point(175, 178)
        txt_Yccot.Name = "txt_Yccot"
        txt_Yccot.Size = New Size(50, 20)
        txt_Yccot.TabIndex = 56
        txt_Yccot.Text = "300"
        ' 
        ' Label27
        ' 
        Label27.AutoSize = True
        Label27.Location = New Point(17, 123)
        Label27.Name = "Label27"
        Label27.Size = New Size(143, 13)
        Label27.TabIndex = 58
        Label27.Text = "- Kích thước móng (Ymong) :"
        ' 
        ' txt_Xccot
        ' 
        txt_Xccot.Location = New Point(175, 148)
        txt_Xccot.Name = "txt_Xccot"
        txt_Xccot.Size = New Size(50, 20)
        txt_Xccot.TabIndex = 54
        txt_Xccot.Text = "300"
        ' 
        ' Label29
        ' 
        Label29.AutoSize = True
        Label29.Location = New Point(17, 152)
        Label29.Name = "Label29"
        Label29.Size = New Size(103, 13)
        Label29.TabIndex = 59
        Label29.Text = "- Rộng Cổ cột / Cột:"
        ' 
        ' Label26
        ' 
        Label26.AutoSize = True
        Label26.Location = New Point(17, 93)
        Label26.Name = "Label26"
        Label26.Size = New Size(143, 13)
        Label26.TabIndex = 57
        Label26.Text = "- Kích thước móng (Xmong) :"
        ' 
        ' GroupBox12
        ' 
        GroupBox12.Controls.Add(Label21)
        GroupBox12.Controls.Add(txt_Y1)
        GroupBox12.Controls.Add(Label22)
        GroupBox12.Controls.Add(Label25)
        GroupBox12.Controls.Add(txt_X1)
        GroupBox12.Controls.Add(Label30)
        GroupBox12.Controls.Add(Label18)
        GroupBox12.Controls.Add(Label19)
        GroupBox12.Controls.Add(txt_CDN)
        GroupBox12.Controls.Add(Label20)
        GroupBox12.Controls.Add(Label7)
        GroupBox12.Controls.Add(Label10)
        GroupBox12.Controls.Add(txt_CDG)
        GroupBox12.Controls.Add(Label16)
        GroupBox12.Controls.Add(Label24)
        GroupBox12.Controls.Add(Label60)
        GroupBox12.Controls.Add(Label62)
        GroupBox12.Controls.Add(Label13)
        GroupBox12.Controls.Add(txt_CDTN)
        GroupBox12.Controls.Add(txt_Ycc)
        GroupBox12.Controls.Add(Label63)
        GroupBox12.Controls.Add(txt_Hcom)
        GroupBox12.Controls.Add(Label14)
        GroupBox12.Controls.Add(Label11)
        GroupBox12.Controls.Add(txt_Hdm)
        GroupBox12.Controls.Add(Label4)
        GroupBox12.Controls.Add(txt_Xcc)
        GroupBox12.Controls.Add(Label3)
        GroupBox12.Controls.Add(Label12)
        GroupBox12.Controls.Add(Label8)
        GroupBox12.Controls.Add(Label5)
        GroupBox12.Controls.Add(txt_Hcm)
        GroupBox12.Controls.Add(Label6)
        GroupBox12.ForeColor = Color.White
        GroupBox12.Location = New Point(11, 225)
        GroupBox12.Name = "GroupBox12"
        GroupBox12.Size = New Size(295, 374)
        GroupBox12.TabIndex = 30
        GroupBox12.TabStop = False
        GroupBox12.Text = "Kích thước khác"
        ' 
        ' Label21
        ' 
        Label21.AutoSize = True
        Label21.Location = New Point(239, 233)
        Label21.Name = "Label21"
        Label21.Size = New Size(29, 13)
        Label21.TabIndex = 114
        Label21.Text = "(mm)"
        ' 
        ' txt_Y1
        ' 
        txt_Y1.Location = New Point(175, 229)
        txt_Y1.Name = "txt_Y1"
        txt_Y1.Size = New Size(50, 20)
        txt_Y1.TabIndex = 110
        txt_Y1.Text = "650"
        ' 
        ' Label22
        ' 
        Label22.AutoSize = True
        Label22.Location = New Point(17, 233)
        Label22.Name = "Label22"
        Label22.Size = New Size(99, 13)
        Label22.TabIndex = 113
        Label22.Text = "- Khoảng cách Y1 :"
        ' 
        ' Label25
        ' 
        Label25.AutoSize = True
        Label25.Location = New Point(239, 199)
        Label25.Name = "Label25"
        Label25.Size = New Size(29, 13)
        Label25.TabIndex = 112
        Label25.Text = "(mm)"
        ' 
        ' txt_X1
        ' 
        txt_X1.Location = New Point(175, 195)
        txt_X1.Name = "txt_X1"
        txt_X1.Size = New Size(50, 20)
        txt_X1.TabIndex = 109
        txt_X1.Text = "600"
        ' 
        ' Label30
        ' 
        Label30.AutoSize = True
        Label30.Location = New Point(17, 199)
        Label30.Name = "Label30"
        Label30.Size = New Size(99, 13)
        Label30.TabIndex = 111
        Label30.Text = "- Khoảng cách X1 :"
        ' 
        ' Label18
        ' 
        Label18.AutoSize = True
        Label18.Location = New Point(158, 266)
        Label18.Name = "Label18"
        Label18.Size = New Size(10, 13)
        Label18.TabIndex = 108
        Label18.Text = "-"
        ' 
        ' Label19
        ' 
        Label19.AutoSize = True
        Label19.Location = New Point(239, 267)
        Label19.Name = "Label19"
        Label19.Size = New Size(29, 13)
        Label19.TabIndex = 107
        Label19.Text = "(mm)"
        ' 
        ' txt_CDN
        ' 
        txt_CDN.Location = New Point(175, 263)
        txt_CDN.Name = "txt_CDN"
        txt_CDN.Size = New Size(50, 20)
        txt_CDN.TabIndex = 105
        txt_CDN.Text = "50"
        ' 
        ' Label20
        ' 
        Label20.AutoSize = True
        Label20.Location = New Point(17, 267)
        Label20.Name = "Label20"
        Label20.Size = New Size(72, 13)
        Label20.TabIndex = 106
        Label20.Text = "- Cao độ nền:"
        ' 
        ' Label7
        ' 
        Label7.AutoSize = True
        Label7.Location = New Point(158, 334)
        Label7.Name = "Label7"
        Label7.Size = New Size(10, 13)
        Label7.TabIndex = 104
        Label7.Text = "-"
        ' 
        ' Label10
        ' 
        Label10.AutoSize = True
        Label10.Location = New Point(239, 335)
        Label10.Name = "Label10"
        Label10.Size = New Size(29, 13)
        Label10.TabIndex = 103
        Label10.Text = "(mm)"
        ' 
        ' txt_CDG
        ' 
        txt_CDG.Location = New Point(175, 331)
        txt_CDG.Name = "txt_CDG"
        txt_CDG.Size = New Size(50, 20)
        txt_CDG.TabIndex = 101
        txt_CDG.Text = "50"
        ' 
        ' Label16
        ' 
        Label16.AutoSize = True
        Label16.Location = New Point(17, 335)
        Label16.Name = "Label16"
        Label16.Size = New Size(80, 13)
        Label16.TabIndex = 102
        Label16.Text = "- Cao độ giằng:"
        ' 
        ' Label24
        ' 
        Label24.AutoSize = True
        Label24.Location = New Point(239, 29)
        Label24.Name = "Label24"
        Label24.Size = New Size(29, 13)
        Label24.TabIndex = 50
        Label24.Text = "(mm)"
        ' 
        ' Label60
        ' 
        Label60.AutoSize = True
        Label60.Location = New Point(158, 300)
        Label60.Name = "Label60"
        Label60.Size = New Size(10, 13)
        Label60.TabIndex = 99
        Label60.Text = "-"
        ' 
        ' Label62
        ' 
        Label62.AutoSize = True
        Label62.Location = New Point(239, 301)
        Label62.Name = "Label62"
        Label62.Size = New Size(29, 13)
        Label62.TabIndex = 53
        Label62.Text = "(mm)"
        ' 
        ' Label13
        ' 
        Label13.AutoSize = True
        Label13.Location = New Point(239, 165)
        Label13.Name = "Label13"
        Label13.Size = New Size(29, 13)
        Label13.TabIndex = 47
        Label13.Text = "(mm)"
        ' 
        ' txt_CDTN
        ' 
        txt_CDTN.Location = New Point(175, 297)
        txt_CDTN.Name = "txt_CDTN"
        txt_CDTN.Size = New Size(50, 20)
        txt_CDTN.TabIndex = 51
        txt_CDTN.Text = "600"
        ' 
        ' txt_Ycc
        ' 
        txt_Ycc.Location = New Point(175, 161)
        txt_Ycc.Name = "txt_Ycc"
        txt_Ycc.Size = New Size(50, 20)
        txt_Ycc.TabIndex = 3
        txt_Ycc.Text = "800"
        ' 
        ' Label63
        ' 
        Label63.AutoSize = True
        Label63.Location = New Point(17, 301)
        Label63.Name = "Label63"
        Label63.Size = New Size(92, 13)
        Label63.TabIndex = 52
        Label63.Text = "- Cao độ tự nhiên:"
        ' 
        ' txt_Hcom
        ' 
        txt_Hcom.Location = New Point(175, 25)
        txt_Hcom.Name = "txt_Hcom"
        txt_Hcom.Size = New Size(50, 20)
        txt_Hcom.TabIndex = 7
        txt_Hcom.Text = "1250"
        ' 
        ' Label14
        ' 
        Label14.AutoSize = True
        Label14.Location = New Point(17, 165)
        Label14.Name = "Label14"
        Label14.Size = New Size(84, 13)
        Label14.TabIndex = 46
        Label14.Text = "- Vị trí trục Ycc :"
        ' 
        ' Label11
        ' 
        Label11.AutoSize = True
        Label11.Location = New Point(239, 131)
        Label11.Name = "Label11"
        Label11.Size = New Size(29, 13)
        Label11.TabIndex = 44
        Label11.Text = "(mm)"
        ' 
        ' txt_Hdm
        ' 
        txt_Hdm.Location = New Point(175, 93)
        txt_Hdm.Name = "txt_Hdm"
        txt_Hdm.Size = New Size(50, 20)
        txt_Hdm.TabIndex = 5
        txt_Hdm.Text = "300"
        ' 
        ' Label4
        ' 
        Label4.AutoSize = True
        Label4.Location = New Point(17, 97)
        Label4.Name = "Label4"
        Label4.Size = New Size(114, 13)
        Label4.TabIndex = 31
        Label4.Text = "- Cao đế móng(HDM) :"
        ' 
        ' txt_Xcc
        ' 
        txt_Xcc.Location = New Point(175, 127)
        txt_Xcc.Name = "txt_Xcc"
        txt_Xcc.Size = New Size(50, 20)
        txt_Xcc.TabIndex = 2
        txt_Xcc.Text = "750"
        ' 
        ' Label3
        ' 
        Label3.AutoSize = True
        Label3.Location = New Point(239, 97)
        Label3.Name = "Label3"
        Label3.Size = New Size(29, 13)
        Label3.TabIndex = 32
        Label3.Text = "(mm)"
        ' 
        ' Label12
        ' 
        Label12.AutoSize = True
        Label12.Location = New Point(17, 131)
        Label12.Name = "Label12"
        Label12.Size = New Size(84, 13)
        Label12.TabIndex = 43
        Label12.Text = "- Vị trí trục Xcc :"
        ' 
        ' Label8
        ' 
        Label8.AutoSize = True
        Label8.Location = New Point(17, 29)
        Label8.Name = "Label8"
        Label8.Size = New Size(120, 13)
        Label8.TabIndex = 37
        Label8.Text = "- Cao cổ móng(HCOM) :"
        ' 
        ' Label5
        ' 
        Label5.AutoSize = True
        Label5.Location = New Point(239, 63)
        Label5.Name = "Label5"
        Label5.Size = New Size(29, 13)
        Label5.TabIndex = 35
        Label5.Text = "(mm)"
        ' 
        ' txt_Hcm
        ' 
        txt_Hcm.Location = New Point(175, 59)
        txt_Hcm.Name = "txt_Hcm"
        txt_Hcm.Size = New Size(50, 20)
        txt_Hcm.TabIndex = 6
        txt_Hcm.Text = "250"
        ' 
        ' Label6
        ' 
        Label6.AutoSize = True
        Label6.Location = New Point(17, 63)
        Label6.Name = "Label6"
        Label6.Size = New Size(124, 13)
        Label6.TabIndex = 34
        Label6.Text = "- Cao cánh móng(HCM) :"
        ' 
        ' btn_XuatMatCat
        ' 
        btn_XuatMatCat.BackColor = Color.FromArgb(CByte(33), CByte(40), CByte(48))
        btn_XuatMatCat.Cursor = Cursors.Hand
        btn_XuatMatCat.FlatStyle = FlatStyle.Flat
        btn_XuatMatCat.Font = New Font("Microsoft Sans Serif", 8.25F, FontStyle.Bold, GraphicsUnit.Point, CByte(0))
        btn_XuatMatCat.ForeColor = Color.PaleGreen
        btn_XuatMatCat.Image = My.Resources.Resources.dwg
        btn_XuatMatCat.ImageAlign = ContentAlignment.MiddleLeft
        btn_XuatMatCat.Location = New Point(899, 547)
        btn_XuatMatCat.Name = "btn_XuatMatCat"
        btn_XuatMatCat.Size = New Size(70, 53)
        btn_XuatMatCat.TabIndex = 103
        btn_XuatMatCat.Text = "Vẽ mặt cắt"
        btn_XuatMatCat.TextAlign = ContentAlignment.MiddleRight
        btn_XuatMatCat.UseVisualStyleBackColor = False
        ' 
        ' GroupBox3
        ' 
        GroupBox3.Controls.Add(lbl_hamluong)
        GroupBox3.Controls.Add(txt_SL_Thep_Cy)
        GroupBox3.Controls.Add(lbl_dientich)
        GroupBox3.Controls.Add(txt_SL_Thep_Cx)
        GroupBox3.Controls.Add(lbl_SL)
        GroupBox3.Controls.Add(Label31)
        GroupBox3.Controls.Add(txt_aDai)
        GroupBox3.Controls.Add(Label32)
        GroupBox3.Controls.Add(txt_FaDai)
        GroupBox3.Controls.Add(Label33)
        GroupBox3.Controls.Add(Label88)
        GroupBox3.Controls.Add(txt_DK_Thep)
        GroupBox3.Controls.Add(Label79)
        GroupBox3.Controls.Add(Label82)
        GroupBox3.Controls.Add(Label84)
        GroupBox3.Controls.Add(Label85)
        GroupBox3.ForeColor = Color.White
        GroupBox3.Location = New Point(320, 6)
        GroupBox3.Name = "GroupBox3"
        GroupBox3.Size = New Size(274, 204)
        GroupBox3.TabIndex = 65
        GroupBox3.TabStop = False
        GroupBox3.Text = "Bố trí thép cổ cột"
        ' 
        ' lbl_hamluong
        ' 
        lbl_hamluong.AutoSize = True
        lbl_hamluong.ForeColor = Color.White
        lbl_hamluong.Location = New Point(8, 179)
        lbl_hamluong.Name = "lbl_hamluong"
        lbl_hamluong.Size = New Size(140, 13)
        lbl_hamluong.TabIndex = 92
        lbl_hamluong.Text = "- Hàm lượng cốt thép là : 0%"
        ' 
        ' txt_SL_Thep_Cy
        ' 
        txt_SL_Thep_Cy.Location = New Point(176, 51)
        txt_SL_Thep_Cy.Name = "txt_SL_Thep_Cy"
        txt_SL_Thep_Cy.Size = New Size(50, 20)
        txt_SL_Thep_Cy.TabIndex = 1
        txt_SL_Thep_Cy.Text = "0"
        ' 
        ' lbl_dientich
        ' 
        lbl_dientich.AutoSize = True
        lbl_dientich.ForeColor = Color.White
        lbl_dientich.Location = New Point(8, 160)
        lbl_dientich.Name = "lbl_dientich"
        lbl_dientich.Size = New Size(243, 13)
        lbl_dientich.TabIndex = 91
        lbl_dientich.Text = "- Tổng diện tích cốt thép đang sử dụng là : 0 cm2"
        ' 
        ' txt_SL_Thep_Cx
        ' 
        txt_SL_Thep_Cx.Location = New Point(176, 19)
        txt_SL_Thep_Cx.Name = "txt_SL_Thep_Cx"
        txt_SL_Thep_Cx.Size = New Size(50, 20)
        txt_SL_Thep_Cx.TabIndex = 0
        txt_SL_Thep_Cx.Text = "4"
        ' 
        ' lbl_SL
        ' 
        lbl_SL.AutoSize = True
        lbl_SL.ForeColor = Color.White
        lbl_SL.Location = New Point(8, 140)
        lbl_SL.Name = "lbl_SL"
        lbl_SL.Size = New Size(201, 13)
        lbl_SL.TabIndex = 90
        lbl_SL.Text = "- Đang sử dụng : 0 thanh đường kính D0"
        ' 
        ' Label31
        ' 
        Label31.AutoSize = True
        Label31.Location = New Point(232, 113)
        Label31.Name = "Label31"
        Label31.Size = New Size(29, 13)
        Label31.TabIndex = 97
        Label31.Text = "(mm)"
        ' 
        ' txt_aDai
        ' 
        txt_aDai.Location = New Point(176, 111)
        txt_aDai.Name = "txt_aDai"
        txt_aDai.Size = New Size(50, 20)
        txt_aDai.TabIndex = 3
        txt_aDai.Text = "150"
        ' 
        ' Label32
        ' 
        Label32.AutoSize = True
        Label32.Location = New Point(160, 115)
        Label32.Name = "Label32"
        Label32.Size = New Size(13, 13)
        Label32.TabIndex = 95
        Label32.Text = "a"
        ' 
        ' txt_FaDai
        ' 
        txt_FaDai.ForeColor = Color.FromArgb(CByte(0), CByte(0), CByte(64))
        txt_FaDai.FormattingEnabled = True
        txt_FaDai.Items.AddRange(New Object() {"6", "8", "10", "12", "14", "16", "18", "20", "22", "25", "28", "30"})
        txt_FaDai.Location = New Point(120, 110)
        txt_FaDai.Name = "txt_FaDai"
        txt_FaDai.Size = New Size(37, 21)
        txt_FaDai.TabIndex = 94
        txt_FaDai.Text = "6"
        ' 
        ' Label33
        ' 
        Label33.AutoSize = True
        Label33.Font = New Font("Symbol", 11.25F, FontStyle.Regular, GraphicsUnit.Point, CByte(2))
        Label33.Location = New Point(98, 110)
        Label33.Name = "Label33"
        Label33.Size = New Size(18, 19)
        Label33.TabIndex = 93
        Label33.Text = "f"
        ' 
        ' Label88
        ' 
        Label88.AutoSize = True
        Label88.Location = New Point(8, 113)
        Label88.Name = "Label88"
        Label88.Size = New Size(94, 13)
        Label88.TabIndex = 84
        Label88.Text = "- Đường kính đai :"
        ' 
        ' txt_DK_Thep
        ' 
        txt_DK_Thep.ForeColor = Color.FromArgb(CByte(0), CByte(0), CByte(64))
        txt_DK_Thep.FormattingEnabled = True
        txt_DK_Thep.Items.AddRange(New Object() {"6", "8", "10", "12", "14", "16", "18", "20", "22", "25", "28", "30"})
        txt_DK_Thep.Location = New Point(176, 80)
        txt_DK_Thep.Name = "txt_DK_Thep"
        txt_DK_Thep.Size = New Size(50, 21)
        txt_DK_Thep.TabIndex = 2
        txt_DK_Thep.Text = "18"
        ' 
        ' Label79
        ' 
        Label79.AutoSize = True
        Label79.Font = New Font("Symbol", 11.25F, FontStyle.Regular, GraphicsUnit.Point, CByte(2))
        Label79.Location = New Point(141, 81)
        Label79.Name = "Label79"
        Label79.Size = New Size(18, 19)
        Label79.TabIndex = 81
        Label79.Text = "f"
        ' 
        ' Label82
        ' 
        Label82.AutoSize = True
        Label82.Location = New Point(8, 85)
        Label82.Name = "Label82"
        Label82.Size = New Size(131, 13)
        Label82.TabIndex = 80
        Label82.Text = "- Đường kính thép chính :"
        ' 
        ' Label84
        ' 
        Label84.AutoSize = True
        Label84.Location = New Point(8, 55)
        Label84.Name = "Label84"
        Label84.Size = New Size(139, 13)
        Label84.TabIndex = 77
        Label84.Text = "- Số lượng thép phương Cy :"
        ' 
        ' Label85
        ' 
        Label85.AutoSize = True
        Label85.Location = New Point(8, 22)
        Label85.Name = "Label85"
        Label85.Size = New Size(139, 13)
        Label85.TabIndex = 76
        Label85.Text = "- Số lượng thép phương Cx :"
        ' 
        ' btn_vemong
        ' 
        btn_vemong.BackColor = Color.FromArgb(CByte(33), CByte(40), CByte(48))
        btn_vemong.Cursor = Cursors.Hand
        btn_vemong.FlatStyle = FlatStyle.Flat
        btn_vemong.Font = New Font("Microsoft Sans Serif", 8.25F, FontStyle.Bold, GraphicsUnit.Point, CByte(0))
        btn_vemong.ForeColor = Color.PaleGoldenrod
        btn_vemong.ImageAlign = ContentAlignment.MiddleLeft
        btn_vemong.Location = New Point(705, 547)
        btn_vemong.Name = "btn_vemong"
        btn_vemong.Size = New Size(70, 53)
        btn_vemong.TabIndex = 102
        btn_vemong.Text = "&Vẽ MB 1 móng"
        btn_vemong.UseVisualStyleBackColor = False
        ' 
        ' GroupBox2
        ' 
        GroupBox2.Controls.Add(cob_lop_duoi_x)
        GroupBox2.Controls.Add(txt_FaX)
        GroupBox2.Controls.Add(Label70)
        GroupBox2.Controls.Add(Label73)
        GroupBox2.Controls.Add(Label67)
        GroupBox2.Controls.Add(Label40)
        GroupBox2.Controls.Add(txt_a_Y)
        GroupBox2.Controls.Add(Label41)
        GroupBox2.Controls.Add(Label42)
        GroupBox2.Controls.Add(txt_a_X)
        GroupBox2.Controls.Add(txt_FaY)
        GroupBox2.Controls.Add(Label66)
        GroupBox2.Controls.Add(Label44)
        GroupBox2.ForeColor = Color.White
        GroupBox2.Location = New Point(320, 220)
        GroupBox2.Name = "GroupBox2"
        GroupBox2.Size = New Size(274, 111)
        GroupBox2.TabIndex = 64
        GroupBox2.TabStop = False
        GroupBox2.Text = " Bố trí thép đế móng"
        ' 
        ' cob_lop_duoi_x
        ' 
        cob_lop_duoi_x.AutoSize = True
        cob_lop_duoi_x.Checked = True
        cob_lop_duoi_x.CheckState = CheckState.Checked
        cob_lop_duoi_x.Location = New Point(13, 83)
        cob_lop_duoi_x.Name = "cob_lop_duoi_x"
        cob_lop_duoi_x.Size = New Size(164, 17)
        cob_lop_duoi_x.TabIndex = 64
        cob_lop_duoi_x.Text = "Thép lớp dưới theo phương X"
        cob_lop_duoi_x.UseVisualStyleBackColor = True
        ' 
        ' txt_FaX
        ' 
        txt_FaX.ForeColor = Color.FromArgb(CByte(0), CByte(0), CByte(64))
        txt_FaX.FormattingEnabled = True
        txt_FaX.Items.AddRange(New Object() {"6", "8", "10", "12", "14", "16", "18", "20", "22", "25", "28", "30"})
        txt_FaX.Location = New Point(120, 19)
        txt_FaX.Name = "txt_FaX"
        txt_FaX.Size = New Size(37, 21)
        txt_FaX.TabIndex = 0
        txt_FaX.Text = "10"
        ' 
        ' Label70
        ' 
        Label70.AutoSize = True
        Label70.Location = New Point(225, 54)
        Label70.Name = "Label70"
        Label70.Size = New Size(29, 13)
        Label70.TabIndex = 63
        Label70.Text = "(mm)"
        ' 
        ' Label73
        ' 
        Label73.AutoSize = True
        Label73.Location = New Point(10, 23)
        Label73.Name = "Label73"
        Label73.Size = New Size(80, 13)
        Label73.TabIndex = 52
        Label73.Text = "- Fa phương X :"
        ' 
        ' Label67
        ' 
        Label67.AutoSize = True
        Label67.Location = New Point(225, 23)
        Label67.Name = "Label67"
        Label67.Size = New Size(29, 13)
        Label67.TabIndex = 62
        Label67.Text = "(mm)"
        ' 
        ' Label40
        ' 
        Label40.AutoSize = True
        Label40.Font = New Font("Symbol", 11.25F, FontStyle.Regular, GraphicsUnit.Point, CByte(2))
        Label40.Location = New Point(98, 19)
        Label40.Name = "Label40"
        Label40.Size = New Size(18, 19)
        Label40.TabIndex = 53
        Label40.Text = "f"
        ' 
        ' txt_a_Y
        ' 
        txt_a_Y.Location = New Point(178, 50)
        txt_a_Y.Name = "txt_a_Y"
        txt_a_Y.Size = New Size(38, 20)
        txt_a_Y.TabIndex = 3
        txt_a_Y.Text = "150"
        ' 
        ' Label41
        ' 
        Label41.AutoSize = True
        Label41.Location = New Point(161, 23)
        Label41.Name = "Label41"
        Label41.Size = New Size(13, 13)
        Label41.TabIndex = 2
        Label41.Text = "a"
        ' 
        ' Label42
        ' 
        Label42.AutoSize = True
        Label42.Location = New Point(161, 53)
        Label42.Name = "Label42"
        Label42.Size = New Size(13, 13)
        Label42.TabIndex = 60
        Label42.Text = "a"
        ' 
        ' txt_a_X
        ' 
        txt_a_X.Location = New Point(178, 20)
        txt_a_X.Name = "txt_a_X"
        txt_a_X.Size = New Size(38, 20)
        txt_a_X.TabIndex = 56
        txt_a_X.Text = "150"
        ' 
        ' txt_FaY
        ' 
        txt_FaY.ForeColor = Color.FromArgb(CByte(0), CByte(0), CByte(64))
        txt_FaY.FormattingEnabled = True
        txt_FaY.Items.AddRange(New Object() {"6", "8", "10", "12", "14", "16", "18", "20", "22", "25", "28", "30"})
        txt_FaY.Location = New Point(120, 49)
        txt_FaY.Name = "txt_FaY"
        txt_FaY.Size = New Size(37, 21)
        txt_FaY.TabIndex = 1
        txt_FaY.Text = "10"
        ' 
        ' Label66
        ' 
        Label66.AutoSize = True
        Label66.Location = New Point(10, 53)
        Label66.Name = "Label66"
        Label66.Size = New Size(80, 13)
        Label66.TabIndex = 57
        Label66.Text = "- Fa phương Y :"
        ' 
        ' Label44
        ' 
        Label44.AutoSize = True
        Label44.Font = New Font("Symbol", 11.25F, FontStyle.Regular, GraphicsUnit.Point, CByte(2))
        Label44.Location = New Point(98, 49)
        Label44.Name = "Label44"
        Label44.Size = New Size(18, 19)
        Label44.TabIndex = 58
        Label44.Text = "f"
        ' 
        ' md_dung_tam
        ' 
        md_dung_tam.BorderStyle = BorderStyle.Fixed3D
        md_dung_tam.Image = CType(resources.GetObject("md_dung_tam.Image"), Image)
        md_dung_tam.Location = New Point(608, 12)
        md_dung_tam.Name = "md_dung_tam"
        md_dung_tam.Size = New Size(363, 524)
        md_dung_tam.SizeMode = PictureBoxSizeMode.StretchImage
        md_dung_tam.TabIndex = 107
        md_dung_tam.TabStop = False
        ' 
        ' md_lech_XY
        ' 
        md_lech_XY.BorderStyle = BorderStyle.Fixed3D
        md_lech_XY.Image = CType(resources.GetObject("md_lech_XY.Image"), Image)
        md_lech_XY.Location = New Point(608, 12)
        md_lech_XY.Name = "md_lech_XY"
        md_lech_XY.Size = New Size(363, 524)
        md_lech_XY.SizeMode = PictureBoxSizeMode.StretchImage
        md_lech_XY.TabIndex = 199
        md_lech_XY.TabStop = False
        ' 
        ' md_lech_Y
        ' 
        md_lech_Y.BorderStyle = BorderStyle.Fixed3D
        md_lech_Y.Image = CType(resources.GetObject("md_lech_Y.Image"), Image)
        md_lech_Y.Location = New Point(608, 12)
        md_lech_Y.Name = "md_lech_Y"
        md_lech_Y.Size = New Size(363, 524)
        md_lech_Y.SizeMode = PictureBoxSizeMode.StretchImage
        md_lech_Y.TabIndex = 198
        md_lech_Y.TabStop = False
        ' 
        ' md_lech_X
        ' 
        md_lech_X.BorderStyle = BorderStyle.Fixed3D
        md_lech_X.Image = CType(resources.GetObject("md_lech_X.Image"), Image)
        md_lech_X.Location = New Point(608, 12)
        md_lech_X.Name = "md_lech_X"
        md_lech_X.Size = New Size(363, 524)
        md_lech_X.SizeMode = PictureBoxSizeMode.StretchImage
        md_lech_X.TabIndex = 197
        md_lech_X.TabStop = False
        ' 
        ' Tab_tien_luong
        ' 
        Tab_tien_luong.BackColor = Color.White
        Tab_tien_luong.Controls.Add(LinkLabel1)
        Tab_tien_luong.Controls.Add(Label49)
        Tab_tien_luong.Controls.Add(bTKL_cad)
        Tab_tien_luong.Location = New Point(4, 22)
        Tab_tien_luong.Name = "Tab_tien_luong"
        Tab_tien_luong.Size = New Size(981, 610)
        Tab_tien_luong.TabIndex = 2
        Tab_tien_luong.Text = "Xuất khối lượng"
        ' 
        ' LinkLabel1
        ' 
        LinkLabel1.AutoSize = True
        LinkLabel1.Font = New Font("Microsoft Sans Serif", 8.25F, FontStyle.Italic, GraphicsUnit.Point, CByte(0))
        LinkLabel1.Location = New Point(361, 241)
        LinkLabel1.Name = "LinkLabel1"
        LinkLabel1.Size = New Size(256, 13)
        LinkLabel1.TabIndex = 245
        LinkLabel1.TabStop = True
        LinkLabel1.Text = "Xem video hướng dẫn xuất khối lượng theo cách mới"
        ' 
        ' Label49
        ' 
        Label49.AutoSize = True
        Label49.Font = New Font("Microsoft Sans Serif", 9.75F, FontStyle.Regular, GraphicsUnit.Point, CByte(0))
        Label49.ForeColor = Color.Black
        Label49.Location = New Point(327, 208)
        Label49.Name = "Label49"
        Label49.Size = New Size(323, 16)
        Label49.TabIndex = 244
        Label49.Text = "Click vào nút dưới để chuyển sang form lấy khối lượng"
        ' 
        ' bTKL_cad
        ' 
        bTKL_cad.BackColor = Color.FromArgb(CByte(224), CByte(224), CByte(224))
        bTKL_cad.Cursor = Cursors.Hand
        bTKL_cad.FlatStyle = FlatStyle.Flat
        bTKL_cad.Font = New Font("Microsoft Sans Serif", 8.25F, FontStyle.Regular, GraphicsUnit.Point, CByte(0))
        bTKL_cad.ForeColor = Color.Black
        bTKL_cad.Image = My.Resources.Resources.MMU_201_CE6E016x16
        bTKL_cad.ImageAlign = ContentAlignment.MiddleLeft
        bTKL_cad.Location = New Point(418, 277)
        bTKL_cad.Name = "bTKL_cad"
        bTKL_cad.Size = New Size(115, 40)
        bTKL_cad.TabIndex = 243
        bTKL_cad.Text = "        Lấy khối lượng từ bản vẽ"
        bTKL_cad.TextAlign = ContentAlignment.MiddleRight
        bTKL_cad.UseVisualStyleBackColor = False
        ' 
        ' TabPage2
        ' 
        TabPage2.BackColor = Color.FromArgb(CByte(59), CByte(68), CByte(83))
        TabPage2.Controls.Add(cThepDaiShop)
        TabPage2.Controls.Add(grCuTram)
        TabPage2.Controls.Add(GroupBox1)
        TabPage2.Location = New Point(4, 22)
        TabPage2.Name = "TabPage2"
        TabPage2.Padding = New Padding(3)
        TabPage2.Size = New Size(981, 610)
        TabPage2.TabIndex = 3
        TabPage2.Text = "Cài đặt"
        ' 
        ' grCuTram
        ' 
        grCuTram.Controls.Add(Label46)
        grCuTram.Controls.Add(txt_DayDemCat)
        grCuTram.Controls.Add(Label47)
        grCuTram.Controls.Add(Label45)
        grCuTram.Controls.Add(Label43)
        grCuTram.Controls.Add(Label39)
        grCuTram.Controls.Add(txt_MatdoCu)
        grCuTram.Controls.Add(Label38)
        grCuTram.Controls.Add(txt_DKcu)
        grCuTram.Controls.Add(Label36)
        grCuTram.Controls.Add(txt_Lcu)
        grCuTram.Controls.Add(Label37)
        grCuTram.ForeColor = Color.White
        grCuTram.Location = New Point(399, 18)
        grCuTram.Name = "grCuTram"
        grCuTram.Size = New Size(284, 339)
        grCuTram.TabIndex = 116
        grCuTram.TabStop = False
        grCuTram.Text = "Thông tin cừ tràm"
        ' 
        ' Label46
        ' 
        Label46.AutoSize = True
        Label46.Location = New Point(212, 132)
        Label46.Name = "Label46"
        Label46.Size = New Size(29, 13)
        Label46.TabIndex = 127
        Label46.Text = "(mm)"
        ' 
        ' txt_DayDemCat
        ' 
        txt_DayDemCat.Location = New Point(144, 129)
        txt_DayDemCat.Name = "txt_DayDemCat"
        txt_DayDemCat.Size = New Size(50, 20)
        txt_DayDemCat.TabIndex = 126
        txt_DayDemCat.Text = "200"
        ' 
        ' Label47
        ' 
        Label47.AutoSize = True
        Label47.Location = New Point(10, 132)
        Label47.Name = "Label47"
        Label47.Size = New Size(94, 13)
        Label47.TabIndex = 125
        Label47.Text = "- Dày lớp đệm cát:"
        ' 
        ' Label45
        ' 
        Label45.AutoSize = True
        Label45.Location = New Point(212, 96)
        Label45.Name = "Label45"
        Label45.Size = New Size(55, 13)
        Label45.TabIndex = 124
        Label45.Text = "(cây / m2)"
        ' 
        ' Label43
        ' 
        Label43.AutoSize = True
        Label43.Location = New Point(212, 62)
        Label43.Name = "Label43"
        Label43.Size = New Size(29, 13)
        Label43.TabIndex = 124
        Label43.Text = "(mm)"
        ' 
        ' Label39
        ' 
        Label39.AutoSize = True
        Label39.Location = New Point(212, 26)
        Label39.Name = "Label39"
        Label39.Size = New Size(29, 13)
        Label39.TabIndex = 123
        Label39.Text = "(mm)"
        ' 
        ' txt_MatdoCu
        ' 
        txt_MatdoCu.Location = New Point(144, 93)
        txt_MatdoCu.Name = "txt_MatdoCu"
        txt_MatdoCu.Size = New Size(50, 20)
        txt_MatdoCu.TabIndex = 122
        txt_MatdoCu.Text = "30"
        ' 
        ' Label38
        ' 
        Label38.AutoSize = True
        Label38.Location = New Point(10, 96)
        Label38.Name = "Label38"
        Label38.Size = New Size(88, 13)
        Label38.TabIndex = 121
        Label38.Text = "- Mật độ cừ tràm:"
        ' 
        ' txt_DKcu
        ' 
        txt_DKcu.Location = New Point(144, 59)
        txt_DKcu.Name = "txt_DKcu"
        txt_DKcu.Size = New Size(50, 20)
        txt_DKcu.TabIndex = 120
        txt_DKcu.Text = "50"
        ' 
        ' Label36
        ' 
        Label36.AutoSize = True
        Label36.Location = New Point(10, 62)
        Label36.Name = "Label36"
        Label36.Size = New Size(111, 13)
        Label36.TabIndex = 119
        Label36.Text = "- Đường kính cừ tràm:"
        ' 
        ' txt_Lcu
        ' 
        txt_Lcu.Location = New Point(144, 24)
        txt_Lcu.Name = "txt_Lcu"
        txt_Lcu.Size = New Size(50, 20)
        txt_Lcu.TabIndex = 118
        txt_Lcu.Text = "5000"
        ' 
        ' Label37
        ' 
        Label37.AutoSize = True
        Label37.Location = New Point(10, 27)
        Label37.Name = "Label37"
        Label37.Size = New Size(98, 13)
        Label37.TabIndex = 52
        Label37.Text = "- Chiều dài cừ tràm:"
        ' 
        ' GroupBox1
        ' 
        GroupBox1.Controls.Add(Label34)
        GroupBox1.Controls.Add(txt_bvc)
        GroupBox1.Controls.Add(Label35)
        GroupBox1.Controls.Add(cob_ThepDeCoNeo)
        GroupBox1.Controls.Add(cob_MongNhaCongNghiep)
        GroupBox1.Controls.Add(cob_ThepCotSoLe)
        GroupBox1.Controls.Add(Label15)
        GroupBox1.Controls.Add(txt_bv)
        GroupBox1.Controls.Add(Label23)
        GroupBox1.Controls.Add(Label1)
        GroupBox1.Controls.Add(Label9)
        GroupBox1.Controls.Add(txt_btl)
        GroupBox1.Controls.Add(Label2)
        GroupBox1.Controls.Add(cob_Giang)
        GroupBox1.Controls.Add(txt_Hgiang)
        GroupBox1.Controls.Add(cob_HaiLopThepDe)
        GroupBox1.Controls.Add(rdb_MongCuTram)
        GroupBox1.Controls.Add(rdb_MongDemCat)
        GroupBox1.Controls.Add(rdb_MongThuong)
        GroupBox1.ForeColor = Color.White
        GroupBox1.Location = New Point(7, 18)
        GroupBox1.Margin = New Padding(2)
        GroupBox1.Name = "GroupBox1"
        GroupBox1.Padding = New Padding(2)
        GroupBox1.Size = New Size(371, 339)
        GroupBox1.TabIndex = 62
        GroupBox1.TabStop = False
        GroupBox1.Text = "Cài đặt móng"
        ' 
        ' Label34
        ' 
        Label34.AutoSize = True
        Label34.Location = New Point(233, 286)
        Label34.Name = "Label34"
        Label34.Size = New Size(29, 13)
        Label34.TabIndex = 130
        Label34.Text = "(mm)"
        ' 
        ' txt_bvc
        ' 
        txt_bvc.Location = New Point(169, 282)
        txt_bvc.Name = "txt_bvc"
        txt_bvc.Size = New Size(50, 20)
        txt_bvc.TabIndex = 128
        txt_bvc.Text = "25"
        ' 
        ' Label35
        ' 
        Label35.AutoSize = True
        Label35.Location = New Point(14, 281)
        Label35.Name = "Label35"
        Label35.Size = New Size(112, 13)
        Label35.TabIndex = 129
        Label35.Text = "- Lớp bảo vệ thép cột:"
        ' 
        ' cob_ThepDeCoNeo
        ' 
        cob_ThepDeCoNeo.AutoSize = True
        cob_ThepDeCoNeo.Location = New Point(14, 157)
        cob_ThepDeCoNeo.Name = "cob_ThepDeCoNeo"
        cob_ThepDeCoNeo.Size = New Size(155, 17)
        cob_ThepDeCoNeo.TabIndex = 127
        cob_ThepDeCoNeo.Text = "Thép đế móng có móc neo"
        cob_ThepDeCoNeo.UseVisualStyleBackColor = True
        ' 
        ' cob_MongNhaCongNghiep
        ' 
        cob_MongNhaCongNghiep.AutoSize = True
        cob_MongNhaCongNghiep.Location = New Point(14, 190)
        cob_MongNhaCongNghiep.Name = "cob_MongNhaCongNghiep"
        cob_MongNhaCongNghiep.Size = New Size(136, 17)
        cob_MongNhaCongNghiep.TabIndex = 126
        cob_MongNhaCongNghiep.Text = "Móng nhà công nghiệp"
        cob_MongNhaCongNghiep.UseVisualStyleBackColor = True
        ' 
        ' cob_ThepCotSoLe
        ' 
        cob_ThepCotSoLe.AutoSize = True
        cob_ThepCotSoLe.Location = New Point(14, 91)
        cob_ThepCotSoLe.Name = "cob_ThepCotSoLe"
        cob_ThepCotSoLe.Size = New Size(111, 17)
        cob_ThepCotSoLe.TabIndex = 125
        cob_ThepCotSoLe.Text = "Thép cột nối so le"
        cob_ThepCotSoLe.UseVisualStyleBackColor = True
        ' 
        ' Label15
        ' 
        Label15.AutoSize = True
        Label15.Location = New Point(233, 254)
        Label15.Name = "Label15"
        Label15.Size = New Size(29, 13)
        Label15.TabIndex = 124
        Label15.Text = "(mm)"
        ' 
        ' txt_bv
        ' 
        txt_bv.Location = New Point(169, 250)
        txt_bv.Name = "txt_bv"
        txt_bv.Size = New Size(50, 20)
        txt_bv.TabIndex = 122
        txt_bv.Text = "50"
        ' 
        ' Label23
        ' 
        Label23.AutoSize = True
        Label23.Location = New Point(14, 252)
        Label23.Name = "Label23"
        Label23.Size = New Size(142, 13)
        Label23.TabIndex = 123
        Label23.Text = "- Lớp bảo vệ thép đế móng :"
        ' 
        ' Label1
        ' 
        Label1.AutoSize = True
        Label1.Location = New Point(233, 221)
        Label1.Name = "Label1"
        Label1.Size = New Size(29, 13)
        Label1.TabIndex = 119
        Label1.Text = "(mm)"
        ' 
        ' Label9
        ' 
        Label9.AutoSize = True
        Label9.Location = New Point(233, 60)
        Label9.Name = "Label9"
        Label9.Size = New Size(29, 13)
        Label9.TabIndex = 121
        Label9.Text = "(mm)"
        ' 
        ' txt_btl
        ' 
        txt_btl.Location = New Point(169, 217)
        txt_btl.Name = "txt_btl"
        txt_btl.Size = New Size(50, 20)
        txt_btl.TabIndex = 116
        txt_btl.Text = "100"
        ' 
        ' Label2
        ' 
        Label2.AutoSize = True
        Label2.Location = New Point(14, 223)
        Label2.Name = "Label2"
        Label2.Size = New Size(87, 13)
        Label2.TabIndex = 118
        Label2.Text = "- Lớp bê tông lót:"
        ' 
        ' cob_Giang
        ' 
        cob_Giang.AutoSize = True
        cob_Giang.Checked = True
        cob_Giang.CheckState = CheckState.Checked
        cob_Giang.Location = New Point(14, 58)
        cob_Giang.Name = "cob_Giang"
        cob_Giang.Size = New Size(139, 17)
        cob_Giang.TabIndex = 75
        cob_Giang.Text = "Bố trí giằng / cao giằng"
        cob_Giang.UseVisualStyleBackColor = True
        ' 
        ' txt_Hgiang
        ' 
        txt_Hgiang.Location = New Point(169, 56)
        txt_Hgiang.Name = "txt_Hgiang"
        txt_Hgiang.Size = New Size(50, 20)
        txt_Hgiang.TabIndex = 117
        txt_Hgiang.Text = "300"
        ' 
        ' cob_HaiLopThepDe
        ' 
        cob_HaiLopThepDe.AutoSize = True
        cob_HaiLopThepDe.Location = New Point(14, 124)
        cob_HaiLopThepDe.Name = "cob_HaiLopThepDe"
        cob_HaiLopThepDe.Size = New Size(119, 17)
        cob_HaiLopThepDe.TabIndex = 74
        cob_HaiLopThepDe.Text = "Đế móng thép 2 lớp"
        cob_HaiLopThepDe.UseVisualStyleBackColor = True
        ' 
        ' rdb_MongCuTram
        ' 
        rdb_MongCuTram.AutoSize = True
        rdb_MongCuTram.Location = New Point(251, 25)
        rdb_MongCuTram.Margin = New Padding(2)
        rdb_MongCuTram.Name = "rdb_MongCuTram"
        rdb_MongCuTram.Size = New Size(105, 17)
        rdb_MongCuTram.TabIndex = 72
        rdb_MongCuTram.Text = "Móng có cừ tràm"
        rdb_MongCuTram.UseVisualStyleBackColor = True
        ' 
        ' rdb_MongDemCat
        ' 
        rdb_MongDemCat.AutoSize = True
        rdb_MongDemCat.Location = New Point(127, 25)
        rdb_MongDemCat.Margin = New Padding(2)
        rdb_MongDemCat.Name = "rdb_MongDemCat"
        rdb_MongDemCat.Size = New Size(94, 17)
        rdb_MongDemCat.TabIndex = 62
        rdb_MongDemCat.Text = "Móng đệm cát"
        rdb_MongDemCat.UseVisualStyleBackColor = True
        ' 
        ' rdb_MongThuong
        ' 
        rdb_MongThuong.AutoSize = True
        rdb_MongThuong.Checked = True
        rdb_MongThuong.Location = New Point(14, 25)
        rdb_MongThuong.Margin = New Padding(2)
        rdb_MongThuong.Name = "rdb_MongThuong"
        rdb_MongThuong.Size = New Size(88, 17)
        rdb_MongThuong.TabIndex = 61
        rdb_MongThuong.TabStop = True
        rdb_MongThuong.Text = "Móng thường"
        rdb_MongThuong.UseVisualStyleBackColor = True
        ' 
        ' ErrorProvider1
        ' 
        ErrorProvider1.ContainerControl = Me
        ' 
        ' GroupBox6
        ' 
        GroupBox6.Controls.Add(txtSLCx1)
        GroupBox6.Controls.Add(txtSLCy1)
        GroupBox6.Controls.Add(Label48)
        GroupBox6.Controls.Add(CheckBox1)
        GroupBox6.Controls.Add(txtdktruc)
        GroupBox6.Controls.Add(CheckBox2)
        GroupBox6.ForeColor = Color.White
        GroupBox6.Location = New Point(1088, 261)
        GroupBox6.Margin = New Padding(2)
        GroupBox6.Name = "GroupBox6"
        GroupBox6.Padding = New Padding(2)
        GroupBox6.Size = New Size(302, 88)
        GroupBox6.TabIndex = 117
        GroupBox6.TabStop = False
        ' 
        ' txtSLCx1
        ' 
        txtSLCx1.FormattingEnabled = True
        txtSLCx1.Location = New Point(13, 18)
        txtSLCx1.Name = "txtSLCx1"
        txtSLCx1.Size = New Size(46, 21)
        txtSLCx1.TabIndex = 92
        ' 
        ' txtSLCy1
        ' 
        txtSLCy1.FormattingEnabled = True
        txtSLCy1.Location = New Point(13, 45)
        txtSLCy1.Name = "txtSLCy1"
        txtSLCy1.Size = New Size(46, 21)
        txtSLCy1.TabIndex = 93
        ' 
        ' Label48
        ' 
        Label48.AutoSize = True
        Label48.Location = New Point(118, 18)
        Label48.Name = "Label48"
        Label48.Size = New Size(85, 13)
        Label48.TabIndex = 88
        Label48.Text = "Đường kính trục"
        ' 
        ' CheckBox1
        ' 
        CheckBox1.AutoSize = True
        CheckBox1.Location = New Point(121, 40)
        CheckBox1.Name = "CheckBox1"
        CheckBox1.Size = New Size(151, 17)
        CheckBox1.TabIndex = 87
        CheckBox1.Text = "Số lượng có tính cả trục X"
        CheckBox1.UseVisualStyleBackColor = True
        ' 
        ' txtdktruc
        ' 
        txtdktruc.Location = New Point(218, 15)
        txtdktruc.Name = "txtdktruc"
        txtdktruc.Size = New Size(48, 20)
        txtdktruc.TabIndex = 89
        txtdktruc.Text = "6"
        ' 
        ' CheckBox2
        ' 
        CheckBox2.AutoSize = True
        CheckBox2.Location = New Point(121, 62)
        CheckBox2.Name = "CheckBox2"
        CheckBox2.Size = New Size(154, 17)
        CheckBox2.TabIndex = 90
        CheckBox2.Text = "Auto resize diameter of axis"
        CheckBox2.UseVisualStyleBackColor = True
        ' 
        ' cThepDaiShop
        ' 
        cThepDaiShop.AutoSize = True
        cThepDaiShop.ForeColor = Color.FromArgb(CByte(255), CByte(255), CByte(128))
        cThepDaiShop.Location = New Point(21, 382)
        cThepDaiShop.Name = "cThepDaiShop"
        cThepDaiShop.Size = New Size(198, 17)
        cThepDaiShop.TabIndex = 118
        cThepDaiShop.Text = "Bố trí thép móng kiểu Shop Drawing"
        cThepDaiShop.UseVisualStyleBackColor = True
        ' 
        ' btn_VeMongDon
        ' 
        btn_VeMongDon.BackColor = Color.FromArgb(CByte(33), CByte(40), CByte(48))
        btn_VeMongDon.Cursor = Cursors.Hand
        btn_VeMongDon.FlatStyle = FlatStyle.Flat
        btn_VeMongDon.Font = New Font("Microsoft Sans Serif", 8.25F, FontStyle.Bold, GraphicsUnit.Point, CByte(0))
        btn_VeMongDon.ForeColor = Color.PaleGoldenrod
        btn_VeMongDon.ImageAlign = ContentAlignment.MiddleLeft
        btn_VeMongDon.Location = New Point(522, 547)
        btn_VeMongDon.Name = "btn_VeMongDon"
        btn_VeMongDon.Size = New Size(63, 53)
        btn_VeMongDon.TabIndex = 263
        btn_VeMongDon.Text = "Vẽ móng"
        btn_VeMongDon.UseVisualStyleBackColor = False
        ' 
        ' MongDonNew
        ' 
        AutoScaleDimensions = New SizeF(6F, 13F)
        AutoScaleMode = AutoScaleMode.Font
        BackColor = Color.FromArgb(CByte(59), CByte(68), CByte(83))
        ClientSize = New Size(989, 674)
        Controls.Add(GroupBox6)
        Controls.Add(ToolStrip1)
        Controls.Add(TabControl1)
        Name = "MongDonNew"
        Text = "sxCAD-Thiết kế móng đơn | www.altarix.com"
        ToolStrip1.ResumeLayout(False)
        ToolStrip1.PerformLayout()
        TabControl1.ResumeLayout(False)
        TabPage1.ResumeLayout(False)
        TabPage1.PerformLayout()
        CType(Pic1, ComponentModel.ISupportInitialize).EndInit()
        GroupBox5.ResumeLayout(False)
        GroupBox5.PerformLayout()
        GroupBox12.ResumeLayout(False)
        GroupBox12.PerformLayout()
        GroupBox3.ResumeLayout(False)
        GroupBox3.PerformLayout()
        GroupBox2.ResumeLayout(False)
        GroupBox2.PerformLayout()
        CType(md_dung_tam, ComponentModel.ISupportInitialize).EndInit()
        CType(md_lech_XY, ComponentModel.ISupportInitialize).EndInit()
        CType(md_lech_Y, ComponentModel.ISupportInitialize).EndInit()
        CType(md_lech_X, ComponentModel.ISupportInitialize).EndInit()
        Tab_tien_luong.ResumeLayout(False)
        Tab_tien_luong.PerformLayout()
        TabPage2.ResumeLayout(False)
        TabPage2.PerformLayout()
        grCuTram.ResumeLayout(False)
        grCuTram.PerformLayout()
        GroupBox1.ResumeLayout(False)
        GroupBox1.PerformLayout()
        CType(ErrorProvider1, ComponentModel.ISupportInitialize).EndInit()
        GroupBox6.ResumeLayout(False)
        GroupBox6.PerformLayout()
        ResumeLayout(False)
        PerformLayout()
    End Sub

End Class
