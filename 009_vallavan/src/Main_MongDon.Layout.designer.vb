Partial Class Main_MongDon
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Main_MongDon))
        Me.TabControl1 = New System.Windows.Forms.TabControl()
        Me.TabPage1 = New System.Windows.Forms.TabPage()
        Me.Label60 = New System.Windows.Forms.Label()
        Me.Label62 = New System.Windows.Forms.Label()
        Me.txt_cao_do_tu_nhien = New System.Windows.Forms.TextBox()
        Me.Label63 = New System.Windows.Forms.Label()
        Me.btnSetting_mong_don = New System.Windows.Forms.Button()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.Label21 = New System.Windows.Forms.Label()
        Me.Label22 = New System.Windows.Forms.Label()
        Me.txt_Y11 = New System.Windows.Forms.TextBox()
        Me.Label19 = New System.Windows.Forms.Label()
        Me.Label20 = New System.Windows.Forms.Label()
        Me.txt_X11 = New System.Windows.Forms.TextBox()
        Me.Label17 = New System.Windows.Forms.Label()
        Me.Label18 = New System.Windows.Forms.Label()
        Me.txt_Ycot1 = New System.Windows.Forms.TextBox()
        Me.Label15 = New System.Windows.Forms.Label()
        Me.Label16 = New System.Windows.Forms.Label()
        Me.txt_Xcot1 = New System.Windows.Forms.TextBox()
        Me.GroupBox12 = New System.Windows.Forms.GroupBox()
        Me.Label24 = New System.Windows.Forms.Label()
        Me.txt_Hm = New System.Windows.Forms.TextBox()
        Me.Label25 = New System.Windows.Forms.Label()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.txt_Ycc1 = New System.Windows.Forms.TextBox()
        Me.txt_Hcom = New System.Windows.Forms.TextBox()
        Me.Label14 = New System.Windows.Forms.Label()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.txt_Xcc1 = New System.Windows.Forms.TextBox()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.txt_Hg = New System.Windows.Forms.TextBox()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.txt_Hcm = New System.Windows.Forms.TextBox()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.txt_Hdm1 = New System.Windows.Forms.TextBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.txt_Btl = New System.Windows.Forms.TextBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label53 = New System.Windows.Forms.Label()
        Me.Label52 = New System.Windows.Forms.Label()
        Me.Label49 = New System.Windows.Forms.Label()
        Me.txt_Xmong = New System.Windows.Forms.TextBox()
        Me.txt_Ymong = New System.Windows.Forms.TextBox()
        Me.Label50 = New System.Windows.Forms.Label()
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.lbl_hamluong = New System.Windows.Forms.Label()
        Me.txt_SL_Thep_Cy1 = New System.Windows.Forms.TextBox()
        Me.lbl_dientich = New System.Windows.Forms.Label()
        Me.txt_SL_Thep_Cx1 = New System.Windows.Forms.TextBox()
        Me.lbl_SL = New System.Windows.Forms.Label()
        Me.Label31 = New System.Windows.Forms.Label()
        Me.txt_aDai1 = New System.Windows.Forms.TextBox()
        Me.Label32 = New System.Windows.Forms.Label()
        Me.txt_FaDai1 = New System.Windows.Forms.ComboBox()
        Me.Label33 = New System.Windows.Forms.Label()
        Me.Label88 = New System.Windows.Forms.Label()
        Me.txt_DK_Thep1 = New System.Windows.Forms.ComboBox()
        Me.Label79 = New System.Windows.Forms.Label()
        Me.Label82 = New System.Windows.Forms.Label()
        Me.Label84 = New System.Windows.Forms.Label()
        Me.Label85 = New System.Windows.Forms.Label()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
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
        Me.Button7 = New System.Windows.Forms.Button()
        Me.TabPage2 = New System.Windows.Forms.TabPage()
        Me.GroupBox8 = New System.Windows.Forms.GroupBox()
        Me.Label59 = New System.Windows.Forms.Label()
        Me.pn_BT = New System.Windows.Forms.Panel()
        Me.pn_TRUC = New System.Windows.Forms.Panel()
        Me.Label43 = New System.Windows.Forms.Label()
        Me.pn_TEXT_MC = New System.Windows.Forms.Panel()
        Me.Label45 = New System.Windows.Forms.Label()
        Me.pn_TC = New System.Windows.Forms.Panel()
        Me.Label46 = New System.Windows.Forms.Label()
        Me.pn_TD = New System.Windows.Forms.Panel()
        Me.Label47 = New System.Windows.Forms.Label()
        Me.pn_DUT = New System.Windows.Forms.Panel()
        Me.Label48 = New System.Windows.Forms.Label()
        Me.pn_TEXT = New System.Windows.Forms.Panel()
        Me.Label51 = New System.Windows.Forms.Label()
        Me.pn_KHAC = New System.Windows.Forms.Panel()
        Me.Label54 = New System.Windows.Forms.Label()
        Me.pn_MC = New System.Windows.Forms.Panel()
        Me.Label55 = New System.Windows.Forms.Label()
        Me.pn_DIM = New System.Windows.Forms.Panel()
        Me.Label56 = New System.Windows.Forms.Label()
        Me.Label57 = New System.Windows.Forms.Label()
        Me.Label58 = New System.Windows.Forms.Label()
        Me.GroupBox7 = New System.Windows.Forms.GroupBox()
        Me.Label39 = New System.Windows.Forms.Label()
        Me.Label34 = New System.Windows.Forms.Label()
        Me.txt_baove_thep_MD = New System.Windows.Forms.TextBox()
        Me.txt_ky_hieu_rai_thep_MD = New System.Windows.Forms.TextBox()
        Me.txt_thep_chan_Cot_MD = New System.Windows.Forms.TextBox()
        Me.Label36 = New System.Windows.Forms.Label()
        Me.Label38 = New System.Windows.Forms.Label()
        Me.Label35 = New System.Windows.Forms.Label()
        Me.txt_hatch_bt_MD = New System.Windows.Forms.TextBox()
        Me.txt_kc2dim_MD = New System.Windows.Forms.TextBox()
        Me.Label30 = New System.Windows.Forms.Label()
        Me.txt_Neo_thep_MD = New System.Windows.Forms.TextBox()
        Me.Label37 = New System.Windows.Forms.Label()
        Me.txt_caochu_MD = New System.Windows.Forms.TextBox()
        Me.GroupBox5 = New System.Windows.Forms.GroupBox()
        Me.rdo_Dung_Tam = New System.Windows.Forms.RadioButton()
        Me.rdo_Lech_X_Y = New System.Windows.Forms.RadioButton()
        Me.rdo_Lech_Y = New System.Windows.Forms.RadioButton()
        Me.rdo_Lech_X = New System.Windows.Forms.RadioButton()
        Me.Label28 = New System.Windows.Forms.Label()
        Me.Label26 = New System.Windows.Forms.Label()
        Me.Label29 = New System.Windows.Forms.Label()
        Me.Label27 = New System.Windows.Forms.Label()
        Me.btn_mac_dinh_md = New System.Windows.Forms.Button()
        Me.btn_DongY = New System.Windows.Forms.Button()
        Me.btn_excel = New System.Windows.Forms.Button()
        Me.SystemTray = New System.Windows.Forms.Button()
        Me.btn_XuatMatCat = New System.Windows.Forms.Button()
        Me.btn_vemong = New System.Windows.Forms.Button()
        Me.ListView1 = New System.Windows.Forms.ListView()
        Me.ColumnHeader15 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ColumnHeader16 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.lblTacGiaok = New System.Windows.Forms.Label()
        Me.CheckBox2 = New System.Windows.Forms.CheckBox()
        Me.txtdktruc = New System.Windows.Forms.TextBox()
        Me.Label23 = New System.Windows.Forms.Label()
        Me.CheckBox1 = New System.Windows.Forms.CheckBox()
        Me.txtSLCy1 = New System.Windows.Forms.ComboBox()
        Me.txtSLCx1 = New System.Windows.Forms.ComboBox()
        Me.LinkLabel111 = New System.Windows.Forms.LinkLabel()
        Me.GroupBox6 = New System.Windows.Forms.GroupBox()
        Me.pic_vallaVan = New System.Windows.Forms.PictureBox()
        Me.pic_youtube = New System.Windows.Forms.PictureBox()
        Me.pic_zalo = New System.Windows.Forms.PictureBox()
        Me.Pic_facebook = New System.Windows.Forms.PictureBox()
        Me.GroupBox4 = New System.Windows.Forms.GroupBox()
        Me.Button10 = New System.Windows.Forms.Button()
        Me.ColorDialog1 = New System.Windows.Forms.ColorDialog()
        Me.ErrorProvider1 = New System.Windows.Forms.ErrorProvider(Me.components)
        Me.Button9 = New System.Windows.Forms.Button()
        Me.Button8 = New System.Windows.Forms.Button()
        Me.Pic1 = New System.Windows.Forms.PictureBox()
        Me.PictureBox1 = New System.Windows.Forms.PictureBox()
        Me.TabControl1.SuspendLayout()
        Me.TabPage1.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox12.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.TabPage2.SuspendLayout()
        Me.GroupBox8.SuspendLayout()
        Me.GroupBox7.SuspendLayout()
        Me.GroupBox5.SuspendLayout()
        Me.GroupBox6.SuspendLayout()
        CType(Me.pic_vallaVan, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.pic_youtube, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.pic_zalo, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Pic_facebook, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox4.SuspendLayout()
        CType(Me.ErrorProvider1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Pic1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        'TabControl1
        Me.TabControl1.Controls.Add(Me.TabPage1)
        Me.TabControl1.Controls.Add(Me.TabPage2)
        Me.TabControl1.Location = New System.Drawing.Point(2, 8)
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.SelectedIndex = 0
        Me.TabControl1.Size = New System.Drawing.Size(551, 427)
        Me.TabControl1.TabIndex = 1
        'TabPage1
        Me.TabPage1.BackColor = System.Drawing.Color.DimGray
        Me.TabPage1.Controls.Add(Me.Label60)
        Me.TabPage1.Controls.Add(Me.Label62)
        Me.TabPage1.Controls.Add(Me.txt_cao_do_tu_nhien)
        Me.TabPage1.Controls.Add(Me.Label63)
        Me.TabPage1.Controls.Add(Me.btnSetting_mong_don)
        Me.TabPage1.Controls.Add(Me.GroupBox1)
        Me.TabPage1.Controls.Add(Me.GroupBox12)
        Me.TabPage1.Controls.Add(Me.GroupBox3)
        Me.TabPage1.Controls.Add(Me.GroupBox2)
        Me.TabPage1.Controls.Add(Me.Button7)
        Me.TabPage1.ForeColor = System.Drawing.Color.White
        Me.TabPage1.Location = New System.Drawing.Point(4, 22)
        Me.TabPage1.Name = "TabPage1"
        Me.TabPage1.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage1.Size = New System.Drawing.Size(543, 401)
        Me.TabPage1.TabIndex = 0
        Me.TabPage1.Text = "Kích thước móng - Cổ cột - Bố trí thép"
        'Label60
        Me.Label60.AutoSize = True
        Me.Label60.Location = New System.Drawing.Point(157, 294)
        Me.Label60.Name = "Label60"
        Me.Label60.Size = New System.Drawing.Size(10, 13)
        Me.Label60.TabIndex = 99
        Me.Label60.Text = "-"
        'Label62
        Me.Label62.AutoSize = True
        Me.Label62.Location = New System.Drawing.Point(230, 297)
        Me.Label62.Name = "Label62"
        Me.Label62.Size = New System.Drawing.Size(29, 13)
        Me.Label62.TabIndex = 53
        Me.Label62.Text = "(mm)"
        'txt_cao_do_tu_nhien
        Me.txt_cao_do_tu_nhien.Location = New System.Drawing.Point(170, 294)
        Me.txt_cao_do_tu_nhien.Name = "txt_cao_do_tu_nhien"
        Me.txt_cao_do_tu_nhien.Size = New System.Drawing.Size(50, 20)
        Me.txt_cao_do_tu_nhien.TabIndex = 51
        Me.txt_cao_do_tu_nhien.Text = "600"
        'Label63
        Me.Label63.AutoSize = True
        Me.Label63.Location = New System.Drawing.Point(12, 297)
        Me.Label63.Name = "Label63"
        Me.Label63.Size = New System.Drawing.Size(92, 13)
        Me.Label63.TabIndex = 52
        Me.Label63.Text = "- Cao độ tự nhiên:"
        'btnSetting_mong_don
        Me.btnSetting_mong_don.BackColor = System.Drawing.Color.DimGray
        Me.btnSetting_mong_don.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnSetting_mong_don.ForeColor = System.Drawing.Color.White
        Me.btnSetting_mong_don.Image = CType(resources.GetObject("btnSetting_mong_don.Image"), System.Drawing.Image)
        Me.btnSetting_mong_don.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnSetting_mong_don.Location = New System.Drawing.Point(303, 341)
        Me.btnSetting_mong_don.Name = "btnSetting_mong_don"
        Me.btnSetting_mong_don.Size = New System.Drawing.Size(86, 43)
        Me.btnSetting_mong_don.TabIndex = 98
        Me.btnSetting_mong_don.Text = "Cài đặt"
        Me.btnSetting_mong_don.UseVisualStyleBackColor = False
        'GroupBox1
        Me.GroupBox1.Controls.Add(Me.Label21)
        Me.GroupBox1.Controls.Add(Me.Label22)
        Me.GroupBox1.Controls.Add(Me.txt_Y11)
        Me.GroupBox1.Controls.Add(Me.Label19)
        Me.GroupBox1.Controls.Add(Me.Label20)
        Me.GroupBox1.Controls.Add(Me.txt_X11)
        Me.GroupBox1.Controls.Add(Me.Label17)
        Me.GroupBox1.Controls.Add(Me.Label18)
        Me.GroupBox1.Controls.Add(Me.txt_Ycot1)
        Me.GroupBox1.Controls.Add(Me.Label15)
        Me.GroupBox1.Controls.Add(Me.Label16)
        Me.GroupBox1.Controls.Add(Me.txt_Xcot1)
        Me.GroupBox1.ForeColor = System.Drawing.Color.White
        Me.GroupBox1.Location = New System.Drawing.Point(273, 13)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(266, 124)
        Me.GroupBox1.TabIndex = 31
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Kích thước cổ cột"
        'Label21
        Me.Label21.AutoSize = True
        Me.Label21.Location = New System.Drawing.Point(232, 104)
        Me.Label21.Name = "Label21"
        Me.Label21.Size = New System.Drawing.Size(29, 13)
        Me.Label21.TabIndex = 59
        Me.Label21.Text = "(mm)"
        'Label22
        Me.Label22.AutoSize = True
        Me.Label22.Location = New System.Drawing.Point(5, 99)
        Me.Label22.Name = "Label22"
        Me.Label22.Size = New System.Drawing.Size(93, 13)
        Me.Label22.TabIndex = 58
        Me.Label22.Text = "- Vị trí cổ cột(Y1) :"
        'txt_Y11
        Me.txt_Y11.Location = New System.Drawing.Point(176, 98)
        Me.txt_Y11.Name = "txt_Y11"
        Me.txt_Y11.Size = New System.Drawing.Size(50, 20)
        Me.txt_Y11.TabIndex = 3
        Me.txt_Y11.Text = "150"
        'Label19
        Me.Label19.AutoSize = True
        Me.Label19.Location = New System.Drawing.Point(232, 74)
        Me.Label19.Name = "Label19"
        Me.Label19.Size = New System.Drawing.Size(29, 13)
        Me.Label19.TabIndex = 56
        Me.Label19.Text = "(mm)"
        'Label20
        Me.Label20.AutoSize = True
        Me.Label20.Location = New System.Drawing.Point(5, 73)
        Me.Label20.Name = "Label20"
        Me.Label20.Size = New System.Drawing.Size(93, 13)
        Me.Label20.TabIndex = 55
        Me.Label20.Text = "- Vị trí cổ cột(X1) :"
        'txt_X11
        Me.txt_X11.Location = New System.Drawing.Point(176, 70)
        Me.txt_X11.Name = "txt_X11"
        Me.txt_X11.Size = New System.Drawing.Size(50, 20)
        Me.txt_X11.TabIndex = 2
        Me.txt_X11.Text = "150"
        'Label17
        Me.Label17.AutoSize = True
        Me.Label17.Location = New System.Drawing.Point(232, 46)
        Me.Label17.Name = "Label17"
        Me.Label17.Size = New System.Drawing.Size(29, 13)
        Me.Label17.TabIndex = 53
        Me.Label17.Text = "(mm)"
        'Label18
        Me.Label18.AutoSize = True
        Me.Label18.Location = New System.Drawing.Point(5, 46)
        Me.Label18.Name = "Label18"
        Me.Label18.Size = New System.Drawing.Size(117, 13)
        Me.Label18.TabIndex = 52
        Me.Label18.Text = "- Bề dài cổ cột(YCOT) :"
        'txt_Ycot1
        Me.txt_Ycot1.Location = New System.Drawing.Point(176, 43)
        Me.txt_Ycot1.Name = "txt_Ycot1"
        Me.txt_Ycot1.Size = New System.Drawing.Size(50, 20)
        Me.txt_Ycot1.TabIndex = 1
        Me.txt_Ycot1.Text = "300"
        'Label15
        Me.Label15.AutoSize = True
        Me.Label15.Location = New System.Drawing.Point(232, 18)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New System.Drawing.Size(29, 13)
        Me.Label15.TabIndex = 50
        Me.Label15.Text = "(mm)"
        'Label16
        Me.Label16.AutoSize = True
        Me.Label16.Location = New System.Drawing.Point(5, 20)
        Me.Label16.Name = "Label16"
        Me.Label16.Size = New System.Drawing.Size(124, 13)
        Me.Label16.TabIndex = 49
        Me.Label16.Text = "- Bề rộng cổ cột(XCOT) :"
        'txt_Xcot1
        Me.txt_Xcot1.Location = New System.Drawing.Point(176, 16)
        Me.txt_Xcot1.Name = "txt_Xcot1"
        Me.txt_Xcot1.Size = New System.Drawing.Size(50, 20)
        Me.txt_Xcot1.TabIndex = 0
        Me.txt_Xcot1.Text = "300"
        'GroupBox12
        Me.GroupBox12.Controls.Add(Me.Label24)
        Me.GroupBox12.Controls.Add(Me.txt_Hm)
        Me.GroupBox12.Controls.Add(Me.Label25)
        Me.GroupBox12.Controls.Add(Me.Label13)
        Me.GroupBox12.Controls.Add(Me.txt_Ycc1)
        Me.GroupBox12.Controls.Add(Me.txt_Hcom)
        Me.GroupBox12.Controls.Add(Me.Label14)
        Me.GroupBox12.Controls.Add(Me.Label11)
        Me.GroupBox12.Controls.Add(Me.txt_Xcc1)
        Me.GroupBox12.Controls.Add(Me.Label12)
        Me.GroupBox12.Controls.Add(Me.Label9)
        Me.GroupBox12.Controls.Add(Me.txt_Hg)
        Me.GroupBox12.Controls.Add(Me.Label10)
        Me.GroupBox12.Controls.Add(Me.Label7)
        Me.GroupBox12.Controls.Add(Me.Label8)
        Me.GroupBox12.Controls.Add(Me.Label5)
        Me.GroupBox12.Controls.Add(Me.txt_Hcm)
        Me.GroupBox12.Controls.Add(Me.Label6)
        Me.GroupBox12.Controls.Add(Me.Label3)
        Me.GroupBox12.Controls.Add(Me.txt_Hdm1)
        Me.GroupBox12.Controls.Add(Me.Label4)
        Me.GroupBox12.Controls.Add(Me.Label1)
        Me.GroupBox12.Controls.Add(Me.txt_Btl)
        Me.GroupBox12.Controls.Add(Me.Label2)
        Me.GroupBox12.Controls.Add(Me.Label53)
        Me.GroupBox12.Controls.Add(Me.Label52)
        Me.GroupBox12.Controls.Add(Me.Label49)
        Me.GroupBox12.Controls.Add(Me.txt_Xmong)
        Me.GroupBox12.Controls.Add(Me.txt_Ymong)
        Me.GroupBox12.Controls.Add(Me.Label50)
        Me.GroupBox12.ForeColor = System.Drawing.Color.White
        Me.GroupBox12.Location = New System.Drawing.Point(7, 13)
        Me.GroupBox12.Name = "GroupBox12"
        Me.GroupBox12.Size = New System.Drawing.Size(260, 271)
        Me.GroupBox12.TabIndex = 30
        Me.GroupBox12.TabStop = False
        Me.GroupBox12.Text = "Kích thước móng"
        'Label24
        Me.Label24.AutoSize = True
        Me.Label24.Location = New System.Drawing.Point(223, 278)
        Me.Label24.Name = "Label24"
        Me.Label24.Size = New System.Drawing.Size(29, 13)
        Me.Label24.TabIndex = 50
        Me.Label24.Text = "(mm)"
        'txt_Hm
        Me.txt_Hm.Location = New System.Drawing.Point(164, 217)
        Me.txt_Hm.Name = "txt_Hm"
        Me.txt_Hm.Size = New System.Drawing.Size(50, 20)
        Me.txt_Hm.TabIndex = 48
        Me.txt_Hm.Text = "1500"
        'Label25
        Me.Label25.AutoSize = True
        Me.Label25.Location = New System.Drawing.Point(5, 220)
        Me.Label25.Name = "Label25"
        Me.Label25.Size = New System.Drawing.Size(144, 13)
        Me.Label25.TabIndex = 49
        Me.Label25.Text = "- Chiều sâu chôn móng(Hm) :"
        'Label13
        Me.Label13.AutoSize = True
        Me.Label13.Location = New System.Drawing.Point(223, 107)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(29, 13)
        Me.Label13.TabIndex = 47
        Me.Label13.Text = "(mm)"
        'txt_Ycc1
        Me.txt_Ycc1.Location = New System.Drawing.Point(164, 104)
        Me.txt_Ycc1.Name = "txt_Ycc1"
        Me.txt_Ycc1.Size = New System.Drawing.Size(50, 20)
        Me.txt_Ycc1.TabIndex = 3
        Me.txt_Ycc1.Text = "150"
        'txt_Hcom
        Me.txt_Hcom.Enabled = False
        Me.txt_Hcom.Location = New System.Drawing.Point(164, 275)
        Me.txt_Hcom.Name = "txt_Hcom"
        Me.txt_Hcom.Size = New System.Drawing.Size(50, 20)
        Me.txt_Hcom.TabIndex = 7
        Me.txt_Hcom.Text = "1200"
        'Label14
        Me.Label14.AutoSize = True
        Me.Label14.Location = New System.Drawing.Point(6, 108)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(84, 13)
        Me.Label14.TabIndex = 46
        Me.Label14.Text = "- Vị trí trục Ycc :"
        'Label11
        Me.Label11.AutoSize = True
        Me.Label11.Location = New System.Drawing.Point(223, 79)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(29, 13)
        Me.Label11.TabIndex = 44
        Me.Label11.Text = "(mm)"
        'txt_Xcc1
        Me.txt_Xcc1.Location = New System.Drawing.Point(164, 76)
        Me.txt_Xcc1.Name = "txt_Xcc1"
        Me.txt_Xcc1.Size = New System.Drawing.Size(50, 20)
        Me.txt_Xcc1.TabIndex = 2
        Me.txt_Xcc1.Text = "150"
        'Label12
        Me.Label12.AutoSize = True
        Me.Label12.Location = New System.Drawing.Point(6, 80)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(84, 13)
        Me.Label12.TabIndex = 43
        Me.Label12.Text = "- Vị trí trục Xcc :"
        'Label9
        Me.Label9.AutoSize = True
        Me.Label9.Location = New System.Drawing.Point(223, 249)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(29, 13)
        Me.Label9.TabIndex = 41
        Me.Label9.Text = "(mm)"
        'txt_Hg
        Me.txt_Hg.Location = New System.Drawing.Point(164, 246)
        Me.txt_Hg.Name = "txt_Hg"
        Me.txt_Hg.Size = New System.Drawing.Size(50, 20)
        Me.txt_Hg.TabIndex = 8
        Me.txt_Hg.Text = "300"
        'Label10
        Me.Label10.AutoSize = True
        Me.Label10.Location = New System.Drawing.Point(5, 250)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(118, 13)
        Me.Label10.TabIndex = 40
        Me.Label10.Text = "- Cao giằng móng(HG) :"
        'Label7
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(223, 221)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(29, 13)
        Me.Label7.TabIndex = 38
        Me.Label7.Text = "(mm)"
        'Label8
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(5, 277)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(120, 13)
        Me.Label8.TabIndex = 37
        Me.Label8.Text = "- Cao cổ móng(HCOM) :"
        'Label5
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(223, 193)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(29, 13)
        Me.Label5.TabIndex = 35
        Me.Label5.Text = "(mm)"
        'txt_Hcm
        Me.txt_Hcm.Location = New System.Drawing.Point(164, 189)
        Me.txt_Hcm.Name = "txt_Hcm"
        Me.txt_Hcm.Size = New System.Drawing.Size(50, 20)
        Me.txt_Hcm.TabIndex = 6
        Me.txt_Hcm.Text = "250"
        'Label6
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(6, 193)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(124, 13)
        Me.Label6.TabIndex = 34
        Me.Label6.Text = "- Cao cánh móng(HCM) :"
        'Label3
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(223, 164)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(29, 13)
        Me.Label3.TabIndex = 32
        Me.Label3.Text = "(mm)"
        'txt_Hdm1
        Me.txt_Hdm1.Location = New System.Drawing.Point(164, 161)
        Me.txt_Hdm1.Name = "txt_Hdm1"
        Me.txt_Hdm1.Size = New System.Drawing.Size(50, 20)
        Me.txt_Hdm1.TabIndex = 5
        Me.txt_Hdm1.Text = "300"
        'Label4
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(5, 165)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(114, 13)
        Me.Label4.TabIndex = 31
        Me.Label4.Text = "- Cao đế móng(HDM) :"
        'Label1
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(223, 136)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(29, 13)
        Me.Label1.TabIndex = 29
        Me.Label1.Text = "(mm)"
        'txt_Btl
        Me.txt_Btl.Location = New System.Drawing.Point(164, 132)
        Me.txt_Btl.Name = "txt_Btl"
        Me.txt_Btl.Size = New System.Drawing.Size(50, 20)
        Me.txt_Btl.TabIndex = 4
        Me.txt_Btl.Text = "100"
        'Label2
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(5, 136)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(116, 13)
        Me.Label2.TabIndex = 28
        Me.Label2.Text = "- Lớp bê tông lót(BTL) :"
        'Label53
        Me.Label53.AutoSize = True
        Me.Label53.Location = New System.Drawing.Point(223, 22)
        Me.Label53.Name = "Label53"
        Me.Label53.Size = New System.Drawing.Size(29, 13)
        Me.Label53.TabIndex = 19
        Me.Label53.Text = "(mm)"
        'Label52
        Me.Label52.AutoSize = True
        Me.Label52.Location = New System.Drawing.Point(223, 50)
        Me.Label52.Name = "Label52"
        Me.Label52.Size = New System.Drawing.Size(29, 13)
        Me.Label52.TabIndex = 18
        Me.Label52.Text = "(mm)"
        'Label49
        Me.Label49.AutoSize = True
        Me.Label49.Location = New System.Drawing.Point(6, 23)
        Me.Label49.Name = "Label49"
        Me.Label49.Size = New System.Drawing.Size(143, 13)
        Me.Label49.TabIndex = 12
        Me.Label49.Text = "- Kích thước móng (Xmong) :"
        'txt_Xmong
        Me.txt_Xmong.Location = New System.Drawing.Point(164, 19)
        Me.txt_Xmong.Name = "txt_Xmong"
        Me.txt_Xmong.Size = New System.Drawing.Size(50, 20)
        Me.txt_Xmong.TabIndex = 0
        Me.txt_Xmong.Text = "1500"
        'txt_Ymong
        Me.txt_Ymong.Location = New System.Drawing.Point(164, 47)
        Me.txt_Ymong.Name = "txt_Ymong"
        Me.txt_Ymong.Size = New System.Drawing.Size(50, 20)
        Me.txt_Ymong.TabIndex = 1
        Me.txt_Ymong.Text = "1600"
        'Label50
        Me.Label50.AutoSize = True
        Me.Label50.Location = New System.Drawing.Point(6, 51)
        Me.Label50.Name = "Label50"
        Me.Label50.Size = New System.Drawing.Size(143, 13)
        Me.Label50.TabIndex = 14
        Me.Label50.Text = "- Kích thước móng (Ymong) :"
        'GroupBox3
        Me.GroupBox3.Controls.Add(Me.lbl_hamluong)
        Me.GroupBox3.Controls.Add(Me.txt_SL_Thep_Cy1)
        Me.GroupBox3.Controls.Add(Me.lbl_dientich)
        Me.GroupBox3.Controls.Add(Me.txt_SL_Thep_Cx1)
        Me.GroupBox3.Controls.Add(Me.lbl_SL)
        Me.GroupBox3.Controls.Add(Me.Label31)
        Me.GroupBox3.Controls.Add(Me.txt_aDai1)
        Me.GroupBox3.Controls.Add(Me.Label32)
        Me.GroupBox3.Controls.Add(Me.txt_FaDai1)
        Me.GroupBox3.Controls.Add(Me.Label33)
        Me.GroupBox3.Controls.Add(Me.Label88)
        Me.GroupBox3.Controls.Add(Me.txt_DK_Thep1)
        Me.GroupBox3.Controls.Add(Me.Label79)
        Me.GroupBox3.Controls.Add(Me.Label82)
        Me.GroupBox3.Controls.Add(Me.Label84)
        Me.GroupBox3.Controls.Add(Me.Label85)
        Me.GroupBox3.ForeColor = System.Drawing.Color.White
        Me.GroupBox3.Location = New System.Drawing.Point(273, 139)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(266, 185)
        Me.GroupBox3.TabIndex = 65
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "Bố trí thép cổ cột"
        'lbl_hamluong
        Me.lbl_hamluong.AutoSize = True
        Me.lbl_hamluong.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.lbl_hamluong.Location = New System.Drawing.Point(8, 164)
        Me.lbl_hamluong.Name = "lbl_hamluong"
        Me.lbl_hamluong.Size = New System.Drawing.Size(140, 13)
        Me.lbl_hamluong.TabIndex = 92
        Me.lbl_hamluong.Text = "- Hàm lượng cốt thép là : 0%"
        'txt_SL_Thep_Cy1
        Me.txt_SL_Thep_Cy1.Location = New System.Drawing.Point(176, 47)
        Me.txt_SL_Thep_Cy1.Name = "txt_SL_Thep_Cy1"
        Me.txt_SL_Thep_Cy1.Size = New System.Drawing.Size(50, 20)
        Me.txt_SL_Thep_Cy1.TabIndex = 1
        Me.txt_SL_Thep_Cy1.Text = "0"
        'lbl_dientich
        Me.lbl_dientich.AutoSize = True
        Me.lbl_dientich.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.lbl_dientich.Location = New System.Drawing.Point(8, 147)
        Me.lbl_dientich.Name = "lbl_dientich"
        Me.lbl_dientich.Size = New System.Drawing.Size(243, 13)
        Me.lbl_dientich.TabIndex = 91
        Me.lbl_dientich.Text = "- Tổng diện tích cốt thép đang sử dụng là : 0 cm2"
        'txt_SL_Thep_Cx1
        Me.txt_SL_Thep_Cx1.Location = New System.Drawing.Point(176, 19)
        Me.txt_SL_Thep_Cx1.Name = "txt_SL_Thep_Cx1"
        Me.txt_SL_Thep_Cx1.Size = New System.Drawing.Size(50, 20)
        Me.txt_SL_Thep_Cx1.TabIndex = 0
        Me.txt_SL_Thep_Cx1.Text = "4"
        'lbl_SL
        Me.lbl_SL.AutoSize = True
        Me.lbl_SL.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.lbl_SL.Location = New System.Drawing.Point(8, 129)
        Me.lbl_SL.Name = "lbl_SL"
        Me.lbl_SL.Size = New System.Drawing.Size(201, 13)
        Me.lbl_SL.TabIndex = 90
        Me.lbl_SL.Text = "- Đang sử dụng : 0 thanh đường kính D0"
        'Label31
        Me.Label31.AutoSize = True
        Me.Label31.Location = New System.Drawing.Point(232, 104)
        Me.Label31.Name = "Label31"
        Me.Label31.Size = New System.Drawing.Size(29, 13)
        Me.Label31.TabIndex = 97
        Me.Label31.Text = "(mm)"
        'txt_aDai1
        Me.txt_aDai1.Location = New System.Drawing.Point(176, 102)
        Me.txt_aDai1.Name = "txt_aDai1"
        Me.txt_aDai1.Size = New System.Drawing.Size(50, 20)
        Me.txt_aDai1.TabIndex = 3
        Me.txt_aDai1.Text = "150"
        'Label32
        Me.Label32.AutoSize = True
        Me.Label32.Location = New System.Drawing.Point(160, 106)
        Me.Label32.Name = "Label32"
        Me.Label32.Size = New System.Drawing.Size(13, 13)
        Me.Label32.TabIndex = 95
        Me.Label32.Text = "a"
        'txt_FaDai1
        Me.txt_FaDai1.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.txt_FaDai1.FormattingEnabled = True
        Me.txt_FaDai1.Items.AddRange(New Object() {"6", "8", "10", "12", "14", "16", "18", "20", "22", "25", "28", "30"})
        Me.txt_FaDai1.Location = New System.Drawing.Point(120, 101)
        Me.txt_FaDai1.Name = "txt_FaDai1"
        Me.txt_FaDai1.Size = New System.Drawing.Size(37, 21)
        Me.txt_FaDai1.TabIndex = 94
        Me.txt_FaDai1.Text = "6"
        'Label33
        Me.Label33.AutoSize = True
        Me.Label33.Font = New System.Drawing.Font("Symbol", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(2, Byte))
        Me.Label33.Location = New System.Drawing.Point(98, 101)
        Me.Label33.Name = "Label33"
        Me.Label33.Size = New System.Drawing.Size(18, 19)
        Me.Label33.TabIndex = 93
        Me.Label33.Text = "f"
        'Label88
        Me.Label88.AutoSize = True
        Me.Label88.Location = New System.Drawing.Point(8, 104)
        Me.Label88.Name = "Label88"
        Me.Label88.Size = New System.Drawing.Size(94, 13)
        Me.Label88.TabIndex = 84
        Me.Label88.Text = "- Đường kính đai :"
        'txt_DK_Thep1
        Me.txt_DK_Thep1.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.txt_DK_Thep1.FormattingEnabled = True
        Me.txt_DK_Thep1.Items.AddRange(New Object() {"6", "8", "10", "12", "14", "16", "18", "20", "22", "25", "28", "30"})
        Me.txt_DK_Thep1.Location = New System.Drawing.Point(176, 74)
        Me.txt_DK_Thep1.Name = "txt_DK_Thep1"
        Me.txt_DK_Thep1.Size = New System.Drawing.Size(50, 21)
        Me.txt_DK_Thep1.TabIndex = 2
        Me.txt_DK_Thep1.Text = "18"
        'Label79
        Me.Label79.AutoSize = True
        Me.Label79.Font = New System.Drawing.Font("Symbol", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(2, Byte))
        Me.Label79.Location = New System.Drawing.Point(141, 75)
        Me.Label79.Name = "Label79"
        Me.Label79.Size = New System.Drawing.Size(18, 19)
        Me.Label79.TabIndex = 81
        Me.Label79.Text = "f"
        'Label82
        Me.Label82.AutoSize = True
        Me.Label82.Location = New System.Drawing.Point(8, 79)
        Me.Label82.Name = "Label82"
        Me.Label82.Size = New System.Drawing.Size(131, 13)
        Me.Label82.TabIndex = 80
        Me.Label82.Text = "- Đường kính thép chính :"
        'Label84
        Me.Label84.AutoSize = True
        Me.Label84.Location = New System.Drawing.Point(8, 51)
        Me.Label84.Name = "Label84"
        Me.Label84.Size = New System.Drawing.Size(139, 13)
        Me.Label84.TabIndex = 77
        Me.Label84.Text = "- Số lượng thép phương Cy :"
        'Label85
        Me.Label85.AutoSize = True
        Me.Label85.Location = New System.Drawing.Point(8, 22)
        Me.Label85.Name = "Label85"
        Me.Label85.Size = New System.Drawing.Size(139, 13)
        Me.Label85.TabIndex = 76
        Me.Label85.Text = "- Số lượng thép phương Cx :"
        'GroupBox2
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
        Me.GroupBox2.Location = New System.Drawing.Point(7, 318)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(260, 79)
        Me.GroupBox2.TabIndex = 64
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = " Bố trí thép đế móng"
        'txt_FaX
        Me.txt_FaX.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.txt_FaX.FormattingEnabled = True
        Me.txt_FaX.Items.AddRange(New Object() {"6", "8", "10", "12", "14", "16", "18", "20", "22", "25", "28", "30"})
        Me.txt_FaX.Location = New System.Drawing.Point(120, 19)
        Me.txt_FaX.Name = "txt_FaX"
        Me.txt_FaX.Size = New System.Drawing.Size(37, 21)
        Me.txt_FaX.TabIndex = 0
        Me.txt_FaX.Text = "10"
        'Label70
        Me.Label70.AutoSize = True
        Me.Label70.Location = New System.Drawing.Point(225, 54)
        Me.Label70.Name = "Label70"
        Me.Label70.Size = New System.Drawing.Size(29, 13)
        Me.Label70.TabIndex = 63
        Me.Label70.Text = "(mm)"
        'Label73
        Me.Label73.AutoSize = True
        Me.Label73.Location = New System.Drawing.Point(10, 23)
        Me.Label73.Name = "Label73"
        Me.Label73.Size = New System.Drawing.Size(80, 13)
        Me.Label73.TabIndex = 52
        Me.Label73.Text = "- Fa phương X :"
        'Label67
        Me.Label67.AutoSize = True
        Me.Label67.Location = New System.Drawing.Point(225, 23)
        Me.Label67.Name = "Label67"
        Me.Label67.Size = New System.Drawing.Size(29, 13)
        Me.Label67.TabIndex = 62
        Me.Label67.Text = "(mm)"
        'Label40
        Me.Label40.AutoSize = True
        Me.Label40.Font = New System.Drawing.Font("Symbol", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(2, Byte))
        Me.Label40.Location = New System.Drawing.Point(98, 19)
        Me.Label40.Name = "Label40"
        Me.Label40.Size = New System.Drawing.Size(18, 19)
        Me.Label40.TabIndex = 53
        Me.Label40.Text = "f"
        'txt_a_Y
        Me.txt_a_Y.Location = New System.Drawing.Point(178, 50)
        Me.txt_a_Y.Name = "txt_a_Y"
        Me.txt_a_Y.Size = New System.Drawing.Size(38, 20)
        Me.txt_a_Y.TabIndex = 3
        Me.txt_a_Y.Text = "150"
        'Label41
        Me.Label41.AutoSize = True
        Me.Label41.Location = New System.Drawing.Point(161, 23)
        Me.Label41.Name = "Label41"
        Me.Label41.Size = New System.Drawing.Size(13, 13)
        Me.Label41.TabIndex = 2
        Me.Label41.Text = "a"
        'Label42
        Me.Label42.AutoSize = True
        Me.Label42.Location = New System.Drawing.Point(161, 53)
        Me.Label42.Name = "Label42"
        Me.Label42.Size = New System.Drawing.Size(13, 13)
        Me.Label42.TabIndex = 60
        Me.Label42.Text = "a"
        'txt_a_X
        Me.txt_a_X.Location = New System.Drawing.Point(178, 20)
        Me.txt_a_X.Name = "txt_a_X"
        Me.txt_a_X.Size = New System.Drawing.Size(38, 20)
        Me.txt_a_X.TabIndex = 56
        Me.txt_a_X.Text = "150"
        'txt_FaY
        Me.txt_FaY.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.txt_FaY.FormattingEnabled = True
        Me.txt_FaY.Items.AddRange(New Object() {"6", "8", "10", "12", "14", "16", "18", "20", "22", "25", "28", "30"})
        Me.txt_FaY.Location = New System.Drawing.Point(120, 49)
        Me.txt_FaY.Name = "txt_FaY"
        Me.txt_FaY.Size = New System.Drawing.Size(37, 21)
        Me.txt_FaY.TabIndex = 1
        Me.txt_FaY.Text = "10"
        'Label66
        Me.Label66.AutoSize = True
        Me.Label66.Location = New System.Drawing.Point(10, 53)
        Me.Label66.Name = "Label66"
        Me.Label66.Size = New System.Drawing.Size(80, 13)
        Me.Label66.TabIndex = 57
        Me.Label66.Text = "- Fa phương Y :"
        'Label44
        Me.Label44.AutoSize = True
        Me.Label44.Font = New System.Drawing.Font("Symbol", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(2, Byte))
        Me.Label44.Location = New System.Drawing.Point(98, 49)
        Me.Label44.Name = "Label44"
        Me.Label44.Size = New System.Drawing.Size(18, 19)
        Me.Label44.TabIndex = 58
        Me.Label44.Text = "f"
        'Button7
        Me.Button7.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Button7.ForeColor = System.Drawing.Color.White
        Me.Button7.Image = My.Resources.Resources.Autocad35
        Me.Button7.ImageAlign = System.Drawing.ContentAlignment.TopCenter
        Me.Button7.Location = New System.Drawing.Point(418, 341)
        Me.Button7.Name = "Button7"
        Me.Button7.Size = New System.Drawing.Size(102, 43)
        Me.Button7.TabIndex = 97
        Me.Button7.Text = "Vào màn hình AutoCAD"
        Me.Button7.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.Button7.UseVisualStyleBackColor = True
        'TabPage2
        Me.TabPage2.BackColor = System.Drawing.Color.DimGray
        Me.TabPage2.Controls.Add(Me.GroupBox8)
        Me.TabPage2.Controls.Add(Me.GroupBox7)
        Me.TabPage2.Controls.Add(Me.GroupBox5)
        Me.TabPage2.Controls.Add(Me.btn_mac_dinh_md)
        Me.TabPage2.Controls.Add(Me.btn_DongY)
        Me.TabPage2.ForeColor = System.Drawing.Color.White
        Me.TabPage2.Location = New System.Drawing.Point(4, 22)
        Me.TabPage2.Margin = New System.Windows.Forms.Padding(2)
        Me.TabPage2.Name = "TabPage2"
        Me.TabPage2.Size = New System.Drawing.Size(543, 401)
        Me.TabPage2.TabIndex = 1
        Me.TabPage2.Text = "Cài đặt nhanh"
        'GroupBox8
        Me.GroupBox8.Controls.Add(Me.Label59)
        Me.GroupBox8.Controls.Add(Me.pn_BT)
        Me.GroupBox8.Controls.Add(Me.pn_TRUC)
        Me.GroupBox8.Controls.Add(Me.Label43)
        Me.GroupBox8.Controls.Add(Me.pn_TEXT_MC)
        Me.GroupBox8.Controls.Add(Me.Label45)
        Me.GroupBox8.Controls.Add(Me.pn_TC)
        Me.GroupBox8.Controls.Add(Me.Label46)
        Me.GroupBox8.Controls.Add(Me.pn_TD)
        Me.GroupBox8.Controls.Add(Me.Label47)
        Me.GroupBox8.Controls.Add(Me.pn_DUT)
        Me.GroupBox8.Controls.Add(Me.Label48)
        Me.GroupBox8.Controls.Add(Me.pn_TEXT)
        Me.GroupBox8.Controls.Add(Me.Label51)
        Me.GroupBox8.Controls.Add(Me.pn_KHAC)
        Me.GroupBox8.Controls.Add(Me.Label54)
        Me.GroupBox8.Controls.Add(Me.pn_MC)
        Me.GroupBox8.Controls.Add(Me.Label55)
        Me.GroupBox8.Controls.Add(Me.pn_DIM)
        Me.GroupBox8.Controls.Add(Me.Label56)
        Me.GroupBox8.Controls.Add(Me.Label57)
        Me.GroupBox8.Controls.Add(Me.Label58)
        Me.GroupBox8.ForeColor = System.Drawing.Color.White
        Me.GroupBox8.Location = New System.Drawing.Point(286, 6)
        Me.GroupBox8.Margin = New System.Windows.Forms.Padding(2)
        Me.GroupBox8.Name = "GroupBox8"
        Me.GroupBox8.Padding = New System.Windows.Forms.Padding(2)
        Me.GroupBox8.Size = New System.Drawing.Size(250, 323)
        Me.GroupBox8.TabIndex = 100
        Me.GroupBox8.TabStop = False
        Me.GroupBox8.Text = "Cài đặt Layer"
        'Label59
        Me.Label59.AutoSize = True
        Me.Label59.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label59.ForeColor = System.Drawing.Color.Yellow
        Me.Label59.Location = New System.Drawing.Point(165, 28)
        Me.Label59.Name = "Label59"
        Me.Label59.Size = New System.Drawing.Size(66, 13)
        Me.Label59.TabIndex = 29
        Me.Label59.Text = "Mầu Layer"
        'pn_BT
        Me.pn_BT.BackColor = System.Drawing.Color.White
        Me.pn_BT.ForeColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(127, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.pn_BT.Location = New System.Drawing.Point(167, 50)
        Me.pn_BT.Name = "pn_BT"
        Me.pn_BT.Size = New System.Drawing.Size(52, 20)
        Me.pn_BT.TabIndex = 20
        'pn_TRUC
        Me.pn_TRUC.BackColor = System.Drawing.Color.FromArgb(CType(CType(91, Byte), Integer), CType(CType(91, Byte), Integer), CType(CType(91, Byte), Integer))
        Me.pn_TRUC.ForeColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(127, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.pn_TRUC.Location = New System.Drawing.Point(167, 240)
        Me.pn_TRUC.Name = "pn_TRUC"
        Me.pn_TRUC.Size = New System.Drawing.Size(52, 20)
        Me.pn_TRUC.TabIndex = 26
        'Label43
        Me.Label43.AutoSize = True
        Me.Label43.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label43.ForeColor = System.Drawing.Color.Yellow
        Me.Label43.Location = New System.Drawing.Point(20, 28)
        Me.Label43.Name = "Label43"
        Me.Label43.Size = New System.Drawing.Size(64, 13)
        Me.Label43.TabIndex = 100
        Me.Label43.Text = "Tên Layer"
        'pn_TEXT_MC
        Me.pn_TEXT_MC.BackColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(191, Byte), Integer))
        Me.pn_TEXT_MC.ForeColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(127, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.pn_TEXT_MC.Location = New System.Drawing.Point(167, 213)
        Me.pn_TEXT_MC.Name = "pn_TEXT_MC"
        Me.pn_TEXT_MC.Size = New System.Drawing.Size(52, 20)
        Me.pn_TEXT_MC.TabIndex = 25
        'Label45
        Me.Label45.AutoSize = True
        Me.Label45.ForeColor = System.Drawing.Color.White
        Me.Label45.Location = New System.Drawing.Point(15, 54)
        Me.Label45.Name = "Label45"
        Me.Label45.Size = New System.Drawing.Size(117, 13)
        Me.Label45.TabIndex = 90
        Me.Label45.Text = "- Layer nét norlazo bê tông"
        'pn_TC
        Me.pn_TC.BackColor = System.Drawing.Color.Lime
        Me.pn_TC.ForeColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(127, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.pn_TC.Location = New System.Drawing.Point(167, 76)
        Me.pn_TC.Name = "pn_TC"
        Me.pn_TC.Size = New System.Drawing.Size(52, 20)
        Me.pn_TC.TabIndex = 24
        'Label46
        Me.Label46.AutoSize = True
        Me.Label46.ForeColor = System.Drawing.Color.White
        Me.Label46.Location = New System.Drawing.Point(14, 271)
        Me.Label46.Name = "Label46"
        Me.Label46.Size = New System.Drawing.Size(95, 13)
        Me.Label46.TabIndex = 91
        Me.Label46.Text = "- Layer đường dim:"
        'pn_TD
        Me.pn_TD.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(127, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.pn_TD.ForeColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(127, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.pn_TD.Location = New System.Drawing.Point(167, 104)
        Me.pn_TD.Name = "pn_TD"
        Me.pn_TD.Size = New System.Drawing.Size(52, 20)
        Me.pn_TD.TabIndex = 23
        'Label47
        Me.Label47.AutoSize = True
        Me.Label47.ForeColor = System.Drawing.Color.White
        Me.Label47.Location = New System.Drawing.Point(14, 247)
        Me.Label47.Name = "Label47"
        Me.Label47.Size = New System.Drawing.Size(97, 13)
        Me.Label47.TabIndex = 99
        Me.Label47.Text = "- Layer nét tim trục:"
        'pn_DUT
        Me.pn_DUT.BackColor = System.Drawing.Color.FromArgb(CType(CType(91, Byte), Integer), CType(CType(91, Byte), Integer), CType(CType(91, Byte), Integer))
        Me.pn_DUT.ForeColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(127, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.pn_DUT.Location = New System.Drawing.Point(167, 293)
        Me.pn_DUT.Name = "pn_DUT"
        Me.pn_DUT.Size = New System.Drawing.Size(52, 20)
        Me.pn_DUT.TabIndex = 21
        'Label48
        Me.Label48.AutoSize = True
        Me.Label48.ForeColor = System.Drawing.Color.White
        Me.Label48.Location = New System.Drawing.Point(14, 298)
        Me.Label48.Name = "Label48"
        Me.Label48.Size = New System.Drawing.Size(79, 13)
        Me.Label48.TabIndex = 92
        Me.Label48.Text = "- Layer nét đứt:"
        'pn_TEXT
        Me.pn_TEXT.BackColor = System.Drawing.Color.FromArgb(CType(CType(191, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.pn_TEXT.ForeColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(127, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.pn_TEXT.Location = New System.Drawing.Point(167, 132)
        Me.pn_TEXT.Name = "pn_TEXT"
        Me.pn_TEXT.Size = New System.Drawing.Size(52, 20)
        Me.pn_TEXT.TabIndex = 22
        'Label51
        Me.Label51.AutoSize = True
        Me.Label51.ForeColor = System.Drawing.Color.White
        Me.Label51.Location = New System.Drawing.Point(14, 219)
        Me.Label51.Name = "Label51"
        Me.Label51.Size = New System.Drawing.Size(100, 13)
        Me.Label51.TabIndex = 98
        Me.Label51.Text = "- Layer text mặt cắt:"
        'pn_KHAC
        Me.pn_KHAC.BackColor = System.Drawing.Color.FromArgb(CType(CType(132, Byte), Integer), CType(CType(132, Byte), Integer), CType(CType(132, Byte), Integer))
        Me.pn_KHAC.ForeColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(127, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.pn_KHAC.Location = New System.Drawing.Point(167, 186)
        Me.pn_KHAC.Name = "pn_KHAC"
        Me.pn_KHAC.Size = New System.Drawing.Size(52, 20)
        Me.pn_KHAC.TabIndex = 21
        'Label54
        Me.Label54.AutoSize = True
        Me.Label54.ForeColor = System.Drawing.Color.White
        Me.Label54.Location = New System.Drawing.Point(14, 192)
        Me.Label54.Name = "Label54"
        Me.Label54.Size = New System.Drawing.Size(87, 13)
        Me.Label54.TabIndex = 93
        Me.Label54.Text = "- Layer nét khác:"
        'pn_MC
        Me.pn_MC.BackColor = System.Drawing.Color.Magenta
        Me.pn_MC.ForeColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(127, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.pn_MC.Location = New System.Drawing.Point(167, 158)
        Me.pn_MC.Name = "pn_MC"
        Me.pn_MC.Size = New System.Drawing.Size(52, 20)
        Me.pn_MC.TabIndex = 21
        'Label55
        Me.Label55.AutoSize = True
        Me.Label55.ForeColor = System.Drawing.Color.White
        Me.Label55.Location = New System.Drawing.Point(14, 137)
        Me.Label55.Name = "Label55"
        Me.Label55.Size = New System.Drawing.Size(62, 13)
        Me.Label55.TabIndex = 97
        Me.Label55.Text = "- Layer text:"
        'pn_DIM
        Me.pn_DIM.BackColor = System.Drawing.Color.FromArgb(CType(CType(91, Byte), Integer), CType(CType(91, Byte), Integer), CType(CType(91, Byte), Integer))
        Me.pn_DIM.ForeColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(127, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.pn_DIM.Location = New System.Drawing.Point(167, 266)
        Me.pn_DIM.Name = "pn_DIM"
        Me.pn_DIM.Size = New System.Drawing.Size(52, 20)
        Me.pn_DIM.TabIndex = 23
        'Label56
        Me.Label56.AutoSize = True
        Me.Label56.ForeColor = System.Drawing.Color.White
        Me.Label56.Location = New System.Drawing.Point(14, 164)
        Me.Label56.Name = "Label56"
        Me.Label56.Size = New System.Drawing.Size(78, 13)
        Me.Label56.TabIndex = 94
        Me.Label56.Text = "- Layer nét cắt:"
        'Label57
        Me.Label57.AutoSize = True
        Me.Label57.ForeColor = System.Drawing.Color.White
        Me.Label57.Location = New System.Drawing.Point(14, 109)
        Me.Label57.Name = "Label57"
        Me.Label57.Size = New System.Drawing.Size(102, 13)
        Me.Label57.TabIndex = 96
        Me.Label57.Text = "- Layer nét thép đai:"
        'Label58
        Me.Label58.AutoSize = True
        Me.Label58.ForeColor = System.Drawing.Color.White
        Me.Label58.Location = New System.Drawing.Point(14, 81)
        Me.Label58.Name = "Label58"
        Me.Label58.Size = New System.Drawing.Size(115, 13)
        Me.Label58.TabIndex = 95
        Me.Label58.Text = "- Layer nét thép chính:"
        'GroupBox7
        Me.GroupBox7.Controls.Add(Me.Label39)
        Me.GroupBox7.Controls.Add(Me.Label34)
        Me.GroupBox7.Controls.Add(Me.txt_baove_thep_MD)
        Me.GroupBox7.Controls.Add(Me.txt_ky_hieu_rai_thep_MD)
        Me.GroupBox7.Controls.Add(Me.txt_thep_chan_Cot_MD)
        Me.GroupBox7.Controls.Add(Me.Label36)
        Me.GroupBox7.Controls.Add(Me.Label38)
        Me.GroupBox7.Controls.Add(Me.Label35)
        Me.GroupBox7.Controls.Add(Me.txt_hatch_bt_MD)
        Me.GroupBox7.Controls.Add(Me.txt_kc2dim_MD)
        Me.GroupBox7.Controls.Add(Me.Label30)
        Me.GroupBox7.Controls.Add(Me.txt_Neo_thep_MD)
        Me.GroupBox7.Controls.Add(Me.Label37)
        Me.GroupBox7.Controls.Add(Me.txt_caochu_MD)
        Me.GroupBox7.ForeColor = System.Drawing.Color.White
        Me.GroupBox7.Location = New System.Drawing.Point(4, 192)
        Me.GroupBox7.Margin = New System.Windows.Forms.Padding(2)
        Me.GroupBox7.Name = "GroupBox7"
        Me.GroupBox7.Padding = New System.Windows.Forms.Padding(2)
        Me.GroupBox7.Size = New System.Drawing.Size(272, 206)
        Me.GroupBox7.TabIndex = 73
        Me.GroupBox7.TabStop = False
        Me.GroupBox7.Text = "Cài đặt thông số khác móng"
        'Label39
        Me.Label39.AutoSize = True
        Me.Label39.Location = New System.Drawing.Point(16, 183)
        Me.Label39.Name = "Label39"
        Me.Label39.Size = New System.Drawing.Size(131, 13)
        Me.Label39.TabIndex = 101
        Me.Label39.Text = "- Ký hiệu khoảng rải thép :"
        'Label34
        Me.Label34.AutoSize = True
        Me.Label34.Location = New System.Drawing.Point(16, 23)
        Me.Label34.Name = "Label34"
        Me.Label34.Size = New System.Drawing.Size(77, 13)
        Me.Label34.TabIndex = 57
        Me.Label34.Text = "- Neo thép (D):"
        'txt_baove_thep_MD
        Me.txt_baove_thep_MD.Location = New System.Drawing.Point(174, 74)
        Me.txt_baove_thep_MD.Name = "txt_baove_thep_MD"
        Me.txt_baove_thep_MD.Size = New System.Drawing.Size(50, 20)
        Me.txt_baove_thep_MD.TabIndex = 54
        Me.txt_baove_thep_MD.Text = "30"
        'txt_ky_hieu_rai_thep_MD
        Me.txt_ky_hieu_rai_thep_MD.Location = New System.Drawing.Point(174, 180)
        Me.txt_ky_hieu_rai_thep_MD.Name = "txt_ky_hieu_rai_thep_MD"
        Me.txt_ky_hieu_rai_thep_MD.Size = New System.Drawing.Size(50, 20)
        Me.txt_ky_hieu_rai_thep_MD.TabIndex = 100
        Me.txt_ky_hieu_rai_thep_MD.Text = "a"
        'txt_thep_chan_Cot_MD
        Me.txt_thep_chan_Cot_MD.Location = New System.Drawing.Point(174, 46)
        Me.txt_thep_chan_Cot_MD.Name = "txt_thep_chan_Cot_MD"
        Me.txt_thep_chan_Cot_MD.Size = New System.Drawing.Size(50, 20)
        Me.txt_thep_chan_Cot_MD.TabIndex = 55
        Me.txt_thep_chan_Cot_MD.Text = "300"
        'Label36
        Me.Label36.AutoSize = True
        Me.Label36.Location = New System.Drawing.Point(16, 76)
        Me.Label36.Name = "Label36"
        Me.Label36.Size = New System.Drawing.Size(97, 13)
        Me.Label36.TabIndex = 59
        Me.Label36.Text = "- Lớp bảo vệ thép :"
        'Label38
        Me.Label38.AutoSize = True
        Me.Label38.Location = New System.Drawing.Point(16, 157)
        Me.Label38.Name = "Label38"
        Me.Label38.Size = New System.Drawing.Size(136, 13)
        Me.Label38.TabIndex = 75
        Me.Label38.Text = "- Khoảng cách giữa 2 Dim :"
        'Label35
        Me.Label35.AutoSize = True
        Me.Label35.Location = New System.Drawing.Point(16, 50)
        Me.Label35.Name = "Label35"
        Me.Label35.Size = New System.Drawing.Size(104, 13)
        Me.Label35.TabIndex = 58
        Me.Label35.Text = "- Dài thép chân cột :"
        'txt_hatch_bt_MD
        Me.txt_hatch_bt_MD.Location = New System.Drawing.Point(174, 101)
        Me.txt_hatch_bt_MD.Name = "txt_hatch_bt_MD"
        Me.txt_hatch_bt_MD.Size = New System.Drawing.Size(50, 20)
        Me.txt_hatch_bt_MD.TabIndex = 56
        Me.txt_hatch_bt_MD.Text = "10"
        'txt_kc2dim_MD
        Me.txt_kc2dim_MD.Location = New System.Drawing.Point(174, 154)
        Me.txt_kc2dim_MD.Name = "txt_kc2dim_MD"
        Me.txt_kc2dim_MD.Size = New System.Drawing.Size(50, 20)
        Me.txt_kc2dim_MD.TabIndex = 74
        Me.txt_kc2dim_MD.Text = "150"
        'Label30
        Me.Label30.AutoSize = True
        Me.Label30.Location = New System.Drawing.Point(16, 103)
        Me.Label30.Name = "Label30"
        Me.Label30.Size = New System.Drawing.Size(111, 13)
        Me.Label30.TabIndex = 60
        Me.Label30.Text = "- Tỷ lệ hatch bê tông :"
        'txt_Neo_thep_MD
        Me.txt_Neo_thep_MD.Location = New System.Drawing.Point(174, 19)
        Me.txt_Neo_thep_MD.Name = "txt_Neo_thep_MD"
        Me.txt_Neo_thep_MD.Size = New System.Drawing.Size(50, 20)
        Me.txt_Neo_thep_MD.TabIndex = 53
        Me.txt_Neo_thep_MD.Text = "30"
        'Label37
        Me.Label37.AutoSize = True
        Me.Label37.Location = New System.Drawing.Point(16, 130)
        Me.Label37.Name = "Label37"
        Me.Label37.Size = New System.Drawing.Size(88, 13)
        Me.Label37.TabIndex = 73
        Me.Label37.Text = "- Chiều cao chữ :"
        'txt_caochu_MD
        Me.txt_caochu_MD.Location = New System.Drawing.Point(174, 128)
        Me.txt_caochu_MD.Name = "txt_caochu_MD"
        Me.txt_caochu_MD.Size = New System.Drawing.Size(50, 20)
        Me.txt_caochu_MD.TabIndex = 72
        Me.txt_caochu_MD.Text = "70"
        'GroupBox5
        Me.GroupBox5.Controls.Add(Me.rdo_Dung_Tam)
        Me.GroupBox5.Controls.Add(Me.rdo_Lech_X_Y)
        Me.GroupBox5.Controls.Add(Me.rdo_Lech_Y)
        Me.GroupBox5.Controls.Add(Me.rdo_Lech_X)
        Me.GroupBox5.Controls.Add(Me.Label28)
        Me.GroupBox5.Controls.Add(Me.Label26)
        Me.GroupBox5.Controls.Add(Me.Label29)
        Me.GroupBox5.Controls.Add(Me.Label27)
        Me.GroupBox5.ForeColor = System.Drawing.Color.White
        Me.GroupBox5.Location = New System.Drawing.Point(4, 5)
        Me.GroupBox5.Margin = New System.Windows.Forms.Padding(2)
        Me.GroupBox5.Name = "GroupBox5"
        Me.GroupBox5.Padding = New System.Windows.Forms.Padding(2)
        Me.GroupBox5.Size = New System.Drawing.Size(272, 182)
        Me.GroupBox5.TabIndex = 61
        Me.GroupBox5.TabStop = False
        Me.GroupBox5.Text = "Cài đặt nhanh móng"
        'rdo_Dung_Tam
        Me.rdo_Dung_Tam.AutoSize = True
        Me.rdo_Dung_Tam.Checked = True
        Me.rdo_Dung_Tam.Location = New System.Drawing.Point(148, 156)
        Me.rdo_Dung_Tam.Margin = New System.Windows.Forms.Padding(2)
        Me.rdo_Dung_Tam.Name = "rdo_Dung_Tam"
        Me.rdo_Dung_Tam.Size = New System.Drawing.Size(71, 17)
        Me.rdo_Dung_Tam.TabIndex = 73
        Me.rdo_Dung_Tam.TabStop = True
        Me.rdo_Dung_Tam.Text = "Đúng tâm"
        Me.rdo_Dung_Tam.UseVisualStyleBackColor = True
        'rdo_Lech_X_Y
        Me.rdo_Lech_X_Y.AutoSize = True
        Me.rdo_Lech_X_Y.Location = New System.Drawing.Point(14, 156)
        Me.rdo_Lech_X_Y.Margin = New System.Windows.Forms.Padding(2)
        Me.rdo_Lech_X_Y.Name = "rdo_Lech_X_Y"
        Me.rdo_Lech_X_Y.Size = New System.Drawing.Size(97, 17)
        Me.rdo_Lech_X_Y.TabIndex = 72
        Me.rdo_Lech_X_Y.Text = "Lệch 2 phương"
        Me.rdo_Lech_X_Y.UseVisualStyleBackColor = True
        'rdo_Lech_Y
        Me.rdo_Lech_Y.AutoSize = True
        Me.rdo_Lech_Y.Location = New System.Drawing.Point(148, 132)
        Me.rdo_Lech_Y.Margin = New System.Windows.Forms.Padding(2)
        Me.rdo_Lech_Y.Name = "rdo_Lech_Y"
        Me.rdo_Lech_Y.Size = New System.Drawing.Size(118, 17)
        Me.rdo_Lech_Y.TabIndex = 62
        Me.rdo_Lech_Y.Text = "Lệch tâm phương Y"
        Me.rdo_Lech_Y.UseVisualStyleBackColor = True
        'rdo_Lech_X
        Me.rdo_Lech_X.AutoSize = True
        Me.rdo_Lech_X.Location = New System.Drawing.Point(14, 132)
        Me.rdo_Lech_X.Margin = New System.Windows.Forms.Padding(2)
        Me.rdo_Lech_X.Name = "rdo_Lech_X"
        Me.rdo_Lech_X.Size = New System.Drawing.Size(118, 17)
        Me.rdo_Lech_X.TabIndex = 61
        Me.rdo_Lech_X.Text = "Lệch tâm phương X"
        Me.rdo_Lech_X.UseVisualStyleBackColor = True
        'Label28
        Me.Label28.AutoSize = True
        Me.Label28.Location = New System.Drawing.Point(12, 107)
        Me.Label28.Name = "Label28"
        Me.Label28.Size = New System.Drawing.Size(117, 13)
        Me.Label28.TabIndex = 60
        Me.Label28.Text = "- Bề dài cổ cột(YCOT) :"
        'Label26
        Me.Label26.AutoSize = True
        Me.Label26.Location = New System.Drawing.Point(12, 27)
        Me.Label26.Name = "Label26"
        Me.Label26.Size = New System.Drawing.Size(143, 13)
        Me.Label26.TabIndex = 57
        Me.Label26.Text = "- Kích thước móng (Xmong) :"
        'Label29
        Me.Label29.AutoSize = True
        Me.Label29.Location = New System.Drawing.Point(12, 80)
        Me.Label29.Name = "Label29"
        Me.Label29.Size = New System.Drawing.Size(124, 13)
        Me.Label29.TabIndex = 59
        Me.Label29.Text = "- Bề rộng cổ cột(XCOT) :"
        'Label27
        Me.Label27.AutoSize = True
        Me.Label27.Location = New System.Drawing.Point(12, 54)
        Me.Label27.Name = "Label27"
        Me.Label27.Size = New System.Drawing.Size(143, 13)
        Me.Label27.TabIndex = 58
        Me.Label27.Text = "- Kích thước móng (Ymong) :"
        'btn_mac_dinh_md
        Me.btn_mac_dinh_md.BackColor = System.Drawing.Color.DimGray
        Me.btn_mac_dinh_md.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btn_mac_dinh_md.ForeColor = System.Drawing.Color.White
        Me.btn_mac_dinh_md.Image = CType(resources.GetObject("btn_mac_dinh_md.Image"), System.Drawing.Image)
        Me.btn_mac_dinh_md.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btn_mac_dinh_md.Location = New System.Drawing.Point(314, 349)
        Me.btn_mac_dinh_md.Name = "btn_mac_dinh_md"
        Me.btn_mac_dinh_md.Size = New System.Drawing.Size(84, 40)
        Me.btn_mac_dinh_md.TabIndex = 99
        Me.btn_mac_dinh_md.Text = "     Mặc định"
        Me.btn_mac_dinh_md.UseVisualStyleBackColor = False
        'btn_DongY
        Me.btn_DongY.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btn_DongY.ForeColor = System.Drawing.Color.White
        Me.btn_DongY.Image = CType(resources.GetObject("btn_DongY.Image"), System.Drawing.Image)
        Me.btn_DongY.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btn_DongY.Location = New System.Drawing.Point(421, 349)
        Me.btn_DongY.Name = "btn_DongY"
        Me.btn_DongY.Size = New System.Drawing.Size(84, 40)
        Me.btn_DongY.TabIndex = 71
        Me.btn_DongY.Text = "Đồng ý"
        Me.btn_DongY.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.btn_DongY.UseVisualStyleBackColor = True
        'btn_excel
        Me.btn_excel.Cursor = System.Windows.Forms.Cursors.Default
        Me.btn_excel.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btn_excel.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btn_excel.ForeColor = System.Drawing.Color.White
        Me.btn_excel.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btn_excel.Location = New System.Drawing.Point(890, 272)
        Me.btn_excel.Name = "btn_excel"
        Me.btn_excel.Size = New System.Drawing.Size(72, 40)
        Me.btn_excel.TabIndex = 97
        Me.btn_excel.Text = "Tiên lượng ra Excel"
        Me.btn_excel.UseVisualStyleBackColor = True
        'SystemTray
        Me.SystemTray.BackColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.SystemTray.Cursor = System.Windows.Forms.Cursors.Hand
        Me.SystemTray.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.SystemTray.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.SystemTray.ForeColor = System.Drawing.Color.White
        Me.SystemTray.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.SystemTray.Location = New System.Drawing.Point(980, 273)
        Me.SystemTray.Name = "SystemTray"
        Me.SystemTray.Size = New System.Drawing.Size(72, 40)
        Me.SystemTray.TabIndex = 3
        Me.SystemTray.Text = "Tiên lượng ra Autocad"
        Me.SystemTray.UseVisualStyleBackColor = False
        'btn_XuatMatCat
        Me.btn_XuatMatCat.BackColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.btn_XuatMatCat.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btn_XuatMatCat.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btn_XuatMatCat.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btn_XuatMatCat.ForeColor = System.Drawing.Color.White
        Me.btn_XuatMatCat.Location = New System.Drawing.Point(890, 386)
        Me.btn_XuatMatCat.Name = "btn_XuatMatCat"
        Me.btn_XuatMatCat.Size = New System.Drawing.Size(72, 40)
        Me.btn_XuatMatCat.TabIndex = 1
        Me.btn_XuatMatCat.Text = "&Xuất mặt cắt móng"
        Me.btn_XuatMatCat.UseVisualStyleBackColor = False
        'btn_vemong
        Me.btn_vemong.BackColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.btn_vemong.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btn_vemong.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btn_vemong.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btn_vemong.ForeColor = System.Drawing.Color.White
        Me.btn_vemong.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btn_vemong.Location = New System.Drawing.Point(980, 387)
        Me.btn_vemong.Name = "btn_vemong"
        Me.btn_vemong.Size = New System.Drawing.Size(72, 40)
        Me.btn_vemong.TabIndex = 0
        Me.btn_vemong.Text = "&Vẽ mặt bằng"
        Me.btn_vemong.UseVisualStyleBackColor = False
        'ListView1
        Me.ListView1.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader15, Me.ColumnHeader16})
        Me.ListView1.FullRowSelect = True
        Me.ListView1.GridLines = True
        Me.ListView1.Location = New System.Drawing.Point(33, 112)
        Me.ListView1.Name = "ListView1"
        Me.ListView1.Size = New System.Drawing.Size(272, 68)
        Me.ListView1.TabIndex = 84
        Me.ListView1.UseCompatibleStateImageBehavior = False
        Me.ListView1.View = System.Windows.Forms.View.Details
        'ColumnHeader15
        Me.ColumnHeader15.Text = "Đường kính"
        Me.ColumnHeader15.Width = 98
        'ColumnHeader16
        Me.ColumnHeader16.Text = "Trọng lượng"
        Me.ColumnHeader16.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.ColumnHeader16.Width = 151
        'lblTacGiaok
        Me.lblTacGiaok.AutoSize = True
        Me.lblTacGiaok.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblTacGiaok.ForeColor = System.Drawing.Color.Green
        Me.lblTacGiaok.Location = New System.Drawing.Point(5, 32)
        Me.lblTacGiaok.Name = "lblTacGiaok"
        Me.lblTacGiaok.Size = New System.Drawing.Size(556, 13)
        Me.lblTacGiaok.TabIndex = 81
        Me.lblTacGiaok.Text = "Tác giả : Lê Hoàng Phúc, Mail : author@mail.example, Mobile : 0900.000.000                                                      "
        'CheckBox2
        Me.CheckBox2.AutoSize = True
        Me.CheckBox2.Location = New System.Drawing.Point(376, 113)
        Me.CheckBox2.Name = "CheckBox2"
        Me.CheckBox2.Size = New System.Drawing.Size(154, 17)
        Me.CheckBox2.TabIndex = 90
        Me.CheckBox2.Text = "Auto resize diameter of axis"
        Me.CheckBox2.UseVisualStyleBackColor = True
        'txtdktruc
        Me.txtdktruc.Location = New System.Drawing.Point(704, 46)
        Me.txtdktruc.Name = "txtdktruc"
        Me.txtdktruc.Size = New System.Drawing.Size(48, 20)
        Me.txtdktruc.TabIndex = 89
        Me.txtdktruc.Text = "6"
        'Label23
        Me.Label23.AutoSize = True
        Me.Label23.Location = New System.Drawing.Point(373, 69)
        Me.Label23.Name = "Label23"
        Me.Label23.Size = New System.Drawing.Size(85, 13)
        Me.Label23.TabIndex = 88
        Me.Label23.Text = "Đường kính trục"
        'CheckBox1
        Me.CheckBox1.AutoSize = True
        Me.CheckBox1.Location = New System.Drawing.Point(376, 91)
        Me.CheckBox1.Name = "CheckBox1"
        Me.CheckBox1.Size = New System.Drawing.Size(151, 17)
        Me.CheckBox1.TabIndex = 87
        Me.CheckBox1.Text = "Số lượng có tính cả trục X"
        Me.CheckBox1.UseVisualStyleBackColor = True
        'txtSLCy1
        Me.txtSLCy1.FormattingEnabled = True
        Me.txtSLCy1.Location = New System.Drawing.Point(270, 80)
        Me.txtSLCy1.Name = "txtSLCy1"
        Me.txtSLCy1.Size = New System.Drawing.Size(46, 21)
        Me.txtSLCy1.TabIndex = 93
        'txtSLCx1
        Me.txtSLCx1.FormattingEnabled = True
        Me.txtSLCx1.Location = New System.Drawing.Point(270, 53)
        Me.txtSLCx1.Name = "txtSLCx1"
        Me.txtSLCx1.Size = New System.Drawing.Size(46, 21)
        Me.txtSLCx1.TabIndex = 92
        'LinkLabel111
        Me.LinkLabel111.AutoSize = True
        Me.LinkLabel111.BackColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.LinkLabel111.DisabledLinkColor = System.Drawing.Color.Orange
        Me.LinkLabel111.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.2!, CType((System.Drawing.FontStyle.Bold Or System.Drawing.FontStyle.Italic), System.Drawing.FontStyle), System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LinkLabel111.ForeColor = System.Drawing.SystemColors.ActiveCaptionText
        Me.LinkLabel111.LinkColor = System.Drawing.Color.Yellow
        Me.LinkLabel111.Location = New System.Drawing.Point(634, 7)
        Me.LinkLabel111.Name = "LinkLabel111"
        Me.LinkLabel111.Size = New System.Drawing.Size(282, 17)
        Me.LinkLabel111.TabIndex = 98
        Me.LinkLabel111.TabStop = True
        Me.LinkLabel111.Text = "Link video hướng dẫn vẽ móng đơn ..."
        Me.LinkLabel111.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.LinkLabel111.VisitedLinkColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(0, Byte), Integer))
        'GroupBox6
        Me.GroupBox6.Controls.Add(Me.pic_vallaVan)
        Me.GroupBox6.Controls.Add(Me.pic_youtube)
        Me.GroupBox6.Controls.Add(Me.pic_zalo)
        Me.GroupBox6.Controls.Add(Me.Pic_facebook)
        Me.GroupBox6.ForeColor = System.Drawing.Color.White
        Me.GroupBox6.Location = New System.Drawing.Point(881, 22)
        Me.GroupBox6.Margin = New System.Windows.Forms.Padding(2)
        Me.GroupBox6.Name = "GroupBox6"
        Me.GroupBox6.Padding = New System.Windows.Forms.Padding(2)
        Me.GroupBox6.Size = New System.Drawing.Size(176, 232)
        Me.GroupBox6.TabIndex = 100
        Me.GroupBox6.TabStop = False
        Me.GroupBox6.Text = "Kết nối với vallaVan qua các kênh"
        'pic_vallaVan
        Me.pic_vallaVan.Image = My.Resources.Resources.Logo2
        Me.pic_vallaVan.Location = New System.Drawing.Point(9, 31)
        Me.pic_vallaVan.Margin = New System.Windows.Forms.Padding(2)
        Me.pic_vallaVan.Name = "pic_vallaVan"
        Me.pic_vallaVan.Size = New System.Drawing.Size(75, 81)
        Me.pic_vallaVan.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.pic_vallaVan.TabIndex = 97
        Me.pic_vallaVan.TabStop = False
        'pic_youtube
        Me.pic_youtube.Image = My.Resources.Resources.youtube1
        Me.pic_youtube.Location = New System.Drawing.Point(92, 130)
        Me.pic_youtube.Margin = New System.Windows.Forms.Padding(2)
        Me.pic_youtube.Name = "pic_youtube"
        Me.pic_youtube.Size = New System.Drawing.Size(75, 81)
        Me.pic_youtube.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.pic_youtube.TabIndex = 96
        Me.pic_youtube.TabStop = False
        'pic_zalo
        Me.pic_zalo.Image = My.Resources.Resources._65d9beda2498cdc69489
        Me.pic_zalo.Location = New System.Drawing.Point(92, 29)
        Me.pic_zalo.Margin = New System.Windows.Forms.Padding(2)
        Me.pic_zalo.Name = "pic_zalo"
        Me.pic_zalo.Size = New System.Drawing.Size(75, 81)
        Me.pic_zalo.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.pic_zalo.TabIndex = 98
        Me.pic_zalo.TabStop = False
        'Pic_facebook
        Me.Pic_facebook.Image = My.Resources.Resources.Facebook_Logo__2019_
        Me.Pic_facebook.Location = New System.Drawing.Point(9, 130)
        Me.Pic_facebook.Margin = New System.Windows.Forms.Padding(2)
        Me.Pic_facebook.Name = "Pic_facebook"
        Me.Pic_facebook.Size = New System.Drawing.Size(75, 81)
        Me.Pic_facebook.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.Pic_facebook.TabIndex = 95
        Me.Pic_facebook.TabStop = False
        'GroupBox4
        Me.GroupBox4.Controls.Add(Me.Button10)
        Me.GroupBox4.Controls.Add(Me.lblTacGiaok)
        Me.GroupBox4.Controls.Add(Me.ListView1)
        Me.GroupBox4.Controls.Add(Me.txtSLCx1)
        Me.GroupBox4.Controls.Add(Me.txtSLCy1)
        Me.GroupBox4.Controls.Add(Me.Label23)
        Me.GroupBox4.Controls.Add(Me.CheckBox1)
        Me.GroupBox4.Controls.Add(Me.txtdktruc)
        Me.GroupBox4.Controls.Add(Me.CheckBox2)
        Me.GroupBox4.ForeColor = System.Drawing.Color.White
        Me.GroupBox4.Location = New System.Drawing.Point(1207, 83)
        Me.GroupBox4.Margin = New System.Windows.Forms.Padding(2)
        Me.GroupBox4.Name = "GroupBox4"
        Me.GroupBox4.Padding = New System.Windows.Forms.Padding(2)
        Me.GroupBox4.Size = New System.Drawing.Size(699, 205)
        Me.GroupBox4.TabIndex = 101
        Me.GroupBox4.TabStop = False
        'Button10
        Me.Button10.BackColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.Button10.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Button10.ForeColor = System.Drawing.Color.White
        Me.Button10.Image = My.Resources.Resources.save_as
        Me.Button10.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.Button10.Location = New System.Drawing.Point(33, 52)
        Me.Button10.Name = "Button10"
        Me.Button10.Size = New System.Drawing.Size(72, 40)
        Me.Button10.TabIndex = 96
        Me.Button10.Text = "Save As"
        Me.Button10.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.Button10.UseVisualStyleBackColor = False
        'ErrorProvider1
        Me.ErrorProvider1.ContainerControl = Me
        'Button9
        Me.Button9.BackColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.Button9.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Button9.ForeColor = System.Drawing.Color.White
        Me.Button9.Image = My.Resources.Resources.save
        Me.Button9.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.Button9.Location = New System.Drawing.Point(980, 330)
        Me.Button9.Name = "Button9"
        Me.Button9.Size = New System.Drawing.Size(72, 40)
        Me.Button9.TabIndex = 95
        Me.Button9.Text = "Save"
        Me.Button9.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.Button9.UseVisualStyleBackColor = False
        'Button8
        Me.Button8.BackColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.Button8.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Button8.ForeColor = System.Drawing.Color.White
        Me.Button8.Image = My.Resources.Resources.Open
        Me.Button8.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.Button8.Location = New System.Drawing.Point(890, 329)
        Me.Button8.Name = "Button8"
        Me.Button8.Size = New System.Drawing.Size(72, 40)
        Me.Button8.TabIndex = 94
        Me.Button8.Text = "Open"
        Me.Button8.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.Button8.UseVisualStyleBackColor = False
        'Pic1
        Me.Pic1.BackgroundImage = CType(resources.GetObject("Pic1.BackgroundImage"), System.Drawing.Image)
        Me.Pic1.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.Pic1.Location = New System.Drawing.Point(683, 296)
        Me.Pic1.Name = "Pic1"
        Me.Pic1.Size = New System.Drawing.Size(54, 53)
        Me.Pic1.TabIndex = 86
        Me.Pic1.TabStop = False
        'PictureBox1
        Me.PictureBox1.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.PictureBox1.Image = CType(resources.GetObject("PictureBox1.Image"), System.Drawing.Image)
        Me.PictureBox1.Location = New System.Drawing.Point(554, 28)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(320, 406)
        Me.PictureBox1.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.PictureBox1.TabIndex = 91
        Me.PictureBox1.TabStop = False
        'Main_MongDon
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.ClientSize = New System.Drawing.Size(1064, 479)
        Me.Controls.Add(Me.GroupBox4)
        Me.Controls.Add(Me.btn_excel)
        Me.Controls.Add(Me.GroupBox6)
        Me.Controls.Add(Me.LinkLabel111)
        Me.Controls.Add(Me.Button9)
        Me.Controls.Add(Me.SystemTray)
        Me.Controls.Add(Me.Button8)
        Me.Controls.Add(Me.Pic1)
        Me.Controls.Add(Me.PictureBox1)
        Me.Controls.Add(Me.btn_XuatMatCat)
        Me.Controls.Add(Me.btn_vemong)
        Me.Controls.Add(Me.TabControl1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Name = "Main_MongDon"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Thiết kế móng đơn..."
        Me.TabControl1.ResumeLayout(False)
        Me.TabPage1.ResumeLayout(False)
        Me.TabPage1.PerformLayout()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.GroupBox12.ResumeLayout(False)
        Me.GroupBox12.PerformLayout()
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox3.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.TabPage2.ResumeLayout(False)
        Me.GroupBox8.ResumeLayout(False)
        Me.GroupBox8.PerformLayout()
        Me.GroupBox7.ResumeLayout(False)
        Me.GroupBox7.PerformLayout()
        Me.GroupBox5.ResumeLayout(False)
        Me.GroupBox5.PerformLayout()
        Me.GroupBox6.ResumeLayout(False)
        CType(Me.pic_vallaVan, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.pic_youtube, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.pic_zalo, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Pic_facebook, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox4.ResumeLayout(False)
        Me.GroupBox4.PerformLayout()
        CType(Me.ErrorProvider1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Pic1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
