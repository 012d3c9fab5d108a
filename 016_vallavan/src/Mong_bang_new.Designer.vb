Partial Class Mong_bang_new
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Mong_bang_new))
        Me.ToolStrip1 = New System.Windows.Forms.ToolStrip()
        Me.ts_Open = New System.Windows.Forms.ToolStripLabel()
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.ts_Save = New System.Windows.Forms.ToolStripLabel()
        Me.ToolStripSeparator5 = New System.Windows.Forms.ToolStripSeparator()
        Me.TS_SaveAs = New System.Windows.Forms.ToolStripLabel()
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
        Me.btn_ve_toan_bo_mong = New System.Windows.Forms.Button()
        Me.TabControl1 = New System.Windows.Forms.TabControl()
        Me.TabPage1 = New System.Windows.Forms.TabPage()
        Me.GroupBox15 = New System.Windows.Forms.GroupBox()
        Me.btnSua = New System.Windows.Forms.Button()
        Me.btn_Get_dataX = New System.Windows.Forms.Button()
        Me.btn_Get_dataY = New System.Windows.Forms.Button()
        Me.btn_del_all = New System.Windows.Forms.Button()
        Me.txt_TrucMB = New System.Windows.Forms.TextBox()
        Me.btnXoa = New System.Windows.Forms.Button()
        Me.txt_Phai = New System.Windows.Forms.TextBox()
        Me.Label69 = New System.Windows.Forms.Label()
        Me.Label76 = New System.Windows.Forms.Label()
        Me.txt_Trai = New System.Windows.Forms.TextBox()
        Me.btnThem = New System.Windows.Forms.Button()
        Me.txt_L_phu = New System.Windows.Forms.TextBox()
        Me.Liv_MB = New System.Windows.Forms.ListView()
        Me.ColumnHeader5 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ColumnHeader6 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ColumnHeader7 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ColumnHeader4 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ColumnHeader8 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.Label71 = New System.Windows.Forms.Label()
        Me.Label70 = New System.Windows.Forms.Label()
        Me.cob_dam_mep = New System.Windows.Forms.CheckBox()
        Me.PicMB = New System.Windows.Forms.PictureBox()
        Me.GroupBox6 = New System.Windows.Forms.GroupBox()
        Me.txtL = New System.Windows.Forms.TextBox()
        Me.CheckBox1 = New System.Windows.Forms.CheckBox()
        Me.GroupBox7 = New System.Windows.Forms.GroupBox()
        Me.Label37 = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.txtdktruc = New System.Windows.Forms.TextBox()
        Me.Lech_2_ben = New System.Windows.Forms.RadioButton()
        Me.Thong_thuong = New System.Windows.Forms.RadioButton()
        Me.Lech_TRAI1 = New System.Windows.Forms.RadioButton()
        Me.Lech_PHAI1 = New System.Windows.Forms.RadioButton()
        Me.TabPage2 = New System.Windows.Forms.TabPage()
        Me.PictureBox1 = New System.Windows.Forms.PictureBox()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.Label55 = New System.Windows.Forms.Label()
        Me.txtCDCC = New System.Windows.Forms.TextBox()
        Me.Label62 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.txtCDTN = New System.Windows.Forms.TextBox()
        Me.Label38 = New System.Windows.Forms.Label()
        Me.txt_B1 = New System.Windows.Forms.TextBox()
        Me.Label17 = New System.Windows.Forms.Label()
        Me.txtCDM = New System.Windows.Forms.TextBox()
        Me.Label18 = New System.Windows.Forms.Label()
        Me.Label15 = New System.Windows.Forms.Label()
        Me.txtBD = New System.Windows.Forms.TextBox()
        Me.Label16 = New System.Windows.Forms.Label()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.txtHD = New System.Windows.Forms.TextBox()
        Me.Label14 = New System.Windows.Forms.Label()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.txtH2 = New System.Windows.Forms.TextBox()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.txtH1 = New System.Windows.Forms.TextBox()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.txtB = New System.Windows.Forms.TextBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.GroupBox4 = New System.Windows.Forms.GroupBox()
        Me.cb_TietKiem6 = New System.Windows.Forms.CheckBox()
        Me.cb_TietKiem5 = New System.Windows.Forms.CheckBox()
        Me.cb_TietKiem4 = New System.Windows.Forms.CheckBox()
        Me.SL5 = New System.Windows.Forms.TextBox()
        Me.cb_TietKiem3 = New System.Windows.Forms.CheckBox()
        Me.ADai = New System.Windows.Forms.TextBox()
        Me.Label23 = New System.Windows.Forms.Label()
        Me.Label29 = New System.Windows.Forms.Label()
        Me.Fi5 = New System.Windows.Forms.ComboBox()
        Me.COB_5 = New System.Windows.Forms.CheckBox()
        Me.Label30 = New System.Windows.Forms.Label()
        Me.SL6 = New System.Windows.Forms.TextBox()
        Me.FiDai = New System.Windows.Forms.ComboBox()
        Me.Label24 = New System.Windows.Forms.Label()
        Me.Label31 = New System.Windows.Forms.Label()
        Me.Fi6 = New System.Windows.Forms.ComboBox()
        Me.SL4 = New System.Windows.Forms.TextBox()
        Me.COB_6 = New System.Windows.Forms.CheckBox()
        Me.Label25 = New System.Windows.Forms.Label()
        Me.Fi4 = New System.Windows.Forms.ComboBox()
        Me.Label26 = New System.Windows.Forms.Label()
        Me.SL3 = New System.Windows.Forms.TextBox()
        Me.Label27 = New System.Windows.Forms.Label()
        Me.Fi3 = New System.Windows.Forms.ComboBox()
        Me.Label28 = New System.Windows.Forms.Label()
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.A2 = New System.Windows.Forms.TextBox()
        Me.Label20 = New System.Windows.Forms.Label()
        Me.Label21 = New System.Windows.Forms.Label()
        Me.Fi2 = New System.Windows.Forms.ComboBox()
        Me.Label22 = New System.Windows.Forms.Label()
        Me.A1 = New System.Windows.Forms.TextBox()
        Me.Label41 = New System.Windows.Forms.Label()
        Me.Label40 = New System.Windows.Forms.Label()
        Me.Fi1 = New System.Windows.Forms.ComboBox()
        Me.Label19 = New System.Windows.Forms.Label()
        Me.mc_lech_phai = New System.Windows.Forms.RadioButton()
        Me.mc_lech_trai = New System.Windows.Forms.RadioButton()
        Me.mc_thuong = New System.Windows.Forms.RadioButton()
        Me.GroupBox5 = New System.Windows.Forms.GroupBox()
        Me.A8 = New System.Windows.Forms.TextBox()
        Me.Label34 = New System.Windows.Forms.Label()
        Me.Label35 = New System.Windows.Forms.Label()
        Me.Fi8 = New System.Windows.Forms.ComboBox()
        Me.Label36 = New System.Windows.Forms.Label()
        Me.SL7 = New System.Windows.Forms.TextBox()
        Me.Label32 = New System.Windows.Forms.Label()
        Me.Fi7 = New System.Windows.Forms.ComboBox()
        Me.Label33 = New System.Windows.Forms.Label()
        Me.COB_7_8 = New System.Windows.Forms.CheckBox()
        Me.pic_mb_phai = New System.Windows.Forms.PictureBox()
        Me.pic_mb_trai = New System.Windows.Forms.PictureBox()
        Me.pic_mb_ok = New System.Windows.Forms.PictureBox()
        Me.TabPage4 = New System.Windows.Forms.TabPage()
        Me.GroupBox11 = New System.Windows.Forms.GroupBox()
        Me.bVe1CC = New System.Windows.Forms.Button()
        Me.bVeNhieuCC = New System.Windows.Forms.Button()
        Me.btn_sua_cc = New System.Windows.Forms.Button()
        Me.Ten_CC = New System.Windows.Forms.TextBox()
        Me.btn_XoaHet_cc = New System.Windows.Forms.Button()
        Me.Label79 = New System.Windows.Forms.Label()
        Me.btn_xoa_cc = New System.Windows.Forms.Button()
        Me.btn_them_cc = New System.Windows.Forms.Button()
        Me.lib_cc = New System.Windows.Forms.ListBox()
        Me.SL_fa3 = New System.Windows.Forms.ComboBox()
        Me.SL_fa2 = New System.Windows.Forms.ComboBox()
        Me.Label63 = New System.Windows.Forms.Label()
        Me.A_dai = New System.Windows.Forms.TextBox()
        Me.Label43 = New System.Windows.Forms.Label()
        Me.Label44 = New System.Windows.Forms.Label()
        Me.DK_dai = New System.Windows.Forms.ComboBox()
        Me.Label45 = New System.Windows.Forms.Label()
        Me.Label46 = New System.Windows.Forms.Label()
        Me.Label56 = New System.Windows.Forms.Label()
        Me.SL_fa1 = New System.Windows.Forms.TextBox()
        Me.Label47 = New System.Windows.Forms.Label()
        Me.DK_fa1 = New System.Windows.Forms.ComboBox()
        Me.Label48 = New System.Windows.Forms.Label()
        Me.SL_CC = New System.Windows.Forms.TextBox()
        Me.Label75 = New System.Windows.Forms.Label()
        Me.GroupBox12 = New System.Windows.Forms.GroupBox()
        Me.PictureBox4 = New System.Windows.Forms.PictureBox()
        Me.GroupBox13 = New System.Windows.Forms.GroupBox()
        Me.PictureBox3 = New System.Windows.Forms.PictureBox()
        Me.TabPage5 = New System.Windows.Forms.TabPage()
        Me.TabPage6 = New System.Windows.Forms.TabPage()
        Me.cb_NoiSoLeCC = New System.Windows.Forms.CheckBox()
        Me.cob_dai_Kep = New System.Windows.Forms.CheckBox()
        Me.cb_Thep_Lat_Nguoc = New System.Windows.Forms.CheckBox()
        Me.cb_Kieu_bo_tri_dai = New System.Windows.Forms.CheckBox()
        Me.cb_Moc_thep_de = New System.Windows.Forms.CheckBox()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.BoSungGoi = New System.Windows.Forms.TextBox()
        Me.Label93 = New System.Windows.Forms.Label()
        Me.Label94 = New System.Windows.Forms.Label()
        Me.Label95 = New System.Windows.Forms.Label()
        Me.BoSungNhip = New System.Windows.Forms.TextBox()
        Me.Label96 = New System.Windows.Forms.Label()
        Me.Label78 = New System.Windows.Forms.Label()
        Me.txt_CaoHcc = New System.Windows.Forms.TextBox()
        Me.Label77 = New System.Windows.Forms.Label()
        Me.txt_RongYcc = New System.Windows.Forms.TextBox()
        Me.btn_Get_dataMB = New System.Windows.Forms.Button()
        Me.lb_MB = New System.Windows.Forms.ListBox()
        Me.txtSoLuong = New System.Windows.Forms.TextBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.txtTenCauKien = New System.Windows.Forms.TextBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label68 = New System.Windows.Forms.Label()
        Me.txt_MepTraiDenTim = New System.Windows.Forms.TextBox()
        Me.Label72 = New System.Windows.Forms.Label()
        Me.txt_RongXcc = New System.Windows.Forms.TextBox()
        Me.btnVe = New System.Windows.Forms.Button()
        Me.SuaMB = New System.Windows.Forms.Button()
        Me.XoaHetMB = New System.Windows.Forms.Button()
        Me.XoaMB = New System.Windows.Forms.Button()
        Me.ThemMB = New System.Windows.Forms.Button()
        Me.GroupBox14 = New System.Windows.Forms.GroupBox()
        Me.LinkLabel1 = New System.Windows.Forms.LinkLabel()
        Me.Label49 = New System.Windows.Forms.Label()
        Me.bTKL_cad = New System.Windows.Forms.Button()
        Me.ToolStrip1.SuspendLayout()
        Me.TabControl1.SuspendLayout()
        Me.TabPage1.SuspendLayout()
        Me.GroupBox15.SuspendLayout()
        CType(Me.PicMB, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox6.SuspendLayout()
        Me.GroupBox7.SuspendLayout()
        Me.TabPage2.SuspendLayout()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox2.SuspendLayout()
        Me.GroupBox4.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        Me.GroupBox5.SuspendLayout()
        CType(Me.pic_mb_phai, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.pic_mb_trai, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.pic_mb_ok, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabPage4.SuspendLayout()
        Me.GroupBox11.SuspendLayout()
        Me.GroupBox12.SuspendLayout()
        CType(Me.PictureBox4, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox13.SuspendLayout()
        CType(Me.PictureBox3, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabPage5.SuspendLayout()
        Me.TabPage6.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox14.SuspendLayout()
        Me.SuspendLayout()
        '
        'ToolStrip1
        '
        Me.ToolStrip1.ImageScalingSize = New System.Drawing.Size(30, 30)
        Me.ToolStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ts_Open, Me.ToolStripSeparator1, Me.ts_Save, Me.ToolStripSeparator5, Me.TS_SaveAs, Me.ToolStripSeparator2, Me.tsb_zalo, Me.ToolStripSeparator4, Me.tsb_facebook, Me.ToolStripSeparator6, Me.tsb_youtube, Me.ToolStripSeparator3, Me.tsb_web, Me.ToolStripSeparator8, Me.tsb_cad, Me.ToolStripSeparator7, Me.tsb_link_video})
        Me.ToolStrip1.Location = New System.Drawing.Point(0, 0)
        Me.ToolStrip1.Name = "ToolStrip1"
        Me.ToolStrip1.Size = New System.Drawing.Size(1366, 33)
        Me.ToolStrip1.TabIndex = 208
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
        'ToolStripSeparator5
        '
        Me.ToolStripSeparator5.Name = "ToolStripSeparator5"
        Me.ToolStripSeparator5.Size = New System.Drawing.Size(6, 33)
        '
        'TS_SaveAs
        '
        Me.TS_SaveAs.ForeColor = System.Drawing.Color.Black
        Me.TS_SaveAs.Image = CType(resources.GetObject("TS_SaveAs.Image"), System.Drawing.Image)
        Me.TS_SaveAs.Name = "TS_SaveAs"
        Me.TS_SaveAs.Size = New System.Drawing.Size(77, 30)
        Me.TS_SaveAs.Text = "Save As"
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
        'btn_ve_toan_bo_mong
        '
        Me.btn_ve_toan_bo_mong.BackColor = System.Drawing.Color.FromArgb(CType(CType(33, Byte), Integer), CType(CType(40, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.btn_ve_toan_bo_mong.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btn_ve_toan_bo_mong.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btn_ve_toan_bo_mong.ForeColor = System.Drawing.Color.White
        Me.btn_ve_toan_bo_mong.Image = My.Resources.Resources.khac
        Me.btn_ve_toan_bo_mong.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btn_ve_toan_bo_mong.Location = New System.Drawing.Point(100, 464)
        Me.btn_ve_toan_bo_mong.Margin = New System.Windows.Forms.Padding(2)
        Me.btn_ve_toan_bo_mong.Name = "btn_ve_toan_bo_mong"
        Me.btn_ve_toan_bo_mong.Size = New System.Drawing.Size(139, 48)
        Me.btn_ve_toan_bo_mong.TabIndex = 207
        Me.btn_ve_toan_bo_mong.Text = "Xuất &Nhiều Móng"
        Me.btn_ve_toan_bo_mong.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.btn_ve_toan_bo_mong.UseVisualStyleBackColor = False
        '
        'TabControl1
        '
        Me.TabControl1.Controls.Add(Me.TabPage1)
        Me.TabControl1.Controls.Add(Me.TabPage2)
        Me.TabControl1.Controls.Add(Me.TabPage4)
        Me.TabControl1.Controls.Add(Me.TabPage5)
        Me.TabControl1.Controls.Add(Me.TabPage6)
        Me.TabControl1.Location = New System.Drawing.Point(260, 43)
        Me.TabControl1.Margin = New System.Windows.Forms.Padding(2)
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.SelectedIndex = 0
        Me.TabControl1.Size = New System.Drawing.Size(1107, 511)
        Me.TabControl1.TabIndex = 200
        '
        'TabPage1
        '
        Me.TabPage1.BackColor = System.Drawing.Color.FromArgb(CType(CType(59, Byte), Integer), CType(CType(68, Byte), Integer), CType(CType(83, Byte), Integer))
        Me.TabPage1.Controls.Add(Me.GroupBox15)
        Me.TabPage1.Controls.Add(Me.cob_dam_mep)
        Me.TabPage1.Controls.Add(Me.PicMB)
        Me.TabPage1.Controls.Add(Me.GroupBox6)
        Me.TabPage1.Controls.Add(Me.Lech_2_ben)
        Me.TabPage1.Controls.Add(Me.Thong_thuong)
        Me.TabPage1.Controls.Add(Me.Lech_TRAI1)
        Me.TabPage1.Controls.Add(Me.Lech_PHAI1)
        Me.TabPage1.Location = New System.Drawing.Point(4, 22)
        Me.TabPage1.Margin = New System.Windows.Forms.Padding(2)
        Me.TabPage1.Name = "TabPage1"
        Me.TabPage1.Padding = New System.Windows.Forms.Padding(2)
        Me.TabPage1.Size = New System.Drawing.Size(1099, 485)
        Me.TabPage1.TabIndex = 0
        Me.TabPage1.Text = "Mặt cắt dọc"
        '
        'GroupBox15
        '
        Me.GroupBox15.Controls.Add(Me.btnSua)
        Me.GroupBox15.Controls.Add(Me.btn_Get_dataX)
        Me.GroupBox15.Controls.Add(Me.btn_Get_dataY)
        Me.GroupBox15.Controls.Add(Me.btn_del_all)
        Me.GroupBox15.Controls.Add(Me.txt_TrucMB)
        Me.GroupBox15.Controls.Add(Me.btnXoa)
        Me.GroupBox15.Controls.Add(Me.txt_Phai)
        Me.GroupBox15.Controls.Add(Me.Label69)
        Me.GroupBox15.Controls.Add(Me.Label76)
        Me.GroupBox15.Controls.Add(Me.txt_Trai)
        Me.GroupBox15.Controls.Add(Me.btnThem)
        Me.GroupBox15.Controls.Add(Me.txt_L_phu)
        Me.GroupBox15.Controls.Add(Me.Liv_MB)
        Me.GroupBox15.Controls.Add(Me.Label71)
        Me.GroupBox15.Controls.Add(Me.Label70)
        Me.GroupBox15.ForeColor = System.Drawing.Color.White
        Me.GroupBox15.Location = New System.Drawing.Point(4, 4)
        Me.GroupBox15.Margin = New System.Windows.Forms.Padding(2)
        Me.GroupBox15.Name = "GroupBox15"
        Me.GroupBox15.Padding = New System.Windows.Forms.Padding(2)
        Me.GroupBox15.Size = New System.Drawing.Size(161, 447)
        Me.GroupBox15.TabIndex = 256
        Me.GroupBox15.TabStop = False
        Me.GroupBox15.Text = "Thông tin cắt dọc"
        '
        'btnSua
        '
        Me.btnSua.BackColor = System.Drawing.SystemColors.Control
        Me.btnSua.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnSua.ForeColor = System.Drawing.Color.Black
        Me.btnSua.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnSua.Location = New System.Drawing.Point(14, 272)
        Me.btnSua.Name = "btnSua"
        Me.btnSua.Size = New System.Drawing.Size(60, 28)
        Me.btnSua.TabIndex = 258
        Me.btnSua.Text = "Sửa/Lưu"
        Me.btnSua.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.btnSua.UseVisualStyleBackColor = False
        '
        'btn_Get_dataX
        '
        Me.btn_Get_dataX.BackColor = System.Drawing.Color.FromArgb(CType(CType(33, Byte), Integer), CType(CType(40, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.btn_Get_dataX.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btn_Get_dataX.ForeColor = System.Drawing.Color.White
        Me.btn_Get_dataX.Location = New System.Drawing.Point(14, 351)
        Me.btn_Get_dataX.Name = "btn_Get_dataX"
        Me.btn_Get_dataX.Size = New System.Drawing.Size(136, 33)
        Me.btn_Get_dataX.TabIndex = 41
        Me.btn_Get_dataX.Text = "Lấy trục X từ CAD"
        Me.btn_Get_dataX.UseVisualStyleBackColor = False
        '
        'btn_Get_dataY
        '
        Me.btn_Get_dataY.BackColor = System.Drawing.Color.FromArgb(CType(CType(33, Byte), Integer), CType(CType(40, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.btn_Get_dataY.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btn_Get_dataY.ForeColor = System.Drawing.Color.White
        Me.btn_Get_dataY.Location = New System.Drawing.Point(14, 396)
        Me.btn_Get_dataY.Name = "btn_Get_dataY"
        Me.btn_Get_dataY.Size = New System.Drawing.Size(136, 33)
        Me.btn_Get_dataY.TabIndex = 114
        Me.btn_Get_dataY.Text = "Lấy trục Y từ CAD"
        Me.btn_Get_dataY.UseVisualStyleBackColor = False
        '
        'btn_del_all
        '
        Me.btn_del_all.BackColor = System.Drawing.SystemColors.Control
        Me.btn_del_all.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btn_del_all.ForeColor = System.Drawing.Color.Black
        Me.btn_del_all.Image = CType(resources.GetObject("btn_del_all.Image"), System.Drawing.Image)
        Me.btn_del_all.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btn_del_all.Location = New System.Drawing.Point(14, 310)
        Me.btn_del_all.Name = "btn_del_all"
        Me.btn_del_all.Size = New System.Drawing.Size(60, 28)
        Me.btn_del_all.TabIndex = 257
        Me.btn_del_all.Text = "Xóa hết"
        Me.btn_del_all.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.btn_del_all.UseVisualStyleBackColor = False
        '
        'txt_TrucMB
        '
        Me.txt_TrucMB.Location = New System.Drawing.Point(102, 21)
        Me.txt_TrucMB.Margin = New System.Windows.Forms.Padding(2)
        Me.txt_TrucMB.Name = "txt_TrucMB"
        Me.txt_TrucMB.Size = New System.Drawing.Size(48, 20)
        Me.txt_TrucMB.TabIndex = 12
        Me.txt_TrucMB.Text = "1"
        '
        'btnXoa
        '
        Me.btnXoa.BackColor = System.Drawing.SystemColors.Control
        Me.btnXoa.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnXoa.ForeColor = System.Drawing.Color.Black
        Me.btnXoa.Image = CType(resources.GetObject("btnXoa.Image"), System.Drawing.Image)
        Me.btnXoa.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnXoa.Location = New System.Drawing.Point(89, 310)
        Me.btnXoa.Name = "btnXoa"
        Me.btnXoa.Size = New System.Drawing.Size(60, 28)
        Me.btnXoa.TabIndex = 256
        Me.btnXoa.Text = "Xóa"
        Me.btnXoa.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.btnXoa.UseVisualStyleBackColor = False
        '
        'txt_Phai
        '
        Me.txt_Phai.Location = New System.Drawing.Point(102, 114)
        Me.txt_Phai.Margin = New System.Windows.Forms.Padding(2)
        Me.txt_Phai.Name = "txt_Phai"
        Me.txt_Phai.Size = New System.Drawing.Size(48, 20)
        Me.txt_Phai.TabIndex = 18
        Me.txt_Phai.Text = "700"
        '
        'Label69
        '
        Me.Label69.AutoSize = True
        Me.Label69.ForeColor = System.Drawing.Color.White
        Me.Label69.Location = New System.Drawing.Point(11, 118)
        Me.Label69.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label69.Name = "Label69"
        Me.Label69.Size = New System.Drawing.Size(87, 13)
        Me.Label69.TabIndex = 20
        Me.Label69.Text = "- Mép phải băng:"
        '
        'Label76
        '
        Me.Label76.AutoSize = True
        Me.Label76.ForeColor = System.Drawing.Color.White
        Me.Label76.Location = New System.Drawing.Point(11, 56)
        Me.Label76.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label76.Name = "Label76"
        Me.Label76.Size = New System.Drawing.Size(53, 13)
        Me.Label76.TabIndex = 15
        Me.Label76.Text = "- Dài trục:"
        '
        'txt_Trai
        '
        Me.txt_Trai.Location = New System.Drawing.Point(102, 83)
        Me.txt_Trai.Margin = New System.Windows.Forms.Padding(2)
        Me.txt_Trai.Name = "txt_Trai"
        Me.txt_Trai.Size = New System.Drawing.Size(48, 20)
        Me.txt_Trai.TabIndex = 17
        Me.txt_Trai.Text = "700"
        '
        'btnThem
        '
        Me.btnThem.BackColor = System.Drawing.SystemColors.Control
        Me.btnThem.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnThem.ForeColor = System.Drawing.Color.Black
        Me.btnThem.Image = CType(resources.GetObject("btnThem.Image"), System.Drawing.Image)
        Me.btnThem.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnThem.Location = New System.Drawing.Point(89, 272)
        Me.btnThem.Name = "btnThem"
        Me.btnThem.Size = New System.Drawing.Size(60, 28)
        Me.btnThem.TabIndex = 255
        Me.btnThem.Text = "Thêm"
        Me.btnThem.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.btnThem.UseVisualStyleBackColor = False
        '
        'txt_L_phu
        '
        Me.txt_L_phu.Location = New System.Drawing.Point(102, 52)
        Me.txt_L_phu.Margin = New System.Windows.Forms.Padding(2)
        Me.txt_L_phu.Name = "txt_L_phu"
        Me.txt_L_phu.Size = New System.Drawing.Size(48, 20)
        Me.txt_L_phu.TabIndex = 23
        Me.txt_L_phu.Text = "5000"
        '
        'Liv_MB
        '
        Me.Liv_MB.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader5, Me.ColumnHeader6, Me.ColumnHeader7, Me.ColumnHeader4, Me.ColumnHeader8})
        Me.Liv_MB.FullRowSelect = True
        Me.Liv_MB.GridLines = True
        Me.Liv_MB.HideSelection = False
        Me.Liv_MB.Location = New System.Drawing.Point(14, 147)
        Me.Liv_MB.Name = "Liv_MB"
        Me.Liv_MB.Size = New System.Drawing.Size(136, 113)
        Me.Liv_MB.TabIndex = 113
        Me.Liv_MB.UseCompatibleStateImageBehavior = False
        Me.Liv_MB.View = System.Windows.Forms.View.Details
        '
        'ColumnHeader5
        '
        Me.ColumnHeader5.Text = "Trục"
        Me.ColumnHeader5.Width = 40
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
        Me.ColumnHeader7.Width = 100
        '
        'ColumnHeader4
        '
        Me.ColumnHeader4.Text = "Rộng cổ cột"
        '
        'ColumnHeader8
        '
        Me.ColumnHeader8.Text = "Mép trái cột đến trục"
        '
        'Label71
        '
        Me.Label71.AutoSize = True
        Me.Label71.ForeColor = System.Drawing.Color.White
        Me.Label71.Location = New System.Drawing.Point(11, 24)
        Me.Label71.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label71.Name = "Label71"
        Me.Label71.Size = New System.Drawing.Size(81, 13)
        Me.Label71.TabIndex = 11
        Me.Label71.Text = "- Tên trục đầu: "
        '
        'Label70
        '
        Me.Label70.AutoSize = True
        Me.Label70.ForeColor = System.Drawing.Color.White
        Me.Label70.Location = New System.Drawing.Point(11, 88)
        Me.Label70.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label70.Name = "Label70"
        Me.Label70.Size = New System.Drawing.Size(81, 13)
        Me.Label70.TabIndex = 19
        Me.Label70.Text = "- Mép trái băng:"
        '
        'cob_dam_mep
        '
        Me.cob_dam_mep.AutoSize = True
        Me.cob_dam_mep.ForeColor = System.Drawing.Color.White
        Me.cob_dam_mep.Location = New System.Drawing.Point(900, 460)
        Me.cob_dam_mep.Margin = New System.Windows.Forms.Padding(2)
        Me.cob_dam_mep.Name = "cob_dam_mep"
        Me.cob_dam_mep.Size = New System.Drawing.Size(156, 17)
        Me.cob_dam_mep.TabIndex = 201
        Me.cob_dam_mep.Text = "Dầm móng bằng mép móng"
        Me.cob_dam_mep.UseVisualStyleBackColor = True
        '
        'PicMB
        '
        Me.PicMB.BackColor = System.Drawing.SystemColors.ActiveCaptionText
        Me.PicMB.BackgroundImage = CType(resources.GetObject("PicMB.BackgroundImage"), System.Drawing.Image)
        Me.PicMB.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.PicMB.Cursor = System.Windows.Forms.Cursors.Cross
        Me.PicMB.InitialImage = Nothing
        Me.PicMB.Location = New System.Drawing.Point(169, 10)
        Me.PicMB.Margin = New System.Windows.Forms.Padding(2)
        Me.PicMB.Name = "PicMB"
        Me.PicMB.Size = New System.Drawing.Size(926, 439)
        Me.PicMB.TabIndex = 107
        Me.PicMB.TabStop = False
        '
        'GroupBox6
        '
        Me.GroupBox6.Controls.Add(Me.txtL)
        Me.GroupBox6.Controls.Add(Me.CheckBox1)
        Me.GroupBox6.Controls.Add(Me.GroupBox7)
        Me.GroupBox6.Controls.Add(Me.txtdktruc)
        Me.GroupBox6.Location = New System.Drawing.Point(574, 202)
        Me.GroupBox6.Margin = New System.Windows.Forms.Padding(2)
        Me.GroupBox6.Name = "GroupBox6"
        Me.GroupBox6.Padding = New System.Windows.Forms.Padding(2)
        Me.GroupBox6.Size = New System.Drawing.Size(32, 22)
        Me.GroupBox6.TabIndex = 200
        Me.GroupBox6.TabStop = False
        '
        'txtL
        '
        Me.txtL.Enabled = False
        Me.txtL.Location = New System.Drawing.Point(17, 74)
        Me.txtL.Margin = New System.Windows.Forms.Padding(2)
        Me.txtL.Name = "txtL"
        Me.txtL.Size = New System.Drawing.Size(68, 20)
        Me.txtL.TabIndex = 113
        Me.txtL.Text = "3600"
        '
        'CheckBox1
        '
        Me.CheckBox1.AutoSize = True
        Me.CheckBox1.Location = New System.Drawing.Point(8, 30)
        Me.CheckBox1.Margin = New System.Windows.Forms.Padding(2)
        Me.CheckBox1.Name = "CheckBox1"
        Me.CheckBox1.Size = New System.Drawing.Size(154, 17)
        Me.CheckBox1.TabIndex = 111
        Me.CheckBox1.Text = "Auto resize diameter of axis"
        Me.CheckBox1.UseVisualStyleBackColor = True
        '
        'GroupBox7
        '
        Me.GroupBox7.Controls.Add(Me.Label37)
        Me.GroupBox7.Controls.Add(Me.Label6)
        Me.GroupBox7.Location = New System.Drawing.Point(40, 158)
        Me.GroupBox7.Margin = New System.Windows.Forms.Padding(2)
        Me.GroupBox7.Name = "GroupBox7"
        Me.GroupBox7.Padding = New System.Windows.Forms.Padding(2)
        Me.GroupBox7.Size = New System.Drawing.Size(98, 28)
        Me.GroupBox7.TabIndex = 114
        Me.GroupBox7.TabStop = False
        Me.GroupBox7.Text = "GroupBox7"
        '
        'Label37
        '
        Me.Label37.AutoSize = True
        Me.Label37.Location = New System.Drawing.Point(191, 22)
        Me.Label37.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label37.Name = "Label37"
        Me.Label37.Size = New System.Drawing.Size(26, 13)
        Me.Label37.TabIndex = 6
        Me.Label37.Text = "Hbtl"
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(6, 45)
        Me.Label6.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(124, 13)
        Me.Label6.TabIndex = 5
        Me.Label6.Text = "Lớp bê tông bảo vệ thép"
        '
        'txtdktruc
        '
        Me.txtdktruc.Location = New System.Drawing.Point(180, 15)
        Me.txtdktruc.Margin = New System.Windows.Forms.Padding(2)
        Me.txtdktruc.Name = "txtdktruc"
        Me.txtdktruc.Size = New System.Drawing.Size(44, 20)
        Me.txtdktruc.TabIndex = 112
        Me.txtdktruc.Text = "10"
        '
        'Lech_2_ben
        '
        Me.Lech_2_ben.AutoSize = True
        Me.Lech_2_ben.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Lech_2_ben.ForeColor = System.Drawing.Color.Yellow
        Me.Lech_2_ben.Location = New System.Drawing.Point(728, 460)
        Me.Lech_2_ben.Margin = New System.Windows.Forms.Padding(2)
        Me.Lech_2_ben.Name = "Lech_2_ben"
        Me.Lech_2_ben.Size = New System.Drawing.Size(113, 17)
        Me.Lech_2_ben.TabIndex = 111
        Me.Lech_2_ben.Text = "Lệch tâm 2 bên"
        Me.Lech_2_ben.UseVisualStyleBackColor = True
        '
        'Thong_thuong
        '
        Me.Thong_thuong.AutoSize = True
        Me.Thong_thuong.Checked = True
        Me.Thong_thuong.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Thong_thuong.ForeColor = System.Drawing.Color.White
        Me.Thong_thuong.Location = New System.Drawing.Point(198, 460)
        Me.Thong_thuong.Margin = New System.Windows.Forms.Padding(2)
        Me.Thong_thuong.Name = "Thong_thuong"
        Me.Thong_thuong.Size = New System.Drawing.Size(99, 17)
        Me.Thong_thuong.TabIndex = 108
        Me.Thong_thuong.TabStop = True
        Me.Thong_thuong.Text = "Móng thường"
        Me.Thong_thuong.UseVisualStyleBackColor = True
        '
        'Lech_TRAI1
        '
        Me.Lech_TRAI1.AutoSize = True
        Me.Lech_TRAI1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Lech_TRAI1.ForeColor = System.Drawing.Color.White
        Me.Lech_TRAI1.Location = New System.Drawing.Point(356, 460)
        Me.Lech_TRAI1.Margin = New System.Windows.Forms.Padding(2)
        Me.Lech_TRAI1.Name = "Lech_TRAI1"
        Me.Lech_TRAI1.Size = New System.Drawing.Size(124, 17)
        Me.Lech_TRAI1.TabIndex = 110
        Me.Lech_TRAI1.Text = "Lệnh tâm bên trái"
        Me.Lech_TRAI1.UseVisualStyleBackColor = True
        '
        'Lech_PHAI1
        '
        Me.Lech_PHAI1.AutoSize = True
        Me.Lech_PHAI1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Lech_PHAI1.ForeColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Lech_PHAI1.Location = New System.Drawing.Point(539, 460)
        Me.Lech_PHAI1.Margin = New System.Windows.Forms.Padding(2)
        Me.Lech_PHAI1.Name = "Lech_PHAI1"
        Me.Lech_PHAI1.Size = New System.Drawing.Size(130, 17)
        Me.Lech_PHAI1.TabIndex = 109
        Me.Lech_PHAI1.Text = "Lệnh tâm bên phải"
        Me.Lech_PHAI1.UseVisualStyleBackColor = True
        '
        'TabPage2
        '
        Me.TabPage2.BackColor = System.Drawing.Color.FromArgb(CType(CType(59, Byte), Integer), CType(CType(68, Byte), Integer), CType(CType(83, Byte), Integer))
        Me.TabPage2.Controls.Add(Me.PictureBox1)
        Me.TabPage2.Controls.Add(Me.GroupBox2)
        Me.TabPage2.Controls.Add(Me.GroupBox4)
        Me.TabPage2.Controls.Add(Me.GroupBox3)
        Me.TabPage2.Controls.Add(Me.mc_lech_phai)
        Me.TabPage2.Controls.Add(Me.mc_lech_trai)
        Me.TabPage2.Controls.Add(Me.mc_thuong)
        Me.TabPage2.Controls.Add(Me.GroupBox5)
        Me.TabPage2.Controls.Add(Me.pic_mb_phai)
        Me.TabPage2.Controls.Add(Me.pic_mb_trai)
        Me.TabPage2.Controls.Add(Me.pic_mb_ok)
        Me.TabPage2.ForeColor = System.Drawing.Color.White
        Me.TabPage2.Location = New System.Drawing.Point(4, 22)
        Me.TabPage2.Margin = New System.Windows.Forms.Padding(2)
        Me.TabPage2.Name = "TabPage2"
        Me.TabPage2.Padding = New System.Windows.Forms.Padding(2)
        Me.TabPage2.Size = New System.Drawing.Size(1099, 485)
        Me.TabPage2.TabIndex = 1
        Me.TabPage2.Text = "Mặt cắt ngang"
        '
        'PictureBox1
        '
        Me.PictureBox1.BackgroundImage = CType(resources.GetObject("PictureBox1.BackgroundImage"), System.Drawing.Image)
        Me.PictureBox1.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.PictureBox1.Location = New System.Drawing.Point(767, 115)
        Me.PictureBox1.Margin = New System.Windows.Forms.Padding(2)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(84, 151)
        Me.PictureBox1.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.PictureBox1.TabIndex = 1
        Me.PictureBox1.TabStop = False
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.Label55)
        Me.GroupBox2.Controls.Add(Me.txtCDCC)
        Me.GroupBox2.Controls.Add(Me.Label62)
        Me.GroupBox2.Controls.Add(Me.Label3)
        Me.GroupBox2.Controls.Add(Me.txtCDTN)
        Me.GroupBox2.Controls.Add(Me.Label38)
        Me.GroupBox2.Controls.Add(Me.txt_B1)
        Me.GroupBox2.Controls.Add(Me.Label17)
        Me.GroupBox2.Controls.Add(Me.txtCDM)
        Me.GroupBox2.Controls.Add(Me.Label18)
        Me.GroupBox2.Controls.Add(Me.Label15)
        Me.GroupBox2.Controls.Add(Me.txtBD)
        Me.GroupBox2.Controls.Add(Me.Label16)
        Me.GroupBox2.Controls.Add(Me.Label13)
        Me.GroupBox2.Controls.Add(Me.txtHD)
        Me.GroupBox2.Controls.Add(Me.Label14)
        Me.GroupBox2.Controls.Add(Me.Label11)
        Me.GroupBox2.Controls.Add(Me.txtH2)
        Me.GroupBox2.Controls.Add(Me.Label12)
        Me.GroupBox2.Controls.Add(Me.Label9)
        Me.GroupBox2.Controls.Add(Me.txtH1)
        Me.GroupBox2.Controls.Add(Me.Label10)
        Me.GroupBox2.Controls.Add(Me.Label8)
        Me.GroupBox2.Controls.Add(Me.Label7)
        Me.GroupBox2.Controls.Add(Me.Label5)
        Me.GroupBox2.Controls.Add(Me.txtB)
        Me.GroupBox2.Controls.Add(Me.Label4)
        Me.GroupBox2.ForeColor = System.Drawing.Color.White
        Me.GroupBox2.Location = New System.Drawing.Point(9, 20)
        Me.GroupBox2.Margin = New System.Windows.Forms.Padding(2)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Padding = New System.Windows.Forms.Padding(2)
        Me.GroupBox2.Size = New System.Drawing.Size(272, 414)
        Me.GroupBox2.TabIndex = 104
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Hình dạng"
        '
        'Label55
        '
        Me.Label55.AutoSize = True
        Me.Label55.Location = New System.Drawing.Point(227, 214)
        Me.Label55.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label55.Name = "Label55"
        Me.Label55.Size = New System.Drawing.Size(29, 13)
        Me.Label55.TabIndex = 34
        Me.Label55.Text = "(mm)"
        '
        'txtCDCC
        '
        Me.txtCDCC.Location = New System.Drawing.Point(164, 209)
        Me.txtCDCC.Margin = New System.Windows.Forms.Padding(2)
        Me.txtCDCC.Name = "txtCDCC"
        Me.txtCDCC.Size = New System.Drawing.Size(44, 20)
        Me.txtCDCC.TabIndex = 32
        Me.txtCDCC.Text = "-50"
        '
        'Label62
        '
        Me.Label62.AutoSize = True
        Me.Label62.Location = New System.Drawing.Point(7, 215)
        Me.Label62.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label62.Name = "Label62"
        Me.Label62.Size = New System.Drawing.Size(108, 13)
        Me.Label62.TabIndex = 33
        Me.Label62.Text = "- Cao độ đỉnh cổ cột:"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(227, 274)
        Me.Label3.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(29, 13)
        Me.Label3.TabIndex = 31
        Me.Label3.Text = "(mm)"
        '
        'txtCDTN
        '
        Me.txtCDTN.Location = New System.Drawing.Point(164, 240)
        Me.txtCDTN.Margin = New System.Windows.Forms.Padding(2)
        Me.txtCDTN.Name = "txtCDTN"
        Me.txtCDTN.Size = New System.Drawing.Size(44, 20)
        Me.txtCDTN.TabIndex = 29
        Me.txtCDTN.Text = "-600"
        '
        'Label38
        '
        Me.Label38.AutoSize = True
        Me.Label38.Location = New System.Drawing.Point(7, 275)
        Me.Label38.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label38.Name = "Label38"
        Me.Label38.Size = New System.Drawing.Size(134, 13)
        Me.Label38.TabIndex = 30
        Me.Label38.Text = "- Cao độ đáy móng (CDM):"
        '
        'txt_B1
        '
        Me.txt_B1.Location = New System.Drawing.Point(164, 54)
        Me.txt_B1.Margin = New System.Windows.Forms.Padding(2)
        Me.txt_B1.Name = "txt_B1"
        Me.txt_B1.Size = New System.Drawing.Size(44, 20)
        Me.txt_B1.TabIndex = 28
        Me.txt_B1.Text = "700"
        '
        'Label17
        '
        Me.Label17.AutoSize = True
        Me.Label17.Location = New System.Drawing.Point(227, 245)
        Me.Label17.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label17.Name = "Label17"
        Me.Label17.Size = New System.Drawing.Size(29, 13)
        Me.Label17.TabIndex = 27
        Me.Label17.Text = "(mm)"
        '
        'txtCDM
        '
        Me.txtCDM.Location = New System.Drawing.Point(164, 271)
        Me.txtCDM.Margin = New System.Windows.Forms.Padding(2)
        Me.txtCDM.Name = "txtCDM"
        Me.txtCDM.Size = New System.Drawing.Size(44, 20)
        Me.txtCDM.TabIndex = 6
        Me.txtCDM.Text = "-1950"
        '
        'Label18
        '
        Me.Label18.AutoSize = True
        Me.Label18.Location = New System.Drawing.Point(7, 246)
        Me.Label18.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label18.Name = "Label18"
        Me.Label18.Size = New System.Drawing.Size(92, 13)
        Me.Label18.TabIndex = 25
        Me.Label18.Text = "- Cao độ tự nhiên:"
        '
        'Label15
        '
        Me.Label15.AutoSize = True
        Me.Label15.Location = New System.Drawing.Point(227, 182)
        Me.Label15.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New System.Drawing.Size(29, 13)
        Me.Label15.TabIndex = 24
        Me.Label15.Text = "(mm)"
        '
        'txtBD
        '
        Me.txtBD.Location = New System.Drawing.Point(164, 178)
        Me.txtBD.Margin = New System.Windows.Forms.Padding(2)
        Me.txtBD.Name = "txtBD"
        Me.txtBD.Size = New System.Drawing.Size(44, 20)
        Me.txtBD.TabIndex = 5
        Me.txtBD.Text = "300"
        '
        'Label16
        '
        Me.Label16.AutoSize = True
        Me.Label16.Location = New System.Drawing.Point(7, 183)
        Me.Label16.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label16.Name = "Label16"
        Me.Label16.Size = New System.Drawing.Size(118, 13)
        Me.Label16.TabIndex = 22
        Me.Label16.Text = "- Rộng dầm móng (BD):"
        '
        'Label13
        '
        Me.Label13.AutoSize = True
        Me.Label13.Location = New System.Drawing.Point(227, 150)
        Me.Label13.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(29, 13)
        Me.Label13.TabIndex = 21
        Me.Label13.Text = "(mm)"
        '
        'txtHD
        '
        Me.txtHD.Location = New System.Drawing.Point(164, 147)
        Me.txtHD.Margin = New System.Windows.Forms.Padding(2)
        Me.txtHD.Name = "txtHD"
        Me.txtHD.Size = New System.Drawing.Size(44, 20)
        Me.txtHD.TabIndex = 4
        Me.txtHD.Text = "700"
        '
        'Label14
        '
        Me.Label14.AutoSize = True
        Me.Label14.Location = New System.Drawing.Point(7, 151)
        Me.Label14.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(112, 13)
        Me.Label14.TabIndex = 19
        Me.Label14.Text = "- Cao dầm móng (HD):"
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.Location = New System.Drawing.Point(227, 118)
        Me.Label11.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(29, 13)
        Me.Label11.TabIndex = 18
        Me.Label11.Text = "(mm)"
        '
        'txtH2
        '
        Me.txtH2.Location = New System.Drawing.Point(164, 116)
        Me.txtH2.Margin = New System.Windows.Forms.Padding(2)
        Me.txtH2.Name = "txtH2"
        Me.txtH2.Size = New System.Drawing.Size(44, 20)
        Me.txtH2.TabIndex = 3
        Me.txtH2.Text = "250"
        '
        'Label12
        '
        Me.Label12.AutoSize = True
        Me.Label12.Location = New System.Drawing.Point(7, 119)
        Me.Label12.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(114, 13)
        Me.Label12.TabIndex = 16
        Me.Label12.Text = "- Cao cánh móng (H2):"
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Location = New System.Drawing.Point(227, 86)
        Me.Label9.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(29, 13)
        Me.Label9.TabIndex = 15
        Me.Label9.Text = "(mm)"
        '
        'txtH1
        '
        Me.txtH1.Location = New System.Drawing.Point(164, 85)
        Me.txtH1.Margin = New System.Windows.Forms.Padding(2)
        Me.txtH1.Name = "txtH1"
        Me.txtH1.Size = New System.Drawing.Size(44, 20)
        Me.txtH1.TabIndex = 2
        Me.txtH1.Text = "250"
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Location = New System.Drawing.Point(7, 87)
        Me.Label10.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(103, 13)
        Me.Label10.TabIndex = 13
        Me.Label10.Text = "- Cao đế móng (H1):"
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(227, 54)
        Me.Label8.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(29, 13)
        Me.Label8.TabIndex = 12
        Me.Label8.Text = "(mm)"
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(227, 22)
        Me.Label7.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(29, 13)
        Me.Label7.TabIndex = 11
        Me.Label7.Text = "(mm)"
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(7, 55)
        Me.Label5.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(129, 13)
        Me.Label5.TabIndex = 8
        Me.Label5.Text = "- Trục đến mép băng(B1):"
        '
        'txtB
        '
        Me.txtB.Location = New System.Drawing.Point(164, 23)
        Me.txtB.Margin = New System.Windows.Forms.Padding(2)
        Me.txtB.Name = "txtB"
        Me.txtB.Size = New System.Drawing.Size(44, 20)
        Me.txtB.TabIndex = 0
        Me.txtB.Text = "1400"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(7, 23)
        Me.Label4.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(85, 13)
        Me.Label4.TabIndex = 6
        Me.Label4.Text = "- Rộng băng (B):"
        '
        'GroupBox4
        '
        Me.GroupBox4.Controls.Add(Me.cb_TietKiem6)
        Me.GroupBox4.Controls.Add(Me.cb_TietKiem5)
        Me.GroupBox4.Controls.Add(Me.cb_TietKiem4)
        Me.GroupBox4.Controls.Add(Me.SL5)
        Me.GroupBox4.Controls.Add(Me.cb_TietKiem3)
        Me.GroupBox4.Controls.Add(Me.ADai)
        Me.GroupBox4.Controls.Add(Me.Label23)
        Me.GroupBox4.Controls.Add(Me.Label29)
        Me.GroupBox4.Controls.Add(Me.Fi5)
        Me.GroupBox4.Controls.Add(Me.COB_5)
        Me.GroupBox4.Controls.Add(Me.Label30)
        Me.GroupBox4.Controls.Add(Me.SL6)
        Me.GroupBox4.Controls.Add(Me.FiDai)
        Me.GroupBox4.Controls.Add(Me.Label24)
        Me.GroupBox4.Controls.Add(Me.Label31)
        Me.GroupBox4.Controls.Add(Me.Fi6)
        Me.GroupBox4.Controls.Add(Me.SL4)
        Me.GroupBox4.Controls.Add(Me.COB_6)
        Me.GroupBox4.Controls.Add(Me.Label25)
        Me.GroupBox4.Controls.Add(Me.Fi4)
        Me.GroupBox4.Controls.Add(Me.Label26)
        Me.GroupBox4.Controls.Add(Me.SL3)
        Me.GroupBox4.Controls.Add(Me.Label27)
        Me.GroupBox4.Controls.Add(Me.Fi3)
        Me.GroupBox4.Controls.Add(Me.Label28)
        Me.GroupBox4.ForeColor = System.Drawing.Color.White
        Me.GroupBox4.Location = New System.Drawing.Point(288, 135)
        Me.GroupBox4.Margin = New System.Windows.Forms.Padding(2)
        Me.GroupBox4.Name = "GroupBox4"
        Me.GroupBox4.Padding = New System.Windows.Forms.Padding(2)
        Me.GroupBox4.Size = New System.Drawing.Size(272, 183)
        Me.GroupBox4.TabIndex = 107
        Me.GroupBox4.TabStop = False
        Me.GroupBox4.Text = "Thép dầm móng"
        '
        'cb_TietKiem6
        '
        Me.cb_TietKiem6.AutoSize = True
        Me.cb_TietKiem6.Location = New System.Drawing.Point(250, 155)
        Me.cb_TietKiem6.Margin = New System.Windows.Forms.Padding(2)
        Me.cb_TietKiem6.Name = "cb_TietKiem6"
        Me.cb_TietKiem6.Size = New System.Drawing.Size(15, 14)
        Me.cb_TietKiem6.TabIndex = 118
        Me.cb_TietKiem6.UseVisualStyleBackColor = True
        '
        'cb_TietKiem5
        '
        Me.cb_TietKiem5.AutoSize = True
        Me.cb_TietKiem5.Location = New System.Drawing.Point(250, 121)
        Me.cb_TietKiem5.Margin = New System.Windows.Forms.Padding(2)
        Me.cb_TietKiem5.Name = "cb_TietKiem5"
        Me.cb_TietKiem5.Size = New System.Drawing.Size(15, 14)
        Me.cb_TietKiem5.TabIndex = 117
        Me.cb_TietKiem5.UseVisualStyleBackColor = True
        '
        'cb_TietKiem4
        '
        Me.cb_TietKiem4.AutoSize = True
        Me.cb_TietKiem4.Location = New System.Drawing.Point(250, 57)
        Me.cb_TietKiem4.Margin = New System.Windows.Forms.Padding(2)
        Me.cb_TietKiem4.Name = "cb_TietKiem4"
        Me.cb_TietKiem4.Size = New System.Drawing.Size(15, 14)
        Me.cb_TietKiem4.TabIndex = 116
        Me.cb_TietKiem4.UseVisualStyleBackColor = True
        '
        'SL5
        '
        Me.SL5.Location = New System.Drawing.Point(122, 117)
        Me.SL5.Margin = New System.Windows.Forms.Padding(2)
        Me.SL5.Name = "SL5"
        Me.SL5.Size = New System.Drawing.Size(44, 20)
        Me.SL5.TabIndex = 2
        Me.SL5.Text = "0"
        '
        'cb_TietKiem3
        '
        Me.cb_TietKiem3.AutoSize = True
        Me.cb_TietKiem3.Location = New System.Drawing.Point(250, 24)
        Me.cb_TietKiem3.Margin = New System.Windows.Forms.Padding(2)
        Me.cb_TietKiem3.Name = "cb_TietKiem3"
        Me.cb_TietKiem3.Size = New System.Drawing.Size(15, 14)
        Me.cb_TietKiem3.TabIndex = 115
        Me.cb_TietKiem3.UseVisualStyleBackColor = True
        '
        'ADai
        '
        Me.ADai.Location = New System.Drawing.Point(199, 86)
        Me.ADai.Margin = New System.Windows.Forms.Padding(2)
        Me.ADai.Name = "ADai"
        Me.ADai.Size = New System.Drawing.Size(44, 20)
        Me.ADai.TabIndex = 9
        Me.ADai.Text = "150"
        '
        'Label23
        '
        Me.Label23.AutoSize = True
        Me.Label23.Font = New System.Drawing.Font("Symbol", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(2, Byte))
        Me.Label23.Location = New System.Drawing.Point(176, 116)
        Me.Label23.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label23.Name = "Label23"
        Me.Label23.Size = New System.Drawing.Size(18, 19)
        Me.Label23.TabIndex = 43
        Me.Label23.Text = "f"
        '
        'Label29
        '
        Me.Label29.AutoSize = True
        Me.Label29.Location = New System.Drawing.Point(176, 87)
        Me.Label29.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label29.Name = "Label29"
        Me.Label29.Size = New System.Drawing.Size(13, 13)
        Me.Label29.TabIndex = 10
        Me.Label29.Text = "a"
        '
        'Fi5
        '
        Me.Fi5.FormattingEnabled = True
        Me.Fi5.Items.AddRange(New Object() {"6", "8", "10", "12", "14", "16", "18", "20", "22", "25", "28", "30"})
        Me.Fi5.Location = New System.Drawing.Point(199, 118)
        Me.Fi5.Margin = New System.Windows.Forms.Padding(2)
        Me.Fi5.Name = "Fi5"
        Me.Fi5.Size = New System.Drawing.Size(44, 21)
        Me.Fi5.TabIndex = 3
        Me.Fi5.Text = "22"
        '
        'COB_5
        '
        Me.COB_5.AutoSize = True
        Me.COB_5.Location = New System.Drawing.Point(7, 117)
        Me.COB_5.Margin = New System.Windows.Forms.Padding(2)
        Me.COB_5.Name = "COB_5"
        Me.COB_5.Size = New System.Drawing.Size(104, 17)
        Me.COB_5.TabIndex = 41
        Me.COB_5.Text = "Nhóm thép số 5:"
        Me.COB_5.UseVisualStyleBackColor = True
        '
        'Label30
        '
        Me.Label30.AutoSize = True
        Me.Label30.Font = New System.Drawing.Font("Symbol", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(2, Byte))
        Me.Label30.Location = New System.Drawing.Point(95, 83)
        Me.Label30.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label30.Name = "Label30"
        Me.Label30.Size = New System.Drawing.Size(18, 19)
        Me.Label30.TabIndex = 55
        Me.Label30.Text = "f"
        '
        'SL6
        '
        Me.SL6.Location = New System.Drawing.Point(122, 149)
        Me.SL6.Margin = New System.Windows.Forms.Padding(2)
        Me.SL6.Name = "SL6"
        Me.SL6.Size = New System.Drawing.Size(44, 20)
        Me.SL6.TabIndex = 6
        Me.SL6.Text = "0"
        '
        'FiDai
        '
        Me.FiDai.FormattingEnabled = True
        Me.FiDai.Items.AddRange(New Object() {"6", "8", "10", "12", "14", "16", "18", "20", "22", "25", "28", "30"})
        Me.FiDai.Location = New System.Drawing.Point(122, 84)
        Me.FiDai.Margin = New System.Windows.Forms.Padding(2)
        Me.FiDai.Name = "FiDai"
        Me.FiDai.Size = New System.Drawing.Size(44, 21)
        Me.FiDai.TabIndex = 8
        Me.FiDai.Text = "8"
        '
        'Label24
        '
        Me.Label24.AutoSize = True
        Me.Label24.Font = New System.Drawing.Font("Symbol", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(2, Byte))
        Me.Label24.Location = New System.Drawing.Point(176, 151)
        Me.Label24.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label24.Name = "Label24"
        Me.Label24.Size = New System.Drawing.Size(18, 19)
        Me.Label24.TabIndex = 51
        Me.Label24.Text = "f"
        '
        'Label31
        '
        Me.Label31.AutoSize = True
        Me.Label31.Location = New System.Drawing.Point(7, 85)
        Me.Label31.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label31.Name = "Label31"
        Me.Label31.Size = New System.Drawing.Size(67, 13)
        Me.Label31.TabIndex = 53
        Me.Label31.Text = "-Thép đai(D)"
        '
        'Fi6
        '
        Me.Fi6.FormattingEnabled = True
        Me.Fi6.Items.AddRange(New Object() {"6", "8", "10", "12", "14", "16", "18", "20", "22", "25", "28", "30"})
        Me.Fi6.Location = New System.Drawing.Point(199, 151)
        Me.Fi6.Margin = New System.Windows.Forms.Padding(2)
        Me.Fi6.Name = "Fi6"
        Me.Fi6.Size = New System.Drawing.Size(44, 21)
        Me.Fi6.TabIndex = 7
        Me.Fi6.Text = "22"
        '
        'SL4
        '
        Me.SL4.Location = New System.Drawing.Point(122, 52)
        Me.SL4.Margin = New System.Windows.Forms.Padding(2)
        Me.SL4.Name = "SL4"
        Me.SL4.Size = New System.Drawing.Size(44, 20)
        Me.SL4.TabIndex = 4
        Me.SL4.Text = "4"
        '
        'COB_6
        '
        Me.COB_6.AutoSize = True
        Me.COB_6.Location = New System.Drawing.Point(7, 153)
        Me.COB_6.Margin = New System.Windows.Forms.Padding(2)
        Me.COB_6.Name = "COB_6"
        Me.COB_6.Size = New System.Drawing.Size(104, 17)
        Me.COB_6.TabIndex = 49
        Me.COB_6.Text = "Nhóm thép số 6:"
        Me.COB_6.UseVisualStyleBackColor = True
        '
        'Label25
        '
        Me.Label25.AutoSize = True
        Me.Label25.Font = New System.Drawing.Font("Symbol", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(2, Byte))
        Me.Label25.Location = New System.Drawing.Point(176, 52)
        Me.Label25.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label25.Name = "Label25"
        Me.Label25.Size = New System.Drawing.Size(18, 19)
        Me.Label25.TabIndex = 47
        Me.Label25.Text = "f"
        '
        'Fi4
        '
        Me.Fi4.FormattingEnabled = True
        Me.Fi4.Items.AddRange(New Object() {"6", "8", "10", "12", "14", "16", "18", "20", "22", "25", "28", "30"})
        Me.Fi4.Location = New System.Drawing.Point(199, 53)
        Me.Fi4.Margin = New System.Windows.Forms.Padding(2)
        Me.Fi4.Name = "Fi4"
        Me.Fi4.Size = New System.Drawing.Size(44, 21)
        Me.Fi4.TabIndex = 5
        Me.Fi4.Text = "22"
        '
        'Label26
        '
        Me.Label26.AutoSize = True
        Me.Label26.Location = New System.Drawing.Point(7, 53)
        Me.Label26.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label26.Name = "Label26"
        Me.Label26.Size = New System.Drawing.Size(88, 13)
        Me.Label26.TabIndex = 45
        Me.Label26.Text = "-Nhóm thép số 4:"
        '
        'SL3
        '
        Me.SL3.Location = New System.Drawing.Point(122, 20)
        Me.SL3.Margin = New System.Windows.Forms.Padding(2)
        Me.SL3.Name = "SL3"
        Me.SL3.Size = New System.Drawing.Size(44, 20)
        Me.SL3.TabIndex = 0
        Me.SL3.Text = "4"
        '
        'Label27
        '
        Me.Label27.AutoSize = True
        Me.Label27.Font = New System.Drawing.Font("Symbol", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(2, Byte))
        Me.Label27.Location = New System.Drawing.Point(176, 17)
        Me.Label27.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label27.Name = "Label27"
        Me.Label27.Size = New System.Drawing.Size(18, 19)
        Me.Label27.TabIndex = 32
        Me.Label27.Text = "f"
        '
        'Fi3
        '
        Me.Fi3.FormattingEnabled = True
        Me.Fi3.Items.AddRange(New Object() {"6", "8", "10", "12", "14", "16", "18", "20", "22", "25", "28", "30"})
        Me.Fi3.Location = New System.Drawing.Point(199, 20)
        Me.Fi3.Margin = New System.Windows.Forms.Padding(2)
        Me.Fi3.Name = "Fi3"
        Me.Fi3.Size = New System.Drawing.Size(44, 21)
        Me.Fi3.TabIndex = 1
        Me.Fi3.Text = "22"
        '
        'Label28
        '
        Me.Label28.AutoSize = True
        Me.Label28.Location = New System.Drawing.Point(7, 21)
        Me.Label28.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label28.Name = "Label28"
        Me.Label28.Size = New System.Drawing.Size(88, 13)
        Me.Label28.TabIndex = 1
        Me.Label28.Text = "-Nhóm thép số 3:"
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.A2)
        Me.GroupBox3.Controls.Add(Me.Label20)
        Me.GroupBox3.Controls.Add(Me.Label21)
        Me.GroupBox3.Controls.Add(Me.Fi2)
        Me.GroupBox3.Controls.Add(Me.Label22)
        Me.GroupBox3.Controls.Add(Me.A1)
        Me.GroupBox3.Controls.Add(Me.Label41)
        Me.GroupBox3.Controls.Add(Me.Label40)
        Me.GroupBox3.Controls.Add(Me.Fi1)
        Me.GroupBox3.Controls.Add(Me.Label19)
        Me.GroupBox3.ForeColor = System.Drawing.Color.White
        Me.GroupBox3.Location = New System.Drawing.Point(288, 20)
        Me.GroupBox3.Margin = New System.Windows.Forms.Padding(2)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Padding = New System.Windows.Forms.Padding(2)
        Me.GroupBox3.Size = New System.Drawing.Size(272, 90)
        Me.GroupBox3.TabIndex = 106
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "Thép đế móng"
        '
        'A2
        '
        Me.A2.Location = New System.Drawing.Point(199, 57)
        Me.A2.Margin = New System.Windows.Forms.Padding(2)
        Me.A2.Name = "A2"
        Me.A2.Size = New System.Drawing.Size(44, 20)
        Me.A2.TabIndex = 3
        Me.A2.Text = "150"
        '
        'Label20
        '
        Me.Label20.AutoSize = True
        Me.Label20.Location = New System.Drawing.Point(177, 59)
        Me.Label20.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label20.Name = "Label20"
        Me.Label20.Size = New System.Drawing.Size(13, 13)
        Me.Label20.TabIndex = 38
        Me.Label20.Text = "a"
        '
        'Label21
        '
        Me.Label21.AutoSize = True
        Me.Label21.Font = New System.Drawing.Font("Symbol", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(2, Byte))
        Me.Label21.Location = New System.Drawing.Point(93, 57)
        Me.Label21.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label21.Name = "Label21"
        Me.Label21.Size = New System.Drawing.Size(18, 19)
        Me.Label21.TabIndex = 37
        Me.Label21.Text = "f"
        '
        'Fi2
        '
        Me.Fi2.FormattingEnabled = True
        Me.Fi2.Items.AddRange(New Object() {"6", "8", "10", "12", "14", "16", "18", "20", "22", "25", "28", "30"})
        Me.Fi2.Location = New System.Drawing.Point(122, 57)
        Me.Fi2.Margin = New System.Windows.Forms.Padding(2)
        Me.Fi2.Name = "Fi2"
        Me.Fi2.Size = New System.Drawing.Size(44, 21)
        Me.Fi2.TabIndex = 2
        Me.Fi2.Text = "10"
        '
        'Label22
        '
        Me.Label22.AutoSize = True
        Me.Label22.Location = New System.Drawing.Point(6, 59)
        Me.Label22.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label22.Name = "Label22"
        Me.Label22.Size = New System.Drawing.Size(64, 13)
        Me.Label22.TabIndex = 35
        Me.Label22.Text = "- Thép số 2:"
        '
        'A1
        '
        Me.A1.Location = New System.Drawing.Point(199, 21)
        Me.A1.Margin = New System.Windows.Forms.Padding(2)
        Me.A1.Name = "A1"
        Me.A1.Size = New System.Drawing.Size(44, 20)
        Me.A1.TabIndex = 1
        Me.A1.Text = "150"
        '
        'Label41
        '
        Me.Label41.AutoSize = True
        Me.Label41.Location = New System.Drawing.Point(177, 24)
        Me.Label41.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label41.Name = "Label41"
        Me.Label41.Size = New System.Drawing.Size(13, 13)
        Me.Label41.TabIndex = 33
        Me.Label41.Text = "a"
        '
        'Label40
        '
        Me.Label40.AutoSize = True
        Me.Label40.Font = New System.Drawing.Font("Symbol", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(2, Byte))
        Me.Label40.Location = New System.Drawing.Point(93, 22)
        Me.Label40.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label40.Name = "Label40"
        Me.Label40.Size = New System.Drawing.Size(18, 19)
        Me.Label40.TabIndex = 32
        Me.Label40.Text = "f"
        '
        'Fi1
        '
        Me.Fi1.FormattingEnabled = True
        Me.Fi1.Items.AddRange(New Object() {"6", "8", "10", "12", "14", "16", "18", "20", "22", "25", "28", "30"})
        Me.Fi1.Location = New System.Drawing.Point(122, 21)
        Me.Fi1.Margin = New System.Windows.Forms.Padding(2)
        Me.Fi1.Name = "Fi1"
        Me.Fi1.Size = New System.Drawing.Size(44, 21)
        Me.Fi1.TabIndex = 0
        Me.Fi1.Text = "12"
        '
        'Label19
        '
        Me.Label19.AutoSize = True
        Me.Label19.Location = New System.Drawing.Point(6, 24)
        Me.Label19.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label19.Name = "Label19"
        Me.Label19.Size = New System.Drawing.Size(64, 13)
        Me.Label19.TabIndex = 1
        Me.Label19.Text = "- Thép số 1:"
        '
        'mc_lech_phai
        '
        Me.mc_lech_phai.AutoSize = True
        Me.mc_lech_phai.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.mc_lech_phai.ForeColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.mc_lech_phai.Location = New System.Drawing.Point(925, 451)
        Me.mc_lech_phai.Margin = New System.Windows.Forms.Padding(2)
        Me.mc_lech_phai.Name = "mc_lech_phai"
        Me.mc_lech_phai.Size = New System.Drawing.Size(105, 17)
        Me.mc_lech_phai.TabIndex = 113
        Me.mc_lech_phai.Text = "Lệnh tâm phải"
        Me.mc_lech_phai.UseVisualStyleBackColor = True
        '
        'mc_lech_trai
        '
        Me.mc_lech_trai.AutoSize = True
        Me.mc_lech_trai.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.mc_lech_trai.ForeColor = System.Drawing.Color.Yellow
        Me.mc_lech_trai.Location = New System.Drawing.Point(767, 451)
        Me.mc_lech_trai.Margin = New System.Windows.Forms.Padding(2)
        Me.mc_lech_trai.Name = "mc_lech_trai"
        Me.mc_lech_trai.Size = New System.Drawing.Size(99, 17)
        Me.mc_lech_trai.TabIndex = 112
        Me.mc_lech_trai.Text = "Lệch tâm trái"
        Me.mc_lech_trai.UseVisualStyleBackColor = True
        '
        'mc_thuong
        '
        Me.mc_thuong.AutoSize = True
        Me.mc_thuong.Checked = True
        Me.mc_thuong.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.mc_thuong.ForeColor = System.Drawing.Color.Lime
        Me.mc_thuong.Location = New System.Drawing.Point(609, 451)
        Me.mc_thuong.Margin = New System.Windows.Forms.Padding(2)
        Me.mc_thuong.Name = "mc_thuong"
        Me.mc_thuong.Size = New System.Drawing.Size(99, 17)
        Me.mc_thuong.TabIndex = 111
        Me.mc_thuong.TabStop = True
        Me.mc_thuong.Text = "Móng thường"
        Me.mc_thuong.UseVisualStyleBackColor = True
        '
        'GroupBox5
        '
        Me.GroupBox5.Controls.Add(Me.A8)
        Me.GroupBox5.Controls.Add(Me.Label34)
        Me.GroupBox5.Controls.Add(Me.Label35)
        Me.GroupBox5.Controls.Add(Me.Fi8)
        Me.GroupBox5.Controls.Add(Me.Label36)
        Me.GroupBox5.Controls.Add(Me.SL7)
        Me.GroupBox5.Controls.Add(Me.Label32)
        Me.GroupBox5.Controls.Add(Me.Fi7)
        Me.GroupBox5.Controls.Add(Me.Label33)
        Me.GroupBox5.Controls.Add(Me.COB_7_8)
        Me.GroupBox5.Location = New System.Drawing.Point(288, 344)
        Me.GroupBox5.Margin = New System.Windows.Forms.Padding(2)
        Me.GroupBox5.Name = "GroupBox5"
        Me.GroupBox5.Padding = New System.Windows.Forms.Padding(2)
        Me.GroupBox5.Size = New System.Drawing.Size(272, 90)
        Me.GroupBox5.TabIndex = 108
        Me.GroupBox5.TabStop = False
        '
        'A8
        '
        Me.A8.Location = New System.Drawing.Point(199, 55)
        Me.A8.Margin = New System.Windows.Forms.Padding(2)
        Me.A8.Name = "A8"
        Me.A8.Size = New System.Drawing.Size(57, 20)
        Me.A8.TabIndex = 3
        Me.A8.Text = "400"
        '
        'Label34
        '
        Me.Label34.AutoSize = True
        Me.Label34.Location = New System.Drawing.Point(181, 57)
        Me.Label34.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label34.Name = "Label34"
        Me.Label34.Size = New System.Drawing.Size(13, 13)
        Me.Label34.TabIndex = 50
        Me.Label34.Text = "a"
        '
        'Label35
        '
        Me.Label35.AutoSize = True
        Me.Label35.Font = New System.Drawing.Font("Symbol", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(2, Byte))
        Me.Label35.Location = New System.Drawing.Point(98, 55)
        Me.Label35.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label35.Name = "Label35"
        Me.Label35.Size = New System.Drawing.Size(18, 19)
        Me.Label35.TabIndex = 49
        Me.Label35.Text = "f"
        '
        'Fi8
        '
        Me.Fi8.FormattingEnabled = True
        Me.Fi8.Items.AddRange(New Object() {"6", "8", "10", "12", "14", "16", "18", "20", "22", "25", "28", "30"})
        Me.Fi8.Location = New System.Drawing.Point(122, 53)
        Me.Fi8.Margin = New System.Windows.Forms.Padding(2)
        Me.Fi8.Name = "Fi8"
        Me.Fi8.Size = New System.Drawing.Size(44, 21)
        Me.Fi8.TabIndex = 2
        Me.Fi8.Text = "8"
        '
        'Label36
        '
        Me.Label36.AutoSize = True
        Me.Label36.Location = New System.Drawing.Point(4, 57)
        Me.Label36.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label36.Name = "Label36"
        Me.Label36.Size = New System.Drawing.Size(82, 13)
        Me.Label36.TabIndex = 47
        Me.Label36.Text = "- Thép đai số 8:"
        '
        'SL7
        '
        Me.SL7.Enabled = False
        Me.SL7.Location = New System.Drawing.Point(122, 20)
        Me.SL7.Margin = New System.Windows.Forms.Padding(2)
        Me.SL7.Name = "SL7"
        Me.SL7.Size = New System.Drawing.Size(44, 20)
        Me.SL7.TabIndex = 0
        Me.SL7.Text = "2"
        '
        'Label32
        '
        Me.Label32.AutoSize = True
        Me.Label32.Font = New System.Drawing.Font("Symbol", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(2, Byte))
        Me.Label32.Location = New System.Drawing.Point(180, 20)
        Me.Label32.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label32.Name = "Label32"
        Me.Label32.Size = New System.Drawing.Size(18, 19)
        Me.Label32.TabIndex = 45
        Me.Label32.Text = "f"
        '
        'Fi7
        '
        Me.Fi7.FormattingEnabled = True
        Me.Fi7.Items.AddRange(New Object() {"6", "8", "10", "12", "14", "16", "18", "20", "22", "25", "28", "30"})
        Me.Fi7.Location = New System.Drawing.Point(199, 20)
        Me.Fi7.Margin = New System.Windows.Forms.Padding(2)
        Me.Fi7.Name = "Fi7"
        Me.Fi7.Size = New System.Drawing.Size(57, 21)
        Me.Fi7.TabIndex = 1
        Me.Fi7.Text = "16"
        '
        'Label33
        '
        Me.Label33.AutoSize = True
        Me.Label33.Location = New System.Drawing.Point(5, 22)
        Me.Label33.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label33.Name = "Label33"
        Me.Label33.Size = New System.Drawing.Size(64, 13)
        Me.Label33.TabIndex = 43
        Me.Label33.Text = "- Thép số 7:"
        '
        'COB_7_8
        '
        Me.COB_7_8.AutoSize = True
        Me.COB_7_8.Checked = True
        Me.COB_7_8.CheckState = System.Windows.Forms.CheckState.Checked
        Me.COB_7_8.Location = New System.Drawing.Point(7, 0)
        Me.COB_7_8.Margin = New System.Windows.Forms.Padding(2)
        Me.COB_7_8.Name = "COB_7_8"
        Me.COB_7_8.Size = New System.Drawing.Size(119, 17)
        Me.COB_7_8.TabIndex = 42
        Me.COB_7_8.Text = "Nhóm thép bổ sung"
        Me.COB_7_8.UseVisualStyleBackColor = True
        '
        'pic_mb_phai
        '
        Me.pic_mb_phai.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.pic_mb_phai.Image = My.Resources.Resources.MB_phai
        Me.pic_mb_phai.Location = New System.Drawing.Point(564, 24)
        Me.pic_mb_phai.Margin = New System.Windows.Forms.Padding(2)
        Me.pic_mb_phai.Name = "pic_mb_phai"
        Me.pic_mb_phai.Size = New System.Drawing.Size(527, 410)
        Me.pic_mb_phai.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.pic_mb_phai.TabIndex = 118
        Me.pic_mb_phai.TabStop = False
        '
        'pic_mb_trai
        '
        Me.pic_mb_trai.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.pic_mb_trai.Image = My.Resources.Resources.MB_trai
        Me.pic_mb_trai.Location = New System.Drawing.Point(564, 24)
        Me.pic_mb_trai.Margin = New System.Windows.Forms.Padding(2)
        Me.pic_mb_trai.Name = "pic_mb_trai"
        Me.pic_mb_trai.Size = New System.Drawing.Size(527, 410)
        Me.pic_mb_trai.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.pic_mb_trai.TabIndex = 117
        Me.pic_mb_trai.TabStop = False
        '
        'pic_mb_ok
        '
        Me.pic_mb_ok.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.pic_mb_ok.Image = My.Resources.Resources.MB_ok
        Me.pic_mb_ok.Location = New System.Drawing.Point(564, 24)
        Me.pic_mb_ok.Margin = New System.Windows.Forms.Padding(2)
        Me.pic_mb_ok.Name = "pic_mb_ok"
        Me.pic_mb_ok.Size = New System.Drawing.Size(527, 410)
        Me.pic_mb_ok.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.pic_mb_ok.TabIndex = 0
        Me.pic_mb_ok.TabStop = False
        '
        'TabPage4
        '
        Me.TabPage4.BackColor = System.Drawing.Color.FromArgb(CType(CType(59, Byte), Integer), CType(CType(68, Byte), Integer), CType(CType(83, Byte), Integer))
        Me.TabPage4.Controls.Add(Me.GroupBox11)
        Me.TabPage4.Controls.Add(Me.GroupBox12)
        Me.TabPage4.Controls.Add(Me.GroupBox13)
        Me.TabPage4.Location = New System.Drawing.Point(4, 22)
        Me.TabPage4.Margin = New System.Windows.Forms.Padding(2)
        Me.TabPage4.Name = "TabPage4"
        Me.TabPage4.Size = New System.Drawing.Size(1099, 485)
        Me.TabPage4.TabIndex = 3
        Me.TabPage4.Text = "Cổ cột"
        '
        'GroupBox11
        '
        Me.GroupBox11.Controls.Add(Me.bVe1CC)
        Me.GroupBox11.Controls.Add(Me.bVeNhieuCC)
        Me.GroupBox11.Controls.Add(Me.btn_sua_cc)
        Me.GroupBox11.Controls.Add(Me.Ten_CC)
        Me.GroupBox11.Controls.Add(Me.btn_XoaHet_cc)
        Me.GroupBox11.Controls.Add(Me.Label79)
        Me.GroupBox11.Controls.Add(Me.btn_xoa_cc)
        Me.GroupBox11.Controls.Add(Me.btn_them_cc)
        Me.GroupBox11.Controls.Add(Me.lib_cc)
        Me.GroupBox11.Controls.Add(Me.SL_fa3)
        Me.GroupBox11.Controls.Add(Me.SL_fa2)
        Me.GroupBox11.Controls.Add(Me.Label63)
        Me.GroupBox11.Controls.Add(Me.A_dai)
        Me.GroupBox11.Controls.Add(Me.Label43)
        Me.GroupBox11.Controls.Add(Me.Label44)
        Me.GroupBox11.Controls.Add(Me.DK_dai)
        Me.GroupBox11.Controls.Add(Me.Label45)
        Me.GroupBox11.Controls.Add(Me.Label46)
        Me.GroupBox11.Controls.Add(Me.Label56)
        Me.GroupBox11.Controls.Add(Me.SL_fa1)
        Me.GroupBox11.Controls.Add(Me.Label47)
        Me.GroupBox11.Controls.Add(Me.DK_fa1)
        Me.GroupBox11.Controls.Add(Me.Label48)
        Me.GroupBox11.Controls.Add(Me.SL_CC)
        Me.GroupBox11.Controls.Add(Me.Label75)
        Me.GroupBox11.ForeColor = System.Drawing.Color.White
        Me.GroupBox11.Location = New System.Drawing.Point(10, 11)
        Me.GroupBox11.Margin = New System.Windows.Forms.Padding(2)
        Me.GroupBox11.Name = "GroupBox11"
        Me.GroupBox11.Padding = New System.Windows.Forms.Padding(2)
        Me.GroupBox11.Size = New System.Drawing.Size(501, 332)
        Me.GroupBox11.TabIndex = 78
        Me.GroupBox11.TabStop = False
        Me.GroupBox11.Text = "Thông tin cổ cột"
        '
        'bVe1CC
        '
        Me.bVe1CC.BackColor = System.Drawing.Color.FromArgb(CType(CType(33, Byte), Integer), CType(CType(40, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.bVe1CC.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.bVe1CC.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.bVe1CC.ForeColor = System.Drawing.Color.White
        Me.bVe1CC.Image = My.Resources.Resources.khac
        Me.bVe1CC.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.bVe1CC.Location = New System.Drawing.Point(318, 266)
        Me.bVe1CC.Margin = New System.Windows.Forms.Padding(2)
        Me.bVe1CC.Name = "bVe1CC"
        Me.bVe1CC.Size = New System.Drawing.Size(92, 48)
        Me.bVe1CC.TabIndex = 209
        Me.bVe1CC.Text = "Xuất &1 Cột"
        Me.bVe1CC.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.bVe1CC.UseVisualStyleBackColor = False
        '
        'bVeNhieuCC
        '
        Me.bVeNhieuCC.BackColor = System.Drawing.Color.FromArgb(CType(CType(33, Byte), Integer), CType(CType(40, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.bVeNhieuCC.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.bVeNhieuCC.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.bVeNhieuCC.ForeColor = System.Drawing.Color.White
        Me.bVeNhieuCC.Image = My.Resources.Resources.dwg
        Me.bVeNhieuCC.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.bVeNhieuCC.Location = New System.Drawing.Point(181, 266)
        Me.bVeNhieuCC.Margin = New System.Windows.Forms.Padding(2)
        Me.bVeNhieuCC.Name = "bVeNhieuCC"
        Me.bVeNhieuCC.Size = New System.Drawing.Size(92, 48)
        Me.bVeNhieuCC.TabIndex = 208
        Me.bVeNhieuCC.Text = "Xuất &Nhiều Cột"
        Me.bVeNhieuCC.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.bVeNhieuCC.UseVisualStyleBackColor = False
        '
        'btn_sua_cc
        '
        Me.btn_sua_cc.BackColor = System.Drawing.SystemColors.Control
        Me.btn_sua_cc.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btn_sua_cc.ForeColor = System.Drawing.Color.Black
        Me.btn_sua_cc.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btn_sua_cc.Location = New System.Drawing.Point(425, 71)
        Me.btn_sua_cc.Name = "btn_sua_cc"
        Me.btn_sua_cc.Size = New System.Drawing.Size(60, 28)
        Me.btn_sua_cc.TabIndex = 250
        Me.btn_sua_cc.Text = "Sửa/Lưu"
        Me.btn_sua_cc.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.btn_sua_cc.UseVisualStyleBackColor = False
        '
        'Ten_CC
        '
        Me.Ten_CC.Location = New System.Drawing.Point(164, 34)
        Me.Ten_CC.Margin = New System.Windows.Forms.Padding(2)
        Me.Ten_CC.Name = "Ten_CC"
        Me.Ten_CC.Size = New System.Drawing.Size(109, 20)
        Me.Ten_CC.TabIndex = 70
        Me.Ten_CC.Text = "CC1"
        '
        'btn_XoaHet_cc
        '
        Me.btn_XoaHet_cc.BackColor = System.Drawing.SystemColors.Control
        Me.btn_XoaHet_cc.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btn_XoaHet_cc.ForeColor = System.Drawing.Color.Black
        Me.btn_XoaHet_cc.Image = CType(resources.GetObject("btn_XoaHet_cc.Image"), System.Drawing.Image)
        Me.btn_XoaHet_cc.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btn_XoaHet_cc.Location = New System.Drawing.Point(423, 153)
        Me.btn_XoaHet_cc.Name = "btn_XoaHet_cc"
        Me.btn_XoaHet_cc.Size = New System.Drawing.Size(60, 28)
        Me.btn_XoaHet_cc.TabIndex = 249
        Me.btn_XoaHet_cc.Text = "Xóa hết"
        Me.btn_XoaHet_cc.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.btn_XoaHet_cc.UseVisualStyleBackColor = False
        '
        'Label79
        '
        Me.Label79.AutoSize = True
        Me.Label79.Location = New System.Drawing.Point(11, 38)
        Me.Label79.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label79.Name = "Label79"
        Me.Label79.Size = New System.Drawing.Size(68, 13)
        Me.Label79.TabIndex = 71
        Me.Label79.Text = "- Tên cổ cột:"
        '
        'btn_xoa_cc
        '
        Me.btn_xoa_cc.BackColor = System.Drawing.SystemColors.Control
        Me.btn_xoa_cc.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btn_xoa_cc.ForeColor = System.Drawing.Color.Black
        Me.btn_xoa_cc.Image = CType(resources.GetObject("btn_xoa_cc.Image"), System.Drawing.Image)
        Me.btn_xoa_cc.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btn_xoa_cc.Location = New System.Drawing.Point(425, 112)
        Me.btn_xoa_cc.Name = "btn_xoa_cc"
        Me.btn_xoa_cc.Size = New System.Drawing.Size(60, 28)
        Me.btn_xoa_cc.TabIndex = 247
        Me.btn_xoa_cc.Text = "Xóa"
        Me.btn_xoa_cc.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.btn_xoa_cc.UseVisualStyleBackColor = False
        '
        'btn_them_cc
        '
        Me.btn_them_cc.BackColor = System.Drawing.SystemColors.Control
        Me.btn_them_cc.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btn_them_cc.ForeColor = System.Drawing.Color.Black
        Me.btn_them_cc.Image = CType(resources.GetObject("btn_them_cc.Image"), System.Drawing.Image)
        Me.btn_them_cc.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btn_them_cc.Location = New System.Drawing.Point(425, 30)
        Me.btn_them_cc.Name = "btn_them_cc"
        Me.btn_them_cc.Size = New System.Drawing.Size(60, 28)
        Me.btn_them_cc.TabIndex = 246
        Me.btn_them_cc.Text = "Thêm"
        Me.btn_them_cc.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.btn_them_cc.UseVisualStyleBackColor = False
        '
        'lib_cc
        '
        Me.lib_cc.FormattingEnabled = True
        Me.lib_cc.Location = New System.Drawing.Point(318, 30)
        Me.lib_cc.Name = "lib_cc"
        Me.lib_cc.SelectionMode = System.Windows.Forms.SelectionMode.MultiExtended
        Me.lib_cc.Size = New System.Drawing.Size(92, 186)
        Me.lib_cc.TabIndex = 248
        '
        'SL_fa3
        '
        Me.SL_fa3.FormattingEnabled = True
        Me.SL_fa3.Items.AddRange(New Object() {"0", "1", "2", "3", "4", "5", "6"})
        Me.SL_fa3.Location = New System.Drawing.Point(164, 162)
        Me.SL_fa3.Margin = New System.Windows.Forms.Padding(2)
        Me.SL_fa3.Name = "SL_fa3"
        Me.SL_fa3.Size = New System.Drawing.Size(44, 21)
        Me.SL_fa3.TabIndex = 65
        Me.SL_fa3.Text = "1"
        '
        'SL_fa2
        '
        Me.SL_fa2.FormattingEnabled = True
        Me.SL_fa2.Items.AddRange(New Object() {"0", "1", "2", "3", "4", "5", "6"})
        Me.SL_fa2.Location = New System.Drawing.Point(164, 129)
        Me.SL_fa2.Margin = New System.Windows.Forms.Padding(2)
        Me.SL_fa2.Name = "SL_fa2"
        Me.SL_fa2.Size = New System.Drawing.Size(44, 21)
        Me.SL_fa2.TabIndex = 64
        Me.SL_fa2.Text = "1"
        '
        'Label63
        '
        Me.Label63.AutoSize = True
        Me.Label63.Location = New System.Drawing.Point(279, 69)
        Me.Label63.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label63.Name = "Label63"
        Me.Label63.Size = New System.Drawing.Size(29, 13)
        Me.Label63.TabIndex = 51
        Me.Label63.Text = "(mm)"
        '
        'A_dai
        '
        Me.A_dai.Location = New System.Drawing.Point(228, 196)
        Me.A_dai.Margin = New System.Windows.Forms.Padding(2)
        Me.A_dai.Name = "A_dai"
        Me.A_dai.Size = New System.Drawing.Size(44, 20)
        Me.A_dai.TabIndex = 46
        Me.A_dai.Text = "200"
        '
        'Label43
        '
        Me.Label43.AutoSize = True
        Me.Label43.Location = New System.Drawing.Point(211, 198)
        Me.Label43.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label43.Name = "Label43"
        Me.Label43.Size = New System.Drawing.Size(13, 13)
        Me.Label43.TabIndex = 49
        Me.Label43.Text = "a"
        '
        'Label44
        '
        Me.Label44.AutoSize = True
        Me.Label44.Font = New System.Drawing.Font("Symbol", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(2, Byte))
        Me.Label44.Location = New System.Drawing.Point(145, 195)
        Me.Label44.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label44.Name = "Label44"
        Me.Label44.Size = New System.Drawing.Size(18, 19)
        Me.Label44.TabIndex = 48
        Me.Label44.Text = "f"
        '
        'DK_dai
        '
        Me.DK_dai.FormattingEnabled = True
        Me.DK_dai.Items.AddRange(New Object() {"6", "8", "10", "12", "14", "16", "18", "20", "22", "25", "28", "30"})
        Me.DK_dai.Location = New System.Drawing.Point(164, 194)
        Me.DK_dai.Margin = New System.Windows.Forms.Padding(2)
        Me.DK_dai.Name = "DK_dai"
        Me.DK_dai.Size = New System.Drawing.Size(44, 21)
        Me.DK_dai.TabIndex = 45
        Me.DK_dai.Text = "6"
        '
        'Label45
        '
        Me.Label45.AutoSize = True
        Me.Label45.Location = New System.Drawing.Point(11, 195)
        Me.Label45.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label45.Name = "Label45"
        Me.Label45.Size = New System.Drawing.Size(70, 13)
        Me.Label45.TabIndex = 47
        Me.Label45.Text = "- Thép đai D:"
        '
        'Label46
        '
        Me.Label46.AutoSize = True
        Me.Label46.Location = New System.Drawing.Point(10, 163)
        Me.Label46.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label46.Name = "Label46"
        Me.Label46.Size = New System.Drawing.Size(91, 13)
        Me.Label46.TabIndex = 43
        Me.Label46.Text = "- Nhóm thép số 3:"
        '
        'Label56
        '
        Me.Label56.AutoSize = True
        Me.Label56.Location = New System.Drawing.Point(10, 131)
        Me.Label56.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label56.Name = "Label56"
        Me.Label56.Size = New System.Drawing.Size(91, 13)
        Me.Label56.TabIndex = 39
        Me.Label56.Text = "- Nhóm thép số 2:"
        '
        'SL_fa1
        '
        Me.SL_fa1.Enabled = False
        Me.SL_fa1.Location = New System.Drawing.Point(164, 96)
        Me.SL_fa1.Margin = New System.Windows.Forms.Padding(2)
        Me.SL_fa1.Name = "SL_fa1"
        Me.SL_fa1.Size = New System.Drawing.Size(44, 20)
        Me.SL_fa1.TabIndex = 33
        Me.SL_fa1.Text = "4"
        '
        'Label47
        '
        Me.Label47.AutoSize = True
        Me.Label47.Font = New System.Drawing.Font("Symbol", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(2, Byte))
        Me.Label47.Location = New System.Drawing.Point(210, 96)
        Me.Label47.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label47.Name = "Label47"
        Me.Label47.Size = New System.Drawing.Size(18, 19)
        Me.Label47.TabIndex = 36
        Me.Label47.Text = "f"
        '
        'DK_fa1
        '
        Me.DK_fa1.FormattingEnabled = True
        Me.DK_fa1.Items.AddRange(New Object() {"6", "8", "10", "12", "14", "16", "18", "20", "22", "25", "28", "30"})
        Me.DK_fa1.Location = New System.Drawing.Point(228, 96)
        Me.DK_fa1.Margin = New System.Windows.Forms.Padding(2)
        Me.DK_fa1.Name = "DK_fa1"
        Me.DK_fa1.Size = New System.Drawing.Size(44, 21)
        Me.DK_fa1.TabIndex = 34
        Me.DK_fa1.Text = "22"
        '
        'Label48
        '
        Me.Label48.AutoSize = True
        Me.Label48.Location = New System.Drawing.Point(10, 100)
        Me.Label48.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label48.Name = "Label48"
        Me.Label48.Size = New System.Drawing.Size(119, 13)
        Me.Label48.TabIndex = 35
        Me.Label48.Text = "- 4 thanh góc (Nhóm 1):"
        '
        'SL_CC
        '
        Me.SL_CC.Location = New System.Drawing.Point(164, 65)
        Me.SL_CC.Margin = New System.Windows.Forms.Padding(2)
        Me.SL_CC.Name = "SL_CC"
        Me.SL_CC.Size = New System.Drawing.Size(109, 20)
        Me.SL_CC.TabIndex = 5
        Me.SL_CC.Text = "1"
        '
        'Label75
        '
        Me.Label75.AutoSize = True
        Me.Label75.Location = New System.Drawing.Point(11, 69)
        Me.Label75.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label75.Name = "Label75"
        Me.Label75.Size = New System.Drawing.Size(91, 13)
        Me.Label75.TabIndex = 6
        Me.Label75.Text = "- Số lượng cổ cột:"
        '
        'GroupBox12
        '
        Me.GroupBox12.Controls.Add(Me.PictureBox4)
        Me.GroupBox12.ForeColor = System.Drawing.Color.White
        Me.GroupBox12.Location = New System.Drawing.Point(538, 11)
        Me.GroupBox12.Margin = New System.Windows.Forms.Padding(2)
        Me.GroupBox12.Name = "GroupBox12"
        Me.GroupBox12.Padding = New System.Windows.Forms.Padding(2)
        Me.GroupBox12.Size = New System.Drawing.Size(244, 332)
        Me.GroupBox12.TabIndex = 77
        Me.GroupBox12.TabStop = False
        Me.GroupBox12.Text = "Chi tiết mặt cắt cổ cột"
        '
        'PictureBox4
        '
        Me.PictureBox4.Image = My.Resources.Resources._33333
        Me.PictureBox4.Location = New System.Drawing.Point(4, 17)
        Me.PictureBox4.Margin = New System.Windows.Forms.Padding(2)
        Me.PictureBox4.Name = "PictureBox4"
        Me.PictureBox4.Size = New System.Drawing.Size(236, 311)
        Me.PictureBox4.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.PictureBox4.TabIndex = 0
        Me.PictureBox4.TabStop = False
        '
        'GroupBox13
        '
        Me.GroupBox13.Controls.Add(Me.PictureBox3)
        Me.GroupBox13.ForeColor = System.Drawing.Color.White
        Me.GroupBox13.Location = New System.Drawing.Point(805, 11)
        Me.GroupBox13.Margin = New System.Windows.Forms.Padding(2)
        Me.GroupBox13.Name = "GroupBox13"
        Me.GroupBox13.Padding = New System.Windows.Forms.Padding(2)
        Me.GroupBox13.Size = New System.Drawing.Size(257, 332)
        Me.GroupBox13.TabIndex = 76
        Me.GroupBox13.TabStop = False
        Me.GroupBox13.Text = "Chi tiết mặt cắt cổ cột"
        '
        'PictureBox3
        '
        Me.PictureBox3.Image = My.Resources.Resources._1111
        Me.PictureBox3.Location = New System.Drawing.Point(4, 13)
        Me.PictureBox3.Margin = New System.Windows.Forms.Padding(2)
        Me.PictureBox3.Name = "PictureBox3"
        Me.PictureBox3.Size = New System.Drawing.Size(253, 319)
        Me.PictureBox3.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.PictureBox3.TabIndex = 0
        Me.PictureBox3.TabStop = False
        '
        'TabPage5
        '
        Me.TabPage5.BackColor = System.Drawing.Color.White
        Me.TabPage5.Controls.Add(Me.LinkLabel1)
        Me.TabPage5.Controls.Add(Me.Label49)
        Me.TabPage5.Controls.Add(Me.bTKL_cad)
        Me.TabPage5.ForeColor = System.Drawing.Color.Black
        Me.TabPage5.Location = New System.Drawing.Point(4, 22)
        Me.TabPage5.Name = "TabPage5"
        Me.TabPage5.Size = New System.Drawing.Size(1099, 485)
        Me.TabPage5.TabIndex = 4
        Me.TabPage5.Text = "Khối lượng"
        '
        'TabPage6
        '
        Me.TabPage6.BackColor = System.Drawing.Color.FromArgb(CType(CType(59, Byte), Integer), CType(CType(68, Byte), Integer), CType(CType(83, Byte), Integer))
        Me.TabPage6.Controls.Add(Me.cb_NoiSoLeCC)
        Me.TabPage6.Controls.Add(Me.cob_dai_Kep)
        Me.TabPage6.Controls.Add(Me.cb_Thep_Lat_Nguoc)
        Me.TabPage6.Controls.Add(Me.cb_Kieu_bo_tri_dai)
        Me.TabPage6.Controls.Add(Me.cb_Moc_thep_de)
        Me.TabPage6.Controls.Add(Me.GroupBox1)
        Me.TabPage6.Location = New System.Drawing.Point(4, 22)
        Me.TabPage6.Name = "TabPage6"
        Me.TabPage6.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage6.Size = New System.Drawing.Size(1099, 485)
        Me.TabPage6.TabIndex = 5
        Me.TabPage6.Text = "Cài đặt"
        '
        'cb_NoiSoLeCC
        '
        Me.cb_NoiSoLeCC.AutoSize = True
        Me.cb_NoiSoLeCC.ForeColor = System.Drawing.Color.White
        Me.cb_NoiSoLeCC.Location = New System.Drawing.Point(427, 177)
        Me.cb_NoiSoLeCC.Margin = New System.Windows.Forms.Padding(2)
        Me.cb_NoiSoLeCC.Name = "cb_NoiSoLeCC"
        Me.cb_NoiSoLeCC.Size = New System.Drawing.Size(148, 17)
        Me.cb_NoiSoLeCC.TabIndex = 206
        Me.cb_NoiSoLeCC.Text = "Bố trí thép cổ cột nối sole"
        Me.cb_NoiSoLeCC.UseVisualStyleBackColor = True
        '
        'cob_dai_Kep
        '
        Me.cob_dai_Kep.AutoSize = True
        Me.cob_dai_Kep.ForeColor = System.Drawing.Color.White
        Me.cob_dai_Kep.Location = New System.Drawing.Point(427, 138)
        Me.cob_dai_Kep.Margin = New System.Windows.Forms.Padding(2)
        Me.cob_dai_Kep.Name = "cob_dai_Kep"
        Me.cob_dai_Kep.Size = New System.Drawing.Size(91, 17)
        Me.cob_dai_Kep.TabIndex = 205
        Me.cob_dai_Kep.Text = "Bố trí đai kép"
        Me.cob_dai_Kep.UseVisualStyleBackColor = True
        '
        'cb_Thep_Lat_Nguoc
        '
        Me.cb_Thep_Lat_Nguoc.AutoSize = True
        Me.cb_Thep_Lat_Nguoc.ForeColor = System.Drawing.Color.White
        Me.cb_Thep_Lat_Nguoc.Location = New System.Drawing.Point(427, 25)
        Me.cb_Thep_Lat_Nguoc.Margin = New System.Windows.Forms.Padding(2)
        Me.cb_Thep_Lat_Nguoc.Name = "cb_Thep_Lat_Nguoc"
        Me.cb_Thep_Lat_Nguoc.Size = New System.Drawing.Size(148, 17)
        Me.cb_Thep_Lat_Nguoc.TabIndex = 204
        Me.cb_Thep_Lat_Nguoc.Text = "Thép dạng dầm lật ngược"
        Me.cb_Thep_Lat_Nguoc.UseVisualStyleBackColor = True
        '
        'cb_Kieu_bo_tri_dai
        '
        Me.cb_Kieu_bo_tri_dai.AutoSize = True
        Me.cb_Kieu_bo_tri_dai.ForeColor = System.Drawing.Color.White
        Me.cb_Kieu_bo_tri_dai.Location = New System.Drawing.Point(427, 97)
        Me.cb_Kieu_bo_tri_dai.Margin = New System.Windows.Forms.Padding(2)
        Me.cb_Kieu_bo_tri_dai.Name = "cb_Kieu_bo_tri_dai"
        Me.cb_Kieu_bo_tri_dai.Size = New System.Drawing.Size(171, 17)
        Me.cb_Kieu_bo_tri_dai.TabIndex = 203
        Me.cb_Kieu_bo_tri_dai.Text = "Đai bố trí đầy đủ (Có / Không)"
        Me.cb_Kieu_bo_tri_dai.UseVisualStyleBackColor = True
        '
        'cb_Moc_thep_de
        '
        Me.cb_Moc_thep_de.AutoSize = True
        Me.cb_Moc_thep_de.ForeColor = System.Drawing.Color.White
        Me.cb_Moc_thep_de.Location = New System.Drawing.Point(427, 61)
        Me.cb_Moc_thep_de.Margin = New System.Windows.Forms.Padding(2)
        Me.cb_Moc_thep_de.Name = "cb_Moc_thep_de"
        Me.cb_Moc_thep_de.Size = New System.Drawing.Size(222, 17)
        Me.cb_Moc_thep_de.TabIndex = 202
        Me.cb_Moc_thep_de.Text = "Thép đế móng có móc thép (Có / Không)"
        Me.cb_Moc_thep_de.UseVisualStyleBackColor = True
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.BoSungGoi)
        Me.GroupBox1.Controls.Add(Me.Label93)
        Me.GroupBox1.Controls.Add(Me.Label94)
        Me.GroupBox1.Controls.Add(Me.Label95)
        Me.GroupBox1.Controls.Add(Me.BoSungNhip)
        Me.GroupBox1.Controls.Add(Me.Label96)
        Me.GroupBox1.ForeColor = System.Drawing.Color.White
        Me.GroupBox1.Location = New System.Drawing.Point(14, 13)
        Me.GroupBox1.Margin = New System.Windows.Forms.Padding(2)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Padding = New System.Windows.Forms.Padding(2)
        Me.GroupBox1.Size = New System.Drawing.Size(356, 114)
        Me.GroupBox1.TabIndex = 105
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Quy định thép bổ sung"
        '
        'BoSungGoi
        '
        Me.BoSungGoi.Location = New System.Drawing.Point(235, 61)
        Me.BoSungGoi.Margin = New System.Windows.Forms.Padding(2)
        Me.BoSungGoi.Name = "BoSungGoi"
        Me.BoSungGoi.Size = New System.Drawing.Size(44, 20)
        Me.BoSungGoi.TabIndex = 28
        Me.BoSungGoi.Text = "3"
        '
        'Label93
        '
        Me.Label93.AutoSize = True
        Me.Label93.Location = New System.Drawing.Point(298, 61)
        Me.Label93.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label93.Name = "Label93"
        Me.Label93.Size = New System.Drawing.Size(29, 13)
        Me.Label93.TabIndex = 12
        Me.Label93.Text = "(mm)"
        '
        'Label94
        '
        Me.Label94.AutoSize = True
        Me.Label94.Location = New System.Drawing.Point(298, 29)
        Me.Label94.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label94.Name = "Label94"
        Me.Label94.Size = New System.Drawing.Size(29, 13)
        Me.Label94.TabIndex = 11
        Me.Label94.Text = "(mm)"
        '
        'Label95
        '
        Me.Label95.AutoSize = True
        Me.Label95.Location = New System.Drawing.Point(7, 62)
        Me.Label95.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label95.Name = "Label95"
        Me.Label95.Size = New System.Drawing.Size(136, 13)
        Me.Label95.TabIndex = 8
        Me.Label95.Text = "- Thép bổ sung gối ( L / x ):"
        '
        'BoSungNhip
        '
        Me.BoSungNhip.Location = New System.Drawing.Point(235, 30)
        Me.BoSungNhip.Margin = New System.Windows.Forms.Padding(2)
        Me.BoSungNhip.Name = "BoSungNhip"
        Me.BoSungNhip.Size = New System.Drawing.Size(44, 20)
        Me.BoSungNhip.TabIndex = 0
        Me.BoSungNhip.Text = "6"
        '
        'Label96
        '
        Me.Label96.AutoSize = True
        Me.Label96.Location = New System.Drawing.Point(7, 30)
        Me.Label96.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label96.Name = "Label96"
        Me.Label96.Size = New System.Drawing.Size(165, 13)
        Me.Label96.TabIndex = 6
        Me.Label96.Text = "- Thép bổ sung giữa nhịp ( L / x ):"
        '
        'Label78
        '
        Me.Label78.AutoSize = True
        Me.Label78.ForeColor = System.Drawing.Color.White
        Me.Label78.Location = New System.Drawing.Point(87, 192)
        Me.Label78.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label78.Name = "Label78"
        Me.Label78.Size = New System.Drawing.Size(79, 13)
        Me.Label78.TabIndex = 205
        Me.Label78.Text = "- Cao H cổ cột:"
        '
        'txt_CaoHcc
        '
        Me.txt_CaoHcc.Location = New System.Drawing.Point(181, 189)
        Me.txt_CaoHcc.Margin = New System.Windows.Forms.Padding(2)
        Me.txt_CaoHcc.Name = "txt_CaoHcc"
        Me.txt_CaoHcc.Size = New System.Drawing.Size(48, 20)
        Me.txt_CaoHcc.TabIndex = 204
        Me.txt_CaoHcc.Text = "1000"
        '
        'Label77
        '
        Me.Label77.AutoSize = True
        Me.Label77.ForeColor = System.Drawing.Color.White
        Me.Label77.Location = New System.Drawing.Point(87, 158)
        Me.Label77.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label77.Name = "Label77"
        Me.Label77.Size = New System.Drawing.Size(85, 13)
        Me.Label77.TabIndex = 202
        Me.Label77.Text = "- Rộng Y cổ cột:"
        '
        'txt_RongYcc
        '
        Me.txt_RongYcc.Location = New System.Drawing.Point(181, 155)
        Me.txt_RongYcc.Margin = New System.Windows.Forms.Padding(2)
        Me.txt_RongYcc.Name = "txt_RongYcc"
        Me.txt_RongYcc.Size = New System.Drawing.Size(48, 20)
        Me.txt_RongYcc.TabIndex = 203
        Me.txt_RongYcc.Text = "300"
        '
        'btn_Get_dataMB
        '
        Me.btn_Get_dataMB.BackColor = System.Drawing.Color.FromArgb(CType(CType(33, Byte), Integer), CType(CType(40, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.btn_Get_dataMB.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btn_Get_dataMB.ForeColor = System.Drawing.Color.White
        Me.btn_Get_dataMB.Location = New System.Drawing.Point(91, 227)
        Me.btn_Get_dataMB.Name = "btn_Get_dataMB"
        Me.btn_Get_dataMB.Size = New System.Drawing.Size(139, 48)
        Me.btn_Get_dataMB.TabIndex = 183
        Me.btn_Get_dataMB.Text = "Lấy kích thước từ mặt bằng"
        Me.btn_Get_dataMB.UseVisualStyleBackColor = False
        '
        'lb_MB
        '
        Me.lb_MB.FormattingEnabled = True
        Me.lb_MB.Location = New System.Drawing.Point(16, 25)
        Me.lb_MB.Name = "lb_MB"
        Me.lb_MB.Size = New System.Drawing.Size(60, 82)
        Me.lb_MB.TabIndex = 184
        '
        'txtSoLuong
        '
        Me.txtSoLuong.Location = New System.Drawing.Point(181, 53)
        Me.txtSoLuong.Margin = New System.Windows.Forms.Padding(2)
        Me.txtSoLuong.Name = "txtSoLuong"
        Me.txtSoLuong.Size = New System.Drawing.Size(48, 20)
        Me.txtSoLuong.TabIndex = 1
        Me.txtSoLuong.Text = "1"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.ForeColor = System.Drawing.Color.White
        Me.Label2.Location = New System.Drawing.Point(87, 56)
        Me.Label2.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(75, 13)
        Me.Label2.TabIndex = 2
        Me.Label2.Text = "- Số lượng CK:"
        '
        'txtTenCauKien
        '
        Me.txtTenCauKien.Location = New System.Drawing.Point(182, 19)
        Me.txtTenCauKien.Margin = New System.Windows.Forms.Padding(2)
        Me.txtTenCauKien.Name = "txtTenCauKien"
        Me.txtTenCauKien.Size = New System.Drawing.Size(48, 20)
        Me.txtTenCauKien.TabIndex = 0
        Me.txtTenCauKien.Text = "MB"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.ForeColor = System.Drawing.Color.White
        Me.Label1.Location = New System.Drawing.Point(88, 22)
        Me.Label1.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(79, 13)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "- Tên cấu kiện:"
        '
        'Label68
        '
        Me.Label68.AutoSize = True
        Me.Label68.ForeColor = System.Drawing.Color.White
        Me.Label68.Location = New System.Drawing.Point(87, 124)
        Me.Label68.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label68.Name = "Label68"
        Me.Label68.Size = New System.Drawing.Size(82, 13)
        Me.Label68.TabIndex = 21
        Me.Label68.Text = "- Mép trái cột X:"
        '
        'txt_MepTraiDenTim
        '
        Me.txt_MepTraiDenTim.Location = New System.Drawing.Point(181, 121)
        Me.txt_MepTraiDenTim.Margin = New System.Windows.Forms.Padding(2)
        Me.txt_MepTraiDenTim.Name = "txt_MepTraiDenTim"
        Me.txt_MepTraiDenTim.Size = New System.Drawing.Size(48, 20)
        Me.txt_MepTraiDenTim.TabIndex = 22
        Me.txt_MepTraiDenTim.Text = "220"
        '
        'Label72
        '
        Me.Label72.AutoSize = True
        Me.Label72.ForeColor = System.Drawing.Color.White
        Me.Label72.Location = New System.Drawing.Point(87, 90)
        Me.Label72.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label72.Name = "Label72"
        Me.Label72.Size = New System.Drawing.Size(85, 13)
        Me.Label72.TabIndex = 13
        Me.Label72.Text = "- Rộng X cổ cột:"
        '
        'txt_RongXcc
        '
        Me.txt_RongXcc.Location = New System.Drawing.Point(181, 87)
        Me.txt_RongXcc.Margin = New System.Windows.Forms.Padding(2)
        Me.txt_RongXcc.Name = "txt_RongXcc"
        Me.txt_RongXcc.Size = New System.Drawing.Size(48, 20)
        Me.txt_RongXcc.TabIndex = 14
        Me.txt_RongXcc.Text = "440"
        '
        'btnVe
        '
        Me.btnVe.BackColor = System.Drawing.Color.FromArgb(CType(CType(33, Byte), Integer), CType(CType(40, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.btnVe.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnVe.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnVe.ForeColor = System.Drawing.Color.White
        Me.btnVe.Image = My.Resources.Resources.dwg
        Me.btnVe.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnVe.Location = New System.Drawing.Point(101, 395)
        Me.btnVe.Margin = New System.Windows.Forms.Padding(2)
        Me.btnVe.Name = "btnVe"
        Me.btnVe.Size = New System.Drawing.Size(139, 48)
        Me.btnVe.TabIndex = 201
        Me.btnVe.Text = "Xuất &1 Móng"
        Me.btnVe.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.btnVe.UseVisualStyleBackColor = False
        '
        'SuaMB
        '
        Me.SuaMB.BackColor = System.Drawing.SystemColors.Control
        Me.SuaMB.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.SuaMB.ForeColor = System.Drawing.Color.Black
        Me.SuaMB.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.SuaMB.Location = New System.Drawing.Point(16, 164)
        Me.SuaMB.Name = "SuaMB"
        Me.SuaMB.Size = New System.Drawing.Size(60, 28)
        Me.SuaMB.TabIndex = 254
        Me.SuaMB.Text = "Sửa/Lưu"
        Me.SuaMB.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.SuaMB.UseVisualStyleBackColor = False
        '
        'XoaHetMB
        '
        Me.XoaHetMB.BackColor = System.Drawing.SystemColors.Control
        Me.XoaHetMB.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.XoaHetMB.ForeColor = System.Drawing.Color.Black
        Me.XoaHetMB.Image = CType(resources.GetObject("XoaHetMB.Image"), System.Drawing.Image)
        Me.XoaHetMB.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.XoaHetMB.Location = New System.Drawing.Point(16, 246)
        Me.XoaHetMB.Name = "XoaHetMB"
        Me.XoaHetMB.Size = New System.Drawing.Size(60, 28)
        Me.XoaHetMB.TabIndex = 253
        Me.XoaHetMB.Text = "Xóa hết"
        Me.XoaHetMB.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.XoaHetMB.UseVisualStyleBackColor = False
        '
        'XoaMB
        '
        Me.XoaMB.BackColor = System.Drawing.SystemColors.Control
        Me.XoaMB.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.XoaMB.ForeColor = System.Drawing.Color.Black
        Me.XoaMB.Image = CType(resources.GetObject("XoaMB.Image"), System.Drawing.Image)
        Me.XoaMB.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.XoaMB.Location = New System.Drawing.Point(16, 205)
        Me.XoaMB.Name = "XoaMB"
        Me.XoaMB.Size = New System.Drawing.Size(60, 28)
        Me.XoaMB.TabIndex = 252
        Me.XoaMB.Text = "Xóa"
        Me.XoaMB.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.XoaMB.UseVisualStyleBackColor = False
        '
        'ThemMB
        '
        Me.ThemMB.BackColor = System.Drawing.SystemColors.Control
        Me.ThemMB.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.ThemMB.ForeColor = System.Drawing.Color.Black
        Me.ThemMB.Image = CType(resources.GetObject("ThemMB.Image"), System.Drawing.Image)
        Me.ThemMB.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.ThemMB.Location = New System.Drawing.Point(16, 123)
        Me.ThemMB.Name = "ThemMB"
        Me.ThemMB.Size = New System.Drawing.Size(60, 28)
        Me.ThemMB.TabIndex = 251
        Me.ThemMB.Text = "Thêm"
        Me.ThemMB.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.ThemMB.UseVisualStyleBackColor = False
        '
        'GroupBox14
        '
        Me.GroupBox14.Controls.Add(Me.lb_MB)
        Me.GroupBox14.Controls.Add(Me.btn_Get_dataMB)
        Me.GroupBox14.Controls.Add(Me.txt_RongXcc)
        Me.GroupBox14.Controls.Add(Me.SuaMB)
        Me.GroupBox14.Controls.Add(Me.Label68)
        Me.GroupBox14.Controls.Add(Me.ThemMB)
        Me.GroupBox14.Controls.Add(Me.txt_MepTraiDenTim)
        Me.GroupBox14.Controls.Add(Me.XoaHetMB)
        Me.GroupBox14.Controls.Add(Me.Label78)
        Me.GroupBox14.Controls.Add(Me.XoaMB)
        Me.GroupBox14.Controls.Add(Me.txt_CaoHcc)
        Me.GroupBox14.Controls.Add(Me.txtTenCauKien)
        Me.GroupBox14.Controls.Add(Me.txt_RongYcc)
        Me.GroupBox14.Controls.Add(Me.Label1)
        Me.GroupBox14.Controls.Add(Me.Label2)
        Me.GroupBox14.Controls.Add(Me.Label72)
        Me.GroupBox14.Controls.Add(Me.txtSoLuong)
        Me.GroupBox14.Controls.Add(Me.Label77)
        Me.GroupBox14.ForeColor = System.Drawing.Color.White
        Me.GroupBox14.Location = New System.Drawing.Point(11, 37)
        Me.GroupBox14.Margin = New System.Windows.Forms.Padding(2)
        Me.GroupBox14.Name = "GroupBox14"
        Me.GroupBox14.Padding = New System.Windows.Forms.Padding(2)
        Me.GroupBox14.Size = New System.Drawing.Size(245, 292)
        Me.GroupBox14.TabIndex = 255
        Me.GroupBox14.TabStop = False
        Me.GroupBox14.Text = "Thông tin móng"
        '
        'LinkLabel1
        '
        Me.LinkLabel1.AutoSize = True
        Me.LinkLabel1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Italic, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LinkLabel1.Location = New System.Drawing.Point(416, 182)
        Me.LinkLabel1.Name = "LinkLabel1"
        Me.LinkLabel1.Size = New System.Drawing.Size(256, 13)
        Me.LinkLabel1.TabIndex = 248
        Me.LinkLabel1.TabStop = True
        Me.LinkLabel1.Text = "Xem video hướng dẫn xuất khối lượng theo cách mới"
        '
        'Label49
        '
        Me.Label49.AutoSize = True
        Me.Label49.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label49.ForeColor = System.Drawing.Color.Black
        Me.Label49.Location = New System.Drawing.Point(382, 149)
        Me.Label49.Name = "Label49"
        Me.Label49.Size = New System.Drawing.Size(323, 16)
        Me.Label49.TabIndex = 247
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
        Me.bTKL_cad.Location = New System.Drawing.Point(473, 218)
        Me.bTKL_cad.Name = "bTKL_cad"
        Me.bTKL_cad.Size = New System.Drawing.Size(115, 40)
        Me.bTKL_cad.TabIndex = 246
        Me.bTKL_cad.Text = "        Lấy khối lượng từ bản vẽ"
        Me.bTKL_cad.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.bTKL_cad.UseVisualStyleBackColor = False
        '
        'Mong_bang_new
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(59, Byte), Integer), CType(CType(68, Byte), Integer), CType(CType(83, Byte), Integer))
        Me.ClientSize = New System.Drawing.Size(1366, 553)
        Me.Controls.Add(Me.GroupBox14)
        Me.Controls.Add(Me.ToolStrip1)
        Me.Controls.Add(Me.btn_ve_toan_bo_mong)
        Me.Controls.Add(Me.TabControl1)
        Me.Controls.Add(Me.btnVe)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.Fixed3D
        Me.Name = "Mong_bang_new"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "sxCAD-Thiết kế móng băng | www.foundation-tools.example"
        Me.ToolStrip1.ResumeLayout(False)
        Me.ToolStrip1.PerformLayout()
        Me.TabControl1.ResumeLayout(False)
        Me.TabPage1.ResumeLayout(False)
        Me.TabPage1.PerformLayout()
        Me.GroupBox15.ResumeLayout(False)
        Me.GroupBox15.PerformLayout()
        CType(Me.PicMB, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox6.ResumeLayout(False)
        Me.GroupBox6.PerformLayout()
        Me.GroupBox7.ResumeLayout(False)
        Me.GroupBox7.PerformLayout()
        Me.TabPage2.ResumeLayout(False)
        Me.TabPage2.PerformLayout()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.GroupBox4.ResumeLayout(False)
        Me.GroupBox4.PerformLayout()
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox3.PerformLayout()
        Me.GroupBox5.ResumeLayout(False)
        Me.GroupBox5.PerformLayout()
        CType(Me.pic_mb_phai, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.pic_mb_trai, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.pic_mb_ok, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabPage4.ResumeLayout(False)
        Me.GroupBox11.ResumeLayout(False)
        Me.GroupBox11.PerformLayout()
        Me.GroupBox12.ResumeLayout(False)
        CType(Me.PictureBox4, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox13.ResumeLayout(False)
        CType(Me.PictureBox3, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabPage5.ResumeLayout(False)
        Me.TabPage5.PerformLayout()
        Me.TabPage6.ResumeLayout(False)
        Me.TabPage6.PerformLayout()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.GroupBox14.ResumeLayout(False)
        Me.GroupBox14.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
