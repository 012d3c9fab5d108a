<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmBarCapacity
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmBarCapacity))
        Me.butCancel = New System.Windows.Forms.Button()
        Me.ComboBox7 = New System.Windows.Forms.ComboBox()
        Me.TextBox7 = New System.Windows.Forms.TextBox()
        Me.butDefault = New System.Windows.Forms.Button()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.ComboBox1 = New System.Windows.Forms.ComboBox()
        Me.ComboBox2 = New System.Windows.Forms.ComboBox()
        Me.ComboBox3 = New System.Windows.Forms.ComboBox()
        Me.ComboBox5 = New System.Windows.Forms.ComboBox()
        Me.ComboBox4 = New System.Windows.Forms.ComboBox()
        Me.TextBox1 = New System.Windows.Forms.TextBox()
        Me.ComboBox6 = New System.Windows.Forms.ComboBox()
        Me.TextBox2 = New System.Windows.Forms.TextBox()
        Me.TextBox6 = New System.Windows.Forms.TextBox()
        Me.TextBox3 = New System.Windows.Forms.TextBox()
        Me.TextBox4 = New System.Windows.Forms.TextBox()
        Me.TextBox5 = New System.Windows.Forms.TextBox()
        Me.butOK = New System.Windows.Forms.Button()
        Me.PictureBox1 = New System.Windows.Forms.PictureBox()
        Me.PictureBox2 = New System.Windows.Forms.PictureBox()
        Me.btnThuNho = New System.Windows.Forms.Button()
        Me.btnDong = New System.Windows.Forms.Button()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Button4 = New System.Windows.Forms.Button()
        Me.Button1 = New System.Windows.Forms.Button()
        Me.Button2 = New System.Windows.Forms.Button()
        Me.GroupBox6 = New System.Windows.Forms.GroupBox()
        Me.pic_vallaVan = New System.Windows.Forms.PictureBox()
        Me.pic_youtube = New System.Windows.Forms.PictureBox()
        Me.pic_zalo = New System.Windows.Forms.PictureBox()
        Me.Pic_facebook = New System.Windows.Forms.PictureBox()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBox2, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel1.SuspendLayout()
        Me.GroupBox6.SuspendLayout()
        CType(Me.pic_vallaVan, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.pic_youtube, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.pic_zalo, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Pic_facebook, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'butCancel
        '
        Me.butCancel.Location = New System.Drawing.Point(470, 129)
        Me.butCancel.Name = "butCancel"
        Me.butCancel.Size = New System.Drawing.Size(106, 45)
        Me.butCancel.TabIndex = 32
        Me.butCancel.Text = "Hủy bỏ"
        Me.butCancel.UseVisualStyleBackColor = True
        '
        'ComboBox7
        '
        Me.ComboBox7.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBox7.FormattingEnabled = True
        Me.ComboBox7.Location = New System.Drawing.Point(107, 462)
        Me.ComboBox7.Name = "ComboBox7"
        Me.ComboBox7.Size = New System.Drawing.Size(133, 23)
        Me.ComboBox7.TabIndex = 32
        '
        'TextBox7
        '
        Me.TextBox7.Location = New System.Drawing.Point(32, 461)
        Me.TextBox7.Name = "TextBox7"
        Me.TextBox7.Size = New System.Drawing.Size(53, 21)
        Me.TextBox7.TabIndex = 31
        Me.TextBox7.Text = "800"
        Me.TextBox7.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'butDefault
        '
        Me.butDefault.Location = New System.Drawing.Point(428, 190)
        Me.butDefault.Name = "butDefault"
        Me.butDefault.Size = New System.Drawing.Size(88, 35)
        Me.butDefault.TabIndex = 30
        Me.butDefault.Text = "Mặc định"
        Me.butDefault.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.ForeColor = System.Drawing.Color.White
        Me.Label1.Location = New System.Drawing.Point(20, 269)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(78, 15)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Bề rộng dầm"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.ForeColor = System.Drawing.Color.White
        Me.Label2.Location = New System.Drawing.Point(127, 270)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(102, 15)
        Me.Label2.TabIndex = 1
        Me.Label2.Text = "Số lượng cốt thép"
        '
        'ComboBox1
        '
        Me.ComboBox1.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBox1.FormattingEnabled = True
        Me.ComboBox1.Location = New System.Drawing.Point(107, 288)
        Me.ComboBox1.Name = "ComboBox1"
        Me.ComboBox1.Size = New System.Drawing.Size(133, 23)
        Me.ComboBox1.TabIndex = 3
        '
        'ComboBox2
        '
        Me.ComboBox2.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBox2.FormattingEnabled = True
        Me.ComboBox2.Location = New System.Drawing.Point(107, 317)
        Me.ComboBox2.Name = "ComboBox2"
        Me.ComboBox2.Size = New System.Drawing.Size(133, 23)
        Me.ComboBox2.TabIndex = 5
        '
        'ComboBox3
        '
        Me.ComboBox3.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBox3.FormattingEnabled = True
        Me.ComboBox3.Location = New System.Drawing.Point(107, 346)
        Me.ComboBox3.Name = "ComboBox3"
        Me.ComboBox3.Size = New System.Drawing.Size(133, 23)
        Me.ComboBox3.TabIndex = 7
        '
        'ComboBox5
        '
        Me.ComboBox5.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBox5.FormattingEnabled = True
        Me.ComboBox5.Location = New System.Drawing.Point(107, 404)
        Me.ComboBox5.Name = "ComboBox5"
        Me.ComboBox5.Size = New System.Drawing.Size(133, 23)
        Me.ComboBox5.TabIndex = 9
        '
        'ComboBox4
        '
        Me.ComboBox4.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBox4.FormattingEnabled = True
        Me.ComboBox4.Location = New System.Drawing.Point(107, 375)
        Me.ComboBox4.Name = "ComboBox4"
        Me.ComboBox4.Size = New System.Drawing.Size(133, 23)
        Me.ComboBox4.TabIndex = 11
        '
        'TextBox1
        '
        Me.TextBox1.Location = New System.Drawing.Point(32, 293)
        Me.TextBox1.Name = "TextBox1"
        Me.TextBox1.Size = New System.Drawing.Size(53, 21)
        Me.TextBox1.TabIndex = 14
        Me.TextBox1.Text = "220"
        Me.TextBox1.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'ComboBox6
        '
        Me.ComboBox6.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBox6.FormattingEnabled = True
        Me.ComboBox6.Location = New System.Drawing.Point(107, 433)
        Me.ComboBox6.Name = "ComboBox6"
        Me.ComboBox6.Size = New System.Drawing.Size(133, 23)
        Me.ComboBox6.TabIndex = 20
        '
        'TextBox2
        '
        Me.TextBox2.Location = New System.Drawing.Point(32, 321)
        Me.TextBox2.Name = "TextBox2"
        Me.TextBox2.Size = New System.Drawing.Size(53, 21)
        Me.TextBox2.TabIndex = 15
        Me.TextBox2.Text = "300"
        Me.TextBox2.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'TextBox6
        '
        Me.TextBox6.Location = New System.Drawing.Point(32, 433)
        Me.TextBox6.Name = "TextBox6"
        Me.TextBox6.Size = New System.Drawing.Size(53, 21)
        Me.TextBox6.TabIndex = 19
        Me.TextBox6.Text = "750"
        Me.TextBox6.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'TextBox3
        '
        Me.TextBox3.Location = New System.Drawing.Point(32, 349)
        Me.TextBox3.Name = "TextBox3"
        Me.TextBox3.Size = New System.Drawing.Size(53, 21)
        Me.TextBox3.TabIndex = 16
        Me.TextBox3.Text = "350"
        Me.TextBox3.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'TextBox4
        '
        Me.TextBox4.Location = New System.Drawing.Point(32, 377)
        Me.TextBox4.Name = "TextBox4"
        Me.TextBox4.Size = New System.Drawing.Size(53, 21)
        Me.TextBox4.TabIndex = 18
        Me.TextBox4.Text = "400"
        Me.TextBox4.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'TextBox5
        '
        Me.TextBox5.Location = New System.Drawing.Point(32, 405)
        Me.TextBox5.Name = "TextBox5"
        Me.TextBox5.Size = New System.Drawing.Size(53, 21)
        Me.TextBox5.TabIndex = 17
        Me.TextBox5.Text = "500"
        Me.TextBox5.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'butOK
        '
        Me.butOK.Location = New System.Drawing.Point(358, 129)
        Me.butOK.Name = "butOK"
        Me.butOK.Size = New System.Drawing.Size(106, 45)
        Me.butOK.TabIndex = 30
        Me.butOK.Text = "Đồng ý"
        Me.butOK.UseVisualStyleBackColor = True
        '
        'PictureBox1
        '
        Me.PictureBox1.Image = My.Resources.Resources.Bar_Capacity
        Me.PictureBox1.Location = New System.Drawing.Point(304, 129)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(160, 62)
        Me.PictureBox1.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.PictureBox1.TabIndex = 33
        Me.PictureBox1.TabStop = False
        '
        'PictureBox2
        '
        Me.PictureBox2.Image = My.Resources.Resources._2
        Me.PictureBox2.Location = New System.Drawing.Point(1, 35)
        Me.PictureBox2.Name = "PictureBox2"
        Me.PictureBox2.Size = New System.Drawing.Size(734, 230)
        Me.PictureBox2.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.PictureBox2.TabIndex = 34
        Me.PictureBox2.TabStop = False
        '
        'btnThuNho
        '
        Me.btnThuNho.BackColor = System.Drawing.Color.DarkGreen
        Me.btnThuNho.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnThuNho.ForeColor = System.Drawing.Color.Olive
        Me.btnThuNho.Location = New System.Drawing.Point(664, 3)
        Me.btnThuNho.Name = "btnThuNho"
        Me.btnThuNho.Size = New System.Drawing.Size(30, 25)
        Me.btnThuNho.TabIndex = 38
        Me.btnThuNho.Text = "-"
        Me.btnThuNho.UseVisualStyleBackColor = False
        '
        'btnDong
        '
        Me.btnDong.BackColor = System.Drawing.Color.Maroon
        Me.btnDong.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnDong.ForeColor = System.Drawing.Color.Olive
        Me.btnDong.Location = New System.Drawing.Point(699, 3)
        Me.btnDong.Name = "btnDong"
        Me.btnDong.Size = New System.Drawing.Size(30, 25)
        Me.btnDong.TabIndex = 37
        Me.btnDong.Text = "x"
        Me.btnDong.UseVisualStyleBackColor = False
        '
        'Panel1
        '
        Me.Panel1.BackColor = System.Drawing.Color.FromArgb(CType(CType(33, Byte), Integer), CType(CType(40, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.Panel1.Controls.Add(Me.Label3)
        Me.Panel1.Controls.Add(Me.btnThuNho)
        Me.Panel1.Controls.Add(Me.btnDong)
        Me.Panel1.Location = New System.Drawing.Point(2, 3)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(733, 30)
        Me.Panel1.TabIndex = 52
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.ForeColor = System.Drawing.Color.Transparent
        Me.Label3.Location = New System.Drawing.Point(4, 7)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(295, 15)
        Me.Label3.TabIndex = 39
        Me.Label3.Text = "vallaVan-Bố trí thép mặt cắt dầm | www.beamtools.example"
        '
        'Button4
        '
        Me.Button4.BackColor = System.Drawing.Color.FromArgb(CType(CType(33, Byte), Integer), CType(CType(40, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.Button4.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Button4.ForeColor = System.Drawing.Color.White
        Me.Button4.Image = My.Resources.Resources.Apply35
        Me.Button4.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.Button4.Location = New System.Drawing.Point(279, 300)
        Me.Button4.Name = "Button4"
        Me.Button4.Size = New System.Drawing.Size(105, 45)
        Me.Button4.TabIndex = 58
        Me.Button4.Text = "Áp dụng"
        Me.Button4.UseVisualStyleBackColor = False
        '
        'Button1
        '
        Me.Button1.BackColor = System.Drawing.Color.FromArgb(CType(CType(33, Byte), Integer), CType(CType(40, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.Button1.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Button1.ForeColor = System.Drawing.Color.White
        Me.Button1.Image = My.Resources.Resources.close
        Me.Button1.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.Button1.Location = New System.Drawing.Point(279, 360)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(105, 45)
        Me.Button1.TabIndex = 59
        Me.Button1.Text = "Đóng"
        Me.Button1.UseVisualStyleBackColor = False
        '
        'Button2
        '
        Me.Button2.BackColor = System.Drawing.Color.FromArgb(CType(CType(33, Byte), Integer), CType(CType(40, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.Button2.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Button2.ForeColor = System.Drawing.Color.White
        Me.Button2.Image = My.Resources.Resources._default
        Me.Button2.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.Button2.Location = New System.Drawing.Point(279, 420)
        Me.Button2.Name = "Button2"
        Me.Button2.Size = New System.Drawing.Size(105, 45)
        Me.Button2.TabIndex = 60
        Me.Button2.Text = "Mặc định"
        Me.Button2.UseVisualStyleBackColor = False
        '
        'GroupBox6
        '
        Me.GroupBox6.Controls.Add(Me.pic_vallaVan)
        Me.GroupBox6.Controls.Add(Me.pic_youtube)
        Me.GroupBox6.Controls.Add(Me.pic_zalo)
        Me.GroupBox6.Controls.Add(Me.Pic_facebook)
        Me.GroupBox6.ForeColor = System.Drawing.Color.White
        Me.GroupBox6.Location = New System.Drawing.Point(552, 288)
        Me.GroupBox6.Margin = New System.Windows.Forms.Padding(2)
        Me.GroupBox6.Name = "GroupBox6"
        Me.GroupBox6.Padding = New System.Windows.Forms.Padding(2)
        Me.GroupBox6.Size = New System.Drawing.Size(183, 197)
        Me.GroupBox6.TabIndex = 114
        Me.GroupBox6.TabStop = False
        Me.GroupBox6.Text = "Kết nối với vallaVan"
        '
        'pic_vallaVan
        '
        Me.pic_vallaVan.Image = CType(resources.GetObject("pic_vallaVan.Image"), System.Drawing.Image)
        Me.pic_vallaVan.Location = New System.Drawing.Point(29, 33)
        Me.pic_vallaVan.Margin = New System.Windows.Forms.Padding(2)
        Me.pic_vallaVan.Name = "pic_vallaVan"
        Me.pic_vallaVan.Size = New System.Drawing.Size(50, 50)
        Me.pic_vallaVan.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.pic_vallaVan.TabIndex = 97
        Me.pic_vallaVan.TabStop = False
        '
        'pic_youtube
        '
        Me.pic_youtube.Image = CType(resources.GetObject("pic_youtube.Image"), System.Drawing.Image)
        Me.pic_youtube.Location = New System.Drawing.Point(103, 118)
        Me.pic_youtube.Margin = New System.Windows.Forms.Padding(2)
        Me.pic_youtube.Name = "pic_youtube"
        Me.pic_youtube.Size = New System.Drawing.Size(50, 50)
        Me.pic_youtube.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.pic_youtube.TabIndex = 96
        Me.pic_youtube.TabStop = False
        '
        'pic_zalo
        '
        Me.pic_zalo.Image = CType(resources.GetObject("pic_zalo.Image"), System.Drawing.Image)
        Me.pic_zalo.Location = New System.Drawing.Point(103, 33)
        Me.pic_zalo.Margin = New System.Windows.Forms.Padding(2)
        Me.pic_zalo.Name = "pic_zalo"
        Me.pic_zalo.Size = New System.Drawing.Size(50, 50)
        Me.pic_zalo.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.pic_zalo.TabIndex = 98
        Me.pic_zalo.TabStop = False
        '
        'Pic_facebook
        '
        Me.Pic_facebook.Image = CType(resources.GetObject("Pic_facebook.Image"), System.Drawing.Image)
        Me.Pic_facebook.Location = New System.Drawing.Point(29, 118)
        Me.Pic_facebook.Margin = New System.Windows.Forms.Padding(2)
        Me.Pic_facebook.Name = "Pic_facebook"
        Me.Pic_facebook.Size = New System.Drawing.Size(50, 50)
        Me.Pic_facebook.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.Pic_facebook.TabIndex = 95
        Me.Pic_facebook.TabStop = False
        '
        'frmBarCapacity
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.AutoSize = True
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(59, Byte), Integer), CType(CType(68, Byte), Integer), CType(CType(83, Byte), Integer))
        Me.ClientSize = New System.Drawing.Size(739, 495)
        Me.ControlBox = False
        Me.Controls.Add(Me.GroupBox6)
        Me.Controls.Add(Me.Button2)
        Me.Controls.Add(Me.Button1)
        Me.Controls.Add(Me.Button4)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.ComboBox7)
        Me.Controls.Add(Me.PictureBox2)
        Me.Controls.Add(Me.TextBox7)
        Me.Controls.Add(Me.butCancel)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.butDefault)
        Me.Controls.Add(Me.ComboBox1)
        Me.Controls.Add(Me.ComboBox2)
        Me.Controls.Add(Me.butOK)
        Me.Controls.Add(Me.ComboBox3)
        Me.Controls.Add(Me.PictureBox1)
        Me.Controls.Add(Me.ComboBox5)
        Me.Controls.Add(Me.TextBox5)
        Me.Controls.Add(Me.ComboBox4)
        Me.Controls.Add(Me.TextBox4)
        Me.Controls.Add(Me.TextBox1)
        Me.Controls.Add(Me.TextBox3)
        Me.Controls.Add(Me.ComboBox6)
        Me.Controls.Add(Me.TextBox6)
        Me.Controls.Add(Me.TextBox2)
        Me.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "frmBarCapacity"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Thiet lap so luong cot thep"
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBox2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        Me.GroupBox6.ResumeLayout(False)
        CType(Me.pic_vallaVan, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.pic_youtube, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.pic_zalo, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Pic_facebook, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents butCancel As Button
    Friend WithEvents butDefault As Button
    Friend WithEvents Label1 As Label
    Friend WithEvents Label2 As Label
    Friend WithEvents ComboBox1 As ComboBox
    Friend WithEvents ComboBox2 As ComboBox
    Friend WithEvents ComboBox3 As ComboBox
    Friend WithEvents ComboBox5 As ComboBox
    Friend WithEvents ComboBox4 As ComboBox
    Friend WithEvents TextBox1 As TextBox
    Friend WithEvents ComboBox6 As ComboBox
    Friend WithEvents TextBox2 As TextBox
    Friend WithEvents TextBox6 As TextBox
    Friend WithEvents TextBox3 As TextBox
    Friend WithEvents TextBox4 As TextBox
    Friend WithEvents TextBox5 As TextBox
    Friend WithEvents butOK As Button
    Friend WithEvents ComboBox7 As ComboBox
    Friend WithEvents TextBox7 As TextBox
    Friend WithEvents PictureBox1 As PictureBox
    Friend WithEvents PictureBox2 As PictureBox
    Friend WithEvents btnThuNho As Button
    Friend WithEvents btnDong As Button
    Friend WithEvents Panel1 As Panel
    Friend WithEvents Label3 As Label
    Friend WithEvents Button4 As Button
    Friend WithEvents Button1 As Button
    Friend WithEvents Button2 As Button
    Friend WithEvents GroupBox6 As GroupBox
    Friend WithEvents pic_vallaVan As PictureBox
    Friend WithEvents pic_youtube As PictureBox
    Friend WithEvents pic_zalo As PictureBox
    Friend WithEvents Pic_facebook As PictureBox
End Class
