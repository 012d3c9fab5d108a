<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Active_main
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Active_main))
        Me.TabControl1 = New System.Windows.Forms.TabControl()
        Me.TabPage1 = New System.Windows.Forms.TabPage()
        Me.Button4 = New System.Windows.Forms.Button()
        Me.btn_Quen_mat_Khau = New System.Windows.Forms.Button()
        Me.txt_thong_tin_ban_quyen = New System.Windows.Forms.TextBox()
        Me.btn_dang_ky = New System.Windows.Forms.Button()
        Me.Button2 = New System.Windows.Forms.Button()
        Me.btn_nhap_ma = New System.Windows.Forms.Button()
        Me.btn_dang_xuat = New System.Windows.Forms.Button()
        Me.btn_dang_nhap = New System.Windows.Forms.Button()
        Me.TabPage2 = New System.Windows.Forms.TabPage()
        Me.bGiaHanBanQuyen = New System.Windows.Forms.Button()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.PictureBox2 = New System.Windows.Forms.PictureBox()
        Me.TextBox4 = New System.Windows.Forms.TextBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.TextBox5 = New System.Windows.Forms.TextBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.TextBox6 = New System.Windows.Forms.TextBox()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.Button3 = New System.Windows.Forms.Button()
        Me.PictureBox1 = New System.Windows.Forms.PictureBox()
        Me.TextBox3 = New System.Windows.Forms.TextBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.TextBox2 = New System.Windows.Forms.TextBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.TextBox1 = New System.Windows.Forms.TextBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Button1 = New System.Windows.Forms.Button()
        Me.TabControl1.SuspendLayout()
        Me.TabPage1.SuspendLayout()
        Me.TabPage2.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        CType(Me.PictureBox2, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox1.SuspendLayout()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'TabControl1
        '
        Me.TabControl1.Controls.Add(Me.TabPage1)
        Me.TabControl1.Controls.Add(Me.TabPage2)
        Me.TabControl1.Location = New System.Drawing.Point(0, 0)
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.SelectedIndex = 0
        Me.TabControl1.Size = New System.Drawing.Size(401, 411)
        Me.TabControl1.TabIndex = 114
        '
        'TabPage1
        '
        Me.TabPage1.BackColor = System.Drawing.Color.FromArgb(CType(CType(59, Byte), Integer), CType(CType(68, Byte), Integer), CType(CType(83, Byte), Integer))
        Me.TabPage1.Controls.Add(Me.Button4)
        Me.TabPage1.Controls.Add(Me.btn_Quen_mat_Khau)
        Me.TabPage1.Controls.Add(Me.txt_thong_tin_ban_quyen)
        Me.TabPage1.Controls.Add(Me.btn_dang_ky)
        Me.TabPage1.Controls.Add(Me.Button2)
        Me.TabPage1.Controls.Add(Me.btn_nhap_ma)
        Me.TabPage1.Controls.Add(Me.btn_dang_xuat)
        Me.TabPage1.Controls.Add(Me.btn_dang_nhap)
        Me.TabPage1.ForeColor = System.Drawing.Color.White
        Me.TabPage1.Location = New System.Drawing.Point(4, 22)
        Me.TabPage1.Name = "TabPage1"
        Me.TabPage1.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage1.Size = New System.Drawing.Size(393, 385)
        Me.TabPage1.TabIndex = 0
        Me.TabPage1.Text = "Thông tin bản quyền"
        '
        'Button4
        '
        Me.Button4.BackColor = System.Drawing.Color.FromArgb(CType(CType(33, Byte), Integer), CType(CType(40, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.Button4.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Button4.ForeColor = System.Drawing.Color.White
        Me.Button4.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.Button4.Location = New System.Drawing.Point(218, 318)
        Me.Button4.Margin = New System.Windows.Forms.Padding(2)
        Me.Button4.Name = "Button4"
        Me.Button4.Size = New System.Drawing.Size(168, 40)
        Me.Button4.TabIndex = 111
        Me.Button4.Text = "Đăng xuất"
        Me.Button4.UseVisualStyleBackColor = False
        '
        'btn_Quen_mat_Khau
        '
        Me.btn_Quen_mat_Khau.BackColor = System.Drawing.Color.FromArgb(CType(CType(33, Byte), Integer), CType(CType(40, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.btn_Quen_mat_Khau.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btn_Quen_mat_Khau.ForeColor = System.Drawing.Color.White
        Me.btn_Quen_mat_Khau.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btn_Quen_mat_Khau.Location = New System.Drawing.Point(218, 269)
        Me.btn_Quen_mat_Khau.Margin = New System.Windows.Forms.Padding(2)
        Me.btn_Quen_mat_Khau.Name = "btn_Quen_mat_Khau"
        Me.btn_Quen_mat_Khau.Size = New System.Drawing.Size(168, 40)
        Me.btn_Quen_mat_Khau.TabIndex = 110
        Me.btn_Quen_mat_Khau.Text = "Lấy lại mật khẩu"
        Me.btn_Quen_mat_Khau.UseVisualStyleBackColor = False
        '
        'txt_thong_tin_ban_quyen
        '
        Me.txt_thong_tin_ban_quyen.BackColor = System.Drawing.Color.FromArgb(CType(CType(33, Byte), Integer), CType(CType(40, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.txt_thong_tin_ban_quyen.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_thong_tin_ban_quyen.ForeColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.txt_thong_tin_ban_quyen.Location = New System.Drawing.Point(5, 5)
        Me.txt_thong_tin_ban_quyen.Margin = New System.Windows.Forms.Padding(2)
        Me.txt_thong_tin_ban_quyen.Multiline = True
        Me.txt_thong_tin_ban_quyen.Name = "txt_thong_tin_ban_quyen"
        Me.txt_thong_tin_ban_quyen.Size = New System.Drawing.Size(381, 145)
        Me.txt_thong_tin_ban_quyen.TabIndex = 108
        '
        'btn_dang_ky
        '
        Me.btn_dang_ky.BackColor = System.Drawing.Color.FromArgb(CType(CType(33, Byte), Integer), CType(CType(40, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.btn_dang_ky.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btn_dang_ky.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btn_dang_ky.ForeColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.btn_dang_ky.Image = CType(resources.GetObject("btn_dang_ky.Image"), System.Drawing.Image)
        Me.btn_dang_ky.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btn_dang_ky.Location = New System.Drawing.Point(5, 171)
        Me.btn_dang_ky.Margin = New System.Windows.Forms.Padding(2)
        Me.btn_dang_ky.Name = "btn_dang_ky"
        Me.btn_dang_ky.Size = New System.Drawing.Size(196, 40)
        Me.btn_dang_ky.TabIndex = 104
        Me.btn_dang_ky.Text = "      ĐĂNG KÝ MỚI"
        Me.btn_dang_ky.UseVisualStyleBackColor = False
        '
        'Button2
        '
        Me.Button2.BackColor = System.Drawing.Color.FromArgb(CType(CType(33, Byte), Integer), CType(CType(40, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.Button2.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Button2.ForeColor = System.Drawing.Color.White
        Me.Button2.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.Button2.Location = New System.Drawing.Point(5, 269)
        Me.Button2.Margin = New System.Windows.Forms.Padding(2)
        Me.Button2.Name = "Button2"
        Me.Button2.Size = New System.Drawing.Size(196, 40)
        Me.Button2.TabIndex = 109
        Me.Button2.Text = "   Đổi mật khẩu"
        Me.Button2.UseVisualStyleBackColor = False
        '
        'btn_nhap_ma
        '
        Me.btn_nhap_ma.BackColor = System.Drawing.Color.FromArgb(CType(CType(33, Byte), Integer), CType(CType(40, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.btn_nhap_ma.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btn_nhap_ma.ForeColor = System.Drawing.Color.White
        Me.btn_nhap_ma.Image = CType(resources.GetObject("btn_nhap_ma.Image"), System.Drawing.Image)
        Me.btn_nhap_ma.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btn_nhap_ma.Location = New System.Drawing.Point(5, 318)
        Me.btn_nhap_ma.Margin = New System.Windows.Forms.Padding(2)
        Me.btn_nhap_ma.Name = "btn_nhap_ma"
        Me.btn_nhap_ma.Size = New System.Drawing.Size(196, 40)
        Me.btn_nhap_ma.TabIndex = 101
        Me.btn_nhap_ma.Text = "         Nhập mã được cấp từ Email"
        Me.btn_nhap_ma.UseVisualStyleBackColor = False
        '
        'btn_dang_xuat
        '
        Me.btn_dang_xuat.BackColor = System.Drawing.Color.FromArgb(CType(CType(33, Byte), Integer), CType(CType(40, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.btn_dang_xuat.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btn_dang_xuat.ForeColor = System.Drawing.Color.Lime
        Me.btn_dang_xuat.Image = CType(resources.GetObject("btn_dang_xuat.Image"), System.Drawing.Image)
        Me.btn_dang_xuat.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btn_dang_xuat.Location = New System.Drawing.Point(5, 220)
        Me.btn_dang_xuat.Margin = New System.Windows.Forms.Padding(2)
        Me.btn_dang_xuat.Name = "btn_dang_xuat"
        Me.btn_dang_xuat.Size = New System.Drawing.Size(381, 40)
        Me.btn_dang_xuat.TabIndex = 106
        Me.btn_dang_xuat.Text = "Giai hạn / mua bản quyền (ĐANG SALE)"
        Me.btn_dang_xuat.UseVisualStyleBackColor = False
        '
        'btn_dang_nhap
        '
        Me.btn_dang_nhap.BackColor = System.Drawing.Color.FromArgb(CType(CType(33, Byte), Integer), CType(CType(40, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.btn_dang_nhap.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btn_dang_nhap.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btn_dang_nhap.ForeColor = System.Drawing.Color.Yellow
        Me.btn_dang_nhap.Image = CType(resources.GetObject("btn_dang_nhap.Image"), System.Drawing.Image)
        Me.btn_dang_nhap.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btn_dang_nhap.Location = New System.Drawing.Point(218, 171)
        Me.btn_dang_nhap.Margin = New System.Windows.Forms.Padding(2)
        Me.btn_dang_nhap.Name = "btn_dang_nhap"
        Me.btn_dang_nhap.Size = New System.Drawing.Size(168, 40)
        Me.btn_dang_nhap.TabIndex = 105
        Me.btn_dang_nhap.Text = "        ĐĂNG NHẬP (đã có tài khoản)"
        Me.btn_dang_nhap.UseVisualStyleBackColor = False
        '
        'TabPage2
        '
        Me.TabPage2.BackColor = System.Drawing.Color.FromArgb(CType(CType(59, Byte), Integer), CType(CType(68, Byte), Integer), CType(CType(83, Byte), Integer))
        Me.TabPage2.Controls.Add(Me.bGiaHanBanQuyen)
        Me.TabPage2.Controls.Add(Me.GroupBox2)
        Me.TabPage2.Controls.Add(Me.GroupBox1)
        Me.TabPage2.ForeColor = System.Drawing.Color.White
        Me.TabPage2.Location = New System.Drawing.Point(4, 22)
        Me.TabPage2.Name = "TabPage2"
        Me.TabPage2.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage2.Size = New System.Drawing.Size(393, 385)
        Me.TabPage2.TabIndex = 1
        Me.TabPage2.Text = "Gia hạn bản quyền"
        '
        'bGiaHanBanQuyen
        '
        Me.bGiaHanBanQuyen.BackColor = System.Drawing.Color.FromArgb(CType(CType(33, Byte), Integer), CType(CType(40, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.bGiaHanBanQuyen.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.bGiaHanBanQuyen.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.bGiaHanBanQuyen.ForeColor = System.Drawing.Color.Yellow
        Me.bGiaHanBanQuyen.Image = CType(resources.GetObject("bGiaHanBanQuyen.Image"), System.Drawing.Image)
        Me.bGiaHanBanQuyen.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.bGiaHanBanQuyen.Location = New System.Drawing.Point(86, 15)
        Me.bGiaHanBanQuyen.Margin = New System.Windows.Forms.Padding(2)
        Me.bGiaHanBanQuyen.Name = "bGiaHanBanQuyen"
        Me.bGiaHanBanQuyen.Size = New System.Drawing.Size(204, 58)
        Me.bGiaHanBanQuyen.TabIndex = 113
        Me.bGiaHanBanQuyen.Text = "Gia hạn tự động"
        Me.bGiaHanBanQuyen.UseVisualStyleBackColor = False
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.PictureBox2)
        Me.GroupBox2.Controls.Add(Me.TextBox4)
        Me.GroupBox2.Controls.Add(Me.Label4)
        Me.GroupBox2.Controls.Add(Me.TextBox5)
        Me.GroupBox2.Controls.Add(Me.Label5)
        Me.GroupBox2.Controls.Add(Me.TextBox6)
        Me.GroupBox2.Controls.Add(Me.Label6)
        Me.GroupBox2.ForeColor = System.Drawing.Color.White
        Me.GroupBox2.Location = New System.Drawing.Point(15, 234)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(370, 142)
        Me.GroupBox2.TabIndex = 112
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Thanh toán qua ví điện tử"
        '
        'PictureBox2
        '
        Me.PictureBox2.Image = CType(resources.GetObject("PictureBox2.Image"), System.Drawing.Image)
        Me.PictureBox2.Location = New System.Drawing.Point(253, 19)
        Me.PictureBox2.Name = "PictureBox2"
        Me.PictureBox2.Size = New System.Drawing.Size(101, 113)
        Me.PictureBox2.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.PictureBox2.TabIndex = 6
        Me.PictureBox2.TabStop = False
        '
        'TextBox4
        '
        Me.TextBox4.Location = New System.Drawing.Point(103, 82)
        Me.TextBox4.Name = "TextBox4"
        Me.TextBox4.Size = New System.Drawing.Size(133, 20)
        Me.TextBox4.TabIndex = 5
        Me.TextBox4.Text = "0900000000"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(6, 85)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(83, 13)
        Me.Label4.TabIndex = 4
        Me.Label4.Text = "Số tài khoản ví:"
        '
        'TextBox5
        '
        Me.TextBox5.Location = New System.Drawing.Point(103, 52)
        Me.TextBox5.Name = "TextBox5"
        Me.TextBox5.Size = New System.Drawing.Size(133, 20)
        Me.TextBox5.TabIndex = 3
        Me.TextBox5.Text = "Trần Thị Lan"
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(6, 55)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(76, 13)
        Me.Label5.TabIndex = 2
        Me.Label5.Text = "Chủ tài khoản:"
        '
        'TextBox6
        '
        Me.TextBox6.Location = New System.Drawing.Point(103, 22)
        Me.TextBox6.Name = "TextBox6"
        Me.TextBox6.Size = New System.Drawing.Size(133, 20)
        Me.TextBox6.TabIndex = 1
        Me.TextBox6.Text = "MoMo"
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(6, 25)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(42, 13)
        Me.Label6.TabIndex = 0
        Me.Label6.Text = "Tên ví:"
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.Button3)
        Me.GroupBox1.Controls.Add(Me.PictureBox1)
        Me.GroupBox1.Controls.Add(Me.TextBox3)
        Me.GroupBox1.Controls.Add(Me.Label3)
        Me.GroupBox1.Controls.Add(Me.TextBox2)
        Me.GroupBox1.Controls.Add(Me.Label2)
        Me.GroupBox1.Controls.Add(Me.TextBox1)
        Me.GroupBox1.Controls.Add(Me.Label1)
        Me.GroupBox1.ForeColor = System.Drawing.Color.White
        Me.GroupBox1.Location = New System.Drawing.Point(15, 81)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(370, 148)
        Me.GroupBox1.TabIndex = 111
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Thanh toán qua ngân hàng"
        '
        'Button3
        '
        Me.Button3.ForeColor = System.Drawing.Color.Black
        Me.Button3.Location = New System.Drawing.Point(107, 116)
        Me.Button3.Name = "Button3"
        Me.Button3.Size = New System.Drawing.Size(51, 23)
        Me.Button3.TabIndex = 7
        Me.Button3.Text = "Copy"
        Me.Button3.UseVisualStyleBackColor = True
        '
        'PictureBox1
        '
        Me.PictureBox1.Image = CType(resources.GetObject("PictureBox1.Image"), System.Drawing.Image)
        Me.PictureBox1.Location = New System.Drawing.Point(253, 18)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(101, 119)
        Me.PictureBox1.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.PictureBox1.TabIndex = 6
        Me.PictureBox1.TabStop = False
        '
        'TextBox3
        '
        Me.TextBox3.Location = New System.Drawing.Point(107, 80)
        Me.TextBox3.Name = "TextBox3"
        Me.TextBox3.Size = New System.Drawing.Size(133, 20)
        Me.TextBox3.TabIndex = 5
        Me.TextBox3.Text = "0900000000"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(10, 83)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(70, 13)
        Me.Label3.TabIndex = 4
        Me.Label3.Text = "Số tài khoản:"
        '
        'TextBox2
        '
        Me.TextBox2.Location = New System.Drawing.Point(107, 50)
        Me.TextBox2.Name = "TextBox2"
        Me.TextBox2.Size = New System.Drawing.Size(133, 20)
        Me.TextBox2.TabIndex = 3
        Me.TextBox2.Text = "Trần Thị Lan"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(10, 53)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(76, 13)
        Me.Label2.TabIndex = 2
        Me.Label2.Text = "Chủ tài khoản:"
        '
        'TextBox1
        '
        Me.TextBox1.Location = New System.Drawing.Point(107, 20)
        Me.TextBox1.Name = "TextBox1"
        Me.TextBox1.Size = New System.Drawing.Size(133, 20)
        Me.TextBox1.TabIndex = 1
        Me.TextBox1.Text = "Ngân hàng Quân đội MB"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(10, 23)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(83, 13)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Tên ngân hàng:"
        '
        'Button1
        '
        Me.Button1.BackColor = System.Drawing.Color.FromArgb(CType(CType(33, Byte), Integer), CType(CType(40, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.Button1.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Button1.ForeColor = System.Drawing.Color.White
        Me.Button1.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.Button1.Location = New System.Drawing.Point(587, 425)
        Me.Button1.Margin = New System.Windows.Forms.Padding(2)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(197, 32)
        Me.Button1.TabIndex = 113
        Me.Button1.Text = "Kiểm tra"
        Me.Button1.UseVisualStyleBackColor = False
        '
        'Active_main
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(59, Byte), Integer), CType(CType(68, Byte), Integer), CType(CType(83, Byte), Integer))
        Me.ClientSize = New System.Drawing.Size(401, 410)
        Me.Controls.Add(Me.TabControl1)
        Me.Controls.Add(Me.Button1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Margin = New System.Windows.Forms.Padding(2)
        Me.MaximizeBox = False
        Me.Name = "Active_main"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "sxCAD-Thông tin bản quyền | www.vendor.example"
        Me.TabControl1.ResumeLayout(False)
        Me.TabPage1.ResumeLayout(False)
        Me.TabPage1.PerformLayout()
        Me.TabPage2.ResumeLayout(False)
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        CType(Me.PictureBox2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents TabControl1 As TabControl
    Friend WithEvents TabPage1 As TabPage
    Friend WithEvents btn_Quen_mat_Khau As Button
    Friend WithEvents txt_thong_tin_ban_quyen As TextBox
    Friend WithEvents Button2 As Button
    Friend WithEvents btn_nhap_ma As Button
    Friend WithEvents btn_dang_ky As Button
    Friend WithEvents btn_dang_xuat As Button
    Friend WithEvents btn_dang_nhap As Button
    Friend WithEvents TabPage2 As TabPage
    Friend WithEvents Button1 As Button
    Friend WithEvents bGiaHanBanQuyen As Button
    Friend WithEvents GroupBox2 As GroupBox
    Friend WithEvents PictureBox2 As PictureBox
    Friend WithEvents TextBox4 As TextBox
    Friend WithEvents Label4 As Label
    Friend WithEvents TextBox5 As TextBox
    Friend WithEvents Label5 As Label
    Friend WithEvents TextBox6 As TextBox
    Friend WithEvents Label6 As Label
    Friend WithEvents GroupBox1 As GroupBox
    Friend WithEvents Button3 As Button
    Friend WithEvents PictureBox1 As PictureBox
    Friend WithEvents TextBox3 As TextBox
    Friend WithEvents Label3 As Label
    Friend WithEvents TextBox2 As TextBox
    Friend WithEvents Label2 As Label
    Friend WithEvents TextBox1 As TextBox
    Friend WithEvents Label1 As Label
    Friend WithEvents Button4 As Button
End Class
