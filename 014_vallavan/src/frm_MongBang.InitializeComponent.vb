Partial Public Class frm_MongBang
    Inherits System.Windows.Forms.Form

#Region " Windows Form Designer generated code "

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frm_MongBang))
        Me.TabControl1 = New System.Windows.Forms.TabControl()
        Me.TabPage1 = New System.Windows.Forms.TabPage()
        Me.Lech_2_ben = New System.Windows.Forms.RadioButton()
        Me.Lech_Phai = New System.Windows.Forms.RadioButton()
        Me.Lech_trai = New System.Windows.Forms.RadioButton()
        Me.Thong_thuong = New System.Windows.Forms.RadioButton()
        Me.CheckBox1 = New System.Windows.Forms.CheckBox()
        Me.Button1 = New System.Windows.Forms.Button()
        Me.btn_ThemTrucMB = New System.Windows.Forms.Button()
        Me.GroupBox7 = New System.Windows.Forms.GroupBox()
        Me.txt_L_phu = New System.Windows.Forms.TextBox()
        Me.Label45 = New System.Windows.Forms.Label()
        Me.txt_MepTraiDenTim = New System.Windows.Forms.TextBox()
        Me.Label44 = New System.Windows.Forms.Label()
        Me.Label43 = New System.Windows.Forms.Label()
        Me.txt_TrucMB = New System.Windows.Forms.TextBox()
        Me.txt_Phai = New System.Windows.Forms.TextBox()
        Me.Label39 = New System.Windows.Forms.Label()
        Me.txt_Trai = New System.Windows.Forms.TextBox()
        Me.Label38 = New System.Windows.Forms.Label()
        Me.txt_RongCotMB = New System.Windows.Forms.TextBox()
        Me.Label37 = New System.Windows.Forms.Label()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.txtSoLuong = New System.Windows.Forms.TextBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.txtTenCauKien = New System.Windows.Forms.TextBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.PicMB = New System.Windows.Forms.PictureBox()
        Me.TabPage2 = New System.Windows.Forms.TabPage()
        Me.mc_lech_phai = New System.Windows.Forms.RadioButton()
        Me.mc_lech_trai = New System.Windows.Forms.RadioButton()
        Me.mc_thuong = New System.Windows.Forms.RadioButton()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.txt_phu_mc_mb = New System.Windows.Forms.TextBox()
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
        Me.GroupBox6 = New System.Windows.Forms.GroupBox()
        Me.PictureBox1 = New System.Windows.Forms.PictureBox()
        Me.PIC_VIEN = New System.Windows.Forms.PictureBox()
        Me.GroupBox5 = New System.Windows.Forms.GroupBox()
        Me.txtA_7 = New System.Windows.Forms.TextBox()
        Me.Label34 = New System.Windows.Forms.Label()
        Me.Label35 = New System.Windows.Forms.Label()
        Me.txtFi_7 = New System.Windows.Forms.ComboBox()
        Me.Label36 = New System.Windows.Forms.Label()
        Me.txtSL_6 = New System.Windows.Forms.TextBox()
        Me.Label32 = New System.Windows.Forms.Label()
        Me.txtFi_6 = New System.Windows.Forms.ComboBox()
        Me.Label33 = New System.Windows.Forms.Label()
        Me.cbThepBoSung = New System.Windows.Forms.CheckBox()
        Me.GroupBox4 = New System.Windows.Forms.GroupBox()
        Me.txtSL_3_2 = New System.Windows.Forms.TextBox()
        Me.txtA_5 = New System.Windows.Forms.TextBox()
        Me.Label23 = New System.Windows.Forms.Label()
        Me.Label29 = New System.Windows.Forms.Label()
        Me.txtFi_3_2 = New System.Windows.Forms.ComboBox()
        Me.cb_3_Lop2 = New System.Windows.Forms.CheckBox()
        Me.Label30 = New System.Windows.Forms.Label()
        Me.txtSL_4_2 = New System.Windows.Forms.TextBox()
        Me.txtFi_5 = New System.Windows.Forms.ComboBox()
        Me.Label24 = New System.Windows.Forms.Label()
        Me.Label31 = New System.Windows.Forms.Label()
        Me.txtFi_4_2 = New System.Windows.Forms.ComboBox()
        Me.txtSL_4_1 = New System.Windows.Forms.TextBox()
        Me.cb_4_Lop2 = New System.Windows.Forms.CheckBox()
        Me.Label25 = New System.Windows.Forms.Label()
        Me.txtFi_4_1 = New System.Windows.Forms.ComboBox()
        Me.Label26 = New System.Windows.Forms.Label()
        Me.txtSL_3_1 = New System.Windows.Forms.TextBox()
        Me.Label27 = New System.Windows.Forms.Label()
        Me.txtFi_3_1 = New System.Windows.Forms.ComboBox()
        Me.Label28 = New System.Windows.Forms.Label()
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.txtA_2 = New System.Windows.Forms.TextBox()
        Me.Label20 = New System.Windows.Forms.Label()
        Me.Label21 = New System.Windows.Forms.Label()
        Me.txtFi_2 = New System.Windows.Forms.ComboBox()
        Me.Label22 = New System.Windows.Forms.Label()
        Me.txtA_1 = New System.Windows.Forms.TextBox()
        Me.Label41 = New System.Windows.Forms.Label()
        Me.Label40 = New System.Windows.Forms.Label()
        Me.txtFi_1 = New System.Windows.Forms.ComboBox()
        Me.Label19 = New System.Windows.Forms.Label()
        Me.Button7 = New System.Windows.Forms.Button()
        Me.btnExit = New System.Windows.Forms.Button()
        Me.btnVe = New System.Windows.Forms.Button()
        Me.TabPage3 = New System.Windows.Forms.TabPage()
        Me.VAO_ACAD = New System.Windows.Forms.Button()
        Me.VE_CO_COT = New System.Windows.Forms.Button()
        Me.GroupBox10 = New System.Windows.Forms.GroupBox()
        Me.SL_fa3 = New System.Windows.Forms.ComboBox()
        Me.SL_fa2 = New System.Windows.Forms.ComboBox()
        Me.Label67 = New System.Windows.Forms.Label()
        Me.Label68 = New System.Windows.Forms.Label()
        Me.Label69 = New System.Windows.Forms.Label()
        Me.L2cc = New System.Windows.Forms.TextBox()
        Me.Label70 = New System.Windows.Forms.Label()
        Me.L1cc = New System.Windows.Forms.TextBox()
        Me.Label71 = New System.Windows.Forms.Label()
        Me.hdamMB = New System.Windows.Forms.TextBox()
        Me.Label72 = New System.Windows.Forms.Label()
        Me.Label66 = New System.Windows.Forms.Label()
        Me.Label65 = New System.Windows.Forms.Label()
        Me.Label64 = New System.Windows.Forms.Label()
        Me.Label63 = New System.Windows.Forms.Label()
        Me.Label62 = New System.Windows.Forms.Label()
        Me.A_fa_dai = New System.Windows.Forms.TextBox()
        Me.Label59 = New System.Windows.Forms.Label()
        Me.Label60 = New System.Windows.Forms.Label()
        Me.DK_fa_dai = New System.Windows.Forms.ComboBox()
        Me.Label61 = New System.Windows.Forms.Label()
        Me.Label58 = New System.Windows.Forms.Label()
        Me.Label56 = New System.Windows.Forms.Label()
        Me.SL_fa1 = New System.Windows.Forms.TextBox()
        Me.Label53 = New System.Windows.Forms.Label()
        Me.DK_fa1 = New System.Windows.Forms.ComboBox()
        Me.Label54 = New System.Windows.Forms.Label()
        Me.norlazo_ve = New System.Windows.Forms.TextBox()
        Me.Label52 = New System.Windows.Forms.Label()
        Me.Ycc = New System.Windows.Forms.TextBox()
        Me.Label51 = New System.Windows.Forms.Label()
        Me.Xcc = New System.Windows.Forms.TextBox()
        Me.Label50 = New System.Windows.Forms.Label()
        Me.So_luong_CC = New System.Windows.Forms.TextBox()
        Me.Label48 = New System.Windows.Forms.Label()
        Me.ten_CC = New System.Windows.Forms.TextBox()
        Me.Label49 = New System.Windows.Forms.Label()
        Me.GroupBox9 = New System.Windows.Forms.GroupBox()
        Me.Cao_do_3 = New System.Windows.Forms.TextBox()
        Me.Cao_do_2 = New System.Windows.Forms.TextBox()
        Me.Cao_do_1 = New System.Windows.Forms.TextBox()
        Me.PictureBox4 = New System.Windows.Forms.PictureBox()
        Me.GroupBox8 = New System.Windows.Forms.GroupBox()
        Me.PictureBox3 = New System.Windows.Forms.PictureBox()
        Me.Label57 = New System.Windows.Forms.Label()
        Me.DK_fa3 = New System.Windows.Forms.ComboBox()
        Me.Label55 = New System.Windows.Forms.Label()
        Me.DK_fa2 = New System.Windows.Forms.ComboBox()
        Me.txtB1 = New System.Windows.Forms.TextBox()
        Me.txt_KhoangCach = New System.Windows.Forms.TextBox()
        Me.LinkLabel1 = New System.Windows.Forms.LinkLabel()
        Me.btnPick = New System.Windows.Forms.Button()
        Me.txtL = New System.Windows.Forms.TextBox()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.ListView1 = New System.Windows.Forms.ListView()
        Me.ColumnHeader15 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ColumnHeader16 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.Label42 = New System.Windows.Forms.Label()
        Me.Liv_MB = New System.Windows.Forms.ListView()
        Me.ColumnHeader1 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ColumnHeader2 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ColumnHeader3 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ColumnHeader4 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ColumnHeader5 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.btn_Export = New System.Windows.Forms.Button()
        Me.btn_Import = New System.Windows.Forms.Button()
        Me.txtdktruc = New System.Windows.Forms.TextBox()
        Me.Label46 = New System.Windows.Forms.Label()
        Me.LinkLabel111 = New System.Windows.Forms.LinkLabel()
        Me.TabControl1.SuspendLayout()
        Me.TabPage1.SuspendLayout()
        Me.GroupBox7.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        CType(Me.PicMB, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabPage2.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.GroupBox6.SuspendLayout()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PIC_VIEN, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox5.SuspendLayout()
        Me.GroupBox4.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        Me.TabPage3.SuspendLayout()
        Me.GroupBox10.SuspendLayout()
        Me.GroupBox9.SuspendLayout()
        CType(Me.PictureBox4, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox8.SuspendLayout()
        CType(Me.PictureBox3, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'TabControl1
        '
        Me.TabControl1.Controls.Add(Me.TabPage1)
        Me.TabControl1.Controls.Add(Me.TabPage2)
        Me.TabControl1.Controls.Add(Me.TabPage3)
        Me.TabControl1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TabControl1.Location = New System.Drawing.Point(11, 11)
        Me.TabControl1.Margin = New System.Windows.Forms.Padding(2)
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.SelectedIndex = 0
        Me.TabControl1.Size = New System.Drawing.Size(1100, 443)
        Me.TabControl1.TabIndex = 0
        '
        'TabPage1
        '
        Me.TabPage1.BackColor = System.Drawing.Color.DimGray
        Me.TabPage1.Controls.Add(Me.Lech_2_ben)
        Me.TabPage1.Controls.Add(Me.Lech_Phai)
        Me.TabPage1.Controls.Add(Me.Lech_trai)
        Me.TabPage1.Controls.Add(Me.Thong_thuong)
        Me.TabPage1.Controls.Add(Me.CheckBox1)
        Me.TabPage1.Controls.Add(Me.Button1)
        Me.TabPage1.Controls.Add(Me.btn_ThemTrucMB)
        Me.TabPage1.Controls.Add(Me.GroupBox7)
        Me.TabPage1.Controls.Add(Me.GroupBox1)
        Me.TabPage1.Controls.Add(Me.PicMB)
        Me.TabPage1.ForeColor = System.Drawing.Color.White
        Me.TabPage1.Location = New System.Drawing.Point(4, 22)
        Me.TabPage1.Margin = New System.Windows.Forms.Padding(2)
        Me.TabPage1.Name = "TabPage1"
        Me.TabPage1.Padding = New System.Windows.Forms.Padding(2)
        Me.TabPage1.Size = New System.Drawing.Size(1092, 417)
        Me.TabPage1.TabIndex = 0
        Me.TabPage1.Text = "Thông tin móng"
        '
        'Lech_2_ben
        '
        Me.Lech_2_ben.AutoSize = True
        Me.Lech_2_ben.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Lech_2_ben.Location = New System.Drawing.Point(876, 331)
        Me.Lech_2_ben.Name = "Lech_2_ben"
        Me.Lech_2_ben.Size = New System.Drawing.Size(113, 17)
        Me.Lech_2_ben.TabIndex = 100
        Me.Lech_2_ben.Text = "Lệch tâm 2 bên"
        Me.Lech_2_ben.UseVisualStyleBackColor = True
        '
        'Lech_Phai
        '
        Me.Lech_Phai.AutoSize = True
        Me.Lech_Phai.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Lech_Phai.Location = New System.Drawing.Point(664, 331)
        Me.Lech_Phai.Name = "Lech_Phai"
        Me.Lech_Phai.Size = New System.Drawing.Size(130, 17)
        Me.Lech_Phai.TabIndex = 99
        Me.Lech_Phai.Text = "Lệnh tâm bên phải"
        Me.Lech_Phai.UseVisualStyleBackColor = True
        '
        'Lech_trai
        '
        Me.Lech_trai.AutoSize = True
        Me.Lech_trai.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Lech_trai.Location = New System.Drawing.Point(454, 331)
        Me.Lech_trai.Name = "Lech_trai"
        Me.Lech_trai.Size = New System.Drawing.Size(124, 17)
        Me.Lech_trai.TabIndex = 98
        Me.Lech_trai.Text = "Lệch tâm bên trái"
        Me.Lech_trai.UseVisualStyleBackColor = True
        '
        'Thong_thuong
        '
        Me.Thong_thuong.AutoSize = True
        Me.Thong_thuong.Checked = True
        Me.Thong_thuong.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Thong_thuong.Location = New System.Drawing.Point(264, 331)
        Me.Thong_thuong.Name = "Thong_thuong"
        Me.Thong_thuong.Size = New System.Drawing.Size(99, 17)
        Me.Thong_thuong.TabIndex = 97
        Me.Thong_thuong.TabStop = True
        Me.Thong_thuong.Text = "Móng thường"
        Me.Thong_thuong.UseVisualStyleBackColor = True
        '
        'CheckBox1
        '
        Me.CheckBox1.AutoSize = True
        Me.CheckBox1.Location = New System.Drawing.Point(831, 375)
        Me.CheckBox1.Margin = New System.Windows.Forms.Padding(2)
        Me.CheckBox1.Name = "CheckBox1"
        Me.CheckBox1.Size = New System.Drawing.Size(154, 17)
        Me.CheckBox1.TabIndex = 84
        Me.CheckBox1.Text = "Auto resize diameter of axis"
        Me.CheckBox1.UseVisualStyleBackColor = True
        '
        'Button1
        '
        Me.Button1.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Button1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Button1.ForeColor = System.Drawing.Color.White
        Me.Button1.Image = My.Resources.Resources.Autocad35
        Me.Button1.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.Button1.Location = New System.Drawing.Point(134, 272)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(114, 80)
        Me.Button1.TabIndex = 96
        Me.Button1.Text = "Vào AutoCAD"
        Me.Button1.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.Button1.UseVisualStyleBackColor = True
        '
        'btn_ThemTrucMB
        '
        Me.btn_ThemTrucMB.BackColor = System.Drawing.Color.DimGray
        Me.btn_ThemTrucMB.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btn_ThemTrucMB.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btn_ThemTrucMB.ForeColor = System.Drawing.Color.White
        Me.btn_ThemTrucMB.Location = New System.Drawing.Point(6, 272)
        Me.btn_ThemTrucMB.Margin = New System.Windows.Forms.Padding(2)
        Me.btn_ThemTrucMB.Name = "btn_ThemTrucMB"
        Me.btn_ThemTrucMB.Size = New System.Drawing.Size(114, 80)
        Me.btn_ThemTrucMB.TabIndex = 78
        Me.btn_ThemTrucMB.Text = "Thêm nhịp >>>"
        Me.btn_ThemTrucMB.UseVisualStyleBackColor = False
        '
        'GroupBox7
        '
        Me.GroupBox7.Controls.Add(Me.txt_L_phu)
        Me.GroupBox7.Controls.Add(Me.Label45)
        Me.GroupBox7.Controls.Add(Me.txt_MepTraiDenTim)
        Me.GroupBox7.Controls.Add(Me.Label44)
        Me.GroupBox7.Controls.Add(Me.Label43)
        Me.GroupBox7.Controls.Add(Me.txt_TrucMB)
        Me.GroupBox7.Controls.Add(Me.txt_Phai)
        Me.GroupBox7.Controls.Add(Me.Label39)
        Me.GroupBox7.Controls.Add(Me.txt_Trai)
        Me.GroupBox7.Controls.Add(Me.Label38)
        Me.GroupBox7.Controls.Add(Me.txt_RongCotMB)
        Me.GroupBox7.Controls.Add(Me.Label37)
        Me.GroupBox7.Font = New System.Drawing.Font("Microsoft Sans Serif", 7.8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupBox7.Location = New System.Drawing.Point(6, 74)
        Me.GroupBox7.Margin = New System.Windows.Forms.Padding(2)
        Me.GroupBox7.Name = "GroupBox7"
        Me.GroupBox7.Padding = New System.Windows.Forms.Padding(2)
        Me.GroupBox7.Size = New System.Drawing.Size(242, 191)
        Me.GroupBox7.TabIndex = 19
        Me.GroupBox7.TabStop = False
        Me.GroupBox7.Text = "Thông tin"
        '
        'txt_L_phu
        '
        Me.txt_L_phu.Location = New System.Drawing.Point(171, 102)
        Me.txt_L_phu.Margin = New System.Windows.Forms.Padding(2)
        Me.txt_L_phu.Name = "txt_L_phu"
        Me.txt_L_phu.Size = New System.Drawing.Size(52, 19)
        Me.txt_L_phu.TabIndex = 23
        Me.txt_L_phu.Text = "5000"
        '
        'Label45
        '
        Me.Label45.AutoSize = True
        Me.Label45.Location = New System.Drawing.Point(6, 78)
        Me.Label45.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label45.Name = "Label45"
        Me.Label45.Size = New System.Drawing.Size(112, 13)
        Me.Label45.TabIndex = 21
        Me.Label45.Text = "-Mép trái cột đến trục:"
        '
        'txt_MepTraiDenTim
        '
        Me.txt_MepTraiDenTim.Location = New System.Drawing.Point(171, 74)
        Me.txt_MepTraiDenTim.Margin = New System.Windows.Forms.Padding(2)
        Me.txt_MepTraiDenTim.Name = "txt_MepTraiDenTim"
        Me.txt_MepTraiDenTim.Size = New System.Drawing.Size(52, 19)
        Me.txt_MepTraiDenTim.TabIndex = 22
        Me.txt_MepTraiDenTim.Text = "220"
        '
        'Label44
        '
        Me.Label44.AutoSize = True
        Me.Label44.Location = New System.Drawing.Point(6, 162)
        Me.Label44.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label44.Name = "Label44"
        Me.Label44.Size = New System.Drawing.Size(99, 13)
        Me.Label44.TabIndex = 20
        Me.Label44.Text = "-Mép phải băng(Lr):"
        '
        'Label43
        '
        Me.Label43.AutoSize = True
        Me.Label43.Location = New System.Drawing.Point(6, 133)
        Me.Label43.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label43.Name = "Label43"
        Me.Label43.Size = New System.Drawing.Size(93, 13)
        Me.Label43.TabIndex = 19
        Me.Label43.Text = "-Mép trái băng(Lf):"
        '
        'txt_TrucMB
        '
        Me.txt_TrucMB.Location = New System.Drawing.Point(171, 18)
        Me.txt_TrucMB.Margin = New System.Windows.Forms.Padding(2)
        Me.txt_TrucMB.Name = "txt_TrucMB"
        Me.txt_TrucMB.Size = New System.Drawing.Size(52, 19)
        Me.txt_TrucMB.TabIndex = 12
        Me.txt_TrucMB.Text = "A"
        '
        'txt_Phai
        '
        Me.txt_Phai.Location = New System.Drawing.Point(171, 160)
        Me.txt_Phai.Margin = New System.Windows.Forms.Padding(2)
        Me.txt_Phai.Name = "txt_Phai"
        Me.txt_Phai.Size = New System.Drawing.Size(52, 19)
        Me.txt_Phai.TabIndex = 18
        Me.txt_Phai.Text = "700"
        '
        'Label39
        '
        Me.Label39.AutoSize = True
        Me.Label39.Location = New System.Drawing.Point(6, 21)
        Me.Label39.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label39.Name = "Label39"
        Me.Label39.Size = New System.Drawing.Size(96, 13)
        Me.Label39.TabIndex = 11
        Me.Label39.Text = "-Tên trục bắt đầu: "
        '
        'txt_Trai
        '
        Me.txt_Trai.Location = New System.Drawing.Point(171, 130)
        Me.txt_Trai.Margin = New System.Windows.Forms.Padding(2)
        Me.txt_Trai.Name = "txt_Trai"
        Me.txt_Trai.Size = New System.Drawing.Size(52, 19)
        Me.txt_Trai.TabIndex = 17
        Me.txt_Trai.Text = "700"
        '
        'Label38
        '
        Me.Label38.AutoSize = True
        Me.Label38.Location = New System.Drawing.Point(6, 49)
        Me.Label38.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label38.Name = "Label38"
        Me.Label38.Size = New System.Drawing.Size(72, 13)
        Me.Label38.TabIndex = 13
        Me.Label38.Text = "-Rộng cổ cột:"
        '
        'txt_RongCotMB
        '
        Me.txt_RongCotMB.Location = New System.Drawing.Point(171, 46)
        Me.txt_RongCotMB.Margin = New System.Windows.Forms.Padding(2)
        Me.txt_RongCotMB.Name = "txt_RongCotMB"
        Me.txt_RongCotMB.Size = New System.Drawing.Size(52, 19)
        Me.txt_RongCotMB.TabIndex = 14
        Me.txt_RongCotMB.Text = "440"
        '
        'Label37
        '
        Me.Label37.AutoSize = True
        Me.Label37.Location = New System.Drawing.Point(6, 103)
        Me.Label37.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label37.Name = "Label37"
        Me.Label37.Size = New System.Drawing.Size(98, 13)
        Me.Label37.TabIndex = 15
        Me.Label37.Text = "-Khoảng cách trục:"
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.txtSoLuong)
        Me.GroupBox1.Controls.Add(Me.Label2)
        Me.GroupBox1.Controls.Add(Me.txtTenCauKien)
        Me.GroupBox1.Controls.Add(Me.Label1)
        Me.GroupBox1.Location = New System.Drawing.Point(6, 4)
        Me.GroupBox1.Margin = New System.Windows.Forms.Padding(2)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Padding = New System.Windows.Forms.Padding(2)
        Me.GroupBox1.Size = New System.Drawing.Size(242, 71)
        Me.GroupBox1.TabIndex = 0
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Tên cấu kiện"
        '
        'txtSoLuong
        '
        Me.txtSoLuong.Location = New System.Drawing.Point(173, 45)
        Me.txtSoLuong.Margin = New System.Windows.Forms.Padding(2)
        Me.txtSoLuong.Name = "txtSoLuong"
        Me.txtSoLuong.Size = New System.Drawing.Size(52, 20)
        Me.txtSoLuong.TabIndex = 1
        Me.txtSoLuong.Text = "1"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(6, 46)
        Me.Label2.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(72, 13)
        Me.Label2.TabIndex = 2
        Me.Label2.Text = "-Số lượng CK:"
        '
        'txtTenCauKien
        '
        Me.txtTenCauKien.Location = New System.Drawing.Point(173, 17)
        Me.txtTenCauKien.Margin = New System.Windows.Forms.Padding(2)
        Me.txtTenCauKien.Name = "txtTenCauKien"
        Me.txtTenCauKien.Size = New System.Drawing.Size(52, 20)
        Me.txtTenCauKien.TabIndex = 0
        Me.txtTenCauKien.Text = "MB-1"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(6, 21)
        Me.Label1.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(76, 13)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "-Tên cấu kiện:"
        '
        'PicMB
        '
        Me.PicMB.BackColor = System.Drawing.SystemColors.ActiveCaptionText
        Me.PicMB.BackgroundImage = CType(resources.GetObject("PicMB.BackgroundImage"), System.Drawing.Image)
        Me.PicMB.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.PicMB.Cursor = System.Windows.Forms.Cursors.Cross
        Me.PicMB.InitialImage = Nothing
        Me.PicMB.Location = New System.Drawing.Point(264, 21)
        Me.PicMB.Margin = New System.Windows.Forms.Padding(2)
        Me.PicMB.Name = "PicMB"
        Me.PicMB.Size = New System.Drawing.Size(766, 302)
        Me.PicMB.TabIndex = 1
        Me.PicMB.TabStop = False
        '
        'TabPage2
        '
        Me.TabPage2.BackColor = System.Drawing.Color.DimGray
        Me.TabPage2.Controls.Add(Me.mc_lech_phai)
        Me.TabPage2.Controls.Add(Me.mc_lech_trai)
        Me.TabPage2.Controls.Add(Me.mc_thuong)
        Me.TabPage2.Controls.Add(Me.GroupBox2)
        Me.TabPage2.Controls.Add(Me.GroupBox6)
        Me.TabPage2.Controls.Add(Me.GroupBox5)
        Me.TabPage2.Controls.Add(Me.GroupBox4)
        Me.TabPage2.Controls.Add(Me.GroupBox3)
        Me.TabPage2.Controls.Add(Me.Button7)
        Me.TabPage2.Controls.Add(Me.btnExit)
        Me.TabPage2.Controls.Add(Me.btnVe)
        Me.TabPage2.ForeColor = System.Drawing.Color.White
        Me.TabPage2.Location = New System.Drawing.Point(4, 22)
        Me.TabPage2.Margin = New System.Windows.Forms.Padding(2)
        Me.TabPage2.Name = "TabPage2"
        Me.TabPage2.Padding = New System.Windows.Forms.Padding(2)
        Me.TabPage2.Size = New System.Drawing.Size(1092, 417)
        Me.TabPage2.TabIndex = 1
        Me.TabPage2.Text = "Hình dạng-Bố trí thép"
        '
        'mc_lech_phai
        '
        Me.mc_lech_phai.AutoSize = True
        Me.mc_lech_phai.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.mc_lech_phai.Location = New System.Drawing.Point(953, 342)
        Me.mc_lech_phai.Name = "mc_lech_phai"
        Me.mc_lech_phai.Size = New System.Drawing.Size(105, 17)
        Me.mc_lech_phai.TabIndex = 102
        Me.mc_lech_phai.Text = "Lệnh tâm phải"
        Me.mc_lech_phai.UseVisualStyleBackColor = True
        '
        'mc_lech_trai
        '
        Me.mc_lech_trai.AutoSize = True
        Me.mc_lech_trai.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.mc_lech_trai.Location = New System.Drawing.Point(818, 342)
        Me.mc_lech_trai.Name = "mc_lech_trai"
        Me.mc_lech_trai.Size = New System.Drawing.Size(99, 17)
        Me.mc_lech_trai.TabIndex = 101
        Me.mc_lech_trai.Text = "Lệch tâm trái"
        Me.mc_lech_trai.UseVisualStyleBackColor = True
        '
        'mc_thuong
        '
        Me.mc_thuong.AutoSize = True
        Me.mc_thuong.Checked = True
        Me.mc_thuong.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.mc_thuong.Location = New System.Drawing.Point(685, 342)
        Me.mc_thuong.Name = "mc_thuong"
        Me.mc_thuong.Size = New System.Drawing.Size(99, 17)
        Me.mc_thuong.TabIndex = 100
        Me.mc_thuong.TabStop = True
        Me.mc_thuong.Text = "Móng thường"
        Me.mc_thuong.UseVisualStyleBackColor = True
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.txt_phu_mc_mb)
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
        Me.GroupBox2.Location = New System.Drawing.Point(10, 13)
        Me.GroupBox2.Margin = New System.Windows.Forms.Padding(2)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Padding = New System.Windows.Forms.Padding(2)
        Me.GroupBox2.Size = New System.Drawing.Size(325, 248)
        Me.GroupBox2.TabIndex = 1
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Hình dạng"
        '
        'txt_phu_mc_mb
        '
        Me.txt_phu_mc_mb.Location = New System.Drawing.Point(193, 48)
        Me.txt_phu_mc_mb.Margin = New System.Windows.Forms.Padding(2)
        Me.txt_phu_mc_mb.Name = "txt_phu_mc_mb"
        Me.txt_phu_mc_mb.Size = New System.Drawing.Size(58, 20)
        Me.txt_phu_mc_mb.TabIndex = 28
        Me.txt_phu_mc_mb.Text = "700"
        '
        'Label17
        '
        Me.Label17.AutoSize = True
        Me.Label17.Location = New System.Drawing.Point(258, 216)
        Me.Label17.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label17.Name = "Label17"
        Me.Label17.Size = New System.Drawing.Size(29, 13)
        Me.Label17.TabIndex = 27
        Me.Label17.Text = "(mm)"
        '
        'txtCDM
        '
        Me.txtCDM.Location = New System.Drawing.Point(194, 208)
        Me.txtCDM.Margin = New System.Windows.Forms.Padding(2)
        Me.txtCDM.Name = "txtCDM"
        Me.txtCDM.Size = New System.Drawing.Size(58, 20)
        Me.txtCDM.TabIndex = 6
        Me.txtCDM.Text = "1750"
        '
        'Label18
        '
        Me.Label18.AutoSize = True
        Me.Label18.Location = New System.Drawing.Point(8, 216)
        Me.Label18.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label18.Name = "Label18"
        Me.Label18.Size = New System.Drawing.Size(134, 13)
        Me.Label18.TabIndex = 25
        Me.Label18.Text = "- Cao độ đáy móng (CDM):"
        '
        'Label15
        '
        Me.Label15.AutoSize = True
        Me.Label15.Location = New System.Drawing.Point(258, 183)
        Me.Label15.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New System.Drawing.Size(29, 13)
        Me.Label15.TabIndex = 24
        Me.Label15.Text = "(mm)"
        '
        'txtBD
        '
        Me.txtBD.Location = New System.Drawing.Point(194, 176)
        Me.txtBD.Margin = New System.Windows.Forms.Padding(2)
        Me.txtBD.Name = "txtBD"
        Me.txtBD.Size = New System.Drawing.Size(58, 20)
        Me.txtBD.TabIndex = 5
        Me.txtBD.Text = "440"
        '
        'Label16
        '
        Me.Label16.AutoSize = True
        Me.Label16.Location = New System.Drawing.Point(8, 183)
        Me.Label16.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label16.Name = "Label16"
        Me.Label16.Size = New System.Drawing.Size(118, 13)
        Me.Label16.TabIndex = 22
        Me.Label16.Text = "- Rộng dầm móng (BD):"
        '
        'Label13
        '
        Me.Label13.AutoSize = True
        Me.Label13.Location = New System.Drawing.Point(258, 150)
        Me.Label13.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(29, 13)
        Me.Label13.TabIndex = 21
        Me.Label13.Text = "(mm)"
        '
        'txtHD
        '
        Me.txtHD.Location = New System.Drawing.Point(194, 144)
        Me.txtHD.Margin = New System.Windows.Forms.Padding(2)
        Me.txtHD.Name = "txtHD"
        Me.txtHD.Size = New System.Drawing.Size(58, 20)
        Me.txtHD.TabIndex = 4
        Me.txtHD.Text = "700"
        '
        'Label14
        '
        Me.Label14.AutoSize = True
        Me.Label14.Location = New System.Drawing.Point(8, 150)
        Me.Label14.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(112, 13)
        Me.Label14.TabIndex = 19
        Me.Label14.Text = "- Cao dầm móng (HD):"
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.Location = New System.Drawing.Point(258, 117)
        Me.Label11.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(29, 13)
        Me.Label11.TabIndex = 18
        Me.Label11.Text = "(mm)"
        '
        'txtH2
        '
        Me.txtH2.Location = New System.Drawing.Point(194, 112)
        Me.txtH2.Margin = New System.Windows.Forms.Padding(2)
        Me.txtH2.Name = "txtH2"
        Me.txtH2.Size = New System.Drawing.Size(58, 20)
        Me.txtH2.TabIndex = 3
        Me.txtH2.Text = "250"
        '
        'Label12
        '
        Me.Label12.AutoSize = True
        Me.Label12.Location = New System.Drawing.Point(8, 117)
        Me.Label12.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(114, 13)
        Me.Label12.TabIndex = 16
        Me.Label12.Text = "- Cao cánh móng (H2):"
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Location = New System.Drawing.Point(258, 84)
        Me.Label9.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(29, 13)
        Me.Label9.TabIndex = 15
        Me.Label9.Text = "(mm)"
        '
        'txtH1
        '
        Me.txtH1.Location = New System.Drawing.Point(194, 80)
        Me.txtH1.Margin = New System.Windows.Forms.Padding(2)
        Me.txtH1.Name = "txtH1"
        Me.txtH1.Size = New System.Drawing.Size(58, 20)
        Me.txtH1.TabIndex = 2
        Me.txtH1.Text = "250"
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Location = New System.Drawing.Point(8, 84)
        Me.Label10.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(103, 13)
        Me.Label10.TabIndex = 13
        Me.Label10.Text = "- Cao đế móng (H1):"
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(258, 51)
        Me.Label8.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(29, 13)
        Me.Label8.TabIndex = 12
        Me.Label8.Text = "(mm)"
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(258, 18)
        Me.Label7.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(29, 13)
        Me.Label7.TabIndex = 11
        Me.Label7.Text = "(mm)"
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(8, 51)
        Me.Label5.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(129, 13)
        Me.Label5.TabIndex = 8
        Me.Label5.Text = "- Trục đến mép băng(B1):"
        '
        'txtB
        '
        Me.txtB.Location = New System.Drawing.Point(193, 16)
        Me.txtB.Margin = New System.Windows.Forms.Padding(2)
        Me.txtB.Name = "txtB"
        Me.txtB.Size = New System.Drawing.Size(58, 20)
        Me.txtB.TabIndex = 0
        Me.txtB.Text = "1400"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(7, 18)
        Me.Label4.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(114, 13)
        Me.Label4.TabIndex = 6
        Me.Label4.Text = "- Rộng băng móng (B):"
        '
        'GroupBox6
        '
        Me.GroupBox6.Controls.Add(Me.PictureBox1)
        Me.GroupBox6.Controls.Add(Me.PIC_VIEN)
        Me.GroupBox6.Location = New System.Drawing.Point(695, 10)
        Me.GroupBox6.Margin = New System.Windows.Forms.Padding(2)
        Me.GroupBox6.Name = "GroupBox6"
        Me.GroupBox6.Padding = New System.Windows.Forms.Padding(2)
        Me.GroupBox6.Size = New System.Drawing.Size(386, 306)
        Me.GroupBox6.TabIndex = 1
        Me.GroupBox6.TabStop = False
        Me.GroupBox6.Text = "Hình vẽ minh họa"
        '
        'PictureBox1
        '
        Me.PictureBox1.BackgroundImage = CType(resources.GetObject("PictureBox1.BackgroundImage"), System.Drawing.Image)
        Me.PictureBox1.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.PictureBox1.Location = New System.Drawing.Point(139, 47)
        Me.PictureBox1.Margin = New System.Windows.Forms.Padding(2)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(82, 144)
        Me.PictureBox1.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.PictureBox1.TabIndex = 1
        Me.PictureBox1.TabStop = False
        '
        'PIC_VIEN
        '
        Me.PIC_VIEN.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.PIC_VIEN.Image = CType(resources.GetObject("PIC_VIEN.Image"), System.Drawing.Image)
        Me.PIC_VIEN.Location = New System.Drawing.Point(6, 16)
        Me.PIC_VIEN.Margin = New System.Windows.Forms.Padding(2)
        Me.PIC_VIEN.Name = "PIC_VIEN"
        Me.PIC_VIEN.Size = New System.Drawing.Size(378, 283)
        Me.PIC_VIEN.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.PIC_VIEN.TabIndex = 0
        Me.PIC_VIEN.TabStop = False
        '
        'GroupBox5
        '
        Me.GroupBox5.Controls.Add(Me.txtA_7)
        Me.GroupBox5.Controls.Add(Me.Label34)
        Me.GroupBox5.Controls.Add(Me.Label35)
        Me.GroupBox5.Controls.Add(Me.txtFi_7)
        Me.GroupBox5.Controls.Add(Me.Label36)
        Me.GroupBox5.Controls.Add(Me.txtSL_6)
        Me.GroupBox5.Controls.Add(Me.Label32)
        Me.GroupBox5.Controls.Add(Me.txtFi_6)
        Me.GroupBox5.Controls.Add(Me.Label33)
        Me.GroupBox5.Controls.Add(Me.cbThepBoSung)
        Me.GroupBox5.Location = New System.Drawing.Point(352, 218)
        Me.GroupBox5.Margin = New System.Windows.Forms.Padding(2)
        Me.GroupBox5.Name = "GroupBox5"
        Me.GroupBox5.Padding = New System.Windows.Forms.Padding(2)
        Me.GroupBox5.Size = New System.Drawing.Size(325, 93)
        Me.GroupBox5.TabIndex = 4
        Me.GroupBox5.TabStop = False
        '
        'txtA_7
        '
        Me.txtA_7.Location = New System.Drawing.Point(253, 58)
        Me.txtA_7.Margin = New System.Windows.Forms.Padding(2)
        Me.txtA_7.Name = "txtA_7"
        Me.txtA_7.Size = New System.Drawing.Size(58, 20)
        Me.txtA_7.TabIndex = 3
        Me.txtA_7.Text = "400"
        '
        'Label34
        '
        Me.Label34.AutoSize = True
        Me.Label34.Location = New System.Drawing.Point(229, 60)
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
        Me.Label35.Location = New System.Drawing.Point(114, 59)
        Me.Label35.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label35.Name = "Label35"
        Me.Label35.Size = New System.Drawing.Size(18, 19)
        Me.Label35.TabIndex = 49
        Me.Label35.Text = "f"
        '
        'txtFi_7
        '
        Me.txtFi_7.FormattingEnabled = True
        Me.txtFi_7.Items.AddRange(New Object() {"6", "8", "10"})
        Me.txtFi_7.Location = New System.Drawing.Point(166, 57)
        Me.txtFi_7.Margin = New System.Windows.Forms.Padding(2)
        Me.txtFi_7.Name = "txtFi_7"
        Me.txtFi_7.Size = New System.Drawing.Size(58, 21)
        Me.txtFi_7.TabIndex = 2
        Me.txtFi_7.Text = "8"
        '
        'Label36
        '
        Me.Label36.AutoSize = True
        Me.Label36.Location = New System.Drawing.Point(6, 61)
        Me.Label36.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label36.Name = "Label36"
        Me.Label36.Size = New System.Drawing.Size(82, 13)
        Me.Label36.TabIndex = 47
        Me.Label36.Text = "- Thép đai số 8:"
        '
        'txtSL_6
        '
        Me.txtSL_6.Enabled = False
        Me.txtSL_6.Location = New System.Drawing.Point(166, 18)
        Me.txtSL_6.Margin = New System.Windows.Forms.Padding(2)
        Me.txtSL_6.Name = "txtSL_6"
        Me.txtSL_6.Size = New System.Drawing.Size(58, 20)
        Me.txtSL_6.TabIndex = 0
        Me.txtSL_6.Text = "2"
        '
        'Label32
        '
        Me.Label32.AutoSize = True
        Me.Label32.Font = New System.Drawing.Font("Symbol", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(2, Byte))
        Me.Label32.Location = New System.Drawing.Point(228, 18)
        Me.Label32.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label32.Name = "Label32"
        Me.Label32.Size = New System.Drawing.Size(18, 19)
        Me.Label32.TabIndex = 45
        Me.Label32.Text = "f"
        '
        'txtFi_6
        '
        Me.txtFi_6.FormattingEnabled = True
        Me.txtFi_6.Items.AddRange(New Object() {"12", "14", "16", "18", "20", "22", "25", "28", "30"})
        Me.txtFi_6.Location = New System.Drawing.Point(253, 17)
        Me.txtFi_6.Margin = New System.Windows.Forms.Padding(2)
        Me.txtFi_6.Name = "txtFi_6"
        Me.txtFi_6.Size = New System.Drawing.Size(58, 21)
        Me.txtFi_6.TabIndex = 1
        Me.txtFi_6.Text = "16"
        '
        'Label33
        '
        Me.Label33.AutoSize = True
        Me.Label33.Location = New System.Drawing.Point(7, 21)
        Me.Label33.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label33.Name = "Label33"
        Me.Label33.Size = New System.Drawing.Size(64, 13)
        Me.Label33.TabIndex = 43
        Me.Label33.Text = "- Thép số 7:"
        '
        'cbThepBoSung
        '
        Me.cbThepBoSung.AutoSize = True
        Me.cbThepBoSung.Checked = True
        Me.cbThepBoSung.CheckState = System.Windows.Forms.CheckState.Checked
        Me.cbThepBoSung.Location = New System.Drawing.Point(4, -4)
        Me.cbThepBoSung.Margin = New System.Windows.Forms.Padding(2)
        Me.cbThepBoSung.Name = "cbThepBoSung"
        Me.cbThepBoSung.Size = New System.Drawing.Size(119, 17)
        Me.cbThepBoSung.TabIndex = 42
        Me.cbThepBoSung.Text = "Nhóm thép bổ sung"
        Me.cbThepBoSung.UseVisualStyleBackColor = True
        '
        'GroupBox4
        '
        Me.GroupBox4.Controls.Add(Me.txtSL_3_2)
        Me.GroupBox4.Controls.Add(Me.txtA_5)
        Me.GroupBox4.Controls.Add(Me.Label23)
        Me.GroupBox4.Controls.Add(Me.Label29)
        Me.GroupBox4.Controls.Add(Me.txtFi_3_2)
        Me.GroupBox4.Controls.Add(Me.cb_3_Lop2)
        Me.GroupBox4.Controls.Add(Me.Label30)
        Me.GroupBox4.Controls.Add(Me.txtSL_4_2)
        Me.GroupBox4.Controls.Add(Me.txtFi_5)
        Me.GroupBox4.Controls.Add(Me.Label24)
        Me.GroupBox4.Controls.Add(Me.Label31)
        Me.GroupBox4.Controls.Add(Me.txtFi_4_2)
        Me.GroupBox4.Controls.Add(Me.txtSL_4_1)
        Me.GroupBox4.Controls.Add(Me.cb_4_Lop2)
        Me.GroupBox4.Controls.Add(Me.Label25)
        Me.GroupBox4.Controls.Add(Me.txtFi_4_1)
        Me.GroupBox4.Controls.Add(Me.Label26)
        Me.GroupBox4.Controls.Add(Me.txtSL_3_1)
        Me.GroupBox4.Controls.Add(Me.Label27)
        Me.GroupBox4.Controls.Add(Me.txtFi_3_1)
        Me.GroupBox4.Controls.Add(Me.Label28)
        Me.GroupBox4.Location = New System.Drawing.Point(352, 10)
        Me.GroupBox4.Margin = New System.Windows.Forms.Padding(2)
        Me.GroupBox4.Name = "GroupBox4"
        Me.GroupBox4.Padding = New System.Windows.Forms.Padding(2)
        Me.GroupBox4.Size = New System.Drawing.Size(325, 194)
        Me.GroupBox4.TabIndex = 3
        Me.GroupBox4.TabStop = False
        Me.GroupBox4.Text = "Thép dầm móng"
        '
        'txtSL_3_2
        '
        Me.txtSL_3_2.Location = New System.Drawing.Point(166, 124)
        Me.txtSL_3_2.Margin = New System.Windows.Forms.Padding(2)
        Me.txtSL_3_2.Name = "txtSL_3_2"
        Me.txtSL_3_2.Size = New System.Drawing.Size(58, 20)
        Me.txtSL_3_2.TabIndex = 2
        Me.txtSL_3_2.Text = "0"
        '
        'txtA_5
        '
        Me.txtA_5.Location = New System.Drawing.Point(253, 88)
        Me.txtA_5.Margin = New System.Windows.Forms.Padding(2)
        Me.txtA_5.Name = "txtA_5"
        Me.txtA_5.Size = New System.Drawing.Size(58, 20)
        Me.txtA_5.TabIndex = 9
        Me.txtA_5.Text = "150"
        '
        'Label23
        '
        Me.Label23.AutoSize = True
        Me.Label23.Font = New System.Drawing.Font("Symbol", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(2, Byte))
        Me.Label23.Location = New System.Drawing.Point(229, 122)
        Me.Label23.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label23.Name = "Label23"
        Me.Label23.Size = New System.Drawing.Size(18, 19)
        Me.Label23.TabIndex = 43
        Me.Label23.Text = "f"
        '
        'Label29
        '
        Me.Label29.AutoSize = True
        Me.Label29.Location = New System.Drawing.Point(229, 91)
        Me.Label29.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label29.Name = "Label29"
        Me.Label29.Size = New System.Drawing.Size(13, 13)
        Me.Label29.TabIndex = 10
        Me.Label29.Text = "a"
        '
        'txtFi_3_2
        '
        Me.txtFi_3_2.FormattingEnabled = True
        Me.txtFi_3_2.Items.AddRange(New Object() {"18", "20", "22", "25", "28", "30"})
        Me.txtFi_3_2.Location = New System.Drawing.Point(253, 122)
        Me.txtFi_3_2.Margin = New System.Windows.Forms.Padding(2)
        Me.txtFi_3_2.Name = "txtFi_3_2"
        Me.txtFi_3_2.Size = New System.Drawing.Size(58, 21)
        Me.txtFi_3_2.TabIndex = 3
        Me.txtFi_3_2.Text = "22"
        '
        'cb_3_Lop2
        '
        Me.cb_3_Lop2.AutoSize = True
        Me.cb_3_Lop2.Location = New System.Drawing.Point(10, 121)
        Me.cb_3_Lop2.Margin = New System.Windows.Forms.Padding(2)
        Me.cb_3_Lop2.Name = "cb_3_Lop2"
        Me.cb_3_Lop2.Size = New System.Drawing.Size(107, 17)
        Me.cb_3_Lop2.TabIndex = 41
        Me.cb_3_Lop2.Text = "-Nhóm thép số 5:"
        Me.cb_3_Lop2.UseVisualStyleBackColor = True
        '
        'Label30
        '
        Me.Label30.AutoSize = True
        Me.Label30.Font = New System.Drawing.Font("Symbol", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(2, Byte))
        Me.Label30.Location = New System.Drawing.Point(114, 86)
        Me.Label30.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label30.Name = "Label30"
        Me.Label30.Size = New System.Drawing.Size(18, 19)
        Me.Label30.TabIndex = 55
        Me.Label30.Text = "f"
        '
        'txtSL_4_2
        '
        Me.txtSL_4_2.Location = New System.Drawing.Point(166, 159)
        Me.txtSL_4_2.Margin = New System.Windows.Forms.Padding(2)
        Me.txtSL_4_2.Name = "txtSL_4_2"
        Me.txtSL_4_2.Size = New System.Drawing.Size(58, 20)
        Me.txtSL_4_2.TabIndex = 6
        Me.txtSL_4_2.Text = "0"
        '
        'txtFi_5
        '
        Me.txtFi_5.FormattingEnabled = True
        Me.txtFi_5.Items.AddRange(New Object() {"6", "8", "10"})
        Me.txtFi_5.Location = New System.Drawing.Point(166, 87)
        Me.txtFi_5.Margin = New System.Windows.Forms.Padding(2)
        Me.txtFi_5.Name = "txtFi_5"
        Me.txtFi_5.Size = New System.Drawing.Size(58, 21)
        Me.txtFi_5.TabIndex = 8
        Me.txtFi_5.Text = "8"
        '
        'Label24
        '
        Me.Label24.AutoSize = True
        Me.Label24.Font = New System.Drawing.Font("Symbol", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(2, Byte))
        Me.Label24.Location = New System.Drawing.Point(228, 156)
        Me.Label24.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label24.Name = "Label24"
        Me.Label24.Size = New System.Drawing.Size(18, 19)
        Me.Label24.TabIndex = 51
        Me.Label24.Text = "f"
        '
        'Label31
        '
        Me.Label31.AutoSize = True
        Me.Label31.Location = New System.Drawing.Point(9, 87)
        Me.Label31.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label31.Name = "Label31"
        Me.Label31.Size = New System.Drawing.Size(67, 13)
        Me.Label31.TabIndex = 53
        Me.Label31.Text = "-Thép đai(D)"
        '
        'txtFi_4_2
        '
        Me.txtFi_4_2.FormattingEnabled = True
        Me.txtFi_4_2.Items.AddRange(New Object() {"18", "20", "22", "25", "28", "30"})
        Me.txtFi_4_2.Location = New System.Drawing.Point(253, 158)
        Me.txtFi_4_2.Margin = New System.Windows.Forms.Padding(2)
        Me.txtFi_4_2.Name = "txtFi_4_2"
        Me.txtFi_4_2.Size = New System.Drawing.Size(58, 21)
        Me.txtFi_4_2.TabIndex = 7
        Me.txtFi_4_2.Text = "22"
        '
        'txtSL_4_1
        '
        Me.txtSL_4_1.Location = New System.Drawing.Point(166, 52)
        Me.txtSL_4_1.Margin = New System.Windows.Forms.Padding(2)
        Me.txtSL_4_1.Name = "txtSL_4_1"
        Me.txtSL_4_1.Size = New System.Drawing.Size(58, 20)
        Me.txtSL_4_1.TabIndex = 4
        Me.txtSL_4_1.Text = "4"
        '
        'cb_4_Lop2
        '
        Me.cb_4_Lop2.AutoSize = True
        Me.cb_4_Lop2.Location = New System.Drawing.Point(10, 159)
        Me.cb_4_Lop2.Margin = New System.Windows.Forms.Padding(2)
        Me.cb_4_Lop2.Name = "cb_4_Lop2"
        Me.cb_4_Lop2.Size = New System.Drawing.Size(107, 17)
        Me.cb_4_Lop2.TabIndex = 49
        Me.cb_4_Lop2.Text = "-Nhóm thép số 6:"
        Me.cb_4_Lop2.UseVisualStyleBackColor = True
        '
        'Label25
        '
        Me.Label25.AutoSize = True
        Me.Label25.Font = New System.Drawing.Font("Symbol", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(2, Byte))
        Me.Label25.Location = New System.Drawing.Point(228, 50)
        Me.Label25.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label25.Name = "Label25"
        Me.Label25.Size = New System.Drawing.Size(18, 19)
        Me.Label25.TabIndex = 47
        Me.Label25.Text = "f"
        '
        'txtFi_4_1
        '
        Me.txtFi_4_1.FormattingEnabled = True
        Me.txtFi_4_1.Items.AddRange(New Object() {"18", "20", "22", "25", "28", "30"})
        Me.txtFi_4_1.Location = New System.Drawing.Point(253, 52)
        Me.txtFi_4_1.Margin = New System.Windows.Forms.Padding(2)
        Me.txtFi_4_1.Name = "txtFi_4_1"
        Me.txtFi_4_1.Size = New System.Drawing.Size(58, 21)
        Me.txtFi_4_1.TabIndex = 5
        Me.txtFi_4_1.Text = "22"
        '
        'Label26
        '
        Me.Label26.AutoSize = True
        Me.Label26.Location = New System.Drawing.Point(9, 53)
        Me.Label26.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label26.Name = "Label26"
        Me.Label26.Size = New System.Drawing.Size(88, 13)
        Me.Label26.TabIndex = 45
        Me.Label26.Text = "-Nhóm thép số 4:"
        '
        'txtSL_3_1
        '
        Me.txtSL_3_1.Location = New System.Drawing.Point(166, 17)
        Me.txtSL_3_1.Margin = New System.Windows.Forms.Padding(2)
        Me.txtSL_3_1.Name = "txtSL_3_1"
        Me.txtSL_3_1.Size = New System.Drawing.Size(58, 20)
        Me.txtSL_3_1.TabIndex = 0
        Me.txtSL_3_1.Text = "4"
        '
        'Label27
        '
        Me.Label27.AutoSize = True
        Me.Label27.Font = New System.Drawing.Font("Symbol", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(2, Byte))
        Me.Label27.Location = New System.Drawing.Point(229, 13)
        Me.Label27.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label27.Name = "Label27"
        Me.Label27.Size = New System.Drawing.Size(18, 19)
        Me.Label27.TabIndex = 32
        Me.Label27.Text = "f"
        '
        'txtFi_3_1
        '
        Me.txtFi_3_1.FormattingEnabled = True
        Me.txtFi_3_1.Items.AddRange(New Object() {"18", "20", "22", "25", "28", "30"})
        Me.txtFi_3_1.Location = New System.Drawing.Point(253, 16)
        Me.txtFi_3_1.Margin = New System.Windows.Forms.Padding(2)
        Me.txtFi_3_1.Name = "txtFi_3_1"
        Me.txtFi_3_1.Size = New System.Drawing.Size(58, 21)
        Me.txtFi_3_1.TabIndex = 1
        Me.txtFi_3_1.Text = "22"
        '
        'Label28
        '
        Me.Label28.AutoSize = True
        Me.Label28.Location = New System.Drawing.Point(9, 19)
        Me.Label28.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label28.Name = "Label28"
        Me.Label28.Size = New System.Drawing.Size(88, 13)
        Me.Label28.TabIndex = 1
        Me.Label28.Text = "-Nhóm thép số 3:"
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.txtA_2)
        Me.GroupBox3.Controls.Add(Me.Label20)
        Me.GroupBox3.Controls.Add(Me.Label21)
        Me.GroupBox3.Controls.Add(Me.txtFi_2)
        Me.GroupBox3.Controls.Add(Me.Label22)
        Me.GroupBox3.Controls.Add(Me.txtA_1)
        Me.GroupBox3.Controls.Add(Me.Label41)
        Me.GroupBox3.Controls.Add(Me.Label40)
        Me.GroupBox3.Controls.Add(Me.txtFi_1)
        Me.GroupBox3.Controls.Add(Me.Label19)
        Me.GroupBox3.Location = New System.Drawing.Point(10, 276)
        Me.GroupBox3.Margin = New System.Windows.Forms.Padding(2)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Padding = New System.Windows.Forms.Padding(2)
        Me.GroupBox3.Size = New System.Drawing.Size(325, 106)
        Me.GroupBox3.TabIndex = 2
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "Thép đế móng"
        '
        'txtA_2
        '
        Me.txtA_2.Location = New System.Drawing.Point(209, 69)
        Me.txtA_2.Margin = New System.Windows.Forms.Padding(2)
        Me.txtA_2.Name = "txtA_2"
        Me.txtA_2.Size = New System.Drawing.Size(58, 20)
        Me.txtA_2.TabIndex = 3
        Me.txtA_2.Text = "150"
        '
        'Label20
        '
        Me.Label20.AutoSize = True
        Me.Label20.Location = New System.Drawing.Point(186, 70)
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
        Me.Label21.Location = New System.Drawing.Point(90, 69)
        Me.Label21.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label21.Name = "Label21"
        Me.Label21.Size = New System.Drawing.Size(18, 19)
        Me.Label21.TabIndex = 37
        Me.Label21.Text = "f"
        '
        'txtFi_2
        '
        Me.txtFi_2.FormattingEnabled = True
        Me.txtFi_2.Items.AddRange(New Object() {"6", "8", "10", "12", "14", "16", "18", "20", "22", "25", "28", "30"})
        Me.txtFi_2.Location = New System.Drawing.Point(122, 68)
        Me.txtFi_2.Margin = New System.Windows.Forms.Padding(2)
        Me.txtFi_2.Name = "txtFi_2"
        Me.txtFi_2.Size = New System.Drawing.Size(58, 21)
        Me.txtFi_2.TabIndex = 2
        Me.txtFi_2.Text = "10"
        '
        'Label22
        '
        Me.Label22.AutoSize = True
        Me.Label22.Location = New System.Drawing.Point(8, 71)
        Me.Label22.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label22.Name = "Label22"
        Me.Label22.Size = New System.Drawing.Size(64, 13)
        Me.Label22.TabIndex = 35
        Me.Label22.Text = "- Thép số 2:"
        '
        'txtA_1
        '
        Me.txtA_1.Location = New System.Drawing.Point(209, 24)
        Me.txtA_1.Margin = New System.Windows.Forms.Padding(2)
        Me.txtA_1.Name = "txtA_1"
        Me.txtA_1.Size = New System.Drawing.Size(58, 20)
        Me.txtA_1.TabIndex = 1
        Me.txtA_1.Text = "150"
        '
        'Label41
        '
        Me.Label41.AutoSize = True
        Me.Label41.Location = New System.Drawing.Point(186, 25)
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
        Me.Label40.Location = New System.Drawing.Point(90, 25)
        Me.Label40.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label40.Name = "Label40"
        Me.Label40.Size = New System.Drawing.Size(18, 19)
        Me.Label40.TabIndex = 32
        Me.Label40.Text = "f"
        '
        'txtFi_1
        '
        Me.txtFi_1.FormattingEnabled = True
        Me.txtFi_1.Items.AddRange(New Object() {"6", "8", "10", "12", "14", "16", "18", "20", "22", "25", "28", "30"})
        Me.txtFi_1.Location = New System.Drawing.Point(122, 23)
        Me.txtFi_1.Margin = New System.Windows.Forms.Padding(2)
        Me.txtFi_1.Name = "txtFi_1"
        Me.txtFi_1.Size = New System.Drawing.Size(58, 21)
        Me.txtFi_1.TabIndex = 0
        Me.txtFi_1.Text = "12"
        '
        'Label19
        '
        Me.Label19.AutoSize = True
        Me.Label19.Location = New System.Drawing.Point(8, 26)
        Me.Label19.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label19.Name = "Label19"
        Me.Label19.Size = New System.Drawing.Size(64, 13)
        Me.Label19.TabIndex = 1
        Me.Label19.Text = "- Thép số 1:"
        '
        'Button7
        '
        Me.Button7.BackColor = System.Drawing.Color.DimGray
        Me.Button7.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Button7.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Button7.ForeColor = System.Drawing.Color.White
        Me.Button7.Image = My.Resources.Resources.Autocad35
        Me.Button7.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.Button7.Location = New System.Drawing.Point(446, 336)
        Me.Button7.Name = "Button7"
        Me.Button7.Size = New System.Drawing.Size(103, 47)
        Me.Button7.TabIndex = 73
        Me.Button7.Text = "Vào màn hình AutoCAD"
        Me.Button7.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.Button7.UseVisualStyleBackColor = False
        '
        'btnExit
        '
        Me.btnExit.BackColor = System.Drawing.Color.DimGray
        Me.btnExit.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnExit.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnExit.ForeColor = System.Drawing.Color.White
        Me.btnExit.Image = CType(resources.GetObject("btnExit.Image"), System.Drawing.Image)
        Me.btnExit.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnExit.Location = New System.Drawing.Point(352, 336)
        Me.btnExit.Margin = New System.Windows.Forms.Padding(2)
        Me.btnExit.Name = "btnExit"
        Me.btnExit.Size = New System.Drawing.Size(77, 46)
        Me.btnExit.TabIndex = 72
        Me.btnExit.Text = "E&xit"
        Me.btnExit.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.btnExit.UseVisualStyleBackColor = False
        '
        'btnVe
        '
        Me.btnVe.BackColor = System.Drawing.Color.DimGray
        Me.btnVe.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnVe.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnVe.ForeColor = System.Drawing.Color.White
        Me.btnVe.Image = CType(resources.GetObject("btnVe.Image"), System.Drawing.Image)
        Me.btnVe.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnVe.Location = New System.Drawing.Point(578, 336)
        Me.btnVe.Margin = New System.Windows.Forms.Padding(2)
        Me.btnVe.Name = "btnVe"
        Me.btnVe.Size = New System.Drawing.Size(99, 46)
        Me.btnVe.TabIndex = 0
        Me.btnVe.Text = "Xuất &bản vẽ"
        Me.btnVe.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.btnVe.UseVisualStyleBackColor = False
        '
        'TabPage3
        '
        Me.TabPage3.BackColor = System.Drawing.Color.DimGray
        Me.TabPage3.Controls.Add(Me.VAO_ACAD)
        Me.TabPage3.Controls.Add(Me.VE_CO_COT)
        Me.TabPage3.Controls.Add(Me.GroupBox10)
        Me.TabPage3.Controls.Add(Me.GroupBox9)
        Me.TabPage3.Controls.Add(Me.GroupBox8)
        Me.TabPage3.Location = New System.Drawing.Point(4, 22)
        Me.TabPage3.Name = "TabPage3"
        Me.TabPage3.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage3.Size = New System.Drawing.Size(1092, 417)
        Me.TabPage3.TabIndex = 2
        Me.TabPage3.Text = "Cổ cột"
        '
        'VAO_ACAD
        '
        Me.VAO_ACAD.BackColor = System.Drawing.Color.DimGray
        Me.VAO_ACAD.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.VAO_ACAD.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.VAO_ACAD.ForeColor = System.Drawing.Color.White
        Me.VAO_ACAD.Image = My.Resources.Resources.Autocad35
        Me.VAO_ACAD.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.VAO_ACAD.Location = New System.Drawing.Point(405, 288)
        Me.VAO_ACAD.Name = "VAO_ACAD"
        Me.VAO_ACAD.Size = New System.Drawing.Size(107, 46)
        Me.VAO_ACAD.TabIndex = 75
        Me.VAO_ACAD.Text = "Vào màn hình AutoCAD"
        Me.VAO_ACAD.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.VAO_ACAD.UseVisualStyleBackColor = False
        '
        'VE_CO_COT
        '
        Me.VE_CO_COT.BackColor = System.Drawing.Color.DimGray
        Me.VE_CO_COT.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.VE_CO_COT.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.VE_CO_COT.ForeColor = System.Drawing.Color.White
        Me.VE_CO_COT.Image = CType(resources.GetObject("VE_CO_COT.Image"), System.Drawing.Image)
        Me.VE_CO_COT.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.VE_CO_COT.Location = New System.Drawing.Point(546, 286)
        Me.VE_CO_COT.Margin = New System.Windows.Forms.Padding(2)
        Me.VE_CO_COT.Name = "VE_CO_COT"
        Me.VE_CO_COT.Size = New System.Drawing.Size(107, 46)
        Me.VE_CO_COT.TabIndex = 74
        Me.VE_CO_COT.Text = "Vẽ cổ cột"
        Me.VE_CO_COT.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.VE_CO_COT.UseVisualStyleBackColor = False
        '
        'GroupBox10
        '
        Me.GroupBox10.Controls.Add(Me.SL_fa3)
        Me.GroupBox10.Controls.Add(Me.SL_fa2)
        Me.GroupBox10.Controls.Add(Me.Label67)
        Me.GroupBox10.Controls.Add(Me.Label68)
        Me.GroupBox10.Controls.Add(Me.Label69)
        Me.GroupBox10.Controls.Add(Me.L2cc)
        Me.GroupBox10.Controls.Add(Me.Label70)
        Me.GroupBox10.Controls.Add(Me.L1cc)
        Me.GroupBox10.Controls.Add(Me.Label71)
        Me.GroupBox10.Controls.Add(Me.hdamMB)
        Me.GroupBox10.Controls.Add(Me.Label72)
        Me.GroupBox10.Controls.Add(Me.Label66)
        Me.GroupBox10.Controls.Add(Me.Label65)
        Me.GroupBox10.Controls.Add(Me.Label64)
        Me.GroupBox10.Controls.Add(Me.Label63)
        Me.GroupBox10.Controls.Add(Me.Label62)
        Me.GroupBox10.Controls.Add(Me.A_fa_dai)
        Me.GroupBox10.Controls.Add(Me.Label59)
        Me.GroupBox10.Controls.Add(Me.Label60)
        Me.GroupBox10.Controls.Add(Me.DK_fa_dai)
        Me.GroupBox10.Controls.Add(Me.Label61)
        Me.GroupBox10.Controls.Add(Me.Label58)
        Me.GroupBox10.Controls.Add(Me.Label56)
        Me.GroupBox10.Controls.Add(Me.SL_fa1)
        Me.GroupBox10.Controls.Add(Me.Label53)
        Me.GroupBox10.Controls.Add(Me.DK_fa1)
        Me.GroupBox10.Controls.Add(Me.Label54)
        Me.GroupBox10.Controls.Add(Me.norlazo_ve)
        Me.GroupBox10.Controls.Add(Me.Label52)
        Me.GroupBox10.Controls.Add(Me.Ycc)
        Me.GroupBox10.Controls.Add(Me.Label51)
        Me.GroupBox10.Controls.Add(Me.Xcc)
        Me.GroupBox10.Controls.Add(Me.Label50)
        Me.GroupBox10.Controls.Add(Me.So_luong_CC)
        Me.GroupBox10.Controls.Add(Me.Label48)
        Me.GroupBox10.Controls.Add(Me.ten_CC)
        Me.GroupBox10.Controls.Add(Me.Label49)
        Me.GroupBox10.ForeColor = System.Drawing.Color.White
        Me.GroupBox10.Location = New System.Drawing.Point(6, 3)
        Me.GroupBox10.Name = "GroupBox10"
        Me.GroupBox10.Size = New System.Drawing.Size(352, 357)
        Me.GroupBox10.TabIndex = 3
        Me.GroupBox10.TabStop = False
        Me.GroupBox10.Text = "Thông số mặt cắt ngang"
        '
        'SL_fa3
        '
        Me.SL_fa3.FormattingEnabled = True
        Me.SL_fa3.Items.AddRange(New Object() {"0", "1", "2", "3", "4", "5", "6"})
        Me.SL_fa3.Location = New System.Drawing.Point(142, 209)
        Me.SL_fa3.Margin = New System.Windows.Forms.Padding(2)
        Me.SL_fa3.Name = "SL_fa3"
        Me.SL_fa3.Size = New System.Drawing.Size(58, 21)
        Me.SL_fa3.TabIndex = 65
        Me.SL_fa3.Text = "1"
        '
        'SL_fa2
        '
        Me.SL_fa2.FormattingEnabled = True
        Me.SL_fa2.Items.AddRange(New Object() {"0", "1", "2", "3", "4", "5", "6"})
        Me.SL_fa2.Location = New System.Drawing.Point(142, 181)
        Me.SL_fa2.Margin = New System.Windows.Forms.Padding(2)
        Me.SL_fa2.Name = "SL_fa2"
        Me.SL_fa2.Size = New System.Drawing.Size(58, 21)
        Me.SL_fa2.TabIndex = 64
        Me.SL_fa2.Text = "1"
        '
        'Label67
        '
        Me.Label67.AutoSize = True
        Me.Label67.Location = New System.Drawing.Point(299, 328)
        Me.Label67.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label67.Name = "Label67"
        Me.Label67.Size = New System.Drawing.Size(29, 13)
        Me.Label67.TabIndex = 63
        Me.Label67.Text = "(mm)"
        '
        'Label68
        '
        Me.Label68.AutoSize = True
        Me.Label68.Location = New System.Drawing.Point(299, 302)
        Me.Label68.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label68.Name = "Label68"
        Me.Label68.Size = New System.Drawing.Size(29, 13)
        Me.Label68.TabIndex = 62
        Me.Label68.Text = "(mm)"
        '
        'Label69
        '
        Me.Label69.AutoSize = True
        Me.Label69.Location = New System.Drawing.Point(299, 277)
        Me.Label69.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label69.Name = "Label69"
        Me.Label69.Size = New System.Drawing.Size(29, 13)
        Me.Label69.TabIndex = 61
        Me.Label69.Text = "(mm)"
        '
        'L2cc
        '
        Me.L2cc.Location = New System.Drawing.Point(182, 325)
        Me.L2cc.Margin = New System.Windows.Forms.Padding(2)
        Me.L2cc.Name = "L2cc"
        Me.L2cc.Size = New System.Drawing.Size(104, 20)
        Me.L2cc.TabIndex = 59
        Me.L2cc.Text = "660"
        '
        'Label70
        '
        Me.Label70.AutoSize = True
        Me.Label70.Location = New System.Drawing.Point(15, 326)
        Me.Label70.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label70.Name = "Label70"
        Me.Label70.Size = New System.Drawing.Size(84, 13)
        Me.Label70.TabIndex = 60
        Me.Label70.Text = "- Kích thước L2:"
        '
        'L1cc
        '
        Me.L1cc.Location = New System.Drawing.Point(182, 299)
        Me.L1cc.Margin = New System.Windows.Forms.Padding(2)
        Me.L1cc.Name = "L1cc"
        Me.L1cc.Size = New System.Drawing.Size(104, 20)
        Me.L1cc.TabIndex = 57
        Me.L1cc.Text = "1200"
        '
        'Label71
        '
        Me.Label71.AutoSize = True
        Me.Label71.Location = New System.Drawing.Point(15, 300)
        Me.Label71.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label71.Name = "Label71"
        Me.Label71.Size = New System.Drawing.Size(84, 13)
        Me.Label71.TabIndex = 58
        Me.Label71.Text = "- Kích thước L1:"
        '
        'hdamMB
        '
        Me.hdamMB.Location = New System.Drawing.Point(182, 273)
        Me.hdamMB.Margin = New System.Windows.Forms.Padding(2)
        Me.hdamMB.Name = "hdamMB"
        Me.hdamMB.Size = New System.Drawing.Size(104, 20)
        Me.hdamMB.TabIndex = 55
        Me.hdamMB.Text = "800"
        '
        'Label72
        '
        Me.Label72.AutoSize = True
        Me.Label72.Location = New System.Drawing.Point(15, 277)
        Me.Label72.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label72.Name = "Label72"
        Me.Label72.Size = New System.Drawing.Size(112, 13)
        Me.Label72.TabIndex = 56
        Me.Label72.Text = "- Cao dầm móng (HD):"
        '
        'Label66
        '
        Me.Label66.AutoSize = True
        Me.Label66.Location = New System.Drawing.Point(299, 131)
        Me.Label66.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label66.Name = "Label66"
        Me.Label66.Size = New System.Drawing.Size(29, 13)
        Me.Label66.TabIndex = 54
        Me.Label66.Text = "(mm)"
        '
        'Label65
        '
        Me.Label65.AutoSize = True
        Me.Label65.Location = New System.Drawing.Point(299, 105)
        Me.Label65.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label65.Name = "Label65"
        Me.Label65.Size = New System.Drawing.Size(29, 13)
        Me.Label65.TabIndex = 53
        Me.Label65.Text = "(mm)"
        '
        'Label64
        '
        Me.Label64.AutoSize = True
        Me.Label64.Location = New System.Drawing.Point(299, 79)
        Me.Label64.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label64.Name = "Label64"
        Me.Label64.Size = New System.Drawing.Size(29, 13)
        Me.Label64.TabIndex = 52
        Me.Label64.Text = "(mm)"
        '
        'Label63
        '
        Me.Label63.AutoSize = True
        Me.Label63.Location = New System.Drawing.Point(299, 53)
        Me.Label63.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label63.Name = "Label63"
        Me.Label63.Size = New System.Drawing.Size(29, 13)
        Me.Label63.TabIndex = 51
        Me.Label63.Text = "(mm)"
        '
        'Label62
        '
        Me.Label62.AutoSize = True
        Me.Label62.Location = New System.Drawing.Point(299, 28)
        Me.Label62.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label62.Name = "Label62"
        Me.Label62.Size = New System.Drawing.Size(29, 13)
        Me.Label62.TabIndex = 50
        Me.Label62.Text = "(mm)"
        '
        'A_fa_dai
        '
        Me.A_fa_dai.Location = New System.Drawing.Point(228, 238)
        Me.A_fa_dai.Margin = New System.Windows.Forms.Padding(2)
        Me.A_fa_dai.Name = "A_fa_dai"
        Me.A_fa_dai.Size = New System.Drawing.Size(58, 20)
        Me.A_fa_dai.TabIndex = 46
        Me.A_fa_dai.Text = "200"
        '
        'Label59
        '
        Me.Label59.AutoSize = True
        Me.Label59.Location = New System.Drawing.Point(205, 239)
        Me.Label59.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label59.Name = "Label59"
        Me.Label59.Size = New System.Drawing.Size(13, 13)
        Me.Label59.TabIndex = 49
        Me.Label59.Text = "a"
        '
        'Label60
        '
        Me.Label60.AutoSize = True
        Me.Label60.Font = New System.Drawing.Font("Symbol", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(2, Byte))
        Me.Label60.Location = New System.Drawing.Point(116, 239)
        Me.Label60.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label60.Name = "Label60"
        Me.Label60.Size = New System.Drawing.Size(18, 19)
        Me.Label60.TabIndex = 48
        Me.Label60.Text = "f"
        '
        'DK_fa_dai
        '
        Me.DK_fa_dai.FormattingEnabled = True
        Me.DK_fa_dai.Items.AddRange(New Object() {"6", "8", "10", "12", "14", "16", "18", "20", "22", "25", "28", "30"})
        Me.DK_fa_dai.Location = New System.Drawing.Point(142, 237)
        Me.DK_fa_dai.Margin = New System.Windows.Forms.Padding(2)
        Me.DK_fa_dai.Name = "DK_fa_dai"
        Me.DK_fa_dai.Size = New System.Drawing.Size(58, 21)
        Me.DK_fa_dai.TabIndex = 45
        Me.DK_fa_dai.Text = "6"
        '
        'Label61
        '
        Me.Label61.AutoSize = True
        Me.Label61.Location = New System.Drawing.Point(15, 240)
        Me.Label61.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label61.Name = "Label61"
        Me.Label61.Size = New System.Drawing.Size(70, 13)
        Me.Label61.TabIndex = 47
        Me.Label61.Text = "- Thép đai D:"
        '
        'Label58
        '
        Me.Label58.AutoSize = True
        Me.Label58.Location = New System.Drawing.Point(14, 215)
        Me.Label58.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label58.Name = "Label58"
        Me.Label58.Size = New System.Drawing.Size(91, 13)
        Me.Label58.TabIndex = 43
        Me.Label58.Text = "- Nhóm thép số 3:"
        '
        'Label56
        '
        Me.Label56.AutoSize = True
        Me.Label56.Location = New System.Drawing.Point(14, 186)
        Me.Label56.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label56.Name = "Label56"
        Me.Label56.Size = New System.Drawing.Size(91, 13)
        Me.Label56.TabIndex = 39
        Me.Label56.Text = "- Nhóm thép số 2:"
        '
        'SL_fa1
        '
        Me.SL_fa1.Enabled = False
        Me.SL_fa1.Location = New System.Drawing.Point(142, 154)
        Me.SL_fa1.Margin = New System.Windows.Forms.Padding(2)
        Me.SL_fa1.Name = "SL_fa1"
        Me.SL_fa1.Size = New System.Drawing.Size(58, 20)
        Me.SL_fa1.TabIndex = 33
        Me.SL_fa1.Text = "4"
        '
        'Label53
        '
        Me.Label53.AutoSize = True
        Me.Label53.Font = New System.Drawing.Font("Symbol", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(2, Byte))
        Me.Label53.Location = New System.Drawing.Point(204, 155)
        Me.Label53.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label53.Name = "Label53"
        Me.Label53.Size = New System.Drawing.Size(18, 19)
        Me.Label53.TabIndex = 36
        Me.Label53.Text = "f"
        '
        'DK_fa1
        '
        Me.DK_fa1.FormattingEnabled = True
        Me.DK_fa1.Items.AddRange(New Object() {"18", "20", "22", "25", "28", "30"})
        Me.DK_fa1.Location = New System.Drawing.Point(228, 153)
        Me.DK_fa1.Margin = New System.Windows.Forms.Padding(2)
        Me.DK_fa1.Name = "DK_fa1"
        Me.DK_fa1.Size = New System.Drawing.Size(58, 21)
        Me.DK_fa1.TabIndex = 34
        Me.DK_fa1.Text = "22"
        '
        'Label54
        '
        Me.Label54.AutoSize = True
        Me.Label54.Location = New System.Drawing.Point(14, 158)
        Me.Label54.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label54.Name = "Label54"
        Me.Label54.Size = New System.Drawing.Size(119, 13)
        Me.Label54.TabIndex = 35
        Me.Label54.Text = "- 4 thanh góc (Nhóm 1):"
        '
        'norlazo_ve
        '
        Me.norlazo_ve.Location = New System.Drawing.Point(182, 128)
        Me.norlazo_ve.Margin = New System.Windows.Forms.Padding(2)
        Me.norlazo_ve.Name = "norlazo_ve"
        Me.norlazo_ve.Size = New System.Drawing.Size(104, 20)
        Me.norlazo_ve.TabIndex = 11
        Me.norlazo_ve.Text = "50"
        '
        'Label52
        '
        Me.Label52.AutoSize = True
        Me.Label52.Location = New System.Drawing.Point(15, 129)
        Me.Label52.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label52.Name = "Label52"
        Me.Label52.Size = New System.Drawing.Size(78, 13)
        Me.Label52.TabIndex = 12
        Me.Label52.Text = "- Kích thước a:"
        '
        'Ycc
        '
        Me.Ycc.Location = New System.Drawing.Point(182, 102)
        Me.Ycc.Margin = New System.Windows.Forms.Padding(2)
        Me.Ycc.Name = "Ycc"
        Me.Ycc.Size = New System.Drawing.Size(104, 20)
        Me.Ycc.TabIndex = 9
        Me.Ycc.Text = "440"
        '
        'Label51
        '
        Me.Label51.AutoSize = True
        Me.Label51.Location = New System.Drawing.Point(15, 103)
        Me.Label51.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label51.Name = "Label51"
        Me.Label51.Size = New System.Drawing.Size(91, 13)
        Me.Label51.TabIndex = 10
        Me.Label51.Text = "- Kích thước Ycc:"
        '
        'Xcc
        '
        Me.Xcc.Location = New System.Drawing.Point(182, 76)
        Me.Xcc.Margin = New System.Windows.Forms.Padding(2)
        Me.Xcc.Name = "Xcc"
        Me.Xcc.Size = New System.Drawing.Size(104, 20)
        Me.Xcc.TabIndex = 7
        Me.Xcc.Text = "440"
        '
        'Label50
        '
        Me.Label50.AutoSize = True
        Me.Label50.Location = New System.Drawing.Point(15, 77)
        Me.Label50.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label50.Name = "Label50"
        Me.Label50.Size = New System.Drawing.Size(91, 13)
        Me.Label50.TabIndex = 8
        Me.Label50.Text = "- Kích thước Xcc:"
        '
        'So_luong_CC
        '
        Me.So_luong_CC.Location = New System.Drawing.Point(182, 50)
        Me.So_luong_CC.Margin = New System.Windows.Forms.Padding(2)
        Me.So_luong_CC.Name = "So_luong_CC"
        Me.So_luong_CC.Size = New System.Drawing.Size(104, 20)
        Me.So_luong_CC.TabIndex = 5
        Me.So_luong_CC.Text = "1"
        '
        'Label48
        '
        Me.Label48.AutoSize = True
        Me.Label48.Location = New System.Drawing.Point(15, 51)
        Me.Label48.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label48.Name = "Label48"
        Me.Label48.Size = New System.Drawing.Size(91, 13)
        Me.Label48.TabIndex = 6
        Me.Label48.Text = "- Số lượng cổ cột:"
        '
        'ten_CC
        '
        Me.ten_CC.Location = New System.Drawing.Point(182, 24)
        Me.ten_CC.Margin = New System.Windows.Forms.Padding(2)
        Me.ten_CC.Name = "ten_CC"
        Me.ten_CC.Size = New System.Drawing.Size(104, 20)
        Me.ten_CC.TabIndex = 3
        Me.ten_CC.Text = "CC1"
        '
        'Label49
        '
        Me.Label49.AutoSize = True
        Me.Label49.Location = New System.Drawing.Point(15, 28)
        Me.Label49.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label49.Name = "Label49"
        Me.Label49.Size = New System.Drawing.Size(68, 13)
        Me.Label49.TabIndex = 4
        Me.Label49.Text = "- Tên cổ cột:"
        '
        'GroupBox9
        '
        Me.GroupBox9.Controls.Add(Me.Cao_do_3)
        Me.GroupBox9.Controls.Add(Me.Cao_do_2)
        Me.GroupBox9.Controls.Add(Me.Cao_do_1)
        Me.GroupBox9.Controls.Add(Me.PictureBox4)
        Me.GroupBox9.ForeColor = System.Drawing.Color.White
        Me.GroupBox9.Location = New System.Drawing.Point(704, 3)
        Me.GroupBox9.Name = "GroupBox9"
        Me.GroupBox9.Size = New System.Drawing.Size(297, 360)
        Me.GroupBox9.TabIndex = 2
        Me.GroupBox9.TabStop = False
        Me.GroupBox9.Text = "Chi tiết mặt cắt cổ cột"
        '
        'Cao_do_3
        '
        Me.Cao_do_3.Location = New System.Drawing.Point(240, 289)
        Me.Cao_do_3.Margin = New System.Windows.Forms.Padding(2)
        Me.Cao_do_3.Name = "Cao_do_3"
        Me.Cao_do_3.Size = New System.Drawing.Size(41, 20)
        Me.Cao_do_3.TabIndex = 68
        Me.Cao_do_3.Text = "-2000"
        '
        'Cao_do_2
        '
        Me.Cao_do_2.Location = New System.Drawing.Point(240, 184)
        Me.Cao_do_2.Margin = New System.Windows.Forms.Padding(2)
        Me.Cao_do_2.Name = "Cao_do_2"
        Me.Cao_do_2.Size = New System.Drawing.Size(41, 20)
        Me.Cao_do_2.TabIndex = 67
        Me.Cao_do_2.Text = "-1200"
        '
        'Cao_do_1
        '
        Me.Cao_do_1.Location = New System.Drawing.Point(240, 28)
        Me.Cao_do_1.Margin = New System.Windows.Forms.Padding(2)
        Me.Cao_do_1.Name = "Cao_do_1"
        Me.Cao_do_1.Size = New System.Drawing.Size(41, 20)
        Me.Cao_do_1.TabIndex = 66
        Me.Cao_do_1.Text = "0"
        '
        'PictureBox4
        '
        Me.PictureBox4.Image = My.Resources.Resources._33333
        Me.PictureBox4.Location = New System.Drawing.Point(6, 15)
        Me.PictureBox4.Name = "PictureBox4"
        Me.PictureBox4.Size = New System.Drawing.Size(285, 339)
        Me.PictureBox4.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.PictureBox4.TabIndex = 0
        Me.PictureBox4.TabStop = False
        '
        'GroupBox8
        '
        Me.GroupBox8.Controls.Add(Me.PictureBox3)
        Me.GroupBox8.ForeColor = System.Drawing.Color.White
        Me.GroupBox8.Location = New System.Drawing.Point(405, 3)
        Me.GroupBox8.Name = "GroupBox8"
        Me.GroupBox8.Size = New System.Drawing.Size(248, 233)
        Me.GroupBox8.TabIndex = 1
        Me.GroupBox8.TabStop = False
        Me.GroupBox8.Text = "Chi tiết mặt cắt cổ cột"
        '
        'PictureBox3
        '
        Me.PictureBox3.Image = My.Resources.Resources._1111
        Me.PictureBox3.Location = New System.Drawing.Point(6, 15)
        Me.PictureBox3.Name = "PictureBox3"
        Me.PictureBox3.Size = New System.Drawing.Size(236, 209)
        Me.PictureBox3.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.PictureBox3.TabIndex = 0
        Me.PictureBox3.TabStop = False
        '
        'Label57
        '
        Me.Label57.AutoSize = True
        Me.Label57.Font = New System.Drawing.Font("Symbol", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(2, Byte))
        Me.Label57.Location = New System.Drawing.Point(588, 312)
        Me.Label57.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label57.Name = "Label57"
        Me.Label57.Size = New System.Drawing.Size(18, 19)
        Me.Label57.TabIndex = 44
        Me.Label57.Text = "f"
        '
        'DK_fa3
        '
        Me.DK_fa3.Enabled = False
        Me.DK_fa3.FormattingEnabled = True
        Me.DK_fa3.Items.AddRange(New Object() {"18", "20", "22", "25", "28", "30"})
        Me.DK_fa3.Location = New System.Drawing.Point(612, 310)
        Me.DK_fa3.Margin = New System.Windows.Forms.Padding(2)
        Me.DK_fa3.Name = "DK_fa3"
        Me.DK_fa3.Size = New System.Drawing.Size(58, 21)
        Me.DK_fa3.TabIndex = 42
        Me.DK_fa3.Text = "22"
        '
        'Label55
        '
        Me.Label55.AutoSize = True
        Me.Label55.Font = New System.Drawing.Font("Symbol", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(2, Byte))
        Me.Label55.Location = New System.Drawing.Point(588, 283)
        Me.Label55.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label55.Name = "Label55"
        Me.Label55.Size = New System.Drawing.Size(18, 19)
        Me.Label55.TabIndex = 40
        Me.Label55.Text = "f"
        '
        'DK_fa2
        '
        Me.DK_fa2.Enabled = False
        Me.DK_fa2.FormattingEnabled = True
        Me.DK_fa2.Items.AddRange(New Object() {"18", "20", "22", "25", "28", "30"})
        Me.DK_fa2.Location = New System.Drawing.Point(612, 281)
        Me.DK_fa2.Margin = New System.Windows.Forms.Padding(2)
        Me.DK_fa2.Name = "DK_fa2"
        Me.DK_fa2.Size = New System.Drawing.Size(58, 21)
        Me.DK_fa2.TabIndex = 38
        Me.DK_fa2.Text = "22"
        '
        'txtB1
        '
        Me.txtB1.Location = New System.Drawing.Point(750, 293)
        Me.txtB1.Margin = New System.Windows.Forms.Padding(2)
        Me.txtB1.Name = "txtB1"
        Me.txtB1.Size = New System.Drawing.Size(58, 19)
        Me.txtB1.TabIndex = 1
        Me.txtB1.Text = "900"
        '
        'txt_KhoangCach
        '
        Me.txt_KhoangCach.Location = New System.Drawing.Point(563, 92)
        Me.txt_KhoangCach.Margin = New System.Windows.Forms.Padding(2)
        Me.txt_KhoangCach.Name = "txt_KhoangCach"
        Me.txt_KhoangCach.Size = New System.Drawing.Size(52, 19)
        Me.txt_KhoangCach.TabIndex = 16
        Me.txt_KhoangCach.Text = "3900"
        '
        'LinkLabel1
        '
        Me.LinkLabel1.AutoSize = True
        Me.LinkLabel1.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Italic, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LinkLabel1.Location = New System.Drawing.Point(907, 50)
        Me.LinkLabel1.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.LinkLabel1.Name = "LinkLabel1"
        Me.LinkLabel1.Size = New System.Drawing.Size(122, 15)
        Me.LinkLabel1.TabIndex = 76
        Me.LinkLabel1.TabStop = True
        Me.LinkLabel1.Text = Module_vallavan.link_WB
        '
        'btnPick
        '
        Me.btnPick.Location = New System.Drawing.Point(710, 220)
        Me.btnPick.Margin = New System.Windows.Forms.Padding(2)
        Me.btnPick.Name = "btnPick"
        Me.btnPick.Size = New System.Drawing.Size(51, 23)
        Me.btnPick.TabIndex = 28
        Me.btnPick.Text = "..."
        Me.btnPick.UseVisualStyleBackColor = True
        '
        'txtL
        '
        Me.txtL.Enabled = False
        Me.txtL.Location = New System.Drawing.Point(771, 138)
        Me.txtL.Margin = New System.Windows.Forms.Padding(2)
        Me.txtL.Name = "txtL"
        Me.txtL.Size = New System.Drawing.Size(52, 19)
        Me.txtL.TabIndex = 0
        Me.txtL.Text = "3600"
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(829, 136)
        Me.Label6.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(29, 13)
        Me.Label6.TabIndex = 10
        Me.Label6.Text = "(mm)"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(650, 136)
        Me.Label3.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(87, 13)
        Me.Label3.TabIndex = 4
        Me.Label3.Text = "- Tổng chiều dài:"
        '
        'ListView1
        '
        Me.ListView1.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader15, Me.ColumnHeader16})
        Me.ListView1.FullRowSelect = True
        Me.ListView1.GridLines = True
        Me.ListView1.Location = New System.Drawing.Point(750, 636)
        Me.ListView1.Margin = New System.Windows.Forms.Padding(2)
        Me.ListView1.Name = "ListView1"
        Me.ListView1.Size = New System.Drawing.Size(471, 68)
        Me.ListView1.TabIndex = 79
        Me.ListView1.UseCompatibleStateImageBehavior = False
        Me.ListView1.View = System.Windows.Forms.View.Details
        '
        'ColumnHeader15
        '
        Me.ColumnHeader15.Text = "Đường kính"
        Me.ColumnHeader15.Width = 123
        '
        'ColumnHeader16
        '
        Me.ColumnHeader16.Text = "Trọng lượng"
        Me.ColumnHeader16.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.ColumnHeader16.Width = 151
        '
        'Label42
        '
        Me.Label42.AutoSize = True
        Me.Label42.Location = New System.Drawing.Point(659, 224)
        Me.Label42.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label42.Name = "Label42"
        Me.Label42.Size = New System.Drawing.Size(38, 13)
        Me.Label42.TabIndex = 5
        Me.Label42.Text = "Chọn: "
        '
        'Liv_MB
        '
        Me.Liv_MB.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader1, Me.ColumnHeader2, Me.ColumnHeader3, Me.ColumnHeader4, Me.ColumnHeader5})
        Me.Liv_MB.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.Liv_MB.GridLines = True
        Me.Liv_MB.Location = New System.Drawing.Point(695, 467)
        Me.Liv_MB.Margin = New System.Windows.Forms.Padding(2)
        Me.Liv_MB.Name = "Liv_MB"
        Me.Liv_MB.Size = New System.Drawing.Size(565, 160)
        Me.Liv_MB.TabIndex = 80
        Me.Liv_MB.UseCompatibleStateImageBehavior = False
        Me.Liv_MB.View = System.Windows.Forms.View.Details
        '
        'ColumnHeader1
        '
        Me.ColumnHeader1.Text = "Tên trục"
        Me.ColumnHeader1.Width = 75
        '
        'ColumnHeader2
        '
        Me.ColumnHeader2.Text = "Khoảng cách"
        Me.ColumnHeader2.Width = 102
        '
        'ColumnHeader3
        '
        Me.ColumnHeader3.Text = "Tọa độ"
        Me.ColumnHeader3.Width = 92
        '
        'ColumnHeader4
        '
        Me.ColumnHeader4.Text = "Rộng cổ cột"
        Me.ColumnHeader4.Width = 104
        '
        'ColumnHeader5
        '
        Me.ColumnHeader5.Text = "Mép trái cổ cột đến tim trục"
        Me.ColumnHeader5.Width = 187
        '
        'btn_Export
        '
        Me.btn_Export.Location = New System.Drawing.Point(534, 157)
        Me.btn_Export.Margin = New System.Windows.Forms.Padding(2)
        Me.btn_Export.Name = "btn_Export"
        Me.btn_Export.Size = New System.Drawing.Size(81, 46)
        Me.btn_Export.TabIndex = 81
        Me.btn_Export.Text = "Export"
        Me.btn_Export.UseVisualStyleBackColor = True
        '
        'btn_Import
        '
        Me.btn_Import.Location = New System.Drawing.Point(638, 157)
        Me.btn_Import.Margin = New System.Windows.Forms.Padding(2)
        Me.btn_Import.Name = "btn_Import"
        Me.btn_Import.Size = New System.Drawing.Size(81, 46)
        Me.btn_Import.TabIndex = 82
        Me.btn_Import.Text = "Import"
        Me.btn_Import.UseVisualStyleBackColor = True
        '
        'txtdktruc
        '
        Me.txtdktruc.Location = New System.Drawing.Point(810, 159)
        Me.txtdktruc.Margin = New System.Windows.Forms.Padding(2)
        Me.txtdktruc.Name = "txtdktruc"
        Me.txtdktruc.Size = New System.Drawing.Size(58, 19)
        Me.txtdktruc.TabIndex = 83
        Me.txtdktruc.Text = "7"
        '
        'Label46
        '
        Me.Label46.AutoSize = True
        Me.Label46.Location = New System.Drawing.Point(730, 163)
        Me.Label46.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label46.Name = "Label46"
        Me.Label46.Size = New System.Drawing.Size(63, 13)
        Me.Label46.TabIndex = 85
        Me.Label46.Text = "đường kính"
        '
        'LinkLabel111
        '
        Me.LinkLabel111.AutoSize = True
        Me.LinkLabel111.BackColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.LinkLabel111.DisabledLinkColor = System.Drawing.Color.Orange
        Me.LinkLabel111.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.2!, CType((System.Drawing.FontStyle.Bold Or System.Drawing.FontStyle.Italic), System.Drawing.FontStyle), System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LinkLabel111.ForeColor = System.Drawing.SystemColors.ActiveCaptionText
        Me.LinkLabel111.LinkColor = System.Drawing.Color.Yellow
        Me.LinkLabel111.Location = New System.Drawing.Point(721, 5)
        Me.LinkLabel111.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.LinkLabel111.Name = "LinkLabel111"
        Me.LinkLabel111.Size = New System.Drawing.Size(291, 17)
        Me.LinkLabel111.TabIndex = 96
        Me.LinkLabel111.TabStop = True
        Me.LinkLabel111.Text = "Link video hướng dẫn vẽ móng băng ..."
        Me.LinkLabel111.VisitedLinkColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(0, Byte), Integer))
        '
        'frm_MongBang
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.ClientSize = New System.Drawing.Size(1124, 465)
        Me.Controls.Add(Me.LinkLabel111)
        Me.Controls.Add(Me.TabControl1)
        Me.Controls.Add(Me.LinkLabel1)
        Me.Controls.Add(Me.Label46)
        Me.Controls.Add(Me.txtdktruc)
        Me.Controls.Add(Me.btn_Import)
        Me.Controls.Add(Me.btn_Export)
        Me.Controls.Add(Me.Liv_MB)
        Me.Controls.Add(Me.btnPick)
        Me.Controls.Add(Me.txt_KhoangCach)
        Me.Controls.Add(Me.ListView1)
        Me.Controls.Add(Me.txtB1)
        Me.Controls.Add(Me.Label42)
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.txtL)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.DK_fa2)
        Me.Controls.Add(Me.Label55)
        Me.Controls.Add(Me.DK_fa3)
        Me.Controls.Add(Me.Label57)
        Me.Font = New System.Drawing.Font("Microsoft Sans Serif", 7.8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Margin = New System.Windows.Forms.Padding(2)
        Me.MaximizeBox = False
        Me.Name = "frm_MongBang"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Thiết kế móng băng..."
        Me.TabControl1.ResumeLayout(False)
        Me.TabPage1.ResumeLayout(False)
        Me.TabPage1.PerformLayout()
        Me.GroupBox7.ResumeLayout(False)
        Me.GroupBox7.PerformLayout()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        CType(Me.PicMB, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabPage2.ResumeLayout(False)
        Me.TabPage2.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.GroupBox6.ResumeLayout(False)
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PIC_VIEN, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox5.ResumeLayout(False)
        Me.GroupBox5.PerformLayout()
        Me.GroupBox4.ResumeLayout(False)
        Me.GroupBox4.PerformLayout()
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox3.PerformLayout()
        Me.TabPage3.ResumeLayout(False)
        Me.GroupBox10.ResumeLayout(False)
        Me.GroupBox10.PerformLayout()
        Me.GroupBox9.ResumeLayout(False)
        Me.GroupBox9.PerformLayout()
        CType(Me.PictureBox4, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox8.ResumeLayout(False)
        CType(Me.PictureBox3, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

#End Region

End Class
