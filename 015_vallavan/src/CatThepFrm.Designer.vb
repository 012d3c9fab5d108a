<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class CatThepFrm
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(CatThepFrm))
        Me.lbl_L3 = New System.Windows.Forms.Label()
        Me.lbl_L2 = New System.Windows.Forms.Label()
        Me.lbl_L1 = New System.Windows.Forms.Label()
        Me.NoiChong = New System.Windows.Forms.TextBox()
        Me.tyleL = New System.Windows.Forms.TextBox()
        Me.Lmax = New System.Windows.Forms.TextBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.PhuongAnCatThep = New System.Windows.Forms.ComboBox()
        Me.btn_mac_dinh = New System.Windows.Forms.Button()
        Me.btn_DongY = New System.Windows.Forms.Button()
        Me.chon_bang_cat_Thep = New System.Windows.Forms.Button()
        Me.CatThep_Excel = New System.Windows.Forms.Button()
        Me.XuatBang_Excel = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'lbl_L3
        '
        Me.lbl_L3.AutoSize = True
        Me.lbl_L3.ForeColor = System.Drawing.Color.White
        Me.lbl_L3.Location = New System.Drawing.Point(12, 84)
        Me.lbl_L3.Name = "lbl_L3"
        Me.lbl_L3.Size = New System.Drawing.Size(138, 13)
        Me.lbl_L3.TabIndex = 136
        Me.lbl_L3.Text = "- Chiều dài đoạn nối chồng:"
        '
        'lbl_L2
        '
        Me.lbl_L2.AutoSize = True
        Me.lbl_L2.ForeColor = System.Drawing.Color.White
        Me.lbl_L2.Location = New System.Drawing.Point(12, 54)
        Me.lbl_L2.Name = "lbl_L2"
        Me.lbl_L2.Size = New System.Drawing.Size(211, 13)
        Me.lbl_L2.TabIndex = 135
        Me.lbl_L2.Text = "- Độ lệch cho phép của thanh thép cắt (%):"
        '
        'lbl_L1
        '
        Me.lbl_L1.AutoSize = True
        Me.lbl_L1.ForeColor = System.Drawing.Color.White
        Me.lbl_L1.Location = New System.Drawing.Point(12, 23)
        Me.lbl_L1.Name = "lbl_L1"
        Me.lbl_L1.Size = New System.Drawing.Size(172, 13)
        Me.lbl_L1.TabIndex = 134
        Me.lbl_L1.Text = "- Chiều dài thanh thép lớn nhất (m):"
        '
        'NoiChong
        '
        Me.NoiChong.Location = New System.Drawing.Point(229, 80)
        Me.NoiChong.Name = "NoiChong"
        Me.NoiChong.Size = New System.Drawing.Size(175, 20)
        Me.NoiChong.TabIndex = 133
        Me.NoiChong.Text = "30"
        '
        'tyleL
        '
        Me.tyleL.Location = New System.Drawing.Point(229, 50)
        Me.tyleL.Name = "tyleL"
        Me.tyleL.Size = New System.Drawing.Size(175, 20)
        Me.tyleL.TabIndex = 132
        Me.tyleL.Text = "0.25"
        '
        'Lmax
        '
        Me.Lmax.Location = New System.Drawing.Point(229, 20)
        Me.Lmax.Name = "Lmax"
        Me.Lmax.Size = New System.Drawing.Size(175, 20)
        Me.Lmax.TabIndex = 131
        Me.Lmax.Text = "11.7"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.ForeColor = System.Drawing.Color.White
        Me.Label1.Location = New System.Drawing.Point(12, 115)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(110, 13)
        Me.Label1.TabIndex = 138
        Me.Label1.Text = "- Phương án cắt thép:"
        '
        'PhuongAnCatThep
        '
        Me.PhuongAnCatThep.FormattingEnabled = True
        Me.PhuongAnCatThep.Items.AddRange(New Object() {"Không tận dụng đoạn thừa", "Tận dụng đoạn thừa"})
        Me.PhuongAnCatThep.Location = New System.Drawing.Point(229, 112)
        Me.PhuongAnCatThep.Name = "PhuongAnCatThep"
        Me.PhuongAnCatThep.Size = New System.Drawing.Size(175, 21)
        Me.PhuongAnCatThep.TabIndex = 139
        Me.PhuongAnCatThep.Text = "Tận dụng đoạn thừa"
        '
        'btn_mac_dinh
        '
        Me.btn_mac_dinh.BackColor = System.Drawing.Color.FromArgb(CType(CType(33, Byte), Integer), CType(CType(40, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.btn_mac_dinh.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btn_mac_dinh.ForeColor = System.Drawing.Color.White
        Me.btn_mac_dinh.Image = CType(resources.GetObject("btn_mac_dinh.Image"), System.Drawing.Image)
        Me.btn_mac_dinh.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btn_mac_dinh.Location = New System.Drawing.Point(422, 20)
        Me.btn_mac_dinh.Name = "btn_mac_dinh"
        Me.btn_mac_dinh.Size = New System.Drawing.Size(84, 40)
        Me.btn_mac_dinh.TabIndex = 141
        Me.btn_mac_dinh.Text = "     Mặc định"
        Me.btn_mac_dinh.UseVisualStyleBackColor = False
        '
        'btn_DongY
        '
        Me.btn_DongY.BackColor = System.Drawing.Color.FromArgb(CType(CType(33, Byte), Integer), CType(CType(40, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.btn_DongY.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btn_DongY.ForeColor = System.Drawing.Color.White
        Me.btn_DongY.Image = CType(resources.GetObject("btn_DongY.Image"), System.Drawing.Image)
        Me.btn_DongY.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btn_DongY.Location = New System.Drawing.Point(422, 93)
        Me.btn_DongY.Name = "btn_DongY"
        Me.btn_DongY.Size = New System.Drawing.Size(84, 40)
        Me.btn_DongY.TabIndex = 140
        Me.btn_DongY.Text = "Đồng ý"
        Me.btn_DongY.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.btn_DongY.UseVisualStyleBackColor = False
        '
        'chon_bang_cat_Thep
        '
        Me.chon_bang_cat_Thep.BackColor = System.Drawing.Color.FromArgb(CType(CType(33, Byte), Integer), CType(CType(40, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.chon_bang_cat_Thep.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.chon_bang_cat_Thep.ForeColor = System.Drawing.Color.White
        Me.chon_bang_cat_Thep.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.chon_bang_cat_Thep.Location = New System.Drawing.Point(229, 149)
        Me.chon_bang_cat_Thep.Name = "chon_bang_cat_Thep"
        Me.chon_bang_cat_Thep.Size = New System.Drawing.Size(175, 53)
        Me.chon_bang_cat_Thep.TabIndex = 142
        Me.chon_bang_cat_Thep.Text = "Chọn bảng thống kê cắt thép"
        Me.chon_bang_cat_Thep.UseVisualStyleBackColor = False
        '
        'CatThep_Excel
        '
        Me.CatThep_Excel.BackColor = System.Drawing.Color.FromArgb(CType(CType(33, Byte), Integer), CType(CType(40, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.CatThep_Excel.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.CatThep_Excel.ForeColor = System.Drawing.Color.White
        Me.CatThep_Excel.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.CatThep_Excel.Location = New System.Drawing.Point(125, 149)
        Me.CatThep_Excel.Name = "CatThep_Excel"
        Me.CatThep_Excel.Size = New System.Drawing.Size(84, 53)
        Me.CatThep_Excel.TabIndex = 143
        Me.CatThep_Excel.Text = "Cắt thép Excel"
        Me.CatThep_Excel.UseVisualStyleBackColor = False
        '
        'XuatBang_Excel
        '
        Me.XuatBang_Excel.BackColor = System.Drawing.Color.FromArgb(CType(CType(33, Byte), Integer), CType(CType(40, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.XuatBang_Excel.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.XuatBang_Excel.ForeColor = System.Drawing.Color.White
        Me.XuatBang_Excel.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.XuatBang_Excel.Location = New System.Drawing.Point(422, 149)
        Me.XuatBang_Excel.Name = "XuatBang_Excel"
        Me.XuatBang_Excel.Size = New System.Drawing.Size(84, 53)
        Me.XuatBang_Excel.TabIndex = 144
        Me.XuatBang_Excel.Text = "Xuất bảng Excel"
        Me.XuatBang_Excel.UseVisualStyleBackColor = False
        '
        'CatThepFrm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(59, Byte), Integer), CType(CType(68, Byte), Integer), CType(CType(83, Byte), Integer))
        Me.ClientSize = New System.Drawing.Size(518, 214)
        Me.Controls.Add(Me.XuatBang_Excel)
        Me.Controls.Add(Me.CatThep_Excel)
        Me.Controls.Add(Me.chon_bang_cat_Thep)
        Me.Controls.Add(Me.btn_mac_dinh)
        Me.Controls.Add(Me.btn_DongY)
        Me.Controls.Add(Me.PhuongAnCatThep)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.lbl_L3)
        Me.Controls.Add(Me.lbl_L2)
        Me.Controls.Add(Me.lbl_L1)
        Me.Controls.Add(Me.NoiChong)
        Me.Controls.Add(Me.tyleL)
        Me.Controls.Add(Me.Lmax)
        Me.Name = "CatThepFrm"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "sxCAD-Tối ưu - Diễn họa cắt thép | www.cadtools.example"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents lbl_L3 As Label
    Friend WithEvents lbl_L2 As Label
    Friend WithEvents lbl_L1 As Label
    Friend WithEvents NoiChong As TextBox
    Friend WithEvents tyleL As TextBox
    Friend WithEvents Lmax As TextBox
    Friend WithEvents Label1 As Label
    Friend WithEvents PhuongAnCatThep As ComboBox
    Friend WithEvents btn_mac_dinh As Button
    Friend WithEvents btn_DongY As Button
    Friend WithEvents chon_bang_cat_Thep As Button
    Friend WithEvents CatThep_Excel As Button
    Friend WithEvents XuatBang_Excel As Button
End Class
