<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Main_san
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
        Me.txtTyLeBanVe = New System.Windows.Forms.TextBox()
        Me.Button1 = New System.Windows.Forms.Button()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Button10 = New System.Windows.Forms.Button()
        Me.Button8 = New System.Windows.Forms.Button()
        Me.Button5 = New System.Windows.Forms.Button()
        Me.Button6 = New System.Windows.Forms.Button()
        Me.Button4 = New System.Windows.Forms.Button()
        Me.Button3 = New System.Windows.Forms.Button()
        Me.lblL3 = New System.Windows.Forms.Label()
        Me.txtBar_Fi = New System.Windows.Forms.TextBox()
        Me.txtBar_A = New System.Windows.Forms.TextBox()
        Me.txtL3 = New System.Windows.Forms.TextBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.lblL1 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.txtL1 = New System.Windows.Forms.TextBox()
        Me.grpProperties = New System.Windows.Forms.GroupBox()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.optPhuongKhac = New System.Windows.Forms.RadioButton()
        Me.optPhuongX = New System.Windows.Forms.RadioButton()
        Me.optPhuongY = New System.Windows.Forms.RadioButton()
        Me.lblL = New System.Windows.Forms.Label()
        Me.PictureBox1 = New System.Windows.Forms.PictureBox()
        Me.PictureBox2 = New System.Windows.Forms.PictureBox()
        Me.picType8 = New System.Windows.Forms.PictureBox()
        Me.picType7 = New System.Windows.Forms.PictureBox()
        Me.picType5 = New System.Windows.Forms.PictureBox()
        Me.picType1 = New System.Windows.Forms.PictureBox()
        Me.picBarType = New System.Windows.Forms.PictureBox()
        Me.LinkLabel111 = New System.Windows.Forms.LinkLabel()
        Me.GroupBox6 = New System.Windows.Forms.GroupBox()
        Me.pic_vallaVan = New System.Windows.Forms.PictureBox()
        Me.pic_youtube = New System.Windows.Forms.PictureBox()
        Me.pic_zalo = New System.Windows.Forms.PictureBox()
        Me.Pic_facebook = New System.Windows.Forms.PictureBox()
        Me.Button7 = New System.Windows.Forms.Button()
        Me.grpProperties.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBox2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picType8, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picType7, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picType5, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picType1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picBarType, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox6.SuspendLayout()
        CType(Me.pic_vallaVan, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.pic_youtube, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.pic_zalo, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Pic_facebook, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'txtTyLeBanVe
        '
        Me.txtTyLeBanVe.Location = New System.Drawing.Point(148, 275)
        Me.txtTyLeBanVe.Name = "txtTyLeBanVe"
        Me.txtTyLeBanVe.Size = New System.Drawing.Size(53, 20)
        Me.txtTyLeBanVe.TabIndex = 76
        Me.txtTyLeBanVe.Text = "50"
        Me.txtTyLeBanVe.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Button1
        '
        Me.Button1.BackColor = System.Drawing.Color.FromArgb(CType(CType(33, Byte), Integer), CType(CType(40, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.Button1.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Button1.ForeColor = System.Drawing.Color.White
        Me.Button1.Location = New System.Drawing.Point(148, 392)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(88, 25)
        Me.Button1.TabIndex = 94
        Me.Button1.Text = "Cài đặt"
        Me.Button1.UseVisualStyleBackColor = False
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.ForeColor = System.Drawing.Color.White
        Me.Label1.Location = New System.Drawing.Point(15, 279)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(75, 13)
        Me.Label1.TabIndex = 77
        Me.Label1.Text = "- Tỷ lệ bản vẽ:"
        '
        'Button10
        '
        Me.Button10.BackColor = System.Drawing.Color.FromArgb(CType(CType(33, Byte), Integer), CType(CType(40, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.Button10.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Button10.ForeColor = System.Drawing.Color.White
        Me.Button10.Location = New System.Drawing.Point(414, 361)
        Me.Button10.Name = "Button10"
        Me.Button10.Size = New System.Drawing.Size(88, 56)
        Me.Button10.TabIndex = 93
        Me.Button10.Text = "Vẽ thép"
        Me.Button10.UseVisualStyleBackColor = False
        '
        'Button8
        '
        Me.Button8.BackColor = System.Drawing.Color.FromArgb(CType(CType(33, Byte), Integer), CType(CType(40, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.Button8.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Button8.ForeColor = System.Drawing.Color.White
        Me.Button8.Location = New System.Drawing.Point(33, 392)
        Me.Button8.Name = "Button8"
        Me.Button8.Size = New System.Drawing.Size(88, 25)
        Me.Button8.TabIndex = 92
        Me.Button8.Text = "Thép cấu tạo"
        Me.Button8.UseVisualStyleBackColor = False
        '
        'Button5
        '
        Me.Button5.BackColor = System.Drawing.Color.FromArgb(CType(CType(33, Byte), Integer), CType(CType(40, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.Button5.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Button5.ForeColor = System.Drawing.Color.White
        Me.Button5.Location = New System.Drawing.Point(263, 392)
        Me.Button5.Name = "Button5"
        Me.Button5.Size = New System.Drawing.Size(88, 25)
        Me.Button5.TabIndex = 91
        Me.Button5.Text = "Sửa thép"
        Me.Button5.UseVisualStyleBackColor = False
        '
        'Button6
        '
        Me.Button6.BackColor = System.Drawing.Color.FromArgb(CType(CType(33, Byte), Integer), CType(CType(40, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.Button6.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Button6.ForeColor = System.Drawing.Color.White
        Me.Button6.Location = New System.Drawing.Point(33, 358)
        Me.Button6.Name = "Button6"
        Me.Button6.Size = New System.Drawing.Size(88, 25)
        Me.Button6.TabIndex = 90
        Me.Button6.Text = "Căn lề chữ"
        Me.Button6.UseVisualStyleBackColor = False
        '
        'Button4
        '
        Me.Button4.BackColor = System.Drawing.Color.FromArgb(CType(CType(33, Byte), Integer), CType(CType(40, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.Button4.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Button4.ForeColor = System.Drawing.Color.White
        Me.Button4.Location = New System.Drawing.Point(263, 358)
        Me.Button4.Name = "Button4"
        Me.Button4.Size = New System.Drawing.Size(88, 25)
        Me.Button4.TabIndex = 89
        Me.Button4.Text = "Thống kê thép"
        Me.Button4.UseVisualStyleBackColor = False
        '
        'Button3
        '
        Me.Button3.BackColor = System.Drawing.Color.FromArgb(CType(CType(33, Byte), Integer), CType(CType(40, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.Button3.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Button3.ForeColor = System.Drawing.Color.White
        Me.Button3.Location = New System.Drawing.Point(148, 358)
        Me.Button3.Name = "Button3"
        Me.Button3.Size = New System.Drawing.Size(88, 25)
        Me.Button3.TabIndex = 88
        Me.Button3.Text = "Vẽ mặt cắt"
        Me.Button3.UseVisualStyleBackColor = False
        '
        'lblL3
        '
        Me.lblL3.AutoSize = True
        Me.lblL3.ForeColor = System.Drawing.Color.White
        Me.lblL3.Location = New System.Drawing.Point(279, 304)
        Me.lblL3.Name = "lblL3"
        Me.lblL3.Size = New System.Drawing.Size(105, 13)
        Me.lblL3.TabIndex = 84
        Me.lblL3.Text = "- Móc thép bên phải:"
        Me.lblL3.Visible = False
        '
        'txtBar_Fi
        '
        Me.txtBar_Fi.Location = New System.Drawing.Point(148, 299)
        Me.txtBar_Fi.Name = "txtBar_Fi"
        Me.txtBar_Fi.Size = New System.Drawing.Size(53, 20)
        Me.txtBar_Fi.TabIndex = 86
        Me.txtBar_Fi.Text = "8"
        Me.txtBar_Fi.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'txtBar_A
        '
        Me.txtBar_A.Location = New System.Drawing.Point(148, 325)
        Me.txtBar_A.Name = "txtBar_A"
        Me.txtBar_A.Size = New System.Drawing.Size(53, 20)
        Me.txtBar_A.TabIndex = 78
        Me.txtBar_A.Text = "150"
        Me.txtBar_A.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'txtL3
        '
        Me.txtL3.Location = New System.Drawing.Point(414, 301)
        Me.txtL3.Name = "txtL3"
        Me.txtL3.Size = New System.Drawing.Size(53, 20)
        Me.txtL3.TabIndex = 83
        Me.txtL3.Text = "70"
        Me.txtL3.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.txtL3.Visible = False
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.ForeColor = System.Drawing.Color.White
        Me.Label2.Location = New System.Drawing.Point(13, 302)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(97, 13)
        Me.Label2.TabIndex = 75
        Me.Label2.Text = "- Đường kính thép:"
        '
        'lblL1
        '
        Me.lblL1.AutoSize = True
        Me.lblL1.ForeColor = System.Drawing.Color.White
        Me.lblL1.Location = New System.Drawing.Point(279, 278)
        Me.lblL1.Name = "lblL1"
        Me.lblL1.Size = New System.Drawing.Size(99, 13)
        Me.lblL1.TabIndex = 82
        Me.lblL1.Text = "- Móc thép bên trái:"
        Me.lblL1.Visible = False
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.ForeColor = System.Drawing.Color.White
        Me.Label3.Location = New System.Drawing.Point(13, 328)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(118, 13)
        Me.Label3.TabIndex = 79
        Me.Label3.Text = "- Khoảng cách rải thép:"
        '
        'txtL1
        '
        Me.txtL1.Location = New System.Drawing.Point(414, 275)
        Me.txtL1.Name = "txtL1"
        Me.txtL1.Size = New System.Drawing.Size(53, 20)
        Me.txtL1.TabIndex = 81
        Me.txtL1.Text = "70"
        Me.txtL1.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.txtL1.Visible = False
        '
        'grpProperties
        '
        Me.grpProperties.Controls.Add(Me.GroupBox2)
        Me.grpProperties.Controls.Add(Me.GroupBox1)
        Me.grpProperties.Controls.Add(Me.lblL)
        Me.grpProperties.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.grpProperties.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.grpProperties.Location = New System.Drawing.Point(294, 96)
        Me.grpProperties.Name = "grpProperties"
        Me.grpProperties.Size = New System.Drawing.Size(37, 25)
        Me.grpProperties.TabIndex = 80
        Me.grpProperties.TabStop = False
        Me.grpProperties.Text = "Đặc trưng thép"
        '
        'GroupBox2
        '
        Me.GroupBox2.Location = New System.Drawing.Point(23, 47)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(201, 58)
        Me.GroupBox2.TabIndex = 9
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Thiết lập chung"
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.optPhuongKhac)
        Me.GroupBox1.Controls.Add(Me.optPhuongX)
        Me.GroupBox1.Controls.Add(Me.optPhuongY)
        Me.GroupBox1.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupBox1.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.GroupBox1.Location = New System.Drawing.Point(23, 111)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(201, 105)
        Me.GroupBox1.TabIndex = 8
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Phương thanh thép"
        '
        'optPhuongKhac
        '
        Me.optPhuongKhac.AutoSize = True
        Me.optPhuongKhac.Checked = True
        Me.optPhuongKhac.Location = New System.Drawing.Point(21, 75)
        Me.optPhuongKhac.Name = "optPhuongKhac"
        Me.optPhuongKhac.Size = New System.Drawing.Size(108, 19)
        Me.optPhuongKhac.TabIndex = 3
        Me.optPhuongKhac.TabStop = True
        Me.optPhuongKhac.Text = "Phương khác"
        Me.optPhuongKhac.UseVisualStyleBackColor = True
        '
        'optPhuongX
        '
        Me.optPhuongX.AutoSize = True
        Me.optPhuongX.Location = New System.Drawing.Point(21, 23)
        Me.optPhuongX.Name = "optPhuongX"
        Me.optPhuongX.Size = New System.Drawing.Size(87, 19)
        Me.optPhuongX.TabIndex = 1
        Me.optPhuongX.Text = "Phương X"
        Me.optPhuongX.UseVisualStyleBackColor = True
        '
        'optPhuongY
        '
        Me.optPhuongY.AutoSize = True
        Me.optPhuongY.Location = New System.Drawing.Point(21, 49)
        Me.optPhuongY.Name = "optPhuongY"
        Me.optPhuongY.Size = New System.Drawing.Size(86, 19)
        Me.optPhuongY.TabIndex = 2
        Me.optPhuongY.Text = "Phương Y"
        Me.optPhuongY.UseVisualStyleBackColor = True
        '
        'lblL
        '
        Me.lblL.AutoSize = True
        Me.lblL.Location = New System.Drawing.Point(38, 241)
        Me.lblL.Name = "lblL"
        Me.lblL.Size = New System.Drawing.Size(167, 15)
        Me.lblL.TabIndex = 12
        Me.lblL.Text = "Chiều dài đoạn bẻ xuống"
        Me.lblL.Visible = False
        '
        'PictureBox1
        '
        Me.PictureBox1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.PictureBox1.Image = My.Resources.Resources.thep_duoi_thang
        Me.PictureBox1.Location = New System.Drawing.Point(111, 191)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(88, 67)
        Me.PictureBox1.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.PictureBox1.TabIndex = 100
        Me.PictureBox1.TabStop = False
        '
        'PictureBox2
        '
        Me.PictureBox2.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.PictureBox2.Image = My.Resources.Resources.thep_tren_bien
        Me.PictureBox2.Location = New System.Drawing.Point(12, 191)
        Me.PictureBox2.Name = "PictureBox2"
        Me.PictureBox2.Size = New System.Drawing.Size(88, 67)
        Me.PictureBox2.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.PictureBox2.TabIndex = 99
        Me.PictureBox2.TabStop = False
        '
        'picType8
        '
        Me.picType8.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.picType8.Image = My.Resources.Resources.Thep_Tren_Mu_Loai_3_Small
        Me.picType8.Location = New System.Drawing.Point(111, 113)
        Me.picType8.Name = "picType8"
        Me.picType8.Size = New System.Drawing.Size(88, 67)
        Me.picType8.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.picType8.TabIndex = 98
        Me.picType8.TabStop = False
        '
        'picType7
        '
        Me.picType7.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.picType7.Image = My.Resources.Resources.Thep_Tren_Mu_Loai_2_Small
        Me.picType7.Location = New System.Drawing.Point(12, 113)
        Me.picType7.Name = "picType7"
        Me.picType7.Size = New System.Drawing.Size(88, 67)
        Me.picType7.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.picType7.TabIndex = 97
        Me.picType7.TabStop = False
        '
        'picType5
        '
        Me.picType5.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.picType5.Image = My.Resources.Resources.Thep_Duoi_Mu_Small
        Me.picType5.Location = New System.Drawing.Point(111, 35)
        Me.picType5.Name = "picType5"
        Me.picType5.Size = New System.Drawing.Size(88, 67)
        Me.picType5.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.picType5.TabIndex = 96
        Me.picType5.TabStop = False
        '
        'picType1
        '
        Me.picType1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.picType1.Image = My.Resources.Resources.Thep_Duoi_Moc_Small
        Me.picType1.Location = New System.Drawing.Point(12, 35)
        Me.picType1.Name = "picType1"
        Me.picType1.Size = New System.Drawing.Size(88, 67)
        Me.picType1.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.picType1.TabIndex = 95
        Me.picType1.TabStop = False
        '
        'picBarType
        '
        Me.picBarType.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.picBarType.Image = My.Resources.Resources.Thep_Duoi_Moc
        Me.picBarType.Location = New System.Drawing.Point(224, 33)
        Me.picBarType.Name = "picBarType"
        Me.picBarType.Size = New System.Drawing.Size(295, 226)
        Me.picBarType.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.picBarType.TabIndex = 85
        Me.picBarType.TabStop = False
        '
        'LinkLabel111
        '
        Me.LinkLabel111.AutoSize = True
        Me.LinkLabel111.BackColor = System.Drawing.Color.FromArgb(CType(CType(59, Byte), Integer), CType(CType(68, Byte), Integer), CType(CType(83, Byte), Integer))
        Me.LinkLabel111.DisabledLinkColor = System.Drawing.Color.Orange
        Me.LinkLabel111.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.2!, CType((System.Drawing.FontStyle.Bold Or System.Drawing.FontStyle.Italic), System.Drawing.FontStyle), System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LinkLabel111.ForeColor = System.Drawing.SystemColors.ActiveCaptionText
        Me.LinkLabel111.LinkColor = System.Drawing.Color.Yellow
        Me.LinkLabel111.Location = New System.Drawing.Point(228, 7)
        Me.LinkLabel111.Name = "LinkLabel111"
        Me.LinkLabel111.Size = New System.Drawing.Size(342, 17)
        Me.LinkLabel111.TabIndex = 101
        Me.LinkLabel111.TabStop = True
        Me.LinkLabel111.Text = "Link video hướng dẫn vẽ thống kê thép sàn ..."
        Me.LinkLabel111.VisitedLinkColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(0, Byte), Integer))
        '
        'GroupBox6
        '
        Me.GroupBox6.Controls.Add(Me.pic_vallaVan)
        Me.GroupBox6.Controls.Add(Me.pic_youtube)
        Me.GroupBox6.Controls.Add(Me.pic_zalo)
        Me.GroupBox6.Controls.Add(Me.Pic_facebook)
        Me.GroupBox6.ForeColor = System.Drawing.Color.White
        Me.GroupBox6.Location = New System.Drawing.Point(532, 27)
        Me.GroupBox6.Margin = New System.Windows.Forms.Padding(2)
        Me.GroupBox6.Name = "GroupBox6"
        Me.GroupBox6.Padding = New System.Windows.Forms.Padding(2)
        Me.GroupBox6.Size = New System.Drawing.Size(176, 232)
        Me.GroupBox6.TabIndex = 102
        Me.GroupBox6.TabStop = False
        Me.GroupBox6.Text = "Kết nối với vallaVan qua các kênh"
        '
        'pic_vallaVan
        '
        Me.pic_vallaVan.Image = My.Resources.Resources.Logo2
        Me.pic_vallaVan.Location = New System.Drawing.Point(9, 31)
        Me.pic_vallaVan.Margin = New System.Windows.Forms.Padding(2)
        Me.pic_vallaVan.Name = "pic_vallaVan"
        Me.pic_vallaVan.Size = New System.Drawing.Size(75, 81)
        Me.pic_vallaVan.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.pic_vallaVan.TabIndex = 97
        Me.pic_vallaVan.TabStop = False
        '
        'pic_youtube
        '
        Me.pic_youtube.Image = My.Resources.Resources.youtube1
        Me.pic_youtube.Location = New System.Drawing.Point(92, 130)
        Me.pic_youtube.Margin = New System.Windows.Forms.Padding(2)
        Me.pic_youtube.Name = "pic_youtube"
        Me.pic_youtube.Size = New System.Drawing.Size(75, 81)
        Me.pic_youtube.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.pic_youtube.TabIndex = 96
        Me.pic_youtube.TabStop = False
        '
        'pic_zalo
        '
        Me.pic_zalo.Image = My.Resources.Resources._65d9beda2498cdc69489
        Me.pic_zalo.Location = New System.Drawing.Point(92, 29)
        Me.pic_zalo.Margin = New System.Windows.Forms.Padding(2)
        Me.pic_zalo.Name = "pic_zalo"
        Me.pic_zalo.Size = New System.Drawing.Size(75, 81)
        Me.pic_zalo.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.pic_zalo.TabIndex = 98
        Me.pic_zalo.TabStop = False
        '
        'Pic_facebook
        '
        Me.Pic_facebook.Image = My.Resources.Resources.Facebook_Logo__2019_
        Me.Pic_facebook.Location = New System.Drawing.Point(9, 130)
        Me.Pic_facebook.Margin = New System.Windows.Forms.Padding(2)
        Me.Pic_facebook.Name = "Pic_facebook"
        Me.Pic_facebook.Size = New System.Drawing.Size(75, 81)
        Me.Pic_facebook.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.Pic_facebook.TabIndex = 95
        Me.Pic_facebook.TabStop = False
        '
        'Button7
        '
        Me.Button7.BackColor = System.Drawing.Color.FromArgb(CType(CType(33, Byte), Integer), CType(CType(40, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.Button7.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Button7.ForeColor = System.Drawing.Color.White
        Me.Button7.Image = My.Resources.Resources.Autocad35
        Me.Button7.ImageAlign = System.Drawing.ContentAlignment.TopCenter
        Me.Button7.Location = New System.Drawing.Point(560, 361)
        Me.Button7.Name = "Button7"
        Me.Button7.Size = New System.Drawing.Size(97, 56)
        Me.Button7.TabIndex = 103
        Me.Button7.Text = "Vào màn hình AutoCAD"
        Me.Button7.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.Button7.UseVisualStyleBackColor = False
        '
        'Main_san
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(59, Byte), Integer), CType(CType(68, Byte), Integer), CType(CType(83, Byte), Integer))
        Me.ClientSize = New System.Drawing.Size(719, 432)
        Me.Controls.Add(Me.Button7)
        Me.Controls.Add(Me.GroupBox6)
        Me.Controls.Add(Me.LinkLabel111)
        Me.Controls.Add(Me.PictureBox1)
        Me.Controls.Add(Me.PictureBox2)
        Me.Controls.Add(Me.picType8)
        Me.Controls.Add(Me.picType7)
        Me.Controls.Add(Me.picType5)
        Me.Controls.Add(Me.picType1)
        Me.Controls.Add(Me.txtTyLeBanVe)
        Me.Controls.Add(Me.Button1)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.Button10)
        Me.Controls.Add(Me.Button8)
        Me.Controls.Add(Me.Button5)
        Me.Controls.Add(Me.Button6)
        Me.Controls.Add(Me.Button4)
        Me.Controls.Add(Me.Button3)
        Me.Controls.Add(Me.picBarType)
        Me.Controls.Add(Me.lblL3)
        Me.Controls.Add(Me.txtBar_Fi)
        Me.Controls.Add(Me.txtBar_A)
        Me.Controls.Add(Me.txtL3)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.lblL1)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.txtL1)
        Me.Controls.Add(Me.grpProperties)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.Name = "Main_san"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "vallaVan-Vẽ thống kê thép sàn | www.steelcad.example"
        Me.grpProperties.ResumeLayout(False)
        Me.grpProperties.PerformLayout()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBox2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.picType8, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.picType7, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.picType5, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.picType1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.picBarType, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox6.ResumeLayout(False)
        CType(Me.pic_vallaVan, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.pic_youtube, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.pic_zalo, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Pic_facebook, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents txtTyLeBanVe As System.Windows.Forms.TextBox
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Button10 As System.Windows.Forms.Button
    Friend WithEvents Button8 As System.Windows.Forms.Button
    Friend WithEvents Button5 As System.Windows.Forms.Button
    Friend WithEvents Button6 As System.Windows.Forms.Button
    Friend WithEvents Button4 As System.Windows.Forms.Button
    Friend WithEvents Button3 As System.Windows.Forms.Button
    Friend WithEvents picBarType As System.Windows.Forms.PictureBox
    Friend WithEvents lblL3 As System.Windows.Forms.Label
    Friend WithEvents txtBar_Fi As System.Windows.Forms.TextBox
    Friend WithEvents txtBar_A As System.Windows.Forms.TextBox
    Friend WithEvents txtL3 As System.Windows.Forms.TextBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents lblL1 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents txtL1 As System.Windows.Forms.TextBox
    Friend WithEvents grpProperties As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents optPhuongKhac As System.Windows.Forms.RadioButton
    Friend WithEvents optPhuongX As System.Windows.Forms.RadioButton
    Friend WithEvents optPhuongY As System.Windows.Forms.RadioButton
    Friend WithEvents lblL As System.Windows.Forms.Label
    Friend WithEvents picType8 As System.Windows.Forms.PictureBox
    Friend WithEvents picType7 As System.Windows.Forms.PictureBox
    Friend WithEvents picType5 As System.Windows.Forms.PictureBox
    Friend WithEvents picType1 As System.Windows.Forms.PictureBox
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    Friend WithEvents PictureBox2 As System.Windows.Forms.PictureBox
    Friend WithEvents LinkLabel111 As System.Windows.Forms.LinkLabel
    Friend WithEvents GroupBox6 As System.Windows.Forms.GroupBox
    Friend WithEvents pic_vallaVan As System.Windows.Forms.PictureBox
    Friend WithEvents pic_youtube As System.Windows.Forms.PictureBox
    Friend WithEvents pic_zalo As System.Windows.Forms.PictureBox
    Friend WithEvents Pic_facebook As System.Windows.Forms.PictureBox
    Friend WithEvents Button7 As System.Windows.Forms.Button
End Class
