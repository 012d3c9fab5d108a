Imports Autodesk.AutoCAD.Runtime
Imports System.Windows.Forms

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class frm_setup
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()>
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
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frm_setup))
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
        Me.btn_mac_dinh_md = New System.Windows.Forms.Button()
        Me.btn_DongY = New System.Windows.Forms.Button()
        Me.GroupBox6 = New System.Windows.Forms.GroupBox()
        Me.pic_sxCAD = New System.Windows.Forms.PictureBox()
        Me.pic_youtube = New System.Windows.Forms.PictureBox()
        Me.pic_zalo = New System.Windows.Forms.PictureBox()
        Me.Pic_facebook = New System.Windows.Forms.PictureBox()
        Me.ColorDialog1 = New System.Windows.Forms.ColorDialog()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.txt_chu_shop_thep = New System.Windows.Forms.TextBox()
        Me.GroupBox7.SuspendLayout()
        Me.GroupBox8.SuspendLayout()
        Me.GroupBox6.SuspendLayout()
        CType(Me.pic_sxCAD, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.pic_youtube, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.pic_zalo, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Pic_facebook, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'GroupBox7
        '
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
        Me.GroupBox7.Location = New System.Drawing.Point(263, 10)
        Me.GroupBox7.Margin = New System.Windows.Forms.Padding(2)
        Me.GroupBox7.Name = "GroupBox7"
        Me.GroupBox7.Padding = New System.Windows.Forms.Padding(2)
        Me.GroupBox7.Size = New System.Drawing.Size(272, 206)
        Me.GroupBox7.TabIndex = 74
        Me.GroupBox7.TabStop = False
        Me.GroupBox7.Text = "Cài đặt thông tin"
        '
        'Label39
        '
        Me.Label39.AutoSize = True
        Me.Label39.Location = New System.Drawing.Point(16, 183)
        Me.Label39.Name = "Label39"
        Me.Label39.Size = New System.Drawing.Size(131, 13)
        Me.Label39.TabIndex = 101
        Me.Label39.Text = "- Ký hiệu khoảng rải thép :"
        '
        'Label34
        '
        Me.Label34.AutoSize = True
        Me.Label34.Location = New System.Drawing.Point(16, 23)
        Me.Label34.Name = "Label34"
        Me.Label34.Size = New System.Drawing.Size(77, 13)
        Me.Label34.TabIndex = 57
        Me.Label34.Text = "- Neo thép (D):"
        '
        'txt_baove_thep_MD
        '
        Me.txt_baove_thep_MD.Location = New System.Drawing.Point(174, 74)
        Me.txt_baove_thep_MD.Name = "txt_baove_thep_MD"
        Me.txt_baove_thep_MD.Size = New System.Drawing.Size(50, 20)
        Me.txt_baove_thep_MD.TabIndex = 54
        Me.txt_baove_thep_MD.Text = "25"
        '
        'txt_ky_hieu_rai_thep_MD
        '
        Me.txt_ky_hieu_rai_thep_MD.Location = New System.Drawing.Point(174, 180)
        Me.txt_ky_hieu_rai_thep_MD.Name = "txt_ky_hieu_rai_thep_MD"
        Me.txt_ky_hieu_rai_thep_MD.Size = New System.Drawing.Size(50, 20)
        Me.txt_ky_hieu_rai_thep_MD.TabIndex = 100
        Me.txt_ky_hieu_rai_thep_MD.Text = "a"
        '
        'txt_thep_chan_Cot_MD
        '
        Me.txt_thep_chan_Cot_MD.Location = New System.Drawing.Point(174, 46)
        Me.txt_thep_chan_Cot_MD.Name = "txt_thep_chan_Cot_MD"
        Me.txt_thep_chan_Cot_MD.Size = New System.Drawing.Size(50, 20)
        Me.txt_thep_chan_Cot_MD.TabIndex = 55
        Me.txt_thep_chan_Cot_MD.Text = "300"
        '
        'Label36
        '
        Me.Label36.AutoSize = True
        Me.Label36.Location = New System.Drawing.Point(16, 76)
        Me.Label36.Name = "Label36"
        Me.Label36.Size = New System.Drawing.Size(97, 13)
        Me.Label36.TabIndex = 59
        Me.Label36.Text = "- Lớp bảo vệ thép :"
        '
        'Label38
        '
        Me.Label38.AutoSize = True
        Me.Label38.Location = New System.Drawing.Point(16, 157)
        Me.Label38.Name = "Label38"
        Me.Label38.Size = New System.Drawing.Size(136, 13)
        Me.Label38.TabIndex = 75
        Me.Label38.Text = "- Khoảng cách giữa 2 Dim :"
        '
        'Label35
        '
        Me.Label35.AutoSize = True
        Me.Label35.Location = New System.Drawing.Point(16, 50)
        Me.Label35.Name = "Label35"
        Me.Label35.Size = New System.Drawing.Size(104, 13)
        Me.Label35.TabIndex = 58
        Me.Label35.Text = "- Dài thép chân cột :"
        '
        'txt_hatch_bt_MD
        '
        Me.txt_hatch_bt_MD.Location = New System.Drawing.Point(174, 101)
        Me.txt_hatch_bt_MD.Name = "txt_hatch_bt_MD"
        Me.txt_hatch_bt_MD.Size = New System.Drawing.Size(50, 20)
        Me.txt_hatch_bt_MD.TabIndex = 56
        Me.txt_hatch_bt_MD.Text = "10"
        '
        'txt_kc2dim_MD
        '
        Me.txt_kc2dim_MD.Location = New System.Drawing.Point(174, 154)
        Me.txt_kc2dim_MD.Name = "txt_kc2dim_MD"
        Me.txt_kc2dim_MD.Size = New System.Drawing.Size(50, 20)
        Me.txt_kc2dim_MD.TabIndex = 74
        Me.txt_kc2dim_MD.Text = "150"
        '
        'Label30
        '
        Me.Label30.AutoSize = True
        Me.Label30.Location = New System.Drawing.Point(16, 103)
        Me.Label30.Name = "Label30"
        Me.Label30.Size = New System.Drawing.Size(111, 13)
        Me.Label30.TabIndex = 60
        Me.Label30.Text = "- Tỷ lệ hatch bê tông :"
        '
        'txt_Neo_thep_MD
        '
        Me.txt_Neo_thep_MD.Location = New System.Drawing.Point(174, 19)
        Me.txt_Neo_thep_MD.Name = "txt_Neo_thep_MD"
        Me.txt_Neo_thep_MD.Size = New System.Drawing.Size(50, 20)
        Me.txt_Neo_thep_MD.TabIndex = 53
        Me.txt_Neo_thep_MD.Text = "30"
        '
        'Label37
        '
        Me.Label37.AutoSize = True
        Me.Label37.Location = New System.Drawing.Point(16, 130)
        Me.Label37.Name = "Label37"
        Me.Label37.Size = New System.Drawing.Size(88, 13)
        Me.Label37.TabIndex = 73
        Me.Label37.Text = "- Chiều cao chữ :"
        '
        'txt_caochu_MD
        '
        Me.txt_caochu_MD.Location = New System.Drawing.Point(174, 128)
        Me.txt_caochu_MD.Name = "txt_caochu_MD"
        Me.txt_caochu_MD.Size = New System.Drawing.Size(50, 20)
        Me.txt_caochu_MD.TabIndex = 72
        Me.txt_caochu_MD.Text = "70"
        '
        'GroupBox8
        '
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
        Me.GroupBox8.Location = New System.Drawing.Point(9, 10)
        Me.GroupBox8.Margin = New System.Windows.Forms.Padding(2)
        Me.GroupBox8.Name = "GroupBox8"
        Me.GroupBox8.Padding = New System.Windows.Forms.Padding(2)
        Me.GroupBox8.Size = New System.Drawing.Size(250, 323)
        Me.GroupBox8.TabIndex = 103
        Me.GroupBox8.TabStop = False
        Me.GroupBox8.Text = "Cài đặt Layer"
        '
        'Label59
        '
        Me.Label59.AutoSize = True
        Me.Label59.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label59.ForeColor = System.Drawing.Color.Yellow
        Me.Label59.Location = New System.Drawing.Point(165, 28)
        Me.Label59.Name = "Label59"
        Me.Label59.Size = New System.Drawing.Size(66, 13)
        Me.Label59.TabIndex = 29
        Me.Label59.Text = "Mầu Layer"
        '
        'pn_BT
        '
        Me.pn_BT.BackColor = System.Drawing.Color.White
        Me.pn_BT.ForeColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(127, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.pn_BT.Location = New System.Drawing.Point(167, 50)
        Me.pn_BT.Name = "pn_BT"
        Me.pn_BT.Size = New System.Drawing.Size(52, 20)
        Me.pn_BT.TabIndex = 20
        '
        'pn_TRUC
        '
        Me.pn_TRUC.BackColor = System.Drawing.Color.FromArgb(CType(CType(91, Byte), Integer), CType(CType(91, Byte), Integer), CType(CType(91, Byte), Integer))
        Me.pn_TRUC.ForeColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(127, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.pn_TRUC.Location = New System.Drawing.Point(167, 240)
        Me.pn_TRUC.Name = "pn_TRUC"
        Me.pn_TRUC.Size = New System.Drawing.Size(52, 20)
        Me.pn_TRUC.TabIndex = 26
        '
        'Label43
        '
        Me.Label43.AutoSize = True
        Me.Label43.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label43.ForeColor = System.Drawing.Color.Yellow
        Me.Label43.Location = New System.Drawing.Point(20, 28)
        Me.Label43.Name = "Label43"
        Me.Label43.Size = New System.Drawing.Size(64, 13)
        Me.Label43.TabIndex = 100
        Me.Label43.Text = "Tên Layer"
        '
        'pn_TEXT_MC
        '
        Me.pn_TEXT_MC.BackColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(191, Byte), Integer))
        Me.pn_TEXT_MC.ForeColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(127, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.pn_TEXT_MC.Location = New System.Drawing.Point(167, 213)
        Me.pn_TEXT_MC.Name = "pn_TEXT_MC"
        Me.pn_TEXT_MC.Size = New System.Drawing.Size(52, 20)
        Me.pn_TEXT_MC.TabIndex = 25
        '
        'Label45
        '
        Me.Label45.AutoSize = True
        Me.Label45.ForeColor = System.Drawing.Color.White
        Me.Label45.Location = New System.Drawing.Point(15, 54)
        Me.Label45.Name = "Label45"
        Me.Label45.Size = New System.Drawing.Size(117, 13)
        Me.Label45.TabIndex = 90
        Me.Label45.Text = "- Layer nét norlazo bê tông"
        '
        'pn_TC
        '
        Me.pn_TC.BackColor = System.Drawing.Color.Lime
        Me.pn_TC.ForeColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(127, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.pn_TC.Location = New System.Drawing.Point(167, 76)
        Me.pn_TC.Name = "pn_TC"
        Me.pn_TC.Size = New System.Drawing.Size(52, 20)
        Me.pn_TC.TabIndex = 24
        '
        'Label46
        '
        Me.Label46.AutoSize = True
        Me.Label46.ForeColor = System.Drawing.Color.White
        Me.Label46.Location = New System.Drawing.Point(14, 271)
        Me.Label46.Name = "Label46"
        Me.Label46.Size = New System.Drawing.Size(95, 13)
        Me.Label46.TabIndex = 91
        Me.Label46.Text = "- Layer đường dim:"
        '
        'pn_TD
        '
        Me.pn_TD.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(127, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.pn_TD.ForeColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(127, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.pn_TD.Location = New System.Drawing.Point(167, 104)
        Me.pn_TD.Name = "pn_TD"
        Me.pn_TD.Size = New System.Drawing.Size(52, 20)
        Me.pn_TD.TabIndex = 23
        '
        'Label47
        '
        Me.Label47.AutoSize = True
        Me.Label47.ForeColor = System.Drawing.Color.White
        Me.Label47.Location = New System.Drawing.Point(14, 247)
        Me.Label47.Name = "Label47"
        Me.Label47.Size = New System.Drawing.Size(97, 13)
        Me.Label47.TabIndex = 99
        Me.Label47.Text = "- Layer nét tim trục:"
        '
        'pn_DUT
        '
        Me.pn_DUT.BackColor = System.Drawing.Color.FromArgb(CType(CType(91, Byte), Integer), CType(CType(91, Byte), Integer), CType(CType(91, Byte), Integer))
        Me.pn_DUT.ForeColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(127, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.pn_DUT.Location = New System.Drawing.Point(167, 293)
        Me.pn_DUT.Name = "pn_DUT"
        Me.pn_DUT.Size = New System.Drawing.Size(52, 20)
        Me.pn_DUT.TabIndex = 21
        '
        'Label48
        '
        Me.Label48.AutoSize = True
        Me.Label48.ForeColor = System.Drawing.Color.White
        Me.Label48.Location = New System.Drawing.Point(14, 298)
        Me.Label48.Name = "Label48"
        Me.Label48.Size = New System.Drawing.Size(79, 13)
        Me.Label48.TabIndex = 92
        Me.Label48.Text = "- Layer nét đứt:"
        '
        'pn_TEXT
        '
        Me.pn_TEXT.BackColor = System.Drawing.Color.FromArgb(CType(CType(191, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.pn_TEXT.ForeColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(127, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.pn_TEXT.Location = New System.Drawing.Point(167, 132)
        Me.pn_TEXT.Name = "pn_TEXT"
        Me.pn_TEXT.Size = New System.Drawing.Size(52, 20)
        Me.pn_TEXT.TabIndex = 22
        '
        'Label51
        '
        Me.Label51.AutoSize = True
        Me.Label51.ForeColor = System.Drawing.Color.White
        Me.Label51.Location = New System.Drawing.Point(14, 219)
        Me.Label51.Name = "Label51"
        Me.Label51.Size = New System.Drawing.Size(100, 13)
        Me.Label51.TabIndex = 98
        Me.Label51.Text = "- Layer text mặt cắt:"
        '
        'pn_KHAC
        '
        Me.pn_KHAC.BackColor = System.Drawing.Color.FromArgb(CType(CType(132, Byte), Integer), CType(CType(132, Byte), Integer), CType(CType(132, Byte), Integer))
        Me.pn_KHAC.ForeColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(127, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.pn_KHAC.Location = New System.Drawing.Point(167, 186)
        Me.pn_KHAC.Name = "pn_KHAC"
        Me.pn_KHAC.Size = New System.Drawing.Size(52, 20)
        Me.pn_KHAC.TabIndex = 21
        '
        'Label54
        '
        Me.Label54.AutoSize = True
        Me.Label54.ForeColor = System.Drawing.Color.White
        Me.Label54.Location = New System.Drawing.Point(14, 192)
        Me.Label54.Name = "Label54"
        Me.Label54.Size = New System.Drawing.Size(87, 13)
        Me.Label54.TabIndex = 93
        Me.Label54.Text = "- Layer nét khác:"
        '
        'pn_MC
        '
        Me.pn_MC.BackColor = System.Drawing.Color.Magenta
        Me.pn_MC.ForeColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(127, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.pn_MC.Location = New System.Drawing.Point(167, 158)
        Me.pn_MC.Name = "pn_MC"
        Me.pn_MC.Size = New System.Drawing.Size(52, 20)
        Me.pn_MC.TabIndex = 21
        '
        'Label55
        '
        Me.Label55.AutoSize = True
        Me.Label55.ForeColor = System.Drawing.Color.White
        Me.Label55.Location = New System.Drawing.Point(14, 137)
        Me.Label55.Name = "Label55"
        Me.Label55.Size = New System.Drawing.Size(62, 13)
        Me.Label55.TabIndex = 97
        Me.Label55.Text = "- Layer text:"
        '
        'pn_DIM
        '
        Me.pn_DIM.BackColor = System.Drawing.Color.FromArgb(CType(CType(91, Byte), Integer), CType(CType(91, Byte), Integer), CType(CType(91, Byte), Integer))
        Me.pn_DIM.ForeColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(127, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.pn_DIM.Location = New System.Drawing.Point(167, 266)
        Me.pn_DIM.Name = "pn_DIM"
        Me.pn_DIM.Size = New System.Drawing.Size(52, 20)
        Me.pn_DIM.TabIndex = 23
        '
        'Label56
        '
        Me.Label56.AutoSize = True
        Me.Label56.ForeColor = System.Drawing.Color.White
        Me.Label56.Location = New System.Drawing.Point(14, 164)
        Me.Label56.Name = "Label56"
        Me.Label56.Size = New System.Drawing.Size(78, 13)
        Me.Label56.TabIndex = 94
        Me.Label56.Text = "- Layer nét cắt:"
        '
        'Label57
        '
        Me.Label57.AutoSize = True
        Me.Label57.ForeColor = System.Drawing.Color.White
        Me.Label57.Location = New System.Drawing.Point(14, 109)
        Me.Label57.Name = "Label57"
        Me.Label57.Size = New System.Drawing.Size(102, 13)
        Me.Label57.TabIndex = 96
        Me.Label57.Text = "- Layer nét thép đai:"
        '
        'Label58
        '
        Me.Label58.AutoSize = True
        Me.Label58.ForeColor = System.Drawing.Color.White
        Me.Label58.Location = New System.Drawing.Point(14, 81)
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
        Me.btn_mac_dinh_md.Location = New System.Drawing.Point(547, 170)
        Me.btn_mac_dinh_md.Name = "btn_mac_dinh_md"
        Me.btn_mac_dinh_md.Size = New System.Drawing.Size(84, 40)
        Me.btn_mac_dinh_md.TabIndex = 102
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
        Me.btn_DongY.Location = New System.Drawing.Point(646, 170)
        Me.btn_DongY.Name = "btn_DongY"
        Me.btn_DongY.Size = New System.Drawing.Size(84, 40)
        Me.btn_DongY.TabIndex = 101
        Me.btn_DongY.Text = "Đồng ý"
        Me.btn_DongY.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.btn_DongY.UseVisualStyleBackColor = False
        '
        'GroupBox6
        '
        Me.GroupBox6.Controls.Add(Me.pic_sxCAD)
        Me.GroupBox6.Controls.Add(Me.pic_youtube)
        Me.GroupBox6.Controls.Add(Me.pic_zalo)
        Me.GroupBox6.Controls.Add(Me.Pic_facebook)
        Me.GroupBox6.ForeColor = System.Drawing.Color.White
        Me.GroupBox6.Location = New System.Drawing.Point(547, 11)
        Me.GroupBox6.Margin = New System.Windows.Forms.Padding(2)
        Me.GroupBox6.Name = "GroupBox6"
        Me.GroupBox6.Padding = New System.Windows.Forms.Padding(2)
        Me.GroupBox6.Size = New System.Drawing.Size(183, 142)
        Me.GroupBox6.TabIndex = 104
        Me.GroupBox6.TabStop = False
        Me.GroupBox6.Text = "sxCAD"
        '
        'pic_sxCAD
        '
        Me.pic_sxCAD.Image = My.Resources.Resources.Logo2
        Me.pic_sxCAD.Location = New System.Drawing.Point(27, 19)
        Me.pic_sxCAD.Margin = New System.Windows.Forms.Padding(2)
        Me.pic_sxCAD.Name = "pic_sxCAD"
        Me.pic_sxCAD.Size = New System.Drawing.Size(50, 50)
        Me.pic_sxCAD.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.pic_sxCAD.TabIndex = 97
        Me.pic_sxCAD.TabStop = False
        '
        'pic_youtube
        '
        Me.pic_youtube.Image = My.Resources.Resources.youtube1
        Me.pic_youtube.Location = New System.Drawing.Point(104, 80)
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
        Me.pic_zalo.Location = New System.Drawing.Point(104, 19)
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
        Me.Pic_facebook.Location = New System.Drawing.Point(27, 80)
        Me.Pic_facebook.Margin = New System.Windows.Forms.Padding(2)
        Me.Pic_facebook.Name = "Pic_facebook"
        Me.Pic_facebook.Size = New System.Drawing.Size(50, 50)
        Me.Pic_facebook.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.Pic_facebook.TabIndex = 95
        Me.Pic_facebook.TabStop = False
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(279, 226)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(136, 13)
        Me.Label1.TabIndex = 106
        Me.Label1.Text = "- Cao chữ phần shop thép :"
        '
        'txt_chu_shop_thep
        '
        Me.txt_chu_shop_thep.Location = New System.Drawing.Point(437, 223)
        Me.txt_chu_shop_thep.Name = "txt_chu_shop_thep"
        Me.txt_chu_shop_thep.Size = New System.Drawing.Size(50, 20)
        Me.txt_chu_shop_thep.TabIndex = 105
        Me.txt_chu_shop_thep.Text = "200"
        '
        'frm_setup
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(59, Byte), Integer), CType(CType(68, Byte), Integer), CType(CType(83, Byte), Integer))
        Me.ClientSize = New System.Drawing.Size(743, 341)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.txt_chu_shop_thep)
        Me.Controls.Add(Me.GroupBox6)
        Me.Controls.Add(Me.GroupBox8)
        Me.Controls.Add(Me.btn_mac_dinh_md)
        Me.Controls.Add(Me.btn_DongY)
        Me.Controls.Add(Me.GroupBox7)
        Me.ForeColor = System.Drawing.Color.White
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Margin = New System.Windows.Forms.Padding(2)
        Me.Name = "frm_setup"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "sxCAD-Cài đặt vẽ | www.altarix.com"
        Me.GroupBox7.ResumeLayout(False)
        Me.GroupBox7.PerformLayout()
        Me.GroupBox8.ResumeLayout(False)
        Me.GroupBox8.PerformLayout()
        Me.GroupBox6.ResumeLayout(False)
        CType(Me.pic_sxCAD, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.pic_youtube, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.pic_zalo, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Pic_facebook, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents GroupBox7 As System.Windows.Forms.GroupBox
    Friend WithEvents Label39 As System.Windows.Forms.Label
    Friend WithEvents Label34 As System.Windows.Forms.Label
    Friend WithEvents txt_baove_thep_MD As System.Windows.Forms.TextBox
    Friend WithEvents txt_ky_hieu_rai_thep_MD As System.Windows.Forms.TextBox
    Friend WithEvents txt_thep_chan_Cot_MD As System.Windows.Forms.TextBox
    Friend WithEvents Label36 As System.Windows.Forms.Label
    Friend WithEvents Label38 As System.Windows.Forms.Label
    Friend WithEvents Label35 As System.Windows.Forms.Label
    Friend WithEvents txt_hatch_bt_MD As System.Windows.Forms.TextBox
    Friend WithEvents txt_kc2dim_MD As System.Windows.Forms.TextBox
    Friend WithEvents Label30 As System.Windows.Forms.Label
    Friend WithEvents txt_Neo_thep_MD As System.Windows.Forms.TextBox
    Friend WithEvents Label37 As System.Windows.Forms.Label
    Friend WithEvents txt_caochu_MD As System.Windows.Forms.TextBox
    Friend WithEvents GroupBox8 As System.Windows.Forms.GroupBox
    Friend WithEvents Label59 As System.Windows.Forms.Label
    Friend WithEvents pn_BT As System.Windows.Forms.Panel
    Friend WithEvents pn_TRUC As System.Windows.Forms.Panel
    Friend WithEvents Label43 As System.Windows.Forms.Label
    Friend WithEvents pn_TEXT_MC As System.Windows.Forms.Panel
    Friend WithEvents Label45 As System.Windows.Forms.Label
    Friend WithEvents pn_TC As System.Windows.Forms.Panel
    Friend WithEvents Label46 As System.Windows.Forms.Label
    Friend WithEvents pn_TD As System.Windows.Forms.Panel
    Friend WithEvents Label47 As System.Windows.Forms.Label
    Friend WithEvents pn_DUT As System.Windows.Forms.Panel
    Friend WithEvents Label48 As System.Windows.Forms.Label
    Friend WithEvents pn_TEXT As System.Windows.Forms.Panel
    Friend WithEvents Label51 As System.Windows.Forms.Label
    Friend WithEvents pn_KHAC As System.Windows.Forms.Panel
    Friend WithEvents Label54 As System.Windows.Forms.Label
    Friend WithEvents pn_MC As System.Windows.Forms.Panel
    Friend WithEvents Label55 As System.Windows.Forms.Label
    Friend WithEvents pn_DIM As System.Windows.Forms.Panel
    Friend WithEvents Label56 As System.Windows.Forms.Label
    Friend WithEvents Label57 As System.Windows.Forms.Label
    Friend WithEvents Label58 As System.Windows.Forms.Label
    Friend WithEvents btn_mac_dinh_md As System.Windows.Forms.Button
    Friend WithEvents btn_DongY As System.Windows.Forms.Button
    Friend WithEvents GroupBox6 As System.Windows.Forms.GroupBox
    Friend WithEvents pic_sxCAD As System.Windows.Forms.PictureBox
    Friend WithEvents pic_youtube As System.Windows.Forms.PictureBox
    Friend WithEvents pic_zalo As System.Windows.Forms.PictureBox
    Friend WithEvents Pic_facebook As System.Windows.Forms.PictureBox
    Friend WithEvents ColorDialog1 As System.Windows.Forms.ColorDialog
    Friend WithEvents Label1 As Label
    Friend WithEvents txt_chu_shop_thep As TextBox
End Class
