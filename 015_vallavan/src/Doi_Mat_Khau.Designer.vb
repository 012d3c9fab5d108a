<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Doi_Mat_Khau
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
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.tbUser = New System.Windows.Forms.TextBox()
        Me.txtpassrenew = New System.Windows.Forms.TextBox()
        Me.txtpassnew = New System.Windows.Forms.TextBox()
        Me.txtpassold = New System.Windows.Forms.TextBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.btn_cap_nhat = New System.Windows.Forms.Button()
        Me.GroupBox1.SuspendLayout()
        Me.SuspendLayout()
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.tbUser)
        Me.GroupBox1.Controls.Add(Me.txtpassrenew)
        Me.GroupBox1.Controls.Add(Me.txtpassnew)
        Me.GroupBox1.Controls.Add(Me.txtpassold)
        Me.GroupBox1.Controls.Add(Me.Label4)
        Me.GroupBox1.Controls.Add(Me.Label3)
        Me.GroupBox1.Controls.Add(Me.Label2)
        Me.GroupBox1.Controls.Add(Me.Label1)
        Me.GroupBox1.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupBox1.ForeColor = System.Drawing.Color.White
        Me.GroupBox1.Location = New System.Drawing.Point(10, 10)
        Me.GroupBox1.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Padding = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.GroupBox1.Size = New System.Drawing.Size(399, 175)
        Me.GroupBox1.TabIndex = 6
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Nhập thông tin cần chỉnh sửa"
        '
        'tbUser
        '
        Me.tbUser.Location = New System.Drawing.Point(137, 32)
        Me.tbUser.Margin = New System.Windows.Forms.Padding(2, 2, 2, 2)
        Me.tbUser.Name = "tbUser"
        Me.tbUser.Size = New System.Drawing.Size(235, 21)
        Me.tbUser.TabIndex = 8
        '
        'txtpassrenew
        '
        Me.txtpassrenew.Location = New System.Drawing.Point(137, 130)
        Me.txtpassrenew.Margin = New System.Windows.Forms.Padding(2, 2, 2, 2)
        Me.txtpassrenew.Name = "txtpassrenew"
        Me.txtpassrenew.Size = New System.Drawing.Size(235, 21)
        Me.txtpassrenew.TabIndex = 7
        Me.txtpassrenew.UseSystemPasswordChar = True
        '
        'txtpassnew
        '
        Me.txtpassnew.Location = New System.Drawing.Point(137, 98)
        Me.txtpassnew.Margin = New System.Windows.Forms.Padding(2, 2, 2, 2)
        Me.txtpassnew.Name = "txtpassnew"
        Me.txtpassnew.Size = New System.Drawing.Size(235, 21)
        Me.txtpassnew.TabIndex = 6
        Me.txtpassnew.UseSystemPasswordChar = True
        '
        'txtpassold
        '
        Me.txtpassold.Location = New System.Drawing.Point(137, 65)
        Me.txtpassold.Margin = New System.Windows.Forms.Padding(2, 2, 2, 2)
        Me.txtpassold.Name = "txtpassold"
        Me.txtpassold.Size = New System.Drawing.Size(235, 21)
        Me.txtpassold.TabIndex = 5
        Me.txtpassold.UseSystemPasswordChar = True
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(40, 67)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(77, 15)
        Me.Label4.TabIndex = 3
        Me.Label4.Text = "Mật khẩu cũ:"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(34, 98)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(85, 15)
        Me.Label3.TabIndex = 2
        Me.Label3.Text = "Mật khẩu mới:"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(6, 130)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(116, 15)
        Me.Label2.TabIndex = 1
        Me.Label2.Text = "Xác nhận mật khẩu:"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(34, 35)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(84, 15)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Tên tài khoản:"
        '
        'btn_cap_nhat
        '
        Me.btn_cap_nhat.BackColor = System.Drawing.Color.FromArgb(CType(CType(33, Byte), Integer), CType(CType(40, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.btn_cap_nhat.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btn_cap_nhat.ForeColor = System.Drawing.Color.White
        Me.btn_cap_nhat.Image = Global.vallavan.My.Resources.Resources.reset_password
        Me.btn_cap_nhat.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btn_cap_nhat.Location = New System.Drawing.Point(278, 200)
        Me.btn_cap_nhat.Margin = New System.Windows.Forms.Padding(2, 2, 2, 2)
        Me.btn_cap_nhat.Name = "btn_cap_nhat"
        Me.btn_cap_nhat.Size = New System.Drawing.Size(104, 46)
        Me.btn_cap_nhat.TabIndex = 110
        Me.btn_cap_nhat.Text = "         Cập nhật"
        Me.btn_cap_nhat.UseVisualStyleBackColor = False
        '
        'Doi_Mat_Khau
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(59, Byte), Integer), CType(CType(68, Byte), Integer), CType(CType(83, Byte), Integer))
        Me.ClientSize = New System.Drawing.Size(422, 263)
        Me.Controls.Add(Me.btn_cap_nhat)
        Me.Controls.Add(Me.GroupBox1)
        Me.Margin = New System.Windows.Forms.Padding(2, 2, 2, 2)
        Me.MaximizeBox = False
        Me.Name = "Doi_Mat_Khau"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Đổi mật khẩu!"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents GroupBox1 As GroupBox
    Friend WithEvents tbUser As TextBox
    Friend WithEvents txtpassrenew As TextBox
    Friend WithEvents txtpassnew As TextBox
    Friend WithEvents txtpassold As TextBox
    Friend WithEvents Label4 As Label
    Friend WithEvents Label3 As Label
    Friend WithEvents Label2 As Label
    Friend WithEvents Label1 As Label
    Friend WithEvents btn_cap_nhat As Button
End Class
