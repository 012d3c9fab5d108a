<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class Active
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Active))
        Me.Label1 = New System.Windows.Forms.Label()
        Me.txtMaLayTrenWeb = New System.Windows.Forms.TextBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Button2 = New System.Windows.Forms.Button()
        Me.txtMa_Su_Dung = New System.Windows.Forms.TextBox()
        Me.Button3 = New System.Windows.Forms.Button()
        Me.Button6 = New System.Windows.Forms.Button()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.GroupBox6 = New System.Windows.Forms.GroupBox()
        Me.pic_sxCAD = New System.Windows.Forms.PictureBox()
        Me.pic_youtube = New System.Windows.Forms.PictureBox()
        Me.pic_zalo = New System.Windows.Forms.PictureBox()
        Me.Pic_facebook = New System.Windows.Forms.PictureBox()
        Me.GroupBox6.SuspendLayout()
        CType(Me.pic_sxCAD, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.pic_youtube, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.pic_zalo, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Pic_facebook, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.ForeColor = System.Drawing.Color.White
        Me.Label1.Location = New System.Drawing.Point(13, 85)
        Me.Label1.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(175, 16)
        Me.Label1.TabIndex = 2
        Me.Label1.Text = "Nhập mã sử dụng được cấp:"
        '
        'txtMaLayTrenWeb
        '
        Me.txtMaLayTrenWeb.Location = New System.Drawing.Point(4, 352)
        Me.txtMaLayTrenWeb.Margin = New System.Windows.Forms.Padding(4)
        Me.txtMaLayTrenWeb.Multiline = True
        Me.txtMaLayTrenWeb.Name = "txtMaLayTrenWeb"
        Me.txtMaLayTrenWeb.Size = New System.Drawing.Size(479, 84)
        Me.txtMaLayTrenWeb.TabIndex = 3
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(1, 332)
        Me.Label2.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(400, 16)
        Me.Label2.TabIndex = 4
        Me.Label2.Text = "Các mã trên File key.txt đã được cấp khi thành viên mua phần mềm"
        '
        'Button2
        '
        Me.Button2.Location = New System.Drawing.Point(395, 367)
        Me.Button2.Margin = New System.Windows.Forms.Padding(4)
        Me.Button2.Name = "Button2"
        Me.Button2.Size = New System.Drawing.Size(100, 28)
        Me.Button2.TabIndex = 6
        Me.Button2.Text = "Đọc"
        Me.Button2.UseVisualStyleBackColor = True
        '
        'txtMa_Su_Dung
        '
        Me.txtMa_Su_Dung.Font = New System.Drawing.Font("Microsoft Sans Serif", 18.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtMa_Su_Dung.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.txtMa_Su_Dung.Location = New System.Drawing.Point(16, 123)
        Me.txtMa_Su_Dung.Margin = New System.Windows.Forms.Padding(4)
        Me.txtMa_Su_Dung.Name = "txtMa_Su_Dung"
        Me.txtMa_Su_Dung.Size = New System.Drawing.Size(583, 35)
        Me.txtMa_Su_Dung.TabIndex = 1
        '
        'Button3
        '
        Me.Button3.BackColor = System.Drawing.Color.FromArgb(CType(CType(33, Byte), Integer), CType(CType(40, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.Button3.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Button3.ForeColor = System.Drawing.Color.White
        Me.Button3.Image = My.Resources.Resources.Apply35
        Me.Button3.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.Button3.Location = New System.Drawing.Point(100, 187)
        Me.Button3.Name = "Button3"
        Me.Button3.Size = New System.Drawing.Size(117, 40)
        Me.Button3.TabIndex = 65
        Me.Button3.Text = "Đăng ký"
        Me.Button3.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.Button3.UseVisualStyleBackColor = False
        '
        'Button6
        '
        Me.Button6.BackColor = System.Drawing.Color.FromArgb(CType(CType(33, Byte), Integer), CType(CType(40, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.Button6.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Button6.ForeColor = System.Drawing.Color.White
        Me.Button6.Image = CType(resources.GetObject("Button6.Image"), System.Drawing.Image)
        Me.Button6.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.Button6.Location = New System.Drawing.Point(350, 187)
        Me.Button6.Name = "Button6"
        Me.Button6.Size = New System.Drawing.Size(117, 40)
        Me.Button6.TabIndex = 64
        Me.Button6.Text = "Đóng"
        Me.Button6.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.Button6.UseVisualStyleBackColor = False
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3.ForeColor = System.Drawing.Color.White
        Me.Label3.Location = New System.Drawing.Point(13, 252)
        Me.Label3.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(214, 16)
        Me.Label3.TabIndex = 66
        Me.Label3.Text = "Email: support@cadhelp.example"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label4.ForeColor = System.Drawing.Color.White
        Me.Label4.Location = New System.Drawing.Point(13, 276)
        Me.Label4.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(117, 16)
        Me.Label4.TabIndex = 67
        Me.Label4.Text = "Zalo: 0900 000 000"
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label5.ForeColor = System.Drawing.Color.White
        Me.Label5.Location = New System.Drawing.Point(13, 300)
        Me.Label5.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(154, 16)
        Me.Label5.TabIndex = 68
        Me.Label5.Text = "Website: cadhelp.example"
        '
        'GroupBox6
        '
        Me.GroupBox6.Controls.Add(Me.pic_sxCAD)
        Me.GroupBox6.Controls.Add(Me.pic_youtube)
        Me.GroupBox6.Controls.Add(Me.pic_zalo)
        Me.GroupBox6.Controls.Add(Me.Pic_facebook)
        Me.GroupBox6.ForeColor = System.Drawing.Color.White
        Me.GroupBox6.Location = New System.Drawing.Point(606, 49)
        Me.GroupBox6.Name = "GroupBox6"
        Me.GroupBox6.Size = New System.Drawing.Size(265, 271)
        Me.GroupBox6.TabIndex = 100
        Me.GroupBox6.TabStop = False
        Me.GroupBox6.Text = "Kết nối với sxCAD qua các kênh"
        '
        'pic_sxCAD
        '
        Me.pic_sxCAD.Image = My.Resources.Resources.Logo2
        Me.pic_sxCAD.Location = New System.Drawing.Point(12, 38)
        Me.pic_sxCAD.Name = "pic_sxCAD"
        Me.pic_sxCAD.Size = New System.Drawing.Size(100, 100)
        Me.pic_sxCAD.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.pic_sxCAD.TabIndex = 97
        Me.pic_sxCAD.TabStop = False
        '
        'pic_youtube
        '
        Me.pic_youtube.Image = My.Resources.Resources.youtube1
        Me.pic_youtube.Location = New System.Drawing.Point(150, 159)
        Me.pic_youtube.Name = "pic_youtube"
        Me.pic_youtube.Size = New System.Drawing.Size(100, 100)
        Me.pic_youtube.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.pic_youtube.TabIndex = 96
        Me.pic_youtube.TabStop = False
        '
        'pic_zalo
        '
        Me.pic_zalo.Image = My.Resources.Resources._65d9beda2498cdc69489
        Me.pic_zalo.Location = New System.Drawing.Point(150, 36)
        Me.pic_zalo.Name = "pic_zalo"
        Me.pic_zalo.Size = New System.Drawing.Size(100, 100)
        Me.pic_zalo.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.pic_zalo.TabIndex = 98
        Me.pic_zalo.TabStop = False
        '
        'Pic_facebook
        '
        Me.Pic_facebook.Image = My.Resources.Resources.Facebook_Logo__2019_
        Me.Pic_facebook.Location = New System.Drawing.Point(12, 159)
        Me.Pic_facebook.Name = "Pic_facebook"
        Me.Pic_facebook.Size = New System.Drawing.Size(100, 100)
        Me.Pic_facebook.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.Pic_facebook.TabIndex = 95
        Me.Pic_facebook.TabStop = False
        '
        'Active
        '
        Me.AcceptButton = Me.Button3
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 16.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(59, Byte), Integer), CType(CType(68, Byte), Integer), CType(CType(83, Byte), Integer))
        Me.ClientSize = New System.Drawing.Size(887, 331)
        Me.Controls.Add(Me.GroupBox6)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Button3)
        Me.Controls.Add(Me.Button6)
        Me.Controls.Add(Me.Button2)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.txtMaLayTrenWeb)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.txtMa_Su_Dung)
        Me.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Margin = New System.Windows.Forms.Padding(4)
        Me.MaximizeBox = False
        Me.Name = "Active"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "sxCAD-Thông tin bản quyền | www.cadhelp.example"
        Me.GroupBox6.ResumeLayout(False)
        CType(Me.pic_sxCAD, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.pic_youtube, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.pic_zalo, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Pic_facebook, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents txtMaLayTrenWeb As System.Windows.Forms.TextBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Button2 As System.Windows.Forms.Button
    Friend WithEvents txtMa_Su_Dung As System.Windows.Forms.TextBox
    Friend WithEvents Button3 As System.Windows.Forms.Button
    Friend WithEvents Button6 As System.Windows.Forms.Button
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents GroupBox6 As System.Windows.Forms.GroupBox
    Friend WithEvents pic_sxCAD As System.Windows.Forms.PictureBox
    Friend WithEvents pic_youtube As System.Windows.Forms.PictureBox
    Friend WithEvents pic_zalo As System.Windows.Forms.PictureBox
    Friend WithEvents Pic_facebook As System.Windows.Forms.PictureBox
End Class
