<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class Main_Dam_Mat_Cat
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Main_Dam_Mat_Cat))
        Me.Label46 = New System.Windows.Forms.Label()
        Me.Ten_Dam = New System.Windows.Forms.TextBox()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.Check_thep4 = New System.Windows.Forms.CheckBox()
        Me.Check_thep3 = New System.Windows.Forms.CheckBox()
        Me.fa555 = New System.Windows.Forms.TextBox()
        Me.fa44 = New System.Windows.Forms.ComboBox()
        Me.La44 = New System.Windows.Forms.Label()
        Me.fa33 = New System.Windows.Forms.ComboBox()
        Me.la33 = New System.Windows.Forms.Label()
        Me.fa11 = New System.Windows.Forms.ComboBox()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.fa22 = New System.Windows.Forms.ComboBox()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.fa55 = New System.Windows.Forms.TextBox()
        Me.Label27 = New System.Windows.Forms.Label()
        Me.fa5 = New System.Windows.Forms.ComboBox()
        Me.Label28 = New System.Windows.Forms.Label()
        Me.Label29 = New System.Windows.Forms.Label()
        Me.fa4 = New System.Windows.Forms.ComboBox()
        Me.La4 = New System.Windows.Forms.Label()
        Me.fa3 = New System.Windows.Forms.ComboBox()
        Me.La3 = New System.Windows.Forms.Label()
        Me.fa1 = New System.Windows.Forms.ComboBox()
        Me.Label73 = New System.Windows.Forms.Label()
        Me.fa2 = New System.Windows.Forms.ComboBox()
        Me.Label66 = New System.Windows.Forms.Label()
        Me.GroupBox12 = New System.Windows.Forms.GroupBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.btn_lay_KT = New System.Windows.Forms.Button()
        Me.Label15 = New System.Windows.Forms.Label()
        Me.Lahss = New System.Windows.Forms.Label()
        Me.Hs_Dam = New System.Windows.Forms.TextBox()
        Me.Lahs = New System.Windows.Forms.Label()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.betongbaove_Dam = New System.Windows.Forms.TextBox()
        Me.H_Dam = New System.Windows.Forms.TextBox()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.Label16 = New System.Windows.Forms.Label()
        Me.Lah22 = New System.Windows.Forms.Label()
        Me.H2_Dam = New System.Windows.Forms.TextBox()
        Me.L_Dam = New System.Windows.Forms.TextBox()
        Me.Lah2 = New System.Windows.Forms.Label()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.Lah11 = New System.Windows.Forms.Label()
        Me.H1_Dam = New System.Windows.Forms.TextBox()
        Me.Lah1 = New System.Windows.Forms.Label()
        Me.Label53 = New System.Windows.Forms.Label()
        Me.Label52 = New System.Windows.Forms.Label()
        Me.Label49 = New System.Windows.Forms.Label()
        Me.B_Dam = New System.Windows.Forms.TextBox()
        Me.B1_Dam = New System.Windows.Forms.TextBox()
        Me.Label50 = New System.Windows.Forms.Label()
        Me.Hai_ben_san = New System.Windows.Forms.RadioButton()
        Me.Mot_ben_san = New System.Windows.Forms.RadioButton()
        Me.Khong_san = New System.Windows.Forms.RadioButton()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.so_luong_dam = New System.Windows.Forms.TextBox()
        Me.Check_thep6 = New System.Windows.Forms.CheckBox()
        Me.fa66 = New System.Windows.Forms.ComboBox()
        Me.la66 = New System.Windows.Forms.Label()
        Me.fa6 = New System.Windows.Forms.ComboBox()
        Me.la6 = New System.Windows.Forms.Label()
        Me.fa77 = New System.Windows.Forms.TextBox()
        Me.la777 = New System.Windows.Forms.Label()
        Me.fa7 = New System.Windows.Forms.ComboBox()
        Me.la7 = New System.Windows.Forms.Label()
        Me.la77 = New System.Windows.Forms.Label()
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.Pic34 = New System.Windows.Forms.PictureBox()
        Me.Pic334 = New System.Windows.Forms.PictureBox()
        Me.Pic33 = New System.Windows.Forms.PictureBox()
        Me.Pic3 = New System.Windows.Forms.PictureBox()
        Me.Pic234 = New System.Windows.Forms.PictureBox()
        Me.Pic24 = New System.Windows.Forms.PictureBox()
        Me.Pic23 = New System.Windows.Forms.PictureBox()
        Me.Pic2 = New System.Windows.Forms.PictureBox()
        Me.Pic1 = New System.Windows.Forms.PictureBox()
        Me.Pic14 = New System.Windows.Forms.PictureBox()
        Me.pic13 = New System.Windows.Forms.PictureBox()
        Me.pic134 = New System.Windows.Forms.PictureBox()
        Me.Button7 = New System.Windows.Forms.Button()
        Me.btnVe = New System.Windows.Forms.Button()
        Me.tongcheck = New System.Windows.Forms.TextBox()
        Me.ToolStrip1 = New System.Windows.Forms.ToolStrip()
        Me.ts_Open = New System.Windows.Forms.ToolStripLabel()
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.ts_Save = New System.Windows.Forms.ToolStripLabel()
        Me.ToolStripSeparator5 = New System.Windows.Forms.ToolStripSeparator()
        Me.ts_SaveAs = New System.Windows.Forms.ToolStripLabel()
        Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator()
        Me.tsb_zalo = New System.Windows.Forms.ToolStripLabel()
        Me.ToolStripSeparator4 = New System.Windows.Forms.ToolStripSeparator()
        Me.tsb_facebook = New System.Windows.Forms.ToolStripLabel()
        Me.ToolStripSeparator6 = New System.Windows.Forms.ToolStripSeparator()
        Me.tsb_youtube = New System.Windows.Forms.ToolStripLabel()
        Me.ToolStripSeparator3 = New System.Windows.Forms.ToolStripSeparator()
        Me.tsb_web = New System.Windows.Forms.ToolStripLabel()
        Me.ToolStripSeparator8 = New System.Windows.Forms.ToolStripSeparator()
        Me.tsb_link_video = New System.Windows.Forms.ToolStripLabel()
        Me.GroupBox2.SuspendLayout()
        Me.GroupBox12.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        CType(Me.Pic34, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Pic334, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Pic33, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Pic3, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Pic234, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Pic24, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Pic23, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Pic2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Pic1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Pic14, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.pic13, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.pic134, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.ToolStrip1.SuspendLayout()
        Me.SuspendLayout()
        '
        'Label46
        '
        Me.Label46.AutoSize = True
        Me.Label46.ForeColor = System.Drawing.Color.White
        Me.Label46.Location = New System.Drawing.Point(33, 55)
        Me.Label46.Name = "Label46"
        Me.Label46.Size = New System.Drawing.Size(52, 13)
        Me.Label46.TabIndex = 105
        Me.Label46.Text = "Tên dầm:"
        '
        'Ten_Dam
        '
        Me.Ten_Dam.Location = New System.Drawing.Point(184, 51)
        Me.Ten_Dam.Name = "Ten_Dam"
        Me.Ten_Dam.Size = New System.Drawing.Size(146, 20)
        Me.Ten_Dam.TabIndex = 104
        Me.Ten_Dam.Text = "D2-1"
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.Check_thep4)
        Me.GroupBox2.Controls.Add(Me.Check_thep3)
        Me.GroupBox2.Controls.Add(Me.fa555)
        Me.GroupBox2.Controls.Add(Me.fa44)
        Me.GroupBox2.Controls.Add(Me.La44)
        Me.GroupBox2.Controls.Add(Me.fa33)
        Me.GroupBox2.Controls.Add(Me.la33)
        Me.GroupBox2.Controls.Add(Me.fa11)
        Me.GroupBox2.Controls.Add(Me.Label7)
        Me.GroupBox2.Controls.Add(Me.fa22)
        Me.GroupBox2.Controls.Add(Me.Label8)
        Me.GroupBox2.Controls.Add(Me.fa55)
        Me.GroupBox2.Controls.Add(Me.Label27)
        Me.GroupBox2.Controls.Add(Me.fa5)
        Me.GroupBox2.Controls.Add(Me.Label28)
        Me.GroupBox2.Controls.Add(Me.Label29)
        Me.GroupBox2.Controls.Add(Me.fa4)
        Me.GroupBox2.Controls.Add(Me.La4)
        Me.GroupBox2.Controls.Add(Me.fa3)
        Me.GroupBox2.Controls.Add(Me.La3)
        Me.GroupBox2.Controls.Add(Me.fa1)
        Me.GroupBox2.Controls.Add(Me.Label73)
        Me.GroupBox2.Controls.Add(Me.fa2)
        Me.GroupBox2.Controls.Add(Me.Label66)
        Me.GroupBox2.ForeColor = System.Drawing.Color.White
        Me.GroupBox2.Location = New System.Drawing.Point(27, 345)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(303, 165)
        Me.GroupBox2.TabIndex = 113
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Thông số thép"
        '
        'Check_thep4
        '
        Me.Check_thep4.AutoSize = True
        Me.Check_thep4.Checked = True
        Me.Check_thep4.CheckState = System.Windows.Forms.CheckState.Checked
        Me.Check_thep4.ForeColor = System.Drawing.Color.PaleGreen
        Me.Check_thep4.Location = New System.Drawing.Point(222, 108)
        Me.Check_thep4.Name = "Check_thep4"
        Me.Check_thep4.Size = New System.Drawing.Size(75, 17)
        Me.Check_thep4.TabIndex = 115
        Me.Check_thep4.Text = "Có/Không"
        Me.Check_thep4.UseVisualStyleBackColor = True
        '
        'Check_thep3
        '
        Me.Check_thep3.AutoSize = True
        Me.Check_thep3.Checked = True
        Me.Check_thep3.CheckState = System.Windows.Forms.CheckState.Checked
        Me.Check_thep3.ForeColor = System.Drawing.Color.PaleGreen
        Me.Check_thep3.Location = New System.Drawing.Point(222, 82)
        Me.Check_thep3.Name = "Check_thep3"
        Me.Check_thep3.Size = New System.Drawing.Size(75, 17)
        Me.Check_thep3.TabIndex = 114
        Me.Check_thep3.Text = "Có/Không"
        Me.Check_thep3.UseVisualStyleBackColor = True
        '
        'fa555
        '
        Me.fa555.Location = New System.Drawing.Point(222, 134)
        Me.fa555.Name = "fa555"
        Me.fa555.Size = New System.Drawing.Size(38, 20)
        Me.fa555.TabIndex = 89
        Me.fa555.Text = "200"
        '
        'fa44
        '
        Me.fa44.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.fa44.FormattingEnabled = True
        Me.fa44.Items.AddRange(New Object() {"12", "14", "16", "18", "20", "22", "25", "28", "32"})
        Me.fa44.Location = New System.Drawing.Point(179, 106)
        Me.fa44.Name = "fa44"
        Me.fa44.Size = New System.Drawing.Size(37, 21)
        Me.fa44.TabIndex = 87
        Me.fa44.Text = "18"
        '
        'La44
        '
        Me.La44.AutoSize = True
        Me.La44.Font = New System.Drawing.Font("Symbol", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(2, Byte))
        Me.La44.Location = New System.Drawing.Point(153, 106)
        Me.La44.Name = "La44"
        Me.La44.Size = New System.Drawing.Size(18, 19)
        Me.La44.TabIndex = 88
        Me.La44.Text = "f"
        '
        'fa33
        '
        Me.fa33.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.fa33.FormattingEnabled = True
        Me.fa33.Items.AddRange(New Object() {"12", "14", "16", "18", "20", "22", "25", "28", "32"})
        Me.fa33.Location = New System.Drawing.Point(179, 79)
        Me.fa33.Name = "fa33"
        Me.fa33.Size = New System.Drawing.Size(37, 21)
        Me.fa33.TabIndex = 85
        Me.fa33.Text = "18"
        '
        'la33
        '
        Me.la33.AutoSize = True
        Me.la33.Font = New System.Drawing.Font("Symbol", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(2, Byte))
        Me.la33.Location = New System.Drawing.Point(153, 79)
        Me.la33.Name = "la33"
        Me.la33.Size = New System.Drawing.Size(18, 19)
        Me.la33.TabIndex = 86
        Me.la33.Text = "f"
        '
        'fa11
        '
        Me.fa11.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.fa11.FormattingEnabled = True
        Me.fa11.Items.AddRange(New Object() {"12", "14", "16", "18", "20", "22", "25", "28", "32"})
        Me.fa11.Location = New System.Drawing.Point(179, 25)
        Me.fa11.Name = "fa11"
        Me.fa11.Size = New System.Drawing.Size(37, 21)
        Me.fa11.TabIndex = 81
        Me.fa11.Text = "20"
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Font = New System.Drawing.Font("Symbol", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(2, Byte))
        Me.Label7.Location = New System.Drawing.Point(153, 25)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(18, 19)
        Me.Label7.TabIndex = 83
        Me.Label7.Text = "f"
        '
        'fa22
        '
        Me.fa22.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.fa22.FormattingEnabled = True
        Me.fa22.Items.AddRange(New Object() {"12", "14", "16", "18", "20", "22", "25", "28", "32"})
        Me.fa22.Location = New System.Drawing.Point(179, 52)
        Me.fa22.Name = "fa22"
        Me.fa22.Size = New System.Drawing.Size(37, 21)
        Me.fa22.TabIndex = 82
        Me.fa22.Text = "20"
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Font = New System.Drawing.Font("Symbol", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(2, Byte))
        Me.Label8.Location = New System.Drawing.Point(153, 52)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(18, 19)
        Me.Label8.TabIndex = 84
        Me.Label8.Text = "f"
        '
        'fa55
        '
        Me.fa55.Location = New System.Drawing.Point(178, 134)
        Me.fa55.Name = "fa55"
        Me.fa55.Size = New System.Drawing.Size(38, 20)
        Me.fa55.TabIndex = 77
        Me.fa55.Text = "150"
        '
        'Label27
        '
        Me.Label27.AutoSize = True
        Me.Label27.Location = New System.Drawing.Point(157, 137)
        Me.Label27.Name = "Label27"
        Me.Label27.Size = New System.Drawing.Size(13, 13)
        Me.Label27.TabIndex = 80
        Me.Label27.Text = "a"
        '
        'fa5
        '
        Me.fa5.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.fa5.FormattingEnabled = True
        Me.fa5.Items.AddRange(New Object() {"6", "8", "10", "12"})
        Me.fa5.Location = New System.Drawing.Point(107, 133)
        Me.fa5.Name = "fa5"
        Me.fa5.Size = New System.Drawing.Size(37, 21)
        Me.fa5.TabIndex = 76
        Me.fa5.Text = "6"
        '
        'Label28
        '
        Me.Label28.AutoSize = True
        Me.Label28.Location = New System.Drawing.Point(10, 137)
        Me.Label28.Name = "Label28"
        Me.Label28.Size = New System.Drawing.Size(59, 13)
        Me.Label28.TabIndex = 78
        Me.Label28.Text = "- Thép đai:"
        '
        'Label29
        '
        Me.Label29.AutoSize = True
        Me.Label29.Font = New System.Drawing.Font("Symbol", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(2, Byte))
        Me.Label29.Location = New System.Drawing.Point(85, 133)
        Me.Label29.Name = "Label29"
        Me.Label29.Size = New System.Drawing.Size(18, 19)
        Me.Label29.TabIndex = 79
        Me.Label29.Text = "f"
        '
        'fa4
        '
        Me.fa4.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.fa4.FormattingEnabled = True
        Me.fa4.Items.AddRange(New Object() {"2", "3", "4"})
        Me.fa4.Location = New System.Drawing.Point(107, 106)
        Me.fa4.Name = "fa4"
        Me.fa4.Size = New System.Drawing.Size(37, 21)
        Me.fa4.TabIndex = 70
        Me.fa4.Text = "2"
        '
        'La4
        '
        Me.La4.AutoSize = True
        Me.La4.Location = New System.Drawing.Point(10, 110)
        Me.La4.Name = "La4"
        Me.La4.Size = New System.Drawing.Size(72, 13)
        Me.La4.TabIndex = 72
        Me.La4.Text = "- Lớp Fa số 4:"
        '
        'fa3
        '
        Me.fa3.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.fa3.FormattingEnabled = True
        Me.fa3.Items.AddRange(New Object() {"2", "3", "4"})
        Me.fa3.Location = New System.Drawing.Point(107, 79)
        Me.fa3.Name = "fa3"
        Me.fa3.Size = New System.Drawing.Size(37, 21)
        Me.fa3.TabIndex = 64
        Me.fa3.Text = "2"
        '
        'La3
        '
        Me.La3.AutoSize = True
        Me.La3.Location = New System.Drawing.Point(10, 83)
        Me.La3.Name = "La3"
        Me.La3.Size = New System.Drawing.Size(72, 13)
        Me.La3.TabIndex = 66
        Me.La3.Text = "- Lớp Fa số 3:"
        '
        'fa1
        '
        Me.fa1.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.fa1.FormattingEnabled = True
        Me.fa1.Items.AddRange(New Object() {"2", "3", "4"})
        Me.fa1.Location = New System.Drawing.Point(107, 25)
        Me.fa1.Name = "fa1"
        Me.fa1.Size = New System.Drawing.Size(37, 21)
        Me.fa1.TabIndex = 0
        Me.fa1.Text = "3"
        '
        'Label73
        '
        Me.Label73.AutoSize = True
        Me.Label73.Location = New System.Drawing.Point(10, 29)
        Me.Label73.Name = "Label73"
        Me.Label73.Size = New System.Drawing.Size(72, 13)
        Me.Label73.TabIndex = 52
        Me.Label73.Text = "- Lớp Fa số 1:"
        '
        'fa2
        '
        Me.fa2.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.fa2.FormattingEnabled = True
        Me.fa2.Items.AddRange(New Object() {"2", "3", "4"})
        Me.fa2.Location = New System.Drawing.Point(107, 52)
        Me.fa2.Name = "fa2"
        Me.fa2.Size = New System.Drawing.Size(37, 21)
        Me.fa2.TabIndex = 1
        Me.fa2.Text = "3"
        '
        'Label66
        '
        Me.Label66.AutoSize = True
        Me.Label66.Location = New System.Drawing.Point(10, 56)
        Me.Label66.Name = "Label66"
        Me.Label66.Size = New System.Drawing.Size(72, 13)
        Me.Label66.TabIndex = 57
        Me.Label66.Text = "- Lớp Fa số 2:"
        '
        'GroupBox12
        '
        Me.GroupBox12.Controls.Add(Me.Label4)
        Me.GroupBox12.Controls.Add(Me.btn_lay_KT)
        Me.GroupBox12.Controls.Add(Me.Label15)
        Me.GroupBox12.Controls.Add(Me.Lahss)
        Me.GroupBox12.Controls.Add(Me.Hs_Dam)
        Me.GroupBox12.Controls.Add(Me.Lahs)
        Me.GroupBox12.Controls.Add(Me.Label11)
        Me.GroupBox12.Controls.Add(Me.betongbaove_Dam)
        Me.GroupBox12.Controls.Add(Me.H_Dam)
        Me.GroupBox12.Controls.Add(Me.Label12)
        Me.GroupBox12.Controls.Add(Me.Label16)
        Me.GroupBox12.Controls.Add(Me.Lah22)
        Me.GroupBox12.Controls.Add(Me.H2_Dam)
        Me.GroupBox12.Controls.Add(Me.L_Dam)
        Me.GroupBox12.Controls.Add(Me.Lah2)
        Me.GroupBox12.Controls.Add(Me.Label10)
        Me.GroupBox12.Controls.Add(Me.Lah11)
        Me.GroupBox12.Controls.Add(Me.H1_Dam)
        Me.GroupBox12.Controls.Add(Me.Lah1)
        Me.GroupBox12.Controls.Add(Me.Label53)
        Me.GroupBox12.Controls.Add(Me.Label52)
        Me.GroupBox12.Controls.Add(Me.Label49)
        Me.GroupBox12.Controls.Add(Me.B_Dam)
        Me.GroupBox12.Controls.Add(Me.B1_Dam)
        Me.GroupBox12.Controls.Add(Me.Label50)
        Me.GroupBox12.ForeColor = System.Drawing.Color.White
        Me.GroupBox12.Location = New System.Drawing.Point(27, 103)
        Me.GroupBox12.Name = "GroupBox12"
        Me.GroupBox12.Size = New System.Drawing.Size(303, 236)
        Me.GroupBox12.TabIndex = 112
        Me.GroupBox12.TabStop = False
        Me.GroupBox12.Text = "Thông số kích thước"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(255, 21)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(29, 13)
        Me.Label4.TabIndex = 111
        Me.Label4.Text = "(mm)"
        '
        'btn_lay_KT
        '
        Me.btn_lay_KT.BackColor = System.Drawing.Color.FromArgb(CType(CType(33, Byte), Integer), CType(CType(40, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.btn_lay_KT.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btn_lay_KT.ForeColor = System.Drawing.Color.White
        Me.btn_lay_KT.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btn_lay_KT.Location = New System.Drawing.Point(205, 17)
        Me.btn_lay_KT.Name = "btn_lay_KT"
        Me.btn_lay_KT.Size = New System.Drawing.Size(36, 25)
        Me.btn_lay_KT.TabIndex = 110
        Me.btn_lay_KT.Text = "..."
        Me.btn_lay_KT.UseVisualStyleBackColor = False
        '
        'Label15
        '
        Me.Label15.AutoSize = True
        Me.Label15.Location = New System.Drawing.Point(255, 205)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New System.Drawing.Size(29, 13)
        Me.Label15.TabIndex = 53
        Me.Label15.Text = "(mm)"
        '
        'Lahss
        '
        Me.Lahss.AutoSize = True
        Me.Lahss.Location = New System.Drawing.Point(255, 127)
        Me.Lahss.Name = "Lahss"
        Me.Lahss.Size = New System.Drawing.Size(29, 13)
        Me.Lahss.TabIndex = 47
        Me.Lahss.Text = "(mm)"
        '
        'Hs_Dam
        '
        Me.Hs_Dam.Location = New System.Drawing.Point(157, 124)
        Me.Hs_Dam.Name = "Hs_Dam"
        Me.Hs_Dam.Size = New System.Drawing.Size(84, 20)
        Me.Hs_Dam.TabIndex = 3
        Me.Hs_Dam.Text = "120"
        '
        'Lahs
        '
        Me.Lahs.AutoSize = True
        Me.Lahs.Location = New System.Drawing.Point(5, 126)
        Me.Lahs.Name = "Lahs"
        Me.Lahs.Size = New System.Drawing.Size(99, 13)
        Me.Lahs.TabIndex = 46
        Me.Lahs.Text = "- Chiều dày sàn Hs:"
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.Location = New System.Drawing.Point(255, 101)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(29, 13)
        Me.Label11.TabIndex = 44
        Me.Label11.Text = "(mm)"
        '
        'betongbaove_Dam
        '
        Me.betongbaove_Dam.Location = New System.Drawing.Point(157, 202)
        Me.betongbaove_Dam.Name = "betongbaove_Dam"
        Me.betongbaove_Dam.Size = New System.Drawing.Size(84, 20)
        Me.betongbaove_Dam.TabIndex = 51
        Me.betongbaove_Dam.Text = "25"
        '
        'H_Dam
        '
        Me.H_Dam.Location = New System.Drawing.Point(157, 98)
        Me.H_Dam.Name = "H_Dam"
        Me.H_Dam.Size = New System.Drawing.Size(84, 20)
        Me.H_Dam.TabIndex = 2
        Me.H_Dam.Text = "400"
        '
        'Label12
        '
        Me.Label12.AutoSize = True
        Me.Label12.Location = New System.Drawing.Point(5, 100)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(98, 13)
        Me.Label12.TabIndex = 43
        Me.Label12.Text = "- Chiều cao dầm H:"
        '
        'Label16
        '
        Me.Label16.AutoSize = True
        Me.Label16.Location = New System.Drawing.Point(5, 204)
        Me.Label16.Name = "Label16"
        Me.Label16.Size = New System.Drawing.Size(109, 13)
        Me.Label16.TabIndex = 52
        Me.Label16.Text = "- Lớp bê tông bảo vệ:"
        '
        'Lah22
        '
        Me.Lah22.AutoSize = True
        Me.Lah22.Location = New System.Drawing.Point(255, 179)
        Me.Lah22.Name = "Lah22"
        Me.Lah22.Size = New System.Drawing.Size(29, 13)
        Me.Lah22.TabIndex = 35
        Me.Lah22.Text = "(mm)"
        '
        'H2_Dam
        '
        Me.H2_Dam.Location = New System.Drawing.Point(157, 176)
        Me.H2_Dam.Name = "H2_Dam"
        Me.H2_Dam.Size = New System.Drawing.Size(84, 20)
        Me.H2_Dam.TabIndex = 6
        Me.H2_Dam.Text = "0"
        '
        'L_Dam
        '
        Me.L_Dam.Location = New System.Drawing.Point(157, 20)
        Me.L_Dam.Name = "L_Dam"
        Me.L_Dam.Size = New System.Drawing.Size(42, 20)
        Me.L_Dam.TabIndex = 48
        Me.L_Dam.Text = "3900"
        '
        'Lah2
        '
        Me.Lah2.AutoSize = True
        Me.Lah2.Location = New System.Drawing.Point(5, 178)
        Me.Lah2.Name = "Lah2"
        Me.Lah2.Size = New System.Drawing.Size(86, 13)
        Me.Lah2.TabIndex = 34
        Me.Lah2.Text = "- Kích thước H2:"
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Location = New System.Drawing.Point(5, 22)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(92, 13)
        Me.Label10.TabIndex = 49
        Me.Label10.Text = "- Chiều dài dầm L:"
        '
        'Lah11
        '
        Me.Lah11.AutoSize = True
        Me.Lah11.Location = New System.Drawing.Point(255, 153)
        Me.Lah11.Name = "Lah11"
        Me.Lah11.Size = New System.Drawing.Size(29, 13)
        Me.Lah11.TabIndex = 32
        Me.Lah11.Text = "(mm)"
        '
        'H1_Dam
        '
        Me.H1_Dam.Location = New System.Drawing.Point(157, 150)
        Me.H1_Dam.Name = "H1_Dam"
        Me.H1_Dam.Size = New System.Drawing.Size(84, 20)
        Me.H1_Dam.TabIndex = 5
        Me.H1_Dam.Text = "0"
        '
        'Lah1
        '
        Me.Lah1.AutoSize = True
        Me.Lah1.Location = New System.Drawing.Point(4, 152)
        Me.Lah1.Name = "Lah1"
        Me.Lah1.Size = New System.Drawing.Size(86, 13)
        Me.Lah1.TabIndex = 31
        Me.Lah1.Text = "- Kích thước H1:"
        '
        'Label53
        '
        Me.Label53.AutoSize = True
        Me.Label53.Location = New System.Drawing.Point(255, 49)
        Me.Label53.Name = "Label53"
        Me.Label53.Size = New System.Drawing.Size(29, 13)
        Me.Label53.TabIndex = 19
        Me.Label53.Text = "(mm)"
        '
        'Label52
        '
        Me.Label52.AutoSize = True
        Me.Label52.Location = New System.Drawing.Point(255, 75)
        Me.Label52.Name = "Label52"
        Me.Label52.Size = New System.Drawing.Size(29, 13)
        Me.Label52.TabIndex = 18
        Me.Label52.Text = "(mm)"
        '
        'Label49
        '
        Me.Label49.AutoSize = True
        Me.Label49.Location = New System.Drawing.Point(5, 48)
        Me.Label49.Name = "Label49"
        Me.Label49.Size = New System.Drawing.Size(86, 13)
        Me.Label49.TabIndex = 12
        Me.Label49.Text = "- Bề rộng dầm B:"
        '
        'B_Dam
        '
        Me.B_Dam.Location = New System.Drawing.Point(157, 46)
        Me.B_Dam.Name = "B_Dam"
        Me.B_Dam.Size = New System.Drawing.Size(84, 20)
        Me.B_Dam.TabIndex = 0
        Me.B_Dam.Text = "220"
        '
        'B1_Dam
        '
        Me.B1_Dam.Location = New System.Drawing.Point(157, 72)
        Me.B1_Dam.Name = "B1_Dam"
        Me.B1_Dam.Size = New System.Drawing.Size(84, 20)
        Me.B1_Dam.TabIndex = 1
        Me.B1_Dam.Text = "110"
        '
        'Label50
        '
        Me.Label50.AutoSize = True
        Me.Label50.Location = New System.Drawing.Point(5, 74)
        Me.Label50.Name = "Label50"
        Me.Label50.Size = New System.Drawing.Size(113, 13)
        Me.Label50.TabIndex = 14
        Me.Label50.Text = "- Khoảng lệch trục B1:"
        '
        'Hai_ben_san
        '
        Me.Hai_ben_san.AutoSize = True
        Me.Hai_ben_san.Checked = True
        Me.Hai_ben_san.ForeColor = System.Drawing.Color.PaleGreen
        Me.Hai_ben_san.Location = New System.Drawing.Point(21, 17)
        Me.Hai_ben_san.Name = "Hai_ben_san"
        Me.Hai_ben_san.Size = New System.Drawing.Size(82, 17)
        Me.Hai_ben_san.TabIndex = 114
        Me.Hai_ben_san.TabStop = True
        Me.Hai_ben_san.Text = "Dầm có sàn"
        Me.Hai_ben_san.UseVisualStyleBackColor = True
        '
        'Mot_ben_san
        '
        Me.Mot_ben_san.AutoSize = True
        Me.Mot_ben_san.ForeColor = System.Drawing.Color.PaleGreen
        Me.Mot_ben_san.Location = New System.Drawing.Point(133, 17)
        Me.Mot_ben_san.Name = "Mot_ben_san"
        Me.Mot_ben_san.Size = New System.Drawing.Size(97, 17)
        Me.Mot_ben_san.TabIndex = 115
        Me.Mot_ben_san.Text = "Dầm 1 bên sàn"
        Me.Mot_ben_san.UseVisualStyleBackColor = True
        '
        'Khong_san
        '
        Me.Khong_san.AutoSize = True
        Me.Khong_san.ForeColor = System.Drawing.Color.PaleGreen
        Me.Khong_san.Location = New System.Drawing.Point(255, 17)
        Me.Khong_san.Name = "Khong_san"
        Me.Khong_san.Size = New System.Drawing.Size(100, 17)
        Me.Khong_san.TabIndex = 116
        Me.Khong_san.Text = "Dầm không sàn"
        Me.Khong_san.UseVisualStyleBackColor = True
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.Hai_ben_san)
        Me.GroupBox1.Controls.Add(Me.Khong_san)
        Me.GroupBox1.Controls.Add(Me.Mot_ben_san)
        Me.GroupBox1.ForeColor = System.Drawing.Color.White
        Me.GroupBox1.Location = New System.Drawing.Point(336, 408)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(374, 44)
        Me.GroupBox1.TabIndex = 117
        Me.GroupBox1.TabStop = False
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.ForeColor = System.Drawing.Color.White
        Me.Label3.Location = New System.Drawing.Point(33, 81)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(75, 13)
        Me.Label3.TabIndex = 134
        Me.Label3.Text = "Số lượng dầm:"
        '
        'so_luong_dam
        '
        Me.so_luong_dam.Location = New System.Drawing.Point(184, 77)
        Me.so_luong_dam.Name = "so_luong_dam"
        Me.so_luong_dam.Size = New System.Drawing.Size(146, 20)
        Me.so_luong_dam.TabIndex = 133
        Me.so_luong_dam.Text = "5"
        '
        'Check_thep6
        '
        Me.Check_thep6.AutoSize = True
        Me.Check_thep6.Checked = True
        Me.Check_thep6.CheckState = System.Windows.Forms.CheckState.Checked
        Me.Check_thep6.ForeColor = System.Drawing.Color.PaleGreen
        Me.Check_thep6.Location = New System.Drawing.Point(221, 25)
        Me.Check_thep6.Name = "Check_thep6"
        Me.Check_thep6.Size = New System.Drawing.Size(75, 17)
        Me.Check_thep6.TabIndex = 120
        Me.Check_thep6.Text = "Có/Không"
        Me.Check_thep6.UseVisualStyleBackColor = True
        '
        'fa66
        '
        Me.fa66.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.fa66.FormattingEnabled = True
        Me.fa66.Items.AddRange(New Object() {"12", "14", "16", "18", "20", "22", "25", "28", "32"})
        Me.fa66.Location = New System.Drawing.Point(178, 23)
        Me.fa66.Name = "fa66"
        Me.fa66.Size = New System.Drawing.Size(37, 21)
        Me.fa66.TabIndex = 118
        Me.fa66.Text = "16"
        '
        'la66
        '
        Me.la66.AutoSize = True
        Me.la66.Font = New System.Drawing.Font("Symbol", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(2, Byte))
        Me.la66.Location = New System.Drawing.Point(152, 23)
        Me.la66.Name = "la66"
        Me.la66.Size = New System.Drawing.Size(18, 19)
        Me.la66.TabIndex = 119
        Me.la66.Text = "f"
        '
        'fa6
        '
        Me.fa6.Enabled = False
        Me.fa6.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.fa6.FormattingEnabled = True
        Me.fa6.Items.AddRange(New Object() {"2", "3", "4"})
        Me.fa6.Location = New System.Drawing.Point(106, 23)
        Me.fa6.Name = "fa6"
        Me.fa6.Size = New System.Drawing.Size(37, 21)
        Me.fa6.TabIndex = 116
        Me.fa6.Text = "2"
        '
        'la6
        '
        Me.la6.AutoSize = True
        Me.la6.Location = New System.Drawing.Point(9, 27)
        Me.la6.Name = "la6"
        Me.la6.Size = New System.Drawing.Size(91, 13)
        Me.la6.TabIndex = 117
        Me.la6.Text = "- Fa Chống phình:"
        '
        'fa77
        '
        Me.fa77.Location = New System.Drawing.Point(177, 53)
        Me.fa77.Name = "fa77"
        Me.fa77.Size = New System.Drawing.Size(38, 20)
        Me.fa77.TabIndex = 122
        Me.fa77.Text = "400"
        '
        'la777
        '
        Me.la777.AutoSize = True
        Me.la777.Location = New System.Drawing.Point(156, 56)
        Me.la777.Name = "la777"
        Me.la777.Size = New System.Drawing.Size(13, 13)
        Me.la777.TabIndex = 125
        Me.la777.Text = "a"
        '
        'fa7
        '
        Me.fa7.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.fa7.FormattingEnabled = True
        Me.fa7.Items.AddRange(New Object() {"6", "8", "10", "12"})
        Me.fa7.Location = New System.Drawing.Point(106, 52)
        Me.fa7.Name = "fa7"
        Me.fa7.Size = New System.Drawing.Size(37, 21)
        Me.fa7.TabIndex = 121
        Me.fa7.Text = "6"
        '
        'la7
        '
        Me.la7.AutoSize = True
        Me.la7.Location = New System.Drawing.Point(9, 56)
        Me.la7.Name = "la7"
        Me.la7.Size = New System.Drawing.Size(59, 13)
        Me.la7.TabIndex = 123
        Me.la7.Text = "- Thép đai:"
        '
        'la77
        '
        Me.la77.AutoSize = True
        Me.la77.Font = New System.Drawing.Font("Symbol", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(2, Byte))
        Me.la77.Location = New System.Drawing.Point(84, 52)
        Me.la77.Name = "la77"
        Me.la77.Size = New System.Drawing.Size(18, 19)
        Me.la77.TabIndex = 124
        Me.la77.Text = "f"
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.fa6)
        Me.GroupBox3.Controls.Add(Me.fa77)
        Me.GroupBox3.Controls.Add(Me.la6)
        Me.GroupBox3.Controls.Add(Me.la66)
        Me.GroupBox3.Controls.Add(Me.la777)
        Me.GroupBox3.Controls.Add(Me.fa66)
        Me.GroupBox3.Controls.Add(Me.Check_thep6)
        Me.GroupBox3.Controls.Add(Me.fa7)
        Me.GroupBox3.Controls.Add(Me.la77)
        Me.GroupBox3.Controls.Add(Me.la7)
        Me.GroupBox3.ForeColor = System.Drawing.Color.White
        Me.GroupBox3.Location = New System.Drawing.Point(28, 517)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(302, 86)
        Me.GroupBox3.TabIndex = 135
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "Thép tăng cường"
        '
        'Pic34
        '
        Me.Pic34.Image = My.Resources.Resources.Pic34
        Me.Pic34.Location = New System.Drawing.Point(336, 51)
        Me.Pic34.Name = "Pic34"
        Me.Pic34.Size = New System.Drawing.Size(374, 326)
        Me.Pic34.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.Pic34.TabIndex = 132
        Me.Pic34.TabStop = False
        '
        'Pic334
        '
        Me.Pic334.Image = My.Resources.Resources.Pic334
        Me.Pic334.Location = New System.Drawing.Point(336, 51)
        Me.Pic334.Name = "Pic334"
        Me.Pic334.Size = New System.Drawing.Size(374, 326)
        Me.Pic334.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.Pic334.TabIndex = 131
        Me.Pic334.TabStop = False
        '
        'Pic33
        '
        Me.Pic33.Image = My.Resources.Resources.Pic33
        Me.Pic33.Location = New System.Drawing.Point(336, 51)
        Me.Pic33.Name = "Pic33"
        Me.Pic33.Size = New System.Drawing.Size(374, 326)
        Me.Pic33.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.Pic33.TabIndex = 130
        Me.Pic33.TabStop = False
        '
        'Pic3
        '
        Me.Pic3.Image = My.Resources.Resources.Pic3
        Me.Pic3.Location = New System.Drawing.Point(336, 51)
        Me.Pic3.Name = "Pic3"
        Me.Pic3.Size = New System.Drawing.Size(374, 326)
        Me.Pic3.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.Pic3.TabIndex = 129
        Me.Pic3.TabStop = False
        '
        'Pic234
        '
        Me.Pic234.Image = My.Resources.Resources.Pic234
        Me.Pic234.Location = New System.Drawing.Point(336, 51)
        Me.Pic234.Name = "Pic234"
        Me.Pic234.Size = New System.Drawing.Size(374, 326)
        Me.Pic234.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.Pic234.TabIndex = 128
        Me.Pic234.TabStop = False
        '
        'Pic24
        '
        Me.Pic24.Image = My.Resources.Resources.Pic24
        Me.Pic24.Location = New System.Drawing.Point(336, 51)
        Me.Pic24.Name = "Pic24"
        Me.Pic24.Size = New System.Drawing.Size(374, 326)
        Me.Pic24.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.Pic24.TabIndex = 127
        Me.Pic24.TabStop = False
        '
        'Pic23
        '
        Me.Pic23.Image = My.Resources.Resources.Pic23
        Me.Pic23.Location = New System.Drawing.Point(336, 51)
        Me.Pic23.Name = "Pic23"
        Me.Pic23.Size = New System.Drawing.Size(374, 326)
        Me.Pic23.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.Pic23.TabIndex = 126
        Me.Pic23.TabStop = False
        '
        'Pic2
        '
        Me.Pic2.Image = My.Resources.Resources.Pic2
        Me.Pic2.Location = New System.Drawing.Point(336, 51)
        Me.Pic2.Name = "Pic2"
        Me.Pic2.Size = New System.Drawing.Size(374, 326)
        Me.Pic2.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.Pic2.TabIndex = 125
        Me.Pic2.TabStop = False
        '
        'Pic1
        '
        Me.Pic1.Image = My.Resources.Resources.Pic1
        Me.Pic1.Location = New System.Drawing.Point(336, 51)
        Me.Pic1.Name = "Pic1"
        Me.Pic1.Size = New System.Drawing.Size(374, 326)
        Me.Pic1.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.Pic1.TabIndex = 124
        Me.Pic1.TabStop = False
        '
        'Pic14
        '
        Me.Pic14.Image = My.Resources.Resources.Pic14
        Me.Pic14.Location = New System.Drawing.Point(336, 51)
        Me.Pic14.Name = "Pic14"
        Me.Pic14.Size = New System.Drawing.Size(374, 326)
        Me.Pic14.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.Pic14.TabIndex = 123
        Me.Pic14.TabStop = False
        '
        'pic13
        '
        Me.pic13.Image = My.Resources.Resources.Pic13
        Me.pic13.Location = New System.Drawing.Point(336, 51)
        Me.pic13.Name = "pic13"
        Me.pic13.Size = New System.Drawing.Size(374, 326)
        Me.pic13.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.pic13.TabIndex = 122
        Me.pic13.TabStop = False
        '
        'pic134
        '
        Me.pic134.Image = My.Resources.Resources.pic134
        Me.pic134.Location = New System.Drawing.Point(336, 51)
        Me.pic134.Name = "pic134"
        Me.pic134.Size = New System.Drawing.Size(374, 326)
        Me.pic134.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.pic134.TabIndex = 118
        Me.pic134.TabStop = False
        '
        'Button7
        '
        Me.Button7.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Button7.ForeColor = System.Drawing.Color.White
        Me.Button7.Image = My.Resources.Resources.chen
        Me.Button7.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.Button7.Location = New System.Drawing.Point(506, 555)
        Me.Button7.Name = "Button7"
        Me.Button7.Size = New System.Drawing.Size(203, 46)
        Me.Button7.TabIndex = 108
        Me.Button7.Text = "Xuất bảng thống kê nhiều dầm"
        Me.Button7.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.Button7.UseVisualStyleBackColor = True
        '
        'btnVe
        '
        Me.btnVe.BackColor = System.Drawing.Color.FromArgb(CType(CType(33, Byte), Integer), CType(CType(40, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.btnVe.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnVe.ForeColor = System.Drawing.Color.White
        Me.btnVe.Image = My.Resources.Resources.dwg
        Me.btnVe.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnVe.Location = New System.Drawing.Point(506, 491)
        Me.btnVe.Name = "btnVe"
        Me.btnVe.Size = New System.Drawing.Size(204, 46)
        Me.btnVe.TabIndex = 107
        Me.btnVe.Text = "Xuất mặt cắt dầm, bảng thống kê"
        Me.btnVe.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.btnVe.UseVisualStyleBackColor = False
        '
        'tongcheck
        '
        Me.tongcheck.Location = New System.Drawing.Point(232, 791)
        Me.tongcheck.Name = "tongcheck"
        Me.tongcheck.Size = New System.Drawing.Size(63, 20)
        Me.tongcheck.TabIndex = 136
        '
        'ToolStrip1
        '
        Me.ToolStrip1.ImageScalingSize = New System.Drawing.Size(30, 30)
        Me.ToolStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ts_Open, Me.ToolStripSeparator1, Me.ts_Save, Me.ToolStripSeparator5, Me.ts_SaveAs, Me.ToolStripSeparator2, Me.tsb_zalo, Me.ToolStripSeparator4, Me.tsb_facebook, Me.ToolStripSeparator6, Me.tsb_youtube, Me.ToolStripSeparator3, Me.tsb_web, Me.ToolStripSeparator8, Me.tsb_link_video})
        Me.ToolStrip1.Location = New System.Drawing.Point(0, 0)
        Me.ToolStrip1.Name = "ToolStrip1"
        Me.ToolStrip1.Size = New System.Drawing.Size(863, 33)
        Me.ToolStrip1.TabIndex = 199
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
        'ts_SaveAs
        '
        Me.ts_SaveAs.ForeColor = System.Drawing.Color.Black
        Me.ts_SaveAs.Image = CType(resources.GetObject("ts_SaveAs.Image"), System.Drawing.Image)
        Me.ts_SaveAs.Name = "ts_SaveAs"
        Me.ts_SaveAs.Size = New System.Drawing.Size(77, 30)
        Me.ts_SaveAs.Text = "Save As"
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
        'tsb_link_video
        '
        Me.tsb_link_video.Font = New System.Drawing.Font("Segoe UI Semibold", 12.0!, CType((System.Drawing.FontStyle.Bold Or System.Drawing.FontStyle.Italic), System.Drawing.FontStyle), System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tsb_link_video.ForeColor = System.Drawing.Color.Blue
        Me.tsb_link_video.Image = CType(resources.GetObject("tsb_link_video.Image"), System.Drawing.Image)
        Me.tsb_link_video.Name = "tsb_link_video"
        Me.tsb_link_video.Size = New System.Drawing.Size(182, 30)
        Me.tsb_link_video.Text = "Video hướng dẫn  ..."
        '
        'Main_Dam_Mat_Cat
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(59, Byte), Integer), CType(CType(68, Byte), Integer), CType(CType(83, Byte), Integer))
        Me.ClientSize = New System.Drawing.Size(863, 628)
        Me.Controls.Add(Me.ToolStrip1)
        Me.Controls.Add(Me.tongcheck)
        Me.Controls.Add(Me.GroupBox3)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.so_luong_dam)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.GroupBox12)
        Me.Controls.Add(Me.Label46)
        Me.Controls.Add(Me.Ten_Dam)
        Me.Controls.Add(Me.Button7)
        Me.Controls.Add(Me.btnVe)
        Me.Controls.Add(Me.Pic33)
        Me.Controls.Add(Me.Pic3)
        Me.Controls.Add(Me.Pic234)
        Me.Controls.Add(Me.Pic24)
        Me.Controls.Add(Me.Pic23)
        Me.Controls.Add(Me.Pic2)
        Me.Controls.Add(Me.Pic1)
        Me.Controls.Add(Me.Pic14)
        Me.Controls.Add(Me.pic13)
        Me.Controls.Add(Me.pic134)
        Me.Controls.Add(Me.Pic34)
        Me.Controls.Add(Me.Pic334)
        Me.ForeColor = System.Drawing.Color.White
        Me.MinimizeBox = False
        Me.Name = "Main_Dam_Mat_Cat"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "sxCAD-Vẽ mặt cắt dầm | www.altarix.com"
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.GroupBox12.ResumeLayout(False)
        Me.GroupBox12.PerformLayout()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox3.PerformLayout()
        CType(Me.Pic34, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Pic334, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Pic33, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Pic3, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Pic234, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Pic24, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Pic23, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Pic2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Pic1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Pic14, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.pic13, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.pic134, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ToolStrip1.ResumeLayout(False)
        Me.ToolStrip1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Label46 As Label
    Friend WithEvents Ten_Dam As TextBox
    Friend WithEvents Button7 As Button
    Friend WithEvents btnVe As Button
    Friend WithEvents GroupBox2 As GroupBox
    Friend WithEvents fa555 As TextBox
    Friend WithEvents fa44 As ComboBox
    Friend WithEvents La44 As Label
    Friend WithEvents fa33 As ComboBox
    Friend WithEvents la33 As Label
    Friend WithEvents fa11 As ComboBox
    Friend WithEvents Label7 As Label
    Friend WithEvents fa22 As ComboBox
    Friend WithEvents Label8 As Label
    Friend WithEvents fa55 As TextBox
    Friend WithEvents Label27 As Label
    Friend WithEvents fa5 As ComboBox
    Friend WithEvents Label28 As Label
    Friend WithEvents Label29 As Label
    Friend WithEvents fa4 As ComboBox
    Friend WithEvents La4 As Label
    Friend WithEvents fa3 As ComboBox
    Friend WithEvents La3 As Label
    Friend WithEvents fa1 As ComboBox
    Friend WithEvents Label73 As Label
    Friend WithEvents fa2 As ComboBox
    Friend WithEvents Label66 As Label
    Friend WithEvents GroupBox12 As GroupBox
    Friend WithEvents Lahss As Label
    Friend WithEvents Hs_Dam As TextBox
    Friend WithEvents Lahs As Label
    Friend WithEvents Label11 As Label
    Friend WithEvents H_Dam As TextBox
    Friend WithEvents Label12 As Label
    Friend WithEvents Lah22 As Label
    Friend WithEvents H2_Dam As TextBox
    Friend WithEvents Lah2 As Label
    Friend WithEvents Lah11 As Label
    Friend WithEvents H1_Dam As TextBox
    Friend WithEvents Lah1 As Label
    Friend WithEvents Label53 As Label
    Friend WithEvents Label52 As Label
    Friend WithEvents Label49 As Label
    Friend WithEvents B_Dam As TextBox
    Friend WithEvents B1_Dam As TextBox
    Friend WithEvents Label50 As Label
    Friend WithEvents Check_thep4 As CheckBox
    Friend WithEvents Check_thep3 As CheckBox
    Friend WithEvents Label15 As Label
    Friend WithEvents betongbaove_Dam As TextBox
    Friend WithEvents Label16 As Label
    Friend WithEvents L_Dam As TextBox
    Friend WithEvents Label10 As Label
    Friend WithEvents Hai_ben_san As RadioButton
    Friend WithEvents Mot_ben_san As RadioButton
    Friend WithEvents Khong_san As RadioButton
    Friend WithEvents GroupBox1 As GroupBox
    Friend WithEvents pic134 As PictureBox
    Friend WithEvents pic13 As PictureBox
    Friend WithEvents Pic14 As PictureBox
    Friend WithEvents Pic1 As PictureBox
    Friend WithEvents Pic2 As PictureBox
    Friend WithEvents Pic23 As PictureBox
    Friend WithEvents Pic24 As PictureBox
    Friend WithEvents Pic234 As PictureBox
    Friend WithEvents Pic3 As PictureBox
    Friend WithEvents Pic33 As PictureBox
    Friend WithEvents Pic334 As PictureBox
    Friend WithEvents Pic34 As PictureBox
    Friend WithEvents Label3 As Label
    Friend WithEvents so_luong_dam As TextBox
    Friend WithEvents Check_thep6 As CheckBox
    Friend WithEvents fa66 As ComboBox
    Friend WithEvents la66 As Label
    Friend WithEvents fa6 As ComboBox
    Friend WithEvents la6 As Label
    Friend WithEvents fa77 As TextBox
    Friend WithEvents la777 As Label
    Friend WithEvents fa7 As ComboBox
    Friend WithEvents la7 As Label
    Friend WithEvents la77 As Label
    Friend WithEvents GroupBox3 As GroupBox
    Friend WithEvents tongcheck As TextBox
    Friend WithEvents Label4 As Label
    Friend WithEvents btn_lay_KT As Button
    Friend WithEvents ToolStrip1 As ToolStrip
    Friend WithEvents ts_Open As ToolStripLabel
    Friend WithEvents ToolStripSeparator1 As ToolStripSeparator
    Friend WithEvents ts_SaveAs As ToolStripLabel
    Friend WithEvents ToolStripSeparator2 As ToolStripSeparator
    Friend WithEvents tsb_zalo As ToolStripLabel
    Friend WithEvents ToolStripSeparator4 As ToolStripSeparator
    Friend WithEvents tsb_facebook As ToolStripLabel
    Friend WithEvents ToolStripSeparator6 As ToolStripSeparator
    Friend WithEvents tsb_youtube As ToolStripLabel
    Friend WithEvents ToolStripSeparator3 As ToolStripSeparator
    Friend WithEvents tsb_web As ToolStripLabel
    Friend WithEvents ToolStripSeparator8 As ToolStripSeparator
    Friend WithEvents tsb_link_video As ToolStripLabel
    Friend WithEvents ts_Save As ToolStripLabel
    Friend WithEvents ToolStripSeparator5 As ToolStripSeparator
End Class
