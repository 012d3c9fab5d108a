<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class Main_san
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Main_san))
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
        Me.Button7 = New System.Windows.Forms.Button()
        Me.cbSYS_DynProp_KhoangRai = New System.Windows.Forms.CheckBox()
        Me.ToolStrip1 = New System.Windows.Forms.ToolStrip()
        Me.tsb_zalo = New System.Windows.Forms.ToolStripLabel()
        Me.ToolStripSeparator4 = New System.Windows.Forms.ToolStripSeparator()
        Me.tsb_facebook = New System.Windows.Forms.ToolStripLabel()
        Me.ToolStripSeparator6 = New System.Windows.Forms.ToolStripSeparator()
        Me.tsb_youtube = New System.Windows.Forms.ToolStripLabel()
        Me.ToolStripSeparator3 = New System.Windows.Forms.ToolStripSeparator()
        Me.tsb_web = New System.Windows.Forms.ToolStripLabel()
        Me.ToolStripSeparator8 = New System.Windows.Forms.ToolStripSeparator()
        Me.tsb_link_video = New System.Windows.Forms.ToolStripLabel()
        Me.txtCaoText = New System.Windows.Forms.TextBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.cVeThepX = New System.Windows.Forms.CheckBox()
        Me.cVeThepY = New System.Windows.Forms.CheckBox()
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.ChonVung_VeThep = New System.Windows.Forms.Button()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.SoHieuThep = New System.Windows.Forms.TextBox()
        Me.RaiThepPlineXeo = New System.Windows.Forms.CheckBox()
        Me.grpProperties.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBox2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picType8, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picType7, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picType5, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picType1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picBarType, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.ToolStrip1.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        Me.SuspendLayout()
        '
        'txtTyLeBanVe
        '
        Me.txtTyLeBanVe.Location = New System.Drawing.Point(158, 290)
        Me.txtTyLeBanVe.Name = "txtTyLeBanVe"
        Me.txtTyLeBanVe.Size = New System.Drawing.Size(53, 20)
        Me.txtTyLeBanVe.TabIndex = 76
        Me.txtTyLeBanVe.Text = "1"
        Me.txtTyLeBanVe.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Button1
        '
        Me.Button1.BackColor = System.Drawing.Color.FromArgb(CType(CType(33, Byte), Integer), CType(CType(40, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.Button1.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Button1.ForeColor = System.Drawing.Color.White
        Me.Button1.Location = New System.Drawing.Point(170, 444)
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
        Me.Label1.Location = New System.Drawing.Point(25, 294)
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
        Me.Button10.Image = My.Resources.Resources.MMU_201_0EB4016x16
        Me.Button10.ImageAlign = System.Drawing.ContentAlignment.TopCenter
        Me.Button10.Location = New System.Drawing.Point(440, 411)
        Me.Button10.Name = "Button10"
        Me.Button10.Size = New System.Drawing.Size(88, 56)
        Me.Button10.TabIndex = 93
        Me.Button10.Text = "Vẽ thép"
        Me.Button10.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.Button10.UseVisualStyleBackColor = False
        '
        'Button8
        '
        Me.Button8.BackColor = System.Drawing.Color.FromArgb(CType(CType(33, Byte), Integer), CType(CType(40, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.Button8.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Button8.ForeColor = System.Drawing.Color.White
        Me.Button8.Location = New System.Drawing.Point(22, 738)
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
        Me.Button5.Location = New System.Drawing.Point(123, 738)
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
        Me.Button6.Location = New System.Drawing.Point(22, 691)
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
        Me.Button4.Image = My.Resources.Resources.ID_ACETXDLIST16x16
        Me.Button4.ImageAlign = System.Drawing.ContentAlignment.TopCenter
        Me.Button4.Location = New System.Drawing.Point(305, 410)
        Me.Button4.Name = "Button4"
        Me.Button4.Size = New System.Drawing.Size(88, 59)
        Me.Button4.TabIndex = 89
        Me.Button4.Text = "Thống kê thép"
        Me.Button4.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.Button4.UseVisualStyleBackColor = False
        '
        'Button3
        '
        Me.Button3.BackColor = System.Drawing.Color.FromArgb(CType(CType(33, Byte), Integer), CType(CType(40, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.Button3.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Button3.ForeColor = System.Drawing.Color.White
        Me.Button3.Location = New System.Drawing.Point(170, 410)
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
        Me.lblL3.Location = New System.Drawing.Point(289, 351)
        Me.lblL3.Name = "lblL3"
        Me.lblL3.Size = New System.Drawing.Size(105, 13)
        Me.lblL3.TabIndex = 84
        Me.lblL3.Text = "- Móc thép bên phải:"
        Me.lblL3.Visible = False
        '
        'txtBar_Fi
        '
        Me.txtBar_Fi.Location = New System.Drawing.Point(158, 347)
        Me.txtBar_Fi.Name = "txtBar_Fi"
        Me.txtBar_Fi.Size = New System.Drawing.Size(53, 20)
        Me.txtBar_Fi.TabIndex = 86
        Me.txtBar_Fi.Text = "8"
        Me.txtBar_Fi.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'txtBar_A
        '
        Me.txtBar_A.Location = New System.Drawing.Point(158, 374)
        Me.txtBar_A.Name = "txtBar_A"
        Me.txtBar_A.Size = New System.Drawing.Size(53, 20)
        Me.txtBar_A.TabIndex = 78
        Me.txtBar_A.Text = "150"
        Me.txtBar_A.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'txtL3
        '
        Me.txtL3.Location = New System.Drawing.Point(424, 348)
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
        Me.Label2.Location = New System.Drawing.Point(23, 351)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(97, 13)
        Me.Label2.TabIndex = 75
        Me.Label2.Text = "- Đường kính thép:"
        '
        'lblL1
        '
        Me.lblL1.AutoSize = True
        Me.lblL1.ForeColor = System.Drawing.Color.White
        Me.lblL1.Location = New System.Drawing.Point(289, 323)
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
        Me.Label3.Location = New System.Drawing.Point(23, 378)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(118, 13)
        Me.Label3.TabIndex = 79
        Me.Label3.Text = "- Khoảng cách rải thép:"
        '
        'txtL1
        '
        Me.txtL1.Location = New System.Drawing.Point(424, 320)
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
        Me.grpProperties.Location = New System.Drawing.Point(304, 111)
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
        Me.PictureBox1.Location = New System.Drawing.Point(121, 206)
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
        Me.PictureBox2.Location = New System.Drawing.Point(22, 206)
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
        Me.picType8.Location = New System.Drawing.Point(121, 128)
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
        Me.picType7.Location = New System.Drawing.Point(22, 128)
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
        Me.picType5.Location = New System.Drawing.Point(121, 50)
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
        Me.picType1.Location = New System.Drawing.Point(22, 50)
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
        Me.picBarType.Location = New System.Drawing.Point(234, 48)
        Me.picBarType.Name = "picBarType"
        Me.picBarType.Size = New System.Drawing.Size(295, 226)
        Me.picBarType.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.picBarType.TabIndex = 85
        Me.picBarType.TabStop = False
        '
        'Button7
        '
        Me.Button7.BackColor = System.Drawing.Color.FromArgb(CType(CType(33, Byte), Integer), CType(CType(40, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.Button7.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Button7.ForeColor = System.Drawing.Color.White
        Me.Button7.Image = My.Resources.Resources.Autocad35
        Me.Button7.ImageAlign = System.Drawing.ContentAlignment.TopCenter
        Me.Button7.Location = New System.Drawing.Point(26, 410)
        Me.Button7.Name = "Button7"
        Me.Button7.Size = New System.Drawing.Size(97, 56)
        Me.Button7.TabIndex = 103
        Me.Button7.Text = "Vào màn hình AutoCAD"
        Me.Button7.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.Button7.UseVisualStyleBackColor = False
        '
        'cbSYS_DynProp_KhoangRai
        '
        Me.cbSYS_DynProp_KhoangRai.AutoSize = True
        Me.cbSYS_DynProp_KhoangRai.Checked = True
        Me.cbSYS_DynProp_KhoangRai.CheckState = System.Windows.Forms.CheckState.Checked
        Me.cbSYS_DynProp_KhoangRai.ForeColor = System.Drawing.Color.White
        Me.cbSYS_DynProp_KhoangRai.Location = New System.Drawing.Point(288, 381)
        Me.cbSYS_DynProp_KhoangRai.Name = "cbSYS_DynProp_KhoangRai"
        Me.cbSYS_DynProp_KhoangRai.Size = New System.Drawing.Size(125, 17)
        Me.cbSYS_DynProp_KhoangRai.TabIndex = 104
        Me.cbSYS_DynProp_KhoangRai.Text = "Hiện / Ẩn khoảng rải"
        Me.cbSYS_DynProp_KhoangRai.UseVisualStyleBackColor = True
        '
        'ToolStrip1
        '
        Me.ToolStrip1.ImageScalingSize = New System.Drawing.Size(30, 30)
        Me.ToolStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tsb_zalo, Me.ToolStripSeparator4, Me.tsb_facebook, Me.ToolStripSeparator6, Me.tsb_youtube, Me.ToolStripSeparator3, Me.tsb_web, Me.ToolStripSeparator8, Me.tsb_link_video})
        Me.ToolStrip1.Location = New System.Drawing.Point(0, 0)
        Me.ToolStrip1.Name = "ToolStrip1"
        Me.ToolStrip1.Size = New System.Drawing.Size(545, 33)
        Me.ToolStrip1.TabIndex = 199
        Me.ToolStrip1.Text = "ToolStrip1"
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
        Me.tsb_link_video.Size = New System.Drawing.Size(214, 30)
        Me.tsb_link_video.Text = "Link video hướng dẫn  ..."
        '
        'txtCaoText
        '
        Me.txtCaoText.Location = New System.Drawing.Point(158, 318)
        Me.txtCaoText.Name = "txtCaoText"
        Me.txtCaoText.Size = New System.Drawing.Size(53, 20)
        Me.txtCaoText.TabIndex = 200
        Me.txtCaoText.Text = "150"
        Me.txtCaoText.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.ForeColor = System.Drawing.Color.White
        Me.Label4.Location = New System.Drawing.Point(25, 323)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(85, 13)
        Me.Label4.TabIndex = 201
        Me.Label4.Text = "- Chiều cao Text"
        '
        'cVeThepX
        '
        Me.cVeThepX.AutoSize = True
        Me.cVeThepX.Checked = True
        Me.cVeThepX.CheckState = System.Windows.Forms.CheckState.Checked
        Me.cVeThepX.ForeColor = System.Drawing.Color.White
        Me.cVeThepX.Location = New System.Drawing.Point(16, 62)
        Me.cVeThepX.Name = "cVeThepX"
        Me.cVeThepX.Size = New System.Drawing.Size(112, 17)
        Me.cVeThepX.TabIndex = 202
        Me.cVeThepX.Text = "Vẽ thép phương X"
        Me.cVeThepX.UseVisualStyleBackColor = True
        '
        'cVeThepY
        '
        Me.cVeThepY.AutoSize = True
        Me.cVeThepY.Checked = True
        Me.cVeThepY.CheckState = System.Windows.Forms.CheckState.Checked
        Me.cVeThepY.ForeColor = System.Drawing.Color.White
        Me.cVeThepY.Location = New System.Drawing.Point(16, 94)
        Me.cVeThepY.Name = "cVeThepY"
        Me.cVeThepY.Size = New System.Drawing.Size(112, 17)
        Me.cVeThepY.TabIndex = 203
        Me.cVeThepY.Text = "Vẽ thép phương Y"
        Me.cVeThepY.UseVisualStyleBackColor = True
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.RaiThepPlineXeo)
        Me.GroupBox3.Controls.Add(Me.ChonVung_VeThep)
        Me.GroupBox3.Controls.Add(Me.cVeThepX)
        Me.GroupBox3.Controls.Add(Me.cVeThepY)
        Me.GroupBox3.ForeColor = System.Drawing.Color.White
        Me.GroupBox3.Location = New System.Drawing.Point(136, 488)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(393, 131)
        Me.GroupBox3.TabIndex = 204
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "Vẽ thép theo vùng chọn"
        '
        'ChonVung_VeThep
        '
        Me.ChonVung_VeThep.BackColor = System.Drawing.Color.FromArgb(CType(CType(33, Byte), Integer), CType(CType(40, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.ChonVung_VeThep.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.ChonVung_VeThep.ForeColor = System.Drawing.Color.White
        Me.ChonVung_VeThep.ImageAlign = System.Drawing.ContentAlignment.TopCenter
        Me.ChonVung_VeThep.Location = New System.Drawing.Point(169, 57)
        Me.ChonVung_VeThep.Name = "ChonVung_VeThep"
        Me.ChonVung_VeThep.Size = New System.Drawing.Size(204, 56)
        Me.ChonVung_VeThep.TabIndex = 204
        Me.ChonVung_VeThep.Text = "Chọn Pline kín / Rectang"
        Me.ChonVung_VeThep.UseVisualStyleBackColor = False
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.ForeColor = System.Drawing.Color.Coral
        Me.Label5.Location = New System.Drawing.Point(289, 294)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(76, 13)
        Me.Label5.TabIndex = 206
        Me.Label5.Text = "- Số hiệu thép:"
        '
        'SoHieuThep
        '
        Me.SoHieuThep.Location = New System.Drawing.Point(424, 291)
        Me.SoHieuThep.Name = "SoHieuThep"
        Me.SoHieuThep.Size = New System.Drawing.Size(53, 20)
        Me.SoHieuThep.TabIndex = 205
        Me.SoHieuThep.Text = "1"
        Me.SoHieuThep.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'RaiThepPlineXeo
        '
        Me.RaiThepPlineXeo.AutoSize = True
        Me.RaiThepPlineXeo.Checked = True
        Me.RaiThepPlineXeo.CheckState = System.Windows.Forms.CheckState.Checked
        Me.RaiThepPlineXeo.ForeColor = System.Drawing.Color.White
        Me.RaiThepPlineXeo.Location = New System.Drawing.Point(18, 29)
        Me.RaiThepPlineXeo.Name = "RaiThepPlineXeo"
        Me.RaiThepPlineXeo.Size = New System.Drawing.Size(117, 17)
        Me.RaiThepPlineXeo.TabIndex = 207
        Me.RaiThepPlineXeo.Text = "Rải thép tuyến tính"
        Me.RaiThepPlineXeo.UseVisualStyleBackColor = True
        '
        'Main_san
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(59, Byte), Integer), CType(CType(68, Byte), Integer), CType(CType(83, Byte), Integer))
        Me.ClientSize = New System.Drawing.Size(545, 630)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.SoHieuThep)
        Me.Controls.Add(Me.GroupBox3)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.txtCaoText)
        Me.Controls.Add(Me.ToolStrip1)
        Me.Controls.Add(Me.cbSYS_DynProp_KhoangRai)
        Me.Controls.Add(Me.Button7)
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
        Me.Text = "sxCAD-Vẽ thống kê thép sàn | www.slabsteel.example"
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
        Me.ToolStrip1.ResumeLayout(False)
        Me.ToolStrip1.PerformLayout()
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox3.PerformLayout()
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
    Friend WithEvents Button7 As System.Windows.Forms.Button
    Friend WithEvents cbSYS_DynProp_KhoangRai As System.Windows.Forms.CheckBox
    Friend WithEvents ToolStrip1 As System.Windows.Forms.ToolStrip
    Friend WithEvents tsb_zalo As System.Windows.Forms.ToolStripLabel
    Friend WithEvents ToolStripSeparator4 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents tsb_facebook As System.Windows.Forms.ToolStripLabel
    Friend WithEvents ToolStripSeparator6 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents tsb_youtube As System.Windows.Forms.ToolStripLabel
    Friend WithEvents ToolStripSeparator3 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents tsb_web As System.Windows.Forms.ToolStripLabel
    Friend WithEvents ToolStripSeparator8 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents tsb_link_video As System.Windows.Forms.ToolStripLabel
    Friend WithEvents txtCaoText As System.Windows.Forms.TextBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents cVeThepX As System.Windows.Forms.CheckBox
    Friend WithEvents cVeThepY As System.Windows.Forms.CheckBox
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents ChonVung_VeThep As System.Windows.Forms.Button
    Friend WithEvents Label5 As Label
    Friend WithEvents SoHieuThep As TextBox
    Friend WithEvents RaiThepPlineXeo As CheckBox
End Class
