<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Dang_ky_thong_tin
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
        Me.txtPhone = New System.Windows.Forms.TextBox()
        Me.txtEmail = New System.Windows.Forms.TextBox()
        Me.txtFullName = New System.Windows.Forms.TextBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Button7 = New System.Windows.Forms.Button()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.GroupBox6 = New System.Windows.Forms.GroupBox()
        Me.pic_vallaVan = New System.Windows.Forms.PictureBox()
        Me.pic_youtube = New System.Windows.Forms.PictureBox()
        Me.pic_zalo = New System.Windows.Forms.PictureBox()
        Me.Pic_facebook = New System.Windows.Forms.PictureBox()
        Me.GroupBox6.SuspendLayout()
        CType(Me.pic_vallaVan, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.pic_youtube, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.pic_zalo, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Pic_facebook, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'txtPhone
        '
        Me.txtPhone.Location = New System.Drawing.Point(141, 141)
        Me.txtPhone.Margin = New System.Windows.Forms.Padding(4)
        Me.txtPhone.Name = "txtPhone"
        Me.txtPhone.Size = New System.Drawing.Size(464, 27)
        Me.txtPhone.TabIndex = 15
        '
        'txtEmail
        '
        Me.txtEmail.Location = New System.Drawing.Point(141, 85)
        Me.txtEmail.Margin = New System.Windows.Forms.Padding(4)
        Me.txtEmail.Name = "txtEmail"
        Me.txtEmail.Size = New System.Drawing.Size(464, 27)
        Me.txtEmail.TabIndex = 13
        '
        'txtFullName
        '
        Me.txtFullName.Location = New System.Drawing.Point(141, 29)
        Me.txtFullName.Margin = New System.Windows.Forms.Padding(4)
        Me.txtFullName.Name = "txtFullName"
        Me.txtFullName.Size = New System.Drawing.Size(464, 27)
        Me.txtFullName.TabIndex = 11
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.ForeColor = System.Drawing.Color.White
        Me.Label3.Location = New System.Drawing.Point(28, 141)
        Me.Label3.Margin = New System.Windows.Forms.Padding(5, 0, 5, 0)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(97, 20)
        Me.Label3.TabIndex = 16
        Me.Label3.Text = "Phone/Zalo:"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.ForeColor = System.Drawing.Color.White
        Me.Label2.Location = New System.Drawing.Point(28, 89)
        Me.Label2.Margin = New System.Windows.Forms.Padding(5, 0, 5, 0)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(56, 20)
        Me.Label2.TabIndex = 14
        Me.Label2.Text = "Email:"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.ForeColor = System.Drawing.Color.White
        Me.Label1.Location = New System.Drawing.Point(28, 32)
        Me.Label1.Margin = New System.Windows.Forms.Padding(5, 0, 5, 0)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(42, 20)
        Me.Label1.TabIndex = 12
        Me.Label1.Text = "Tên:"
        '
        'Button7
        '
        Me.Button7.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Button7.ForeColor = System.Drawing.Color.White
        Me.Button7.Image = My.Resources.Resources.Autocad35
        Me.Button7.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.Button7.Location = New System.Drawing.Point(414, 197)
        Me.Button7.Margin = New System.Windows.Forms.Padding(4)
        Me.Button7.Name = "Button7"
        Me.Button7.Size = New System.Drawing.Size(191, 54)
        Me.Button7.TabIndex = 121
        Me.Button7.Text = "Đăng ký dùng thử"
        Me.Button7.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.Button7.UseVisualStyleBackColor = True
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label5.ForeColor = System.Drawing.Color.White
        Me.Label5.Location = New System.Drawing.Point(28, 276)
        Me.Label5.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(191, 20)
        Me.Label5.TabIndex = 124
        Me.Label5.Text = "Website: cadtools.example"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label4.ForeColor = System.Drawing.Color.White
        Me.Label4.Location = New System.Drawing.Point(28, 252)
        Me.Label4.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(204, 20)
        Me.Label4.TabIndex = 123
        Me.Label4.Text = "Zalo/mobile: 0900 000 000"
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label6.ForeColor = System.Drawing.Color.White
        Me.Label6.Location = New System.Drawing.Point(28, 228)
        Me.Label6.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(265, 20)
        Me.Label6.TabIndex = 122
        Me.Label6.Text = "Email: contact@cadtools.example"
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.2!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label7.ForeColor = System.Drawing.Color.White
        Me.Label7.Location = New System.Drawing.Point(28, 197)
        Me.Label7.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(211, 20)
        Me.Label7.TabIndex = 125
        Me.Label7.Text = "Liên hệ để dùng bản full"
        '
        'GroupBox6
        '
        Me.GroupBox6.Controls.Add(Me.pic_vallaVan)
        Me.GroupBox6.Controls.Add(Me.pic_youtube)
        Me.GroupBox6.Controls.Add(Me.pic_zalo)
        Me.GroupBox6.Controls.Add(Me.Pic_facebook)
        Me.GroupBox6.ForeColor = System.Drawing.Color.White
        Me.GroupBox6.Location = New System.Drawing.Point(628, 19)
        Me.GroupBox6.Name = "GroupBox6"
        Me.GroupBox6.Size = New System.Drawing.Size(235, 285)
        Me.GroupBox6.TabIndex = 126
        Me.GroupBox6.TabStop = False
        Me.GroupBox6.Text = "Kết nối với vallaVan qua các kênh"
        '
        'pic_vallaVan
        '
        Me.pic_vallaVan.Image = My.Resources.Resources.Logo2
        Me.pic_vallaVan.Location = New System.Drawing.Point(12, 38)
        Me.pic_vallaVan.Name = "pic_vallaVan"
        Me.pic_vallaVan.Size = New System.Drawing.Size(100, 100)
        Me.pic_vallaVan.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.pic_vallaVan.TabIndex = 97
        Me.pic_vallaVan.TabStop = False
        '
        'pic_youtube
        '
        Me.pic_youtube.Image = My.Resources.Resources.youtube1
        Me.pic_youtube.Location = New System.Drawing.Point(123, 160)
        Me.pic_youtube.Name = "pic_youtube"
        Me.pic_youtube.Size = New System.Drawing.Size(100, 100)
        Me.pic_youtube.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.pic_youtube.TabIndex = 96
        Me.pic_youtube.TabStop = False
        '
        'pic_zalo
        '
        Me.pic_zalo.Image = My.Resources.Resources._65d9beda2498cdc69489
        Me.pic_zalo.Location = New System.Drawing.Point(123, 36)
        Me.pic_zalo.Name = "pic_zalo"
        Me.pic_zalo.Size = New System.Drawing.Size(100, 100)
        Me.pic_zalo.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.pic_zalo.TabIndex = 98
        Me.pic_zalo.TabStop = False
        '
        'Pic_facebook
        '
        Me.Pic_facebook.Image = My.Resources.Resources.Facebook_Logo__2019_
        Me.Pic_facebook.Location = New System.Drawing.Point(12, 160)
        Me.Pic_facebook.Name = "Pic_facebook"
        Me.Pic_facebook.Size = New System.Drawing.Size(100, 100)
        Me.Pic_facebook.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.Pic_facebook.TabIndex = 95
        Me.Pic_facebook.TabStop = False
        '
        'Dang_ky_thong_tin
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(10.0!, 20.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.ClientSize = New System.Drawing.Size(879, 319)
        Me.Controls.Add(Me.GroupBox6)
        Me.Controls.Add(Me.Label7)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.Button7)
        Me.Controls.Add(Me.txtPhone)
        Me.Controls.Add(Me.txtEmail)
        Me.Controls.Add(Me.txtFullName)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.2!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Margin = New System.Windows.Forms.Padding(4)
        Me.MaximizeBox = False
        Me.Name = "Dang_ky_thong_tin"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Đăng ký thông tin dùng thử vallaVan"
        Me.GroupBox6.ResumeLayout(False)
        CType(Me.pic_vallaVan, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.pic_youtube, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.pic_zalo, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Pic_facebook, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents txtPhone As System.Windows.Forms.TextBox
    Friend WithEvents txtEmail As System.Windows.Forms.TextBox
    Friend WithEvents txtFullName As System.Windows.Forms.TextBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Button7 As System.Windows.Forms.Button
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents GroupBox6 As System.Windows.Forms.GroupBox
    Friend WithEvents pic_vallaVan As System.Windows.Forms.PictureBox
    Friend WithEvents pic_youtube As System.Windows.Forms.PictureBox
    Friend WithEvents pic_zalo As System.Windows.Forms.PictureBox
    Friend WithEvents Pic_facebook As System.Windows.Forms.PictureBox
End Class
