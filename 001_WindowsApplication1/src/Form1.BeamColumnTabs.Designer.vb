Partial Class Form1
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Form1))
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.lbl6 = New System.Windows.Forms.Label()
        Me.txtBEAM_Asc = New System.Windows.Forms.TextBox()
        Me.Label19 = New System.Windows.Forms.Label()
        Me.txtBEAM_As = New System.Windows.Forms.TextBox()
        Me.Label17 = New System.Windows.Forms.Label()
        Me.txtBEAM_Mmax = New System.Windows.Forms.TextBox()
        Me.Label16 = New System.Windows.Forms.Label()
        Me.txtBEAM_Q = New System.Windows.Forms.TextBox()
        Me.Label15 = New System.Windows.Forms.Label()
        Me.txtBEAM_q_tong = New System.Windows.Forms.TextBox()
        Me.Label14 = New System.Windows.Forms.Label()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.Label28 = New System.Windows.Forms.Label()
        Me.txtBEAM_Ls = New System.Windows.Forms.TextBox()
        Me.Label27 = New System.Windows.Forms.Label()
        Me.Label26 = New System.Windows.Forms.Label()
        Me.Label23 = New System.Windows.Forms.Label()
        Me.Label22 = New System.Windows.Forms.Label()
        Me.Label21 = New System.Windows.Forms.Label()
        Me.Label20 = New System.Windows.Forms.Label()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.txtBeam_Ac = New System.Windows.Forms.TextBox()
        Me.Label25 = New System.Windows.Forms.Label()
        Me.txtBEAM_a = New System.Windows.Forms.TextBox()
        Me.Label18 = New System.Windows.Forms.Label()
        Me.txtBEAM_k = New System.Windows.Forms.TextBox()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.cboBeamType = New System.Windows.Forms.ComboBox()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.txtBEAM_qt = New System.Windows.Forms.TextBox()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.txtBEAM_qs = New System.Windows.Forms.TextBox()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.txtBEAM_Hs = New System.Windows.Forms.TextBox()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.txtBEAM_Ld = New System.Windows.Forms.TextBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.txtBEAM_H = New System.Windows.Forms.TextBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.txtBEAM_B = New System.Windows.Forms.TextBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.cboCapDoBen = New System.Windows.Forms.ComboBox()
        Me.cboNhomThep = New System.Windows.Forms.ComboBox()
        Me.Label30 = New System.Windows.Forms.Label()
        Me.Label31 = New System.Windows.Forms.Label()
        Me.GroupBox4 = New System.Windows.Forms.GroupBox()
        Me.Label29 = New System.Windows.Forms.Label()
        Me.txtAh = New System.Windows.Forms.TextBox()
        Me.chkTinhCotKep = New System.Windows.Forms.CheckBox()
        Me.btn_Tinh = New System.Windows.Forms.Button()
        Me.dataMAT_info = New System.Windows.Forms.DataGridView()
        Me.Column1 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column6 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column10 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.lbl1 = New System.Windows.Forms.Label()
        Me.GroupBox5 = New System.Windows.Forms.GroupBox()
        Me.lbl5 = New System.Windows.Forms.Label()
        Me.lbl4 = New System.Windows.Forms.Label()
        Me.lbl3 = New System.Windows.Forms.Label()
        Me.lbl2 = New System.Windows.Forms.Label()
        Me.btn_bang_tra_thep = New System.Windows.Forms.Button()
        Me.PictureBox1 = New System.Windows.Forms.PictureBox()
        Me.pic_2_ngam = New System.Windows.Forms.PictureBox()
        Me.pic_2_goi = New System.Windows.Forms.PictureBox()
        Me.pic_1_ngam = New System.Windows.Forms.PictureBox()
        Me.PictureBox2 = New System.Windows.Forms.PictureBox()
        Me.TabControl1 = New System.Windows.Forms.TabControl()
        Me.TabPage1 = New System.Windows.Forms.TabPage()
        Me.TabPage2 = New System.Windows.Forms.TabPage()
        Me.PictureBox3 = New System.Windows.Forms.PictureBox()
        Me.GroupBox7 = New System.Windows.Forms.GroupBox()
        Me.Label24 = New System.Windows.Forms.Label()
        Me.txtBeam2_Asc = New System.Windows.Forms.TextBox()
        Me.Label32 = New System.Windows.Forms.Label()
        Me.txtBeam2_As = New System.Windows.Forms.TextBox()
        Me.Label33 = New System.Windows.Forms.Label()
        Me.GroupBox8 = New System.Windows.Forms.GroupBox()
        Me.Label40 = New System.Windows.Forms.Label()
        Me.Label41 = New System.Windows.Forms.Label()
        Me.Label42 = New System.Windows.Forms.Label()
        Me.Label43 = New System.Windows.Forms.Label()
        Me.Label44 = New System.Windows.Forms.Label()
        Me.txtBeam2_Aoc = New System.Windows.Forms.TextBox()
        Me.Label46 = New System.Windows.Forms.Label()
        Me.txtBeam2_Ao = New System.Windows.Forms.TextBox()
        Me.Label47 = New System.Windows.Forms.Label()
        Me.txtBeam2_M = New System.Windows.Forms.TextBox()
        Me.Label53 = New System.Windows.Forms.Label()
        Me.txtBeam2_H = New System.Windows.Forms.TextBox()
        Me.Label54 = New System.Windows.Forms.Label()
        Me.txtBeam2_B = New System.Windows.Forms.TextBox()
        Me.Label55 = New System.Windows.Forms.Label()
        Me.Button1 = New System.Windows.Forms.Button()
        Me.Button2 = New System.Windows.Forms.Button()
        Me.TabPage3 = New System.Windows.Forms.TabPage()
        Me.PictureBox4 = New System.Windows.Forms.PictureBox()
        Me.btn_Tinh_BH_Dam = New System.Windows.Forms.Button()
        Me.GroupBox6 = New System.Windows.Forms.GroupBox()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.cob_Loai_Dam = New System.Windows.Forms.ComboBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label69 = New System.Windows.Forms.Label()
        Me.txt_Bdb = New System.Windows.Forms.TextBox()
        Me.Label72 = New System.Windows.Forms.Label()
        Me.Label74 = New System.Windows.Forms.Label()
        Me.txt_Hdb = New System.Windows.Forms.TextBox()
        Me.Label71 = New System.Windows.Forms.Label()
        Me.Label34 = New System.Windows.Forms.Label()
        Me.Label35 = New System.Windows.Forms.Label()
        Me.Label36 = New System.Windows.Forms.Label()
        Me.Label48 = New System.Windows.Forms.Label()
        Me.txt_B1 = New System.Windows.Forms.TextBox()
        Me.txt_B22 = New System.Windows.Forms.Label()
        Me.Label51 = New System.Windows.Forms.Label()
        Me.Label58 = New System.Windows.Forms.Label()
        Me.txt_Bd = New System.Windows.Forms.TextBox()
        Me.txt_B11 = New System.Windows.Forms.Label()
        Me.Label68 = New System.Windows.Forms.Label()
        Me.txt_B2 = New System.Windows.Forms.TextBox()
        Me.Label70 = New System.Windows.Forms.Label()
        Me.Label66 = New System.Windows.Forms.Label()
        Me.Label60 = New System.Windows.Forms.Label()
        Me.Label65 = New System.Windows.Forms.Label()
        Me.Label45 = New System.Windows.Forms.Label()
        Me.txt_L1 = New System.Windows.Forms.TextBox()
        Me.txt_L22 = New System.Windows.Forms.Label()
        Me.Label50 = New System.Windows.Forms.Label()
        Me.Label59 = New System.Windows.Forms.Label()
        Me.txt_Hd = New System.Windows.Forms.TextBox()
        Me.txt_L11 = New System.Windows.Forms.Label()
        Me.txt_Ldam = New System.Windows.Forms.TextBox()
        Me.Label39 = New System.Windows.Forms.Label()
        Me.Label61 = New System.Windows.Forms.Label()
        Me.Label62 = New System.Windows.Forms.Label()
        Me.txt_L2 = New System.Windows.Forms.TextBox()
        Me.Label37 = New System.Windows.Forms.Label()
        Me.Label52 = New System.Windows.Forms.Label()
        Me.TabPage4 = New System.Windows.Forms.TabPage()
        Me.PictureBox5 = New System.Windows.Forms.PictureBox()
        Me.btn_Chon_TD_Cot = New System.Windows.Forms.Button()
        Me.GroupBox9 = New System.Windows.Forms.GroupBox()
        Me.Label79 = New System.Windows.Forms.Label()
        Me.txt_tai_trongTB = New System.Windows.Forms.TextBox()
        Me.Label78 = New System.Windows.Forms.Label()
        Me.Label76 = New System.Windows.Forms.Label()
        Me.txt_H_cot = New System.Windows.Forms.TextBox()
        Me.Label77 = New System.Windows.Forms.Label()
        Me.Label57 = New System.Windows.Forms.Label()
        Me.txt_B_cot = New System.Windows.Forms.TextBox()
        Me.Label63 = New System.Windows.Forms.Label()
        Me.Label38 = New System.Windows.Forms.Label()
        Me.txt_Dien_tich_cot = New System.Windows.Forms.TextBox()
        Me.Label56 = New System.Windows.Forms.Label()
        Me.Label64 = New System.Windows.Forms.Label()
        Me.txt_Tong_tai_trong = New System.Windows.Forms.TextBox()
        Me.Label75 = New System.Windows.Forms.Label()
        Me.Label67 = New System.Windows.Forms.Label()
        Me.txt_Dien_Chiu_Tai_Cot = New System.Windows.Forms.TextBox()
        Me.Label73 = New System.Windows.Forms.Label()
        Me.txt_An_toan_BT = New System.Windows.Forms.TextBox()
        Me.Label49 = New System.Windows.Forms.Label()
        Me.cob_cap_do_ben_bt = New System.Windows.Forms.ComboBox()
        Me.Label96 = New System.Windows.Forms.Label()
        Me.Label86 = New System.Windows.Forms.Label()
        Me.txt_Nen_BT = New System.Windows.Forms.TextBox()
        Me.Label92 = New System.Windows.Forms.Label()
        Me.GroupBox3.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.GroupBox4.SuspendLayout()
        CType(Me.dataMAT_info, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox5.SuspendLayout()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.pic_2_ngam, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.pic_2_goi, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.pic_1_ngam, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBox2, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabControl1.SuspendLayout()
        Me.TabPage1.SuspendLayout()
        Me.TabPage2.SuspendLayout()
        CType(Me.PictureBox3, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox7.SuspendLayout()
        Me.GroupBox8.SuspendLayout()
        Me.TabPage3.SuspendLayout()
        CType(Me.PictureBox4, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox6.SuspendLayout()
        Me.TabPage4.SuspendLayout()
        CType(Me.PictureBox5, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox9.SuspendLayout()
        Me.SuspendLayout()
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.lbl6)
        Me.GroupBox3.Controls.Add(Me.txtBEAM_Asc)
        Me.GroupBox3.Controls.Add(Me.Label19)
        Me.GroupBox3.Controls.Add(Me.txtBEAM_As)
        Me.GroupBox3.Controls.Add(Me.Label17)
        Me.GroupBox3.Controls.Add(Me.txtBEAM_Mmax)
        Me.GroupBox3.Controls.Add(Me.Label16)
        Me.GroupBox3.Controls.Add(Me.txtBEAM_Q)
        Me.GroupBox3.Controls.Add(Me.Label15)
        Me.GroupBox3.Controls.Add(Me.txtBEAM_q_tong)
        Me.GroupBox3.Controls.Add(Me.Label14)
        Me.GroupBox3.ForeColor = System.Drawing.Color.White
        Me.GroupBox3.Location = New System.Drawing.Point(300, 13)
        Me.GroupBox3.Margin = New System.Windows.Forms.Padding(2)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Padding = New System.Windows.Forms.Padding(2)
        Me.GroupBox3.Size = New System.Drawing.Size(224, 209)
        Me.GroupBox3.TabIndex = 4
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "Kết quả tính toán"
        '
        'lbl6
        '
        Me.lbl6.AutoSize = True
        Me.lbl6.ForeColor = System.Drawing.Color.White
        Me.lbl6.Location = New System.Drawing.Point(8, 183)
        Me.lbl6.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.lbl6.Name = "lbl6"
        Me.lbl6.Size = New System.Drawing.Size(94, 13)
        Me.lbl6.TabIndex = 58
        Me.lbl6.Text = "- Hàm lượng thép :"
        '
        'txtBEAM_Asc
        '
        Me.txtBEAM_Asc.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(163, Byte))
        Me.txtBEAM_Asc.Location = New System.Drawing.Point(160, 145)
        Me.txtBEAM_Asc.Margin = New System.Windows.Forms.Padding(2)
        Me.txtBEAM_Asc.Name = "txtBEAM_Asc"
        Me.txtBEAM_Asc.Size = New System.Drawing.Size(52, 21)
        Me.txtBEAM_Asc.TabIndex = 48
        Me.txtBEAM_Asc.Text = "0"
        Me.txtBEAM_Asc.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label19
        '
        Me.Label19.AutoSize = True
        Me.Label19.Location = New System.Drawing.Point(8, 150)
        Me.Label19.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label19.Name = "Label19"
        Me.Label19.Size = New System.Drawing.Size(130, 13)
        Me.Label19.TabIndex = 47
        Me.Label19.Text = "- Diện tích thép As' (cm2):"
        '
        'txtBEAM_As
        '
        Me.txtBEAM_As.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(163, Byte))
        Me.txtBEAM_As.Location = New System.Drawing.Point(160, 112)
        Me.txtBEAM_As.Margin = New System.Windows.Forms.Padding(2)
        Me.txtBEAM_As.Name = "txtBEAM_As"
        Me.txtBEAM_As.Size = New System.Drawing.Size(52, 21)
        Me.txtBEAM_As.TabIndex = 46
        Me.txtBEAM_As.Text = "0"
        Me.txtBEAM_As.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label17
        '
        Me.Label17.AutoSize = True
        Me.Label17.Location = New System.Drawing.Point(8, 118)
        Me.Label17.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label17.Name = "Label17"
        Me.Label17.Size = New System.Drawing.Size(128, 13)
        Me.Label17.TabIndex = 45
        Me.Label17.Text = "- Diện tích thép As (cm2):"
        '
        'txtBEAM_Mmax
        '
        Me.txtBEAM_Mmax.Location = New System.Drawing.Point(160, 81)
        Me.txtBEAM_Mmax.Margin = New System.Windows.Forms.Padding(2)
        Me.txtBEAM_Mmax.Name = "txtBEAM_Mmax"
        Me.txtBEAM_Mmax.Size = New System.Drawing.Size(52, 20)
        Me.txtBEAM_Mmax.TabIndex = 44
        Me.txtBEAM_Mmax.Text = "0"
        Me.txtBEAM_Mmax.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label16
        '
        Me.Label16.AutoSize = True
        Me.Label16.Location = New System.Drawing.Point(8, 86)
        Me.Label16.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label16.Name = "Label16"
        Me.Label16.Size = New System.Drawing.Size(68, 13)
        Me.Label16.TabIndex = 43
        Me.Label16.Text = "- Mmax (Tm):"
        '
        'txtBEAM_Q
        '
        Me.txtBEAM_Q.Location = New System.Drawing.Point(160, 50)
        Me.txtBEAM_Q.Margin = New System.Windows.Forms.Padding(2)
        Me.txtBEAM_Q.Name = "txtBEAM_Q"
        Me.txtBEAM_Q.Size = New System.Drawing.Size(52, 20)
        Me.txtBEAM_Q.TabIndex = 42
        Me.txtBEAM_Q.Text = "0"
        Me.txtBEAM_Q.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label15
        '
        Me.Label15.AutoSize = True
        Me.Label15.Location = New System.Drawing.Point(8, 54)
        Me.Label15.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New System.Drawing.Size(40, 13)
        Me.Label15.TabIndex = 41
        Me.Label15.Text = "- Q (T):"
        '
        'txtBEAM_q_tong
        '
        Me.txtBEAM_q_tong.Location = New System.Drawing.Point(160, 20)
        Me.txtBEAM_q_tong.Margin = New System.Windows.Forms.Padding(2)
        Me.txtBEAM_q_tong.Name = "txtBEAM_q_tong"
        Me.txtBEAM_q_tong.Size = New System.Drawing.Size(52, 20)
        Me.txtBEAM_q_tong.TabIndex = 40
        Me.txtBEAM_q_tong.Text = "0"
        Me.txtBEAM_q_tong.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label14
        '
        Me.Label14.AutoSize = True
        Me.Label14.Location = New System.Drawing.Point(8, 23)
        Me.Label14.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(53, 13)
        Me.Label14.TabIndex = 39
        Me.Label14.Text = "- Q (T/m):"
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.Label28)
        Me.GroupBox2.Controls.Add(Me.txtBEAM_Ls)
        Me.GroupBox2.Controls.Add(Me.Label27)
        Me.GroupBox2.Controls.Add(Me.Label26)
        Me.GroupBox2.Controls.Add(Me.Label23)
        Me.GroupBox2.Controls.Add(Me.Label22)
        Me.GroupBox2.Controls.Add(Me.Label21)
        Me.GroupBox2.Controls.Add(Me.Label20)
        Me.GroupBox2.Controls.Add(Me.Label13)
        Me.GroupBox2.Controls.Add(Me.Label10)
        Me.GroupBox2.Controls.Add(Me.Label5)
        Me.GroupBox2.Controls.Add(Me.txtBeam_Ac)
        Me.GroupBox2.Controls.Add(Me.Label25)
        Me.GroupBox2.Controls.Add(Me.txtBEAM_a)
        Me.GroupBox2.Controls.Add(Me.Label18)
        Me.GroupBox2.Controls.Add(Me.txtBEAM_k)
        Me.GroupBox2.Controls.Add(Me.Label12)
        Me.GroupBox2.Controls.Add(Me.cboBeamType)
        Me.GroupBox2.Controls.Add(Me.Label11)
        Me.GroupBox2.Controls.Add(Me.txtBEAM_qt)
        Me.GroupBox2.Controls.Add(Me.Label9)
        Me.GroupBox2.Controls.Add(Me.txtBEAM_qs)
        Me.GroupBox2.Controls.Add(Me.Label8)
        Me.GroupBox2.Controls.Add(Me.txtBEAM_Hs)
        Me.GroupBox2.Controls.Add(Me.Label7)
        Me.GroupBox2.Controls.Add(Me.txtBEAM_Ld)
        Me.GroupBox2.Controls.Add(Me.Label3)
        Me.GroupBox2.Controls.Add(Me.txtBEAM_H)
        Me.GroupBox2.Controls.Add(Me.Label2)
        Me.GroupBox2.Controls.Add(Me.txtBEAM_B)
        Me.GroupBox2.Controls.Add(Me.Label1)
        Me.GroupBox2.ForeColor = System.Drawing.Color.White
        Me.GroupBox2.Location = New System.Drawing.Point(11, 13)
        Me.GroupBox2.Margin = New System.Windows.Forms.Padding(2)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Padding = New System.Windows.Forms.Padding(2)
        Me.GroupBox2.Size = New System.Drawing.Size(277, 371)
        Me.GroupBox2.TabIndex = 3
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Thông số cấu kiện"
        '
        'Label28
        '
        Me.Label28.AutoSize = True
        Me.Label28.Location = New System.Drawing.Point(230, 308)
        Me.Label28.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label28.Name = "Label28"
        Me.Label28.Size = New System.Drawing.Size(33, 13)
        Me.Label28.TabIndex = 56
        Me.Label28.Text = "(T/m)"
        '
        'txtBEAM_Ls
        '
        Me.txtBEAM_Ls.Location = New System.Drawing.Point(170, 215)
        Me.txtBEAM_Ls.Margin = New System.Windows.Forms.Padding(2)
        Me.txtBEAM_Ls.Name = "txtBEAM_Ls"
        Me.txtBEAM_Ls.Size = New System.Drawing.Size(53, 20)
        Me.txtBEAM_Ls.TabIndex = 7
        Me.txtBEAM_Ls.Text = "3600"
        Me.txtBEAM_Ls.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label27
        '
        Me.Label27.AutoSize = True
        Me.Label27.Location = New System.Drawing.Point(230, 278)
        Me.Label27.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label27.Name = "Label27"
        Me.Label27.Size = New System.Drawing.Size(33, 13)
        Me.Label27.TabIndex = 55
        Me.Label27.Text = "(T/m)"
        '
        'Label26
        '
        Me.Label26.AutoSize = True
        Me.Label26.Location = New System.Drawing.Point(230, 248)
        Me.Label26.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label26.Name = "Label26"
        Me.Label26.Size = New System.Drawing.Size(29, 13)
        Me.Label26.TabIndex = 54
        Me.Label26.Text = "(mm)"
        '
        'Label23
        '
        Me.Label23.AutoSize = True
        Me.Label23.Location = New System.Drawing.Point(230, 219)
        Me.Label23.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label23.Name = "Label23"
        Me.Label23.Size = New System.Drawing.Size(29, 13)
        Me.Label23.TabIndex = 52
        Me.Label23.Text = "(mm)"
        '
        'Label22
        '
        Me.Label22.AutoSize = True
        Me.Label22.Location = New System.Drawing.Point(230, 188)
        Me.Label22.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label22.Name = "Label22"
        Me.Label22.Size = New System.Drawing.Size(29, 13)
        Me.Label22.TabIndex = 51
        Me.Label22.Text = "(mm)"
        '
        'Label21
        '
        Me.Label21.AutoSize = True
        Me.Label21.Location = New System.Drawing.Point(230, 158)
        Me.Label21.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label21.Name = "Label21"
        Me.Label21.Size = New System.Drawing.Size(29, 13)
        Me.Label21.TabIndex = 50
        Me.Label21.Text = "(mm)"
        '
        'Label20
        '
        Me.Label20.AutoSize = True
        Me.Label20.Location = New System.Drawing.Point(230, 128)
        Me.Label20.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label20.Name = "Label20"
        Me.Label20.Size = New System.Drawing.Size(29, 13)
        Me.Label20.TabIndex = 49
        Me.Label20.Text = "(mm)"
        '
        'Label13
        '
        Me.Label13.AutoSize = True
        Me.Label13.Location = New System.Drawing.Point(230, 98)
        Me.Label13.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(29, 13)
        Me.Label13.TabIndex = 48
        Me.Label13.Text = "(mm)"
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Location = New System.Drawing.Point(230, 67)
        Me.Label10.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(29, 13)
        Me.Label10.TabIndex = 47
        Me.Label10.Text = "(mm)"
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(10, 219)
        Me.Label5.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(107, 13)
        Me.Label5.TabIndex = 43
        Me.Label5.Text = "- Dài sàn (Ls1 + Ls2):"
        '
        'txtBeam_Ac
        '
        Me.txtBeam_Ac.Location = New System.Drawing.Point(170, 185)
        Me.txtBeam_Ac.Margin = New System.Windows.Forms.Padding(2)
        Me.txtBeam_Ac.Name = "txtBeam_Ac"
        Me.txtBeam_Ac.Size = New System.Drawing.Size(53, 20)
        Me.txtBeam_Ac.TabIndex = 42
        Me.txtBeam_Ac.Text = "35"
        Me.txtBeam_Ac.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label25
        '
        Me.Label25.AutoSize = True
        Me.Label25.Location = New System.Drawing.Point(10, 189)
        Me.Label25.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label25.Name = "Label25"
        Me.Label25.Size = New System.Drawing.Size(143, 13)
        Me.Label25.TabIndex = 41
        Me.Label25.Text = "- K/C đến trọng tâm thép (a):"
        '
        'txtBEAM_a
        '
        Me.txtBEAM_a.Location = New System.Drawing.Point(170, 155)
        Me.txtBEAM_a.Margin = New System.Windows.Forms.Padding(2)
        Me.txtBEAM_a.Name = "txtBEAM_a"
        Me.txtBEAM_a.Size = New System.Drawing.Size(53, 20)
        Me.txtBEAM_a.TabIndex = 40
        Me.txtBEAM_a.Text = "35"
        Me.txtBEAM_a.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label18
        '
        Me.Label18.AutoSize = True
        Me.Label18.Location = New System.Drawing.Point(10, 159)
        Me.Label18.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label18.Name = "Label18"
        Me.Label18.Size = New System.Drawing.Size(143, 13)
        Me.Label18.TabIndex = 39
        Me.Label18.Text = "- K/C đến trọng tâm thép (a):"
        '
        'txtBEAM_k
        '
        Me.txtBEAM_k.Location = New System.Drawing.Point(170, 336)
        Me.txtBEAM_k.Margin = New System.Windows.Forms.Padding(2)
        Me.txtBEAM_k.Name = "txtBEAM_k"
        Me.txtBEAM_k.Size = New System.Drawing.Size(53, 20)
        Me.txtBEAM_k.TabIndex = 37
        Me.txtBEAM_k.Text = "1"
        Me.txtBEAM_k.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label12
        '
        Me.Label12.AutoSize = True
        Me.Label12.Location = New System.Drawing.Point(10, 340)
        Me.Label12.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(97, 13)
        Me.Label12.TabIndex = 36
        Me.Label12.Text = "- Hệ số vượt tài (k):"
        '
        'cboBeamType
        '
        Me.cboBeamType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboBeamType.FormattingEnabled = True
        Me.cboBeamType.Location = New System.Drawing.Point(77, 37)
        Me.cboBeamType.Margin = New System.Windows.Forms.Padding(2)
        Me.cboBeamType.Name = "cboBeamType"
        Me.cboBeamType.Size = New System.Drawing.Size(145, 21)
        Me.cboBeamType.TabIndex = 35
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.Location = New System.Drawing.Point(10, 39)
        Me.Label11.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(59, 13)
        Me.Label11.TabIndex = 15
        Me.Label11.Text = "- Loại dầm:"
        '
        'txtBEAM_qt
        '
        Me.txtBEAM_qt.Location = New System.Drawing.Point(170, 306)
        Me.txtBEAM_qt.Margin = New System.Windows.Forms.Padding(2)
        Me.txtBEAM_qt.Name = "txtBEAM_qt"
        Me.txtBEAM_qt.Size = New System.Drawing.Size(53, 20)
        Me.txtBEAM_qt.TabIndex = 13
        Me.txtBEAM_qt.Text = "0"
        Me.txtBEAM_qt.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Location = New System.Drawing.Point(10, 310)
        Me.Label9.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(140, 13)
        Me.Label9.TabIndex = 12
        Me.Label9.Text = "- Tải trọng phân bố dầm (Q):"
        '
        'txtBEAM_qs
        '
        Me.txtBEAM_qs.Location = New System.Drawing.Point(170, 275)
        Me.txtBEAM_qs.Margin = New System.Windows.Forms.Padding(2)
        Me.txtBEAM_qs.Name = "txtBEAM_qs"
        Me.txtBEAM_qs.Size = New System.Drawing.Size(53, 20)
        Me.txtBEAM_qs.TabIndex = 11
        Me.txtBEAM_qs.Text = "0.1"
        Me.txtBEAM_qs.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(10, 280)
        Me.Label8.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(136, 13)
        Me.Label8.TabIndex = 10
        Me.Label8.Text = "- Tải phân bố trên sàn (Qs):"
        '
        'txtBEAM_Hs
        '
        Me.txtBEAM_Hs.Location = New System.Drawing.Point(170, 245)
        Me.txtBEAM_Hs.Margin = New System.Windows.Forms.Padding(2)
        Me.txtBEAM_Hs.Name = "txtBEAM_Hs"
        Me.txtBEAM_Hs.Size = New System.Drawing.Size(53, 20)
        Me.txtBEAM_Hs.TabIndex = 9
        Me.txtBEAM_Hs.Text = "100"
        Me.txtBEAM_Hs.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(10, 249)
        Me.Label7.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(105, 13)
        Me.Label7.TabIndex = 8
        Me.Label7.Text = "- Chiều dày sàn (Hs):"
        '
        'txtBEAM_Ld
        '
        Me.txtBEAM_Ld.Location = New System.Drawing.Point(170, 125)
        Me.txtBEAM_Ld.Margin = New System.Windows.Forms.Padding(2)
        Me.txtBEAM_Ld.Name = "txtBEAM_Ld"
        Me.txtBEAM_Ld.Size = New System.Drawing.Size(53, 20)
        Me.txtBEAM_Ld.TabIndex = 5
        Me.txtBEAM_Ld.Text = "4500"
        Me.txtBEAM_Ld.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(10, 129)
        Me.Label3.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(75, 13)
        Me.Label3.TabIndex = 4
        Me.Label3.Text = "- Chiều dài (L):"
        '
        'txtBEAM_H
        '
        Me.txtBEAM_H.Location = New System.Drawing.Point(170, 95)
        Me.txtBEAM_H.Margin = New System.Windows.Forms.Padding(2)
        Me.txtBEAM_H.Name = "txtBEAM_H"
        Me.txtBEAM_H.Size = New System.Drawing.Size(53, 20)
        Me.txtBEAM_H.TabIndex = 3
        Me.txtBEAM_H.Text = "400"
        Me.txtBEAM_H.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(10, 99)
        Me.Label2.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(75, 13)
        Me.Label2.TabIndex = 2
        Me.Label2.Text = "- Cao dầm (H):"
        '
        'txtBEAM_B
        '
        Me.txtBEAM_B.Location = New System.Drawing.Point(170, 65)
        Me.txtBEAM_B.Margin = New System.Windows.Forms.Padding(2)
        Me.txtBEAM_B.Name = "txtBEAM_B"
        Me.txtBEAM_B.Size = New System.Drawing.Size(53, 20)
        Me.txtBEAM_B.TabIndex = 1
        Me.txtBEAM_B.Text = "220"
        Me.txtBEAM_B.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(10, 69)
        Me.Label1.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(81, 13)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "- Rộng dầm (B):"
        '
        'cboCapDoBen
        '
        Me.cboCapDoBen.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboCapDoBen.FormattingEnabled = True
        Me.cboCapDoBen.Items.AddRange(New Object() {"B15", "B20", "B22.5", "B25", "B30", "B35", "B40", "B45", "B50"})
        Me.cboCapDoBen.Location = New System.Drawing.Point(170, 17)
        Me.cboCapDoBen.Margin = New System.Windows.Forms.Padding(2)
        Me.cboCapDoBen.Name = "cboCapDoBen"
        Me.cboCapDoBen.Size = New System.Drawing.Size(53, 21)
        Me.cboCapDoBen.TabIndex = 34
        '
        'cboNhomThep
        '
        Me.cboNhomThep.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboNhomThep.FormattingEnabled = True
        Me.cboNhomThep.Items.AddRange(New Object() {"A-I", "A-II", "A-III", "A-IV", "RD500"})
        Me.cboNhomThep.Location = New System.Drawing.Point(170, 46)
        Me.cboNhomThep.Margin = New System.Windows.Forms.Padding(2)
        Me.cboNhomThep.Name = "cboNhomThep"
        Me.cboNhomThep.Size = New System.Drawing.Size(53, 21)
        Me.cboNhomThep.TabIndex = 35
        '
        'Label30
        '
        Me.Label30.AutoSize = True
        Me.Label30.Location = New System.Drawing.Point(12, 24)
        Me.Label30.Name = "Label30"
        Me.Label30.Size = New System.Drawing.Size(111, 13)
        Me.Label30.TabIndex = 32
        Me.Label30.Text = "- Cấp độ bền bê tông:"
        '
        'Label31
        '
        Me.Label31.AutoSize = True
        Me.Label31.Location = New System.Drawing.Point(12, 50)
        Me.Label31.Name = "Label31"
        Me.Label31.Size = New System.Drawing.Size(61, 13)
        Me.Label31.TabIndex = 33
        Me.Label31.Text = "- Mác thép:"
        '
        'GroupBox4
        '
        Me.GroupBox4.Controls.Add(Me.Label29)
        Me.GroupBox4.Controls.Add(Me.txtAh)
        Me.GroupBox4.Controls.Add(Me.chkTinhCotKep)
        Me.GroupBox4.Location = New System.Drawing.Point(34, 42)
        Me.GroupBox4.Margin = New System.Windows.Forms.Padding(2)
        Me.GroupBox4.Name = "GroupBox4"
        Me.GroupBox4.Padding = New System.Windows.Forms.Padding(2)
        Me.GroupBox4.Size = New System.Drawing.Size(134, 76)
        Me.GroupBox4.TabIndex = 40
        Me.GroupBox4.TabStop = False
        '
        'Label29
        '
        Me.Label29.AutoSize = True
        Me.Label29.Location = New System.Drawing.Point(10, 46)
        Me.Label29.Name = "Label29"
        Me.Label29.Size = New System.Drawing.Size(29, 13)
        Me.Label29.TabIndex = 36
        Me.Label29.Text = "Ah ="
        '
        'txtAh
        '
        Me.txtAh.Location = New System.Drawing.Point(64, 46)
        Me.txtAh.Margin = New System.Windows.Forms.Padding(2)
        Me.txtAh.Name = "txtAh"
        Me.txtAh.Size = New System.Drawing.Size(48, 20)
        Me.txtAh.TabIndex = 1
        Me.txtAh.Text = "0.35"
        '
        'chkTinhCotKep
        '
        Me.chkTinhCotKep.AutoSize = True
        Me.chkTinhCotKep.Checked = True
        Me.chkTinhCotKep.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkTinhCotKep.Location = New System.Drawing.Point(10, 20)
        Me.chkTinhCotKep.Margin = New System.Windows.Forms.Padding(2)
        Me.chkTinhCotKep.Name = "chkTinhCotKep"
        Me.chkTinhCotKep.Size = New System.Drawing.Size(203, 17)
        Me.chkTinhCotKep.TabIndex = 0
        Me.chkTinhCotKep.Text = "Tính cốt kép theo giới hạn định trước"
        Me.chkTinhCotKep.UseVisualStyleBackColor = True
        '
        'btn_Tinh
        '
        Me.btn_Tinh.BackColor = System.Drawing.Color.White
        Me.btn_Tinh.Font = New System.Drawing.Font("Microsoft Sans Serif", 7.8!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btn_Tinh.ForeColor = System.Drawing.Color.Black
        Me.btn_Tinh.Location = New System.Drawing.Point(306, 271)
        Me.btn_Tinh.Margin = New System.Windows.Forms.Padding(2)
        Me.btn_Tinh.Name = "btn_Tinh"
        Me.btn_Tinh.Size = New System.Drawing.Size(115, 66)
        Me.btn_Tinh.TabIndex = 41
        Me.btn_Tinh.Text = "Tính toán"
        Me.btn_Tinh.UseVisualStyleBackColor = False
        '
        'dataMAT_info
        '
        Me.dataMAT_info.AllowUserToAddRows = False
        Me.dataMAT_info.AllowUserToDeleteRows = False
        Me.dataMAT_info.AllowUserToResizeColumns = False
        Me.dataMAT_info.AllowUserToResizeRows = False
        Me.dataMAT_info.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dataMAT_info.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.Column1, Me.Column6, Me.Column10})
        Me.dataMAT_info.Location = New System.Drawing.Point(173, 37)
        Me.dataMAT_info.Margin = New System.Windows.Forms.Padding(2)
        Me.dataMAT_info.Name = "dataMAT_info"
        Me.dataMAT_info.ReadOnly = True
        Me.dataMAT_info.RowHeadersVisible = False
        Me.dataMAT_info.Size = New System.Drawing.Size(400, 118)
        Me.dataMAT_info.TabIndex = 42
        '
        'Column1
        '
        Me.Column1.HeaderText = "STT"
        Me.Column1.Name = "Column1"
        Me.Column1.ReadOnly = True
        Me.Column1.Width = 35
        '
        'Column6
        '
        Me.Column6.HeaderText = "Thông số"
        Me.Column6.Name = "Column6"
        Me.Column6.ReadOnly = True
        Me.Column6.Width = 250
        '
        'Column10
        '
        Me.Column10.HeaderText = "Giá trị (MPa)"
        Me.Column10.Name = "Column10"
        Me.Column10.ReadOnly = True
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.GroupBox4)
        Me.GroupBox1.Controls.Add(Me.dataMAT_info)
        Me.GroupBox1.Location = New System.Drawing.Point(595, 602)
        Me.GroupBox1.Margin = New System.Windows.Forms.Padding(2)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Padding = New System.Windows.Forms.Padding(2)
        Me.GroupBox1.Size = New System.Drawing.Size(400, 32)
        Me.GroupBox1.TabIndex = 43
        Me.GroupBox1.TabStop = False
        '
        'lbl1
        '
        Me.lbl1.AutoSize = True
        Me.lbl1.ForeColor = System.Drawing.Color.White
        Me.lbl1.Location = New System.Drawing.Point(12, 75)
        Me.lbl1.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.lbl1.Name = "lbl1"
        Me.lbl1.Size = New System.Drawing.Size(124, 13)
        Me.lbl1.TabIndex = 57
        Me.lbl1.Text = "- Cường độ chịu kéo BT:"
        '
        'GroupBox5
        '
        Me.GroupBox5.Controls.Add(Me.cboCapDoBen)
        Me.GroupBox5.Controls.Add(Me.cboNhomThep)
        Me.GroupBox5.Controls.Add(Me.lbl5)
        Me.GroupBox5.Controls.Add(Me.lbl4)
        Me.GroupBox5.Controls.Add(Me.lbl3)
        Me.GroupBox5.Controls.Add(Me.lbl2)
        Me.GroupBox5.Controls.Add(Me.Label30)
        Me.GroupBox5.Controls.Add(Me.lbl1)
        Me.GroupBox5.Controls.Add(Me.Label31)
        Me.GroupBox5.ForeColor = System.Drawing.Color.White
        Me.GroupBox5.Location = New System.Drawing.Point(537, 13)
        Me.GroupBox5.Margin = New System.Windows.Forms.Padding(2)
        Me.GroupBox5.Name = "GroupBox5"
        Me.GroupBox5.Padding = New System.Windows.Forms.Padding(2)
        Me.GroupBox5.Size = New System.Drawing.Size(242, 203)
        Me.GroupBox5.TabIndex = 59
        Me.GroupBox5.TabStop = False
        '
        'lbl5
        '
        Me.lbl5.AutoSize = True
        Me.lbl5.ForeColor = System.Drawing.Color.White
        Me.lbl5.Location = New System.Drawing.Point(12, 171)
        Me.lbl5.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.lbl5.Name = "lbl5"
        Me.lbl5.Size = New System.Drawing.Size(124, 13)
        Me.lbl5.TabIndex = 63
        Me.lbl5.Text = "- Cường độ chịu nén BT:"
        '
        'lbl4
        '
        Me.lbl4.AutoSize = True
        Me.lbl4.ForeColor = System.Drawing.Color.White
        Me.lbl4.Location = New System.Drawing.Point(12, 147)
        Me.lbl4.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.lbl4.Name = "lbl4"
        Me.lbl4.Size = New System.Drawing.Size(124, 13)
        Me.lbl4.TabIndex = 62
        Me.lbl4.Text = "- Cường độ chịu nén BT:"
        '
        'lbl3
        '
        Me.lbl3.AutoSize = True
        Me.lbl3.ForeColor = System.Drawing.Color.White
        Me.lbl3.Location = New System.Drawing.Point(12, 124)
        Me.lbl3.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.lbl3.Name = "lbl3"
        Me.lbl3.Size = New System.Drawing.Size(124, 13)
        Me.lbl3.TabIndex = 61
        Me.lbl3.Text = "- Cường độ chịu nén BT:"
        '
        'lbl2
        '
        Me.lbl2.AutoSize = True
        Me.lbl2.ForeColor = System.Drawing.Color.White
        Me.lbl2.Location = New System.Drawing.Point(12, 98)
        Me.lbl2.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.lbl2.Name = "lbl2"
        Me.lbl2.Size = New System.Drawing.Size(124, 13)
        Me.lbl2.TabIndex = 59
        Me.lbl2.Text = "- Cường độ chịu nén BT:"
        '
        'btn_bang_tra_thep
        '
        Me.btn_bang_tra_thep.Font = New System.Drawing.Font("Microsoft Sans Serif", 7.8!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btn_bang_tra_thep.ForeColor = System.Drawing.Color.Black
        Me.btn_bang_tra_thep.Location = New System.Drawing.Point(456, 271)
        Me.btn_bang_tra_thep.Margin = New System.Windows.Forms.Padding(2)
        Me.btn_bang_tra_thep.Name = "btn_bang_tra_thep"
        Me.btn_bang_tra_thep.Size = New System.Drawing.Size(55, 66)
        Me.btn_bang_tra_thep.TabIndex = 60
        Me.btn_bang_tra_thep.Text = "Bảng tra thép"
        Me.btn_bang_tra_thep.UseVisualStyleBackColor = True
        '
        'PictureBox1
        '
        Me.PictureBox1.Image = My.Resources.Resources.dam
        Me.PictureBox1.Location = New System.Drawing.Point(794, 20)
        Me.PictureBox1.Margin = New System.Windows.Forms.Padding(2)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(368, 262)
        Me.PictureBox1.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.PictureBox1.TabIndex = 5
        Me.PictureBox1.TabStop = False
        '
        'pic_2_ngam
        '
        Me.pic_2_ngam.Image = My.Resources.Resources._2ngam
        Me.pic_2_ngam.Location = New System.Drawing.Point(794, 286)
        Me.pic_2_ngam.Margin = New System.Windows.Forms.Padding(2)
        Me.pic_2_ngam.Name = "pic_2_ngam"
        Me.pic_2_ngam.Size = New System.Drawing.Size(368, 98)
        Me.pic_2_ngam.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.pic_2_ngam.TabIndex = 8
        Me.pic_2_ngam.TabStop = False
        '
        'pic_2_goi
        '
        Me.pic_2_goi.Image = My.Resources.Resources._2goi
        Me.pic_2_goi.Location = New System.Drawing.Point(794, 286)
        Me.pic_2_goi.Margin = New System.Windows.Forms.Padding(2)
        Me.pic_2_goi.Name = "pic_2_goi"
        Me.pic_2_goi.Size = New System.Drawing.Size(368, 98)
        Me.pic_2_goi.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.pic_2_goi.TabIndex = 7
        Me.pic_2_goi.TabStop = False
        '
        'pic_1_ngam
        '
        Me.pic_1_ngam.Image = My.Resources.Resources._1ngam
        Me.pic_1_ngam.Location = New System.Drawing.Point(794, 286)
        Me.pic_1_ngam.Margin = New System.Windows.Forms.Padding(2)
        Me.pic_1_ngam.Name = "pic_1_ngam"
        Me.pic_1_ngam.Size = New System.Drawing.Size(368, 98)
        Me.pic_1_ngam.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.pic_1_ngam.TabIndex = 6
        Me.pic_1_ngam.TabStop = False
        '
        'PictureBox2
        '
        Me.PictureBox2.Image = My.Resources.Resources.logo_2_
        Me.PictureBox2.Location = New System.Drawing.Point(537, 236)
        Me.PictureBox2.Margin = New System.Windows.Forms.Padding(2)
        Me.PictureBox2.Name = "PictureBox2"
        Me.PictureBox2.Size = New System.Drawing.Size(242, 124)
        Me.PictureBox2.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.PictureBox2.TabIndex = 61
        Me.PictureBox2.TabStop = False
        '
        'TabControl1
        '
        Me.TabControl1.Controls.Add(Me.TabPage1)
        Me.TabControl1.Controls.Add(Me.TabPage2)
        Me.TabControl1.Controls.Add(Me.TabPage3)
        Me.TabControl1.Controls.Add(Me.TabPage4)
        Me.TabControl1.Location = New System.Drawing.Point(9, 10)
        Me.TabControl1.Margin = New System.Windows.Forms.Padding(2)
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.SelectedIndex = 0
        Me.TabControl1.Size = New System.Drawing.Size(1184, 427)
        Me.TabControl1.TabIndex = 62
        '
        'TabPage1
        '
        Me.TabPage1.BackColor = System.Drawing.Color.FromArgb(CType(CType(59, Byte), Integer), CType(CType(68, Byte), Integer), CType(CType(83, Byte), Integer))
        Me.TabPage1.Controls.Add(Me.GroupBox3)
        Me.TabPage1.Controls.Add(Me.GroupBox5)
        Me.TabPage1.Controls.Add(Me.GroupBox2)
        Me.TabPage1.Controls.Add(Me.PictureBox1)
        Me.TabPage1.Controls.Add(Me.PictureBox2)
        Me.TabPage1.Controls.Add(Me.pic_2_ngam)
        Me.TabPage1.Controls.Add(Me.btn_bang_tra_thep)
        Me.TabPage1.Controls.Add(Me.pic_2_goi)
        Me.TabPage1.Controls.Add(Me.pic_1_ngam)
        Me.TabPage1.Controls.Add(Me.btn_Tinh)
        Me.TabPage1.Location = New System.Drawing.Point(4, 22)
        Me.TabPage1.Margin = New System.Windows.Forms.Padding(2)
        Me.TabPage1.Name = "TabPage1"
        Me.TabPage1.Padding = New System.Windows.Forms.Padding(2)
        Me.TabPage1.Size = New System.Drawing.Size(1176, 401)
        Me.TabPage1.TabIndex = 0
        Me.TabPage1.Text = "Dầm đơn giản"
        '
        'TabPage2
        '
        Me.TabPage2.BackColor = System.Drawing.Color.FromArgb(CType(CType(59, Byte), Integer), CType(CType(68, Byte), Integer), CType(CType(83, Byte), Integer))
        Me.TabPage2.Controls.Add(Me.PictureBox3)
        Me.TabPage2.Controls.Add(Me.GroupBox7)
        Me.TabPage2.Controls.Add(Me.GroupBox8)
        Me.TabPage2.Controls.Add(Me.Button1)
        Me.TabPage2.Controls.Add(Me.Button2)
        Me.TabPage2.Location = New System.Drawing.Point(4, 22)
        Me.TabPage2.Margin = New System.Windows.Forms.Padding(2)
        Me.TabPage2.Name = "TabPage2"
        Me.TabPage2.Padding = New System.Windows.Forms.Padding(2)
        Me.TabPage2.Size = New System.Drawing.Size(1176, 401)
        Me.TabPage2.TabIndex = 1
        Me.TabPage2.Text = "Dầm chịu uốn"
        '
        'PictureBox3
        '
        Me.PictureBox3.Image = My.Resources.Resources.logo_2_
        Me.PictureBox3.Location = New System.Drawing.Point(300, 221)
        Me.PictureBox3.Margin = New System.Windows.Forms.Padding(2)
        Me.PictureBox3.Name = "PictureBox3"
        Me.PictureBox3.Size = New System.Drawing.Size(242, 124)
        Me.PictureBox3.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.PictureBox3.TabIndex = 70
        Me.PictureBox3.TabStop = False
        '
        'GroupBox7
        '
        Me.GroupBox7.Controls.Add(Me.Label24)
        Me.GroupBox7.Controls.Add(Me.txtBeam2_Asc)
        Me.GroupBox7.Controls.Add(Me.Label32)
        Me.GroupBox7.Controls.Add(Me.txtBeam2_As)
        Me.GroupBox7.Controls.Add(Me.Label33)
        Me.GroupBox7.ForeColor = System.Drawing.Color.White
        Me.GroupBox7.Location = New System.Drawing.Point(300, 13)
        Me.GroupBox7.Margin = New System.Windows.Forms.Padding(2)
        Me.GroupBox7.Name = "GroupBox7"
        Me.GroupBox7.Padding = New System.Windows.Forms.Padding(2)
        Me.GroupBox7.Size = New System.Drawing.Size(256, 189)
        Me.GroupBox7.TabIndex = 69
        Me.GroupBox7.TabStop = False
        Me.GroupBox7.Text = "Kết quả tính toán"
        '
        'Label24
        '
        Me.Label24.AutoSize = True
        Me.Label24.ForeColor = System.Drawing.Color.White
        Me.Label24.Location = New System.Drawing.Point(16, 100)
        Me.Label24.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label24.Name = "Label24"
        Me.Label24.Size = New System.Drawing.Size(94, 13)
        Me.Label24.TabIndex = 58
        Me.Label24.Text = "- Hàm lượng thép :"
        '
        'txtBeam2_Asc
        '
        Me.txtBeam2_Asc.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(163, Byte))
        Me.txtBeam2_Asc.Location = New System.Drawing.Point(169, 62)
        Me.txtBeam2_Asc.Margin = New System.Windows.Forms.Padding(2)
        Me.txtBeam2_Asc.Name = "txtBeam2_Asc"
        Me.txtBeam2_Asc.Size = New System.Drawing.Size(52, 21)
        Me.txtBeam2_Asc.TabIndex = 48
        Me.txtBeam2_Asc.Text = "0"
        Me.txtBeam2_Asc.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label32
        '
        Me.Label32.AutoSize = True
        Me.Label32.Location = New System.Drawing.Point(16, 67)
        Me.Label32.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label32.Name = "Label32"
        Me.Label32.Size = New System.Drawing.Size(130, 13)
        Me.Label32.TabIndex = 47
        Me.Label32.Text = "- Diện tích thép As' (cm2):"
        '
        'txtBeam2_As
        '
        Me.txtBeam2_As.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(163, Byte))
        Me.txtBeam2_As.Location = New System.Drawing.Point(169, 29)
        Me.txtBeam2_As.Margin = New System.Windows.Forms.Padding(2)
        Me.txtBeam2_As.Name = "txtBeam2_As"
        Me.txtBeam2_As.Size = New System.Drawing.Size(52, 21)
        Me.txtBeam2_As.TabIndex = 46
        Me.txtBeam2_As.Text = "0"
        Me.txtBeam2_As.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label33
        '
        Me.Label33.AutoSize = True
        Me.Label33.Location = New System.Drawing.Point(16, 35)
        Me.Label33.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label33.Name = "Label33"
        Me.Label33.Size = New System.Drawing.Size(128, 13)
        Me.Label33.TabIndex = 45
        Me.Label33.Text = "- Diện tích thép As (cm2):"
        '
        'GroupBox8
        '
        Me.GroupBox8.Controls.Add(Me.Label40)
        Me.GroupBox8.Controls.Add(Me.Label41)
        Me.GroupBox8.Controls.Add(Me.Label42)
        Me.GroupBox8.Controls.Add(Me.Label43)
        Me.GroupBox8.Controls.Add(Me.Label44)
        Me.GroupBox8.Controls.Add(Me.txtBeam2_Aoc)
        Me.GroupBox8.Controls.Add(Me.Label46)
        Me.GroupBox8.Controls.Add(Me.txtBeam2_Ao)
        Me.GroupBox8.Controls.Add(Me.Label47)
        Me.GroupBox8.Controls.Add(Me.txtBeam2_M)
        Me.GroupBox8.Controls.Add(Me.Label53)
        Me.GroupBox8.Controls.Add(Me.txtBeam2_H)
        Me.GroupBox8.Controls.Add(Me.Label54)
        Me.GroupBox8.Controls.Add(Me.txtBeam2_B)
        Me.GroupBox8.Controls.Add(Me.Label55)
        Me.GroupBox8.ForeColor = System.Drawing.Color.White
        Me.GroupBox8.Location = New System.Drawing.Point(11, 13)
        Me.GroupBox8.Margin = New System.Windows.Forms.Padding(2)
        Me.GroupBox8.Name = "GroupBox8"
        Me.GroupBox8.Padding = New System.Windows.Forms.Padding(2)
        Me.GroupBox8.Size = New System.Drawing.Size(277, 189)
        Me.GroupBox8.TabIndex = 68
        Me.GroupBox8.TabStop = False
        Me.GroupBox8.Text = "Thông số cấu kiện"
        '
        'Label40
        '
        Me.Label40.AutoSize = True
        Me.Label40.Location = New System.Drawing.Point(230, 152)
        Me.Label40.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label40.Name = "Label40"
        Me.Label40.Size = New System.Drawing.Size(29, 13)
        Me.Label40.TabIndex = 51
        Me.Label40.Text = "(mm)"
        '
        'Label41
        '
        Me.Label41.AutoSize = True
        Me.Label41.Location = New System.Drawing.Point(230, 122)
        Me.Label41.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label41.Name = "Label41"
        Me.Label41.Size = New System.Drawing.Size(29, 13)
        Me.Label41.TabIndex = 50
        Me.Label41.Text = "(mm)"
        '
        'Label42
        '
        Me.Label42.AutoSize = True
        Me.Label42.Location = New System.Drawing.Point(230, 92)
        Me.Label42.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label42.Name = "Label42"
        Me.Label42.Size = New System.Drawing.Size(28, 13)
        Me.Label42.TabIndex = 49
        Me.Label42.Text = "(Tm)"
        '
        'Label43
        '
        Me.Label43.AutoSize = True
        Me.Label43.Location = New System.Drawing.Point(230, 62)
        Me.Label43.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label43.Name = "Label43"
        Me.Label43.Size = New System.Drawing.Size(29, 13)
        Me.Label43.TabIndex = 48
        Me.Label43.Text = "(mm)"
        '
        'Label44
        '
        Me.Label44.AutoSize = True
        Me.Label44.Location = New System.Drawing.Point(230, 31)
        Me.Label44.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label44.Name = "Label44"
        Me.Label44.Size = New System.Drawing.Size(29, 13)
        Me.Label44.TabIndex = 47
        Me.Label44.Text = "(mm)"
        '
        'txtBeam2_Aoc
        '
        Me.txtBeam2_Aoc.Location = New System.Drawing.Point(170, 150)
        Me.txtBeam2_Aoc.Margin = New System.Windows.Forms.Padding(2)
        Me.txtBeam2_Aoc.Name = "txtBeam2_Aoc"
        Me.txtBeam2_Aoc.Size = New System.Drawing.Size(53, 20)
        Me.txtBeam2_Aoc.TabIndex = 42
        Me.txtBeam2_Aoc.Text = "35"
        Me.txtBeam2_Aoc.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label46
        '
        Me.Label46.AutoSize = True
        Me.Label46.Location = New System.Drawing.Point(10, 154)
        Me.Label46.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label46.Name = "Label46"
        Me.Label46.Size = New System.Drawing.Size(145, 13)
        Me.Label46.TabIndex = 41
        Me.Label46.Text = "- K/C đến trọng tâm thép (a'):"
        '
        'txtBeam2_Ao
        '
        Me.txtBeam2_Ao.Location = New System.Drawing.Point(170, 119)
        Me.txtBeam2_Ao.Margin = New System.Windows.Forms.Padding(2)
        Me.txtBeam2_Ao.Name = "txtBeam2_Ao"
        Me.txtBeam2_Ao.Size = New System.Drawing.Size(53, 20)
        Me.txtBeam2_Ao.TabIndex = 40
        Me.txtBeam2_Ao.Text = "35"
        Me.txtBeam2_Ao.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label47
        '
        Me.Label47.AutoSize = True
        Me.Label47.Location = New System.Drawing.Point(10, 124)
        Me.Label47.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label47.Name = "Label47"
        Me.Label47.Size = New System.Drawing.Size(143, 13)
        Me.Label47.TabIndex = 39
        Me.Label47.Text = "- K/C đến trọng tâm thép (a):"
        '
        'txtBeam2_M
        '
        Me.txtBeam2_M.Location = New System.Drawing.Point(170, 89)
        Me.txtBeam2_M.Margin = New System.Windows.Forms.Padding(2)
        Me.txtBeam2_M.Name = "txtBeam2_M"
        Me.txtBeam2_M.Size = New System.Drawing.Size(53, 20)
        Me.txtBeam2_M.TabIndex = 5
        Me.txtBeam2_M.Text = "45"
        Me.txtBeam2_M.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label53
        '
        Me.Label53.AutoSize = True
        Me.Label53.Location = New System.Drawing.Point(10, 93)
        Me.Label53.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label53.Name = "Label53"
        Me.Label53.Size = New System.Drawing.Size(72, 13)
        Me.Label53.TabIndex = 4
        Me.Label53.Text = "- Mô men (M):"
        '
        'txtBeam2_H
        '
        Me.txtBeam2_H.Location = New System.Drawing.Point(170, 59)
        Me.txtBeam2_H.Margin = New System.Windows.Forms.Padding(2)
        Me.txtBeam2_H.Name = "txtBeam2_H"
        Me.txtBeam2_H.Size = New System.Drawing.Size(53, 20)
        Me.txtBeam2_H.TabIndex = 3
        Me.txtBeam2_H.Text = "400"
        Me.txtBeam2_H.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label54
        '
        Me.Label54.AutoSize = True
        Me.Label54.Location = New System.Drawing.Point(10, 63)
        Me.Label54.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label54.Name = "Label54"
        Me.Label54.Size = New System.Drawing.Size(75, 13)
        Me.Label54.TabIndex = 2
        Me.Label54.Text = "- Cao dầm (H):"
        '
        'txtBeam2_B
        '
        Me.txtBeam2_B.Location = New System.Drawing.Point(170, 29)
        Me.txtBeam2_B.Margin = New System.Windows.Forms.Padding(2)
        Me.txtBeam2_B.Name = "txtBeam2_B"
        Me.txtBeam2_B.Size = New System.Drawing.Size(53, 20)
        Me.txtBeam2_B.TabIndex = 1
        Me.txtBeam2_B.Text = "220"
        Me.txtBeam2_B.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label55
        '
        Me.Label55.AutoSize = True
        Me.Label55.Location = New System.Drawing.Point(10, 33)
        Me.Label55.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label55.Name = "Label55"
        Me.Label55.Size = New System.Drawing.Size(81, 13)
        Me.Label55.TabIndex = 0
        Me.Label55.Text = "- Rộng dầm (B):"
        '
        'Button1
        '
        Me.Button1.Font = New System.Drawing.Font("Microsoft Sans Serif", 7.8!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Button1.ForeColor = System.Drawing.Color.Black
        Me.Button1.Location = New System.Drawing.Point(181, 256)
        Me.Button1.Margin = New System.Windows.Forms.Padding(2)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(46, 54)
        Me.Button1.TabIndex = 63
        Me.Button1.Text = "Bảng tra thép"
        Me.Button1.UseVisualStyleBackColor = True
        '
        'Button2
        '
        Me.Button2.BackColor = System.Drawing.Color.White
        Me.Button2.Font = New System.Drawing.Font("Microsoft Sans Serif", 7.8!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Button2.ForeColor = System.Drawing.Color.Black
        Me.Button2.Location = New System.Drawing.Point(24, 256)
        Me.Button2.Margin = New System.Windows.Forms.Padding(2)
        Me.Button2.Name = "Button2"
        Me.Button2.Size = New System.Drawing.Size(121, 54)
        Me.Button2.TabIndex = 62
        Me.Button2.Text = "Tính toán"
        Me.Button2.UseVisualStyleBackColor = False
        '
        'TabPage3
        '
        Me.TabPage3.BackColor = System.Drawing.Color.FromArgb(CType(CType(59, Byte), Integer), CType(CType(68, Byte), Integer), CType(CType(83, Byte), Integer))
        Me.TabPage3.Controls.Add(Me.PictureBox4)
        Me.TabPage3.Controls.Add(Me.btn_Tinh_BH_Dam)
        Me.TabPage3.Controls.Add(Me.GroupBox6)
        Me.TabPage3.Location = New System.Drawing.Point(4, 22)
        Me.TabPage3.Margin = New System.Windows.Forms.Padding(2)
        Me.TabPage3.Name = "TabPage3"
        Me.TabPage3.Size = New System.Drawing.Size(1176, 401)
        Me.TabPage3.TabIndex = 2
        Me.TabPage3.Text = "Chọn tiết diện dầm"
        '
        'PictureBox4
        '
        Me.PictureBox4.Image = My.Resources.Resources.logo_2_
        Me.PictureBox4.Location = New System.Drawing.Point(460, 245)
        Me.PictureBox4.Margin = New System.Windows.Forms.Padding(2)
        Me.PictureBox4.Name = "PictureBox4"
        Me.PictureBox4.Size = New System.Drawing.Size(242, 124)
        Me.PictureBox4.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.PictureBox4.TabIndex = 62
        Me.PictureBox4.TabStop = False
        '
        'btn_Tinh_BH_Dam
        '
        Me.btn_Tinh_BH_Dam.BackColor = System.Drawing.Color.White
        Me.btn_Tinh_BH_Dam.Font = New System.Drawing.Font("Microsoft Sans Serif", 7.8!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btn_Tinh_BH_Dam.ForeColor = System.Drawing.Color.Black
        Me.btn_Tinh_BH_Dam.Location = New System.Drawing.Point(274, 280)
        Me.btn_Tinh_BH_Dam.Margin = New System.Windows.Forms.Padding(2)
        Me.btn_Tinh_BH_Dam.Name = "btn_Tinh_BH_Dam"
        Me.btn_Tinh_BH_Dam.Size = New System.Drawing.Size(126, 53)
        Me.btn_Tinh_BH_Dam.TabIndex = 42
        Me.btn_Tinh_BH_Dam.Text = "Tính toán"
        Me.btn_Tinh_BH_Dam.UseVisualStyleBackColor = False
        '
        'GroupBox6
        '
        Me.GroupBox6.Controls.Add(Me.Label6)
        Me.GroupBox6.Controls.Add(Me.cob_Loai_Dam)
        Me.GroupBox6.Controls.Add(Me.Label4)
        Me.GroupBox6.Controls.Add(Me.Label69)
        Me.GroupBox6.Controls.Add(Me.txt_Bdb)
        Me.GroupBox6.Controls.Add(Me.Label72)
        Me.GroupBox6.Controls.Add(Me.Label74)
        Me.GroupBox6.Controls.Add(Me.txt_Hdb)
        Me.GroupBox6.Controls.Add(Me.Label71)
        Me.GroupBox6.Controls.Add(Me.Label34)
        Me.GroupBox6.Controls.Add(Me.Label35)
        Me.GroupBox6.Controls.Add(Me.Label36)
        Me.GroupBox6.Controls.Add(Me.Label48)
        Me.GroupBox6.Controls.Add(Me.txt_B1)
        Me.GroupBox6.Controls.Add(Me.txt_B22)
        Me.GroupBox6.Controls.Add(Me.Label51)
        Me.GroupBox6.Controls.Add(Me.Label58)
        Me.GroupBox6.Controls.Add(Me.txt_Bd)
        Me.GroupBox6.Controls.Add(Me.txt_B11)
        Me.GroupBox6.Controls.Add(Me.Label68)
        Me.GroupBox6.Controls.Add(Me.txt_B2)
        Me.GroupBox6.Controls.Add(Me.Label70)
        Me.GroupBox6.Controls.Add(Me.Label66)
        Me.GroupBox6.Controls.Add(Me.Label60)
        Me.GroupBox6.Controls.Add(Me.Label65)
        Me.GroupBox6.Controls.Add(Me.Label45)
        Me.GroupBox6.Controls.Add(Me.txt_L1)
        Me.GroupBox6.Controls.Add(Me.txt_L22)
        Me.GroupBox6.Controls.Add(Me.Label50)
        Me.GroupBox6.Controls.Add(Me.Label59)
        Me.GroupBox6.Controls.Add(Me.txt_Hd)
        Me.GroupBox6.Controls.Add(Me.txt_L11)
        Me.GroupBox6.Controls.Add(Me.txt_Ldam)
        Me.GroupBox6.Controls.Add(Me.Label39)
        Me.GroupBox6.Controls.Add(Me.Label61)
        Me.GroupBox6.Controls.Add(Me.Label62)
        Me.GroupBox6.Controls.Add(Me.txt_L2)
        Me.GroupBox6.Controls.Add(Me.Label37)
        Me.GroupBox6.Controls.Add(Me.Label52)
        Me.GroupBox6.ForeColor = System.Drawing.Color.White
        Me.GroupBox6.Location = New System.Drawing.Point(11, 13)
        Me.GroupBox6.Margin = New System.Windows.Forms.Padding(2)
        Me.GroupBox6.Name = "GroupBox6"
        Me.GroupBox6.Padding = New System.Windows.Forms.Padding(2)
        Me.GroupBox6.Size = New System.Drawing.Size(690, 215)
        Me.GroupBox6.TabIndex = 4
        Me.GroupBox6.TabStop = False
        Me.GroupBox6.Text = "Sơ bộ kích thước dầm"
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(205, 119)
        Me.Label6.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(23, 13)
        Me.Label6.TabIndex = 94
        Me.Label6.Text = "x H"
        '
        'cob_Loai_Dam
        '
        Me.cob_Loai_Dam.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cob_Loai_Dam.FormattingEnabled = True
        Me.cob_Loai_Dam.Items.AddRange(New Object() {"Dầm chính", "Dầm phụ"})
        Me.cob_Loai_Dam.Location = New System.Drawing.Point(112, 27)
        Me.cob_Loai_Dam.Margin = New System.Windows.Forms.Padding(2)
        Me.cob_Loai_Dam.Name = "cob_Loai_Dam"
        Me.cob_Loai_Dam.Size = New System.Drawing.Size(90, 21)
        Me.cob_Loai_Dam.TabIndex = 93
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(13, 29)
        Me.Label4.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(59, 13)
        Me.Label4.TabIndex = 92
        Me.Label4.Text = "- Loại dầm:"
        '
        'Label69
        '
        Me.Label69.AutoSize = True
        Me.Label69.Location = New System.Drawing.Point(225, 176)
        Me.Label69.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label69.Name = "Label69"
        Me.Label69.Size = New System.Drawing.Size(137, 13)
        Me.Label69.TabIndex = 89
        Me.Label69.Text = "--->> Bb dầm bẹt quy đổi là:"
        '
        'txt_Bdb
        '
        Me.txt_Bdb.Location = New System.Drawing.Point(374, 175)
        Me.txt_Bdb.Margin = New System.Windows.Forms.Padding(2)
        Me.txt_Bdb.Name = "txt_Bdb"
        Me.txt_Bdb.Size = New System.Drawing.Size(54, 20)
        Me.txt_Bdb.TabIndex = 90
        Me.txt_Bdb.Text = "620"
        Me.txt_Bdb.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label72
        '
        Me.Label72.AutoSize = True
        Me.Label72.Location = New System.Drawing.Point(437, 176)
        Me.Label72.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label72.Name = "Label72"
        Me.Label72.Size = New System.Drawing.Size(29, 13)
        Me.Label72.TabIndex = 91
        Me.Label72.Text = "(mm)"
        '
        'Label74
        '
        Me.Label74.AutoSize = True
        Me.Label74.Location = New System.Drawing.Point(13, 176)
        Me.Label74.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label74.Name = "Label74"
        Me.Label74.Size = New System.Drawing.Size(149, 13)
        Me.Label74.TabIndex = 87
        Me.Label74.Text = "- Chọn chiều cao dầm bẹt Hb:"
        '
        'txt_Hdb
        '
        Me.txt_Hdb.Location = New System.Drawing.Point(170, 175)
        Me.txt_Hdb.Margin = New System.Windows.Forms.Padding(2)
        Me.txt_Hdb.Name = "txt_Hdb"
        Me.txt_Hdb.Size = New System.Drawing.Size(33, 20)
        Me.txt_Hdb.TabIndex = 88
        Me.txt_Hdb.Text = "550"
        Me.txt_Hdb.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label71
        '
        Me.Label71.AutoSize = True
        Me.Label71.Location = New System.Drawing.Point(13, 145)
        Me.Label71.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label71.Name = "Label71"
        Me.Label71.Size = New System.Drawing.Size(100, 13)
        Me.Label71.TabIndex = 82
        Me.Label71.Text = "Quy đổi ra dầm bẹt:"
        '
        'Label34
        '
        Me.Label34.AutoSize = True
        Me.Label34.Location = New System.Drawing.Point(299, 119)
        Me.Label34.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label34.Name = "Label34"
        Me.Label34.Size = New System.Drawing.Size(23, 13)
        Me.Label34.TabIndex = 75
        Me.Label34.Text = "x H"
        '
        'Label35
        '
        Me.Label35.AutoSize = True
        Me.Label35.Location = New System.Drawing.Point(327, 118)
        Me.Label35.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label35.Name = "Label35"
        Me.Label35.Size = New System.Drawing.Size(13, 13)
        Me.Label35.TabIndex = 81
        Me.Label35.Text = "="
        '
        'Label36
        '
        Me.Label36.AutoSize = True
        Me.Label36.Location = New System.Drawing.Point(13, 116)
        Me.Label36.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label36.Name = "Label36"
        Me.Label36.Size = New System.Drawing.Size(112, 13)
        Me.Label36.TabIndex = 67
        Me.Label36.Text = "- Chiều rộng B dầm từ:"
        '
        'Label48
        '
        Me.Label48.AutoSize = True
        Me.Label48.Location = New System.Drawing.Point(457, 118)
        Me.Label48.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label48.Name = "Label48"
        Me.Label48.Size = New System.Drawing.Size(29, 13)
        Me.Label48.TabIndex = 80
        Me.Label48.Text = "(mm)"
        '
        'txt_B1
        '
        Me.txt_B1.Location = New System.Drawing.Point(170, 116)
        Me.txt_B1.Margin = New System.Windows.Forms.Padding(2)
        Me.txt_B1.Name = "txt_B1"
        Me.txt_B1.Size = New System.Drawing.Size(33, 20)
        Me.txt_B1.TabIndex = 68
        Me.txt_B1.Text = "0.3"
        Me.txt_B1.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'txt_B22
        '
        Me.txt_B22.AutoSize = True
        Me.txt_B22.Location = New System.Drawing.Point(419, 118)
        Me.txt_B22.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.txt_B22.Name = "txt_B22"
        Me.txt_B22.Size = New System.Drawing.Size(25, 13)
        Me.txt_B22.TabIndex = 79
        Me.txt_B22.Text = "210"
        '
        'Label51
        '
        Me.Label51.AutoSize = True
        Me.Label51.Location = New System.Drawing.Point(490, 118)
        Me.Label51.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label51.Name = "Label51"
        Me.Label51.Size = New System.Drawing.Size(95, 13)
        Me.Label51.TabIndex = 69
        Me.Label51.Text = "--->> Lựa chọn Bd:"
        '
        'Label58
        '
        Me.Label58.AutoSize = True
        Me.Label58.ForeColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.Label58.Location = New System.Drawing.Point(389, 118)
        Me.Label58.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label58.Name = "Label58"
        Me.Label58.Size = New System.Drawing.Size(27, 13)
        Me.Label58.TabIndex = 78
        Me.Label58.Text = "Đến"
        '
        'txt_Bd
        '
        Me.txt_Bd.Location = New System.Drawing.Point(591, 115)
        Me.txt_Bd.Margin = New System.Windows.Forms.Padding(2)
        Me.txt_Bd.Name = "txt_Bd"
        Me.txt_Bd.Size = New System.Drawing.Size(54, 20)
        Me.txt_Bd.TabIndex = 70
        Me.txt_Bd.Text = "300"
        Me.txt_Bd.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'txt_B11
        '
        Me.txt_B11.AutoSize = True
        Me.txt_B11.Location = New System.Drawing.Point(352, 118)
        Me.txt_B11.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.txt_B11.Name = "txt_B11"
        Me.txt_B11.Size = New System.Drawing.Size(25, 13)
        Me.txt_B11.TabIndex = 77
        Me.txt_B11.Text = "210"
        '
        'Label68
        '
        Me.Label68.AutoSize = True
        Me.Label68.ForeColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.Label68.Location = New System.Drawing.Point(231, 118)
        Me.Label68.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label68.Name = "Label68"
        Me.Label68.Size = New System.Drawing.Size(27, 13)
        Me.Label68.TabIndex = 71
        Me.Label68.Text = "Đến"
        '
        'txt_B2
        '
        Me.txt_B2.Location = New System.Drawing.Point(262, 116)
        Me.txt_B2.Margin = New System.Windows.Forms.Padding(2)
        Me.txt_B2.Name = "txt_B2"
        Me.txt_B2.Size = New System.Drawing.Size(33, 20)
        Me.txt_B2.TabIndex = 74
        Me.txt_B2.Text = "0.5"
        Me.txt_B2.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label70
        '
        Me.Label70.AutoSize = True
        Me.Label70.Location = New System.Drawing.Point(652, 118)
        Me.Label70.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label70.Name = "Label70"
        Me.Label70.Size = New System.Drawing.Size(29, 13)
        Me.Label70.TabIndex = 72
        Me.Label70.Text = "(mm)"
        '
        'Label66
        '
        Me.Label66.AutoSize = True
        Me.Label66.Location = New System.Drawing.Point(327, 89)
        Me.Label66.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label66.Name = "Label66"
        Me.Label66.Size = New System.Drawing.Size(13, 13)
        Me.Label66.TabIndex = 66
        Me.Label66.Text = "="
        '
        'Label60
        '
        Me.Label60.AutoSize = True
        Me.Label60.Location = New System.Drawing.Point(13, 87)
        Me.Label60.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label60.Name = "Label60"
        Me.Label60.Size = New System.Drawing.Size(110, 13)
        Me.Label60.TabIndex = 2
        Me.Label60.Text = "- Chiều cao dầm H từ:"
        '
        'Label65
        '
        Me.Label65.AutoSize = True
        Me.Label65.Location = New System.Drawing.Point(457, 89)
        Me.Label65.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label65.Name = "Label65"
        Me.Label65.Size = New System.Drawing.Size(29, 13)
        Me.Label65.TabIndex = 65
        Me.Label65.Text = "(mm)"
        '
        'Label45
        '
        Me.Label45.AutoSize = True
        Me.Label45.Location = New System.Drawing.Point(217, 59)
        Me.Label45.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label45.Name = "Label45"
        Me.Label45.Size = New System.Drawing.Size(29, 13)
        Me.Label45.TabIndex = 47
        Me.Label45.Text = "(mm)"
        '
        'txt_L1
        '
        Me.txt_L1.Location = New System.Drawing.Point(170, 87)
        Me.txt_L1.Margin = New System.Windows.Forms.Padding(2)
        Me.txt_L1.Name = "txt_L1"
        Me.txt_L1.Size = New System.Drawing.Size(33, 20)
        Me.txt_L1.TabIndex = 3
        Me.txt_L1.Text = "10"
        Me.txt_L1.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'txt_L22
        '
        Me.txt_L22.AutoSize = True
        Me.txt_L22.Location = New System.Drawing.Point(419, 89)
        Me.txt_L22.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.txt_L22.Name = "txt_L22"
        Me.txt_L22.Size = New System.Drawing.Size(25, 13)
        Me.txt_L22.TabIndex = 64
        Me.txt_L22.Text = "530"
        '
        'Label50
        '
        Me.Label50.AutoSize = True
        Me.Label50.Location = New System.Drawing.Point(490, 89)
        Me.Label50.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label50.Name = "Label50"
        Me.Label50.Size = New System.Drawing.Size(96, 13)
        Me.Label50.TabIndex = 39
        Me.Label50.Text = "--->> Lựa chọn Hd:"
        '
        'Label59
        '
        Me.Label59.AutoSize = True
        Me.Label59.ForeColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.Label59.Location = New System.Drawing.Point(389, 89)
        Me.Label59.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label59.Name = "Label59"
        Me.Label59.Size = New System.Drawing.Size(27, 13)
        Me.Label59.TabIndex = 63
        Me.Label59.Text = "Đến"
        '
        'txt_Hd
        '
        Me.txt_Hd.Location = New System.Drawing.Point(591, 86)
        Me.txt_Hd.Margin = New System.Windows.Forms.Padding(2)
        Me.txt_Hd.Name = "txt_Hd"
        Me.txt_Hd.Size = New System.Drawing.Size(54, 20)
        Me.txt_Hd.TabIndex = 40
        Me.txt_Hd.Text = "700"
        Me.txt_Hd.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'txt_L11
        '
        Me.txt_L11.AutoSize = True
        Me.txt_L11.Location = New System.Drawing.Point(352, 89)
        Me.txt_L11.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.txt_L11.Name = "txt_L11"
        Me.txt_L11.Size = New System.Drawing.Size(25, 13)
        Me.txt_L11.TabIndex = 62
        Me.txt_L11.Text = "800"
        '
        'txt_Ldam
        '
        Me.txt_Ldam.Location = New System.Drawing.Point(148, 58)
        Me.txt_Ldam.Margin = New System.Windows.Forms.Padding(2)
        Me.txt_Ldam.Name = "txt_Ldam"
        Me.txt_Ldam.Size = New System.Drawing.Size(54, 20)
        Me.txt_Ldam.TabIndex = 1
        Me.txt_Ldam.Text = "8000"
        Me.txt_Ldam.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label39
        '
        Me.Label39.AutoSize = True
        Me.Label39.ForeColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.Label39.Location = New System.Drawing.Point(209, 89)
        Me.Label39.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label39.Name = "Label39"
        Me.Label39.Size = New System.Drawing.Size(27, 13)
        Me.Label39.TabIndex = 48
        Me.Label39.Text = "Đến"
        '
        'Label61
        '
        Me.Label61.AutoSize = True
        Me.Label61.Location = New System.Drawing.Point(13, 60)
        Me.Label61.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label61.Name = "Label61"
        Me.Label61.Size = New System.Drawing.Size(93, 13)
        Me.Label61.TabIndex = 0
        Me.Label61.Text = "- Dài nhịp dầm (L):"
        '
        'Label62
        '
        Me.Label62.AutoSize = True
        Me.Label62.Location = New System.Drawing.Point(238, 89)
        Me.Label62.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label62.Name = "Label62"
        Me.Label62.Size = New System.Drawing.Size(21, 13)
        Me.Label62.TabIndex = 61
        Me.Label62.Text = "L /"
        '
        'txt_L2
        '
        Me.txt_L2.Location = New System.Drawing.Point(262, 87)
        Me.txt_L2.Margin = New System.Windows.Forms.Padding(2)
        Me.txt_L2.Name = "txt_L2"
        Me.txt_L2.Size = New System.Drawing.Size(33, 20)
        Me.txt_L2.TabIndex = 59
        Me.txt_L2.Text = "15"
        Me.txt_L2.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label37
        '
        Me.Label37.AutoSize = True
        Me.Label37.Location = New System.Drawing.Point(652, 89)
        Me.Label37.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label37.Name = "Label37"
        Me.Label37.Size = New System.Drawing.Size(29, 13)
        Me.Label37.TabIndex = 50
        Me.Label37.Text = "(mm)"
        '
        'Label52
        '
        Me.Label52.AutoSize = True
        Me.Label52.Location = New System.Drawing.Point(143, 89)
        Me.Label52.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label52.Name = "Label52"
        Me.Label52.Size = New System.Drawing.Size(21, 13)
        Me.Label52.TabIndex = 58
        Me.Label52.Text = "L /"
        '
        'TabPage4
        '
        Me.TabPage4.BackColor = System.Drawing.Color.FromArgb(CType(CType(59, Byte), Integer), CType(CType(68, Byte), Integer), CType(CType(83, Byte), Integer))
        Me.TabPage4.Controls.Add(Me.PictureBox5)
        Me.TabPage4.Controls.Add(Me.btn_Chon_TD_Cot)
        Me.TabPage4.Controls.Add(Me.GroupBox9)
        Me.TabPage4.Location = New System.Drawing.Point(4, 22)
        Me.TabPage4.Margin = New System.Windows.Forms.Padding(2)
        Me.TabPage4.Name = "TabPage4"
        Me.TabPage4.Size = New System.Drawing.Size(1176, 401)
        Me.TabPage4.TabIndex = 3
        Me.TabPage4.Text = "Chọn tiết diện cột"
        '
        'PictureBox5
        '
        Me.PictureBox5.Image = My.Resources.Resources.logo_2_
        Me.PictureBox5.Location = New System.Drawing.Point(367, 221)
        Me.PictureBox5.Margin = New System.Windows.Forms.Padding(2)
        Me.PictureBox5.Name = "PictureBox5"
        Me.PictureBox5.Size = New System.Drawing.Size(242, 124)
        Me.PictureBox5.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.PictureBox5.TabIndex = 65
        Me.PictureBox5.TabStop = False
        '
        'btn_Chon_TD_Cot
        '
        Me.btn_Chon_TD_Cot.BackColor = System.Drawing.Color.White
        Me.btn_Chon_TD_Cot.Font = New System.Drawing.Font("Microsoft Sans Serif", 7.8!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btn_Chon_TD_Cot.ForeColor = System.Drawing.Color.Black
        Me.btn_Chon_TD_Cot.Location = New System.Drawing.Point(194, 254)
        Me.btn_Chon_TD_Cot.Margin = New System.Windows.Forms.Padding(2)
        Me.btn_Chon_TD_Cot.Name = "btn_Chon_TD_Cot"
        Me.btn_Chon_TD_Cot.Size = New System.Drawing.Size(126, 53)
        Me.btn_Chon_TD_Cot.TabIndex = 64
        Me.btn_Chon_TD_Cot.Text = "Tính toán"
        Me.btn_Chon_TD_Cot.UseVisualStyleBackColor = False
        '
        'GroupBox9
        '
        Me.GroupBox9.Controls.Add(Me.Label79)
        Me.GroupBox9.Controls.Add(Me.txt_tai_trongTB)
        Me.GroupBox9.Controls.Add(Me.Label78)
        Me.GroupBox9.Controls.Add(Me.Label76)
        Me.GroupBox9.Controls.Add(Me.txt_H_cot)
        Me.GroupBox9.Controls.Add(Me.Label77)
        Me.GroupBox9.Controls.Add(Me.Label57)
        Me.GroupBox9.Controls.Add(Me.txt_B_cot)
        Me.GroupBox9.Controls.Add(Me.Label63)
        Me.GroupBox9.Controls.Add(Me.Label38)
        Me.GroupBox9.Controls.Add(Me.txt_Dien_tich_cot)
        Me.GroupBox9.Controls.Add(Me.Label56)
        Me.GroupBox9.Controls.Add(Me.Label64)
        Me.GroupBox9.Controls.Add(Me.txt_Tong_tai_trong)
        Me.GroupBox9.Controls.Add(Me.Label75)
        Me.GroupBox9.Controls.Add(Me.Label67)
        Me.GroupBox9.Controls.Add(Me.txt_Dien_Chiu_Tai_Cot)
        Me.GroupBox9.Controls.Add(Me.Label73)
        Me.GroupBox9.Controls.Add(Me.txt_An_toan_BT)
        Me.GroupBox9.Controls.Add(Me.Label49)
        Me.GroupBox9.Controls.Add(Me.cob_cap_do_ben_bt)
        Me.GroupBox9.Controls.Add(Me.Label96)
        Me.GroupBox9.Controls.Add(Me.Label86)
        Me.GroupBox9.Controls.Add(Me.txt_Nen_BT)
        Me.GroupBox9.Controls.Add(Me.Label92)
        Me.GroupBox9.ForeColor = System.Drawing.Color.White
        Me.GroupBox9.Location = New System.Drawing.Point(11, 13)
        Me.GroupBox9.Margin = New System.Windows.Forms.Padding(2)
        Me.GroupBox9.Name = "GroupBox9"
        Me.GroupBox9.Padding = New System.Windows.Forms.Padding(2)
        Me.GroupBox9.Size = New System.Drawing.Size(597, 193)
        Me.GroupBox9.TabIndex = 63
        Me.GroupBox9.TabStop = False
        Me.GroupBox9.Text = "Sơ bộ tiết diện cột"
        '
        'Label79
        '
        Me.Label79.AutoSize = True
        Me.Label79.Location = New System.Drawing.Point(251, 89)
        Me.Label79.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label79.Name = "Label79"
        Me.Label79.Size = New System.Drawing.Size(47, 13)
        Me.Label79.TabIndex = 117
        Me.Label79.Text = "(KN/m2)"
        '
        'txt_tai_trongTB
        '
        Me.txt_tai_trongTB.Location = New System.Drawing.Point(183, 87)
        Me.txt_tai_trongTB.Margin = New System.Windows.Forms.Padding(2)
        Me.txt_tai_trongTB.Name = "txt_tai_trongTB"
        Me.txt_tai_trongTB.Size = New System.Drawing.Size(54, 20)
        Me.txt_tai_trongTB.TabIndex = 116
        Me.txt_tai_trongTB.Text = "12"
        Me.txt_tai_trongTB.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label78
        '
        Me.Label78.AutoSize = True
        Me.Label78.Location = New System.Drawing.Point(13, 89)
        Me.Label78.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label78.Name = "Label78"
        Me.Label78.Size = New System.Drawing.Size(158, 13)
        Me.Label78.TabIndex = 115
        Me.Label78.Text = "- Tải trọng trung bình cho 1m2:: "
        '
        'Label76
        '
        Me.Label76.AutoSize = True
        Me.Label76.Location = New System.Drawing.Point(552, 117)
        Me.Label76.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label76.Name = "Label76"
        Me.Label76.Size = New System.Drawing.Size(27, 13)
        Me.Label76.TabIndex = 114
        Me.Label76.Text = "(cm)"
        '
        'txt_H_cot
        '
        Me.txt_H_cot.Location = New System.Drawing.Point(485, 115)
        Me.txt_H_cot.Margin = New System.Windows.Forms.Padding(2)
        Me.txt_H_cot.Name = "txt_H_cot"
        Me.txt_H_cot.Size = New System.Drawing.Size(54, 20)
        Me.txt_H_cot.TabIndex = 113
        Me.txt_H_cot.Text = "40"
        Me.txt_H_cot.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label77
        '
        Me.Label77.AutoSize = True
        Me.Label77.Location = New System.Drawing.Point(359, 118)
        Me.Label77.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label77.Name = "Label77"
        Me.Label77.Size = New System.Drawing.Size(70, 13)
        Me.Label77.TabIndex = 112
        Me.Label77.Text = "- Chọn H cột:"
        '
        'Label57
        '
        Me.Label57.AutoSize = True
        Me.Label57.Location = New System.Drawing.Point(552, 88)
        Me.Label57.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label57.Name = "Label57"
        Me.Label57.Size = New System.Drawing.Size(27, 13)
        Me.Label57.TabIndex = 111
        Me.Label57.Text = "(cm)"
        '
        'txt_B_cot
        '
        Me.txt_B_cot.Location = New System.Drawing.Point(485, 86)
        Me.txt_B_cot.Margin = New System.Windows.Forms.Padding(2)
        Me.txt_B_cot.Name = "txt_B_cot"
        Me.txt_B_cot.Size = New System.Drawing.Size(54, 20)
        Me.txt_B_cot.TabIndex = 110
        Me.txt_B_cot.Text = "30"
        Me.txt_B_cot.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label63
        '
        Me.Label63.AutoSize = True
        Me.Label63.Location = New System.Drawing.Point(359, 89)
        Me.Label63.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label63.Name = "Label63"
        Me.Label63.Size = New System.Drawing.Size(69, 13)
        Me.Label63.TabIndex = 109
        Me.Label63.Text = "- Chọn B cột:"
        '
        'Label38
        '
        Me.Label38.AutoSize = True
        Me.Label38.Location = New System.Drawing.Point(552, 59)
        Me.Label38.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label38.Name = "Label38"
        Me.Label38.Size = New System.Drawing.Size(33, 13)
        Me.Label38.TabIndex = 108
        Me.Label38.Text = "(cm2)"
        '
        'txt_Dien_tich_cot
        '
        Me.txt_Dien_tich_cot.Enabled = False
        Me.txt_Dien_tich_cot.Location = New System.Drawing.Point(485, 58)
        Me.txt_Dien_tich_cot.Margin = New System.Windows.Forms.Padding(2)
        Me.txt_Dien_tich_cot.Name = "txt_Dien_tich_cot"
        Me.txt_Dien_tich_cot.Size = New System.Drawing.Size(54, 20)
        Me.txt_Dien_tich_cot.TabIndex = 107
        Me.txt_Dien_tich_cot.Text = "1500"
        Me.txt_Dien_tich_cot.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label56
        '
        Me.Label56.AutoSize = True
        Me.Label56.Location = New System.Drawing.Point(359, 60)
        Me.Label56.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label56.Name = "Label56"
        Me.Label56.Size = New System.Drawing.Size(127, 13)
        Me.Label56.TabIndex = 106
        Me.Label56.Text = "- Diện tích cột tính toán: "
        '
        'Label64
        '
        Me.Label64.AutoSize = True
        Me.Label64.Location = New System.Drawing.Point(552, 29)
        Me.Label64.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label64.Name = "Label64"
        Me.Label64.Size = New System.Drawing.Size(28, 13)
        Me.Label64.TabIndex = 105
        Me.Label64.Text = "(KN)"
        '
        'txt_Tong_tai_trong
        '
        Me.txt_Tong_tai_trong.Enabled = False
        Me.txt_Tong_tai_trong.Location = New System.Drawing.Point(485, 28)
        Me.txt_Tong_tai_trong.Margin = New System.Windows.Forms.Padding(2)
        Me.txt_Tong_tai_trong.Name = "txt_Tong_tai_trong"
        Me.txt_Tong_tai_trong.Size = New System.Drawing.Size(54, 20)
        Me.txt_Tong_tai_trong.TabIndex = 104
        Me.txt_Tong_tai_trong.Text = "1050"
        Me.txt_Tong_tai_trong.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label75
        '
        Me.Label75.AutoSize = True
        Me.Label75.Location = New System.Drawing.Point(359, 30)
        Me.Label75.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label75.Name = "Label75"
        Me.Label75.Size = New System.Drawing.Size(103, 13)
        Me.Label75.TabIndex = 103
        Me.Label75.Text = "- Tổng tải trọng cột: "
        '
        'Label67
        '
        Me.Label67.AutoSize = True
        Me.Label67.Location = New System.Drawing.Point(251, 146)
        Me.Label67.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label67.Name = "Label67"
        Me.Label67.Size = New System.Drawing.Size(27, 13)
        Me.Label67.TabIndex = 102
        Me.Label67.Text = "(m2)"
        '
        'txt_Dien_Chiu_Tai_Cot
        '
        Me.txt_Dien_Chiu_Tai_Cot.Location = New System.Drawing.Point(183, 145)
        Me.txt_Dien_Chiu_Tai_Cot.Margin = New System.Windows.Forms.Padding(2)
        Me.txt_Dien_Chiu_Tai_Cot.Name = "txt_Dien_Chiu_Tai_Cot"
        Me.txt_Dien_Chiu_Tai_Cot.Size = New System.Drawing.Size(54, 20)
        Me.txt_Dien_Chiu_Tai_Cot.TabIndex = 101
        Me.txt_Dien_Chiu_Tai_Cot.Text = "100"
        Me.txt_Dien_Chiu_Tai_Cot.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label73
        '
        Me.Label73.AutoSize = True
        Me.Label73.Location = New System.Drawing.Point(13, 147)
        Me.Label73.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label73.Name = "Label73"
        Me.Label73.Size = New System.Drawing.Size(165, 13)
        Me.Label73.TabIndex = 100
        Me.Label73.Text = "- Tổng diện tích chịu tải của cột: "
        '
        'txt_An_toan_BT
        '
        Me.txt_An_toan_BT.Location = New System.Drawing.Point(183, 115)
        Me.txt_An_toan_BT.Margin = New System.Windows.Forms.Padding(2)
        Me.txt_An_toan_BT.Name = "txt_An_toan_BT"
        Me.txt_An_toan_BT.Size = New System.Drawing.Size(54, 20)
        Me.txt_An_toan_BT.TabIndex = 98
        Me.txt_An_toan_BT.Text = "1.2"
        Me.txt_An_toan_BT.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label49
        '
        Me.Label49.AutoSize = True
        Me.Label49.Location = New System.Drawing.Point(13, 118)
        Me.Label49.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label49.Name = "Label49"
        Me.Label49.Size = New System.Drawing.Size(102, 13)
        Me.Label49.TabIndex = 97
        Me.Label49.Text = "- Hệ số an toàn (K): "
        '
        'cob_cap_do_ben_bt
        '
        Me.cob_cap_do_ben_bt.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cob_cap_do_ben_bt.FormattingEnabled = True
        Me.cob_cap_do_ben_bt.Items.AddRange(New Object() {"B15", "B20", "B22.5", "B25", "B30", "B35", "B40", "B45", "B50"})
        Me.cob_cap_do_ben_bt.Location = New System.Drawing.Point(183, 27)
        Me.cob_cap_do_ben_bt.Margin = New System.Windows.Forms.Padding(2)
        Me.cob_cap_do_ben_bt.Name = "cob_cap_do_ben_bt"
        Me.cob_cap_do_ben_bt.Size = New System.Drawing.Size(54, 21)
        Me.cob_cap_do_ben_bt.TabIndex = 96
        '
        'Label96
        '
        Me.Label96.AutoSize = True
        Me.Label96.Location = New System.Drawing.Point(16, 29)
        Me.Label96.Name = "Label96"
        Me.Label96.Size = New System.Drawing.Size(129, 13)
        Me.Label96.TabIndex = 95
        Me.Label96.Text = "- Cấp độ bền bê tông cột:"
        '
        'Label86
        '
        Me.Label86.AutoSize = True
        Me.Label86.Location = New System.Drawing.Point(251, 59)
        Me.Label86.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label86.Name = "Label86"
        Me.Label86.Size = New System.Drawing.Size(34, 13)
        Me.Label86.TabIndex = 47
        Me.Label86.Text = "(Mpa)"
        '
        'txt_Nen_BT
        '
        Me.txt_Nen_BT.Enabled = False
        Me.txt_Nen_BT.Location = New System.Drawing.Point(183, 58)
        Me.txt_Nen_BT.Margin = New System.Windows.Forms.Padding(2)
        Me.txt_Nen_BT.Name = "txt_Nen_BT"
        Me.txt_Nen_BT.Size = New System.Drawing.Size(54, 20)
        Me.txt_Nen_BT.TabIndex = 1
        Me.txt_Nen_BT.Text = "8.5"
        Me.txt_Nen_BT.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label92
        '
        Me.Label92.AutoSize = True
        Me.Label92.Location = New System.Drawing.Point(13, 60)
        Me.Label92.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label92.Name = "Label92"
        Me.Label92.Size = New System.Drawing.Size(157, 13)
        Me.Label92.TabIndex = 0
        Me.Label92.Text = "- Cường độ chịu nén bê tông là:"
        '
        'Form1
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(59, Byte), Integer), CType(CType(68, Byte), Integer), CType(CType(83, Byte), Integer))
        Me.ClientSize = New System.Drawing.Size(1202, 447)
        Me.Controls.Add(Me.TabControl1)
        Me.Controls.Add(Me.GroupBox1)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Margin = New System.Windows.Forms.Padding(2)
        Me.Name = "Form1"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Tính nhanh dầm đơn giản."
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox3.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.GroupBox4.ResumeLayout(False)
        Me.GroupBox4.PerformLayout()
        CType(Me.dataMAT_info, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox5.ResumeLayout(False)
        Me.GroupBox5.PerformLayout()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.pic_2_ngam, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.pic_2_goi, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.pic_1_ngam, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBox2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabControl1.ResumeLayout(False)
        Me.TabPage1.ResumeLayout(False)
        Me.TabPage2.ResumeLayout(False)
        CType(Me.PictureBox3, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox7.ResumeLayout(False)
        Me.GroupBox7.PerformLayout()
        Me.GroupBox8.ResumeLayout(False)
        Me.GroupBox8.PerformLayout()
        Me.TabPage3.ResumeLayout(False)
        CType(Me.PictureBox4, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox6.ResumeLayout(False)
        Me.GroupBox6.PerformLayout()
        Me.TabPage4.ResumeLayout(False)
        CType(Me.PictureBox5, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox9.ResumeLayout(False)
        Me.GroupBox9.PerformLayout()
        Me.ResumeLayout(False)

    End Sub

End Class
