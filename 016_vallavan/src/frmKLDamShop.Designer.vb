<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmKLDamShop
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmKLDamShop))
        Dim DataGridViewCellStyle1 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle2 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle3 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle4 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle5 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle6 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Me.txt_tong_gia_tri_cong_trinh = New System.Windows.Forms.TextBox()
        Me.btn_Ex_Espro = New System.Windows.Forms.Button()
        Me.btn_copy_excel = New System.Windows.Forms.Button()
        Me.btn_xuat_excel = New System.Windows.Forms.Button()
        Me.Data123 = New System.Windows.Forms.DataGridView()
        Me.STT = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Mahieu = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.NoiDung = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DonVi = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Cong = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.dongia = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.thanhtien = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ten = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.sl = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Dai = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.rong = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.cao = New System.Windows.Forms.DataGridViewTextBoxColumn()
        CType(Me.Data123, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'txt_tong_gia_tri_cong_trinh
        '
        Me.txt_tong_gia_tri_cong_trinh.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txt_tong_gia_tri_cong_trinh.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_tong_gia_tri_cong_trinh.ForeColor = System.Drawing.Color.Tomato
        Me.txt_tong_gia_tri_cong_trinh.Location = New System.Drawing.Point(13, 496)
        Me.txt_tong_gia_tri_cong_trinh.Name = "txt_tong_gia_tri_cong_trinh"
        Me.txt_tong_gia_tri_cong_trinh.Size = New System.Drawing.Size(1212, 21)
        Me.txt_tong_gia_tri_cong_trinh.TabIndex = 256
        Me.txt_tong_gia_tri_cong_trinh.Text = "Tổng giá trị phần móng là:"
        Me.txt_tong_gia_tri_cong_trinh.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'btn_Ex_Espro
        '
        Me.btn_Ex_Espro.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.btn_Ex_Espro.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btn_Ex_Espro.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btn_Ex_Espro.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btn_Ex_Espro.ForeColor = System.Drawing.Color.Black
        Me.btn_Ex_Espro.Image = CType(resources.GetObject("btn_Ex_Espro.Image"), System.Drawing.Image)
        Me.btn_Ex_Espro.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btn_Ex_Espro.Location = New System.Drawing.Point(1122, 534)
        Me.btn_Ex_Espro.Name = "btn_Ex_Espro"
        Me.btn_Ex_Espro.Size = New System.Drawing.Size(102, 40)
        Me.btn_Ex_Espro.TabIndex = 254
        Me.btn_Ex_Espro.Text = "Xuất ESPro"
        Me.btn_Ex_Espro.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.btn_Ex_Espro.UseVisualStyleBackColor = False
        '
        'btn_copy_excel
        '
        Me.btn_copy_excel.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.btn_copy_excel.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btn_copy_excel.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btn_copy_excel.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btn_copy_excel.ForeColor = System.Drawing.Color.Black
        Me.btn_copy_excel.Image = CType(resources.GetObject("btn_copy_excel.Image"), System.Drawing.Image)
        Me.btn_copy_excel.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btn_copy_excel.Location = New System.Drawing.Point(972, 534)
        Me.btn_copy_excel.Name = "btn_copy_excel"
        Me.btn_copy_excel.Size = New System.Drawing.Size(113, 40)
        Me.btn_copy_excel.TabIndex = 253
        Me.btn_copy_excel.Text = "Copy to Excel"
        Me.btn_copy_excel.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.btn_copy_excel.UseVisualStyleBackColor = False
        '
        'btn_xuat_excel
        '
        Me.btn_xuat_excel.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.btn_xuat_excel.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btn_xuat_excel.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btn_xuat_excel.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btn_xuat_excel.ForeColor = System.Drawing.Color.Black
        Me.btn_xuat_excel.Image = CType(resources.GetObject("btn_xuat_excel.Image"), System.Drawing.Image)
        Me.btn_xuat_excel.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btn_xuat_excel.Location = New System.Drawing.Point(840, 534)
        Me.btn_xuat_excel.Name = "btn_xuat_excel"
        Me.btn_xuat_excel.Size = New System.Drawing.Size(95, 40)
        Me.btn_xuat_excel.TabIndex = 251
        Me.btn_xuat_excel.Text = "Xuất ra Excel"
        Me.btn_xuat_excel.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.btn_xuat_excel.UseVisualStyleBackColor = False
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
        Me.Data123.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.STT, Me.Mahieu, Me.NoiDung, Me.DonVi, Me.Cong, Me.dongia, Me.thanhtien, Me.ten, Me.sl, Me.Dai, Me.rong, Me.cao})
        Me.Data123.Location = New System.Drawing.Point(13, 11)
        Me.Data123.Margin = New System.Windows.Forms.Padding(2)
        Me.Data123.Name = "Data123"
        Me.Data123.RowHeadersVisible = False
        Me.Data123.RowHeadersWidth = 62
        Me.Data123.RowTemplate.Height = 28
        Me.Data123.Size = New System.Drawing.Size(1211, 480)
        Me.Data123.TabIndex = 257
        '
        'STT
        '
        DataGridViewCellStyle1.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        Me.STT.DefaultCellStyle = DataGridViewCellStyle1
        Me.STT.HeaderText = "STT"
        Me.STT.MinimumWidth = 8
        Me.STT.Name = "STT"
        Me.STT.Width = 50
        '
        'Mahieu
        '
        Me.Mahieu.HeaderText = "Mã hiệu"
        Me.Mahieu.Name = "Mahieu"
        Me.Mahieu.Width = 80
        '
        'NoiDung
        '
        Me.NoiDung.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        DataGridViewCellStyle2.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        Me.NoiDung.DefaultCellStyle = DataGridViewCellStyle2
        Me.NoiDung.HeaderText = "Nội Dung"
        Me.NoiDung.MinimumWidth = 8
        Me.NoiDung.Name = "NoiDung"
        '
        'DonVi
        '
        DataGridViewCellStyle3.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        Me.DonVi.DefaultCellStyle = DataGridViewCellStyle3
        Me.DonVi.HeaderText = "Đơn vị"
        Me.DonVi.MinimumWidth = 8
        Me.DonVi.Name = "DonVi"
        Me.DonVi.Width = 60
        '
        'Cong
        '
        DataGridViewCellStyle4.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        Me.Cong.DefaultCellStyle = DataGridViewCellStyle4
        Me.Cong.HeaderText = "Cộng"
        Me.Cong.MinimumWidth = 8
        Me.Cong.Name = "Cong"
        Me.Cong.Width = 80
        '
        'dongia
        '
        DataGridViewCellStyle5.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        Me.dongia.DefaultCellStyle = DataGridViewCellStyle5
        Me.dongia.HeaderText = "Đơn giá"
        Me.dongia.Name = "dongia"
        Me.dongia.Width = 80
        '
        'thanhtien
        '
        DataGridViewCellStyle6.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        Me.thanhtien.DefaultCellStyle = DataGridViewCellStyle6
        Me.thanhtien.HeaderText = "Thành tiền"
        Me.thanhtien.Name = "thanhtien"
        '
        'ten
        '
        Me.ten.HeaderText = "Tên"
        Me.ten.Name = "ten"
        '
        'sl
        '
        Me.sl.HeaderText = "Số lượng"
        Me.sl.Name = "sl"
        Me.sl.Width = 80
        '
        'Dai
        '
        Me.Dai.HeaderText = "Dài"
        Me.Dai.Name = "Dai"
        Me.Dai.Width = 80
        '
        'rong
        '
        Me.rong.HeaderText = "Rộng"
        Me.rong.Name = "rong"
        Me.rong.Width = 80
        '
        'cao
        '
        Me.cao.HeaderText = "Cao"
        Me.cao.Name = "cao"
        Me.cao.Width = 80
        '
        'frmKLDamShop
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(59, Byte), Integer), CType(CType(68, Byte), Integer), CType(CType(83, Byte), Integer))
        Me.ClientSize = New System.Drawing.Size(1236, 595)
        Me.Controls.Add(Me.Data123)
        Me.Controls.Add(Me.txt_tong_gia_tri_cong_trinh)
        Me.Controls.Add(Me.btn_Ex_Espro)
        Me.Controls.Add(Me.btn_copy_excel)
        Me.Controls.Add(Me.btn_xuat_excel)
        Me.Name = "frmKLDamShop"
        Me.Text = "sxCAD- Khối lượng dầm - shop | www.sample-cad.example"
        CType(Me.Data123, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents txt_tong_gia_tri_cong_trinh As TextBox
    Friend WithEvents btn_Ex_Espro As Button
    Friend WithEvents btn_copy_excel As Button
    Friend WithEvents btn_xuat_excel As Button
    Friend WithEvents Data123 As DataGridView
    Friend WithEvents STT As DataGridViewTextBoxColumn
    Friend WithEvents Mahieu As DataGridViewTextBoxColumn
    Friend WithEvents NoiDung As DataGridViewTextBoxColumn
    Friend WithEvents DonVi As DataGridViewTextBoxColumn
    Friend WithEvents Cong As DataGridViewTextBoxColumn
    Friend WithEvents dongia As DataGridViewTextBoxColumn
    Friend WithEvents thanhtien As DataGridViewTextBoxColumn
    Friend WithEvents ten As DataGridViewTextBoxColumn
    Friend WithEvents sl As DataGridViewTextBoxColumn
    Friend WithEvents Dai As DataGridViewTextBoxColumn
    Friend WithEvents rong As DataGridViewTextBoxColumn
    Friend WithEvents cao As DataGridViewTextBoxColumn
End Class
