<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmThiet_Lap_Che_Do_Chon_Nhanh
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmThiet_Lap_Che_Do_Chon_Nhanh))
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.Button2 = New System.Windows.Forms.Button()
        Me.Button1 = New System.Windows.Forms.Button()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.cboLAYER_AXIS = New System.Windows.Forms.ComboBox()
        Me.lstLAYER_Axis = New System.Windows.Forms.ListBox()
        Me.butAXIS_Del = New System.Windows.Forms.Button()
        Me.butAXIS_Mod = New System.Windows.Forms.Button()
        Me.butAXIS_Add = New System.Windows.Forms.Button()
        Me.cboLAYER_BORDER = New System.Windows.Forms.ComboBox()
        Me.butBORDER_Del = New System.Windows.Forms.Button()
        Me.butBORDER_Mod = New System.Windows.Forms.Button()
        Me.butBORDER_Add = New System.Windows.Forms.Button()
        Me.lstLAYER_Border = New System.Windows.Forms.ListBox()
        Me.butCancel = New System.Windows.Forms.Button()
        Me.butOK = New System.Windows.Forms.Button()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.btnThuNho = New System.Windows.Forms.Button()
        Me.btnDong = New System.Windows.Forms.Button()
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.Button3 = New System.Windows.Forms.Button()
        Me.Button4 = New System.Windows.Forms.Button()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Button5 = New System.Windows.Forms.Button()
        Me.Button6 = New System.Windows.Forms.Button()
        Me.GroupBox1.SuspendLayout()
        Me.Panel1.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        Me.SuspendLayout()
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.Button2)
        Me.GroupBox1.Controls.Add(Me.Button1)
        Me.GroupBox1.Controls.Add(Me.Label1)
        Me.GroupBox1.Controls.Add(Me.cboLAYER_AXIS)
        Me.GroupBox1.Controls.Add(Me.lstLAYER_Axis)
        Me.GroupBox1.ForeColor = System.Drawing.Color.White
        Me.GroupBox1.Location = New System.Drawing.Point(3, 31)
        Me.GroupBox1.Margin = New System.Windows.Forms.Padding(2, 2, 2, 2)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Padding = New System.Windows.Forms.Padding(2, 2, 2, 2)
        Me.GroupBox1.Size = New System.Drawing.Size(280, 154)
        Me.GroupBox1.TabIndex = 0
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Layer tim trục dầm"
        '
        'Button2
        '
        Me.Button2.BackColor = System.Drawing.Color.FromArgb(CType(CType(33, Byte), Integer), CType(CType(40, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.Button2.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Button2.ForeColor = System.Drawing.Color.White
        Me.Button2.Image = My.Resources.Resources.delete35
        Me.Button2.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.Button2.Location = New System.Drawing.Point(8, 90)
        Me.Button2.Margin = New System.Windows.Forms.Padding(2, 2, 2, 2)
        Me.Button2.Name = "Button2"
        Me.Button2.Size = New System.Drawing.Size(78, 32)
        Me.Button2.TabIndex = 67
        Me.Button2.Text = "Xóa"
        Me.Button2.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.Button2.UseVisualStyleBackColor = False
        '
        'Button1
        '
        Me.Button1.BackColor = System.Drawing.Color.FromArgb(CType(CType(33, Byte), Integer), CType(CType(40, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.Button1.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Button1.ForeColor = System.Drawing.Color.White
        Me.Button1.Image = My.Resources.Resources.add35
        Me.Button1.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.Button1.Location = New System.Drawing.Point(8, 49)
        Me.Button1.Margin = New System.Windows.Forms.Padding(2, 2, 2, 2)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(78, 32)
        Me.Button1.TabIndex = 66
        Me.Button1.Text = "Thêm"
        Me.Button1.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.Button1.UseVisualStyleBackColor = False
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.ForeColor = System.Drawing.Color.White
        Me.Label1.Location = New System.Drawing.Point(5, 24)
        Me.Label1.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(66, 13)
        Me.Label1.TabIndex = 65
        Me.Label1.Text = "- Chọn layer:"
        '
        'cboLAYER_AXIS
        '
        Me.cboLAYER_AXIS.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboLAYER_AXIS.FormattingEnabled = True
        Me.cboLAYER_AXIS.Location = New System.Drawing.Point(100, 22)
        Me.cboLAYER_AXIS.Margin = New System.Windows.Forms.Padding(2, 2, 2, 2)
        Me.cboLAYER_AXIS.Name = "cboLAYER_AXIS"
        Me.cboLAYER_AXIS.Size = New System.Drawing.Size(165, 21)
        Me.cboLAYER_AXIS.TabIndex = 4
        '
        'lstLAYER_Axis
        '
        Me.lstLAYER_Axis.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lstLAYER_Axis.ForeColor = System.Drawing.Color.Blue
        Me.lstLAYER_Axis.FormattingEnabled = True
        Me.lstLAYER_Axis.ItemHeight = 20
        Me.lstLAYER_Axis.Location = New System.Drawing.Point(100, 43)
        Me.lstLAYER_Axis.Margin = New System.Windows.Forms.Padding(2, 2, 2, 2)
        Me.lstLAYER_Axis.Name = "lstLAYER_Axis"
        Me.lstLAYER_Axis.Size = New System.Drawing.Size(165, 64)
        Me.lstLAYER_Axis.TabIndex = 0
        '
        'butAXIS_Del
        '
        Me.butAXIS_Del.Location = New System.Drawing.Point(93, 333)
        Me.butAXIS_Del.Margin = New System.Windows.Forms.Padding(2, 2, 2, 2)
        Me.butAXIS_Del.Name = "butAXIS_Del"
        Me.butAXIS_Del.Size = New System.Drawing.Size(34, 28)
        Me.butAXIS_Del.TabIndex = 4
        Me.butAXIS_Del.Text = "Xóa"
        Me.butAXIS_Del.UseVisualStyleBackColor = True
        '
        'butAXIS_Mod
        '
        Me.butAXIS_Mod.Location = New System.Drawing.Point(56, 333)
        Me.butAXIS_Mod.Margin = New System.Windows.Forms.Padding(2, 2, 2, 2)
        Me.butAXIS_Mod.Name = "butAXIS_Mod"
        Me.butAXIS_Mod.Size = New System.Drawing.Size(34, 28)
        Me.butAXIS_Mod.TabIndex = 3
        Me.butAXIS_Mod.Text = "Sửa"
        Me.butAXIS_Mod.UseVisualStyleBackColor = True
        '
        'butAXIS_Add
        '
        Me.butAXIS_Add.Location = New System.Drawing.Point(8, 333)
        Me.butAXIS_Add.Margin = New System.Windows.Forms.Padding(2, 2, 2, 2)
        Me.butAXIS_Add.Name = "butAXIS_Add"
        Me.butAXIS_Add.Size = New System.Drawing.Size(43, 28)
        Me.butAXIS_Add.TabIndex = 2
        Me.butAXIS_Add.Text = "Thêm"
        Me.butAXIS_Add.UseVisualStyleBackColor = True
        '
        'cboLAYER_BORDER
        '
        Me.cboLAYER_BORDER.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboLAYER_BORDER.FormattingEnabled = True
        Me.cboLAYER_BORDER.Location = New System.Drawing.Point(92, 22)
        Me.cboLAYER_BORDER.Margin = New System.Windows.Forms.Padding(2, 2, 2, 2)
        Me.cboLAYER_BORDER.Name = "cboLAYER_BORDER"
        Me.cboLAYER_BORDER.Size = New System.Drawing.Size(187, 21)
        Me.cboLAYER_BORDER.TabIndex = 5
        '
        'butBORDER_Del
        '
        Me.butBORDER_Del.Location = New System.Drawing.Point(334, 333)
        Me.butBORDER_Del.Margin = New System.Windows.Forms.Padding(2, 2, 2, 2)
        Me.butBORDER_Del.Name = "butBORDER_Del"
        Me.butBORDER_Del.Size = New System.Drawing.Size(34, 28)
        Me.butBORDER_Del.TabIndex = 4
        Me.butBORDER_Del.Text = "Xóa"
        Me.butBORDER_Del.UseVisualStyleBackColor = True
        '
        'butBORDER_Mod
        '
        Me.butBORDER_Mod.Location = New System.Drawing.Point(296, 333)
        Me.butBORDER_Mod.Margin = New System.Windows.Forms.Padding(2, 2, 2, 2)
        Me.butBORDER_Mod.Name = "butBORDER_Mod"
        Me.butBORDER_Mod.Size = New System.Drawing.Size(34, 28)
        Me.butBORDER_Mod.TabIndex = 3
        Me.butBORDER_Mod.Text = "Sửa"
        Me.butBORDER_Mod.UseVisualStyleBackColor = True
        '
        'butBORDER_Add
        '
        Me.butBORDER_Add.Location = New System.Drawing.Point(249, 333)
        Me.butBORDER_Add.Margin = New System.Windows.Forms.Padding(2, 2, 2, 2)
        Me.butBORDER_Add.Name = "butBORDER_Add"
        Me.butBORDER_Add.Size = New System.Drawing.Size(43, 28)
        Me.butBORDER_Add.TabIndex = 2
        Me.butBORDER_Add.Text = "Thêm"
        Me.butBORDER_Add.UseVisualStyleBackColor = True
        '
        'lstLAYER_Border
        '
        Me.lstLAYER_Border.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lstLAYER_Border.ForeColor = System.Drawing.Color.Blue
        Me.lstLAYER_Border.FormattingEnabled = True
        Me.lstLAYER_Border.ItemHeight = 20
        Me.lstLAYER_Border.Location = New System.Drawing.Point(92, 43)
        Me.lstLAYER_Border.Margin = New System.Windows.Forms.Padding(2, 2, 2, 2)
        Me.lstLAYER_Border.Name = "lstLAYER_Border"
        Me.lstLAYER_Border.Size = New System.Drawing.Size(187, 64)
        Me.lstLAYER_Border.TabIndex = 0
        '
        'butCancel
        '
        Me.butCancel.Location = New System.Drawing.Point(494, 320)
        Me.butCancel.Margin = New System.Windows.Forms.Padding(2, 2, 2, 2)
        Me.butCancel.Name = "butCancel"
        Me.butCancel.Size = New System.Drawing.Size(68, 31)
        Me.butCancel.TabIndex = 3
        Me.butCancel.Text = "Hủy bỏ"
        Me.butCancel.UseVisualStyleBackColor = True
        '
        'butOK
        '
        Me.butOK.Location = New System.Drawing.Point(494, 284)
        Me.butOK.Margin = New System.Windows.Forms.Padding(2, 2, 2, 2)
        Me.butOK.Name = "butOK"
        Me.butOK.Size = New System.Drawing.Size(68, 31)
        Me.butOK.TabIndex = 2
        Me.butOK.Text = "Đồng ý"
        Me.butOK.UseVisualStyleBackColor = True
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.ForeColor = System.Drawing.Color.White
        Me.Label7.Location = New System.Drawing.Point(2, 5)
        Me.Label7.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(124, 13)
        Me.Label7.TabIndex = 64
        Me.Label7.Text = "Concrete Slasb Design..."
        '
        'Panel1
        '
        Me.Panel1.BackColor = System.Drawing.Color.FromArgb(CType(CType(33, Byte), Integer), CType(CType(40, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.Panel1.Controls.Add(Me.Label7)
        Me.Panel1.Controls.Add(Me.btnThuNho)
        Me.Panel1.Controls.Add(Me.btnDong)
        Me.Panel1.Location = New System.Drawing.Point(3, 3)
        Me.Panel1.Margin = New System.Windows.Forms.Padding(2, 2, 2, 2)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(580, 23)
        Me.Panel1.TabIndex = 70
        '
        'btnThuNho
        '
        Me.btnThuNho.BackColor = System.Drawing.Color.DarkGreen
        Me.btnThuNho.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnThuNho.ForeColor = System.Drawing.Color.Olive
        Me.btnThuNho.Location = New System.Drawing.Point(530, 2)
        Me.btnThuNho.Margin = New System.Windows.Forms.Padding(2, 2, 2, 2)
        Me.btnThuNho.Name = "btnThuNho"
        Me.btnThuNho.Size = New System.Drawing.Size(22, 19)
        Me.btnThuNho.TabIndex = 38
        Me.btnThuNho.Text = "-"
        Me.btnThuNho.UseVisualStyleBackColor = False
        '
        'btnDong
        '
        Me.btnDong.BackColor = System.Drawing.Color.Maroon
        Me.btnDong.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnDong.ForeColor = System.Drawing.Color.Olive
        Me.btnDong.Location = New System.Drawing.Point(556, 2)
        Me.btnDong.Margin = New System.Windows.Forms.Padding(2, 2, 2, 2)
        Me.btnDong.Name = "btnDong"
        Me.btnDong.Size = New System.Drawing.Size(22, 19)
        Me.btnDong.TabIndex = 37
        Me.btnDong.Text = "x"
        Me.btnDong.UseVisualStyleBackColor = False
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.cboLAYER_BORDER)
        Me.GroupBox3.Controls.Add(Me.Button3)
        Me.GroupBox3.Controls.Add(Me.lstLAYER_Border)
        Me.GroupBox3.Controls.Add(Me.Button4)
        Me.GroupBox3.Controls.Add(Me.Label2)
        Me.GroupBox3.ForeColor = System.Drawing.Color.White
        Me.GroupBox3.Location = New System.Drawing.Point(290, 31)
        Me.GroupBox3.Margin = New System.Windows.Forms.Padding(2, 2, 2, 2)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Padding = New System.Windows.Forms.Padding(2, 2, 2, 2)
        Me.GroupBox3.Size = New System.Drawing.Size(292, 154)
        Me.GroupBox3.TabIndex = 71
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "Layer biên dầm"
        '
        'Button3
        '
        Me.Button3.BackColor = System.Drawing.Color.FromArgb(CType(CType(33, Byte), Integer), CType(CType(40, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.Button3.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Button3.ForeColor = System.Drawing.Color.White
        Me.Button3.Image = My.Resources.Resources.delete35
        Me.Button3.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.Button3.Location = New System.Drawing.Point(7, 89)
        Me.Button3.Margin = New System.Windows.Forms.Padding(2, 2, 2, 2)
        Me.Button3.Name = "Button3"
        Me.Button3.Size = New System.Drawing.Size(71, 32)
        Me.Button3.TabIndex = 67
        Me.Button3.Text = "Xóa"
        Me.Button3.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.Button3.UseVisualStyleBackColor = False
        '
        'Button4
        '
        Me.Button4.BackColor = System.Drawing.Color.FromArgb(CType(CType(33, Byte), Integer), CType(CType(40, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.Button4.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Button4.ForeColor = System.Drawing.Color.White
        Me.Button4.Image = My.Resources.Resources.add35
        Me.Button4.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.Button4.Location = New System.Drawing.Point(7, 48)
        Me.Button4.Margin = New System.Windows.Forms.Padding(2, 2, 2, 2)
        Me.Button4.Name = "Button4"
        Me.Button4.Size = New System.Drawing.Size(71, 32)
        Me.Button4.TabIndex = 66
        Me.Button4.Text = "Thêm"
        Me.Button4.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.Button4.UseVisualStyleBackColor = False
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.ForeColor = System.Drawing.Color.White
        Me.Label2.Location = New System.Drawing.Point(4, 24)
        Me.Label2.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(66, 13)
        Me.Label2.TabIndex = 65
        Me.Label2.Text = "- Chọn layer:"
        '
        'Button5
        '
        Me.Button5.BackColor = System.Drawing.Color.FromArgb(CType(CType(33, Byte), Integer), CType(CType(40, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.Button5.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Button5.ForeColor = System.Drawing.Color.White
        Me.Button5.Image = My.Resources.Resources.close
        Me.Button5.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.Button5.Location = New System.Drawing.Point(386, 196)
        Me.Button5.Margin = New System.Windows.Forms.Padding(2, 2, 2, 2)
        Me.Button5.Name = "Button5"
        Me.Button5.Size = New System.Drawing.Size(86, 32)
        Me.Button5.TabIndex = 73
        Me.Button5.Text = "Đóng"
        Me.Button5.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.Button5.UseVisualStyleBackColor = False
        '
        'Button6
        '
        Me.Button6.BackColor = System.Drawing.Color.FromArgb(CType(CType(33, Byte), Integer), CType(CType(40, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.Button6.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Button6.ForeColor = System.Drawing.Color.White
        Me.Button6.Image = My.Resources.Resources.Apply35
        Me.Button6.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.Button6.Location = New System.Drawing.Point(497, 196)
        Me.Button6.Margin = New System.Windows.Forms.Padding(2, 2, 2, 2)
        Me.Button6.Name = "Button6"
        Me.Button6.Size = New System.Drawing.Size(86, 32)
        Me.Button6.TabIndex = 72
        Me.Button6.Text = "Áp dụng"
        Me.Button6.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.Button6.UseVisualStyleBackColor = False
        '
        'frmThiet_Lap_Che_Do_Chon_Nhanh
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(59, Byte), Integer), CType(CType(68, Byte), Integer), CType(CType(83, Byte), Integer))
        Me.ClientSize = New System.Drawing.Size(593, 237)
        Me.Controls.Add(Me.Button5)
        Me.Controls.Add(Me.Button6)
        Me.Controls.Add(Me.GroupBox3)
        Me.Controls.Add(Me.butAXIS_Del)
        Me.Controls.Add(Me.butBORDER_Del)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.butBORDER_Add)
        Me.Controls.Add(Me.butCancel)
        Me.Controls.Add(Me.butAXIS_Add)
        Me.Controls.Add(Me.butAXIS_Mod)
        Me.Controls.Add(Me.butBORDER_Mod)
        Me.Controls.Add(Me.butOK)
        Me.Controls.Add(Me.GroupBox1)
        Me.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Margin = New System.Windows.Forms.Padding(2, 2, 2, 2)
        Me.MaximizeBox = False
        Me.Name = "frmThiet_Lap_Che_Do_Chon_Nhanh"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Thiết lập chế độ chọn nhanh"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox3.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents lstLAYER_Axis As System.Windows.Forms.ListBox
    Friend WithEvents butAXIS_Add As System.Windows.Forms.Button
    Friend WithEvents butAXIS_Mod As System.Windows.Forms.Button
    Friend WithEvents butAXIS_Del As System.Windows.Forms.Button
    Friend WithEvents butBORDER_Del As System.Windows.Forms.Button
    Friend WithEvents butBORDER_Mod As System.Windows.Forms.Button
    Friend WithEvents butBORDER_Add As System.Windows.Forms.Button
    Friend WithEvents lstLAYER_Border As System.Windows.Forms.ListBox
    Friend WithEvents butCancel As System.Windows.Forms.Button
    Friend WithEvents butOK As System.Windows.Forms.Button
    Friend WithEvents cboLAYER_AXIS As System.Windows.Forms.ComboBox
    Friend WithEvents cboLAYER_BORDER As System.Windows.Forms.ComboBox
    Friend WithEvents Button2 As System.Windows.Forms.Button
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents btnThuNho As System.Windows.Forms.Button
    Friend WithEvents btnDong As System.Windows.Forms.Button
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents Button3 As System.Windows.Forms.Button
    Friend WithEvents Button4 As System.Windows.Forms.Button
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Button5 As Button
    Friend WithEvents Button6 As Button
End Class
