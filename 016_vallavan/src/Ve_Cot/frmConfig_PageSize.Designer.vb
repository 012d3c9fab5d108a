Namespace Ve_Cot
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmConfig_PageSize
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
        Me.butDel = New System.Windows.Forms.Button()
        Me.butMod = New System.Windows.Forms.Button()
        Me.butAdd = New System.Windows.Forms.Button()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.txtSizeHeight = New System.Windows.Forms.TextBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.txtSizeWidth = New System.Windows.Forms.TextBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.txtPageSize = New System.Windows.Forms.TextBox()
        Me.butCancel = New System.Windows.Forms.Button()
        Me.butOK = New System.Windows.Forms.Button()
        Me.lstPageSize = New System.Windows.Forms.ListBox()
        Me.GroupBox1.SuspendLayout()
        Me.SuspendLayout()
        '
        'butDel
        '
        Me.butDel.Location = New System.Drawing.Point(363, 157)
        Me.butDel.Name = "butDel"
        Me.butDel.Size = New System.Drawing.Size(65, 48)
        Me.butDel.TabIndex = 16
        Me.butDel.Text = "Xóa"
        Me.butDel.UseVisualStyleBackColor = True
        '
        'butMod
        '
        Me.butMod.Location = New System.Drawing.Point(292, 157)
        Me.butMod.Name = "butMod"
        Me.butMod.Size = New System.Drawing.Size(65, 48)
        Me.butMod.TabIndex = 15
        Me.butMod.Text = "Hiệu chỉnh"
        Me.butMod.UseVisualStyleBackColor = True
        '
        'butAdd
        '
        Me.butAdd.Location = New System.Drawing.Point(221, 157)
        Me.butAdd.Name = "butAdd"
        Me.butAdd.Size = New System.Drawing.Size(65, 48)
        Me.butAdd.TabIndex = 14
        Me.butAdd.Text = "Thêm"
        Me.butAdd.UseVisualStyleBackColor = True
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.Label3)
        Me.GroupBox1.Controls.Add(Me.txtSizeHeight)
        Me.GroupBox1.Controls.Add(Me.Label2)
        Me.GroupBox1.Controls.Add(Me.txtSizeWidth)
        Me.GroupBox1.Controls.Add(Me.Label1)
        Me.GroupBox1.Controls.Add(Me.txtPageSize)
        Me.GroupBox1.Location = New System.Drawing.Point(221, 31)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(207, 120)
        Me.GroupBox1.TabIndex = 13
        Me.GroupBox1.TabStop = False
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(11, 85)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(51, 13)
        Me.Label3.TabIndex = 10
        Me.Label3.Text = "Chiều dài"
        '
        'txtSizeHeight
        '
        Me.txtSizeHeight.Location = New System.Drawing.Point(118, 82)
        Me.txtSizeHeight.Name = "txtSizeHeight"
        Me.txtSizeHeight.Size = New System.Drawing.Size(78, 20)
        Me.txtSizeHeight.TabIndex = 9
        Me.txtSizeHeight.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(11, 57)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(58, 13)
        Me.Label2.TabIndex = 8
        Me.Label2.Text = "Chiều rộng"
        '
        'txtSizeWidth
        '
        Me.txtSizeWidth.Location = New System.Drawing.Point(118, 54)
        Me.txtSizeWidth.Name = "txtSizeWidth"
        Me.txtSizeWidth.Size = New System.Drawing.Size(78, 20)
        Me.txtSizeWidth.TabIndex = 7
        Me.txtSizeWidth.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(11, 29)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(69, 13)
        Me.Label1.TabIndex = 6
        Me.Label1.Text = "Tên khổ giấy"
        '
        'txtPageSize
        '
        Me.txtPageSize.Location = New System.Drawing.Point(118, 26)
        Me.txtPageSize.Name = "txtPageSize"
        Me.txtPageSize.Size = New System.Drawing.Size(78, 20)
        Me.txtPageSize.TabIndex = 5
        '
        'butCancel
        '
        Me.butCancel.Location = New System.Drawing.Point(338, 263)
        Me.butCancel.Name = "butCancel"
        Me.butCancel.Size = New System.Drawing.Size(90, 49)
        Me.butCancel.TabIndex = 12
        Me.butCancel.Text = "Hủy bỏ"
        Me.butCancel.UseVisualStyleBackColor = True
        '
        'butOK
        '
        Me.butOK.Location = New System.Drawing.Point(221, 263)
        Me.butOK.Name = "butOK"
        Me.butOK.Size = New System.Drawing.Size(90, 49)
        Me.butOK.TabIndex = 11
        Me.butOK.Text = "Đồng ý"
        Me.butOK.UseVisualStyleBackColor = True
        '
        'lstPageSize
        '
        Me.lstPageSize.FormattingEnabled = True
        Me.lstPageSize.Location = New System.Drawing.Point(12, 12)
        Me.lstPageSize.Name = "lstPageSize"
        Me.lstPageSize.Size = New System.Drawing.Size(148, 329)
        Me.lstPageSize.TabIndex = 10
        '
        'frmConfig_PageSize
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(453, 360)
        Me.Controls.Add(Me.butDel)
        Me.Controls.Add(Me.butMod)
        Me.Controls.Add(Me.butAdd)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.butCancel)
        Me.Controls.Add(Me.butOK)
        Me.Controls.Add(Me.lstPageSize)
        Me.Name = "frmConfig_PageSize"
        Me.Text = "frmConfig_PageSize"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents butDel As Button
    Friend WithEvents butMod As Button
    Friend WithEvents butAdd As Button
    Friend WithEvents GroupBox1 As GroupBox
    Friend WithEvents Label3 As Label
    Friend WithEvents txtSizeHeight As TextBox
    Friend WithEvents Label2 As Label
    Friend WithEvents txtSizeWidth As TextBox
    Friend WithEvents Label1 As Label
    Friend WithEvents txtPageSize As TextBox
    Friend WithEvents butCancel As Button
    Friend WithEvents butOK As Button
    Friend WithEvents lstPageSize As ListBox
End Class
End Namespace
