<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Dang_Nhap_Online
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
        Me.LinkLabel1 = New System.Windows.Forms.LinkLabel()
        Me.lblRegister = New System.Windows.Forms.LinkLabel()
        Me.txtPassword = New System.Windows.Forms.TextBox()
        Me.txtEmail = New System.Windows.Forms.TextBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.btn_dang_nhap = New System.Windows.Forms.Button()
        Me.lblResetPassword = New System.Windows.Forms.LinkLabel()
        Me.GroupBox1.SuspendLayout()
        Me.SuspendLayout()
        '
        'LinkLabel1
        '
        Me.LinkLabel1.AutoSize = True
        Me.LinkLabel1.ForeColor = System.Drawing.Color.White
        Me.LinkLabel1.LinkColor = System.Drawing.Color.Yellow
        Me.LinkLabel1.Location = New System.Drawing.Point(10, 132)
        Me.LinkLabel1.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.LinkLabel1.Name = "LinkLabel1"
        Me.LinkLabel1.Size = New System.Drawing.Size(91, 13)
        Me.LinkLabel1.TabIndex = 25
        Me.LinkLabel1.TabStop = True
        Me.LinkLabel1.Text = "Nhập mã sử dụng"
        Me.LinkLabel1.VisitedLinkColor = System.Drawing.Color.Olive
        '
        'lblRegister
        '
        Me.lblRegister.AutoSize = True
        Me.lblRegister.ForeColor = System.Drawing.Color.White
        Me.lblRegister.LinkColor = System.Drawing.Color.Yellow
        Me.lblRegister.Location = New System.Drawing.Point(10, 109)
        Me.lblRegister.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.lblRegister.Name = "lblRegister"
        Me.lblRegister.Size = New System.Drawing.Size(113, 13)
        Me.lblRegister.TabIndex = 24
        Me.lblRegister.TabStop = True
        Me.lblRegister.Text = "Đăng ký tài khoản mới"
        Me.lblRegister.VisitedLinkColor = System.Drawing.Color.Olive
        '
        'txtPassword
        '
        Me.txtPassword.ForeColor = System.Drawing.Color.Black
        Me.txtPassword.Location = New System.Drawing.Point(108, 65)
        Me.txtPassword.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.txtPassword.Name = "txtPassword"
        Me.txtPassword.Size = New System.Drawing.Size(185, 20)
        Me.txtPassword.TabIndex = 20
        Me.txtPassword.UseSystemPasswordChar = True
        '
        'txtEmail
        '
        Me.txtEmail.ForeColor = System.Drawing.Color.Black
        Me.txtEmail.Location = New System.Drawing.Point(108, 32)
        Me.txtEmail.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.txtEmail.Name = "txtEmail"
        Me.txtEmail.Size = New System.Drawing.Size(185, 20)
        Me.txtEmail.TabIndex = 19
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.ForeColor = System.Drawing.Color.White
        Me.Label2.Location = New System.Drawing.Point(38, 64)
        Me.Label2.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(55, 13)
        Me.Label2.TabIndex = 22
        Me.Label2.Text = "Mật khẩu:"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.ForeColor = System.Drawing.Color.White
        Me.Label1.Location = New System.Drawing.Point(10, 33)
        Me.Label1.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(85, 13)
        Me.Label1.TabIndex = 21
        Me.Label1.Text = "Tài khoản email:"
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.lblResetPassword)
        Me.GroupBox1.Controls.Add(Me.btn_dang_nhap)
        Me.GroupBox1.Controls.Add(Me.txtEmail)
        Me.GroupBox1.Controls.Add(Me.LinkLabel1)
        Me.GroupBox1.Controls.Add(Me.Label1)
        Me.GroupBox1.Controls.Add(Me.lblRegister)
        Me.GroupBox1.Controls.Add(Me.Label2)
        Me.GroupBox1.Controls.Add(Me.txtPassword)
        Me.GroupBox1.ForeColor = System.Drawing.Color.White
        Me.GroupBox1.Location = New System.Drawing.Point(9, 10)
        Me.GroupBox1.Margin = New System.Windows.Forms.Padding(2)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Padding = New System.Windows.Forms.Padding(2)
        Me.GroupBox1.Size = New System.Drawing.Size(320, 175)
        Me.GroupBox1.TabIndex = 26
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Đăng nhập tài khoản online"
        '
        'btn_dang_nhap
        '
        Me.btn_dang_nhap.BackColor = System.Drawing.Color.FromArgb(CType(CType(33, Byte), Integer), CType(CType(40, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.btn_dang_nhap.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btn_dang_nhap.ForeColor = System.Drawing.Color.White
        Me.btn_dang_nhap.Image = My.Resources.Resources.permission
        Me.btn_dang_nhap.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btn_dang_nhap.Location = New System.Drawing.Point(189, 109)
        Me.btn_dang_nhap.Margin = New System.Windows.Forms.Padding(2)
        Me.btn_dang_nhap.Name = "btn_dang_nhap"
        Me.btn_dang_nhap.Size = New System.Drawing.Size(104, 46)
        Me.btn_dang_nhap.TabIndex = 109
        Me.btn_dang_nhap.Text = "         Đăng nhập"
        Me.btn_dang_nhap.UseVisualStyleBackColor = False
        '
        'lblResetPassword
        '
        Me.lblResetPassword.AutoSize = True
        Me.lblResetPassword.ForeColor = System.Drawing.Color.White
        Me.lblResetPassword.LinkColor = System.Drawing.Color.Cyan
        Me.lblResetPassword.Location = New System.Drawing.Point(204, 91)
        Me.lblResetPassword.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.lblResetPassword.Name = "lblResetPassword"
        Me.lblResetPassword.Size = New System.Drawing.Size(89, 13)
        Me.lblResetPassword.TabIndex = 111
        Me.lblResetPassword.TabStop = True
        Me.lblResetPassword.Text = "Quên mật khẩu ?"
        Me.lblResetPassword.VisitedLinkColor = System.Drawing.Color.Olive
        '
        'Dang_Nhap_Online
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(59, Byte), Integer), CType(CType(68, Byte), Integer), CType(CType(83, Byte), Integer))
        Me.ClientSize = New System.Drawing.Size(337, 194)
        Me.Controls.Add(Me.GroupBox1)
        Me.Margin = New System.Windows.Forms.Padding(2)
        Me.MaximizeBox = False
        Me.Name = "Dang_Nhap_Online"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Đăng nhập!"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents LinkLabel1 As System.Windows.Forms.LinkLabel
    Friend WithEvents lblRegister As System.Windows.Forms.LinkLabel
    Friend WithEvents txtPassword As System.Windows.Forms.TextBox
    Friend WithEvents txtEmail As System.Windows.Forms.TextBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents btn_dang_nhap As System.Windows.Forms.Button
    Friend WithEvents lblResetPassword As System.Windows.Forms.LinkLabel
End Class
