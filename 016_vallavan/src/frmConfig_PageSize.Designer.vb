<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class frmConfig_PageSize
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
        butDel = New Button()
        butMod = New Button()
        butAdd = New Button()
        GroupBox1 = New GroupBox()
        Label3 = New Label()
        txtSizeHeight = New TextBox()
        Label2 = New Label()
        txtSizeWidth = New TextBox()
        Label1 = New Label()
        txtPageSize = New TextBox()
        butCancel = New Button()
        butOK = New Button()
        lstPageSize = New ListBox()
        GroupBox1.SuspendLayout()
        SuspendLayout()
        ' 
        ' butDel
        ' 
        butDel.Location = New Point(363, 157)
        butDel.Name = "butDel"
        butDel.Size = New Size(65, 48)
        butDel.TabIndex = 16
        butDel.Text = "Xóa"
        butDel.UseVisualStyleBackColor = True
        ' 
        ' butMod
        ' 
        butMod.Location = New Point(292, 157)
        butMod.Name = "butMod"
        butMod.Size = New Size(65, 48)
        butMod.TabIndex = 15
        butMod.Text = "Hiệu chỉnh"
        butMod.UseVisualStyleBackColor = True
        ' 
        ' butAdd
        ' 
        butAdd.Location = New Point(221, 157)
        butAdd.Name = "butAdd"
        butAdd.Size = New Size(65, 48)
        butAdd.TabIndex = 14
        butAdd.Text = "Thêm"
        butAdd.UseVisualStyleBackColor = True
        ' 
        ' GroupBox1
        ' 
        GroupBox1.Controls.Add(Label3)
        GroupBox1.Controls.Add(txtSizeHeight)
        GroupBox1.Controls.Add(Label2)
        GroupBox1.Controls.Add(txtSizeWidth)
        GroupBox1.Controls.Add(Label1)
        GroupBox1.Controls.Add(txtPageSize)
        GroupBox1.Location = New Point(221, 31)
        GroupBox1.Name = "GroupBox1"
        GroupBox1.Size = New Size(207, 120)
        GroupBox1.TabIndex = 13
        GroupBox1.TabStop = False
        ' 
        ' Label3
        ' 
        Label3.AutoSize = True
        Label3.Location = New Point(11, 85)
        Label3.Name = "Label3"
        Label3.Size = New Size(51, 13)
        Label3.TabIndex = 10
        Label3.Text = "Chiều dài"
        ' 
        ' txtSizeHeight
        ' 
        txtSizeHeight.Location = New Point(118, 82)
        txtSizeHeight.Name = "txtSizeHeight"
        txtSizeHeight.Size = New Size(78, 20)
        txtSizeHeight.TabIndex = 9
        txtSizeHeight.TextAlign = HorizontalAlignment.Right
        ' 
        ' Label2
        ' 
        Label2.AutoSize = True
        Label2.Location = New Point(11, 57)
        Label2.Name = "Label2"
        Label2.Size = New Size(58, 13)
        Label2.TabIndex = 8
        Label2.Text = "Chiều rộng"
        ' 
        ' txtSizeWidth
        ' 
        txtSizeWidth.Location = New Point(118, 54)
        txtSizeWidth.Name = "txtSizeWidth"
        txtSizeWidth.Size = New Size(78, 20)
        txtSizeWidth.TabIndex = 7
        txtSizeWidth.TextAlign = HorizontalAlignment.Right
        ' 
        ' Label1
        ' 
        Label1.AutoSize = True
        Label1.Location = New Point(11, 29)
        Label1.Name = "Label1"
        Label1.Size = New Size(69, 13)
        Label1.TabIndex = 6
        Label1.Text = "Tên khổ giấy"
        ' 
        ' txtPageSize
        ' 
        txtPageSize.Location = New Point(118, 26)
        txtPageSize.Name = "txtPageSize"
        txtPageSize.Size = New Size(78, 20)
        txtPageSize.TabIndex = 5
        ' 
        ' butCancel
        ' 
        butCancel.Location = New Point(338, 263)
        butCancel.Name = "butCancel"
        butCancel.Size = New Size(90, 49)
        butCancel.TabIndex = 12
        butCancel.Text = "Hủy bỏ"
        butCancel.UseVisualStyleBackColor = True
        ' 
        ' butOK
        ' 
        butOK.Location = New Point(221, 263)
        butOK.Name = "butOK"
        butOK.Size = New Size(90, 49)
        butOK.TabIndex = 11
        butOK.Text = "Đồng ý"
        butOK.UseVisualStyleBackColor = True
        ' 
        ' lstPageSize
        ' 
        lstPageSize.FormattingEnabled = True
        lstPageSize.Location = New Point(12, 12)
        lstPageSize.Name = "lstPageSize"
        lstPageSize.Size = New Size(148, 329)
        lstPageSize.TabIndex = 10
        ' 
        ' frmConfig_PageSize
        ' 
        AutoScaleDimensions = New SizeF(6F, 13F)
        AutoScaleMode = AutoScaleMode.Font
        ClientSize = New Size(453, 360)
        Controls.Add(butDel)
        Controls.Add(butMod)
        Controls.Add(butAdd)
        Controls.Add(GroupBox1)
        Controls.Add(butCancel)
        Controls.Add(butOK)
        Controls.Add(lstPageSize)
        Name = "frmConfig_PageSize"
        Text = "frmConfig_PageSize"
        GroupBox1.ResumeLayout(False)
        GroupBox1.PerformLayout()
        ResumeLayout(False)
    End Sub
    Friend WithEvents butDel As System.Windows.Forms.Button
    Friend WithEvents butMod As System.Windows.Forms.Button
    Friend WithEvents butAdd As System.Windows.Forms.Button
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents txtSizeHeight As System.Windows.Forms.TextBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents txtSizeWidth As System.Windows.Forms.TextBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents txtPageSize As System.Windows.Forms.TextBox
    Friend WithEvents butCancel As System.Windows.Forms.Button
    Friend WithEvents butOK As System.Windows.Forms.Button
    Friend WithEvents lstPageSize As System.Windows.Forms.ListBox
End Class
