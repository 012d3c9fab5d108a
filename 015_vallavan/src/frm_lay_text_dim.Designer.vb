Partial Class frm_lay_text_dim
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.TabControl1 = New System.Windows.Forms.TabControl()
        Me.TabPage1 = New System.Windows.Forms.TabPage()
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Button10 = New System.Windows.Forms.Button()
        Me.Label20 = New System.Windows.Forms.Label()
        Me.cob_lay10 = New System.Windows.Forms.ComboBox()
        Me.Label21 = New System.Windows.Forms.Label()
        Me.Button9 = New System.Windows.Forms.Button()
        Me.Label22 = New System.Windows.Forms.Label()
        Me.cob_lay9 = New System.Windows.Forms.ComboBox()
        Me.Label23 = New System.Windows.Forms.Label()
        Me.Label24 = New System.Windows.Forms.Label()
        Me.Button8 = New System.Windows.Forms.Button()
        Me.Label25 = New System.Windows.Forms.Label()
        Me.cob_lay8 = New System.Windows.Forms.ComboBox()
        Me.Label26 = New System.Windows.Forms.Label()
        Me.Button7 = New System.Windows.Forms.Button()
        Me.Label27 = New System.Windows.Forms.Label()
        Me.cob_lay7 = New System.Windows.Forms.ComboBox()
        Me.Label28 = New System.Windows.Forms.Label()
        Me.Button6 = New System.Windows.Forms.Button()
        Me.cob_lay6 = New System.Windows.Forms.ComboBox()
        Me.Button5 = New System.Windows.Forms.Button()
        Me.cob_lay5 = New System.Windows.Forms.ComboBox()
        Me.Button4 = New System.Windows.Forms.Button()
        Me.cob_lay4 = New System.Windows.Forms.ComboBox()
        Me.Button3 = New System.Windows.Forms.Button()
        Me.cob_lay3 = New System.Windows.Forms.ComboBox()
        Me.Button2 = New System.Windows.Forms.Button()
        Me.cob_lay2 = New System.Windows.Forms.ComboBox()
        Me.Button1 = New System.Windows.Forms.Button()
        Me.cob_lay1 = New System.Windows.Forms.ComboBox()
        Me.GroupBox5 = New System.Windows.Forms.GroupBox()
        Me.CheckBox10 = New System.Windows.Forms.CheckBox()
        Me.CheckBox9 = New System.Windows.Forms.CheckBox()
        Me.CheckBox8 = New System.Windows.Forms.CheckBox()
        Me.CheckBox7 = New System.Windows.Forms.CheckBox()
        Me.CheckBox6 = New System.Windows.Forms.CheckBox()
        Me.CheckBox5 = New System.Windows.Forms.CheckBox()
        Me.CheckBox4 = New System.Windows.Forms.CheckBox()
        Me.CheckBox3 = New System.Windows.Forms.CheckBox()
        Me.CheckBox2 = New System.Windows.Forms.CheckBox()
        Me.CheckBox1 = New System.Windows.Forms.CheckBox()
        Me.btnColor10 = New System.Windows.Forms.Button()
        Me.cbx10 = New System.Windows.Forms.ComboBox()
        Me.btnColor9 = New System.Windows.Forms.Button()
        Me.cbx9 = New System.Windows.Forms.ComboBox()
        Me.btnColor8 = New System.Windows.Forms.Button()
        Me.cbx8 = New System.Windows.Forms.ComboBox()
        Me.btnColor7 = New System.Windows.Forms.Button()
        Me.cbx7 = New System.Windows.Forms.ComboBox()
        Me.btnColor6 = New System.Windows.Forms.Button()
        Me.cbx6 = New System.Windows.Forms.ComboBox()
        Me.btnColor5 = New System.Windows.Forms.Button()
        Me.cbx5 = New System.Windows.Forms.ComboBox()
        Me.btnColor4 = New System.Windows.Forms.Button()
        Me.cbx4 = New System.Windows.Forms.ComboBox()
        Me.btnColor3 = New System.Windows.Forms.Button()
        Me.cbx3 = New System.Windows.Forms.ComboBox()
        Me.btnColor2 = New System.Windows.Forms.Button()
        Me.cbx2 = New System.Windows.Forms.ComboBox()
        Me.btnColor1 = New System.Windows.Forms.Button()
        Me.cbx1 = New System.Windows.Forms.ComboBox()
        Me.btn_Chuyen = New System.Windows.Forms.Button()
        Me.btn_Save = New System.Windows.Forms.Button()
        Me.btn_Open = New System.Windows.Forms.Button()
        Me.TabPage2 = New System.Windows.Forms.TabPage()
        Me.GroupBox4 = New System.Windows.Forms.GroupBox()
        Me.txtTextWidth = New System.Windows.Forms.TextBox()
        Me.txtTextHeight = New System.Windows.Forms.TextBox()
        Me.btnTextColor = New System.Windows.Forms.Button()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.btnChuyenFont = New System.Windows.Forms.Button()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.cbxFont = New System.Windows.Forms.ComboBox()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.cbxTextStyle0Font = New System.Windows.Forms.ComboBox()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.btnChuyenText = New System.Windows.Forms.Button()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.cbxTextStyle1 = New System.Windows.Forms.ComboBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.cbxTextStyle0 = New System.Windows.Forms.ComboBox()
        Me.TabPage3 = New System.Windows.Forms.TabPage()
        Me.GroupBox6 = New System.Windows.Forms.GroupBox()
        Me.txtArrowSize = New System.Windows.Forms.TextBox()
        Me.txtExtendDim = New System.Windows.Forms.TextBox()
        Me.txtTextDimHeight = New System.Windows.Forms.TextBox()
        Me.btnTextDimColor = New System.Windows.Forms.Button()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.Label14 = New System.Windows.Forms.Label()
        Me.Label15 = New System.Windows.Forms.Label()
        Me.btnDoiDim = New System.Windows.Forms.Button()
        Me.Label16 = New System.Windows.Forms.Label()
        Me.cbxTextStyleOfDim = New System.Windows.Forms.ComboBox()
        Me.Label17 = New System.Windows.Forms.Label()
        Me.cbxDimStyle_Mod = New System.Windows.Forms.ComboBox()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.btnChuyenDim = New System.Windows.Forms.Button()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.cbxDimStyle1 = New System.Windows.Forms.ComboBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.cbxDimStyle0 = New System.Windows.Forms.ComboBox()
        Me.TabControl1.SuspendLayout()
        Me.TabPage1.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        Me.GroupBox5.SuspendLayout()
        Me.TabPage2.SuspendLayout()
        Me.GroupBox4.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.TabPage3.SuspendLayout()
        Me.GroupBox6.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.SuspendLayout()
        '
        'TabControl1
        '
        Me.TabControl1.Controls.Add(Me.TabPage1)
        Me.TabControl1.Controls.Add(Me.TabPage2)
        Me.TabControl1.Controls.Add(Me.TabPage3)
        Me.TabControl1.Location = New System.Drawing.Point(3, 2)
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.SelectedIndex = 0
        Me.TabControl1.Size = New System.Drawing.Size(699, 354)
        Me.TabControl1.TabIndex = 0
        '
        'TabPage1
        '
        Me.TabPage1.BackColor = System.Drawing.Color.FromArgb(CType(CType(59, Byte), Integer), CType(CType(68, Byte), Integer), CType(CType(83, Byte), Integer))
        Me.TabPage1.Controls.Add(Me.GroupBox3)
        Me.TabPage1.Controls.Add(Me.GroupBox5)
        Me.TabPage1.Controls.Add(Me.btn_Chuyen)
        Me.TabPage1.Controls.Add(Me.btn_Save)
        Me.TabPage1.Controls.Add(Me.btn_Open)
        Me.TabPage1.Location = New System.Drawing.Point(4, 22)
        Me.TabPage1.Name = "TabPage1"
        Me.TabPage1.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage1.Size = New System.Drawing.Size(691, 328)
        Me.TabPage1.TabIndex = 0
        Me.TabPage1.Text = "Quản lý Layer"
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.Label5)
        Me.GroupBox3.Controls.Add(Me.Button10)
        Me.GroupBox3.Controls.Add(Me.Label20)
        Me.GroupBox3.Controls.Add(Me.cob_lay10)
        Me.GroupBox3.Controls.Add(Me.Label21)
        Me.GroupBox3.Controls.Add(Me.Button9)
        Me.GroupBox3.Controls.Add(Me.Label22)
        Me.GroupBox3.Controls.Add(Me.cob_lay9)
        Me.GroupBox3.Controls.Add(Me.Label23)
        Me.GroupBox3.Controls.Add(Me.Label24)
        Me.GroupBox3.Controls.Add(Me.Button8)
        Me.GroupBox3.Controls.Add(Me.Label25)
        Me.GroupBox3.Controls.Add(Me.cob_lay8)
        Me.GroupBox3.Controls.Add(Me.Label26)
        Me.GroupBox3.Controls.Add(Me.Button7)
        Me.GroupBox3.Controls.Add(Me.Label27)
        Me.GroupBox3.Controls.Add(Me.cob_lay7)
        Me.GroupBox3.Controls.Add(Me.Label28)
        Me.GroupBox3.Controls.Add(Me.Button6)
        Me.GroupBox3.Controls.Add(Me.cob_lay6)
        Me.GroupBox3.Controls.Add(Me.Button5)
        Me.GroupBox3.Controls.Add(Me.cob_lay5)
        Me.GroupBox3.Controls.Add(Me.Button4)
        Me.GroupBox3.Controls.Add(Me.cob_lay4)
        Me.GroupBox3.Controls.Add(Me.Button3)
        Me.GroupBox3.Controls.Add(Me.cob_lay3)
        Me.GroupBox3.Controls.Add(Me.Button2)
        Me.GroupBox3.Controls.Add(Me.cob_lay2)
        Me.GroupBox3.Controls.Add(Me.Button1)
        Me.GroupBox3.Controls.Add(Me.cob_lay1)
        Me.GroupBox3.ForeColor = System.Drawing.Color.White
        Me.GroupBox3.Location = New System.Drawing.Point(17, 17)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(315, 293)
        Me.GroupBox3.TabIndex = 159
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "Danh sách Layer ban đầu"
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.ForeColor = System.Drawing.Color.White
        Me.Label5.Location = New System.Drawing.Point(13, 23)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(117, 13)
        Me.Label5.TabIndex = 120
        Me.Label5.Text = "- Layer nét norlazo bê tông"
        '
        'Button10
        '
        Me.Button10.BackColor = System.Drawing.Color.FromArgb(CType(CType(91, Byte), Integer), CType(CType(91, Byte), Integer), CType(CType(91, Byte), Integer))
        Me.Button10.Location = New System.Drawing.Point(276, 260)
        Me.Button10.Name = "Button10"
        Me.Button10.Size = New System.Drawing.Size(32, 23)
        Me.Button10.TabIndex = 149
        Me.Button10.UseVisualStyleBackColor = False
        '
        'Label20
        '
        Me.Label20.AutoSize = True
        Me.Label20.ForeColor = System.Drawing.Color.White
        Me.Label20.Location = New System.Drawing.Point(13, 50)
        Me.Label20.Name = "Label20"
        Me.Label20.Size = New System.Drawing.Size(63, 13)
        Me.Label20.TabIndex = 121
        Me.Label20.Text = "- Layer Dim:"
        '
        'cob_lay10
        '
        Me.cob_lay10.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cob_lay10.FormattingEnabled = True
        Me.cob_lay10.Location = New System.Drawing.Point(141, 262)
        Me.cob_lay10.Name = "cob_lay10"
        Me.cob_lay10.Size = New System.Drawing.Size(128, 21)
        Me.cob_lay10.TabIndex = 148
        '
        'Label21
        '
        Me.Label21.AutoSize = True
        Me.Label21.ForeColor = System.Drawing.Color.White
        Me.Label21.Location = New System.Drawing.Point(13, 266)
        Me.Label21.Name = "Label21"
        Me.Label21.Size = New System.Drawing.Size(97, 13)
        Me.Label21.TabIndex = 129
        Me.Label21.Text = "- Layer nét tim trục:"
        '
        'Button9
        '
        Me.Button9.BackColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(191, Byte), Integer))
        Me.Button9.Location = New System.Drawing.Point(276, 233)
        Me.Button9.Name = "Button9"
        Me.Button9.Size = New System.Drawing.Size(32, 23)
        Me.Button9.TabIndex = 146
        Me.Button9.UseVisualStyleBackColor = False
        '
        'Label22
        '
        Me.Label22.AutoSize = True
        Me.Label22.ForeColor = System.Drawing.Color.White
        Me.Label22.Location = New System.Drawing.Point(13, 77)
        Me.Label22.Name = "Label22"
        Me.Label22.Size = New System.Drawing.Size(79, 13)
        Me.Label22.TabIndex = 122
        Me.Label22.Text = "- Layer nét đứt:"
        '
        'cob_lay9
        '
        Me.cob_lay9.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cob_lay9.FormattingEnabled = True
        Me.cob_lay9.Location = New System.Drawing.Point(141, 235)
        Me.cob_lay9.Name = "cob_lay9"
        Me.cob_lay9.Size = New System.Drawing.Size(128, 21)
        Me.cob_lay9.TabIndex = 145
        '
        'Label23
        '
        Me.Label23.AutoSize = True
        Me.Label23.ForeColor = System.Drawing.Color.White
        Me.Label23.Location = New System.Drawing.Point(13, 239)
        Me.Label23.Name = "Label23"
        Me.Label23.Size = New System.Drawing.Size(100, 13)
        Me.Label23.TabIndex = 128
        Me.Label23.Text = "- Layer text mặt cắt:"
        '
        'Label24
        '
        Me.Label24.AutoSize = True
        Me.Label24.ForeColor = System.Drawing.Color.White
        Me.Label24.Location = New System.Drawing.Point(13, 104)
        Me.Label24.Name = "Label24"
        Me.Label24.Size = New System.Drawing.Size(87, 13)
        Me.Label24.TabIndex = 123
        Me.Label24.Text = "- Layer nét khác:"
        '
        'Button8
        '
        Me.Button8.BackColor = System.Drawing.Color.FromArgb(CType(CType(191, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.Button8.Location = New System.Drawing.Point(276, 206)
        Me.Button8.Name = "Button8"
        Me.Button8.Size = New System.Drawing.Size(32, 23)
        Me.Button8.TabIndex = 143
        Me.Button8.UseVisualStyleBackColor = False
        '
        'Label25
        '
        Me.Label25.AutoSize = True
        Me.Label25.ForeColor = System.Drawing.Color.White
        Me.Label25.Location = New System.Drawing.Point(13, 212)
        Me.Label25.Name = "Label25"
        Me.Label25.Size = New System.Drawing.Size(62, 13)
        Me.Label25.TabIndex = 127
        Me.Label25.Text = "- Layer text:"
        '
        'cob_lay8
        '
        Me.cob_lay8.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cob_lay8.FormattingEnabled = True
        Me.cob_lay8.Location = New System.Drawing.Point(141, 208)
        Me.cob_lay8.Name = "cob_lay8"
        Me.cob_lay8.Size = New System.Drawing.Size(128, 21)
        Me.cob_lay8.TabIndex = 142
        '
        'Label26
        '
        Me.Label26.AutoSize = True
        Me.Label26.ForeColor = System.Drawing.Color.White
        Me.Label26.Location = New System.Drawing.Point(13, 131)
        Me.Label26.Name = "Label26"
        Me.Label26.Size = New System.Drawing.Size(78, 13)
        Me.Label26.TabIndex = 124
        Me.Label26.Text = "- Layer nét cắt:"
        '
        'Button7
        '
        Me.Button7.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(127, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.Button7.Location = New System.Drawing.Point(276, 179)
        Me.Button7.Name = "Button7"
        Me.Button7.Size = New System.Drawing.Size(32, 23)
        Me.Button7.TabIndex = 140
        Me.Button7.UseVisualStyleBackColor = False
        '
        'Label27
        '
        Me.Label27.AutoSize = True
        Me.Label27.ForeColor = System.Drawing.Color.White
        Me.Label27.Location = New System.Drawing.Point(13, 185)
        Me.Label27.Name = "Label27"
        Me.Label27.Size = New System.Drawing.Size(102, 13)
        Me.Label27.TabIndex = 126
        Me.Label27.Text = "- Layer nét thép đai:"
        '
        'cob_lay7
        '
        Me.cob_lay7.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cob_lay7.FormattingEnabled = True
        Me.cob_lay7.Location = New System.Drawing.Point(141, 181)
        Me.cob_lay7.Name = "cob_lay7"
        Me.cob_lay7.Size = New System.Drawing.Size(128, 21)
        Me.cob_lay7.TabIndex = 139
        '
        'Label28
        '
        Me.Label28.AutoSize = True
        Me.Label28.ForeColor = System.Drawing.Color.White
        Me.Label28.Location = New System.Drawing.Point(13, 158)
        Me.Label28.Name = "Label28"
        Me.Label28.Size = New System.Drawing.Size(115, 13)
        Me.Label28.TabIndex = 125
        Me.Label28.Text = "- Layer nét thép chính:"
        '
        'Button6
        '
        Me.Button6.BackColor = System.Drawing.Color.Lime
        Me.Button6.Location = New System.Drawing.Point(276, 152)
        Me.Button6.Name = "Button6"
        Me.Button6.Size = New System.Drawing.Size(32, 23)
        Me.Button6.TabIndex = 137
        Me.Button6.UseVisualStyleBackColor = False
        '
        'cob_lay6
        '
        Me.cob_lay6.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cob_lay6.FormattingEnabled = True
        Me.cob_lay6.Location = New System.Drawing.Point(141, 154)
        Me.cob_lay6.Name = "cob_lay6"
        Me.cob_lay6.Size = New System.Drawing.Size(128, 21)
        Me.cob_lay6.TabIndex = 136
        '
        'Button5
        '
        Me.Button5.BackColor = System.Drawing.Color.Magenta
        Me.Button5.Location = New System.Drawing.Point(276, 125)
        Me.Button5.Name = "Button5"
        Me.Button5.Size = New System.Drawing.Size(32, 23)
        Me.Button5.TabIndex = 134
        Me.Button5.UseVisualStyleBackColor = False
        '
        'cob_lay5
        '
        Me.cob_lay5.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cob_lay5.FormattingEnabled = True
        Me.cob_lay5.Location = New System.Drawing.Point(141, 127)
        Me.cob_lay5.Name = "cob_lay5"
        Me.cob_lay5.Size = New System.Drawing.Size(128, 21)
        Me.cob_lay5.TabIndex = 133
        '
        'Button4
        '
        Me.Button4.BackColor = System.Drawing.Color.FromArgb(CType(CType(132, Byte), Integer), CType(CType(132, Byte), Integer), CType(CType(132, Byte), Integer))
        Me.Button4.Location = New System.Drawing.Point(276, 98)
        Me.Button4.Name = "Button4"
        Me.Button4.Size = New System.Drawing.Size(32, 23)
        Me.Button4.TabIndex = 131
        Me.Button4.UseVisualStyleBackColor = False
        '
        'cob_lay4
        '
        Me.cob_lay4.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cob_lay4.FormattingEnabled = True
        Me.cob_lay4.Location = New System.Drawing.Point(141, 100)
        Me.cob_lay4.Name = "cob_lay4"
        Me.cob_lay4.Size = New System.Drawing.Size(128, 21)
        Me.cob_lay4.TabIndex = 130
        '
        'Button3
        '
        Me.Button3.BackColor = System.Drawing.Color.FromArgb(CType(CType(91, Byte), Integer), CType(CType(91, Byte), Integer), CType(CType(91, Byte), Integer))
        Me.Button3.Location = New System.Drawing.Point(276, 71)
        Me.Button3.Name = "Button3"
        Me.Button3.Size = New System.Drawing.Size(32, 23)
        Me.Button3.TabIndex = 128
        Me.Button3.UseVisualStyleBackColor = False
        '
        'cob_lay3
        '
        Me.cob_lay3.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cob_lay3.FormattingEnabled = True
        Me.cob_lay3.Location = New System.Drawing.Point(141, 73)
        Me.cob_lay3.Name = "cob_lay3"
        Me.cob_lay3.Size = New System.Drawing.Size(128, 21)
        Me.cob_lay3.TabIndex = 127
        '
        'Button2
        '
        Me.Button2.BackColor = System.Drawing.Color.FromArgb(CType(CType(91, Byte), Integer), CType(CType(91, Byte), Integer), CType(CType(91, Byte), Integer))
        Me.Button2.Location = New System.Drawing.Point(276, 44)
        Me.Button2.Name = "Button2"
        Me.Button2.Size = New System.Drawing.Size(32, 23)
        Me.Button2.TabIndex = 125
        Me.Button2.UseVisualStyleBackColor = False
        '
        'cob_lay2
        '
        Me.cob_lay2.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cob_lay2.FormattingEnabled = True
        Me.cob_lay2.Location = New System.Drawing.Point(141, 46)
        Me.cob_lay2.Name = "cob_lay2"
        Me.cob_lay2.Size = New System.Drawing.Size(128, 21)
        Me.cob_lay2.TabIndex = 124
        '
        'Button1
        '
        Me.Button1.Location = New System.Drawing.Point(276, 17)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(32, 23)
        Me.Button1.TabIndex = 119
        Me.Button1.UseVisualStyleBackColor = True
        '
        'cob_lay1
        '
        Me.cob_lay1.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cob_lay1.FormattingEnabled = True
        Me.cob_lay1.Location = New System.Drawing.Point(141, 19)
        Me.cob_lay1.Name = "cob_lay1"
        Me.cob_lay1.Size = New System.Drawing.Size(128, 21)
        Me.cob_lay1.TabIndex = 118
        '
        'GroupBox5
        '
        Me.GroupBox5.Controls.Add(Me.CheckBox10)
        Me.GroupBox5.Controls.Add(Me.CheckBox9)
        Me.GroupBox5.Controls.Add(Me.CheckBox8)
        Me.GroupBox5.Controls.Add(Me.CheckBox7)
        Me.GroupBox5.Controls.Add(Me.CheckBox6)
        Me.GroupBox5.Controls.Add(Me.CheckBox5)
        Me.GroupBox5.Controls.Add(Me.CheckBox4)
        Me.GroupBox5.Controls.Add(Me.CheckBox3)
        Me.GroupBox5.Controls.Add(Me.CheckBox2)
        Me.GroupBox5.Controls.Add(Me.CheckBox1)
        Me.GroupBox5.Controls.Add(Me.btnColor10)
        Me.GroupBox5.Controls.Add(Me.cbx10)
        Me.GroupBox5.Controls.Add(Me.btnColor9)
        Me.GroupBox5.Controls.Add(Me.cbx9)
        Me.GroupBox5.Controls.Add(Me.btnColor8)
        Me.GroupBox5.Controls.Add(Me.cbx8)
        Me.GroupBox5.Controls.Add(Me.btnColor7)
        Me.GroupBox5.Controls.Add(Me.cbx7)
        Me.GroupBox5.Controls.Add(Me.btnColor6)
        Me.GroupBox5.Controls.Add(Me.cbx6)
        Me.GroupBox5.Controls.Add(Me.btnColor5)
        Me.GroupBox5.Controls.Add(Me.cbx5)
        Me.GroupBox5.Controls.Add(Me.btnColor4)
        Me.GroupBox5.Controls.Add(Me.cbx4)
        Me.GroupBox5.Controls.Add(Me.btnColor3)
        Me.GroupBox5.Controls.Add(Me.cbx3)
        Me.GroupBox5.Controls.Add(Me.btnColor2)
        Me.GroupBox5.Controls.Add(Me.cbx2)
        Me.GroupBox5.Controls.Add(Me.btnColor1)
        Me.GroupBox5.Controls.Add(Me.cbx1)
        Me.GroupBox5.ForeColor = System.Drawing.Color.White
        Me.GroupBox5.Location = New System.Drawing.Point(338, 17)
        Me.GroupBox5.Name = "GroupBox5"
        Me.GroupBox5.Size = New System.Drawing.Size(233, 293)
        Me.GroupBox5.TabIndex = 160
        Me.GroupBox5.TabStop = False
        Me.GroupBox5.Text = "Danh sách layer đích"
        '
        'CheckBox10
        '
        Me.CheckBox10.AutoSize = True
        Me.CheckBox10.Checked = True
        Me.CheckBox10.CheckState = System.Windows.Forms.CheckState.Checked
        Me.CheckBox10.Location = New System.Drawing.Point(195, 266)
        Me.CheckBox10.Name = "CheckBox10"
        Me.CheckBox10.Size = New System.Drawing.Size(15, 14)
        Me.CheckBox10.TabIndex = 159
        Me.CheckBox10.UseVisualStyleBackColor = True
        '
        'CheckBox9
        '
        Me.CheckBox9.AutoSize = True
        Me.CheckBox9.Checked = True
        Me.CheckBox9.CheckState = System.Windows.Forms.CheckState.Checked
        Me.CheckBox9.Location = New System.Drawing.Point(195, 239)
        Me.CheckBox9.Name = "CheckBox9"
        Me.CheckBox9.Size = New System.Drawing.Size(15, 14)
        Me.CheckBox9.TabIndex = 158
        Me.CheckBox9.UseVisualStyleBackColor = True
        '
        'CheckBox8
        '
        Me.CheckBox8.AutoSize = True
        Me.CheckBox8.Checked = True
        Me.CheckBox8.CheckState = System.Windows.Forms.CheckState.Checked
        Me.CheckBox8.Location = New System.Drawing.Point(195, 212)
        Me.CheckBox8.Name = "CheckBox8"
        Me.CheckBox8.Size = New System.Drawing.Size(15, 14)
        Me.CheckBox8.TabIndex = 157
        Me.CheckBox8.UseVisualStyleBackColor = True
        '
        'CheckBox7
        '
        Me.CheckBox7.AutoSize = True
        Me.CheckBox7.Checked = True
        Me.CheckBox7.CheckState = System.Windows.Forms.CheckState.Checked
        Me.CheckBox7.Location = New System.Drawing.Point(195, 184)
        Me.CheckBox7.Name = "CheckBox7"
        Me.CheckBox7.Size = New System.Drawing.Size(15, 14)
        Me.CheckBox7.TabIndex = 156
        Me.CheckBox7.UseVisualStyleBackColor = True
        '
        'CheckBox6
        '
        Me.CheckBox6.AutoSize = True
        Me.CheckBox6.Checked = True
        Me.CheckBox6.CheckState = System.Windows.Forms.CheckState.Checked
        Me.CheckBox6.Location = New System.Drawing.Point(195, 158)
        Me.CheckBox6.Name = "CheckBox6"
        Me.CheckBox6.Size = New System.Drawing.Size(15, 14)
        Me.CheckBox6.TabIndex = 155
        Me.CheckBox6.UseVisualStyleBackColor = True
        '
        'CheckBox5
        '
        Me.CheckBox5.AutoSize = True
        Me.CheckBox5.Checked = True
        Me.CheckBox5.CheckState = System.Windows.Forms.CheckState.Checked
        Me.CheckBox5.Location = New System.Drawing.Point(195, 131)
        Me.CheckBox5.Name = "CheckBox5"
        Me.CheckBox5.Size = New System.Drawing.Size(15, 14)
        Me.CheckBox5.TabIndex = 154
        Me.CheckBox5.UseVisualStyleBackColor = True
        '
        'CheckBox4
        '
        Me.CheckBox4.AutoSize = True
        Me.CheckBox4.Checked = True
        Me.CheckBox4.CheckState = System.Windows.Forms.CheckState.Checked
        Me.CheckBox4.Location = New System.Drawing.Point(195, 103)
        Me.CheckBox4.Name = "CheckBox4"
        Me.CheckBox4.Size = New System.Drawing.Size(15, 14)
        Me.CheckBox4.TabIndex = 153
        Me.CheckBox4.UseVisualStyleBackColor = True
        '
        'CheckBox3
        '
        Me.CheckBox3.AutoSize = True
        Me.CheckBox3.Checked = True
        Me.CheckBox3.CheckState = System.Windows.Forms.CheckState.Checked
        Me.CheckBox3.Location = New System.Drawing.Point(195, 76)
        Me.CheckBox3.Name = "CheckBox3"
        Me.CheckBox3.Size = New System.Drawing.Size(15, 14)
        Me.CheckBox3.TabIndex = 152
        Me.CheckBox3.UseVisualStyleBackColor = True
        '
        'CheckBox2
        '
        Me.CheckBox2.AutoSize = True
        Me.CheckBox2.Checked = True
        Me.CheckBox2.CheckState = System.Windows.Forms.CheckState.Checked
        Me.CheckBox2.Location = New System.Drawing.Point(195, 49)
        Me.CheckBox2.Name = "CheckBox2"
        Me.CheckBox2.Size = New System.Drawing.Size(15, 14)
        Me.CheckBox2.TabIndex = 151
        Me.CheckBox2.UseVisualStyleBackColor = True
        '
        'CheckBox1
        '
        Me.CheckBox1.AutoSize = True
        Me.CheckBox1.Checked = True
        Me.CheckBox1.CheckState = System.Windows.Forms.CheckState.Checked
        Me.CheckBox1.Location = New System.Drawing.Point(195, 22)
        Me.CheckBox1.Name = "CheckBox1"
        Me.CheckBox1.Size = New System.Drawing.Size(15, 14)
        Me.CheckBox1.TabIndex = 150
        Me.CheckBox1.UseVisualStyleBackColor = True
        '
        'btnColor10
        '
        Me.btnColor10.BackColor = System.Drawing.Color.FromArgb(CType(CType(91, Byte), Integer), CType(CType(91, Byte), Integer), CType(CType(91, Byte), Integer))
        Me.btnColor10.Location = New System.Drawing.Point(145, 260)
        Me.btnColor10.Name = "btnColor10"
        Me.btnColor10.Size = New System.Drawing.Size(32, 23)
        Me.btnColor10.TabIndex = 149
        Me.btnColor10.Text = "..."
        Me.btnColor10.UseVisualStyleBackColor = False
        '
        'cbx10
        '
        Me.cbx10.FormattingEnabled = True
        Me.cbx10.Location = New System.Drawing.Point(10, 262)
        Me.cbx10.Name = "cbx10"
        Me.cbx10.Size = New System.Drawing.Size(128, 21)
        Me.cbx10.TabIndex = 148
        Me.cbx10.Text = Global.sxcad.mdl_setup_sxcad.LA_TRUC
        '
        'btnColor9
        '
        Me.btnColor9.BackColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(191, Byte), Integer))
        Me.btnColor9.Location = New System.Drawing.Point(145, 233)
        Me.btnColor9.Name = "btnColor9"
        Me.btnColor9.Size = New System.Drawing.Size(32, 23)
        Me.btnColor9.TabIndex = 146
        Me.btnColor9.Text = "..."
        Me.btnColor9.UseVisualStyleBackColor = False
        '
        'cbx9
        '
        Me.cbx9.FormattingEnabled = True
        Me.cbx9.Location = New System.Drawing.Point(10, 235)
        Me.cbx9.Name = "cbx9"
        Me.cbx9.Size = New System.Drawing.Size(128, 21)
        Me.cbx9.TabIndex = 145
        Me.cbx9.Text = Global.sxcad.mdl_setup_sxcad.LA_TEXT_MC
        '
        'btnColor8
        '
        Me.btnColor8.BackColor = System.Drawing.Color.FromArgb(CType(CType(191, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.btnColor8.Location = New System.Drawing.Point(145, 206)
        Me.btnColor8.Name = "btnColor8"
        Me.btnColor8.Size = New System.Drawing.Size(32, 23)
        Me.btnColor8.TabIndex = 143
        Me.btnColor8.Text = "..."
        Me.btnColor8.UseVisualStyleBackColor = False
        '
        'cbx8
        '
        Me.cbx8.FormattingEnabled = True
        Me.cbx8.Location = New System.Drawing.Point(10, 208)
        Me.cbx8.Name = "cbx8"
        Me.cbx8.Size = New System.Drawing.Size(128, 21)
        Me.cbx8.TabIndex = 142
        Me.cbx8.Text = Global.sxcad.mdl_setup_sxcad.LA_TEXT
        '
        'btnColor7
        '
        Me.btnColor7.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(127, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.btnColor7.Location = New System.Drawing.Point(145, 179)
        Me.btnColor7.Name = "btnColor7"
        Me.btnColor7.Size = New System.Drawing.Size(32, 23)
        Me.btnColor7.TabIndex = 140
        Me.btnColor7.Text = "..."
        Me.btnColor7.UseVisualStyleBackColor = False
        '
        'cbx7
        '
        Me.cbx7.FormattingEnabled = True
        Me.cbx7.Location = New System.Drawing.Point(10, 181)
        Me.cbx7.Name = "cbx7"
        Me.cbx7.Size = New System.Drawing.Size(128, 21)
        Me.cbx7.TabIndex = 139
        Me.cbx7.Text = Global.sxcad.mdl_setup_sxcad.LA_TD
        '
        'btnColor6
        '
        Me.btnColor6.BackColor = System.Drawing.Color.Lime
        Me.btnColor6.Location = New System.Drawing.Point(145, 152)
        Me.btnColor6.Name = "btnColor6"
        Me.btnColor6.Size = New System.Drawing.Size(32, 23)
        Me.btnColor6.TabIndex = 137
        Me.btnColor6.Text = "..."
        Me.btnColor6.UseVisualStyleBackColor = False
        '
        'cbx6
        '
        Me.cbx6.FormattingEnabled = True
        Me.cbx6.Location = New System.Drawing.Point(10, 154)
        Me.cbx6.Name = "cbx6"
        Me.cbx6.Size = New System.Drawing.Size(128, 21)
        Me.cbx6.TabIndex = 136
        Me.cbx6.Text = Global.sxcad.mdl_setup_sxcad.LA_TC
        '
        'btnColor5
        '
        Me.btnColor5.BackColor = System.Drawing.Color.Magenta
        Me.btnColor5.Location = New System.Drawing.Point(145, 125)
        Me.btnColor5.Name = "btnColor5"
        Me.btnColor5.Size = New System.Drawing.Size(32, 23)
        Me.btnColor5.TabIndex = 134
        Me.btnColor5.Text = "..."
        Me.btnColor5.UseVisualStyleBackColor = False
        '
        'cbx5
        '
        Me.cbx5.FormattingEnabled = True
        Me.cbx5.Location = New System.Drawing.Point(10, 127)
        Me.cbx5.Name = "cbx5"
        Me.cbx5.Size = New System.Drawing.Size(128, 21)
        Me.cbx5.TabIndex = 133
        Me.cbx5.Text = Global.sxcad.mdl_setup_sxcad.LA_MC
        '
        'btnColor4
        '
        Me.btnColor4.BackColor = System.Drawing.Color.FromArgb(CType(CType(132, Byte), Integer), CType(CType(132, Byte), Integer), CType(CType(132, Byte), Integer))
        Me.btnColor4.Location = New System.Drawing.Point(145, 98)
        Me.btnColor4.Name = "btnColor4"
        Me.btnColor4.Size = New System.Drawing.Size(32, 23)
        Me.btnColor4.TabIndex = 131
        Me.btnColor4.Text = "..."
        Me.btnColor4.UseVisualStyleBackColor = False
        '
        'cbx4
        '
        Me.cbx4.FormattingEnabled = True
        Me.cbx4.Location = New System.Drawing.Point(10, 100)
        Me.cbx4.Name = "cbx4"
        Me.cbx4.Size = New System.Drawing.Size(128, 21)
        Me.cbx4.TabIndex = 130
        Me.cbx4.Text = Global.sxcad.mdl_setup_sxcad.LA_KHAC
        '
        'btnColor3
        '
        Me.btnColor3.BackColor = System.Drawing.Color.FromArgb(CType(CType(91, Byte), Integer), CType(CType(91, Byte), Integer), CType(CType(91, Byte), Integer))
        Me.btnColor3.Location = New System.Drawing.Point(145, 71)
        Me.btnColor3.Name = "btnColor3"
        Me.btnColor3.Size = New System.Drawing.Size(32, 23)
        Me.btnColor3.TabIndex = 128
        Me.btnColor3.Text = "..."
        Me.btnColor3.UseVisualStyleBackColor = False
        '
        'cbx3
        '
        Me.cbx3.FormattingEnabled = True
        Me.cbx3.Location = New System.Drawing.Point(10, 73)
        Me.cbx3.Name = "cbx3"
        Me.cbx3.Size = New System.Drawing.Size(128, 21)
        Me.cbx3.TabIndex = 127
        Me.cbx3.Text = Global.sxcad.mdl_setup_sxcad.LA_DUT
        '
        'btnColor2
        '
        Me.btnColor2.BackColor = System.Drawing.Color.FromArgb(CType(CType(91, Byte), Integer), CType(CType(91, Byte), Integer), CType(CType(91, Byte), Integer))
        Me.btnColor2.Location = New System.Drawing.Point(145, 44)
        Me.btnColor2.Name = "btnColor2"
        Me.btnColor2.Size = New System.Drawing.Size(32, 23)
        Me.btnColor2.TabIndex = 125
        Me.btnColor2.Text = "..."
        Me.btnColor2.UseVisualStyleBackColor = False
        '
        'cbx2
        '
        Me.cbx2.FormattingEnabled = True
        Me.cbx2.Location = New System.Drawing.Point(10, 46)
        Me.cbx2.Name = "cbx2"
        Me.cbx2.Size = New System.Drawing.Size(128, 21)
        Me.cbx2.TabIndex = 124
        Me.cbx2.Text = Global.sxcad.mdl_setup_sxcad.LA_DIM
        '
        'btnColor1
        '
        Me.btnColor1.Location = New System.Drawing.Point(145, 17)
        Me.btnColor1.Name = "btnColor1"
        Me.btnColor1.Size = New System.Drawing.Size(32, 23)
        Me.btnColor1.TabIndex = 119
        Me.btnColor1.Text = "..."
        Me.btnColor1.UseVisualStyleBackColor = True
        '
        'cbx1
        '
        Me.cbx1.FormattingEnabled = True
        Me.cbx1.Location = New System.Drawing.Point(10, 19)
        Me.cbx1.Name = "cbx1"
        Me.cbx1.Size = New System.Drawing.Size(128, 21)
        Me.cbx1.TabIndex = 118
        Me.cbx1.Text = Global.sxcad.mdl_setup_sxcad.LA_BT
        '
        'btn_Chuyen
        '
        Me.btn_Chuyen.BackColor = System.Drawing.SystemColors.Control
        Me.btn_Chuyen.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btn_Chuyen.ForeColor = System.Drawing.Color.Black
        Me.btn_Chuyen.Image = My.Resources.Resources.circular_arrow1
        Me.btn_Chuyen.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btn_Chuyen.Location = New System.Drawing.Point(592, 187)
        Me.btn_Chuyen.Name = "btn_Chuyen"
        Me.btn_Chuyen.Size = New System.Drawing.Size(76, 40)
        Me.btn_Chuyen.TabIndex = 156
        Me.btn_Chuyen.Text = "Chuyển Layer"
        Me.btn_Chuyen.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.btn_Chuyen.UseVisualStyleBackColor = False
        '
        'btn_Save
        '
        Me.btn_Save.BackColor = System.Drawing.SystemColors.Control
        Me.btn_Save.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btn_Save.ForeColor = System.Drawing.Color.Black
        Me.btn_Save.Image = My.Resources.Resources.save
        Me.btn_Save.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btn_Save.Location = New System.Drawing.Point(592, 129)
        Me.btn_Save.Name = "btn_Save"
        Me.btn_Save.Size = New System.Drawing.Size(76, 40)
        Me.btn_Save.TabIndex = 157
        Me.btn_Save.Text = "Save Layer"
        Me.btn_Save.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.btn_Save.UseVisualStyleBackColor = False
        '
        'btn_Open
        '
        Me.btn_Open.BackColor = System.Drawing.SystemColors.Control
        Me.btn_Open.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btn_Open.ForeColor = System.Drawing.Color.Black
        Me.btn_Open.Image = My.Resources.Resources.Open
        Me.btn_Open.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btn_Open.Location = New System.Drawing.Point(592, 71)
        Me.btn_Open.Name = "btn_Open"
        Me.btn_Open.Size = New System.Drawing.Size(76, 40)
        Me.btn_Open.TabIndex = 158
        Me.btn_Open.Text = "Open Layer"
        Me.btn_Open.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.btn_Open.UseVisualStyleBackColor = False
        '
        'TabPage2
        '
        Me.TabPage2.BackColor = System.Drawing.Color.FromArgb(CType(CType(59, Byte), Integer), CType(CType(68, Byte), Integer), CType(CType(83, Byte), Integer))
        Me.TabPage2.Controls.Add(Me.GroupBox4)
        Me.TabPage2.Controls.Add(Me.GroupBox1)
        Me.TabPage2.Location = New System.Drawing.Point(4, 22)
        Me.TabPage2.Name = "TabPage2"
        Me.TabPage2.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage2.Size = New System.Drawing.Size(691, 328)
        Me.TabPage2.TabIndex = 1
        Me.TabPage2.Text = "Quản lý Text Style"
        '
        'GroupBox4
        '
        Me.GroupBox4.Controls.Add(Me.txtTextWidth)
        Me.GroupBox4.Controls.Add(Me.txtTextHeight)
        Me.GroupBox4.Controls.Add(Me.btnTextColor)
        Me.GroupBox4.Controls.Add(Me.Label11)
        Me.GroupBox4.Controls.Add(Me.Label10)
        Me.GroupBox4.Controls.Add(Me.Label9)
        Me.GroupBox4.Controls.Add(Me.btnChuyenFont)
        Me.GroupBox4.Controls.Add(Me.Label6)
        Me.GroupBox4.Controls.Add(Me.cbxFont)
        Me.GroupBox4.Controls.Add(Me.Label7)
        Me.GroupBox4.Controls.Add(Me.cbxTextStyle0Font)
        Me.GroupBox4.ForeColor = System.Drawing.Color.White
        Me.GroupBox4.Location = New System.Drawing.Point(358, 17)
        Me.GroupBox4.Name = "GroupBox4"
        Me.GroupBox4.Size = New System.Drawing.Size(315, 289)
        Me.GroupBox4.TabIndex = 124
        Me.GroupBox4.TabStop = False
        Me.GroupBox4.Text = "Thay đổi Text Style"
        '
        'txtTextWidth
        '
        Me.txtTextWidth.Location = New System.Drawing.Point(142, 128)
        Me.txtTextWidth.Name = "txtTextWidth"
        Me.txtTextWidth.Size = New System.Drawing.Size(159, 20)
        Me.txtTextWidth.TabIndex = 140
        Me.txtTextWidth.Text = "0.75"
        '
        'txtTextHeight
        '
        Me.txtTextHeight.Location = New System.Drawing.Point(142, 95)
        Me.txtTextHeight.Name = "txtTextHeight"
        Me.txtTextHeight.Size = New System.Drawing.Size(159, 20)
        Me.txtTextHeight.TabIndex = 139
        Me.txtTextHeight.Text = "125"
        '
        'btnTextColor
        '
        Me.btnTextColor.BackColor = System.Drawing.Color.Lime
        Me.btnTextColor.Location = New System.Drawing.Point(142, 161)
        Me.btnTextColor.Name = "btnTextColor"
        Me.btnTextColor.Size = New System.Drawing.Size(159, 23)
        Me.btnTextColor.TabIndex = 138
        Me.btnTextColor.Text = "..."
        Me.btnTextColor.UseVisualStyleBackColor = False
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.ForeColor = System.Drawing.Color.White
        Me.Label11.Location = New System.Drawing.Point(13, 166)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(81, 13)
        Me.Label11.TabIndex = 131
        Me.Label11.Text = "Màu Text đích:"
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.ForeColor = System.Drawing.Color.White
        Me.Label10.Location = New System.Drawing.Point(13, 132)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(64, 13)
        Me.Label10.TabIndex = 129
        Me.Label10.Text = "Width đích:"
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.ForeColor = System.Drawing.Color.White
        Me.Label9.Location = New System.Drawing.Point(13, 98)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(67, 13)
        Me.Label9.TabIndex = 127
        Me.Label9.Text = "Height đích:"
        '
        'btnChuyenFont
        '
        Me.btnChuyenFont.BackColor = System.Drawing.SystemColors.Control
        Me.btnChuyenFont.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnChuyenFont.ForeColor = System.Drawing.Color.Black
        Me.btnChuyenFont.Image = My.Resources.Resources.Update
        Me.btnChuyenFont.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnChuyenFont.Location = New System.Drawing.Point(225, 232)
        Me.btnChuyenFont.Name = "btnChuyenFont"
        Me.btnChuyenFont.Size = New System.Drawing.Size(76, 40)
        Me.btnChuyenFont.TabIndex = 123
        Me.btnChuyenFont.Text = "Thay đổi"
        Me.btnChuyenFont.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.btnChuyenFont.UseVisualStyleBackColor = False
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.ForeColor = System.Drawing.Color.White
        Me.Label6.Location = New System.Drawing.Point(13, 64)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(78, 13)
        Me.Label6.TabIndex = 122
        Me.Label6.Text = "Font chữ đích:"
        '
        'cbxFont
        '
        Me.cbxFont.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbxFont.FormattingEnabled = True
        Me.cbxFont.Location = New System.Drawing.Point(142, 61)
        Me.cbxFont.Name = "cbxFont"
        Me.cbxFont.Size = New System.Drawing.Size(159, 21)
        Me.cbxFont.TabIndex = 121
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.ForeColor = System.Drawing.Color.White
        Me.Label7.Location = New System.Drawing.Point(13, 30)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(122, 13)
        Me.Label7.TabIndex = 120
        Me.Label7.Text = "Tên Text Style ban đầu:"
        '
        'cbxTextStyle0Font
        '
        Me.cbxTextStyle0Font.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbxTextStyle0Font.FormattingEnabled = True
        Me.cbxTextStyle0Font.Location = New System.Drawing.Point(142, 27)
        Me.cbxTextStyle0Font.Name = "cbxTextStyle0Font"
        Me.cbxTextStyle0Font.Size = New System.Drawing.Size(159, 21)
        Me.cbxTextStyle0Font.TabIndex = 118
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.btnChuyenText)
        Me.GroupBox1.Controls.Add(Me.Label2)
        Me.GroupBox1.Controls.Add(Me.cbxTextStyle1)
        Me.GroupBox1.Controls.Add(Me.Label1)
        Me.GroupBox1.Controls.Add(Me.cbxTextStyle0)
        Me.GroupBox1.ForeColor = System.Drawing.Color.White
        Me.GroupBox1.Location = New System.Drawing.Point(17, 17)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(315, 289)
        Me.GroupBox1.TabIndex = 123
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Chuyển đổi Text Style"
        '
        'btnChuyenText
        '
        Me.btnChuyenText.BackColor = System.Drawing.SystemColors.Control
        Me.btnChuyenText.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnChuyenText.ForeColor = System.Drawing.Color.Black
        Me.btnChuyenText.Image = My.Resources.Resources.circular_arrow1
        Me.btnChuyenText.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnChuyenText.Location = New System.Drawing.Point(225, 232)
        Me.btnChuyenText.Name = "btnChuyenText"
        Me.btnChuyenText.Size = New System.Drawing.Size(76, 40)
        Me.btnChuyenText.TabIndex = 123
        Me.btnChuyenText.Text = "Chuyển"
        Me.btnChuyenText.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.btnChuyenText.UseVisualStyleBackColor = False
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.ForeColor = System.Drawing.Color.White
        Me.Label2.Location = New System.Drawing.Point(13, 67)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(83, 13)
        Me.Label2.TabIndex = 122
        Me.Label2.Text = "Text Style đích:"
        '
        'cbxTextStyle1
        '
        Me.cbxTextStyle1.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbxTextStyle1.FormattingEnabled = True
        Me.cbxTextStyle1.Location = New System.Drawing.Point(142, 61)
        Me.cbxTextStyle1.Name = "cbxTextStyle1"
        Me.cbxTextStyle1.Size = New System.Drawing.Size(159, 21)
        Me.cbxTextStyle1.TabIndex = 121
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.ForeColor = System.Drawing.Color.White
        Me.Label1.Location = New System.Drawing.Point(13, 33)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(100, 13)
        Me.Label1.TabIndex = 120
        Me.Label1.Text = "Text Style ban đầu:"
        '
        'cbxTextStyle0
        '
        Me.cbxTextStyle0.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbxTextStyle0.FormattingEnabled = True
        Me.cbxTextStyle0.Location = New System.Drawing.Point(142, 27)
        Me.cbxTextStyle0.Name = "cbxTextStyle0"
        Me.cbxTextStyle0.Size = New System.Drawing.Size(159, 21)
        Me.cbxTextStyle0.TabIndex = 118
        '
        'TabPage3
        '
        Me.TabPage3.BackColor = System.Drawing.Color.FromArgb(CType(CType(59, Byte), Integer), CType(CType(68, Byte), Integer), CType(CType(83, Byte), Integer))
        Me.TabPage3.Controls.Add(Me.GroupBox6)
        Me.TabPage3.Controls.Add(Me.GroupBox2)
        Me.TabPage3.Location = New System.Drawing.Point(4, 22)
        Me.TabPage3.Name = "TabPage3"
        Me.TabPage3.Size = New System.Drawing.Size(691, 328)
        Me.TabPage3.TabIndex = 2
        Me.TabPage3.Text = "Quản lý Dim Style"
        '
        'GroupBox6
        '
        Me.GroupBox6.Controls.Add(Me.txtArrowSize)
        Me.GroupBox6.Controls.Add(Me.txtExtendDim)
        Me.GroupBox6.Controls.Add(Me.txtTextDimHeight)
        Me.GroupBox6.Controls.Add(Me.btnTextDimColor)
        Me.GroupBox6.Controls.Add(Me.Label12)
        Me.GroupBox6.Controls.Add(Me.Label13)
        Me.GroupBox6.Controls.Add(Me.Label14)
        Me.GroupBox6.Controls.Add(Me.Label15)
        Me.GroupBox6.Controls.Add(Me.btnDoiDim)
        Me.GroupBox6.Controls.Add(Me.Label16)
        Me.GroupBox6.Controls.Add(Me.cbxTextStyleOfDim)
        Me.GroupBox6.Controls.Add(Me.Label17)
        Me.GroupBox6.Controls.Add(Me.cbxDimStyle_Mod)
        Me.GroupBox6.ForeColor = System.Drawing.Color.White
        Me.GroupBox6.Location = New System.Drawing.Point(358, 17)
        Me.GroupBox6.Name = "GroupBox6"
        Me.GroupBox6.Size = New System.Drawing.Size(315, 289)
        Me.GroupBox6.TabIndex = 141
        Me.GroupBox6.TabStop = False
        Me.GroupBox6.Text = "Thay đổi Dim"
        '
        'txtArrowSize
        '
        Me.txtArrowSize.Location = New System.Drawing.Point(142, 156)
        Me.txtArrowSize.Name = "txtArrowSize"
        Me.txtArrowSize.Size = New System.Drawing.Size(159, 20)
        Me.txtArrowSize.TabIndex = 142
        Me.txtArrowSize.Text = "0.18"
        '
        'txtExtendDim
        '
        Me.txtExtendDim.Location = New System.Drawing.Point(142, 187)
        Me.txtExtendDim.Name = "txtExtendDim"
        Me.txtExtendDim.Size = New System.Drawing.Size(159, 20)
        Me.txtExtendDim.TabIndex = 141
        Me.txtExtendDim.Text = "2.5"
        '
        'txtTextDimHeight
        '
        Me.txtTextDimHeight.Location = New System.Drawing.Point(142, 125)
        Me.txtTextDimHeight.Name = "txtTextDimHeight"
        Me.txtTextDimHeight.Size = New System.Drawing.Size(159, 20)
        Me.txtTextDimHeight.TabIndex = 140
        Me.txtTextDimHeight.Text = "2.5"
        '
        'btnTextDimColor
        '
        Me.btnTextDimColor.BackColor = System.Drawing.Color.FromArgb(CType(CType(191, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.btnTextDimColor.Location = New System.Drawing.Point(142, 91)
        Me.btnTextDimColor.Name = "btnTextDimColor"
        Me.btnTextDimColor.Size = New System.Drawing.Size(159, 23)
        Me.btnTextDimColor.TabIndex = 138
        Me.btnTextDimColor.Text = "..."
        Me.btnTextDimColor.UseVisualStyleBackColor = False
        '
        'Label12
        '
        Me.Label12.AutoSize = True
        Me.Label12.ForeColor = System.Drawing.Color.White
        Me.Label12.Location = New System.Drawing.Point(14, 186)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(87, 13)
        Me.Label12.TabIndex = 131
        Me.Label12.Text = "Extend Dim đích"
        '
        'Label13
        '
        Me.Label13.AutoSize = True
        Me.Label13.ForeColor = System.Drawing.Color.White
        Me.Label13.Location = New System.Drawing.Point(13, 155)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(102, 13)
        Me.Label13.TabIndex = 129
        Me.Label13.Text = "Arrow size Dim đích"
        '
        'Label14
        '
        Me.Label14.AutoSize = True
        Me.Label14.ForeColor = System.Drawing.Color.White
        Me.Label14.Location = New System.Drawing.Point(13, 124)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(112, 13)
        Me.Label14.TabIndex = 127
        Me.Label14.Text = "Text Height Dim đích:"
        '
        'Label15
        '
        Me.Label15.AutoSize = True
        Me.Label15.ForeColor = System.Drawing.Color.White
        Me.Label15.Location = New System.Drawing.Point(13, 93)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New System.Drawing.Size(104, 13)
        Me.Label15.TabIndex = 125
        Me.Label15.Text = "Text Dim color đích:"
        '
        'btnDoiDim
        '
        Me.btnDoiDim.BackColor = System.Drawing.SystemColors.Control
        Me.btnDoiDim.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnDoiDim.ForeColor = System.Drawing.Color.Black
        Me.btnDoiDim.Image = My.Resources.Resources.Update
        Me.btnDoiDim.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnDoiDim.Location = New System.Drawing.Point(225, 232)
        Me.btnDoiDim.Name = "btnDoiDim"
        Me.btnDoiDim.Size = New System.Drawing.Size(76, 40)
        Me.btnDoiDim.TabIndex = 123
        Me.btnDoiDim.Text = "Thay đổi"
        Me.btnDoiDim.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.btnDoiDim.UseVisualStyleBackColor = False
        '
        'Label16
        '
        Me.Label16.AutoSize = True
        Me.Label16.ForeColor = System.Drawing.Color.White
        Me.Label16.Location = New System.Drawing.Point(13, 62)
        Me.Label16.Name = "Label16"
        Me.Label16.Size = New System.Drawing.Size(104, 13)
        Me.Label16.TabIndex = 122
        Me.Label16.Text = "Text Style Dim đích:"
        '
        'cbxTextStyleOfDim
        '
        Me.cbxTextStyleOfDim.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbxTextStyleOfDim.FormattingEnabled = True
        Me.cbxTextStyleOfDim.Location = New System.Drawing.Point(142, 59)
        Me.cbxTextStyleOfDim.Name = "cbxTextStyleOfDim"
        Me.cbxTextStyleOfDim.Size = New System.Drawing.Size(159, 21)
        Me.cbxTextStyleOfDim.TabIndex = 121
        '
        'Label17
        '
        Me.Label17.AutoSize = True
        Me.Label17.ForeColor = System.Drawing.Color.White
        Me.Label17.Location = New System.Drawing.Point(13, 31)
        Me.Label17.Name = "Label17"
        Me.Label17.Size = New System.Drawing.Size(119, 13)
        Me.Label17.TabIndex = 120
        Me.Label17.Text = "Tên Dim Style ban đầu:"
        '
        'cbxDimStyle_Mod
        '
        Me.cbxDimStyle_Mod.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbxDimStyle_Mod.FormattingEnabled = True
        Me.cbxDimStyle_Mod.Location = New System.Drawing.Point(142, 27)
        Me.cbxDimStyle_Mod.Name = "cbxDimStyle_Mod"
        Me.cbxDimStyle_Mod.Size = New System.Drawing.Size(159, 21)
        Me.cbxDimStyle_Mod.TabIndex = 118
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.btnChuyenDim)
        Me.GroupBox2.Controls.Add(Me.Label3)
        Me.GroupBox2.Controls.Add(Me.cbxDimStyle1)
        Me.GroupBox2.Controls.Add(Me.Label4)
        Me.GroupBox2.Controls.Add(Me.cbxDimStyle0)
        Me.GroupBox2.ForeColor = System.Drawing.Color.White
        Me.GroupBox2.Location = New System.Drawing.Point(17, 17)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(315, 289)
        Me.GroupBox2.TabIndex = 140
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Chuyển đổi Dim Style"
        '
        'btnChuyenDim
        '
        Me.btnChuyenDim.BackColor = System.Drawing.SystemColors.Control
        Me.btnChuyenDim.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnChuyenDim.ForeColor = System.Drawing.Color.Black
        Me.btnChuyenDim.Image = My.Resources.Resources.circular_arrow
        Me.btnChuyenDim.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnChuyenDim.Location = New System.Drawing.Point(225, 232)
        Me.btnChuyenDim.Name = "btnChuyenDim"
        Me.btnChuyenDim.Size = New System.Drawing.Size(76, 40)
        Me.btnChuyenDim.TabIndex = 123
        Me.btnChuyenDim.Text = "Chuyển"
        Me.btnChuyenDim.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.btnChuyenDim.UseVisualStyleBackColor = False
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.ForeColor = System.Drawing.Color.White
        Me.Label3.Location = New System.Drawing.Point(13, 67)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(80, 13)
        Me.Label3.TabIndex = 122
        Me.Label3.Text = "Dim Style đích:"
        '
        'cbxDimStyle1
        '
        Me.cbxDimStyle1.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbxDimStyle1.FormattingEnabled = True
        Me.cbxDimStyle1.Location = New System.Drawing.Point(142, 61)
        Me.cbxDimStyle1.Name = "cbxDimStyle1"
        Me.cbxDimStyle1.Size = New System.Drawing.Size(159, 21)
        Me.cbxDimStyle1.TabIndex = 121
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.ForeColor = System.Drawing.Color.White
        Me.Label4.Location = New System.Drawing.Point(13, 33)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(97, 13)
        Me.Label4.TabIndex = 120
        Me.Label4.Text = "Dim Style ban đầu:"
        '
        'cbxDimStyle0
        '
        Me.cbxDimStyle0.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbxDimStyle0.FormattingEnabled = True
        Me.cbxDimStyle0.Location = New System.Drawing.Point(142, 27)
        Me.cbxDimStyle0.Name = "cbxDimStyle0"
        Me.cbxDimStyle0.Size = New System.Drawing.Size(159, 21)
        Me.cbxDimStyle0.TabIndex = 118
        '
        'frm_lay_text_dim
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(59, Byte), Integer), CType(CType(68, Byte), Integer), CType(CType(83, Byte), Integer))
        Me.ClientSize = New System.Drawing.Size(704, 359)
        Me.Controls.Add(Me.TabControl1)
        Me.Name = "frm_lay_text_dim"
        Me.Text = "sxCAD-Quản lý Layer Text Dim Style | www.cadtools.example"
        Me.TopMost = True
        Me.TabControl1.ResumeLayout(False)
        Me.TabPage1.ResumeLayout(False)
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox3.PerformLayout()
        Me.GroupBox5.ResumeLayout(False)
        Me.GroupBox5.PerformLayout()
        Me.TabPage2.ResumeLayout(False)
        Me.GroupBox4.ResumeLayout(False)
        Me.GroupBox4.PerformLayout()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.TabPage3.ResumeLayout(False)
        Me.GroupBox6.ResumeLayout(False)
        Me.GroupBox6.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.ResumeLayout(False)

    End Sub

End Class
