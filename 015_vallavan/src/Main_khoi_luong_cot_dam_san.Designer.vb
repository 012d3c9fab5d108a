<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class Main_khoi_luong_cot_dam_san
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
        Dim DataGridViewCellStyle8 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle9 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle10 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle11 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle12 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle13 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Me.btn_Ex_Espro = New System.Windows.Forms.Button()
        Me.btn_copy_excel = New System.Windows.Forms.Button()
        Me.btn_IP_Khoi_luong = New System.Windows.Forms.Button()
        Me.btn_xuat_excel = New System.Windows.Forms.Button()
        Me.txt_tong_gia_tri_cong_trinh = New System.Windows.Forms.TextBox()
        Me.Data123 = New System.Windows.Forms.DataGridView()
        Me.STT = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.NoiDung = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DonVi = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Cong = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.dongia = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.thanhtien = New System.Windows.Forms.DataGridViewTextBoxColumn()
        CType(Me.Data123, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'btn_Ex_Espro
        '
        Me.btn_Ex_Espro.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btn_Ex_Espro.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.btn_Ex_Espro.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btn_Ex_Espro.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btn_Ex_Espro.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btn_Ex_Espro.ForeColor = System.Drawing.Color.Black
        Me.btn_Ex_Espro.Image = My.Resources.Resources._30x30
        Me.btn_Ex_Espro.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btn_Ex_Espro.Location = New System.Drawing.Point(1054, 546)
        Me.btn_Ex_Espro.Name = "btn_Ex_Espro"
        Me.btn_Ex_Espro.Size = New System.Drawing.Size(115, 40)
        Me.btn_Ex_Espro.TabIndex = 255
        Me.btn_Ex_Espro.Text = "Xuất ESPro"
        Me.btn_Ex_Espro.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.btn_Ex_Espro.UseVisualStyleBackColor = False
        '
        'btn_copy_excel
        '
        Me.btn_copy_excel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btn_copy_excel.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.btn_copy_excel.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btn_copy_excel.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btn_copy_excel.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btn_copy_excel.ForeColor = System.Drawing.Color.Black
        Me.btn_copy_excel.Image = My.Resources.Resources.export1
        Me.btn_copy_excel.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btn_copy_excel.Location = New System.Drawing.Point(908, 546)
        Me.btn_copy_excel.Name = "btn_copy_excel"
        Me.btn_copy_excel.Size = New System.Drawing.Size(115, 40)
        Me.btn_copy_excel.TabIndex = 254
        Me.btn_copy_excel.Text = "Copy to Excel"
        Me.btn_copy_excel.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.btn_copy_excel.UseVisualStyleBackColor = False
        '
        'btn_IP_Khoi_luong
        '
        Me.btn_IP_Khoi_luong.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btn_IP_Khoi_luong.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.btn_IP_Khoi_luong.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btn_IP_Khoi_luong.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btn_IP_Khoi_luong.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btn_IP_Khoi_luong.ForeColor = System.Drawing.Color.Black
        Me.btn_IP_Khoi_luong.Image = My.Resources.Resources.MMU_201_CE6E016x16
        Me.btn_IP_Khoi_luong.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btn_IP_Khoi_luong.Location = New System.Drawing.Point(616, 546)
        Me.btn_IP_Khoi_luong.Name = "btn_IP_Khoi_luong"
        Me.btn_IP_Khoi_luong.Size = New System.Drawing.Size(115, 40)
        Me.btn_IP_Khoi_luong.TabIndex = 253
        Me.btn_IP_Khoi_luong.Text = "        Lấy khối lượng từ bản vẽ"
        Me.btn_IP_Khoi_luong.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.btn_IP_Khoi_luong.UseVisualStyleBackColor = False
        '
        'btn_xuat_excel
        '
        Me.btn_xuat_excel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btn_xuat_excel.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.btn_xuat_excel.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btn_xuat_excel.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btn_xuat_excel.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btn_xuat_excel.ForeColor = System.Drawing.Color.Black
        Me.btn_xuat_excel.Image = My.Resources.Resources.excel
        Me.btn_xuat_excel.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btn_xuat_excel.Location = New System.Drawing.Point(762, 546)
        Me.btn_xuat_excel.Name = "btn_xuat_excel"
        Me.btn_xuat_excel.Size = New System.Drawing.Size(115, 40)
        Me.btn_xuat_excel.TabIndex = 252
        Me.btn_xuat_excel.Text = "Xuất ra Excel"
        Me.btn_xuat_excel.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.btn_xuat_excel.UseVisualStyleBackColor = False
        '
        'txt_tong_gia_tri_cong_trinh
        '
        Me.txt_tong_gia_tri_cong_trinh.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txt_tong_gia_tri_cong_trinh.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_tong_gia_tri_cong_trinh.ForeColor = System.Drawing.Color.Tomato
        Me.txt_tong_gia_tri_cong_trinh.Location = New System.Drawing.Point(11, 518)
        Me.txt_tong_gia_tri_cong_trinh.Name = "txt_tong_gia_tri_cong_trinh"
        Me.txt_tong_gia_tri_cong_trinh.Size = New System.Drawing.Size(1158, 21)
        Me.txt_tong_gia_tri_cong_trinh.TabIndex = 251
        Me.txt_tong_gia_tri_cong_trinh.Text = "Tổng giá trị phần thang là:"
        Me.txt_tong_gia_tri_cong_trinh.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Data123
        '
        Me.Data123.AllowUserToAddRows = False
        Me.Data123.AllowUserToDeleteRows = False
        Me.Data123.AllowUserToOrderColumns = True
        Me.Data123.AllowUserToResizeRows = False
        Me.Data123.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Data123.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.Data123.ColumnHeadersVisible = False
        Me.Data123.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.STT, Me.NoiDung, Me.DonVi, Me.Cong, Me.dongia, Me.thanhtien})
        Me.Data123.Location = New System.Drawing.Point(11, 11)
        Me.Data123.Margin = New System.Windows.Forms.Padding(2)
        Me.Data123.Name = "Data123"
        Me.Data123.RowHeadersVisible = False
        Me.Data123.RowHeadersWidth = 62
        Me.Data123.RowTemplate.Height = 28
        Me.Data123.Size = New System.Drawing.Size(1159, 502)
        Me.Data123.TabIndex = 250
        '
        'STT
        '
        DataGridViewCellStyle8.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        Me.STT.DefaultCellStyle = DataGridViewCellStyle8
        Me.STT.HeaderText = "STT"
        Me.STT.MinimumWidth = 8
        Me.STT.Name = "STT"
        Me.STT.Width = 80
        '
        'NoiDung
        '
        Me.NoiDung.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        DataGridViewCellStyle9.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        Me.NoiDung.DefaultCellStyle = DataGridViewCellStyle9
        Me.NoiDung.HeaderText = "Nội Dung"
        Me.NoiDung.MinimumWidth = 8
        Me.NoiDung.Name = "NoiDung"
        '
        'DonVi
        '
        DataGridViewCellStyle10.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        Me.DonVi.DefaultCellStyle = DataGridViewCellStyle10
        Me.DonVi.HeaderText = "Đơn vị"
        Me.DonVi.MinimumWidth = 8
        Me.DonVi.Name = "DonVi"
        Me.DonVi.Width = 80
        '
        'Cong
        '
        DataGridViewCellStyle11.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        Me.Cong.DefaultCellStyle = DataGridViewCellStyle11
        Me.Cong.HeaderText = "Cộng"
        Me.Cong.MinimumWidth = 8
        Me.Cong.Name = "Cong"
        '
        'dongia
        '
        DataGridViewCellStyle12.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        Me.dongia.DefaultCellStyle = DataGridViewCellStyle12
        Me.dongia.HeaderText = "Đơn giá"
        Me.dongia.Name = "dongia"
        Me.dongia.Width = 150
        '
        'thanhtien
        '
        DataGridViewCellStyle13.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        Me.thanhtien.DefaultCellStyle = DataGridViewCellStyle13
        Me.thanhtien.HeaderText = "Thành tiền"
        Me.thanhtien.Name = "thanhtien"
        Me.thanhtien.Width = 150
        '
        'Main_khoi_luong_cot_dam_san
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(59, Byte), Integer), CType(CType(68, Byte), Integer), CType(CType(83, Byte), Integer))
        Me.ClientSize = New System.Drawing.Size(1181, 594)
        Me.Controls.Add(Me.btn_Ex_Espro)
        Me.Controls.Add(Me.btn_copy_excel)
        Me.Controls.Add(Me.btn_IP_Khoi_luong)
        Me.Controls.Add(Me.btn_xuat_excel)
        Me.Controls.Add(Me.txt_tong_gia_tri_cong_trinh)
        Me.Controls.Add(Me.Data123)
        Me.MaximizeBox = False
        Me.Name = "Main_khoi_luong_cot_dam_san"
        Me.Text = "sxCAD-Xuất khối lượng dầm | www.vendor.example"
        CType(Me.Data123, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents btn_Ex_Espro As Button
    Friend WithEvents btn_copy_excel As Button
    Friend WithEvents btn_IP_Khoi_luong As Button
    Friend WithEvents btn_xuat_excel As Button
    Friend WithEvents txt_tong_gia_tri_cong_trinh As TextBox
    Friend WithEvents Data123 As DataGridView
    Friend WithEvents STT As DataGridViewTextBoxColumn
    Friend WithEvents NoiDung As DataGridViewTextBoxColumn
    Friend WithEvents DonVi As DataGridViewTextBoxColumn
    Friend WithEvents Cong As DataGridViewTextBoxColumn
    Friend WithEvents dongia As DataGridViewTextBoxColumn
    Friend WithEvents thanhtien As DataGridViewTextBoxColumn
End Class
