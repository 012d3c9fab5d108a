<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ctrMain
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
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
        Me.Panel2 = New System.Windows.Forms.Panel()
        Me.txtCaoText = New System.Windows.Forms.TextBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.txtTyLeBanVe = New System.Windows.Forms.TextBox()
        Me.Button1 = New System.Windows.Forms.Button()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Button10 = New System.Windows.Forms.Button()
        Me.Button8 = New System.Windows.Forms.Button()
        Me.Button5 = New System.Windows.Forms.Button()
        Me.Button6 = New System.Windows.Forms.Button()
        Me.Button4 = New System.Windows.Forms.Button()
        Me.Button3 = New System.Windows.Forms.Button()
        Me.picBarType = New System.Windows.Forms.PictureBox()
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
        Me.Panel2.SuspendLayout()
        CType(Me.picBarType, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.grpProperties.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.SuspendLayout()
        '
        'Panel2
        '
        Me.Panel2.BackColor = System.Drawing.Color.FromArgb(CType(CType(59, Byte), Integer), CType(CType(68, Byte), Integer), CType(CType(83, Byte), Integer))
        Me.Panel2.Controls.Add(Me.txtCaoText)
        Me.Panel2.Controls.Add(Me.Label4)
        Me.Panel2.Controls.Add(Me.txtTyLeBanVe)
        Me.Panel2.Controls.Add(Me.Button1)
        Me.Panel2.Controls.Add(Me.Label1)
        Me.Panel2.Controls.Add(Me.Button10)
        Me.Panel2.Controls.Add(Me.Button8)
        Me.Panel2.Controls.Add(Me.Button5)
        Me.Panel2.Controls.Add(Me.Button6)
        Me.Panel2.Controls.Add(Me.Button4)
        Me.Panel2.Controls.Add(Me.Button3)
        Me.Panel2.Controls.Add(Me.picBarType)
        Me.Panel2.Controls.Add(Me.lblL3)
        Me.Panel2.Controls.Add(Me.txtBar_Fi)
        Me.Panel2.Controls.Add(Me.txtBar_A)
        Me.Panel2.Controls.Add(Me.txtL3)
        Me.Panel2.Controls.Add(Me.Label2)
        Me.Panel2.Controls.Add(Me.lblL1)
        Me.Panel2.Controls.Add(Me.Label3)
        Me.Panel2.Controls.Add(Me.txtL1)
        Me.Panel2.Controls.Add(Me.grpProperties)
        Me.Panel2.ForeColor = System.Drawing.Color.White
        Me.Panel2.Location = New System.Drawing.Point(0, 0)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(315, 520)
        Me.Panel2.TabIndex = 65
        '
        'txtCaoText
        '
        Me.txtCaoText.Location = New System.Drawing.Point(163, 219)
        Me.txtCaoText.Name = "txtCaoText"
        Me.txtCaoText.Size = New System.Drawing.Size(53, 20)
        Me.txtCaoText.TabIndex = 75
        Me.txtCaoText.Text = "150"
        Me.txtCaoText.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(20, 223)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(85, 13)
        Me.Label4.TabIndex = 76
        Me.Label4.Text = "- Chiều cao Text"
        '
        'txtTyLeBanVe
        '
        Me.txtTyLeBanVe.Location = New System.Drawing.Point(163, 190)
        Me.txtTyLeBanVe.Name = "txtTyLeBanVe"
        Me.txtTyLeBanVe.Size = New System.Drawing.Size(53, 20)
        Me.txtTyLeBanVe.TabIndex = 6
        Me.txtTyLeBanVe.Text = "1"
        Me.txtTyLeBanVe.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Button1
        '
        Me.Button1.BackColor = System.Drawing.Color.DarkGreen
        Me.Button1.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Button1.ForeColor = System.Drawing.Color.White
        Me.Button1.Location = New System.Drawing.Point(15, 371)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(88, 25)
        Me.Button1.TabIndex = 74
        Me.Button1.Text = "Cài đặt"
        Me.Button1.UseVisualStyleBackColor = False
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(20, 194)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(75, 13)
        Me.Label1.TabIndex = 6
        Me.Label1.Text = "- Tỷ lệ bản vẽ:"
        '
        'Button10
        '
        Me.Button10.BackColor = System.Drawing.Color.DarkGreen
        Me.Button10.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Button10.ForeColor = System.Drawing.Color.White
        Me.Button10.Image = My.Resources.Resources.MMU_201_0EB4016x161
        Me.Button10.ImageAlign = System.Drawing.ContentAlignment.TopCenter
        Me.Button10.Location = New System.Drawing.Point(128, 411)
        Me.Button10.Name = "Button10"
        Me.Button10.Size = New System.Drawing.Size(88, 56)
        Me.Button10.TabIndex = 73
        Me.Button10.Text = "Vẽ thép"
        Me.Button10.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.Button10.UseVisualStyleBackColor = False
        '
        'Button8
        '
        Me.Button8.BackColor = System.Drawing.Color.DarkGreen
        Me.Button8.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Button8.ForeColor = System.Drawing.Color.White
        Me.Button8.Location = New System.Drawing.Point(149, 427)
        Me.Button8.Name = "Button8"
        Me.Button8.Size = New System.Drawing.Size(55, 25)
        Me.Button8.TabIndex = 69
        Me.Button8.Text = "Thép cấu tạo"
        Me.Button8.UseVisualStyleBackColor = False
        '
        'Button5
        '
        Me.Button5.BackColor = System.Drawing.Color.DarkGreen
        Me.Button5.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Button5.ForeColor = System.Drawing.Color.White
        Me.Button5.Location = New System.Drawing.Point(149, 427)
        Me.Button5.Name = "Button5"
        Me.Button5.Size = New System.Drawing.Size(53, 25)
        Me.Button5.TabIndex = 68
        Me.Button5.Text = "Sửa thép"
        Me.Button5.UseVisualStyleBackColor = False
        '
        'Button6
        '
        Me.Button6.BackColor = System.Drawing.Color.DarkGreen
        Me.Button6.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Button6.ForeColor = System.Drawing.Color.White
        Me.Button6.Location = New System.Drawing.Point(155, 427)
        Me.Button6.Name = "Button6"
        Me.Button6.Size = New System.Drawing.Size(47, 25)
        Me.Button6.TabIndex = 67
        Me.Button6.Text = "Căn lề chữ"
        Me.Button6.UseVisualStyleBackColor = False
        '
        'Button4
        '
        Me.Button4.BackColor = System.Drawing.Color.DarkGreen
        Me.Button4.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Button4.ForeColor = System.Drawing.Color.White
        Me.Button4.Image = My.Resources.Resources.ID_ACETXDLIST16x161
        Me.Button4.Location = New System.Drawing.Point(15, 411)
        Me.Button4.Name = "Button4"
        Me.Button4.Size = New System.Drawing.Size(88, 56)
        Me.Button4.TabIndex = 66
        Me.Button4.Text = "Thống kê thép"
        Me.Button4.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.Button4.UseVisualStyleBackColor = False
        '
        'Button3
        '
        Me.Button3.BackColor = System.Drawing.Color.DarkGreen
        Me.Button3.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Button3.ForeColor = System.Drawing.Color.White
        Me.Button3.Location = New System.Drawing.Point(128, 371)
        Me.Button3.Name = "Button3"
        Me.Button3.Size = New System.Drawing.Size(88, 25)
        Me.Button3.TabIndex = 65
        Me.Button3.Text = "Vẽ mặt cắt"
        Me.Button3.UseVisualStyleBackColor = False
        '
        'picBarType
        '
        Me.picBarType.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.picBarType.Image = My.Resources.Resources.Thep_Duoi_Moc
        Me.picBarType.Location = New System.Drawing.Point(15, 12)
        Me.picBarType.Name = "picBarType"
        Me.picBarType.Size = New System.Drawing.Size(202, 156)
        Me.picBarType.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.picBarType.TabIndex = 17
        Me.picBarType.TabStop = False
        '
        'lblL3
        '
        Me.lblL3.AutoSize = True
        Me.lblL3.ForeColor = System.Drawing.Color.White
        Me.lblL3.Location = New System.Drawing.Point(18, 335)
        Me.lblL3.Name = "lblL3"
        Me.lblL3.Size = New System.Drawing.Size(105, 13)
        Me.lblL3.TabIndex = 16
        Me.lblL3.Text = "- Móc thép bên phải:"
        Me.lblL3.Visible = False
        '
        'txtBar_Fi
        '
        Me.txtBar_Fi.Location = New System.Drawing.Point(163, 247)
        Me.txtBar_Fi.Name = "txtBar_Fi"
        Me.txtBar_Fi.Size = New System.Drawing.Size(53, 20)
        Me.txtBar_Fi.TabIndex = 18
        Me.txtBar_Fi.Text = "8"
        Me.txtBar_Fi.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'txtBar_A
        '
        Me.txtBar_A.Location = New System.Drawing.Point(163, 275)
        Me.txtBar_A.Name = "txtBar_A"
        Me.txtBar_A.Size = New System.Drawing.Size(53, 20)
        Me.txtBar_A.TabIndex = 7
        Me.txtBar_A.Text = "150"
        Me.txtBar_A.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'txtL3
        '
        Me.txtL3.Location = New System.Drawing.Point(163, 331)
        Me.txtL3.Name = "txtL3"
        Me.txtL3.Size = New System.Drawing.Size(53, 20)
        Me.txtL3.TabIndex = 15
        Me.txtL3.Text = "70"
        Me.txtL3.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.txtL3.Visible = False
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.ForeColor = System.Drawing.Color.White
        Me.Label2.Location = New System.Drawing.Point(18, 251)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(97, 13)
        Me.Label2.TabIndex = 0
        Me.Label2.Text = "- Đường kính thép:"
        '
        'lblL1
        '
        Me.lblL1.AutoSize = True
        Me.lblL1.ForeColor = System.Drawing.Color.White
        Me.lblL1.Location = New System.Drawing.Point(18, 307)
        Me.lblL1.Name = "lblL1"
        Me.lblL1.Size = New System.Drawing.Size(99, 13)
        Me.lblL1.TabIndex = 14
        Me.lblL1.Text = "- Móc thép bên trái:"
        Me.lblL1.Visible = False
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.ForeColor = System.Drawing.Color.White
        Me.Label3.Location = New System.Drawing.Point(18, 279)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(118, 13)
        Me.Label3.TabIndex = 8
        Me.Label3.Text = "- Khoảng cách rải thép:"
        '
        'txtL1
        '
        Me.txtL1.Location = New System.Drawing.Point(163, 303)
        Me.txtL1.Name = "txtL1"
        Me.txtL1.Size = New System.Drawing.Size(53, 20)
        Me.txtL1.TabIndex = 13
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
        Me.grpProperties.Location = New System.Drawing.Point(524, 75)
        Me.grpProperties.Name = "grpProperties"
        Me.grpProperties.Size = New System.Drawing.Size(85, 25)
        Me.grpProperties.TabIndex = 10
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
        'ctrMain
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.Controls.Add(Me.Panel2)
        Me.Name = "ctrMain"
        Me.Size = New System.Drawing.Size(315, 562)
        Me.Panel2.ResumeLayout(False)
        Me.Panel2.PerformLayout()
        CType(Me.picBarType, System.ComponentModel.ISupportInitialize).EndInit()
        Me.grpProperties.ResumeLayout(False)
        Me.grpProperties.PerformLayout()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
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
    Friend WithEvents txtTyLeBanVe As System.Windows.Forms.TextBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents optPhuongKhac As System.Windows.Forms.RadioButton
    Friend WithEvents optPhuongX As System.Windows.Forms.RadioButton
    Friend WithEvents optPhuongY As System.Windows.Forms.RadioButton
    Friend WithEvents lblL As System.Windows.Forms.Label
    Friend WithEvents Button8 As System.Windows.Forms.Button
    Friend WithEvents Button5 As System.Windows.Forms.Button
    Friend WithEvents Button6 As System.Windows.Forms.Button
    Friend WithEvents Button4 As System.Windows.Forms.Button
    Friend WithEvents Button3 As System.Windows.Forms.Button
    Friend WithEvents Button10 As System.Windows.Forms.Button
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents txtCaoText As System.Windows.Forms.TextBox
    Friend WithEvents Label4 As System.Windows.Forms.Label

End Class
