Partial Class Frm_Linto
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Frm_Linto))
        Me.TabControl1 = New System.Windows.Forms.TabControl()
        Me.TabPage1 = New System.Windows.Forms.TabPage()
        Me.cob_tuong_xay = New System.Windows.Forms.CheckBox()
        Me.Button7 = New System.Windows.Forms.Button()
        Me.Button3 = New System.Windows.Forms.Button()
        Me.txt_melronia = New System.Windows.Forms.Label()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.Ra_melronia_dung = New System.Windows.Forms.RadioButton()
        Me.Ra_o_vang = New System.Windows.Forms.RadioButton()
        Me.Ra_melronia = New System.Windows.Forms.RadioButton()
        Me.Button1 = New System.Windows.Forms.Button()
        Me.btnVe = New System.Windows.Forms.Button()
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.Label21 = New System.Windows.Forms.Label()
        Me.txtA4 = New System.Windows.Forms.TextBox()
        Me.Label22 = New System.Windows.Forms.Label()
        Me.txtFi4 = New System.Windows.Forms.ComboBox()
        Me.Label23 = New System.Windows.Forms.Label()
        Me.Label18 = New System.Windows.Forms.Label()
        Me.txtA3 = New System.Windows.Forms.TextBox()
        Me.Label19 = New System.Windows.Forms.Label()
        Me.txtFi3 = New System.Windows.Forms.ComboBox()
        Me.Label20 = New System.Windows.Forms.Label()
        Me.Label15 = New System.Windows.Forms.Label()
        Me.txtA2 = New System.Windows.Forms.TextBox()
        Me.Label17 = New System.Windows.Forms.Label()
        Me.txtFi2 = New System.Windows.Forms.ComboBox()
        Me.Label16 = New System.Windows.Forms.Label()
        Me.txtFi1 = New System.Windows.Forms.ComboBox()
        Me.txtSL1 = New System.Windows.Forms.ComboBox()
        Me.Label25 = New System.Windows.Forms.Label()
        Me.Label26 = New System.Windows.Forms.Label()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.Label24 = New System.Windows.Forms.Label()
        Me.txtB2 = New System.Windows.Forms.TextBox()
        Me.txtCDO = New System.Windows.Forms.TextBox()
        Me.Label27 = New System.Windows.Forms.Label()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.txtH2 = New System.Windows.Forms.TextBox()
        Me.Label14 = New System.Windows.Forms.Label()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.txtH1 = New System.Windows.Forms.TextBox()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.txtB1 = New System.Windows.Forms.TextBox()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.txtNgamTuong = New System.Windows.Forms.TextBox()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Pic_o_Vang = New System.Windows.Forms.PictureBox()
        Me.Pic_melronia_dung = New System.Windows.Forms.PictureBox()
        Me.Pic_MelroNia = New System.Windows.Forms.PictureBox()
        Me.TabPage2 = New System.Windows.Forms.TabPage()
        Me.btn_copy_excel = New System.Windows.Forms.Button()
        Me.btn_xuat_excel = New System.Windows.Forms.Button()
        Me.Button2 = New System.Windows.Forms.Button()
        Me.Data123 = New System.Windows.Forms.DataGridView()
        Me.STT = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.NoiDung = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DonVi = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Cong = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.LinkLabel111 = New System.Windows.Forms.LinkLabel()
        Me.GroupBox6 = New System.Windows.Forms.GroupBox()
        Me.pic_vallaVan = New System.Windows.Forms.PictureBox()
        Me.pic_youtube = New System.Windows.Forms.PictureBox()
        Me.pic_zalo = New System.Windows.Forms.PictureBox()
        Me.Pic_facebook = New System.Windows.Forms.PictureBox()
        Me.TabControl1.SuspendLayout()
        Me.TabPage1.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        CType(Me.Pic_o_Vang, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Pic_melronia_dung, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Pic_MelroNia, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabPage2.SuspendLayout()
        CType(Me.Data123, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox6.SuspendLayout()
        CType(Me.pic_vallaVan, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.pic_youtube, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.pic_zalo, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Pic_facebook, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        'TabControl1
        Me.TabControl1.Controls.Add(Me.TabPage1)
        Me.TabControl1.Controls.Add(Me.TabPage2)
        Me.TabControl1.Location = New System.Drawing.Point(4, 11)
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.SelectedIndex = 0
        Me.TabControl1.Size = New System.Drawing.Size(648, 437)
        Me.TabControl1.TabIndex = 0
        'TabPage1
        Me.TabPage1.BackColor = System.Drawing.Color.FromArgb(CType(CType(59, Byte), Integer), CType(CType(68, Byte), Integer), CType(CType(83, Byte), Integer))
        Me.TabPage1.Controls.Add(Me.cob_tuong_xay)
        Me.TabPage1.Controls.Add(Me.Button7)
        Me.TabPage1.Controls.Add(Me.Button3)
        Me.TabPage1.Controls.Add(Me.txt_melronia)
        Me.TabPage1.Controls.Add(Me.Label10)
        Me.TabPage1.Controls.Add(Me.Ra_melronia_dung)
        Me.TabPage1.Controls.Add(Me.Ra_o_vang)
        Me.TabPage1.Controls.Add(Me.Ra_melronia)
        Me.TabPage1.Controls.Add(Me.Button1)
        Me.TabPage1.Controls.Add(Me.btnVe)
        Me.TabPage1.Controls.Add(Me.GroupBox3)
        Me.TabPage1.Controls.Add(Me.GroupBox2)
        Me.TabPage1.Controls.Add(Me.Pic_o_Vang)
        Me.TabPage1.Controls.Add(Me.Pic_melronia_dung)
        Me.TabPage1.Controls.Add(Me.Pic_MelroNia)
        Me.TabPage1.ForeColor = System.Drawing.Color.White
        Me.TabPage1.Location = New System.Drawing.Point(4, 22)
        Me.TabPage1.Name = "TabPage1"
        Me.TabPage1.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage1.Size = New System.Drawing.Size(640, 411)
        Me.TabPage1.TabIndex = 0
        Me.TabPage1.Text = "Vẽ giằng tường, lanh tô - Ô văng"
        'cob_tuong_xay
        Me.cob_tuong_xay.AutoSize = True
        Me.cob_tuong_xay.Location = New System.Drawing.Point(350, 223)
        Me.cob_tuong_xay.Name = "cob_tuong_xay"
        Me.cob_tuong_xay.Size = New System.Drawing.Size(115, 17)
        Me.cob_tuong_xay.TabIndex = 109
        Me.cob_tuong_xay.Text = "Có tường xây chèn"
        Me.cob_tuong_xay.UseVisualStyleBackColor = True
        'Button7
        Me.Button7.BackColor = System.Drawing.Color.FromArgb(CType(CType(33, Byte), Integer), CType(CType(40, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.Button7.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Button7.ForeColor = System.Drawing.Color.White
        Me.Button7.Image = My.Resources.Resources.Autocad35
        Me.Button7.ImageAlign = System.Drawing.ContentAlignment.TopCenter
        Me.Button7.Location = New System.Drawing.Point(350, 327)
        Me.Button7.Name = "Button7"
        Me.Button7.Size = New System.Drawing.Size(115, 40)
        Me.Button7.TabIndex = 108
        Me.Button7.Text = "Vào màn hình AutoCAD"
        Me.Button7.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.Button7.UseVisualStyleBackColor = False
        'Button3
        Me.Button3.BackColor = System.Drawing.Color.FromArgb(CType(CType(33, Byte), Integer), CType(CType(40, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.Button3.Cursor = System.Windows.Forms.Cursors.Hand
        Me.Button3.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Button3.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Button3.ForeColor = System.Drawing.Color.White
        Me.Button3.Location = New System.Drawing.Point(350, 272)
        Me.Button3.Name = "Button3"
        Me.Button3.Size = New System.Drawing.Size(115, 40)
        Me.Button3.TabIndex = 107
        Me.Button3.Text = "Lấy khối lượng từ bản vẽ"
        Me.Button3.UseVisualStyleBackColor = False
        'txt_melronia
        Me.txt_melronia.AutoSize = True
        Me.txt_melronia.BackColor = System.Drawing.Color.FromArgb(CType(CType(33, Byte), Integer), CType(CType(40, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.txt_melronia.Location = New System.Drawing.Point(596, 183)
        Me.txt_melronia.Name = "txt_melronia"
        Me.txt_melronia.Size = New System.Drawing.Size(13, 13)
        Me.txt_melronia.TabIndex = 103
        Me.txt_melronia.Text = "1"
        'Label10
        Me.Label10.AutoSize = True
        Me.Label10.Location = New System.Drawing.Point(32, 199)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(108, 13)
        Me.Label10.TabIndex = 11
        Me.Label10.Text = "- Bề rộng ô văng(B2):"
        'Ra_melronia_dung
        Me.Ra_melronia_dung.AutoSize = True
        Me.Ra_melronia_dung.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Ra_melronia_dung.Location = New System.Drawing.Point(248, 18)
        Me.Ra_melronia_dung.Name = "Ra_melronia_dung"
        Me.Ra_melronia_dung.Size = New System.Drawing.Size(105, 17)
        Me.Ra_melronia_dung.TabIndex = 81
        Me.Ra_melronia_dung.Text = " Lanh tô đứng"
        Me.Ra_melronia_dung.UseVisualStyleBackColor = True
        'Ra_o_vang
        Me.Ra_o_vang.AutoSize = True
        Me.Ra_o_vang.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Ra_o_vang.Location = New System.Drawing.Point(442, 18)
        Me.Ra_o_vang.Name = "Ra_o_vang"
        Me.Ra_o_vang.Size = New System.Drawing.Size(83, 17)
        Me.Ra_o_vang.TabIndex = 79
        Me.Ra_o_vang.Text = "Vẽ ô văng"
        Me.Ra_o_vang.UseVisualStyleBackColor = True
        'Ra_melronia
        Me.Ra_melronia.AutoSize = True
        Me.Ra_melronia.Checked = True
        Me.Ra_melronia.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Ra_melronia.Location = New System.Drawing.Point(25, 18)
        Me.Ra_melronia.Name = "Ra_melronia"
        Me.Ra_melronia.Size = New System.Drawing.Size(168, 17)
        Me.Ra_melronia.TabIndex = 78
        Me.Ra_melronia.TabStop = True
        Me.Ra_melronia.Text = "Vẽ giằng tường / Lanh tô"
        Me.Ra_melronia.UseVisualStyleBackColor = True
        'Button1
        Me.Button1.BackColor = System.Drawing.Color.FromArgb(CType(CType(33, Byte), Integer), CType(CType(40, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.Button1.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Button1.ForeColor = System.Drawing.Color.White
        Me.Button1.Image = My.Resources.Resources.dwg
        Me.Button1.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.Button1.Location = New System.Drawing.Point(494, 325)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(115, 40)
        Me.Button1.TabIndex = 23
        Me.Button1.Text = "Xuất mặt cắt và thống kê thép"
        Me.Button1.UseVisualStyleBackColor = False
        'btnVe
        Me.btnVe.BackColor = System.Drawing.Color.FromArgb(CType(CType(33, Byte), Integer), CType(CType(40, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.btnVe.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnVe.ForeColor = System.Drawing.Color.White
        Me.btnVe.Image = My.Resources.Resources.dwg
        Me.btnVe.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnVe.Location = New System.Drawing.Point(494, 270)
        Me.btnVe.Name = "btnVe"
        Me.btnVe.Size = New System.Drawing.Size(115, 40)
        Me.btnVe.TabIndex = 76
        Me.btnVe.Text = "Vẽ ra mặt bằng"
        Me.btnVe.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.btnVe.UseVisualStyleBackColor = False
        'GroupBox3
        Me.GroupBox3.Controls.Add(Me.Label21)
        Me.GroupBox3.Controls.Add(Me.txtA4)
        Me.GroupBox3.Controls.Add(Me.Label22)
        Me.GroupBox3.Controls.Add(Me.txtFi4)
        Me.GroupBox3.Controls.Add(Me.Label23)
        Me.GroupBox3.Controls.Add(Me.Label18)
        Me.GroupBox3.Controls.Add(Me.txtA3)
        Me.GroupBox3.Controls.Add(Me.Label19)
        Me.GroupBox3.Controls.Add(Me.txtFi3)
        Me.GroupBox3.Controls.Add(Me.Label20)
        Me.GroupBox3.Controls.Add(Me.Label15)
        Me.GroupBox3.Controls.Add(Me.txtA2)
        Me.GroupBox3.Controls.Add(Me.Label17)
        Me.GroupBox3.Controls.Add(Me.txtFi2)
        Me.GroupBox3.Controls.Add(Me.Label16)
        Me.GroupBox3.Controls.Add(Me.txtFi1)
        Me.GroupBox3.Controls.Add(Me.txtSL1)
        Me.GroupBox3.Controls.Add(Me.Label25)
        Me.GroupBox3.Controls.Add(Me.Label26)
        Me.GroupBox3.ForeColor = System.Drawing.Color.White
        Me.GroupBox3.Location = New System.Drawing.Point(17, 265)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(286, 130)
        Me.GroupBox3.TabIndex = 19
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "Bố trí thép"
        'Label21
        Me.Label21.AutoSize = True
        Me.Label21.Font = New System.Drawing.Font("Symbol", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(2, Byte))
        Me.Label21.Location = New System.Drawing.Point(104, 100)
        Me.Label21.Name = "Label21"
        Me.Label21.Size = New System.Drawing.Size(13, 16)
        Me.Label21.TabIndex = 21
        Me.Label21.Text = "f"
        'txtA4
        Me.txtA4.Location = New System.Drawing.Point(196, 99)
        Me.txtA4.Name = "txtA4"
        Me.txtA4.Size = New System.Drawing.Size(52, 20)
        Me.txtA4.TabIndex = 17
        Me.txtA4.Text = "200"
        'Label22
        Me.Label22.AutoSize = True
        Me.Label22.Location = New System.Drawing.Point(179, 102)
        Me.Label22.Name = "Label22"
        Me.Label22.Size = New System.Drawing.Size(13, 13)
        Me.Label22.TabIndex = 20
        Me.Label22.Text = "a"
        'txtFi4
        Me.txtFi4.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.txtFi4.FormattingEnabled = True
        Me.txtFi4.Items.AddRange(New Object() {"6", "8"})
        Me.txtFi4.Location = New System.Drawing.Point(120, 98)
        Me.txtFi4.Name = "txtFi4"
        Me.txtFi4.Size = New System.Drawing.Size(53, 21)
        Me.txtFi4.TabIndex = 19
        'Label23
        Me.Label23.AutoSize = True
        Me.Label23.Location = New System.Drawing.Point(13, 103)
        Me.Label23.Name = "Label23"
        Me.Label23.Size = New System.Drawing.Size(70, 13)
        Me.Label23.TabIndex = 18
        Me.Label23.Text = "- Thanh số 4:"
        'Label18
        Me.Label18.AutoSize = True
        Me.Label18.Font = New System.Drawing.Font("Symbol", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(2, Byte))
        Me.Label18.Location = New System.Drawing.Point(104, 73)
        Me.Label18.Name = "Label18"
        Me.Label18.Size = New System.Drawing.Size(13, 16)
        Me.Label18.TabIndex = 16
        Me.Label18.Text = "f"
        'txtA3
        Me.txtA3.Location = New System.Drawing.Point(196, 72)
        Me.txtA3.Name = "txtA3"
        Me.txtA3.Size = New System.Drawing.Size(52, 20)
        Me.txtA3.TabIndex = 12
        Me.txtA3.Text = "150"
        'Label19
        Me.Label19.AutoSize = True
        Me.Label19.Location = New System.Drawing.Point(179, 75)
        Me.Label19.Name = "Label19"
        Me.Label19.Size = New System.Drawing.Size(13, 13)
        Me.Label19.TabIndex = 15
        Me.Label19.Text = "a"
        'txtFi3
        Me.txtFi3.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.txtFi3.FormattingEnabled = True
        Me.txtFi3.Items.AddRange(New Object() {"8", "10", "12"})
        Me.txtFi3.Location = New System.Drawing.Point(120, 71)
        Me.txtFi3.Name = "txtFi3"
        Me.txtFi3.Size = New System.Drawing.Size(53, 21)
        Me.txtFi3.TabIndex = 14
        'Label20
        Me.Label20.AutoSize = True
        Me.Label20.Location = New System.Drawing.Point(13, 76)
        Me.Label20.Name = "Label20"
        Me.Label20.Size = New System.Drawing.Size(70, 13)
        Me.Label20.TabIndex = 13
        Me.Label20.Text = "- Thanh số 3:"
        'Label15
        Me.Label15.AutoSize = True
        Me.Label15.Font = New System.Drawing.Font("Symbol", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(2, Byte))
        Me.Label15.Location = New System.Drawing.Point(104, 46)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New System.Drawing.Size(13, 16)
        Me.Label15.TabIndex = 11
        Me.Label15.Text = "f"
        'txtA2
        Me.txtA2.Location = New System.Drawing.Point(196, 45)
        Me.txtA2.Name = "txtA2"
        Me.txtA2.Size = New System.Drawing.Size(52, 20)
        Me.txtA2.TabIndex = 5
        Me.txtA2.Text = "150"
        'Label17
        Me.Label17.AutoSize = True
        Me.Label17.Location = New System.Drawing.Point(179, 48)
        Me.Label17.Name = "Label17"
        Me.Label17.Size = New System.Drawing.Size(13, 13)
        Me.Label17.TabIndex = 10
        Me.Label17.Text = "a"
        'txtFi2
        Me.txtFi2.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.txtFi2.FormattingEnabled = True
        Me.txtFi2.Items.AddRange(New Object() {"6", "8"})
        Me.txtFi2.Location = New System.Drawing.Point(120, 44)
        Me.txtFi2.Name = "txtFi2"
        Me.txtFi2.Size = New System.Drawing.Size(53, 21)
        Me.txtFi2.TabIndex = 9
        'Label16
        Me.Label16.AutoSize = True
        Me.Label16.Location = New System.Drawing.Point(13, 49)
        Me.Label16.Name = "Label16"
        Me.Label16.Size = New System.Drawing.Size(70, 13)
        Me.Label16.TabIndex = 6
        Me.Label16.Text = "- Thanh số 2:"
        'txtFi1
        Me.txtFi1.FormattingEnabled = True
        Me.txtFi1.Items.AddRange(New Object() {"10", "12", "14", "16", "18", "20", "22", "25"})
        Me.txtFi1.Location = New System.Drawing.Point(196, 17)
        Me.txtFi1.Name = "txtFi1"
        Me.txtFi1.Size = New System.Drawing.Size(52, 21)
        Me.txtFi1.TabIndex = 5
        Me.txtFi1.Text = "14"
        'txtSL1
        Me.txtSL1.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.txtSL1.FormattingEnabled = True
        Me.txtSL1.Items.AddRange(New Object() {"2", "3", "4", "6", "8"})
        Me.txtSL1.Location = New System.Drawing.Point(120, 15)
        Me.txtSL1.Name = "txtSL1"
        Me.txtSL1.Size = New System.Drawing.Size(53, 21)
        Me.txtSL1.TabIndex = 4
        'Label25
        Me.Label25.AutoSize = True
        Me.Label25.Font = New System.Drawing.Font("Symbol", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(2, Byte))
        Me.Label25.Location = New System.Drawing.Point(178, 17)
        Me.Label25.Name = "Label25"
        Me.Label25.Size = New System.Drawing.Size(13, 16)
        Me.Label25.TabIndex = 3
        Me.Label25.Text = "f"
        'Label26
        Me.Label26.AutoSize = True
        Me.Label26.Location = New System.Drawing.Point(13, 21)
        Me.Label26.Name = "Label26"
        Me.Label26.Size = New System.Drawing.Size(70, 13)
        Me.Label26.TabIndex = 2
        Me.Label26.Text = "- Thanh số 1:"
        'GroupBox2
        Me.GroupBox2.Controls.Add(Me.Label24)
        Me.GroupBox2.Controls.Add(Me.txtB2)
        Me.GroupBox2.Controls.Add(Me.txtCDO)
        Me.GroupBox2.Controls.Add(Me.Label27)
        Me.GroupBox2.Controls.Add(Me.Label13)
        Me.GroupBox2.Controls.Add(Me.txtH2)
        Me.GroupBox2.Controls.Add(Me.Label14)
        Me.GroupBox2.Controls.Add(Me.Label11)
        Me.GroupBox2.Controls.Add(Me.txtH1)
        Me.GroupBox2.Controls.Add(Me.Label12)
        Me.GroupBox2.Controls.Add(Me.Label9)
        Me.GroupBox2.Controls.Add(Me.Label7)
        Me.GroupBox2.Controls.Add(Me.txtB1)
        Me.GroupBox2.Controls.Add(Me.Label8)
        Me.GroupBox2.Controls.Add(Me.Label5)
        Me.GroupBox2.Controls.Add(Me.txtNgamTuong)
        Me.GroupBox2.Controls.Add(Me.Label6)
        Me.GroupBox2.ForeColor = System.Drawing.Color.White
        Me.GroupBox2.Location = New System.Drawing.Point(17, 52)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(286, 207)
        Me.GroupBox2.TabIndex = 5
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Hình dạng"
        'Label24
        Me.Label24.AutoSize = True
        Me.Label24.Location = New System.Drawing.Point(255, 85)
        Me.Label24.Name = "Label24"
        Me.Label24.Size = New System.Drawing.Size(23, 13)
        Me.Label24.TabIndex = 21
        Me.Label24.Text = "mm"
        'txtB2
        Me.txtB2.Location = New System.Drawing.Point(158, 142)
        Me.txtB2.Name = "txtB2"
        Me.txtB2.Size = New System.Drawing.Size(70, 20)
        Me.txtB2.TabIndex = 10
        Me.txtB2.Text = "600"
        'txtCDO
        Me.txtCDO.Location = New System.Drawing.Point(158, 111)
        Me.txtCDO.Name = "txtCDO"
        Me.txtCDO.Size = New System.Drawing.Size(70, 20)
        Me.txtCDO.TabIndex = 19
        Me.txtCDO.Text = "2700"
        'Label27
        Me.Label27.AutoSize = True
        Me.Label27.Location = New System.Drawing.Point(16, 116)
        Me.Label27.Name = "Label27"
        Me.Label27.Size = New System.Drawing.Size(79, 13)
        Me.Label27.TabIndex = 20
        Me.Label27.Text = "- Cao độ (Cdo):"
        'Label13
        Me.Label13.AutoSize = True
        Me.Label13.Location = New System.Drawing.Point(255, 145)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(23, 13)
        Me.Label13.TabIndex = 18
        Me.Label13.Text = "mm"
        'txtH2
        Me.txtH2.Location = New System.Drawing.Point(158, 172)
        Me.txtH2.Name = "txtH2"
        Me.txtH2.Size = New System.Drawing.Size(70, 20)
        Me.txtH2.TabIndex = 16
        Me.txtH2.Text = "100"
        'Label14
        Me.Label14.AutoSize = True
        Me.Label14.Location = New System.Drawing.Point(16, 177)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(91, 13)
        Me.Label14.TabIndex = 17
        Me.Label14.Text = "- Dày ô văng(H2):"
        'Label11
        Me.Label11.AutoSize = True
        Me.Label11.Location = New System.Drawing.Point(255, 115)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(23, 13)
        Me.Label11.TabIndex = 15
        Me.Label11.Text = "mm"
        'txtH1
        Me.txtH1.Location = New System.Drawing.Point(158, 80)
        Me.txtH1.Name = "txtH1"
        Me.txtH1.Size = New System.Drawing.Size(70, 20)
        Me.txtH1.TabIndex = 13
        Me.txtH1.Text = "250"
        'Label12
        Me.Label12.AutoSize = True
        Me.Label12.Location = New System.Drawing.Point(16, 83)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(81, 13)
        Me.Label12.TabIndex = 14
        Me.Label12.Text = "- Cao dầm (H1):"
        'Label9
        Me.Label9.AutoSize = True
        Me.Label9.Location = New System.Drawing.Point(255, 175)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(23, 13)
        Me.Label9.TabIndex = 12
        Me.Label9.Text = "mm"
        'Label7
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(255, 55)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(23, 13)
        Me.Label7.TabIndex = 9
        Me.Label7.Text = "mm"
        'txtB1
        Me.txtB1.Location = New System.Drawing.Point(158, 51)
        Me.txtB1.Name = "txtB1"
        Me.txtB1.Size = New System.Drawing.Size(70, 20)
        Me.txtB1.TabIndex = 7
        Me.txtB1.Text = "220"
        'Label8
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(16, 54)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(102, 13)
        Me.Label8.TabIndex = 8
        Me.Label8.Text = "- Bề rộng tường(B1):"
        'Label5
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(255, 25)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(23, 13)
        Me.Label5.TabIndex = 6
        Me.Label5.Text = "mm"
        'txtNgamTuong
        Me.txtNgamTuong.Location = New System.Drawing.Point(158, 21)
        Me.txtNgamTuong.Name = "txtNgamTuong"
        Me.txtNgamTuong.Size = New System.Drawing.Size(70, 20)
        Me.txtNgamTuong.TabIndex = 4
        Me.txtNgamTuong.Text = "250"
        'Label6
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(16, 24)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(121, 13)
        Me.Label6.TabIndex = 5
        Me.Label6.Text = "- Phần ngàm vào tường:"
        'Pic_o_Vang
        Me.Pic_o_Vang.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Pic_o_Vang.Image = CType(resources.GetObject("Pic_o_Vang.Image"), System.Drawing.Image)
        Me.Pic_o_Vang.Location = New System.Drawing.Point(320, 58)
        Me.Pic_o_Vang.Name = "Pic_o_Vang"
        Me.Pic_o_Vang.Size = New System.Drawing.Size(303, 152)
        Me.Pic_o_Vang.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.Pic_o_Vang.TabIndex = 0
        Me.Pic_o_Vang.TabStop = False
        'Pic_melronia_dung
        Me.Pic_melronia_dung.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Pic_melronia_dung.Image = CType(resources.GetObject("Pic_melronia_dung.Image"), System.Drawing.Image)
        Me.Pic_melronia_dung.Location = New System.Drawing.Point(320, 58)
        Me.Pic_melronia_dung.Name = "Pic_melronia_dung"
        Me.Pic_melronia_dung.Size = New System.Drawing.Size(303, 152)
        Me.Pic_melronia_dung.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.Pic_melronia_dung.TabIndex = 102
        Me.Pic_melronia_dung.TabStop = False
        'Pic_MelroNia
        Me.Pic_MelroNia.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Pic_MelroNia.Image = CType(resources.GetObject("Pic_MelroNia.Image"), System.Drawing.Image)
        Me.Pic_MelroNia.Location = New System.Drawing.Point(320, 58)
        Me.Pic_MelroNia.Name = "Pic_MelroNia"
        Me.Pic_MelroNia.Size = New System.Drawing.Size(303, 152)
        Me.Pic_MelroNia.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.Pic_MelroNia.TabIndex = 80
        Me.Pic_MelroNia.TabStop = False
        'TabPage2
        Me.TabPage2.BackColor = System.Drawing.Color.FromArgb(CType(CType(59, Byte), Integer), CType(CType(68, Byte), Integer), CType(CType(83, Byte), Integer))
        Me.TabPage2.Controls.Add(Me.btn_copy_excel)
        Me.TabPage2.Controls.Add(Me.btn_xuat_excel)
        Me.TabPage2.Controls.Add(Me.Button2)
        Me.TabPage2.Controls.Add(Me.Data123)
        Me.TabPage2.Location = New System.Drawing.Point(4, 22)
        Me.TabPage2.Name = "TabPage2"
        Me.TabPage2.Size = New System.Drawing.Size(640, 411)
        Me.TabPage2.TabIndex = 1
        Me.TabPage2.Text = "Xuất tiên lượng"
        'btn_copy_excel
        Me.btn_copy_excel.BackColor = System.Drawing.Color.FromArgb(CType(CType(33, Byte), Integer), CType(CType(40, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.btn_copy_excel.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btn_copy_excel.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btn_copy_excel.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btn_copy_excel.ForeColor = System.Drawing.Color.White
        Me.btn_copy_excel.Location = New System.Drawing.Point(506, 353)
        Me.btn_copy_excel.Name = "btn_copy_excel"
        Me.btn_copy_excel.Size = New System.Drawing.Size(115, 40)
        Me.btn_copy_excel.TabIndex = 108
        Me.btn_copy_excel.Text = "Copy ra Excel"
        Me.btn_copy_excel.UseVisualStyleBackColor = False
        'btn_xuat_excel
        Me.btn_xuat_excel.BackColor = System.Drawing.Color.FromArgb(CType(CType(33, Byte), Integer), CType(CType(40, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.btn_xuat_excel.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btn_xuat_excel.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btn_xuat_excel.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btn_xuat_excel.ForeColor = System.Drawing.Color.White
        Me.btn_xuat_excel.Location = New System.Drawing.Point(361, 353)
        Me.btn_xuat_excel.Name = "btn_xuat_excel"
        Me.btn_xuat_excel.Size = New System.Drawing.Size(115, 40)
        Me.btn_xuat_excel.TabIndex = 107
        Me.btn_xuat_excel.Text = "Xuất ra Excel"
        Me.btn_xuat_excel.UseVisualStyleBackColor = False
        'Button2
        Me.Button2.BackColor = System.Drawing.Color.FromArgb(CType(CType(33, Byte), Integer), CType(CType(40, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.Button2.Cursor = System.Windows.Forms.Cursors.Hand
        Me.Button2.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Button2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Button2.ForeColor = System.Drawing.Color.White
        Me.Button2.Location = New System.Drawing.Point(216, 353)
        Me.Button2.Name = "Button2"
        Me.Button2.Size = New System.Drawing.Size(115, 40)
        Me.Button2.TabIndex = 106
        Me.Button2.Text = "Lấy khối lượng từ bản vẽ"
        Me.Button2.UseVisualStyleBackColor = False
        'Data123
        Me.Data123.AllowUserToAddRows = False
        Me.Data123.AllowUserToDeleteRows = False
        Me.Data123.AllowUserToOrderColumns = True
        Me.Data123.AllowUserToResizeRows = False
        Me.Data123.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Data123.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.Data123.ColumnHeadersVisible = False
        Me.Data123.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.STT, Me.NoiDung, Me.DonVi, Me.Cong})
        Me.Data123.Location = New System.Drawing.Point(15, 22)
        Me.Data123.Margin = New System.Windows.Forms.Padding(2)
        Me.Data123.Name = "Data123"
        Me.Data123.RowHeadersVisible = False
        Me.Data123.RowHeadersWidth = 62
        Me.Data123.RowTemplate.Height = 28
        Me.Data123.Size = New System.Drawing.Size(606, 314)
        Me.Data123.TabIndex = 28
        'STT
        Me.STT.HeaderText = "STT"
        Me.STT.MinimumWidth = 8
        Me.STT.Name = "STT"
        Me.STT.Width = 150
        'NoiDung
        Me.NoiDung.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.NoiDung.HeaderText = "Nội Dung"
        Me.NoiDung.MinimumWidth = 8
        Me.NoiDung.Name = "NoiDung"
        'DonVi
        Me.DonVi.HeaderText = "Đơn vị"
        Me.DonVi.MinimumWidth = 8
        Me.DonVi.Name = "DonVi"
        Me.DonVi.Width = 150
        'Cong
        Me.Cong.HeaderText = "Cộng"
        Me.Cong.MinimumWidth = 8
        Me.Cong.Name = "Cong"
        Me.Cong.Width = 150
        'LinkLabel111
        Me.LinkLabel111.AutoSize = True
        Me.LinkLabel111.BackColor = System.Drawing.Color.FromArgb(CType(CType(59, Byte), Integer), CType(CType(68, Byte), Integer), CType(CType(83, Byte), Integer))
        Me.LinkLabel111.DisabledLinkColor = System.Drawing.Color.Orange
        Me.LinkLabel111.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.2!, CType((System.Drawing.FontStyle.Bold Or System.Drawing.FontStyle.Italic), System.Drawing.FontStyle), System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LinkLabel111.ForeColor = System.Drawing.SystemColors.ActiveCaptionText
        Me.LinkLabel111.LinkColor = System.Drawing.Color.Yellow
        Me.LinkLabel111.Location = New System.Drawing.Point(322, 6)
        Me.LinkLabel111.Name = "LinkLabel111"
        Me.LinkLabel111.Size = New System.Drawing.Size(411, 17)
        Me.LinkLabel111.TabIndex = 99
        Me.LinkLabel111.TabStop = True
        Me.LinkLabel111.Text = "Link video hướng dẫn vẽ giằng tường, lanh tô, ô văng..."
        Me.LinkLabel111.VisitedLinkColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(0, Byte), Integer))
        'GroupBox6
        Me.GroupBox6.Controls.Add(Me.pic_vallaVan)
        Me.GroupBox6.Controls.Add(Me.pic_youtube)
        Me.GroupBox6.Controls.Add(Me.pic_zalo)
        Me.GroupBox6.Controls.Add(Me.Pic_facebook)
        Me.GroupBox6.ForeColor = System.Drawing.Color.White
        Me.GroupBox6.Location = New System.Drawing.Point(657, 25)
        Me.GroupBox6.Margin = New System.Windows.Forms.Padding(2)
        Me.GroupBox6.Name = "GroupBox6"
        Me.GroupBox6.Padding = New System.Windows.Forms.Padding(2)
        Me.GroupBox6.Size = New System.Drawing.Size(78, 423)
        Me.GroupBox6.TabIndex = 113
        Me.GroupBox6.TabStop = False
        Me.GroupBox6.Text = "Kết nối với vallaVan"
        'pic_vallaVan
        Me.pic_vallaVan.Image = My.Resources.Resources.Logo2
        Me.pic_vallaVan.Location = New System.Drawing.Point(12, 43)
        Me.pic_vallaVan.Margin = New System.Windows.Forms.Padding(2)
        Me.pic_vallaVan.Name = "pic_vallaVan"
        Me.pic_vallaVan.Size = New System.Drawing.Size(50, 50)
        Me.pic_vallaVan.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.pic_vallaVan.TabIndex = 97
        Me.pic_vallaVan.TabStop = False
        'pic_youtube
        Me.pic_youtube.Image = My.Resources.Resources.youtube1
        Me.pic_youtube.Location = New System.Drawing.Point(12, 209)
        Me.pic_youtube.Margin = New System.Windows.Forms.Padding(2)
        Me.pic_youtube.Name = "pic_youtube"
        Me.pic_youtube.Size = New System.Drawing.Size(50, 50)
        Me.pic_youtube.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.pic_youtube.TabIndex = 96
        Me.pic_youtube.TabStop = False
        'pic_zalo
        Me.pic_zalo.Image = My.Resources.Resources._65d9beda2498cdc69489
        Me.pic_zalo.Location = New System.Drawing.Point(12, 294)
        Me.pic_zalo.Margin = New System.Windows.Forms.Padding(2)
        Me.pic_zalo.Name = "pic_zalo"
        Me.pic_zalo.Size = New System.Drawing.Size(50, 50)
        Me.pic_zalo.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.pic_zalo.TabIndex = 98
        Me.pic_zalo.TabStop = False
        'Pic_facebook
        Me.Pic_facebook.Image = My.Resources.Resources.Facebook_Logo__2019_
        Me.Pic_facebook.Location = New System.Drawing.Point(12, 126)
        Me.Pic_facebook.Margin = New System.Windows.Forms.Padding(2)
        Me.Pic_facebook.Name = "Pic_facebook"
        Me.Pic_facebook.Size = New System.Drawing.Size(50, 50)
        Me.Pic_facebook.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.Pic_facebook.TabIndex = 95
        Me.Pic_facebook.TabStop = False
        'Frm_Linto
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(59, Byte), Integer), CType(CType(68, Byte), Integer), CType(CType(83, Byte), Integer))
        Me.ClientSize = New System.Drawing.Size(739, 452)
        Me.Controls.Add(Me.GroupBox6)
        Me.Controls.Add(Me.LinkLabel111)
        Me.Controls.Add(Me.TabControl1)
        Me.MaximizeBox = False
        Me.Name = "Frm_Linto"
        Me.Text = "vallaVan-Thiết kế giằng tường, lanh tô - Ô văng | www.cadtools.example"
        Me.TopMost = True
        Me.TabControl1.ResumeLayout(False)
        Me.TabPage1.ResumeLayout(False)
        Me.TabPage1.PerformLayout()
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox3.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        CType(Me.Pic_o_Vang, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Pic_melronia_dung, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Pic_MelroNia, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabPage2.ResumeLayout(False)
        CType(Me.Data123, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox6.ResumeLayout(False)
        CType(Me.pic_vallaVan, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.pic_youtube, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.pic_zalo, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Pic_facebook, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
