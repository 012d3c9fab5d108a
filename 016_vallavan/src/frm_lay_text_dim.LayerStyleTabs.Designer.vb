Partial Class frm_lay_text_dim
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        TabControl1 = New TabControl()
        TabPage1 = New TabPage()
        GroupBox3 = New GroupBox()
        Label5 = New Label()
        Button10 = New Button()
        Label20 = New Label()
        cob_lay10 = New ComboBox()
        Label21 = New Label()
        Button9 = New Button()
        Label22 = New Label()
        cob_lay9 = New ComboBox()
        Label23 = New Label()
        Label24 = New Label()
        Button8 = New Button()
        Label25 = New Label()
        cob_lay8 = New ComboBox()
        Label26 = New Label()
        Button7 = New Button()
        Label27 = New Label()
        cob_lay7 = New ComboBox()
        Label28 = New Label()
        Button6 = New Button()
        cob_lay6 = New ComboBox()
        Button5 = New Button()
        cob_lay5 = New ComboBox()
        Button4 = New Button()
        cob_lay4 = New ComboBox()
        Button3 = New Button()
        cob_lay3 = New ComboBox()
        Button2 = New Button()
        cob_lay2 = New ComboBox()
        Button1 = New Button()
        cob_lay1 = New ComboBox()
        GroupBox5 = New GroupBox()
        CheckBox10 = New CheckBox()
        CheckBox9 = New CheckBox()
        CheckBox8 = New CheckBox()
        CheckBox7 = New CheckBox()
        CheckBox6 = New CheckBox()
        CheckBox5 = New CheckBox()
        CheckBox4 = New CheckBox()
        CheckBox3 = New CheckBox()
        CheckBox2 = New CheckBox()
        CheckBox1 = New CheckBox()
        btnColor10 = New Button()
        cbx10 = New ComboBox()
        btnColor9 = New Button()
        cbx9 = New ComboBox()
        btnColor8 = New Button()
        cbx8 = New ComboBox()
        btnColor7 = New Button()
        cbx7 = New ComboBox()
        btnColor6 = New Button()
        cbx6 = New ComboBox()
        btnColor5 = New Button()
        cbx5 = New ComboBox()
        btnColor4 = New Button()
        cbx4 = New ComboBox()
        btnColor3 = New Button()
        cbx3 = New ComboBox()
        btnColor2 = New Button()
        cbx2 = New ComboBox()
        btnColor1 = New Button()
        cbx1 = New ComboBox()
        btn_Chuyen = New Button()
        btn_Save = New Button()
        btn_Open = New Button()
        TabPage2 = New TabPage()
        GroupBox4 = New GroupBox()
        txtTextWidth = New TextBox()
        txtTextHeight = New TextBox()
        btnTextColor = New Button()
        Label11 = New Label()
        Label10 = New Label()
        Label9 = New Label()
        btnChuyenFont = New Button()
        Label6 = New Label()
        cbxFont = New ComboBox()
        Label7 = New Label()
        cbxTextStyle0Font = New ComboBox()
        GroupBox1 = New GroupBox()
        btnChuyenText = New Button()
        Label2 = New Label()
        cbxTextStyle1 = New ComboBox()
        Label1 = New Label()
        cbxTextStyle0 = New ComboBox()
        TabPage3 = New TabPage()
        GroupBox6 = New GroupBox()
        txtArrowSize = New TextBox()
        txtExtendDim = New TextBox()
        txtTextDimHeight = New TextBox()
        btnTextDimColor = New Button()
        Label12 = New Label()
        Label13 = New Label()
        Label14 = New Label()
        Label15 = New Label()
        btnDoiDim = New Button()
        Label16 = New Label()
        cbxTextStyleOfDim = New ComboBox()
        Label17 = New Label()
        cbxDimStyle_Mod = New ComboBox()
        GroupBox2 = New GroupBox()
        btnChuyenDim = New Button()
        Label3 = New Label()
        cbxDimStyle1 = New ComboBox()
        Label4 = New Label()
        cbxDimStyle0 = New ComboBox()
        TabControl1.SuspendLayout()
        TabPage1.SuspendLayout()
        GroupBox3.SuspendLayout()
        GroupBox5.SuspendLayout()
        TabPage2.SuspendLayout()
        GroupBox4.SuspendLayout()
        GroupBox1.SuspendLayout()
        TabPage3.SuspendLayout()
        GroupBox6.SuspendLayout()
        GroupBox2.SuspendLayout()
        SuspendLayout()
        '
        ' TabControl1
        '
        TabControl1.Controls.Add(TabPage1)
        TabControl1.Controls.Add(TabPage2)
        TabControl1.Controls.Add(TabPage3)
        TabControl1.Location = New Point(3, 2)
        TabControl1.Name = "TabControl1"
        TabControl1.SelectedIndex = 0
        TabControl1.Size = New Size(699, 354)
        TabControl1.TabIndex = 0
        '
        ' TabPage1
        '
        TabPage1.BackColor = Color.FromArgb(CByte(59), CByte(68), CByte(83))
        TabPage1.Controls.Add(GroupBox3)
        TabPage1.Controls.Add(GroupBox5)
        TabPage1.Controls.Add(btn_Chuyen)
        TabPage1.Controls.Add(btn_Save)
        TabPage1.Controls.Add(btn_Open)
        TabPage1.Location = New Point(4, 22)
        TabPage1.Name = "TabPage1"
        TabPage1.Padding = New Padding(3)
        TabPage1.Size = New Size(691, 328)
        TabPage1.TabIndex = 0
        TabPage1.Text = "Quản lý Layer"
        '
        ' GroupBox3
        '
        GroupBox3.Controls.Add(Label5)
        GroupBox3.Controls.Add(Button10)
        GroupBox3.Controls.Add(Label20)
        GroupBox3.Controls.Add(cob_lay10)
        GroupBox3.Controls.Add(Label21)
        GroupBox3.Controls.Add(Button9)
        GroupBox3.Controls.Add(Label22)
        GroupBox3.Controls.Add(cob_lay9)
        GroupBox3.Controls.Add(Label23)
        GroupBox3.Controls.Add(Label24)
        GroupBox3.Controls.Add(Button8)
        GroupBox3.Controls.Add(Label25)
        GroupBox3.Controls.Add(cob_lay8)
        GroupBox3.Controls.Add(Label26)
        GroupBox3.Controls.Add(Button7)
        GroupBox3.Controls.Add(Label27)
        GroupBox3.Controls.Add(cob_lay7)
        GroupBox3.Controls.Add(Label28)
        GroupBox3.Controls.Add(Button6)
        GroupBox3.Controls.Add(cob_lay6)
        GroupBox3.Controls.Add(Button5)
        GroupBox3.Controls.Add(cob_lay5)
        GroupBox3.Controls.Add(Button4)
        GroupBox3.Controls.Add(cob_lay4)
        GroupBox3.Controls.Add(Button3)
        GroupBox3.Controls.Add(cob_lay3)
        GroupBox3.Controls.Add(Button2)
        GroupBox3.Controls.Add(cob_lay2)
        GroupBox3.Controls.Add(Button1)
        GroupBox3.Controls.Add(cob_lay1)
        GroupBox3.ForeColor = Color.White
        GroupBox3.Location = New Point(17, 17)
        GroupBox3.Name = "GroupBox3"
        GroupBox3.Size = New Size(315, 293)
        GroupBox3.TabIndex = 159
        GroupBox3.TabStop = False
        GroupBox3.Text = "Danh sách Layer ban đầu"
        '
        ' Label5
        '
        Label5.AutoSize = True
        Label5.ForeColor = Color.White
        Label5.Location = New Point(13, 23)
        Label5.Name = "Label5"
        Label5.Size = New Size(117, 13)
        Label5.TabIndex = 120
        Label5.Text = "- Layer nét norlazo bê tông"
        '
        ' Button10
        '
        Button10.BackColor = Color.FromArgb(CByte(91), CByte(91), CByte(91))
        Button10.Location = New Point(276, 260)
        Button10.Name = "Button10"
        Button10.Size = New Size(32, 23)
        Button10.TabIndex = 149
        Button10.UseVisualStyleBackColor = False
        '
        ' Label20
        '
        Label20.AutoSize = True
        Label20.ForeColor = Color.White
        Label20.Location = New Point(13, 50)
        Label20.Name = "Label20"
        Label20.Size = New Size(63, 13)
        Label20.TabIndex = 121
        Label20.Text = "- Layer Dim:"
        '
        ' cob_lay10
        '
        cob_lay10.DropDownStyle = ComboBoxStyle.DropDownList
        cob_lay10.FormattingEnabled = True
        cob_lay10.Location = New Point(141, 262)
        cob_lay10.Name = "cob_lay10"
        cob_lay10.Size = New Size(128, 21)
        cob_lay10.TabIndex = 148
        '
        ' Label21
        '
        Label21.AutoSize = True
        Label21.ForeColor = Color.White
        Label21.Location = New Point(13, 266)
        Label21.Name = "Label21"
        Label21.Size = New Size(97, 13)
        Label21.TabIndex = 129
        Label21.Text = "- Layer nét tim trục:"
        '
        ' Button9
        '
        Button9.BackColor = Color.FromArgb(CByte(0), CByte(255), CByte(191))
        Button9.Location = New Point(276, 233)
        Button9.Name = "Button9"
        Button9.Size = New Size(32, 23)
        Button9.TabIndex = 146
        Button9.UseVisualStyleBackColor = False
        '
        ' Label22
        '
        Label22.AutoSize = True
        Label22.ForeColor = Color.White
        Label22.Location = New Point(13, 77)
        Label22.Name = "Label22"
        Label22.Size = New Size(79, 13)
        Label22.TabIndex = 122
        Label22.Text = "- Layer nét đứt:"
        '
        ' cob_lay9
        '
        cob_lay9.DropDownStyle = ComboBoxStyle.DropDownList
        cob_lay9.FormattingEnabled = True
        cob_lay9.Location = New Point(141, 235)
        cob_lay9.Name = "cob_lay9"
        cob_lay9.Size = New Size(128, 21)
        cob_lay9.TabIndex = 145
        '
        ' Label23
        '
        Label23.AutoSize = True
        Label23.ForeColor = Color.White
        Label23.Location = New Point(13, 239)
        Label23.Name = "Label23"
        Label23.Size = New Size(100, 13)
        Label23.TabIndex = 128
        Label23.Text = "- Layer text mặt cắt:"
        '
        ' Label24
        '
        Label24.AutoSize = True
        Label24.ForeColor = Color.White
        Label24.Location = New Point(13, 104)
        Label24.Name = "Label24"
        Label24.Size = New Size(87, 13)
        Label24.TabIndex = 123
        Label24.Text = "- Layer nét khác:"
        '
        ' Button8
        '
        Button8.BackColor = Color.FromArgb(CByte(191), CByte(255), CByte(0))
        Button8.Location = New Point(276, 206)
        Button8.Name = "Button8"
        Button8.Size = New Size(32, 23)
        Button8.TabIndex = 143
        Button8.UseVisualStyleBackColor = False
        '
        ' Label25
        '
        Label25.AutoSize = True
        Label25.ForeColor = Color.White
        Label25.Location = New Point(13, 212)
        Label25.Name = "Label25"
        Label25.Size = New Size(62, 13)
        Label25.TabIndex = 127
        Label25.Text = "- Layer text:"
        '
        ' cob_lay8
        '
        cob_lay8.DropDownStyle = ComboBoxStyle.DropDownList
        cob_lay8.FormattingEnabled = True
        cob_lay8.Location = New Point(141, 208)
        cob_lay8.Name = "cob_lay8"
        cob_lay8.Size = New Size(128, 21)
        cob_lay8.TabIndex = 142
        '
        ' Label26
        '
        Label26.AutoSize = True
        Label26.ForeColor = Color.White
        Label26.Location = New Point(13, 131)
        Label26.Name = "Label26"
        Label26.Size = New Size(78, 13)
        Label26.TabIndex = 124
        Label26.Text = "- Layer nét cắt:"
        '
        ' Button7
        '
        Button7.BackColor = Color.FromArgb(CByte(255), CByte(127), CByte(0))
        Button7.Location = New Point(276, 179)
        Button7.Name = "Button7"
        Button7.Size = New Size(32, 23)
        Button7.TabIndex = 140
        Button7.UseVisualStyleBackColor = False
        '
        ' Label27
        '
        Label27.AutoSize = True
        Label27.ForeColor = Color.White
        Label27.Location = New Point(13, 185)
        Label27.Name = "Label27"
        Label27.Size = New Size(102, 13)
        Label27.TabIndex = 126
        Label27.Text = "- Layer nét thép đai:"
        '
        ' cob_lay7
        '
        cob_lay7.DropDownStyle = ComboBoxStyle.DropDownList
        cob_lay7.FormattingEnabled = True
        cob_lay7.Location = New Point(141, 181)
        cob_lay7.Name = "cob_lay7"
        cob_lay7.Size = New Size(128, 21)
        cob_lay7.TabIndex = 139
        '
        ' Label28
        '
        Label28.AutoSize = True
        Label28.ForeColor = Color.White
        Label28.Location = New Point(13, 158)
        Label28.Name = "Label28"
        Label28.Size = New Size(115, 13)
        Label28.TabIndex = 125
        Label28.Text = "- Layer nét thép chính:"
        '
        ' Button6
        '
        Button6.BackColor = Color.Lime
        Button6.Location = New Point(276, 152)
        Button6.Name = "Button6"
        Button6.Size = New Size(32, 23)
        Button6.TabIndex = 137
        Button6.UseVisualStyleBackColor = False
        '
        ' cob_lay6
        '
        cob_lay6.DropDownStyle = ComboBoxStyle.DropDownList
        cob_lay6.FormattingEnabled = True
        cob_lay6.Location = New Point(141, 154)
        cob_lay6.Name = "cob_lay6"
        cob_lay6.Size = New Size(128, 21)
        cob_lay6.TabIndex = 136
        '
        ' Button5
        '
        Button5.BackColor = Color.Magenta
        Button5.Location = New Point(276, 125)
        Button5.Name = "Button5"
        Button5.Size = New Size(32, 23)
        Button5.TabIndex = 134
        Button5.UseVisualStyleBackColor = False
        '
        ' cob_lay5
        '
        cob_lay5.DropDownStyle = ComboBoxStyle.DropDownList
        cob_lay5.FormattingEnabled = True
        cob_lay5.Location = New Point(141, 127)
        cob_lay5.Name = "cob_lay5"
        cob_lay5.Size = New Size(128, 21)
        cob_lay5.TabIndex = 133
        '
        ' Button4
        '
        Button4.BackColor = Color.FromArgb(CByte(132), CByte(132), CByte(132))
        Button4.Location = New Point(276, 98)
        Button4.Name = "Button4"
        Button4.Size = New Size(32, 23)
        Button4.TabIndex = 131
        Button4.UseVisualStyleBackColor = False
        '
        ' cob_lay4
        '
        cob_lay4.DropDownStyle = ComboBoxStyle.DropDownList
        cob_lay4.FormattingEnabled = True
        cob_lay4.Location = New Point(141, 100)
        cob_lay4.Name = "cob_lay4"
        cob_lay4.Size = New Size(128, 21)
        cob_lay4.TabIndex = 130
        '
        ' Button3
        '
        Button3.BackColor = Color.FromArgb(CByte(91), CByte(91), CByte(91))
        Button3.Location = New Point(276, 71)
        Button3.Name = "Button3"
        Button3.Size = New Size(32, 23)
        Button3.TabIndex = 128
        Button3.UseVisualStyleBackColor = False
        '
        ' cob_lay3
        '
        cob_lay3.DropDownStyle = ComboBoxStyle.DropDownList
        cob_lay3.FormattingEnabled = True
        cob_lay3.Location = New Point(141, 73)
        cob_lay3.Name = "cob_lay3"
        cob_lay3.Size = New Size(128, 21)
        cob_lay3.TabIndex = 127
        '
        ' Button2
        '
        Button2.BackColor = Color.FromArgb(CByte(91), CByte(91), CByte(91))
        Button2.Location = New Point(276, 44)
        Button2.Name = "Button2"
        Button2.Size = New Size(32, 23)
        Button2.TabIndex = 125
        Button2.UseVisualStyleBackColor = False
        '
        ' cob_lay2
        '
        cob_lay2.DropDownStyle = ComboBoxStyle.DropDownList
        cob_lay2.FormattingEnabled = True
        cob_lay2.Location = New Point(141, 46)
        cob_lay2.Name = "cob_lay2"
        cob_lay2.Size = New Size(128, 21)
        cob_lay2.TabIndex = 124
        '
        ' Button1
        '
        Button1.Location = New Point(276, 17)
        Button1.Name = "Button1"
        Button1.Size = New Size(32, 23)
        Button1.TabIndex = 119
        Button1.UseVisualStyleBackColor = True
        '
        ' cob_lay1
        '
        cob_lay1.DropDownStyle = ComboBoxStyle.DropDownList
        cob_lay1.FormattingEnabled = True
        cob_lay1.Location = New Point(141, 19)
        cob_lay1.Name = "cob_lay1"
        cob_lay1.Size = New Size(128, 21)
        cob_lay1.TabIndex = 118
        '
        ' GroupBox5
        '
        GroupBox5.Controls.Add(CheckBox10)
        GroupBox5.Controls.Add(CheckBox9)
        GroupBox5.Controls.Add(CheckBox8)
        GroupBox5.Controls.Add(CheckBox7)
        GroupBox5.Controls.Add(CheckBox6)
        GroupBox5.Controls.Add(CheckBox5)
        GroupBox5.Controls.Add(CheckBox4)
        GroupBox5.Controls.Add(CheckBox3)
        GroupBox5.Controls.Add(CheckBox2)
        GroupBox5.Controls.Add(CheckBox1)
        GroupBox5.Controls.Add(btnColor10)
        GroupBox5.Controls.Add(cbx10)
        GroupBox5.Controls.Add(btnColor9)
        GroupBox5.Controls.Add(cbx9)
        GroupBox5.Controls.Add(btnColor8)
        GroupBox5.Controls.Add(cbx8)
        GroupBox5.Controls.Add(btnColor7)
        GroupBox5.Controls.Add(cbx7)
        GroupBox5.Controls.Add(btnColor6)
        GroupBox5.Controls.Add(cbx6)
        GroupBox5.Controls.Add(btnColor5)
        GroupBox5.Controls.Add(cbx5)
        GroupBox5.Controls.Add(btnColor4)
        GroupBox5.Controls.Add(cbx4)
        GroupBox5.Controls.Add(btnColor3)
        GroupBox5.Controls.Add(cbx3)
        GroupBox5.Controls.Add(btnColor2)
        GroupBox5.Controls.Add(cbx2)
        GroupBox5.Controls.Add(btnColor1)
        GroupBox5.Controls.Add(cbx1)
        GroupBox5.ForeColor = Color.White
        GroupBox5.Location = New Point(338, 17)
        GroupBox5.Name = "GroupBox5"
        GroupBox5.Size = New Size(233, 293)
        GroupBox5.TabIndex = 160
        GroupBox5.TabStop = False
        GroupBox5.Text = "Danh sách layer đích"
        '
        ' CheckBox10
        '
        CheckBox10.AutoSize = True
        CheckBox10.Checked = True
        CheckBox10.CheckState = CheckState.Checked
        CheckBox10.Location = New Point(195, 266)
        CheckBox10.Name = "CheckBox10"
        CheckBox10.Size = New Size(15, 14)
        CheckBox10.TabIndex = 159
        CheckBox10.UseVisualStyleBackColor = True
        '
        ' CheckBox9
        '
        CheckBox9.AutoSize = True
        CheckBox9.Checked = True
        CheckBox9.CheckState = CheckState.Checked
        CheckBox9.Location = New Point(195, 239)
        CheckBox9.Name = "CheckBox9"
        CheckBox9.Size = New Size(15, 14)
        CheckBox9.TabIndex = 158
        CheckBox9.UseVisualStyleBackColor = True
        '
        ' CheckBox8
        '
        CheckBox8.AutoSize = True
        CheckBox8.Checked = True
        CheckBox8.CheckState = CheckState.Checked
        CheckBox8.Location = New Point(195, 212)
        CheckBox8.Name = "CheckBox8"
        CheckBox8.Size = New Size(15, 14)
        CheckBox8.TabIndex = 157
        CheckBox8.UseVisualStyleBackColor = True
        '
        ' CheckBox7
        '
        CheckBox7.AutoSize = True
        CheckBox7.Checked = True
        CheckBox7.CheckState = CheckState.Checked
        CheckBox7.Location = New Point(195, 184)
        CheckBox7.Name = "CheckBox7"
        CheckBox7.Size = New Size(15, 14)
        CheckBox7.TabIndex = 156
        CheckBox7.UseVisualStyleBackColor = True
        '
        ' CheckBox6
        '
        CheckBox6.AutoSize = True
        CheckBox6.Checked = True
        CheckBox6.CheckState = CheckState.Checked
        CheckBox6.Location = New Point(195, 158)
        CheckBox6.Name = "CheckBox6"
        CheckBox6.Size = New Size(15, 14)
        CheckBox6.TabIndex = 155
        CheckBox6.UseVisualStyleBackColor = True
        '
        ' CheckBox5
        '
        CheckBox5.AutoSize = True
        CheckBox5.Checked = True
        CheckBox5.CheckState = CheckState.Checked
        CheckBox5.Location = New Point(195, 131)
        CheckBox5.Name = "CheckBox5"
        CheckBox5.Size = New Size(15, 14)
        CheckBox5.TabIndex = 154
        CheckBox5.UseVisualStyleBackColor = True
        '
        ' CheckBox4
        '
        CheckBox4.AutoSize = True
        CheckBox4.Checked = True
        CheckBox4.CheckState = CheckState.Checked
        CheckBox4.Location = New Point(195, 103)
        CheckBox4.Name = "CheckBox4"
        CheckBox4.Size = New Size(15, 14)
        CheckBox4.TabIndex = 153
        CheckBox4.UseVisualStyleBackColor = True
        '
        ' CheckBox3
        '
        CheckBox3.AutoSize = True
        CheckBox3.Checked = True
        CheckBox3.CheckState = CheckState.Checked
        CheckBox3.Location = New Point(195, 76)
        CheckBox3.Name = "CheckBox3"
        CheckBox3.Size = New Size(15, 14)
        CheckBox3.TabIndex = 152
        CheckBox3.UseVisualStyleBackColor = True
        '
        ' CheckBox2
        '
        CheckBox2.AutoSize = True
        CheckBox2.Checked = True
        CheckBox2.CheckState = CheckState.Checked
        CheckBox2.Location = New Point(195, 49)
        CheckBox2.Name = "CheckBox2"
        CheckBox2.Size = New Size(15, 14)
        CheckBox2.TabIndex = 151
        CheckBox2.UseVisualStyleBackColor = True
        '
        ' CheckBox1
        '
        CheckBox1.AutoSize = True
        CheckBox1.Checked = True
        CheckBox1.CheckState = CheckState.Checked
        CheckBox1.Location = New Point(195, 22)
        CheckBox1.Name = "CheckBox1"
        CheckBox1.Size = New Size(15, 14)
        CheckBox1.TabIndex = 150
        CheckBox1.UseVisualStyleBackColor = True
        '
        ' btnColor10
        '
        btnColor10.BackColor = Color.FromArgb(CByte(91), CByte(91), CByte(91))
        btnColor10.Location = New Point(145, 260)
        btnColor10.Name = "btnColor10"
        btnColor10.Size = New Size(32, 23)
        btnColor10.TabIndex = 149
        btnColor10.Text = "..."
        btnColor10.UseVisualStyleBackColor = False
        '
        ' cbx10
        '
        cbx10.FormattingEnabled = True
        cbx10.Location = New Point(10, 262)
        cbx10.Name = "cbx10"
        cbx10.Size = New Size(128, 21)
        cbx10.TabIndex = 148
        cbx10.Text = mdl_setup_sxcad.LA_TRUC()
        '
        ' btnColor9
        '
        btnColor9.BackColor = Color.FromArgb(CByte(0), CByte(255), CByte(191))
        btnColor9.Location = New Point(145, 233)
        btnColor9.Name = "btnColor9"
        btnColor9.Size = New Size(32, 23)
        btnColor9.TabIndex = 146
        btnColor9.Text = "..."
        btnColor9.UseVisualStyleBackColor = False
        '
        ' cbx9
        '
        cbx9.FormattingEnabled = True
        cbx9.Location = New Point(10, 235)
        cbx9.Name = "cbx9"
        cbx9.Size = New Size(128, 21)
        cbx9.TabIndex = 145
        cbx9.Text = mdl_setup_sxcad.LA_TEXT_MC()
        '
        ' btnColor8
        '
        btnColor8.BackColor = Color.FromArgb(CByte(191), CByte(255), CByte(0))
        btnColor8.Location = New Point(145, 206)
        btnColor8.Name = "btnColor8"
        btnColor8.Size = New Size(32, 23)
        btnColor8.TabIndex = 143
        btnColor8.Text = "..."
        btnColor8.UseVisualStyleBackColor = False
        '
        ' cbx8
        '
        cbx8.FormattingEnabled = True
        cbx8.Location = New Point(10, 208)
        cbx8.Name = "cbx8"
        cbx8.Size = New Size(128, 21)
        cbx8.TabIndex = 142
        cbx8.Text = mdl_setup_sxcad.LA_TEXT()
        '
        ' btnColor7
        '
        btnColor7.BackColor = Color.FromArgb(CByte(255), CByte(127), CByte(0))
        btnColor7.Location = New Point(145, 179)
        btnColor7.Name = "btnColor7"
        btnColor7.Size = New Size(32, 23)
        btnColor7.TabIndex = 140
        btnColor7.Text = "..."
        btnColor7.UseVisualStyleBackColor = False
        '
        ' cbx7
        '
        cbx7.FormattingEnabled = True
        cbx7.Location = New Point(10, 181)
        cbx7.Name = "cbx7"
        cbx7.Size = New Size(128, 21)
        cbx7.TabIndex = 139
        cbx7.Text = mdl_setup_sxcad.LA_TD()
        '
        ' btnColor6
        '
        btnColor6.BackColor = Color.Lime
        btnColor6.Location = New Point(145, 152)
        btnColor6.Name = "btnColor6"
        btnColor6.Size = New Size(32, 23)
        btnColor6.TabIndex = 137
        btnColor6.Text = "..."
        btnColor6.UseVisualStyleBackColor = False
        '
        ' cbx6
        '
        cbx6.FormattingEnabled = True
        cbx6.Location = New Point(10, 154)
        cbx6.Name = "cbx6"
        cbx6.Size = New Size(128, 21)
        cbx6.TabIndex = 136
        cbx6.Text = mdl_setup_sxcad.LA_TC()
        '
        ' btnColor5
        '
        btnColor5.BackColor = Color.Magenta
        btnColor5.Location = New Point(145, 125)
        btnColor5.Name = "btnColor5"
        btnColor5.Size = New Size(32, 23)
        btnColor5.TabIndex = 134
        btnColor5.Text = "..."
        btnColor5.UseVisualStyleBackColor = False
        '
        ' cbx5
        '
        cbx5.FormattingEnabled = True
        cbx5.Location = New Point(10, 127)
        cbx5.Name = "cbx5"
        cbx5.Size = New Size(128, 21)
        cbx5.TabIndex = 133
        cbx5.Text = mdl_setup_sxcad.LA_MC()
        '
        ' btnColor4
        '
        btnColor4.BackColor = Color.FromArgb(CByte(132), CByte(132), CByte(132))
        btnColor4.Location = New Point(145, 98)
        btnColor4.Name = "btnColor4"
        btnColor4.Size = New Size(32, 23)
        btnColor4.TabIndex = 131
        btnColor4.Text = "..."
        btnColor4.UseVisualStyleBackColor = False
        '
        ' cbx4
        '
        cbx4.FormattingEnabled = True
        cbx4.Location = New Point(10, 100)
        cbx4.Name = "cbx4"
        cbx4.Size = New Size(128, 21)
        cbx4.TabIndex = 130
        cbx4.Text = mdl_setup_sxcad.LA_KHAC()
        '
        ' btnColor3
        '
        btnColor3.BackColor = Color.FromArgb(CByte(91), CByte(91), CByte(91))
        btnColor3.Location = New Point(145, 71)
        btnColor3.Name = "btnColor3"
        btnColor3.Size = New Size(32, 23)
        btnColor3.TabIndex = 128
        btnColor3.Text = "..."
        btnColor3.UseVisualStyleBackColor = False
        '
        ' cbx3
        '
        cbx3.FormattingEnabled = True
        cbx3.Location = New Point(10, 73)
        cbx3.Name = "cbx3"
        cbx3.Size = New Size(128, 21)
        cbx3.TabIndex = 127
        cbx3.Text = mdl_setup_sxcad.LA_DUT()
        '
        ' btnColor2
        '
        btnColor2.BackColor = Color.FromArgb(CByte(91), CByte(91), CByte(91))
        btnColor2.Location = New Point(145, 44)
        btnColor2.Name = "btnColor2"
        btnColor2.Size = New Size(32, 23)
        btnColor2.TabIndex = 125
        btnColor2.Text = "..."
        btnColor2.UseVisualStyleBackColor = False
        '
        ' cbx2
        '
        cbx2.FormattingEnabled = True
        cbx2.Location = New Point(10, 46)
        cbx2.Name = "cbx2"
        cbx2.Size = New Size(128, 21)
        cbx2.TabIndex = 124
        cbx2.Text = mdl_setup_sxcad.LA_DIM()
        '
        ' btnColor1
        '
        btnColor1.Location = New Point(145, 17)
        btnColor1.Name = "btnColor1"
        btnColor1.Size = New Size(32, 23)
        btnColor1.TabIndex = 119
        btnColor1.Text = "..."
        btnColor1.UseVisualStyleBackColor = True
        '
        ' cbx1
        '
        cbx1.FormattingEnabled = True
        cbx1.Location = New Point(10, 19)
        cbx1.Name = "cbx1"
        cbx1.Size = New Size(128, 21)
        cbx1.TabIndex = 118
        cbx1.Text = mdl_setup_sxcad.LA_BT()
        '
        ' btn_Chuyen
        '
        btn_Chuyen.BackColor = SystemColors.Control
        btn_Chuyen.FlatStyle = FlatStyle.Flat
        btn_Chuyen.ForeColor = Color.Black
        btn_Chuyen.Image = My.Resources.Resources.circular_arrow1
        btn_Chuyen.ImageAlign = ContentAlignment.MiddleLeft
        btn_Chuyen.Location = New Point(592, 187)
        btn_Chuyen.Name = "btn_Chuyen"
        btn_Chuyen.Size = New Size(76, 40)
        btn_Chuyen.TabIndex = 156
        btn_Chuyen.Text = "Chuyển Layer"
        btn_Chuyen.TextAlign = ContentAlignment.MiddleRight
        btn_Chuyen.UseVisualStyleBackColor = False
        '
        ' btn_Save
        '
        btn_Save.BackColor = SystemColors.Control
        btn_Save.FlatStyle = FlatStyle.Flat
        btn_Save.ForeColor = Color.Black
        btn_Save.Image = My.Resources.Resources.save
        btn_Save.ImageAlign = ContentAlignment.MiddleLeft
        btn_Save.Location = New Point(592, 129)
        btn_Save.Name = "btn_Save"
        btn_Save.Size = New Size(76, 40)
        btn_Save.TabIndex = 157
        btn_Save.Text = "Save Layer"
        btn_Save.TextAlign = ContentAlignment.MiddleRight
        btn_Save.UseVisualStyleBackColor = False
        '
        ' btn_Open
        '
        btn_Open.BackColor = SystemColors.Control
        btn_Open.FlatStyle = FlatStyle.Flat
        btn_Open.ForeColor = Color.Black
        btn_Open.Image = My.Resources.Resources.Open
        btn_Open.ImageAlign = ContentAlignment.MiddleLeft
        btn_Open.Location = New Point(592, 71)
        btn_Open.Name = "btn_Open"
        btn_Open.Size = New Size(76, 40)
        btn_Open.TabIndex = 158
        btn_Open.Text = "Open Layer"
        btn_Open.TextAlign = ContentAlignment.MiddleRight
        btn_Open.UseVisualStyleBackColor = False
        '
        ' TabPage2
        '
        TabPage2.BackColor = Color.FromArgb(CByte(59), CByte(68), CByte(83))
        TabPage2.Controls.Add(GroupBox4)
        TabPage2.Controls.Add(GroupBox1)
        TabPage2.Location = New Point(4, 22)
        TabPage2.Name = "TabPage2"
        TabPage2.Padding = New Padding(3)
        TabPage2.Size = New Size(691, 328)
        TabPage2.TabIndex = 1
        TabPage2.Text = "Quản lý Text Style"
        '
        ' GroupBox4
        '
        GroupBox4.Controls.Add(txtTextWidth)
        GroupBox4.Controls.Add(txtTextHeight)
        GroupBox4.Controls.Add(btnTextColor)
        GroupBox4.Controls.Add(Label11)
        GroupBox4.Controls.Add(Label10)
        GroupBox4.Controls.Add(Label9)
        GroupBox4.Controls.Add(btnChuyenFont)
        GroupBox4.Controls.Add(Label6)
        GroupBox4.Controls.Add(cbxFont)
        GroupBox4.Controls.Add(Label7)
        GroupBox4.Controls.Add(cbxTextStyle0Font)
        GroupBox4.ForeColor = Color.White
        GroupBox4.Location = New Point(358, 17)
        GroupBox4.Name = "GroupBox4"
        GroupBox4.Size = New Size(315, 289)
        GroupBox4.TabIndex = 124
        GroupBox4.TabStop = False
        GroupBox4.Text = "Thay đổi Text Style"
        '
        ' txtTextWidth
        '
        txtTextWidth.Location = New Point(142, 128)
        txtTextWidth.Name = "txtTextWidth"
        txtTextWidth.Size = New Size(159, 20)
        txtTextWidth.TabIndex = 140
        txtTextWidth.Text = "0.75"
        '
        ' txtTextHeight
        '
        txtTextHeight.Location = New Point(142, 95)
        txtTextHeight.Name = "txtTextHeight"
        txtTextHeight.Size = New Size(159, 20)
        txtTextHeight.TabIndex = 139
        txtTextHeight.Text = "125"
        '
        ' btnTextColor
        '
        btnTextColor.BackColor = Color.Lime
        btnTextColor.Location = New Point(142, 161)
        btnTextColor.Name = "btnTextColor"
        btnTextColor.Size = New Size(159, 23)
        btnTextColor.TabIndex = 138
        btnTextColor.Text = "..."
        btnTextColor.UseVisualStyleBackColor = False
        '
        ' Label11
        '
        Label11.AutoSize = True
        Label11.ForeColor = Color.White
        Label11.Location = New Point(13, 166)
        Label11.Name = "Label11"
        Label11.Size = New Size(81, 13)
        Label11.TabIndex = 131
        Label11.Text = "Màu Text đích:"
        '
        ' Label10
        '
        Label10.AutoSize = True
        Label10.ForeColor = Color.White
        Label10.Location = New Point(13, 132)
        Label10.Name = "Label10"
        Label10.Size = New Size(64, 13)
        Label10.TabIndex = 129
        Label10.Text = "Width đích:"
        '
        ' Label9
        '
        Label9.AutoSize = True
        Label9.ForeColor = Color.White
        Label9.Location = New Point(13, 98)
        Label9.Name = "Label9"
        Label9.Size = New Size(67, 13)
        Label9.TabIndex = 127
        Label9.Text = "Height đích:"
        '
        ' btnChuyenFont
        '
        btnChuyenFont.BackColor = SystemColors.Control
        btnChuyenFont.FlatStyle = FlatStyle.Flat
        btnChuyenFont.ForeColor = Color.Black
        btnChuyenFont.Image = My.Resources.Resources.Update
        btnChuyenFont.ImageAlign = ContentAlignment.MiddleLeft
        btnChuyenFont.Location = New Point(225, 232)
        btnChuyenFont.Name = "btnChuyenFont"
        btnChuyenFont.Size = New Size(76, 40)
        btnChuyenFont.TabIndex = 123
        btnChuyenFont.Text = "Thay đổi"
        btnChuyenFont.TextAlign = ContentAlignment.MiddleRight
        btnChuyenFont.UseVisualStyleBackColor = False
        '
        ' Label6
        '
        Label6.AutoSize = True
        Label6.ForeColor = Color.White
        Label6.Location = New Point(13, 64)
        Label6.Name = "Label6"
        Label6.Size = New Size(78, 13)
        Label6.TabIndex = 122
        Label6.Text = "Font chữ đích:"
        '
        ' cbxFont
        '
        cbxFont.DropDownStyle = ComboBoxStyle.DropDownList
        cbxFont.FormattingEnabled = True
        cbxFont.Location = New Point(142, 61)
        cbxFont.Name = "cbxFont"
        cbxFont.Size = New Size(159, 21)
        cbxFont.TabIndex = 121
        '
        ' Label7
        '
        Label7.AutoSize = True
        Label7.ForeColor = Color.White
        Label7.Location = New Point(13, 30)
        Label7.Name = "Label7"
        Label7.Size = New Size(122, 13)
        Label7.TabIndex = 120
        Label7.Text = "Tên Text Style ban đầu:"
        '
        ' cbxTextStyle0Font
        '
        cbxTextStyle0Font.DropDownStyle = ComboBoxStyle.DropDownList
        cbxTextStyle0Font.FormattingEnabled = True
        cbxTextStyle0Font.Location = New Point(142, 27)
        cbxTextStyle0Font.Name = "cbxTextStyle0Font"
        cbxTextStyle0Font.Size = New Size(159, 21)
        cbxTextStyle0Font.TabIndex = 118
        '
        ' GroupBox1
        '
        GroupBox1.Controls.Add(btnChuyenText)
        GroupBox1.Controls.Add(Label2)
        GroupBox1.Controls.Add(cbxTextStyle1)
        GroupBox1.Controls.Add(Label1)
        GroupBox1.Controls.Add(cbxTextStyle0)
        GroupBox1.ForeColor = Color.White
        GroupBox1.Location = New Point(17, 17)
        GroupBox1.Name = "GroupBox1"
        GroupBox1.Size = New Size(315, 289)
        GroupBox1.TabIndex = 123
        GroupBox1.TabStop = False
        GroupBox1.Text = "Chuyển đổi Text Style"
        '
        ' btnChuyenText
        '
        btnChuyenText.BackColor = SystemColors.Control
        btnChuyenText.FlatStyle = FlatStyle.Flat
        btnChuyenText.ForeColor = Color.Black
        btnChuyenText.Image = My.Resources.Resources.circular_arrow1
        btnChuyenText.ImageAlign = ContentAlignment.MiddleLeft
        btnChuyenText.Location = New Point(225, 232)
        btnChuyenText.Name = "btnChuyenText"
        btnChuyenText.Size = New Size(76, 40)
        btnChuyenText.TabIndex = 123
        btnChuyenText.Text = "Chuyển"
        btnChuyenText.TextAlign = ContentAlignment.MiddleRight
        btnChuyenText.UseVisualStyleBackColor = False
        '
        ' Label2
        '
        Label2.AutoSize = True
        Label2.ForeColor = Color.White
        Label2.Location = New Point(13, 67)
        Label2.Name = "Label2"
        Label2.Size = New Size(83, 13)
        Label2.TabIndex = 122
        Label2.Text = "Text Style đích:"
        '
        ' cbxTextStyle1
        '
        cbxTextStyle1.DropDownStyle = ComboBoxStyle.DropDownList
        cbxTextStyle1.FormattingEnabled = True
        cbxTextStyle1.Location = New Point(142, 61)
        cbxTextStyle1.Name = "cbxTextStyle1"
        cbxTextStyle1.Size = New Size(159, 21)
        cbxTextStyle1.TabIndex = 121
        '
        ' Label1
        '
        Label1.AutoSize = True
        Label1.ForeColor = Color.White
        Label1.Location = New Point(13, 33)
        Label1.Name = "Label1"
        Label1.Size = New Size(100, 13)
        Label1.TabIndex = 120
        Label1.Text = "Text Style ban đầu:"
        '
        ' cbxTextStyle0
        '
        cbxTextStyle0.DropDownStyle = ComboBoxStyle.DropDownList
        cbxTextStyle0.FormattingEnabled = True
        cbxTextStyle0.Location = New Point(142, 27)
        cbxTextStyle0.Name = "cbxTextStyle0"
        cbxTextStyle0.Size = New Size(159, 21)
        cbxTextStyle0.TabIndex = 118
        '
        ' TabPage3
        '
        TabPage3.BackColor = Color.FromArgb(CByte(59), CByte(68), CByte(83))
        TabPage3.Controls.Add(GroupBox6)
        TabPage3.Controls.Add(GroupBox2)
        TabPage3.Location = New Point(4, 22)
        TabPage3.Name = "TabPage3"
        TabPage3.Size = New Size(691, 328)
        TabPage3.TabIndex = 2
        TabPage3.Text = "Quản lý Dim Style"
        '
        ' GroupBox6
        '
        GroupBox6.Controls.Add(txtArrowSize)
        GroupBox6.Controls.Add(txtExtendDim)
        GroupBox6.Controls.Add(txtTextDimHeight)
        GroupBox6.Controls.Add(btnTextDimColor)
        GroupBox6.Controls.Add(Label12)
        GroupBox6.Controls.Add(Label13)
        GroupBox6.Controls.Add(Label14)
        GroupBox6.Controls.Add(Label15)
        GroupBox6.Controls.Add(btnDoiDim)
        GroupBox6.Controls.Add(Label16)
        GroupBox6.Controls.Add(cbxTextStyleOfDim)
        GroupBox6.Controls.Add(Label17)
        GroupBox6.Controls.Add(cbxDimStyle_Mod)
        GroupBox6.ForeColor = Color.White
        GroupBox6.Location = New Point(358, 17)
        GroupBox6.Name = "GroupBox6"
        GroupBox6.Size = New Size(315, 289)
        GroupBox6.TabIndex = 141
        GroupBox6.TabStop = False
        GroupBox6.Text = "Thay đổi Dim"
        '
        ' txtArrowSize
        '
        txtArrowSize.Location = New Point(142, 156)
        txtArrowSize.Name = "txtArrowSize"
        txtArrowSize.Size = New Size(159, 20)
        txtArrowSize.TabIndex = 142
        txtArrowSize.Text = "0.18"
        '
        ' txtExtendDim
        '
        txtExtendDim.Location = New Point(142, 187)
        txtExtendDim.Name = "txtExtendDim"
        txtExtendDim.Size = New Size(159, 20)
        txtExtendDim.TabIndex = 141
        txtExtendDim.Text = "2.5"
        '
        ' txtTextDimHeight
        '
        txtTextDimHeight.Location = New Point(142, 125)
        txtTextDimHeight.Name = "txtTextDimHeight"
        txtTextDimHeight.Size = New Size(159, 20)
        txtTextDimHeight.TabIndex = 140
        txtTextDimHeight.Text = "2.5"
        '
        ' btnTextDimColor
        '
        btnTextDimColor.BackColor = Color.FromArgb(CByte(191), CByte(255), CByte(0))
        btnTextDimColor.Location = New Point(142, 91)
        btnTextDimColor.Name = "btnTextDimColor"
        btnTextDimColor.Size = New Size(159, 23)
        btnTextDimColor.TabIndex = 138
        btnTextDimColor.Text = "..."
        btnTextDimColor.UseVisualStyleBackColor = False
        '
        ' Label12
        '
        Label12.AutoSize = True
        Label12.ForeColor = Color.White
        Label12.Location = New Point(14, 186)
        Label12.Name = "Label12"
        Label12.Size = New Size(87, 13)
        Label12.TabIndex = 131
        Label12.Text = "Extend Dim đích"
        '
        ' Label13
        '
        Label13.AutoSize = True
        Label13.ForeColor = Color.White
        Label13.Location = New Point(13, 155)
        Label13.Name = "Label13"
        Label13.Size = New Size(102, 13)
        Label13.TabIndex = 129
        Label13.Text = "Arrow size Dim đích"
        '
        ' Label14
        '
        Label14.AutoSize = True
        Label14.ForeColor = Color.White
        Label14.Location = New Point(13, 124)
        Label14.Name = "Label14"
        Label14.Size = New Size(112, 13)
        Label14.TabIndex = 127
        Label14.Text = "Text Height Dim đích:"
        '
        ' Label15
        '
        Label15.AutoSize = True
        Label15.ForeColor = Color.White
        Label15.Location = New Point(13, 93)
        Label15.Name = "Label15"
        Label15.Size = New Size(104, 13)
        Label15.TabIndex = 125
        Label15.Text = "Text Dim color đích:"
        '
        ' btnDoiDim
        '
        btnDoiDim.BackColor = SystemColors.Control
        btnDoiDim.FlatStyle = FlatStyle.Flat
        btnDoiDim.ForeColor = Color.Black
        btnDoiDim.Image = My.Resources.Resources.Update
        btnDoiDim.ImageAlign = ContentAlignment.MiddleLeft
        btnDoiDim.Location = New Point(225, 232)
        btnDoiDim.Name = "btnDoiDim"
        btnDoiDim.Size = New Size(76, 40)
        btnDoiDim.TabIndex = 123
        btnDoiDim.Text = "Thay đổi"
        btnDoiDim.TextAlign = ContentAlignment.MiddleRight
        btnDoiDim.UseVisualStyleBackColor = False
        '
        ' Label16
        '
        Label16.AutoSize = True
        Label16.ForeColor = Color.White
        Label16.Location = New Point(13, 62)
        Label16.Name = "Label16"
        Label16.Size = New Size(104, 13)
        Label16.TabIndex = 122
        Label16.Text = "Text Style Dim đích:"
        '
        ' cbxTextStyleOfDim
        '
        cbxTextStyleOfDim.DropDownStyle = ComboBoxStyle.DropDownList
        cbxTextStyleOfDim.FormattingEnabled = True
        cbxTextStyleOfDim.Location = New Point(142, 59)
        cbxTextStyleOfDim.Name = "cbxTextStyleOfDim"
        cbxTextStyleOfDim.Size = New Size(159, 21)
        cbxTextStyleOfDim.TabIndex = 121
        '
        ' Label17
        '
        Label17.AutoSize = True
        Label17.ForeColor = Color.White
        Label17.Location = New Point(13, 31)
        Label17.Name = "Label17"
        Label17.Size = New Size(119, 13)
        Label17.TabIndex = 120
        Label17.Text = "Tên Dim Style ban đầu:"
        '
        ' cbxDimStyle_Mod
        '
        cbxDimStyle_Mod.DropDownStyle = ComboBoxStyle.DropDownList
        cbxDimStyle_Mod.FormattingEnabled = True
        cbxDimStyle_Mod.Location = New Point(142, 27)
        cbxDimStyle_Mod.Name = "cbxDimStyle_Mod"
        cbxDimStyle_Mod.Size = New Size(159, 21)
        cbxDimStyle_Mod.TabIndex = 118
        '
        ' GroupBox2
        '
        GroupBox2.Controls.Add(btnChuyenDim)
        GroupBox2.Controls.Add(Label3)
        GroupBox2.Controls.Add(cbxDimStyle1)
        GroupBox2.Controls.Add(Label4)
        GroupBox2.Controls.Add(cbxDimStyle0)
        GroupBox2.ForeColor = Color.White
        GroupBox2.Location = New Point(17, 17)
        GroupBox2.Name = "GroupBox2"
        GroupBox2.Size = New Size(315, 289)
        GroupBox2.TabIndex = 140
        GroupBox2.TabStop = False
        GroupBox2.Text = "Chuyển đổi Dim Style"
        '
        ' btnChuyenDim
        '
        btnChuyenDim.BackColor = SystemColors.Control
        btnChuyenDim.FlatStyle = FlatStyle.Flat
        btnChuyenDim.ForeColor = Color.Black
        btnChuyenDim.Image = My.Resources.Resources.circular_arrow
        btnChuyenDim.ImageAlign = ContentAlignment.MiddleLeft
        btnChuyenDim.Location = New Point(225, 232)
        btnChuyenDim.Name = "btnChuyenDim"
        btnChuyenDim.Size = New Size(76, 40)
        btnChuyenDim.TabIndex = 123
        btnChuyenDim.Text = "Chuyển"
        btnChuyenDim.TextAlign = ContentAlignment.MiddleRight
        btnChuyenDim.UseVisualStyleBackColor = False
        '
        ' Label3
        '
        Label3.AutoSize = True
        Label3.ForeColor = Color.White
        Label3.Location = New Point(13, 67)
        Label3.Name = "Label3"
        Label3.Size = New Size(80, 13)
        Label3.TabIndex = 122
        Label3.Text = "Dim Style đích:"
        '
        ' cbxDimStyle1
        '
        cbxDimStyle1.DropDownStyle = ComboBoxStyle.DropDownList
        cbxDimStyle1.FormattingEnabled = True
        cbxDimStyle1.Location = New Point(142, 61)
        cbxDimStyle1.Name = "cbxDimStyle1"
        cbxDimStyle1.Size = New Size(159, 21)
        cbxDimStyle1.TabIndex = 121
        '
        ' Label4
        '
        Label4.AutoSize = True
        Label4.ForeColor = Color.White
        Label4.Location = New Point(13, 33)
        Label4.Name = "Label4"
        Label4.Size = New Size(97, 13)
        Label4.TabIndex = 120
        Label4.Text = "Dim Style ban đầu:"
        '
        ' cbxDimStyle0
        '
        cbxDimStyle0.DropDownStyle = ComboBoxStyle.DropDownList
        cbxDimStyle0.FormattingEnabled = True
        cbxDimStyle0.Location = New Point(142, 27)
        cbxDimStyle0.Name = "cbxDimStyle0"
        cbxDimStyle0.Size = New Size(159, 21)
        cbxDimStyle0.TabIndex = 118
        '
        ' frm_lay_text_dim
        '
        AutoScaleDimensions = New SizeF(6F, 13F)
        AutoScaleMode = AutoScaleMode.Font
        BackColor = Color.FromArgb(CByte(59), CByte(68), CByte(83))
        ClientSize = New Size(704, 359)
        Controls.Add(TabControl1)
        Name = "frm_lay_text_dim"
        Text = "sxCAD-Quản lý Layer Text Dim Style | www.cadtools.example"
        TopMost = True
        TabControl1.ResumeLayout(False)
        TabPage1.ResumeLayout(False)
        GroupBox3.ResumeLayout(False)
        GroupBox3.PerformLayout()
        GroupBox5.ResumeLayout(False)
        GroupBox5.PerformLayout()
        TabPage2.ResumeLayout(False)
        GroupBox4.ResumeLayout(False)
        GroupBox4.PerformLayout()
        GroupBox1.ResumeLayout(False)
        GroupBox1.PerformLayout()
        TabPage3.ResumeLayout(False)
        GroupBox6.ResumeLayout(False)
        GroupBox6.PerformLayout()
        GroupBox2.ResumeLayout(False)
        GroupBox2.PerformLayout()
        ResumeLayout(False)
    End Sub

End Class
