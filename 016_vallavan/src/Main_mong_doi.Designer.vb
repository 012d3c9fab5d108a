Partial Class Main_mong_doi
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Main_mong_doi))
        Dim DataGridViewCellStyle1 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle2 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle3 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle4 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle5 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle6 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Me.PictureBox1 = New System.Windows.Forms.PictureBox()
        Me.GroupBox12 = New System.Windows.Forms.GroupBox()
        Me.Label27 = New System.Windows.Forms.Label()
        Me.txt_Hcom = New System.Windows.Forms.TextBox()
        Me.Label28 = New System.Windows.Forms.Label()
        Me.Label29 = New System.Windows.Forms.Label()
        Me.txt_Hg = New System.Windows.Forms.TextBox()
        Me.Label30 = New System.Windows.Forms.Label()
        Me.Label38 = New System.Windows.Forms.Label()
        Me.txt_btl = New System.Windows.Forms.TextBox()
        Me.Label39 = New System.Windows.Forms.Label()
        Me.Label43 = New System.Windows.Forms.Label()
        Me.txt_Hdm = New System.Windows.Forms.TextBox()
        Me.Label45 = New System.Windows.Forms.Label()
        Me.Label46 = New System.Windows.Forms.Label()
        Me.txt_Hcm = New System.Windows.Forms.TextBox()
        Me.Label47 = New System.Windows.Forms.Label()
        Me.Label23 = New System.Windows.Forms.Label()
        Me.txt_Y3 = New System.Windows.Forms.TextBox()
        Me.Label24 = New System.Windows.Forms.Label()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.txt_X2 = New System.Windows.Forms.TextBox()
        Me.Label14 = New System.Windows.Forms.Label()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.txt_X1 = New System.Windows.Forms.TextBox()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.txt_Y2 = New System.Windows.Forms.TextBox()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.txt_Y1 = New System.Windows.Forms.TextBox()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.txt_X5 = New System.Windows.Forms.TextBox()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.txt_X4 = New System.Windows.Forms.TextBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.txt_X3 = New System.Windows.Forms.TextBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.txt_SL_Cy3 = New System.Windows.Forms.TextBox()
        Me.txt_SL_Cx3 = New System.Windows.Forms.TextBox()
        Me.Label31 = New System.Windows.Forms.Label()
        Me.txt_a4 = New System.Windows.Forms.TextBox()
        Me.Label32 = New System.Windows.Forms.Label()
        Me.txt_DK_Thep4 = New System.Windows.Forms.ComboBox()
        Me.Label33 = New System.Windows.Forms.Label()
        Me.Label88 = New System.Windows.Forms.Label()
        Me.txt_DK_Thep3 = New System.Windows.Forms.ComboBox()
        Me.Label79 = New System.Windows.Forms.Label()
        Me.Label82 = New System.Windows.Forms.Label()
        Me.Label84 = New System.Windows.Forms.Label()
        Me.Label85 = New System.Windows.Forms.Label()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.thep_duoi_x = New System.Windows.Forms.CheckBox()
        Me.txt_FaX1 = New System.Windows.Forms.ComboBox()
        Me.Label70 = New System.Windows.Forms.Label()
        Me.Label73 = New System.Windows.Forms.Label()
        Me.Label67 = New System.Windows.Forms.Label()
        Me.Label40 = New System.Windows.Forms.Label()
        Me.txt_a_Y2 = New System.Windows.Forms.TextBox()
        Me.Label41 = New System.Windows.Forms.Label()
        Me.Label42 = New System.Windows.Forms.Label()
        Me.txt_a_X1 = New System.Windows.Forms.TextBox()
        Me.txt_FaY2 = New System.Windows.Forms.ComboBox()
        Me.Label66 = New System.Windows.Forms.Label()
        Me.Label44 = New System.Windows.Forms.Label()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.txt_SL_Cy5 = New System.Windows.Forms.TextBox()
        Me.txt_SL_Cx5 = New System.Windows.Forms.TextBox()
        Me.Label15 = New System.Windows.Forms.Label()
        Me.txt_a6 = New System.Windows.Forms.TextBox()
        Me.Label16 = New System.Windows.Forms.Label()
        Me.txt_DK_Thep6 = New System.Windows.Forms.ComboBox()
        Me.Label17 = New System.Windows.Forms.Label()
        Me.Label18 = New System.Windows.Forms.Label()
        Me.txt_DK_Thep5 = New System.Windows.Forms.ComboBox()
        Me.Label19 = New System.Windows.Forms.Label()
        Me.Label20 = New System.Windows.Forms.Label()
        Me.Label21 = New System.Windows.Forms.Label()
        Me.Label22 = New System.Windows.Forms.Label()
        Me.txt_sl_mong = New System.Windows.Forms.TextBox()
        Me.Label25 = New System.Windows.Forms.Label()
        Me.TabControl1 = New System.Windows.Forms.TabControl()
        Me.TabPage1 = New System.Windows.Forms.TabPage()
        Me.TabPage2 = New System.Windows.Forms.TabPage()
        Me.Data123 = New System.Windows.Forms.DataGridView()
        Me.btn_Ex_Espro = New System.Windows.Forms.Button()
        Me.btn_copy_excel = New System.Windows.Forms.Button()
        Me.btn_IP_Khoi_luong = New System.Windows.Forms.Button()
        Me.btn_xuat_excel = New System.Windows.Forms.Button()
        Me.txt_tong_gia_tri_cong_trinh = New System.Windows.Forms.TextBox()
        Me.Button3 = New System.Windows.Forms.Button()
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
        Me.TS_sl_excel = New System.Windows.Forms.ToolStripLabel()
        Me.ToolStripSeparator5 = New System.Windows.Forms.ToolStripSeparator()
        Me.tsb_cad = New System.Windows.Forms.ToolStripLabel()
        Me.ToolStripSeparator7 = New System.Windows.Forms.ToolStripSeparator()
        Me.tsb_link_video = New System.Windows.Forms.ToolStripLabel()
        Me.lib_list = New System.Windows.Forms.ListBox()
        Me.bt_delete_All_file = New System.Windows.Forms.Button()
        Me.btn_edit_file = New System.Windows.Forms.Button()
        Me.btn_xoa = New System.Windows.Forms.Button()
        Me.Label26 = New System.Windows.Forms.Label()
        Me.txtName_md = New System.Windows.Forms.TextBox()
        Me.btn_Them = New System.Windows.Forms.Button()
        Me.Button4 = New System.Windows.Forms.Button()
        Me.btn_XuatMatCat = New System.Windows.Forms.Button()
        Me.STT = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Mahieu = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.NoiDung = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DonVi = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Cong = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.dongia = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.thanhtien = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ten = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.sl = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Dai = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.rong = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.cao = New System.Windows.Forms.DataGridViewTextBoxColumn()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox12.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.TabControl1.SuspendLayout()
        Me.TabPage1.SuspendLayout()
        Me.TabPage2.SuspendLayout()
        CType(Me.Data123, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.ToolStrip1.SuspendLayout()
        Me.SuspendLayout()
        '
        'PictureBox1
        '
        Me.PictureBox1.Image = My.Resources.Resources.mong_doi
        Me.PictureBox1.Location = New System.Drawing.Point(504, 6)
        Me.PictureBox1.Margin = New System.Windows.Forms.Padding(2)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(345, 458)
        Me.PictureBox1.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.PictureBox1.TabIndex = 0
        Me.PictureBox1.TabStop = False
        '
        'GroupBox12
        '
        Me.GroupBox12.Controls.Add(Me.Label27)
        Me.GroupBox12.Controls.Add(Me.txt_Hcom)
        Me.GroupBox12.Controls.Add(Me.Label28)
        Me.GroupBox12.Controls.Add(Me.Label29)
        Me.GroupBox12.Controls.Add(Me.txt_Hg)
        Me.GroupBox12.Controls.Add(Me.Label30)
        Me.GroupBox12.Controls.Add(Me.Label38)
        Me.GroupBox12.Controls.Add(Me.txt_btl)
        Me.GroupBox12.Controls.Add(Me.Label39)
        Me.GroupBox12.Controls.Add(Me.Label43)
        Me.GroupBox12.Controls.Add(Me.txt_Hdm)
        Me.GroupBox12.Controls.Add(Me.Label45)
        Me.GroupBox12.Controls.Add(Me.Label46)
        Me.GroupBox12.Controls.Add(Me.txt_Hcm)
        Me.GroupBox12.Controls.Add(Me.Label47)
        Me.GroupBox12.Controls.Add(Me.Label23)
        Me.GroupBox12.Controls.Add(Me.txt_Y3)
        Me.GroupBox12.Controls.Add(Me.Label24)
        Me.GroupBox12.Controls.Add(Me.Label13)
        Me.GroupBox12.Controls.Add(Me.txt_X2)
        Me.GroupBox12.Controls.Add(Me.Label14)
        Me.GroupBox12.Controls.Add(Me.Label11)
        Me.GroupBox12.Controls.Add(Me.txt_X1)
        Me.GroupBox12.Controls.Add(Me.Label12)
        Me.GroupBox12.Controls.Add(Me.Label9)
        Me.GroupBox12.Controls.Add(Me.txt_Y2)
        Me.GroupBox12.Controls.Add(Me.Label10)
        Me.GroupBox12.Controls.Add(Me.Label7)
        Me.GroupBox12.Controls.Add(Me.txt_Y1)
        Me.GroupBox12.Controls.Add(Me.Label8)
        Me.GroupBox12.Controls.Add(Me.Label5)
        Me.GroupBox12.Controls.Add(Me.txt_X5)
        Me.GroupBox12.Controls.Add(Me.Label6)
        Me.GroupBox12.Controls.Add(Me.Label3)
        Me.GroupBox12.Controls.Add(Me.txt_X4)
        Me.GroupBox12.Controls.Add(Me.Label4)
        Me.GroupBox12.Controls.Add(Me.Label1)
        Me.GroupBox12.Controls.Add(Me.txt_X3)
        Me.GroupBox12.Controls.Add(Me.Label2)
        Me.GroupBox12.ForeColor = System.Drawing.Color.White
        Me.GroupBox12.Location = New System.Drawing.Point(6, 6)
        Me.GroupBox12.Name = "GroupBox12"
        Me.GroupBox12.Size = New System.Drawing.Size(206, 458)
        Me.GroupBox12.TabIndex = 101
        Me.GroupBox12.TabStop = False
        Me.GroupBox12.Text = "Kích thước móng"
        '
        'Label27
        '
        Me.Label27.AutoSize = True
        Me.Label27.Location = New System.Drawing.Point(154, 306)
        Me.Label27.Name = "Label27"
        Me.Label27.Size = New System.Drawing.Size(29, 13)
        Me.Label27.TabIndex = 71
        Me.Label27.Text = "(mm)"
        '
        'txt_Hcom
        '
        Me.txt_Hcom.Location = New System.Drawing.Point(80, 305)
        Me.txt_Hcom.Name = "txt_Hcom"
        Me.txt_Hcom.Size = New System.Drawing.Size(53, 20)
        Me.txt_Hcom.TabIndex = 52
        Me.txt_Hcom.Text = "800"
        '
        'Label28
        '
        Me.Label28.AutoSize = True
        Me.Label28.Location = New System.Drawing.Point(6, 306)
        Me.Label28.Name = "Label28"
        Me.Label28.Size = New System.Drawing.Size(47, 13)
        Me.Label28.TabIndex = 70
        Me.Label28.Text = "- Hcom :"
        '
        'Label29
        '
        Me.Label29.AutoSize = True
        Me.Label29.Location = New System.Drawing.Point(154, 274)
        Me.Label29.Name = "Label29"
        Me.Label29.Size = New System.Drawing.Size(29, 13)
        Me.Label29.TabIndex = 69
        Me.Label29.Text = "(mm)"
        '
        'txt_Hg
        '
        Me.txt_Hg.Location = New System.Drawing.Point(80, 274)
        Me.txt_Hg.Name = "txt_Hg"
        Me.txt_Hg.Size = New System.Drawing.Size(53, 20)
        Me.txt_Hg.TabIndex = 51
        Me.txt_Hg.Text = "300"
        '
        'Label30
        '
        Me.Label30.AutoSize = True
        Me.Label30.Location = New System.Drawing.Point(6, 275)
        Me.Label30.Name = "Label30"
        Me.Label30.Size = New System.Drawing.Size(30, 13)
        Me.Label30.TabIndex = 68
        Me.Label30.Text = "- Hg:"
        '
        'Label38
        '
        Me.Label38.AutoSize = True
        Me.Label38.Location = New System.Drawing.Point(154, 401)
        Me.Label38.Name = "Label38"
        Me.Label38.Size = New System.Drawing.Size(29, 13)
        Me.Label38.TabIndex = 63
        Me.Label38.Text = "(mm)"
        '
        'txt_btl
        '
        Me.txt_btl.Location = New System.Drawing.Point(80, 397)
        Me.txt_btl.Name = "txt_btl"
        Me.txt_btl.Size = New System.Drawing.Size(53, 20)
        Me.txt_btl.TabIndex = 55
        Me.txt_btl.Text = "100"
        '
        'Label39
        '
        Me.Label39.AutoSize = True
        Me.Label39.Location = New System.Drawing.Point(6, 401)
        Me.Label39.Name = "Label39"
        Me.Label39.Size = New System.Drawing.Size(51, 13)
        Me.Label39.TabIndex = 62
        Me.Label39.Text = "- Lót(btl) :"
        '
        'Label43
        '
        Me.Label43.AutoSize = True
        Me.Label43.Location = New System.Drawing.Point(154, 369)
        Me.Label43.Name = "Label43"
        Me.Label43.Size = New System.Drawing.Size(29, 13)
        Me.Label43.TabIndex = 61
        Me.Label43.Text = "(mm)"
        '
        'txt_Hdm
        '
        Me.txt_Hdm.Location = New System.Drawing.Point(80, 366)
        Me.txt_Hdm.Name = "txt_Hdm"
        Me.txt_Hdm.Size = New System.Drawing.Size(53, 20)
        Me.txt_Hdm.TabIndex = 54
        Me.txt_Hdm.Text = "250"
        '
        'Label45
        '
        Me.Label45.AutoSize = True
        Me.Label45.Location = New System.Drawing.Point(5, 370)
        Me.Label45.Name = "Label45"
        Me.Label45.Size = New System.Drawing.Size(41, 13)
        Me.Label45.TabIndex = 60
        Me.Label45.Text = "- Hdm :"
        '
        'Label46
        '
        Me.Label46.AutoSize = True
        Me.Label46.Location = New System.Drawing.Point(154, 337)
        Me.Label46.Name = "Label46"
        Me.Label46.Size = New System.Drawing.Size(29, 13)
        Me.Label46.TabIndex = 59
        Me.Label46.Text = "(mm)"
        '
        'txt_Hcm
        '
        Me.txt_Hcm.Location = New System.Drawing.Point(80, 336)
        Me.txt_Hcm.Name = "txt_Hcm"
        Me.txt_Hcm.Size = New System.Drawing.Size(53, 20)
        Me.txt_Hcm.TabIndex = 53
        Me.txt_Hcm.Text = "250"
        '
        'Label47
        '
        Me.Label47.AutoSize = True
        Me.Label47.Location = New System.Drawing.Point(5, 338)
        Me.Label47.Name = "Label47"
        Me.Label47.Size = New System.Drawing.Size(41, 13)
        Me.Label47.TabIndex = 58
        Me.Label47.Text = "- Hcm :"
        '
        'Label23
        '
        Me.Label23.AutoSize = True
        Me.Label23.Location = New System.Drawing.Point(154, 247)
        Me.Label23.Name = "Label23"
        Me.Label23.Size = New System.Drawing.Size(29, 13)
        Me.Label23.TabIndex = 50
        Me.Label23.Text = "(mm)"
        '
        'txt_Y3
        '
        Me.txt_Y3.Location = New System.Drawing.Point(80, 242)
        Me.txt_Y3.Name = "txt_Y3"
        Me.txt_Y3.Size = New System.Drawing.Size(53, 20)
        Me.txt_Y3.TabIndex = 48
        Me.txt_Y3.Text = "600"
        '
        'Label24
        '
        Me.Label24.AutoSize = True
        Me.Label24.Location = New System.Drawing.Point(5, 248)
        Me.Label24.Name = "Label24"
        Me.Label24.Size = New System.Drawing.Size(32, 13)
        Me.Label24.TabIndex = 49
        Me.Label24.Text = "- Y3 :"
        '
        'Label13
        '
        Me.Label13.AutoSize = True
        Me.Label13.Location = New System.Drawing.Point(154, 57)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(29, 13)
        Me.Label13.TabIndex = 47
        Me.Label13.Text = "(mm)"
        '
        'txt_X2
        '
        Me.txt_X2.Location = New System.Drawing.Point(80, 56)
        Me.txt_X2.Name = "txt_X2"
        Me.txt_X2.Size = New System.Drawing.Size(53, 20)
        Me.txt_X2.TabIndex = 3
        Me.txt_X2.Text = "300"
        '
        'Label14
        '
        Me.Label14.AutoSize = True
        Me.Label14.Location = New System.Drawing.Point(6, 58)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(32, 13)
        Me.Label14.TabIndex = 46
        Me.Label14.Text = "- X2 :"
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.Location = New System.Drawing.Point(154, 25)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(29, 13)
        Me.Label11.TabIndex = 44
        Me.Label11.Text = "(mm)"
        '
        'txt_X1
        '
        Me.txt_X1.Location = New System.Drawing.Point(80, 25)
        Me.txt_X1.Name = "txt_X1"
        Me.txt_X1.Size = New System.Drawing.Size(53, 20)
        Me.txt_X1.TabIndex = 2
        Me.txt_X1.Text = "700"
        '
        'Label12
        '
        Me.Label12.AutoSize = True
        Me.Label12.Location = New System.Drawing.Point(6, 26)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(29, 13)
        Me.Label12.TabIndex = 43
        Me.Label12.Text = "- X1:"
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Location = New System.Drawing.Point(154, 215)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(29, 13)
        Me.Label9.TabIndex = 41
        Me.Label9.Text = "(mm)"
        '
        'txt_Y2
        '
        Me.txt_Y2.Location = New System.Drawing.Point(80, 210)
        Me.txt_Y2.Name = "txt_Y2"
        Me.txt_Y2.Size = New System.Drawing.Size(53, 20)
        Me.txt_Y2.TabIndex = 8
        Me.txt_Y2.Text = "300"
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Location = New System.Drawing.Point(5, 216)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(32, 13)
        Me.Label10.TabIndex = 40
        Me.Label10.Text = "- Y2 :"
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(154, 184)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(29, 13)
        Me.Label7.TabIndex = 38
        Me.Label7.Text = "(mm)"
        '
        'txt_Y1
        '
        Me.txt_Y1.Location = New System.Drawing.Point(80, 180)
        Me.txt_Y1.Name = "txt_Y1"
        Me.txt_Y1.Size = New System.Drawing.Size(53, 20)
        Me.txt_Y1.TabIndex = 7
        Me.txt_Y1.Text = "600"
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(5, 184)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(32, 13)
        Me.Label8.TabIndex = 37
        Me.Label8.Text = "- Y1 :"
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(154, 152)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(29, 13)
        Me.Label5.TabIndex = 35
        Me.Label5.Text = "(mm)"
        '
        'txt_X5
        '
        Me.txt_X5.Location = New System.Drawing.Point(80, 149)
        Me.txt_X5.Name = "txt_X5"
        Me.txt_X5.Size = New System.Drawing.Size(53, 20)
        Me.txt_X5.TabIndex = 6
        Me.txt_X5.Text = "800"
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(6, 153)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(32, 13)
        Me.Label6.TabIndex = 34
        Me.Label6.Text = "- X5 :"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(154, 120)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(29, 13)
        Me.Label3.TabIndex = 32
        Me.Label3.Text = "(mm)"
        '
        'txt_X4
        '
        Me.txt_X4.Location = New System.Drawing.Point(80, 118)
        Me.txt_X4.Name = "txt_X4"
        Me.txt_X4.Size = New System.Drawing.Size(53, 20)
        Me.txt_X4.TabIndex = 5
        Me.txt_X4.Text = "350"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(5, 121)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(32, 13)
        Me.Label4.TabIndex = 31
        Me.Label4.Text = "- X4 :"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(154, 89)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(29, 13)
        Me.Label1.TabIndex = 29
        Me.Label1.Text = "(mm)"
        '
        'txt_X3
        '
        Me.txt_X3.Location = New System.Drawing.Point(80, 87)
        Me.txt_X3.Name = "txt_X3"
        Me.txt_X3.Size = New System.Drawing.Size(53, 20)
        Me.txt_X3.TabIndex = 4
        Me.txt_X3.Text = "600"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(5, 89)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(32, 13)
        Me.Label2.TabIndex = 28
        Me.Label2.Text = "- X3 :"
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.txt_SL_Cy3)
        Me.GroupBox3.Controls.Add(Me.txt_SL_Cx3)
        Me.GroupBox3.Controls.Add(Me.Label31)
        Me.GroupBox3.Controls.Add(Me.txt_a4)
        Me.GroupBox3.Controls.Add(Me.Label32)
        Me.GroupBox3.Controls.Add(Me.txt_DK_Thep4)
        Me.GroupBox3.Controls.Add(Me.Label33)
        Me.GroupBox3.Controls.Add(Me.Label88)
        Me.GroupBox3.Controls.Add(Me.txt_DK_Thep3)
        Me.GroupBox3.Controls.Add(Me.Label79)
        Me.GroupBox3.Controls.Add(Me.Label82)
        Me.GroupBox3.Controls.Add(Me.Label84)
        Me.GroupBox3.Controls.Add(Me.Label85)
        Me.GroupBox3.ForeColor = System.Drawing.Color.White
        Me.GroupBox3.Location = New System.Drawing.Point(225, 6)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(264, 148)
        Me.GroupBox3.TabIndex = 104
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "Bố trí thép cổ cột số 3"
        '
        'txt_SL_Cy3
        '
        Me.txt_SL_Cy3.Location = New System.Drawing.Point(176, 54)
        Me.txt_SL_Cy3.Name = "txt_SL_Cy3"
        Me.txt_SL_Cy3.Size = New System.Drawing.Size(64, 20)
        Me.txt_SL_Cy3.TabIndex = 1
        Me.txt_SL_Cy3.Text = "0"
        '
        'txt_SL_Cx3
        '
        Me.txt_SL_Cx3.Location = New System.Drawing.Point(176, 24)
        Me.txt_SL_Cx3.Name = "txt_SL_Cx3"
        Me.txt_SL_Cx3.Size = New System.Drawing.Size(64, 20)
        Me.txt_SL_Cx3.TabIndex = 0
        Me.txt_SL_Cx3.Text = "4"
        '
        'Label31
        '
        Me.Label31.AutoSize = True
        Me.Label31.Location = New System.Drawing.Point(222, 122)
        Me.Label31.Name = "Label31"
        Me.Label31.Size = New System.Drawing.Size(29, 13)
        Me.Label31.TabIndex = 97
        Me.Label31.Text = "(mm)"
        '
        'txt_a4
        '
        Me.txt_a4.Location = New System.Drawing.Point(176, 118)
        Me.txt_a4.Name = "txt_a4"
        Me.txt_a4.Size = New System.Drawing.Size(43, 20)
        Me.txt_a4.TabIndex = 3
        Me.txt_a4.Text = "150"
        '
        'Label32
        '
        Me.Label32.AutoSize = True
        Me.Label32.Location = New System.Drawing.Point(160, 122)
        Me.Label32.Name = "Label32"
        Me.Label32.Size = New System.Drawing.Size(13, 13)
        Me.Label32.TabIndex = 95
        Me.Label32.Text = "a"
        '
        'txt_DK_Thep4
        '
        Me.txt_DK_Thep4.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.txt_DK_Thep4.FormattingEnabled = True
        Me.txt_DK_Thep4.Items.AddRange(New Object() {"6", "8", "10", "12", "14", "16", "18", "20", "22", "25", "28", "30"})
        Me.txt_DK_Thep4.Location = New System.Drawing.Point(120, 116)
        Me.txt_DK_Thep4.Name = "txt_DK_Thep4"
        Me.txt_DK_Thep4.Size = New System.Drawing.Size(37, 21)
        Me.txt_DK_Thep4.TabIndex = 94
        Me.txt_DK_Thep4.Text = "6"
        '
        'Label33
        '
        Me.Label33.AutoSize = True
        Me.Label33.Font = New System.Drawing.Font("Symbol", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(2, Byte))
        Me.Label33.Location = New System.Drawing.Point(98, 115)
        Me.Label33.Name = "Label33"
        Me.Label33.Size = New System.Drawing.Size(18, 19)
        Me.Label33.TabIndex = 93
        Me.Label33.Text = "f"
        '
        'Label88
        '
        Me.Label88.AutoSize = True
        Me.Label88.Location = New System.Drawing.Point(8, 118)
        Me.Label88.Name = "Label88"
        Me.Label88.Size = New System.Drawing.Size(100, 13)
        Me.Label88.TabIndex = 84
        Me.Label88.Text = "- Đường kính đai 4:"
        '
        'txt_DK_Thep3
        '
        Me.txt_DK_Thep3.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.txt_DK_Thep3.FormattingEnabled = True
        Me.txt_DK_Thep3.Items.AddRange(New Object() {"6", "8", "10", "12", "14", "16", "18", "20", "22", "25", "28", "30"})
        Me.txt_DK_Thep3.Location = New System.Drawing.Point(176, 84)
        Me.txt_DK_Thep3.Name = "txt_DK_Thep3"
        Me.txt_DK_Thep3.Size = New System.Drawing.Size(64, 21)
        Me.txt_DK_Thep3.TabIndex = 2
        Me.txt_DK_Thep3.Text = "18"
        '
        'Label79
        '
        Me.Label79.AutoSize = True
        Me.Label79.Font = New System.Drawing.Font("Symbol", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(2, Byte))
        Me.Label79.Location = New System.Drawing.Point(141, 84)
        Me.Label79.Name = "Label79"
        Me.Label79.Size = New System.Drawing.Size(18, 19)
        Me.Label79.TabIndex = 81
        Me.Label79.Text = "f"
        '
        'Label82
        '
        Me.Label82.AutoSize = True
        Me.Label82.Location = New System.Drawing.Point(8, 87)
        Me.Label82.Name = "Label82"
        Me.Label82.Size = New System.Drawing.Size(123, 13)
        Me.Label82.TabIndex = 80
        Me.Label82.Text = "- Đường kính thép số 3 :"
        '
        'Label84
        '
        Me.Label84.AutoSize = True
        Me.Label84.Location = New System.Drawing.Point(8, 56)
        Me.Label84.Name = "Label84"
        Me.Label84.Size = New System.Drawing.Size(121, 13)
        Me.Label84.TabIndex = 77
        Me.Label84.Text = "- Thép số 3 phương Cy :"
        '
        'Label85
        '
        Me.Label85.AutoSize = True
        Me.Label85.Location = New System.Drawing.Point(8, 25)
        Me.Label85.Name = "Label85"
        Me.Label85.Size = New System.Drawing.Size(121, 13)
        Me.Label85.TabIndex = 76
        Me.Label85.Text = "- Thép số 3 phương Cx :"
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.thep_duoi_x)
        Me.GroupBox2.Controls.Add(Me.txt_FaX1)
        Me.GroupBox2.Controls.Add(Me.Label70)
        Me.GroupBox2.Controls.Add(Me.Label73)
        Me.GroupBox2.Controls.Add(Me.Label67)
        Me.GroupBox2.Controls.Add(Me.Label40)
        Me.GroupBox2.Controls.Add(Me.txt_a_Y2)
        Me.GroupBox2.Controls.Add(Me.Label41)
        Me.GroupBox2.Controls.Add(Me.Label42)
        Me.GroupBox2.Controls.Add(Me.txt_a_X1)
        Me.GroupBox2.Controls.Add(Me.txt_FaY2)
        Me.GroupBox2.Controls.Add(Me.Label66)
        Me.GroupBox2.Controls.Add(Me.Label44)
        Me.GroupBox2.ForeColor = System.Drawing.Color.White
        Me.GroupBox2.Location = New System.Drawing.Point(225, 314)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(265, 122)
        Me.GroupBox2.TabIndex = 103
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = " Bố trí thép đế móng"
        '
        'thep_duoi_x
        '
        Me.thep_duoi_x.AutoSize = True
        Me.thep_duoi_x.Checked = True
        Me.thep_duoi_x.CheckState = System.Windows.Forms.CheckState.Checked
        Me.thep_duoi_x.Location = New System.Drawing.Point(13, 89)
        Me.thep_duoi_x.Name = "thep_duoi_x"
        Me.thep_duoi_x.Size = New System.Drawing.Size(164, 17)
        Me.thep_duoi_x.TabIndex = 111
        Me.thep_duoi_x.Text = "Thép lớp dưới theo phương X"
        Me.thep_duoi_x.UseVisualStyleBackColor = True
        '
        'txt_FaX1
        '
        Me.txt_FaX1.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.txt_FaX1.FormattingEnabled = True
        Me.txt_FaX1.Items.AddRange(New Object() {"6", "8", "10", "12", "14", "16", "18", "20", "22", "25", "28", "30"})
        Me.txt_FaX1.Location = New System.Drawing.Point(120, 24)
        Me.txt_FaX1.Name = "txt_FaX1"
        Me.txt_FaX1.Size = New System.Drawing.Size(37, 21)
        Me.txt_FaX1.TabIndex = 0
        Me.txt_FaX1.Text = "10"
        '
        'Label70
        '
        Me.Label70.AutoSize = True
        Me.Label70.Location = New System.Drawing.Point(225, 60)
        Me.Label70.Name = "Label70"
        Me.Label70.Size = New System.Drawing.Size(29, 13)
        Me.Label70.TabIndex = 63
        Me.Label70.Text = "(mm)"
        '
        'Label73
        '
        Me.Label73.AutoSize = True
        Me.Label73.Location = New System.Drawing.Point(10, 28)
        Me.Label73.Name = "Label73"
        Me.Label73.Size = New System.Drawing.Size(80, 13)
        Me.Label73.TabIndex = 52
        Me.Label73.Text = "- Fa phương X :"
        '
        'Label67
        '
        Me.Label67.AutoSize = True
        Me.Label67.Location = New System.Drawing.Point(225, 28)
        Me.Label67.Name = "Label67"
        Me.Label67.Size = New System.Drawing.Size(29, 13)
        Me.Label67.TabIndex = 62
        Me.Label67.Text = "(mm)"
        '
        'Label40
        '
        Me.Label40.AutoSize = True
        Me.Label40.Font = New System.Drawing.Font("Symbol", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(2, Byte))
        Me.Label40.Location = New System.Drawing.Point(98, 24)
        Me.Label40.Name = "Label40"
        Me.Label40.Size = New System.Drawing.Size(18, 19)
        Me.Label40.TabIndex = 53
        Me.Label40.Text = "f"
        '
        'txt_a_Y2
        '
        Me.txt_a_Y2.Location = New System.Drawing.Point(178, 57)
        Me.txt_a_Y2.Name = "txt_a_Y2"
        Me.txt_a_Y2.Size = New System.Drawing.Size(38, 20)
        Me.txt_a_Y2.TabIndex = 3
        Me.txt_a_Y2.Text = "150"
        '
        'Label41
        '
        Me.Label41.AutoSize = True
        Me.Label41.Location = New System.Drawing.Point(161, 28)
        Me.Label41.Name = "Label41"
        Me.Label41.Size = New System.Drawing.Size(13, 13)
        Me.Label41.TabIndex = 2
        Me.Label41.Text = "a"
        '
        'Label42
        '
        Me.Label42.AutoSize = True
        Me.Label42.Location = New System.Drawing.Point(161, 59)
        Me.Label42.Name = "Label42"
        Me.Label42.Size = New System.Drawing.Size(13, 13)
        Me.Label42.TabIndex = 60
        Me.Label42.Text = "a"
        '
        'txt_a_X1
        '
        Me.txt_a_X1.Location = New System.Drawing.Point(178, 25)
        Me.txt_a_X1.Name = "txt_a_X1"
        Me.txt_a_X1.Size = New System.Drawing.Size(38, 20)
        Me.txt_a_X1.TabIndex = 56
        Me.txt_a_X1.Text = "150"
        '
        'txt_FaY2
        '
        Me.txt_FaY2.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.txt_FaY2.FormattingEnabled = True
        Me.txt_FaY2.Items.AddRange(New Object() {"6", "8", "10", "12", "14", "16", "18", "20", "22", "25", "28", "30"})
        Me.txt_FaY2.Location = New System.Drawing.Point(120, 55)
        Me.txt_FaY2.Name = "txt_FaY2"
        Me.txt_FaY2.Size = New System.Drawing.Size(37, 21)
        Me.txt_FaY2.TabIndex = 1
        Me.txt_FaY2.Text = "12"
        '
        'Label66
        '
        Me.Label66.AutoSize = True
        Me.Label66.Location = New System.Drawing.Point(10, 59)
        Me.Label66.Name = "Label66"
        Me.Label66.Size = New System.Drawing.Size(80, 13)
        Me.Label66.TabIndex = 57
        Me.Label66.Text = "- Fa phương Y :"
        '
        'Label44
        '
        Me.Label44.AutoSize = True
        Me.Label44.Font = New System.Drawing.Font("Symbol", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(2, Byte))
        Me.Label44.Location = New System.Drawing.Point(98, 55)
        Me.Label44.Name = "Label44"
        Me.Label44.Size = New System.Drawing.Size(18, 19)
        Me.Label44.TabIndex = 58
        Me.Label44.Text = "f"
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.txt_SL_Cy5)
        Me.GroupBox1.Controls.Add(Me.txt_SL_Cx5)
        Me.GroupBox1.Controls.Add(Me.Label15)
        Me.GroupBox1.Controls.Add(Me.txt_a6)
        Me.GroupBox1.Controls.Add(Me.Label16)
        Me.GroupBox1.Controls.Add(Me.txt_DK_Thep6)
        Me.GroupBox1.Controls.Add(Me.Label17)
        Me.GroupBox1.Controls.Add(Me.Label18)
        Me.GroupBox1.Controls.Add(Me.txt_DK_Thep5)
        Me.GroupBox1.Controls.Add(Me.Label19)
        Me.GroupBox1.Controls.Add(Me.Label20)
        Me.GroupBox1.Controls.Add(Me.Label21)
        Me.GroupBox1.Controls.Add(Me.Label22)
        Me.GroupBox1.ForeColor = System.Drawing.Color.White
        Me.GroupBox1.Location = New System.Drawing.Point(225, 160)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(264, 148)
        Me.GroupBox1.TabIndex = 105
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Bố trí thép cổ cột số 5"
        '
        'txt_SL_Cy5
        '
        Me.txt_SL_Cy5.Location = New System.Drawing.Point(176, 54)
        Me.txt_SL_Cy5.Name = "txt_SL_Cy5"
        Me.txt_SL_Cy5.Size = New System.Drawing.Size(64, 20)
        Me.txt_SL_Cy5.TabIndex = 1
        Me.txt_SL_Cy5.Text = "0"
        '
        'txt_SL_Cx5
        '
        Me.txt_SL_Cx5.Location = New System.Drawing.Point(176, 24)
        Me.txt_SL_Cx5.Name = "txt_SL_Cx5"
        Me.txt_SL_Cx5.Size = New System.Drawing.Size(64, 20)
        Me.txt_SL_Cx5.TabIndex = 0
        Me.txt_SL_Cx5.Text = "4"
        '
        'Label15
        '
        Me.Label15.AutoSize = True
        Me.Label15.Location = New System.Drawing.Point(222, 122)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New System.Drawing.Size(29, 13)
        Me.Label15.TabIndex = 97
        Me.Label15.Text = "(mm)"
        '
        'txt_a6
        '
        Me.txt_a6.Location = New System.Drawing.Point(176, 118)
        Me.txt_a6.Name = "txt_a6"
        Me.txt_a6.Size = New System.Drawing.Size(43, 20)
        Me.txt_a6.TabIndex = 3
        Me.txt_a6.Text = "150"
        '
        'Label16
        '
        Me.Label16.AutoSize = True
        Me.Label16.Location = New System.Drawing.Point(160, 122)
        Me.Label16.Name = "Label16"
        Me.Label16.Size = New System.Drawing.Size(13, 13)
        Me.Label16.TabIndex = 95
        Me.Label16.Text = "a"
        '
        'txt_DK_Thep6
        '
        Me.txt_DK_Thep6.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.txt_DK_Thep6.FormattingEnabled = True
        Me.txt_DK_Thep6.Items.AddRange(New Object() {"6", "8", "10", "12", "14", "16", "18", "20", "22", "25", "28", "30"})
        Me.txt_DK_Thep6.Location = New System.Drawing.Point(120, 116)
        Me.txt_DK_Thep6.Name = "txt_DK_Thep6"
        Me.txt_DK_Thep6.Size = New System.Drawing.Size(37, 21)
        Me.txt_DK_Thep6.TabIndex = 94
        Me.txt_DK_Thep6.Text = "6"
        '
        'Label17
        '
        Me.Label17.AutoSize = True
        Me.Label17.Font = New System.Drawing.Font("Symbol", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(2, Byte))
        Me.Label17.Location = New System.Drawing.Point(98, 115)
        Me.Label17.Name = "Label17"
        Me.Label17.Size = New System.Drawing.Size(18, 19)
        Me.Label17.TabIndex = 93
        Me.Label17.Text = "f"
        '
        'Label18
        '
        Me.Label18.AutoSize = True
        Me.Label18.Location = New System.Drawing.Point(8, 118)
        Me.Label18.Name = "Label18"
        Me.Label18.Size = New System.Drawing.Size(100, 13)
        Me.Label18.TabIndex = 84
        Me.Label18.Text = "- Đường kính đai 6:"
        '
        'txt_DK_Thep5
        '
        Me.txt_DK_Thep5.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.txt_DK_Thep5.FormattingEnabled = True
        Me.txt_DK_Thep5.Items.AddRange(New Object() {"6", "8", "10", "12", "14", "16", "18", "20", "22", "25", "28", "30"})
        Me.txt_DK_Thep5.Location = New System.Drawing.Point(176, 84)
        Me.txt_DK_Thep5.Name = "txt_DK_Thep5"
        Me.txt_DK_Thep5.Size = New System.Drawing.Size(64, 21)
        Me.txt_DK_Thep5.TabIndex = 2
        Me.txt_DK_Thep5.Text = "18"
        '
        'Label19
        '
        Me.Label19.AutoSize = True
        Me.Label19.Font = New System.Drawing.Font("Symbol", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(2, Byte))
        Me.Label19.Location = New System.Drawing.Point(141, 84)
        Me.Label19.Name = "Label19"
        Me.Label19.Size = New System.Drawing.Size(18, 19)
        Me.Label19.TabIndex = 81
        Me.Label19.Text = "f"
        '
        'Label20
        '
        Me.Label20.AutoSize = True
        Me.Label20.Location = New System.Drawing.Point(8, 87)
        Me.Label20.Name = "Label20"
        Me.Label20.Size = New System.Drawing.Size(123, 13)
        Me.Label20.TabIndex = 80
        Me.Label20.Text = "- Đường kính thép số 5 :"
        '
        'Label21
        '
        Me.Label21.AutoSize = True
        Me.Label21.Location = New System.Drawing.Point(8, 56)
        Me.Label21.Name = "Label21"
        Me.Label21.Size = New System.Drawing.Size(121, 13)
        Me.Label21.TabIndex = 77
        Me.Label21.Text = "- Thép số 5 phương Cy :"
        '
        'Label22
        '
        Me.Label22.AutoSize = True
        Me.Label22.Location = New System.Drawing.Point(8, 25)
        Me.Label22.Name = "Label22"
        Me.Label22.Size = New System.Drawing.Size(121, 13)
        Me.Label22.TabIndex = 76
        Me.Label22.Text = "- Thép số 5 phương Cx :"
        '
        'txt_sl_mong
        '
        Me.txt_sl_mong.Location = New System.Drawing.Point(345, 443)
        Me.txt_sl_mong.Name = "txt_sl_mong"
        Me.txt_sl_mong.Size = New System.Drawing.Size(38, 20)
        Me.txt_sl_mong.TabIndex = 72
        Me.txt_sl_mong.Text = "1"
        '
        'Label25
        '
        Me.Label25.AutoSize = True
        Me.Label25.Location = New System.Drawing.Point(234, 446)
        Me.Label25.Name = "Label25"
        Me.Label25.Size = New System.Drawing.Size(90, 13)
        Me.Label25.TabIndex = 73
        Me.Label25.Text = "- Số lượng móng :"
        '
        'TabControl1
        '
        Me.TabControl1.Controls.Add(Me.TabPage1)
        Me.TabControl1.Controls.Add(Me.TabPage2)
        Me.TabControl1.Location = New System.Drawing.Point(0, 45)
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.SelectedIndex = 0
        Me.TabControl1.Size = New System.Drawing.Size(865, 496)
        Me.TabControl1.TabIndex = 111
        '
        'TabPage1
        '
        Me.TabPage1.BackColor = System.Drawing.Color.FromArgb(CType(CType(59, Byte), Integer), CType(CType(68, Byte), Integer), CType(CType(83, Byte), Integer))
        Me.TabPage1.Controls.Add(Me.GroupBox12)
        Me.TabPage1.Controls.Add(Me.PictureBox1)
        Me.TabPage1.Controls.Add(Me.GroupBox2)
        Me.TabPage1.Controls.Add(Me.txt_sl_mong)
        Me.TabPage1.Controls.Add(Me.GroupBox3)
        Me.TabPage1.Controls.Add(Me.Label25)
        Me.TabPage1.Controls.Add(Me.GroupBox1)
        Me.TabPage1.Location = New System.Drawing.Point(4, 22)
        Me.TabPage1.Name = "TabPage1"
        Me.TabPage1.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage1.Size = New System.Drawing.Size(857, 470)
        Me.TabPage1.TabIndex = 0
        Me.TabPage1.Text = "Thiết kế móng đôi"
        '
        'TabPage2
        '
        Me.TabPage2.BackColor = System.Drawing.Color.FromArgb(CType(CType(59, Byte), Integer), CType(CType(68, Byte), Integer), CType(CType(83, Byte), Integer))
        Me.TabPage2.Controls.Add(Me.Data123)
        Me.TabPage2.Controls.Add(Me.btn_Ex_Espro)
        Me.TabPage2.Controls.Add(Me.btn_copy_excel)
        Me.TabPage2.Controls.Add(Me.btn_IP_Khoi_luong)
        Me.TabPage2.Controls.Add(Me.btn_xuat_excel)
        Me.TabPage2.Controls.Add(Me.txt_tong_gia_tri_cong_trinh)
        Me.TabPage2.ForeColor = System.Drawing.Color.Black
        Me.TabPage2.Location = New System.Drawing.Point(4, 22)
        Me.TabPage2.Name = "TabPage2"
        Me.TabPage2.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage2.Size = New System.Drawing.Size(857, 470)
        Me.TabPage2.TabIndex = 1
        Me.TabPage2.Text = "Khối lượng móng"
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
        Me.Data123.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.STT, Me.Mahieu, Me.NoiDung, Me.DonVi, Me.Cong, Me.dongia, Me.thanhtien, Me.ten, Me.sl, Me.Dai, Me.rong, Me.cao})
        Me.Data123.Location = New System.Drawing.Point(7, 5)
        Me.Data123.Margin = New System.Windows.Forms.Padding(2)
        Me.Data123.Name = "Data123"
        Me.Data123.RowHeadersVisible = False
        Me.Data123.RowHeadersWidth = 62
        Me.Data123.RowTemplate.Height = 28
        Me.Data123.Size = New System.Drawing.Size(844, 374)
        Me.Data123.TabIndex = 258
        '
        'btn_Ex_Espro
        '
        Me.btn_Ex_Espro.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.btn_Ex_Espro.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btn_Ex_Espro.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btn_Ex_Espro.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btn_Ex_Espro.ForeColor = System.Drawing.Color.Black
        Me.btn_Ex_Espro.Image = My.Resources.Resources._30x30
        Me.btn_Ex_Espro.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btn_Ex_Espro.Location = New System.Drawing.Point(736, 420)
        Me.btn_Ex_Espro.Name = "btn_Ex_Espro"
        Me.btn_Ex_Espro.Size = New System.Drawing.Size(115, 40)
        Me.btn_Ex_Espro.TabIndex = 243
        Me.btn_Ex_Espro.Text = "Xuất ESPro"
        Me.btn_Ex_Espro.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.btn_Ex_Espro.UseVisualStyleBackColor = False
        '
        'btn_copy_excel
        '
        Me.btn_copy_excel.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.btn_copy_excel.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btn_copy_excel.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btn_copy_excel.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btn_copy_excel.ForeColor = System.Drawing.Color.Black
        Me.btn_copy_excel.Image = My.Resources.Resources.export1
        Me.btn_copy_excel.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btn_copy_excel.Location = New System.Drawing.Point(590, 420)
        Me.btn_copy_excel.Name = "btn_copy_excel"
        Me.btn_copy_excel.Size = New System.Drawing.Size(115, 40)
        Me.btn_copy_excel.TabIndex = 242
        Me.btn_copy_excel.Text = "Copy to Excel"
        Me.btn_copy_excel.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.btn_copy_excel.UseVisualStyleBackColor = False
        '
        'btn_IP_Khoi_luong
        '
        Me.btn_IP_Khoi_luong.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.btn_IP_Khoi_luong.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btn_IP_Khoi_luong.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btn_IP_Khoi_luong.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btn_IP_Khoi_luong.ForeColor = System.Drawing.Color.Black
        Me.btn_IP_Khoi_luong.Image = My.Resources.Resources.MMU_201_CE6E016x16
        Me.btn_IP_Khoi_luong.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btn_IP_Khoi_luong.Location = New System.Drawing.Point(298, 420)
        Me.btn_IP_Khoi_luong.Name = "btn_IP_Khoi_luong"
        Me.btn_IP_Khoi_luong.Size = New System.Drawing.Size(115, 40)
        Me.btn_IP_Khoi_luong.TabIndex = 241
        Me.btn_IP_Khoi_luong.Text = "        Lấy khối lượng từ bản vẽ"
        Me.btn_IP_Khoi_luong.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.btn_IP_Khoi_luong.UseVisualStyleBackColor = False
        '
        'btn_xuat_excel
        '
        Me.btn_xuat_excel.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.btn_xuat_excel.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btn_xuat_excel.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btn_xuat_excel.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btn_xuat_excel.ForeColor = System.Drawing.Color.Black
        Me.btn_xuat_excel.Image = My.Resources.Resources.excel
        Me.btn_xuat_excel.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btn_xuat_excel.Location = New System.Drawing.Point(444, 420)
        Me.btn_xuat_excel.Name = "btn_xuat_excel"
        Me.btn_xuat_excel.Size = New System.Drawing.Size(115, 40)
        Me.btn_xuat_excel.TabIndex = 240
        Me.btn_xuat_excel.Text = "Xuất ra Excel"
        Me.btn_xuat_excel.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.btn_xuat_excel.UseVisualStyleBackColor = False
        '
        'txt_tong_gia_tri_cong_trinh
        '
        Me.txt_tong_gia_tri_cong_trinh.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txt_tong_gia_tri_cong_trinh.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_tong_gia_tri_cong_trinh.ForeColor = System.Drawing.Color.Tomato
        Me.txt_tong_gia_tri_cong_trinh.Location = New System.Drawing.Point(6, 392)
        Me.txt_tong_gia_tri_cong_trinh.Name = "txt_tong_gia_tri_cong_trinh"
        Me.txt_tong_gia_tri_cong_trinh.Size = New System.Drawing.Size(845, 21)
        Me.txt_tong_gia_tri_cong_trinh.TabIndex = 239
        Me.txt_tong_gia_tri_cong_trinh.Text = "Tổng giá trị phần móng là:"
        Me.txt_tong_gia_tri_cong_trinh.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Button3
        '
        Me.Button3.BackColor = System.Drawing.Color.FromArgb(CType(CType(33, Byte), Integer), CType(CType(40, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.Button3.Cursor = System.Windows.Forms.Cursors.Hand
        Me.Button3.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Button3.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Button3.ForeColor = System.Drawing.Color.White
        Me.Button3.Location = New System.Drawing.Point(905, 315)
        Me.Button3.Name = "Button3"
        Me.Button3.Size = New System.Drawing.Size(70, 53)
        Me.Button3.TabIndex = 117
        Me.Button3.Text = "Lấy kích thước từ autoCAD"
        Me.Button3.UseVisualStyleBackColor = False
        '
        'ToolStrip1
        '
        Me.ToolStrip1.ImageScalingSize = New System.Drawing.Size(30, 30)
        Me.ToolStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ts_Open, Me.ToolStripSeparator1, Me.ts_Save, Me.ToolStripSeparator2, Me.tsb_zalo, Me.ToolStripSeparator4, Me.tsb_facebook, Me.ToolStripSeparator6, Me.tsb_youtube, Me.ToolStripSeparator3, Me.tsb_web, Me.ToolStripSeparator8, Me.TS_sl_excel, Me.ToolStripSeparator5, Me.tsb_cad, Me.ToolStripSeparator7, Me.tsb_link_video})
        Me.ToolStrip1.Location = New System.Drawing.Point(0, 0)
        Me.ToolStrip1.Name = "ToolStrip1"
        Me.ToolStrip1.Size = New System.Drawing.Size(1012, 33)
        Me.ToolStrip1.TabIndex = 198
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
        Me.tsb_web.Size = New System.Drawing.Size(99, 30)
        Me.tsb_web.Text = "Web sxCAD"
        '
        'ToolStripSeparator8
        '
        Me.ToolStripSeparator8.Name = "ToolStripSeparator8"
        Me.ToolStripSeparator8.Size = New System.Drawing.Size(6, 33)
        '
        'TS_sl_excel
        '
        Me.TS_sl_excel.ForeColor = System.Drawing.Color.Black
        Me.TS_sl_excel.Image = CType(resources.GetObject("TS_sl_excel.Image"), System.Drawing.Image)
        Me.TS_sl_excel.Name = "TS_sl_excel"
        Me.TS_sl_excel.Size = New System.Drawing.Size(123, 30)
        Me.TS_sl_excel.Text = "Excel tính móng"
        '
        'ToolStripSeparator5
        '
        Me.ToolStripSeparator5.Name = "ToolStripSeparator5"
        Me.ToolStripSeparator5.Size = New System.Drawing.Size(6, 33)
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
        'lib_list
        '
        Me.lib_list.FormattingEnabled = True
        Me.lib_list.Location = New System.Drawing.Point(876, 101)
        Me.lib_list.Name = "lib_list"
        Me.lib_list.Size = New System.Drawing.Size(55, 147)
        Me.lib_list.TabIndex = 209
        '
        'bt_delete_All_file
        '
        Me.bt_delete_All_file.BackColor = System.Drawing.Color.FromArgb(CType(CType(33, Byte), Integer), CType(CType(40, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.bt_delete_All_file.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.bt_delete_All_file.ForeColor = System.Drawing.Color.White
        Me.bt_delete_All_file.Image = CType(resources.GetObject("bt_delete_All_file.Image"), System.Drawing.Image)
        Me.bt_delete_All_file.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.bt_delete_All_file.Location = New System.Drawing.Point(940, 220)
        Me.bt_delete_All_file.Name = "bt_delete_All_file"
        Me.bt_delete_All_file.Size = New System.Drawing.Size(63, 30)
        Me.bt_delete_All_file.TabIndex = 208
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
        Me.btn_edit_file.Location = New System.Drawing.Point(940, 140)
        Me.btn_edit_file.Name = "btn_edit_file"
        Me.btn_edit_file.Size = New System.Drawing.Size(63, 30)
        Me.btn_edit_file.TabIndex = 207
        Me.btn_edit_file.Text = "Sửa"
        Me.btn_edit_file.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.btn_edit_file.UseVisualStyleBackColor = False
        '
        'btn_xoa
        '
        Me.btn_xoa.BackColor = System.Drawing.Color.FromArgb(CType(CType(33, Byte), Integer), CType(CType(40, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.btn_xoa.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btn_xoa.ForeColor = System.Drawing.Color.White
        Me.btn_xoa.Image = My.Resources.Resources.delete
        Me.btn_xoa.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btn_xoa.Location = New System.Drawing.Point(940, 180)
        Me.btn_xoa.Name = "btn_xoa"
        Me.btn_xoa.Size = New System.Drawing.Size(63, 30)
        Me.btn_xoa.TabIndex = 202
        Me.btn_xoa.Text = "Xóa"
        Me.btn_xoa.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.btn_xoa.UseVisualStyleBackColor = False
        '
        'Label26
        '
        Me.Label26.AutoSize = True
        Me.Label26.Location = New System.Drawing.Point(873, 71)
        Me.Label26.Name = "Label26"
        Me.Label26.Size = New System.Drawing.Size(58, 13)
        Me.Label26.TabIndex = 199
        Me.Label26.Text = "Tên móng:"
        '
        'txtName_md
        '
        Me.txtName_md.Location = New System.Drawing.Point(940, 67)
        Me.txtName_md.Name = "txtName_md"
        Me.txtName_md.Size = New System.Drawing.Size(63, 20)
        Me.txtName_md.TabIndex = 201
        Me.txtName_md.Tag = "NOTSAVE"
        Me.txtName_md.Text = "MD1"
        '
        'btn_Them
        '
        Me.btn_Them.BackColor = System.Drawing.Color.FromArgb(CType(CType(33, Byte), Integer), CType(CType(40, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.btn_Them.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btn_Them.ForeColor = System.Drawing.Color.White
        Me.btn_Them.Image = CType(resources.GetObject("btn_Them.Image"), System.Drawing.Image)
        Me.btn_Them.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btn_Them.Location = New System.Drawing.Point(940, 100)
        Me.btn_Them.Name = "btn_Them"
        Me.btn_Them.Size = New System.Drawing.Size(63, 30)
        Me.btn_Them.TabIndex = 200
        Me.btn_Them.Text = "Thêm"
        Me.btn_Them.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.btn_Them.UseVisualStyleBackColor = False
        '
        'Button4
        '
        Me.Button4.BackColor = System.Drawing.Color.FromArgb(CType(CType(33, Byte), Integer), CType(CType(40, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.Button4.Cursor = System.Windows.Forms.Cursors.Hand
        Me.Button4.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Button4.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Button4.ForeColor = System.Drawing.Color.Red
        Me.Button4.Location = New System.Drawing.Point(905, 393)
        Me.Button4.Name = "Button4"
        Me.Button4.Size = New System.Drawing.Size(70, 53)
        Me.Button4.TabIndex = 211
        Me.Button4.Text = "Lấy khối lượng"
        Me.Button4.UseVisualStyleBackColor = False
        '
        'btn_XuatMatCat
        '
        Me.btn_XuatMatCat.BackColor = System.Drawing.Color.FromArgb(CType(CType(33, Byte), Integer), CType(CType(40, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.btn_XuatMatCat.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btn_XuatMatCat.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btn_XuatMatCat.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btn_XuatMatCat.ForeColor = System.Drawing.Color.Lime
        Me.btn_XuatMatCat.Image = My.Resources.Resources.dwg
        Me.btn_XuatMatCat.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btn_XuatMatCat.Location = New System.Drawing.Point(905, 466)
        Me.btn_XuatMatCat.Name = "btn_XuatMatCat"
        Me.btn_XuatMatCat.Size = New System.Drawing.Size(70, 53)
        Me.btn_XuatMatCat.TabIndex = 210
        Me.btn_XuatMatCat.Text = "Xuất bản vẽ"
        Me.btn_XuatMatCat.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.btn_XuatMatCat.UseVisualStyleBackColor = False
        '
        'STT
        '
        DataGridViewCellStyle1.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        Me.STT.DefaultCellStyle = DataGridViewCellStyle1
        Me.STT.HeaderText = "STT"
        Me.STT.MinimumWidth = 20
        Me.STT.Name = "STT"
        Me.STT.Width = 50
        '
        'Mahieu
        '
        Me.Mahieu.HeaderText = "Mã hiệu"
        Me.Mahieu.Name = "Mahieu"
        Me.Mahieu.Width = 60
        '
        'NoiDung
        '
        Me.NoiDung.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        DataGridViewCellStyle2.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        Me.NoiDung.DefaultCellStyle = DataGridViewCellStyle2
        Me.NoiDung.HeaderText = "Nội Dung"
        Me.NoiDung.MinimumWidth = 200
        Me.NoiDung.Name = "NoiDung"
        '
        'DonVi
        '
        DataGridViewCellStyle3.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        Me.DonVi.DefaultCellStyle = DataGridViewCellStyle3
        Me.DonVi.HeaderText = "Đơn vị"
        Me.DonVi.MinimumWidth = 8
        Me.DonVi.Name = "DonVi"
        Me.DonVi.Width = 50
        '
        'Cong
        '
        DataGridViewCellStyle4.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        Me.Cong.DefaultCellStyle = DataGridViewCellStyle4
        Me.Cong.HeaderText = "Cộng"
        Me.Cong.MinimumWidth = 8
        Me.Cong.Name = "Cong"
        Me.Cong.Width = 60
        '
        'dongia
        '
        DataGridViewCellStyle5.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        Me.dongia.DefaultCellStyle = DataGridViewCellStyle5
        Me.dongia.HeaderText = "Đơn giá"
        Me.dongia.Name = "dongia"
        Me.dongia.Width = 60
        '
        'thanhtien
        '
        DataGridViewCellStyle6.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        Me.thanhtien.DefaultCellStyle = DataGridViewCellStyle6
        Me.thanhtien.HeaderText = "Thành tiền"
        Me.thanhtien.Name = "thanhtien"
        Me.thanhtien.Width = 80
        '
        'ten
        '
        Me.ten.HeaderText = "Tên"
        Me.ten.Name = "ten"
        Me.ten.Width = 60
        '
        'sl
        '
        Me.sl.HeaderText = "Số lượng"
        Me.sl.Name = "sl"
        Me.sl.Width = 60
        '
        'Dai
        '
        Me.Dai.HeaderText = "Dài"
        Me.Dai.Name = "Dai"
        Me.Dai.Width = 60
        '
        'rong
        '
        Me.rong.HeaderText = "Rộng"
        Me.rong.Name = "rong"
        Me.rong.Width = 60
        '
        'cao
        '
        Me.cao.HeaderText = "Cao"
        Me.cao.Name = "cao"
        Me.cao.Width = 60
        '
        'Main_mong_doi
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.AutoSize = True
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(59, Byte), Integer), CType(CType(68, Byte), Integer), CType(CType(83, Byte), Integer))
        Me.ClientSize = New System.Drawing.Size(1012, 539)
        Me.Controls.Add(Me.Button4)
        Me.Controls.Add(Me.btn_XuatMatCat)
        Me.Controls.Add(Me.lib_list)
        Me.Controls.Add(Me.bt_delete_All_file)
        Me.Controls.Add(Me.btn_edit_file)
        Me.Controls.Add(Me.btn_xoa)
        Me.Controls.Add(Me.Label26)
        Me.Controls.Add(Me.txtName_md)
        Me.Controls.Add(Me.btn_Them)
        Me.Controls.Add(Me.ToolStrip1)
        Me.Controls.Add(Me.Button3)
        Me.Controls.Add(Me.TabControl1)
        Me.ForeColor = System.Drawing.Color.White
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.Fixed3D
        Me.Margin = New System.Windows.Forms.Padding(2)
        Me.Name = "Main_mong_doi"
        Me.Text = "sxCAD-Thiết kế móng đôi | www.foundation-design.example"
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox12.ResumeLayout(False)
        Me.GroupBox12.PerformLayout()
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox3.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.TabControl1.ResumeLayout(False)
        Me.TabPage1.ResumeLayout(False)
        Me.TabPage1.PerformLayout()
        Me.TabPage2.ResumeLayout(False)
        Me.TabPage2.PerformLayout()
        CType(Me.Data123, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ToolStrip1.ResumeLayout(False)
        Me.ToolStrip1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
