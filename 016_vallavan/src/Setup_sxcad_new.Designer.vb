<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Setup_sxcad_new
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Setup_sxcad_new))
        Me.GroupBox8 = New System.Windows.Forms.GroupBox()
        Me.TXT_LA_DUT = New System.Windows.Forms.TextBox()
        Me.TXT_LA_DIM = New System.Windows.Forms.TextBox()
        Me.TXT_LA_KHAC = New System.Windows.Forms.TextBox()
        Me.TXT_LA_TEXTMC = New System.Windows.Forms.TextBox()
        Me.TXT_LA_TIMTRUC = New System.Windows.Forms.TextBox()
        Me.TXT_LA_NETCAT = New System.Windows.Forms.TextBox()
        Me.TXT_LA_TEXT = New System.Windows.Forms.TextBox()
        Me.TXT_LA_THEPDAI = New System.Windows.Forms.TextBox()
        Me.TXT_LA_THEPCHINH = New System.Windows.Forms.TextBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.TXT_LA_BETONG = New System.Windows.Forms.TextBox()
        Me.Label59 = New System.Windows.Forms.Label()
        Me.pn_BT = New System.Windows.Forms.Panel()
        Me.pn_TRUC = New System.Windows.Forms.Panel()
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
        Me.btn_mac_dinh_md = New System.Windows.Forms.Button()
        Me.btn_DongY = New System.Windows.Forms.Button()
        Me.GroupBox7 = New System.Windows.Forms.GroupBox()
        Me.txt_baove_thep_mong = New System.Windows.Forms.TextBox()
        Me.Label20 = New System.Windows.Forms.Label()
        Me.txt_tyle_ChiTiet = New System.Windows.Forms.TextBox()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label39 = New System.Windows.Forms.Label()
        Me.txt_cao_luoi_truc = New System.Windows.Forms.TextBox()
        Me.Label34 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.txt_baove_thep = New System.Windows.Forms.TextBox()
        Me.txt_chu_shop_thep = New System.Windows.Forms.TextBox()
        Me.txt_ky_hieu_rai_thep = New System.Windows.Forms.TextBox()
        Me.txt_thep_chan_Cot = New System.Windows.Forms.TextBox()
        Me.Label36 = New System.Windows.Forms.Label()
        Me.Label38 = New System.Windows.Forms.Label()
        Me.Label35 = New System.Windows.Forms.Label()
        Me.txt_hatch_bt = New System.Windows.Forms.TextBox()
        Me.txt_kc2dim = New System.Windows.Forms.TextBox()
        Me.Label30 = New System.Windows.Forms.Label()
        Me.txt_Neo_thep = New System.Windows.Forms.TextBox()
        Me.Label37 = New System.Windows.Forms.Label()
        Me.txt_caochu = New System.Windows.Forms.TextBox()
        Me.rdb_text_manh = New System.Windows.Forms.RadioButton()
        Me.rdb_text_day = New System.Windows.Forms.RadioButton()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.TXT_LA_MELRONIA = New System.Windows.Forms.TextBox()
        Me.pn_MELRONIA = New System.Windows.Forms.Panel()
        Me.Label19 = New System.Windows.Forms.Label()
        Me.TXT_LA_DAM = New System.Windows.Forms.TextBox()
        Me.pn_DAM = New System.Windows.Forms.Panel()
        Me.Label18 = New System.Windows.Forms.Label()
        Me.TXT_LA_KT_KHAC = New System.Windows.Forms.TextBox()
        Me.TXT_LA_TRATNGOAI = New System.Windows.Forms.TextBox()
        Me.TXT_LA_TRAN = New System.Windows.Forms.TextBox()
        Me.TXT_LA_OP = New System.Windows.Forms.TextBox()
        Me.TXT_LA_LOTHUNG = New System.Windows.Forms.TextBox()
        Me.TXT_LA_SAN = New System.Windows.Forms.TextBox()
        Me.TXT_LA_COT = New System.Windows.Forms.TextBox()
        Me.TXT_LA_CUASO = New System.Windows.Forms.TextBox()
        Me.TXT_LA_CUADI = New System.Windows.Forms.TextBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.TXT_LA_TUONG = New System.Windows.Forms.TextBox()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.pn_TUONG = New System.Windows.Forms.Panel()
        Me.pn_LOTHUNG = New System.Windows.Forms.Panel()
        Me.pn_OP = New System.Windows.Forms.Panel()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.pn_CUADI = New System.Windows.Forms.Panel()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.pn_CUASO = New System.Windows.Forms.Panel()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.pn_KT_KHAC = New System.Windows.Forms.Panel()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.pn_COT = New System.Windows.Forms.Panel()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.pn_TRAN = New System.Windows.Forms.Panel()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.pn_SAN = New System.Windows.Forms.Panel()
        Me.Label14 = New System.Windows.Forms.Label()
        Me.pn_TRATNGOAI = New System.Windows.Forms.Panel()
        Me.Label15 = New System.Windows.Forms.Label()
        Me.Label16 = New System.Windows.Forms.Label()
        Me.Label17 = New System.Windows.Forms.Label()
        Me.TabControl1 = New System.Windows.Forms.TabControl()
        Me.TabPage1 = New System.Windows.Forms.TabPage()
        Me.TabPage2 = New System.Windows.Forms.TabPage()
        Me.lv_tenLenh = New System.Windows.Forms.ListView()
        Me.ColumnHeader5 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ColumnHeader6 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ColumnHeader7 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.MotaLenh = New System.Windows.Forms.TextBox()
        Me.Label27 = New System.Windows.Forms.Label()
        Me.Label28 = New System.Windows.Forms.Label()
        Me.bSuaLuu = New System.Windows.Forms.Button()
        Me.lenhTat = New System.Windows.Forms.TextBox()
        Me.GroupBox8.SuspendLayout()
        Me.GroupBox7.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.TabControl1.SuspendLayout()
        Me.TabPage1.SuspendLayout()
        Me.TabPage2.SuspendLayout()
        Me.SuspendLayout()
        '
        'GroupBox8
        '
        Me.GroupBox8.Controls.Add(Me.TXT_LA_DUT)
        Me.GroupBox8.Controls.Add(Me.TXT_LA_DIM)
        Me.GroupBox8.Controls.Add(Me.TXT_LA_KHAC)
        Me.GroupBox8.Controls.Add(Me.TXT_LA_TEXTMC)
        Me.GroupBox8.Controls.Add(Me.TXT_LA_TIMTRUC)
        Me.GroupBox8.Controls.Add(Me.TXT_LA_NETCAT)
        Me.GroupBox8.Controls.Add(Me.TXT_LA_TEXT)
        Me.GroupBox8.Controls.Add(Me.TXT_LA_THEPDAI)
        Me.GroupBox8.Controls.Add(Me.TXT_LA_THEPCHINH)
        Me.GroupBox8.Controls.Add(Me.Label4)
        Me.GroupBox8.Controls.Add(Me.TXT_LA_BETONG)
        Me.GroupBox8.Controls.Add(Me.Label59)
        Me.GroupBox8.Controls.Add(Me.pn_BT)
        Me.GroupBox8.Controls.Add(Me.pn_TRUC)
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
        Me.GroupBox8.Location = New System.Drawing.Point(5, 5)
        Me.GroupBox8.Margin = New System.Windows.Forms.Padding(2)
        Me.GroupBox8.Name = "GroupBox8"
        Me.GroupBox8.Padding = New System.Windows.Forms.Padding(2)
        Me.GroupBox8.Size = New System.Drawing.Size(379, 311)
        Me.GroupBox8.TabIndex = 107
        Me.GroupBox8.TabStop = False
        Me.GroupBox8.Text = "Thông tin Layer kết cấu"
        '
        'TXT_LA_DUT
        '
        Me.TXT_LA_DUT.Location = New System.Drawing.Point(246, 280)
        Me.TXT_LA_DUT.Name = "TXT_LA_DUT"
        Me.TXT_LA_DUT.Size = New System.Drawing.Size(116, 20)
        Me.TXT_LA_DUT.TabIndex = 128
        Me.TXT_LA_DUT.Text = "SXC_DUT"
        '
        'TXT_LA_DIM
        '
        Me.TXT_LA_DIM.Location = New System.Drawing.Point(246, 253)
        Me.TXT_LA_DIM.Name = "TXT_LA_DIM"
        Me.TXT_LA_DIM.Size = New System.Drawing.Size(116, 20)
        Me.TXT_LA_DIM.TabIndex = 127
        Me.TXT_LA_DIM.Text = "SXC_DIM"
        '
        'TXT_LA_KHAC
        '
        Me.TXT_LA_KHAC.Location = New System.Drawing.Point(246, 172)
        Me.TXT_LA_KHAC.Name = "TXT_LA_KHAC"
        Me.TXT_LA_KHAC.Size = New System.Drawing.Size(116, 20)
        Me.TXT_LA_KHAC.TabIndex = 126
        Me.TXT_LA_KHAC.Text = "SXC_KHAC"
        '
        'TXT_LA_TEXTMC
        '
        Me.TXT_LA_TEXTMC.Location = New System.Drawing.Point(246, 199)
        Me.TXT_LA_TEXTMC.Name = "TXT_LA_TEXTMC"
        Me.TXT_LA_TEXTMC.Size = New System.Drawing.Size(116, 20)
        Me.TXT_LA_TEXTMC.TabIndex = 125
        Me.TXT_LA_TEXTMC.Text = "SXC_TEXTMC"
        '
        'TXT_LA_TIMTRUC
        '
        Me.TXT_LA_TIMTRUC.Location = New System.Drawing.Point(246, 226)
        Me.TXT_LA_TIMTRUC.Name = "TXT_LA_TIMTRUC"
        Me.TXT_LA_TIMTRUC.Size = New System.Drawing.Size(116, 20)
        Me.TXT_LA_TIMTRUC.TabIndex = 124
        Me.TXT_LA_TIMTRUC.Text = "SXC_TIMTRUC"
        '
        'TXT_LA_NETCAT
        '
        Me.TXT_LA_NETCAT.Location = New System.Drawing.Point(246, 145)
        Me.TXT_LA_NETCAT.Name = "TXT_LA_NETCAT"
        Me.TXT_LA_NETCAT.Size = New System.Drawing.Size(116, 20)
        Me.TXT_LA_NETCAT.TabIndex = 123
        Me.TXT_LA_NETCAT.Text = "SXC_NETCAT"
        '
        'TXT_LA_TEXT
        '
        Me.TXT_LA_TEXT.Location = New System.Drawing.Point(246, 118)
        Me.TXT_LA_TEXT.Name = "TXT_LA_TEXT"
        Me.TXT_LA_TEXT.Size = New System.Drawing.Size(116, 20)
        Me.TXT_LA_TEXT.TabIndex = 122
        Me.TXT_LA_TEXT.Text = "SXC_TEXT"
        '
        'TXT_LA_THEPDAI
        '
        Me.TXT_LA_THEPDAI.Location = New System.Drawing.Point(246, 91)
        Me.TXT_LA_THEPDAI.Name = "TXT_LA_THEPDAI"
        Me.TXT_LA_THEPDAI.Size = New System.Drawing.Size(116, 20)
        Me.TXT_LA_THEPDAI.TabIndex = 121
        Me.TXT_LA_THEPDAI.Text = "SXC_THEPDAI"
        '
        'TXT_LA_THEPCHINH
        '
        Me.TXT_LA_THEPCHINH.Location = New System.Drawing.Point(246, 64)
        Me.TXT_LA_THEPCHINH.Name = "TXT_LA_THEPCHINH"
        Me.TXT_LA_THEPCHINH.Size = New System.Drawing.Size(116, 20)
        Me.TXT_LA_THEPCHINH.TabIndex = 120
        Me.TXT_LA_THEPCHINH.Text = "SXC_THEPCHINH"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label4.ForeColor = System.Drawing.Color.Yellow
        Me.Label4.Location = New System.Drawing.Point(243, 15)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(60, 13)
        Me.Label4.TabIndex = 119
        Me.Label4.Text = "Tên layer"
        '
        'TXT_LA_BETONG
        '
        Me.TXT_LA_BETONG.Location = New System.Drawing.Point(246, 37)
        Me.TXT_LA_BETONG.Name = "TXT_LA_BETONG"
        Me.TXT_LA_BETONG.Size = New System.Drawing.Size(116, 20)
        Me.TXT_LA_BETONG.TabIndex = 118
        Me.TXT_LA_BETONG.Text = "SXC_BETONG"
        '
        'Label59
        '
        Me.Label59.AutoSize = True
        Me.Label59.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label59.ForeColor = System.Drawing.Color.Yellow
        Me.Label59.Location = New System.Drawing.Point(165, 15)
        Me.Label59.Name = "Label59"
        Me.Label59.Size = New System.Drawing.Size(31, 13)
        Me.Label59.TabIndex = 29
        Me.Label59.Text = "Mầu"
        '
        'pn_BT
        '
        Me.pn_BT.BackColor = System.Drawing.Color.White
        Me.pn_BT.ForeColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(127, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.pn_BT.Location = New System.Drawing.Point(167, 37)
        Me.pn_BT.Name = "pn_BT"
        Me.pn_BT.Size = New System.Drawing.Size(52, 20)
        Me.pn_BT.TabIndex = 20
        '
        'pn_TRUC
        '
        Me.pn_TRUC.BackColor = System.Drawing.Color.FromArgb(CType(CType(91, Byte), Integer), CType(CType(91, Byte), Integer), CType(CType(91, Byte), Integer))
        Me.pn_TRUC.ForeColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(127, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.pn_TRUC.Location = New System.Drawing.Point(167, 227)
        Me.pn_TRUC.Name = "pn_TRUC"
        Me.pn_TRUC.Size = New System.Drawing.Size(52, 20)
        Me.pn_TRUC.TabIndex = 26
        '
        'pn_TEXT_MC
        '
        Me.pn_TEXT_MC.BackColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(191, Byte), Integer))
        Me.pn_TEXT_MC.ForeColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(127, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.pn_TEXT_MC.Location = New System.Drawing.Point(167, 200)
        Me.pn_TEXT_MC.Name = "pn_TEXT_MC"
        Me.pn_TEXT_MC.Size = New System.Drawing.Size(52, 20)
        Me.pn_TEXT_MC.TabIndex = 25
        '
        'Label45
        '
        Me.Label45.AutoSize = True
        Me.Label45.ForeColor = System.Drawing.Color.White
        Me.Label45.Location = New System.Drawing.Point(15, 41)
        Me.Label45.Name = "Label45"
        Me.Label45.Size = New System.Drawing.Size(117, 13)
        Me.Label45.TabIndex = 90
        Me.Label45.Text = "- Layer nét norlazo bê tông"
        '
        'pn_TC
        '
        Me.pn_TC.BackColor = System.Drawing.Color.Lime
        Me.pn_TC.ForeColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(127, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.pn_TC.Location = New System.Drawing.Point(167, 63)
        Me.pn_TC.Name = "pn_TC"
        Me.pn_TC.Size = New System.Drawing.Size(52, 20)
        Me.pn_TC.TabIndex = 24
        '
        'Label46
        '
        Me.Label46.AutoSize = True
        Me.Label46.ForeColor = System.Drawing.Color.White
        Me.Label46.Location = New System.Drawing.Point(14, 258)
        Me.Label46.Name = "Label46"
        Me.Label46.Size = New System.Drawing.Size(81, 13)
        Me.Label46.TabIndex = 91
        Me.Label46.Text = "- Layer text dim:"
        '
        'pn_TD
        '
        Me.pn_TD.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(127, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.pn_TD.ForeColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(127, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.pn_TD.Location = New System.Drawing.Point(167, 91)
        Me.pn_TD.Name = "pn_TD"
        Me.pn_TD.Size = New System.Drawing.Size(52, 20)
        Me.pn_TD.TabIndex = 23
        '
        'Label47
        '
        Me.Label47.AutoSize = True
        Me.Label47.ForeColor = System.Drawing.Color.White
        Me.Label47.Location = New System.Drawing.Point(14, 234)
        Me.Label47.Name = "Label47"
        Me.Label47.Size = New System.Drawing.Size(97, 13)
        Me.Label47.TabIndex = 99
        Me.Label47.Text = "- Layer nét tim trục:"
        '
        'pn_DUT
        '
        Me.pn_DUT.BackColor = System.Drawing.Color.FromArgb(CType(CType(91, Byte), Integer), CType(CType(91, Byte), Integer), CType(CType(91, Byte), Integer))
        Me.pn_DUT.ForeColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(127, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.pn_DUT.Location = New System.Drawing.Point(167, 280)
        Me.pn_DUT.Name = "pn_DUT"
        Me.pn_DUT.Size = New System.Drawing.Size(52, 20)
        Me.pn_DUT.TabIndex = 21
        '
        'Label48
        '
        Me.Label48.AutoSize = True
        Me.Label48.ForeColor = System.Drawing.Color.White
        Me.Label48.Location = New System.Drawing.Point(14, 285)
        Me.Label48.Name = "Label48"
        Me.Label48.Size = New System.Drawing.Size(79, 13)
        Me.Label48.TabIndex = 92
        Me.Label48.Text = "- Layer nét đứt:"
        '
        'pn_TEXT
        '
        Me.pn_TEXT.BackColor = System.Drawing.Color.FromArgb(CType(CType(191, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.pn_TEXT.ForeColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(127, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.pn_TEXT.Location = New System.Drawing.Point(167, 119)
        Me.pn_TEXT.Name = "pn_TEXT"
        Me.pn_TEXT.Size = New System.Drawing.Size(52, 20)
        Me.pn_TEXT.TabIndex = 22
        '
        'Label51
        '
        Me.Label51.AutoSize = True
        Me.Label51.ForeColor = System.Drawing.Color.White
        Me.Label51.Location = New System.Drawing.Point(14, 206)
        Me.Label51.Name = "Label51"
        Me.Label51.Size = New System.Drawing.Size(100, 13)
        Me.Label51.TabIndex = 98
        Me.Label51.Text = "- Layer text mặt cắt:"
        '
        'pn_KHAC
        '
        Me.pn_KHAC.BackColor = System.Drawing.Color.FromArgb(CType(CType(132, Byte), Integer), CType(CType(132, Byte), Integer), CType(CType(132, Byte), Integer))
        Me.pn_KHAC.ForeColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(127, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.pn_KHAC.Location = New System.Drawing.Point(167, 173)
        Me.pn_KHAC.Name = "pn_KHAC"
        Me.pn_KHAC.Size = New System.Drawing.Size(52, 20)
        Me.pn_KHAC.TabIndex = 21
        '
        'Label54
        '
        Me.Label54.AutoSize = True
        Me.Label54.ForeColor = System.Drawing.Color.White
        Me.Label54.Location = New System.Drawing.Point(14, 179)
        Me.Label54.Name = "Label54"
        Me.Label54.Size = New System.Drawing.Size(87, 13)
        Me.Label54.TabIndex = 93
        Me.Label54.Text = "- Layer nét khác:"
        '
        'pn_MC
        '
        Me.pn_MC.BackColor = System.Drawing.Color.Magenta
        Me.pn_MC.ForeColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(127, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.pn_MC.Location = New System.Drawing.Point(167, 145)
        Me.pn_MC.Name = "pn_MC"
        Me.pn_MC.Size = New System.Drawing.Size(52, 20)
        Me.pn_MC.TabIndex = 21
        '
        'Label55
        '
        Me.Label55.AutoSize = True
        Me.Label55.ForeColor = System.Drawing.Color.White
        Me.Label55.Location = New System.Drawing.Point(14, 124)
        Me.Label55.Name = "Label55"
        Me.Label55.Size = New System.Drawing.Size(62, 13)
        Me.Label55.TabIndex = 97
        Me.Label55.Text = "- Layer text:"
        '
        'pn_DIM
        '
        Me.pn_DIM.BackColor = System.Drawing.Color.FromArgb(CType(CType(132, Byte), Integer), CType(CType(132, Byte), Integer), CType(CType(132, Byte), Integer))
        Me.pn_DIM.ForeColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(127, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.pn_DIM.Location = New System.Drawing.Point(167, 253)
        Me.pn_DIM.Name = "pn_DIM"
        Me.pn_DIM.Size = New System.Drawing.Size(52, 20)
        Me.pn_DIM.TabIndex = 23
        '
        'Label56
        '
        Me.Label56.AutoSize = True
        Me.Label56.ForeColor = System.Drawing.Color.White
        Me.Label56.Location = New System.Drawing.Point(14, 151)
        Me.Label56.Name = "Label56"
        Me.Label56.Size = New System.Drawing.Size(78, 13)
        Me.Label56.TabIndex = 94
        Me.Label56.Text = "- Layer nét cắt:"
        '
        'Label57
        '
        Me.Label57.AutoSize = True
        Me.Label57.ForeColor = System.Drawing.Color.White
        Me.Label57.Location = New System.Drawing.Point(14, 96)
        Me.Label57.Name = "Label57"
        Me.Label57.Size = New System.Drawing.Size(102, 13)
        Me.Label57.TabIndex = 96
        Me.Label57.Text = "- Layer nét thép đai:"
        '
        'Label58
        '
        Me.Label58.AutoSize = True
        Me.Label58.ForeColor = System.Drawing.Color.White
        Me.Label58.Location = New System.Drawing.Point(14, 68)
        Me.Label58.Name = "Label58"
        Me.Label58.Size = New System.Drawing.Size(115, 13)
        Me.Label58.TabIndex = 95
        Me.Label58.Text = "- Layer nét thép chính:"
        '
        'btn_mac_dinh_md
        '
        Me.btn_mac_dinh_md.BackColor = System.Drawing.Color.FromArgb(CType(CType(33, Byte), Integer), CType(CType(40, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.btn_mac_dinh_md.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btn_mac_dinh_md.ForeColor = System.Drawing.Color.White
        Me.btn_mac_dinh_md.Image = CType(resources.GetObject("btn_mac_dinh_md.Image"), System.Drawing.Image)
        Me.btn_mac_dinh_md.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btn_mac_dinh_md.Location = New System.Drawing.Point(453, 582)
        Me.btn_mac_dinh_md.Name = "btn_mac_dinh_md"
        Me.btn_mac_dinh_md.Size = New System.Drawing.Size(114, 40)
        Me.btn_mac_dinh_md.TabIndex = 106
        Me.btn_mac_dinh_md.Text = "     Mặc định"
        Me.btn_mac_dinh_md.UseVisualStyleBackColor = False
        '
        'btn_DongY
        '
        Me.btn_DongY.BackColor = System.Drawing.Color.FromArgb(CType(CType(33, Byte), Integer), CType(CType(40, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.btn_DongY.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btn_DongY.ForeColor = System.Drawing.Color.White
        Me.btn_DongY.Image = CType(resources.GetObject("btn_DongY.Image"), System.Drawing.Image)
        Me.btn_DongY.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btn_DongY.Location = New System.Drawing.Point(453, 650)
        Me.btn_DongY.Name = "btn_DongY"
        Me.btn_DongY.Size = New System.Drawing.Size(114, 40)
        Me.btn_DongY.TabIndex = 105
        Me.btn_DongY.Text = "Đồng ý"
        Me.btn_DongY.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.btn_DongY.UseVisualStyleBackColor = False
        '
        'GroupBox7
        '
        Me.GroupBox7.Controls.Add(Me.txt_baove_thep_mong)
        Me.GroupBox7.Controls.Add(Me.Label20)
        Me.GroupBox7.Controls.Add(Me.txt_tyle_ChiTiet)
        Me.GroupBox7.Controls.Add(Me.Label6)
        Me.GroupBox7.Controls.Add(Me.Label5)
        Me.GroupBox7.Controls.Add(Me.Label2)
        Me.GroupBox7.Controls.Add(Me.Label39)
        Me.GroupBox7.Controls.Add(Me.txt_cao_luoi_truc)
        Me.GroupBox7.Controls.Add(Me.Label34)
        Me.GroupBox7.Controls.Add(Me.Label1)
        Me.GroupBox7.Controls.Add(Me.txt_baove_thep)
        Me.GroupBox7.Controls.Add(Me.txt_chu_shop_thep)
        Me.GroupBox7.Controls.Add(Me.txt_ky_hieu_rai_thep)
        Me.GroupBox7.Controls.Add(Me.txt_thep_chan_Cot)
        Me.GroupBox7.Controls.Add(Me.Label36)
        Me.GroupBox7.Controls.Add(Me.Label38)
        Me.GroupBox7.Controls.Add(Me.Label35)
        Me.GroupBox7.Controls.Add(Me.txt_hatch_bt)
        Me.GroupBox7.Controls.Add(Me.txt_kc2dim)
        Me.GroupBox7.Controls.Add(Me.Label30)
        Me.GroupBox7.Controls.Add(Me.txt_Neo_thep)
        Me.GroupBox7.Controls.Add(Me.Label37)
        Me.GroupBox7.Controls.Add(Me.txt_caochu)
        Me.GroupBox7.ForeColor = System.Drawing.Color.White
        Me.GroupBox7.Location = New System.Drawing.Point(399, 5)
        Me.GroupBox7.Margin = New System.Windows.Forms.Padding(2)
        Me.GroupBox7.Name = "GroupBox7"
        Me.GroupBox7.Padding = New System.Windows.Forms.Padding(2)
        Me.GroupBox7.Size = New System.Drawing.Size(243, 311)
        Me.GroupBox7.TabIndex = 104
        Me.GroupBox7.TabStop = False
        Me.GroupBox7.Text = "Thông tin khác"
        '
        'txt_baove_thep_mong
        '
        Me.txt_baove_thep_mong.Location = New System.Drawing.Point(174, 173)
        Me.txt_baove_thep_mong.Name = "txt_baove_thep_mong"
        Me.txt_baove_thep_mong.Size = New System.Drawing.Size(50, 20)
        Me.txt_baove_thep_mong.TabIndex = 116
        Me.txt_baove_thep_mong.Text = "50"
        '
        'Label20
        '
        Me.Label20.AutoSize = True
        Me.Label20.Location = New System.Drawing.Point(16, 176)
        Me.Label20.Name = "Label20"
        Me.Label20.Size = New System.Drawing.Size(127, 13)
        Me.Label20.TabIndex = 117
        Me.Label20.Text = "- Lớp bảo vệ thép Móng :"
        '
        'txt_tyle_ChiTiet
        '
        Me.txt_tyle_ChiTiet.Location = New System.Drawing.Point(174, 17)
        Me.txt_tyle_ChiTiet.Name = "txt_tyle_ChiTiet"
        Me.txt_tyle_ChiTiet.Size = New System.Drawing.Size(50, 20)
        Me.txt_tyle_ChiTiet.TabIndex = 115
        Me.txt_tyle_ChiTiet.Text = "25"
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label6.Location = New System.Drawing.Point(148, 20)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(20, 13)
        Me.Label6.TabIndex = 114
        Me.Label6.Text = "1/"
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(16, 20)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(39, 13)
        Me.Label5.TabIndex = 113
        Me.Label5.Text = "- Tỷ lệ:"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(16, 124)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(141, 13)
        Me.Label2.TabIndex = 108
        Me.Label2.Text = "- Chiều cao chữ MB lưới trục"
        '
        'Label39
        '
        Me.Label39.AutoSize = True
        Me.Label39.Location = New System.Drawing.Point(16, 281)
        Me.Label39.Name = "Label39"
        Me.Label39.Size = New System.Drawing.Size(131, 13)
        Me.Label39.TabIndex = 101
        Me.Label39.Text = "- Ký hiệu khoảng rải thép :"
        '
        'txt_cao_luoi_truc
        '
        Me.txt_cao_luoi_truc.Location = New System.Drawing.Point(174, 121)
        Me.txt_cao_luoi_truc.Name = "txt_cao_luoi_truc"
        Me.txt_cao_luoi_truc.Size = New System.Drawing.Size(50, 20)
        Me.txt_cao_luoi_truc.TabIndex = 107
        Me.txt_cao_luoi_truc.Text = "300"
        '
        'Label34
        '
        Me.Label34.AutoSize = True
        Me.Label34.Location = New System.Drawing.Point(16, 229)
        Me.Label34.Name = "Label34"
        Me.Label34.Size = New System.Drawing.Size(77, 13)
        Me.Label34.TabIndex = 57
        Me.Label34.Text = "- Neo thép (D):"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(16, 98)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(111, 13)
        Me.Label1.TabIndex = 106
        Me.Label1.Text = "- Chiều cao chữ shop:"
        '
        'txt_baove_thep
        '
        Me.txt_baove_thep.Location = New System.Drawing.Point(174, 147)
        Me.txt_baove_thep.Name = "txt_baove_thep"
        Me.txt_baove_thep.Size = New System.Drawing.Size(50, 20)
        Me.txt_baove_thep.TabIndex = 54
        Me.txt_baove_thep.Text = "25"
        '
        'txt_chu_shop_thep
        '
        Me.txt_chu_shop_thep.Location = New System.Drawing.Point(174, 95)
        Me.txt_chu_shop_thep.Name = "txt_chu_shop_thep"
        Me.txt_chu_shop_thep.Size = New System.Drawing.Size(50, 20)
        Me.txt_chu_shop_thep.TabIndex = 105
        Me.txt_chu_shop_thep.Text = "200"
        '
        'txt_ky_hieu_rai_thep
        '
        Me.txt_ky_hieu_rai_thep.Location = New System.Drawing.Point(174, 278)
        Me.txt_ky_hieu_rai_thep.Name = "txt_ky_hieu_rai_thep"
        Me.txt_ky_hieu_rai_thep.Size = New System.Drawing.Size(50, 20)
        Me.txt_ky_hieu_rai_thep.TabIndex = 100
        Me.txt_ky_hieu_rai_thep.Text = "a"
        '
        'txt_thep_chan_Cot
        '
        Me.txt_thep_chan_Cot.Location = New System.Drawing.Point(174, 252)
        Me.txt_thep_chan_Cot.Name = "txt_thep_chan_Cot"
        Me.txt_thep_chan_Cot.Size = New System.Drawing.Size(50, 20)
        Me.txt_thep_chan_Cot.TabIndex = 55
        Me.txt_thep_chan_Cot.Text = "300"
        '
        'Label36
        '
        Me.Label36.AutoSize = True
        Me.Label36.Location = New System.Drawing.Point(16, 150)
        Me.Label36.Name = "Label36"
        Me.Label36.Size = New System.Drawing.Size(97, 13)
        Me.Label36.TabIndex = 59
        Me.Label36.Text = "- Lớp bảo vệ thép :"
        '
        'Label38
        '
        Me.Label38.AutoSize = True
        Me.Label38.Location = New System.Drawing.Point(16, 72)
        Me.Label38.Name = "Label38"
        Me.Label38.Size = New System.Drawing.Size(136, 13)
        Me.Label38.TabIndex = 75
        Me.Label38.Text = "- Khoảng cách giữa 2 Dim :"
        '
        'Label35
        '
        Me.Label35.AutoSize = True
        Me.Label35.Location = New System.Drawing.Point(16, 255)
        Me.Label35.Name = "Label35"
        Me.Label35.Size = New System.Drawing.Size(104, 13)
        Me.Label35.TabIndex = 58
        Me.Label35.Text = "- Dài thép chân cột :"
        '
        'txt_hatch_bt
        '
        Me.txt_hatch_bt.Location = New System.Drawing.Point(174, 200)
        Me.txt_hatch_bt.Name = "txt_hatch_bt"
        Me.txt_hatch_bt.Size = New System.Drawing.Size(50, 20)
        Me.txt_hatch_bt.TabIndex = 56
        Me.txt_hatch_bt.Text = "50"
        '
        'txt_kc2dim
        '
        Me.txt_kc2dim.Location = New System.Drawing.Point(174, 69)
        Me.txt_kc2dim.Name = "txt_kc2dim"
        Me.txt_kc2dim.Size = New System.Drawing.Size(50, 20)
        Me.txt_kc2dim.TabIndex = 74
        Me.txt_kc2dim.Text = "150"
        '
        'Label30
        '
        Me.Label30.AutoSize = True
        Me.Label30.Location = New System.Drawing.Point(16, 203)
        Me.Label30.Name = "Label30"
        Me.Label30.Size = New System.Drawing.Size(111, 13)
        Me.Label30.TabIndex = 60
        Me.Label30.Text = "- Tỷ lệ hatch bê tông :"
        '
        'txt_Neo_thep
        '
        Me.txt_Neo_thep.Location = New System.Drawing.Point(174, 226)
        Me.txt_Neo_thep.Name = "txt_Neo_thep"
        Me.txt_Neo_thep.Size = New System.Drawing.Size(50, 20)
        Me.txt_Neo_thep.TabIndex = 53
        Me.txt_Neo_thep.Text = "30"
        '
        'Label37
        '
        Me.Label37.AutoSize = True
        Me.Label37.Location = New System.Drawing.Point(16, 46)
        Me.Label37.Name = "Label37"
        Me.Label37.Size = New System.Drawing.Size(123, 13)
        Me.Label37.TabIndex = 73
        Me.Label37.Text = "- Chiều cao TEXT / DIM"
        '
        'txt_caochu
        '
        Me.txt_caochu.Location = New System.Drawing.Point(174, 43)
        Me.txt_caochu.Name = "txt_caochu"
        Me.txt_caochu.Size = New System.Drawing.Size(50, 20)
        Me.txt_caochu.TabIndex = 72
        Me.txt_caochu.Text = "70"
        '
        'rdb_text_manh
        '
        Me.rdb_text_manh.AutoSize = True
        Me.rdb_text_manh.ForeColor = System.Drawing.Color.White
        Me.rdb_text_manh.Location = New System.Drawing.Point(453, 501)
        Me.rdb_text_manh.Name = "rdb_text_manh"
        Me.rdb_text_manh.Size = New System.Drawing.Size(118, 17)
        Me.rdb_text_manh.TabIndex = 108
        Me.rdb_text_manh.Text = "Sử dụng Text mảnh"
        Me.rdb_text_manh.UseVisualStyleBackColor = True
        '
        'rdb_text_day
        '
        Me.rdb_text_day.AutoSize = True
        Me.rdb_text_day.Checked = True
        Me.rdb_text_day.ForeColor = System.Drawing.Color.White
        Me.rdb_text_day.Location = New System.Drawing.Point(453, 536)
        Me.rdb_text_day.Name = "rdb_text_day"
        Me.rdb_text_day.Size = New System.Drawing.Size(109, 17)
        Me.rdb_text_day.TabIndex = 109
        Me.rdb_text_day.TabStop = True
        Me.rdb_text_day.Text = "Sử dụng Text dày"
        Me.rdb_text_day.UseVisualStyleBackColor = True
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.TXT_LA_MELRONIA)
        Me.GroupBox1.Controls.Add(Me.pn_MELRONIA)
        Me.GroupBox1.Controls.Add(Me.Label19)
        Me.GroupBox1.Controls.Add(Me.TXT_LA_DAM)
        Me.GroupBox1.Controls.Add(Me.pn_DAM)
        Me.GroupBox1.Controls.Add(Me.Label18)
        Me.GroupBox1.Controls.Add(Me.TXT_LA_KT_KHAC)
        Me.GroupBox1.Controls.Add(Me.TXT_LA_TRATNGOAI)
        Me.GroupBox1.Controls.Add(Me.TXT_LA_TRAN)
        Me.GroupBox1.Controls.Add(Me.TXT_LA_OP)
        Me.GroupBox1.Controls.Add(Me.TXT_LA_LOTHUNG)
        Me.GroupBox1.Controls.Add(Me.TXT_LA_SAN)
        Me.GroupBox1.Controls.Add(Me.TXT_LA_COT)
        Me.GroupBox1.Controls.Add(Me.TXT_LA_CUASO)
        Me.GroupBox1.Controls.Add(Me.TXT_LA_CUADI)
        Me.GroupBox1.Controls.Add(Me.Label3)
        Me.GroupBox1.Controls.Add(Me.TXT_LA_TUONG)
        Me.GroupBox1.Controls.Add(Me.Label7)
        Me.GroupBox1.Controls.Add(Me.pn_TUONG)
        Me.GroupBox1.Controls.Add(Me.pn_LOTHUNG)
        Me.GroupBox1.Controls.Add(Me.pn_OP)
        Me.GroupBox1.Controls.Add(Me.Label8)
        Me.GroupBox1.Controls.Add(Me.pn_CUADI)
        Me.GroupBox1.Controls.Add(Me.Label9)
        Me.GroupBox1.Controls.Add(Me.pn_CUASO)
        Me.GroupBox1.Controls.Add(Me.Label10)
        Me.GroupBox1.Controls.Add(Me.pn_KT_KHAC)
        Me.GroupBox1.Controls.Add(Me.Label11)
        Me.GroupBox1.Controls.Add(Me.pn_COT)
        Me.GroupBox1.Controls.Add(Me.Label12)
        Me.GroupBox1.Controls.Add(Me.pn_TRAN)
        Me.GroupBox1.Controls.Add(Me.Label13)
        Me.GroupBox1.Controls.Add(Me.pn_SAN)
        Me.GroupBox1.Controls.Add(Me.Label14)
        Me.GroupBox1.Controls.Add(Me.pn_TRATNGOAI)
        Me.GroupBox1.Controls.Add(Me.Label15)
        Me.GroupBox1.Controls.Add(Me.Label16)
        Me.GroupBox1.Controls.Add(Me.Label17)
        Me.GroupBox1.ForeColor = System.Drawing.Color.White
        Me.GroupBox1.Location = New System.Drawing.Point(5, 321)
        Me.GroupBox1.Margin = New System.Windows.Forms.Padding(2)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Padding = New System.Windows.Forms.Padding(2)
        Me.GroupBox1.Size = New System.Drawing.Size(379, 369)
        Me.GroupBox1.TabIndex = 110
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Thông tin Layer khối lượng"
        '
        'TXT_LA_MELRONIA
        '
        Me.TXT_LA_MELRONIA.Location = New System.Drawing.Point(246, 333)
        Me.TXT_LA_MELRONIA.Name = "TXT_LA_MELRONIA"
        Me.TXT_LA_MELRONIA.Size = New System.Drawing.Size(116, 20)
        Me.TXT_LA_MELRONIA.TabIndex = 134
        Me.TXT_LA_MELRONIA.Text = "SXC.MELRONIA"
        '
        'pn_MELRONIA
        '
        Me.pn_MELRONIA.BackColor = System.Drawing.Color.FromArgb(CType(CType(91, Byte), Integer), CType(CType(91, Byte), Integer), CType(CType(91, Byte), Integer))
        Me.pn_MELRONIA.ForeColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(127, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.pn_MELRONIA.Location = New System.Drawing.Point(167, 333)
        Me.pn_MELRONIA.Name = "pn_MELRONIA"
        Me.pn_MELRONIA.Size = New System.Drawing.Size(52, 20)
        Me.pn_MELRONIA.TabIndex = 132
        '
        'Label19
        '
        Me.Label19.AutoSize = True
        Me.Label19.ForeColor = System.Drawing.Color.White
        Me.Label19.Location = New System.Drawing.Point(14, 337)
        Me.Label19.Name = "Label19"
        Me.Label19.Size = New System.Drawing.Size(77, 13)
        Me.Label19.TabIndex = 133
        Me.Label19.Text = "- Layer lanh tô:"
        '
        'TXT_LA_DAM
        '
        Me.TXT_LA_DAM.Location = New System.Drawing.Point(246, 306)
        Me.TXT_LA_DAM.Name = "TXT_LA_DAM"
        Me.TXT_LA_DAM.Size = New System.Drawing.Size(116, 20)
        Me.TXT_LA_DAM.TabIndex = 131
        Me.TXT_LA_DAM.Text = "SXC.DAM"
        '
        'pn_DAM
        '
        Me.pn_DAM.BackColor = System.Drawing.Color.FromArgb(CType(CType(91, Byte), Integer), CType(CType(91, Byte), Integer), CType(CType(91, Byte), Integer))
        Me.pn_DAM.ForeColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(127, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.pn_DAM.Location = New System.Drawing.Point(167, 306)
        Me.pn_DAM.Name = "pn_DAM"
        Me.pn_DAM.Size = New System.Drawing.Size(52, 20)
        Me.pn_DAM.TabIndex = 129
        '
        'Label18
        '
        Me.Label18.AutoSize = True
        Me.Label18.ForeColor = System.Drawing.Color.White
        Me.Label18.Location = New System.Drawing.Point(14, 310)
        Me.Label18.Name = "Label18"
        Me.Label18.Size = New System.Drawing.Size(104, 13)
        Me.Label18.TabIndex = 130
        Me.Label18.Text = "- Layer dầm bê tông:"
        '
        'TXT_LA_KT_KHAC
        '
        Me.TXT_LA_KT_KHAC.Location = New System.Drawing.Point(246, 279)
        Me.TXT_LA_KT_KHAC.Name = "TXT_LA_KT_KHAC"
        Me.TXT_LA_KT_KHAC.Size = New System.Drawing.Size(116, 20)
        Me.TXT_LA_KT_KHAC.TabIndex = 128
        Me.TXT_LA_KT_KHAC.Text = "SXC.KHAC"
        '
        'TXT_LA_TRATNGOAI
        '
        Me.TXT_LA_TRATNGOAI.Location = New System.Drawing.Point(246, 252)
        Me.TXT_LA_TRATNGOAI.Name = "TXT_LA_TRATNGOAI"
        Me.TXT_LA_TRATNGOAI.Size = New System.Drawing.Size(116, 20)
        Me.TXT_LA_TRATNGOAI.TabIndex = 127
        Me.TXT_LA_TRATNGOAI.Text = "SXC.TRAT.NGOAI"
        '
        'TXT_LA_TRAN
        '
        Me.TXT_LA_TRAN.Location = New System.Drawing.Point(246, 171)
        Me.TXT_LA_TRAN.Name = "TXT_LA_TRAN"
        Me.TXT_LA_TRAN.Size = New System.Drawing.Size(116, 20)
        Me.TXT_LA_TRAN.TabIndex = 126
        Me.TXT_LA_TRAN.Text = "SXC.TRAN"
        '
        'TXT_LA_OP
        '
        Me.TXT_LA_OP.Location = New System.Drawing.Point(246, 198)
        Me.TXT_LA_OP.Name = "TXT_LA_OP"
        Me.TXT_LA_OP.Size = New System.Drawing.Size(116, 20)
        Me.TXT_LA_OP.TabIndex = 125
        Me.TXT_LA_OP.Text = "SXC.OP"
        '
        'TXT_LA_LOTHUNG
        '
        Me.TXT_LA_LOTHUNG.Location = New System.Drawing.Point(246, 225)
        Me.TXT_LA_LOTHUNG.Name = "TXT_LA_LOTHUNG"
        Me.TXT_LA_LOTHUNG.Size = New System.Drawing.Size(116, 20)
        Me.TXT_LA_LOTHUNG.TabIndex = 124
        Me.TXT_LA_LOTHUNG.Text = "SXC.LOTHUNG"
        '
        'TXT_LA_SAN
        '
        Me.TXT_LA_SAN.Location = New System.Drawing.Point(246, 144)
        Me.TXT_LA_SAN.Name = "TXT_LA_SAN"
        Me.TXT_LA_SAN.Size = New System.Drawing.Size(116, 20)
        Me.TXT_LA_SAN.TabIndex = 123
        Me.TXT_LA_SAN.Text = "SXC.SAN"
        '
        'TXT_LA_COT
        '
        Me.TXT_LA_COT.Location = New System.Drawing.Point(246, 117)
        Me.TXT_LA_COT.Name = "TXT_LA_COT"
        Me.TXT_LA_COT.Size = New System.Drawing.Size(116, 20)
        Me.TXT_LA_COT.TabIndex = 122
        Me.TXT_LA_COT.Text = "SXC.COT"
        '
        'TXT_LA_CUASO
        '
        Me.TXT_LA_CUASO.Location = New System.Drawing.Point(246, 90)
        Me.TXT_LA_CUASO.Name = "TXT_LA_CUASO"
        Me.TXT_LA_CUASO.Size = New System.Drawing.Size(116, 20)
        Me.TXT_LA_CUASO.TabIndex = 121
        Me.TXT_LA_CUASO.Text = "SXC.CUA.SO"
        '
        'TXT_LA_CUADI
        '
        Me.TXT_LA_CUADI.Location = New System.Drawing.Point(246, 63)
        Me.TXT_LA_CUADI.Name = "TXT_LA_CUADI"
        Me.TXT_LA_CUADI.Size = New System.Drawing.Size(116, 20)
        Me.TXT_LA_CUADI.TabIndex = 120
        Me.TXT_LA_CUADI.Text = "SXC.CUA.DI"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3.ForeColor = System.Drawing.Color.Yellow
        Me.Label3.Location = New System.Drawing.Point(243, 14)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(60, 13)
        Me.Label3.TabIndex = 119
        Me.Label3.Text = "Tên layer"
        '
        'TXT_LA_TUONG
        '
        Me.TXT_LA_TUONG.Location = New System.Drawing.Point(246, 36)
        Me.TXT_LA_TUONG.Name = "TXT_LA_TUONG"
        Me.TXT_LA_TUONG.Size = New System.Drawing.Size(116, 20)
        Me.TXT_LA_TUONG.TabIndex = 118
        Me.TXT_LA_TUONG.Text = "SXC.TUONG"
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label7.ForeColor = System.Drawing.Color.Yellow
        Me.Label7.Location = New System.Drawing.Point(165, 14)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(31, 13)
        Me.Label7.TabIndex = 29
        Me.Label7.Text = "Mầu"
        '
        'pn_TUONG
        '
        Me.pn_TUONG.BackColor = System.Drawing.Color.White
        Me.pn_TUONG.ForeColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(127, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.pn_TUONG.Location = New System.Drawing.Point(167, 36)
        Me.pn_TUONG.Name = "pn_TUONG"
        Me.pn_TUONG.Size = New System.Drawing.Size(52, 20)
        Me.pn_TUONG.TabIndex = 20
        '
        'pn_LOTHUNG
        '
        Me.pn_LOTHUNG.BackColor = System.Drawing.Color.FromArgb(CType(CType(91, Byte), Integer), CType(CType(91, Byte), Integer), CType(CType(91, Byte), Integer))
        Me.pn_LOTHUNG.ForeColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(127, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.pn_LOTHUNG.Location = New System.Drawing.Point(167, 225)
        Me.pn_LOTHUNG.Name = "pn_LOTHUNG"
        Me.pn_LOTHUNG.Size = New System.Drawing.Size(52, 20)
        Me.pn_LOTHUNG.TabIndex = 26
        '
        'pn_OP
        '
        Me.pn_OP.BackColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(191, Byte), Integer))
        Me.pn_OP.ForeColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(127, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.pn_OP.Location = New System.Drawing.Point(167, 198)
        Me.pn_OP.Name = "pn_OP"
        Me.pn_OP.Size = New System.Drawing.Size(52, 20)
        Me.pn_OP.TabIndex = 25
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.ForeColor = System.Drawing.Color.White
        Me.Label8.Location = New System.Drawing.Point(15, 40)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(69, 13)
        Me.Label8.TabIndex = 90
        Me.Label8.Text = "- Layer tường"
        '
        'pn_CUADI
        '
        Me.pn_CUADI.BackColor = System.Drawing.Color.Lime
        Me.pn_CUADI.ForeColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(127, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.pn_CUADI.Location = New System.Drawing.Point(167, 63)
        Me.pn_CUADI.Name = "pn_CUADI"
        Me.pn_CUADI.Size = New System.Drawing.Size(52, 20)
        Me.pn_CUADI.TabIndex = 24
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.ForeColor = System.Drawing.Color.White
        Me.Label9.Location = New System.Drawing.Point(14, 256)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(89, 13)
        Me.Label9.TabIndex = 91
        Me.Label9.Text = "- Layer trát ngoài:"
        '
        'pn_CUASO
        '
        Me.pn_CUASO.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(127, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.pn_CUASO.ForeColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(127, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.pn_CUASO.Location = New System.Drawing.Point(167, 90)
        Me.pn_CUASO.Name = "pn_CUASO"
        Me.pn_CUASO.Size = New System.Drawing.Size(52, 20)
        Me.pn_CUASO.TabIndex = 23
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.ForeColor = System.Drawing.Color.White
        Me.Label10.Location = New System.Drawing.Point(14, 229)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(87, 13)
        Me.Label10.TabIndex = 99
        Me.Label10.Text = "- Layer Lỗ thủng:"
        '
        'pn_KT_KHAC
        '
        Me.pn_KT_KHAC.BackColor = System.Drawing.Color.FromArgb(CType(CType(91, Byte), Integer), CType(CType(91, Byte), Integer), CType(CType(91, Byte), Integer))
        Me.pn_KT_KHAC.ForeColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(127, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.pn_KT_KHAC.Location = New System.Drawing.Point(167, 279)
        Me.pn_KT_KHAC.Name = "pn_KT_KHAC"
        Me.pn_KT_KHAC.Size = New System.Drawing.Size(52, 20)
        Me.pn_KT_KHAC.TabIndex = 21
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.ForeColor = System.Drawing.Color.White
        Me.Label11.Location = New System.Drawing.Point(14, 283)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(113, 13)
        Me.Label11.TabIndex = 92
        Me.Label11.Text = "- Layer kiến trúc khác:"
        '
        'pn_COT
        '
        Me.pn_COT.BackColor = System.Drawing.Color.FromArgb(CType(CType(191, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.pn_COT.ForeColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(127, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.pn_COT.Location = New System.Drawing.Point(167, 117)
        Me.pn_COT.Name = "pn_COT"
        Me.pn_COT.Size = New System.Drawing.Size(52, 20)
        Me.pn_COT.TabIndex = 22
        '
        'Label12
        '
        Me.Label12.AutoSize = True
        Me.Label12.ForeColor = System.Drawing.Color.White
        Me.Label12.Location = New System.Drawing.Point(14, 202)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(57, 13)
        Me.Label12.TabIndex = 98
        Me.Label12.Text = "- Layer ốp:"
        '
        'pn_TRAN
        '
        Me.pn_TRAN.BackColor = System.Drawing.Color.FromArgb(CType(CType(132, Byte), Integer), CType(CType(132, Byte), Integer), CType(CType(132, Byte), Integer))
        Me.pn_TRAN.ForeColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(127, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.pn_TRAN.Location = New System.Drawing.Point(167, 171)
        Me.pn_TRAN.Name = "pn_TRAN"
        Me.pn_TRAN.Size = New System.Drawing.Size(52, 20)
        Me.pn_TRAN.TabIndex = 21
        '
        'Label13
        '
        Me.Label13.AutoSize = True
        Me.Label13.ForeColor = System.Drawing.Color.White
        Me.Label13.Location = New System.Drawing.Point(14, 175)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(63, 13)
        Me.Label13.TabIndex = 93
        Me.Label13.Text = "- Layer trần:"
        '
        'pn_SAN
        '
        Me.pn_SAN.BackColor = System.Drawing.Color.Magenta
        Me.pn_SAN.ForeColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(127, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.pn_SAN.Location = New System.Drawing.Point(167, 144)
        Me.pn_SAN.Name = "pn_SAN"
        Me.pn_SAN.Size = New System.Drawing.Size(52, 20)
        Me.pn_SAN.TabIndex = 21
        '
        'Label14
        '
        Me.Label14.AutoSize = True
        Me.Label14.ForeColor = System.Drawing.Color.White
        Me.Label14.Location = New System.Drawing.Point(14, 121)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(60, 13)
        Me.Label14.TabIndex = 97
        Me.Label14.Text = "- Layer cột:"
        '
        'pn_TRATNGOAI
        '
        Me.pn_TRATNGOAI.BackColor = System.Drawing.Color.FromArgb(CType(CType(191, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.pn_TRATNGOAI.ForeColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(127, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.pn_TRATNGOAI.Location = New System.Drawing.Point(167, 252)
        Me.pn_TRATNGOAI.Name = "pn_TRATNGOAI"
        Me.pn_TRATNGOAI.Size = New System.Drawing.Size(52, 20)
        Me.pn_TRATNGOAI.TabIndex = 23
        '
        'Label15
        '
        Me.Label15.AutoSize = True
        Me.Label15.ForeColor = System.Drawing.Color.White
        Me.Label15.Location = New System.Drawing.Point(14, 148)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New System.Drawing.Size(62, 13)
        Me.Label15.TabIndex = 94
        Me.Label15.Text = "- Layer sàn:"
        '
        'Label16
        '
        Me.Label16.AutoSize = True
        Me.Label16.ForeColor = System.Drawing.Color.White
        Me.Label16.Location = New System.Drawing.Point(14, 94)
        Me.Label16.Name = "Label16"
        Me.Label16.Size = New System.Drawing.Size(74, 13)
        Me.Label16.TabIndex = 96
        Me.Label16.Text = "- Layer cửa sổ"
        '
        'Label17
        '
        Me.Label17.AutoSize = True
        Me.Label17.ForeColor = System.Drawing.Color.White
        Me.Label17.Location = New System.Drawing.Point(14, 67)
        Me.Label17.Name = "Label17"
        Me.Label17.Size = New System.Drawing.Size(72, 13)
        Me.Label17.TabIndex = 95
        Me.Label17.Text = "- Layer của đi"
        '
        'TabControl1
        '
        Me.TabControl1.Controls.Add(Me.TabPage1)
        Me.TabControl1.Controls.Add(Me.TabPage2)
        Me.TabControl1.Location = New System.Drawing.Point(-1, 12)
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.SelectedIndex = 0
        Me.TabControl1.Size = New System.Drawing.Size(661, 790)
        Me.TabControl1.TabIndex = 111
        '
        'TabPage1
        '
        Me.TabPage1.BackColor = System.Drawing.Color.FromArgb(CType(CType(59, Byte), Integer), CType(CType(68, Byte), Integer), CType(CType(83, Byte), Integer))
        Me.TabPage1.Controls.Add(Me.GroupBox8)
        Me.TabPage1.Controls.Add(Me.GroupBox1)
        Me.TabPage1.Controls.Add(Me.GroupBox7)
        Me.TabPage1.Controls.Add(Me.rdb_text_day)
        Me.TabPage1.Controls.Add(Me.btn_DongY)
        Me.TabPage1.Controls.Add(Me.rdb_text_manh)
        Me.TabPage1.Controls.Add(Me.btn_mac_dinh_md)
        Me.TabPage1.Location = New System.Drawing.Point(4, 22)
        Me.TabPage1.Name = "TabPage1"
        Me.TabPage1.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage1.Size = New System.Drawing.Size(653, 764)
        Me.TabPage1.TabIndex = 0
        Me.TabPage1.Text = "Thiết lập vẽ"
        '
        'TabPage2
        '
        Me.TabPage2.BackColor = System.Drawing.Color.FromArgb(CType(CType(59, Byte), Integer), CType(CType(68, Byte), Integer), CType(CType(83, Byte), Integer))
        Me.TabPage2.Controls.Add(Me.lv_tenLenh)
        Me.TabPage2.Controls.Add(Me.MotaLenh)
        Me.TabPage2.Controls.Add(Me.Label27)
        Me.TabPage2.Controls.Add(Me.Label28)
        Me.TabPage2.Controls.Add(Me.bSuaLuu)
        Me.TabPage2.Controls.Add(Me.lenhTat)
        Me.TabPage2.Location = New System.Drawing.Point(4, 22)
        Me.TabPage2.Name = "TabPage2"
        Me.TabPage2.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage2.Size = New System.Drawing.Size(653, 764)
        Me.TabPage2.TabIndex = 1
        Me.TabPage2.Text = "Thiết lập lệnh tắt"
        '
        'lv_tenLenh
        '
        Me.lv_tenLenh.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader5, Me.ColumnHeader6, Me.ColumnHeader7})
        Me.lv_tenLenh.FullRowSelect = True
        Me.lv_tenLenh.GridLines = True
        Me.lv_tenLenh.HideSelection = False
        Me.lv_tenLenh.Location = New System.Drawing.Point(211, 73)
        Me.lv_tenLenh.Name = "lv_tenLenh"
        Me.lv_tenLenh.Size = New System.Drawing.Size(432, 681)
        Me.lv_tenLenh.TabIndex = 276
        Me.lv_tenLenh.UseCompatibleStateImageBehavior = False
        Me.lv_tenLenh.View = System.Windows.Forms.View.Details
        '
        'ColumnHeader5
        '
        Me.ColumnHeader5.Text = "STT"
        Me.ColumnHeader5.Width = 35
        '
        'ColumnHeader6
        '
        Me.ColumnHeader6.Text = "Tên lệnh"
        Me.ColumnHeader6.Width = 300
        '
        'ColumnHeader7
        '
        Me.ColumnHeader7.Text = "Ký hiệu"
        Me.ColumnHeader7.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.ColumnHeader7.Width = 100
        '
        'MotaLenh
        '
        Me.MotaLenh.Enabled = False
        Me.MotaLenh.ForeColor = System.Drawing.Color.Black
        Me.MotaLenh.Location = New System.Drawing.Point(211, 9)
        Me.MotaLenh.Name = "MotaLenh"
        Me.MotaLenh.Size = New System.Drawing.Size(335, 20)
        Me.MotaLenh.TabIndex = 275
        Me.MotaLenh.Text = "Thông tin thép hình"
        '
        'Label27
        '
        Me.Label27.AutoSize = True
        Me.Label27.ForeColor = System.Drawing.Color.White
        Me.Label27.Location = New System.Drawing.Point(49, 12)
        Me.Label27.Name = "Label27"
        Me.Label27.Size = New System.Drawing.Size(66, 13)
        Me.Label27.TabIndex = 274
        Me.Label27.Text = "- Mô tả lệnh:"
        '
        'Label28
        '
        Me.Label28.AutoSize = True
        Me.Label28.ForeColor = System.Drawing.Color.White
        Me.Label28.Location = New System.Drawing.Point(49, 44)
        Me.Label28.Name = "Label28"
        Me.Label28.Size = New System.Drawing.Size(89, 13)
        Me.Label28.TabIndex = 271
        Me.Label28.Text = "- Ký hiệu lệnh tắt:"
        '
        'bSuaLuu
        '
        Me.bSuaLuu.BackColor = System.Drawing.Color.FromArgb(CType(CType(33, Byte), Integer), CType(CType(40, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.bSuaLuu.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.bSuaLuu.ForeColor = System.Drawing.Color.White
        Me.bSuaLuu.Image = CType(resources.GetObject("bSuaLuu.Image"), System.Drawing.Image)
        Me.bSuaLuu.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.bSuaLuu.Location = New System.Drawing.Point(552, 9)
        Me.bSuaLuu.Name = "bSuaLuu"
        Me.bSuaLuu.Size = New System.Drawing.Size(91, 52)
        Me.bSuaLuu.TabIndex = 273
        Me.bSuaLuu.Text = "Sửa/Lưu"
        Me.bSuaLuu.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.bSuaLuu.UseVisualStyleBackColor = False
        '
        'lenhTat
        '
        Me.lenhTat.ForeColor = System.Drawing.Color.Black
        Me.lenhTat.Location = New System.Drawing.Point(211, 41)
        Me.lenhTat.Name = "lenhTat"
        Me.lenhTat.Size = New System.Drawing.Size(335, 20)
        Me.lenhTat.TabIndex = 272
        Me.lenhTat.Text = "TTH"
        '
        'Setup_sxcad_new
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(59, Byte), Integer), CType(CType(68, Byte), Integer), CType(CType(83, Byte), Integer))
        Me.ClientSize = New System.Drawing.Size(658, 800)
        Me.Controls.Add(Me.TabControl1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Name = "Setup_sxcad_new"
        Me.Text = "sxCAD - Thiết lập vẽ  | www.cadtools.example"
        Me.GroupBox8.ResumeLayout(False)
        Me.GroupBox8.PerformLayout()
        Me.GroupBox7.ResumeLayout(False)
        Me.GroupBox7.PerformLayout()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.TabControl1.ResumeLayout(False)
        Me.TabPage1.ResumeLayout(False)
        Me.TabPage1.PerformLayout()
        Me.TabPage2.ResumeLayout(False)
        Me.TabPage2.PerformLayout()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents GroupBox8 As GroupBox
    Friend WithEvents Label59 As Label
    Friend WithEvents pn_BT As Panel
    Friend WithEvents pn_TRUC As Panel
    Friend WithEvents pn_TEXT_MC As Panel
    Friend WithEvents Label45 As Label
    Friend WithEvents pn_TC As Panel
    Friend WithEvents Label46 As Label
    Friend WithEvents pn_TD As Panel
    Friend WithEvents Label47 As Label
    Friend WithEvents pn_DUT As Panel
    Friend WithEvents Label48 As Label
    Friend WithEvents pn_TEXT As Panel
    Friend WithEvents Label51 As Label
    Friend WithEvents pn_KHAC As Panel
    Friend WithEvents Label54 As Label
    Friend WithEvents pn_MC As Panel
    Friend WithEvents Label55 As Label
    Friend WithEvents pn_DIM As Panel
    Friend WithEvents Label56 As Label
    Friend WithEvents Label57 As Label
    Friend WithEvents Label58 As Label
    Friend WithEvents btn_mac_dinh_md As Button
    Friend WithEvents btn_DongY As Button
    Friend WithEvents GroupBox7 As GroupBox
    Friend WithEvents Label2 As Label
    Friend WithEvents Label39 As Label
    Friend WithEvents txt_cao_luoi_truc As TextBox
    Friend WithEvents Label34 As Label
    Friend WithEvents Label1 As Label
    Friend WithEvents txt_baove_thep As TextBox
    Friend WithEvents txt_chu_shop_thep As TextBox
    Friend WithEvents txt_ky_hieu_rai_thep As TextBox
    Friend WithEvents txt_thep_chan_Cot As TextBox
    Friend WithEvents Label36 As Label
    Friend WithEvents Label38 As Label
    Friend WithEvents Label35 As Label
    Friend WithEvents txt_hatch_bt As TextBox
    Friend WithEvents txt_kc2dim As TextBox
    Friend WithEvents Label30 As Label
    Friend WithEvents txt_Neo_thep As TextBox
    Friend WithEvents Label37 As Label
    Friend WithEvents txt_caochu As TextBox
    Friend WithEvents TXT_LA_DUT As TextBox
    Friend WithEvents TXT_LA_DIM As TextBox
    Friend WithEvents TXT_LA_KHAC As TextBox
    Friend WithEvents TXT_LA_TEXTMC As TextBox
    Friend WithEvents TXT_LA_TIMTRUC As TextBox
    Friend WithEvents TXT_LA_NETCAT As TextBox
    Friend WithEvents TXT_LA_TEXT As TextBox
    Friend WithEvents TXT_LA_THEPDAI As TextBox
    Friend WithEvents TXT_LA_THEPCHINH As TextBox
    Friend WithEvents Label4 As Label
    Friend WithEvents TXT_LA_BETONG As TextBox
    Friend WithEvents txt_tyle_ChiTiet As TextBox
    Friend WithEvents Label6 As Label
    Friend WithEvents Label5 As Label
    Friend WithEvents rdb_text_manh As RadioButton
    Friend WithEvents rdb_text_day As RadioButton
    Friend WithEvents GroupBox1 As GroupBox
    Friend WithEvents TXT_LA_KT_KHAC As TextBox
    Friend WithEvents TXT_LA_TRATNGOAI As TextBox
    Friend WithEvents TXT_LA_TRAN As TextBox
    Friend WithEvents TXT_LA_OP As TextBox
    Friend WithEvents TXT_LA_LOTHUNG As TextBox
    Friend WithEvents TXT_LA_SAN As TextBox
    Friend WithEvents TXT_LA_COT As TextBox
    Friend WithEvents TXT_LA_CUASO As TextBox
    Friend WithEvents TXT_LA_CUADI As TextBox
    Friend WithEvents Label3 As Label
    Friend WithEvents TXT_LA_TUONG As TextBox
    Friend WithEvents Label7 As Label
    Friend WithEvents pn_TUONG As Panel
    Friend WithEvents pn_LOTHUNG As Panel
    Friend WithEvents pn_OP As Panel
    Friend WithEvents Label8 As Label
    Friend WithEvents pn_CUADI As Panel
    Friend WithEvents Label9 As Label
    Friend WithEvents pn_CUASO As Panel
    Friend WithEvents Label10 As Label
    Friend WithEvents pn_KT_KHAC As Panel
    Friend WithEvents Label11 As Label
    Friend WithEvents pn_COT As Panel
    Friend WithEvents Label12 As Label
    Friend WithEvents pn_TRAN As Panel
    Friend WithEvents Label13 As Label
    Friend WithEvents pn_SAN As Panel
    Friend WithEvents Label14 As Label
    Friend WithEvents pn_TRATNGOAI As Panel
    Friend WithEvents Label15 As Label
    Friend WithEvents Label16 As Label
    Friend WithEvents Label17 As Label
    Friend WithEvents TXT_LA_MELRONIA As TextBox
    Friend WithEvents pn_MELRONIA As Panel
    Friend WithEvents Label19 As Label
    Friend WithEvents TXT_LA_DAM As TextBox
    Friend WithEvents pn_DAM As Panel
    Friend WithEvents Label18 As Label
    Friend WithEvents txt_baove_thep_mong As TextBox
    Friend WithEvents Label20 As Label
    Friend WithEvents TabControl1 As TabControl
    Friend WithEvents TabPage1 As TabPage
    Friend WithEvents TabPage2 As TabPage
    Friend WithEvents lv_tenLenh As ListView
    Friend WithEvents ColumnHeader5 As ColumnHeader
    Friend WithEvents ColumnHeader6 As ColumnHeader
    Friend WithEvents ColumnHeader7 As ColumnHeader
    Friend WithEvents MotaLenh As TextBox
    Friend WithEvents Label27 As Label
    Friend WithEvents Label28 As Label
    Friend WithEvents bSuaLuu As Button
    Friend WithEvents lenhTat As TextBox
End Class
