<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Lay_Lai_mat_khau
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
        Me.btn_dang_nhap = New System.Windows.Forms.Button()
        Me.txtEmail = New System.Windows.Forms.TextBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.SuspendLayout()
        '
        'btn_dang_nhap
        '
        Me.btn_dang_nhap.BackColor = System.Drawing.Color.FromArgb(CType(CType(33, Byte), Integer), CType(CType(40, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.btn_dang_nhap.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btn_dang_nhap.ForeColor = System.Drawing.Color.White
        Me.btn_dang_nhap.Image = Global.vallavan.My.Resources.Resources.dang_ky
        Me.btn_dang_nhap.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btn_dang_nhap.Location = New System.Drawing.Point(207, 47)
        Me.btn_dang_nhap.Margin = New System.Windows.Forms.Padding(2)
        Me.btn_dang_nhap.Name = "btn_dang_nhap"
        Me.btn_dang_nhap.Size = New System.Drawing.Size(135, 36)
        Me.btn_dang_nhap.TabIndex = 115
        Me.btn_dang_nhap.Text = " Lấy lại mật khẩu"
        Me.btn_dang_nhap.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.btn_dang_nhap.UseVisualStyleBackColor = False
        '
        'txtEmail
        '
        Me.txtEmail.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtEmail.ForeColor = System.Drawing.Color.Black
        Me.txtEmail.Location = New System.Drawing.Point(114, 11)
        Me.txtEmail.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.txtEmail.Name = "txtEmail"
        Me.txtEmail.Size = New System.Drawing.Size(228, 22)
        Me.txtEmail.TabIndex = 113
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.ForeColor = System.Drawing.Color.White
        Me.Label1.Location = New System.Drawing.Point(9, 16)
        Me.Label1.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(85, 13)
        Me.Label1.TabIndex = 114
        Me.Label1.Text = "Tài khoản email:"
        '
        'Lay_Lai_mat_khau
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(59, Byte), Integer), CType(CType(68, Byte), Integer), CType(CType(83, Byte), Integer))
        Me.ClientSize = New System.Drawing.Size(355, 92)
        Me.Controls.Add(Me.btn_dang_nhap)
        Me.Controls.Add(Me.txtEmail)
        Me.Controls.Add(Me.Label1)
        Me.Name = "Lay_Lai_mat_khau"
        Me.Text = "Lay_Lai_mat_khau"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents btn_dang_nhap As Button
    Friend WithEvents txtEmail As TextBox
    Friend WithEvents Label1 As Label
End Class
