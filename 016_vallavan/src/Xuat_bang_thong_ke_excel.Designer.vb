<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Xuat_bang_thong_ke_excel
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
        Me.Data_BTK = New System.Windows.Forms.DataGridView()
        Me.STT = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column1 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column2 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column3 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column4 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column5 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column6 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.GroupBox6 = New System.Windows.Forms.GroupBox()
        Me.pic_vallaVan = New System.Windows.Forms.PictureBox()
        Me.pic_youtube = New System.Windows.Forms.PictureBox()
        Me.pic_zalo = New System.Windows.Forms.PictureBox()
        Me.Pic_facebook = New System.Windows.Forms.PictureBox()
        Me.btn_copy_excel = New System.Windows.Forms.Button()
        Me.btn_chon_BTK = New System.Windows.Forms.Button()
        Me.btn_xuat_excel = New System.Windows.Forms.Button()
        Me.btn_autocad = New System.Windows.Forms.Button()
        CType(Me.Data_BTK, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox6.SuspendLayout()
        CType(Me.pic_vallaVan, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.pic_youtube, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.pic_zalo, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Pic_facebook, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'Data_BTK
        '
        Me.Data_BTK.AllowUserToAddRows = False
        Me.Data_BTK.AllowUserToDeleteRows = False
        Me.Data_BTK.AllowUserToOrderColumns = True
        Me.Data_BTK.AllowUserToResizeRows = False
        Me.Data_BTK.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Data_BTK.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.AllCells
        Me.Data_BTK.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.Data_BTK.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.STT, Me.Column1, Me.Column2, Me.Column3, Me.Column4, Me.Column5, Me.Column6})
        Me.Data_BTK.Location = New System.Drawing.Point(11, 11)
        Me.Data_BTK.Margin = New System.Windows.Forms.Padding(2)
        Me.Data_BTK.Name = "Data_BTK"
        Me.Data_BTK.RowHeadersVisible = False
        Me.Data_BTK.RowHeadersWidth = 62
        Me.Data_BTK.RowTemplate.Height = 28
        Me.Data_BTK.Size = New System.Drawing.Size(801, 571)
        Me.Data_BTK.TabIndex = 1
        '
        'STT
        '
        Me.STT.HeaderText = "STT"
        Me.STT.MinimumWidth = 8
        Me.STT.Name = "STT"
        Me.STT.Width = 53
        '
        'Column1
        '
        Me.Column1.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.Column1.HeaderText = "Đường kính (mm)"
        Me.Column1.MinimumWidth = 8
        Me.Column1.Name = "Column1"
        '
        'Column2
        '
        Me.Column2.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.Column2.HeaderText = "Chiều dài thanh thép (mm)"
        Me.Column2.MinimumWidth = 8
        Me.Column2.Name = "Column2"
        '
        'Column3
        '
        Me.Column3.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.Column3.HeaderText = "Số lượng một cấu kiện"
        Me.Column3.MinimumWidth = 8
        Me.Column3.Name = "Column3"
        '
        'Column4
        '
        Me.Column4.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.Column4.HeaderText = "Số lượng toàn bộ"
        Me.Column4.MinimumWidth = 8
        Me.Column4.Name = "Column4"
        '
        'Column5
        '
        Me.Column5.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.Column5.HeaderText = "Tổng chiều dài (m)"
        Me.Column5.MinimumWidth = 8
        Me.Column5.Name = "Column5"
        '
        'Column6
        '
        Me.Column6.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.Column6.HeaderText = "Trọng lượng (kg)"
        Me.Column6.MinimumWidth = 8
        Me.Column6.Name = "Column6"
        '
        'GroupBox6
        '
        Me.GroupBox6.Controls.Add(Me.pic_vallaVan)
        Me.GroupBox6.Controls.Add(Me.pic_youtube)
        Me.GroupBox6.Controls.Add(Me.pic_zalo)
        Me.GroupBox6.Controls.Add(Me.Pic_facebook)
        Me.GroupBox6.ForeColor = System.Drawing.Color.White
        Me.GroupBox6.Location = New System.Drawing.Point(822, 6)
        Me.GroupBox6.Margin = New System.Windows.Forms.Padding(2)
        Me.GroupBox6.Name = "GroupBox6"
        Me.GroupBox6.Padding = New System.Windows.Forms.Padding(2)
        Me.GroupBox6.Size = New System.Drawing.Size(157, 156)
        Me.GroupBox6.TabIndex = 113
        Me.GroupBox6.TabStop = False
        Me.GroupBox6.Text = "Kết nối với vallaVan"
        '
        'pic_vallaVan
        '
        Me.pic_vallaVan.Image = My.Resources.Resources.Logo2
        Me.pic_vallaVan.Location = New System.Drawing.Point(22, 25)
        Me.pic_vallaVan.Margin = New System.Windows.Forms.Padding(2)
        Me.pic_vallaVan.Name = "pic_vallaVan"
        Me.pic_vallaVan.Size = New System.Drawing.Size(50, 50)
        Me.pic_vallaVan.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.pic_vallaVan.TabIndex = 97
        Me.pic_vallaVan.TabStop = False
        '
        'pic_youtube
        '
        Me.pic_youtube.Image = My.Resources.Resources.youtube1
        Me.pic_youtube.Location = New System.Drawing.Point(91, 90)
        Me.pic_youtube.Margin = New System.Windows.Forms.Padding(2)
        Me.pic_youtube.Name = "pic_youtube"
        Me.pic_youtube.Size = New System.Drawing.Size(50, 50)
        Me.pic_youtube.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.pic_youtube.TabIndex = 96
        Me.pic_youtube.TabStop = False
        '
        'pic_zalo
        '
        Me.pic_zalo.Image = My.Resources.Resources._65d9beda2498cdc69489
        Me.pic_zalo.Location = New System.Drawing.Point(91, 25)
        Me.pic_zalo.Margin = New System.Windows.Forms.Padding(2)
        Me.pic_zalo.Name = "pic_zalo"
        Me.pic_zalo.Size = New System.Drawing.Size(50, 50)
        Me.pic_zalo.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.pic_zalo.TabIndex = 98
        Me.pic_zalo.TabStop = False
        '
        'Pic_facebook
        '
        Me.Pic_facebook.Image = My.Resources.Resources.Facebook_Logo__2019_
        Me.Pic_facebook.Location = New System.Drawing.Point(22, 90)
        Me.Pic_facebook.Margin = New System.Windows.Forms.Padding(2)
        Me.Pic_facebook.Name = "Pic_facebook"
        Me.Pic_facebook.Size = New System.Drawing.Size(50, 50)
        Me.Pic_facebook.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.Pic_facebook.TabIndex = 95
        Me.Pic_facebook.TabStop = False
        '
        'btn_copy_excel
        '
        Me.btn_copy_excel.BackColor = System.Drawing.Color.FromArgb(CType(CType(33, Byte), Integer), CType(CType(40, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.btn_copy_excel.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btn_copy_excel.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btn_copy_excel.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btn_copy_excel.ForeColor = System.Drawing.Color.White
        Me.btn_copy_excel.Location = New System.Drawing.Point(844, 486)
        Me.btn_copy_excel.Name = "btn_copy_excel"
        Me.btn_copy_excel.Size = New System.Drawing.Size(115, 40)
        Me.btn_copy_excel.TabIndex = 116
        Me.btn_copy_excel.Text = "Copy to Excel"
        Me.btn_copy_excel.UseVisualStyleBackColor = False
        '
        'btn_chon_BTK
        '
        Me.btn_chon_BTK.BackColor = System.Drawing.Color.FromArgb(CType(CType(33, Byte), Integer), CType(CType(40, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.btn_chon_BTK.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btn_chon_BTK.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btn_chon_BTK.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btn_chon_BTK.ForeColor = System.Drawing.Color.White
        Me.btn_chon_BTK.Location = New System.Drawing.Point(844, 328)
        Me.btn_chon_BTK.Name = "btn_chon_BTK"
        Me.btn_chon_BTK.Size = New System.Drawing.Size(115, 40)
        Me.btn_chon_BTK.TabIndex = 115
        Me.btn_chon_BTK.Text = "Chọn bảng thống kê"
        Me.btn_chon_BTK.UseVisualStyleBackColor = False
        '
        'btn_xuat_excel
        '
        Me.btn_xuat_excel.BackColor = System.Drawing.Color.FromArgb(CType(CType(33, Byte), Integer), CType(CType(40, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.btn_xuat_excel.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btn_xuat_excel.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btn_xuat_excel.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btn_xuat_excel.ForeColor = System.Drawing.Color.White
        Me.btn_xuat_excel.Location = New System.Drawing.Point(844, 407)
        Me.btn_xuat_excel.Name = "btn_xuat_excel"
        Me.btn_xuat_excel.Size = New System.Drawing.Size(115, 40)
        Me.btn_xuat_excel.TabIndex = 114
        Me.btn_xuat_excel.Text = "Xuất ra Excel"
        Me.btn_xuat_excel.UseVisualStyleBackColor = False
        '
        'btn_autocad
        '
        Me.btn_autocad.BackColor = System.Drawing.Color.FromArgb(CType(CType(33, Byte), Integer), CType(CType(40, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.btn_autocad.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btn_autocad.ForeColor = System.Drawing.Color.White
        Me.btn_autocad.Image = My.Resources.Resources.Autocad35
        Me.btn_autocad.ImageAlign = System.Drawing.ContentAlignment.TopCenter
        Me.btn_autocad.Location = New System.Drawing.Point(844, 249)
        Me.btn_autocad.Name = "btn_autocad"
        Me.btn_autocad.Size = New System.Drawing.Size(119, 40)
        Me.btn_autocad.TabIndex = 117
        Me.btn_autocad.Text = "Vào màn hình AutoCAD"
        Me.btn_autocad.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.btn_autocad.UseVisualStyleBackColor = False
        '
        'Xuat_bang_thong_ke_excel
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(59, Byte), Integer), CType(CType(68, Byte), Integer), CType(CType(83, Byte), Integer))
        Me.ClientSize = New System.Drawing.Size(989, 593)
        Me.Controls.Add(Me.btn_autocad)
        Me.Controls.Add(Me.btn_copy_excel)
        Me.Controls.Add(Me.btn_chon_BTK)
        Me.Controls.Add(Me.btn_xuat_excel)
        Me.Controls.Add(Me.GroupBox6)
        Me.Controls.Add(Me.Data_BTK)
        Me.Name = "Xuat_bang_thong_ke_excel"
        Me.Text = "vallaVan-Xuất bảng thống kê ra Excel | www.cadtools.example"
        CType(Me.Data_BTK, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox6.ResumeLayout(False)
        CType(Me.pic_vallaVan, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.pic_youtube, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.pic_zalo, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Pic_facebook, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents Data_BTK As DataGridView
    Friend WithEvents STT As DataGridViewTextBoxColumn
    Friend WithEvents Column1 As DataGridViewTextBoxColumn
    Friend WithEvents Column2 As DataGridViewTextBoxColumn
    Friend WithEvents Column3 As DataGridViewTextBoxColumn
    Friend WithEvents Column4 As DataGridViewTextBoxColumn
    Friend WithEvents Column5 As DataGridViewTextBoxColumn
    Friend WithEvents Column6 As DataGridViewTextBoxColumn
    Friend WithEvents GroupBox6 As GroupBox
    Friend WithEvents pic_vallaVan As PictureBox
    Friend WithEvents pic_youtube As PictureBox
    Friend WithEvents pic_zalo As PictureBox
    Friend WithEvents Pic_facebook As PictureBox
    Friend WithEvents btn_copy_excel As Button
    Friend WithEvents btn_chon_BTK As Button
    Friend WithEvents btn_xuat_excel As Button
    Friend WithEvents btn_autocad As Button
End Class
