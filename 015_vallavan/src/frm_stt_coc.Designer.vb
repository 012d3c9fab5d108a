<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frm_stt_coc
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
        Me.Label10 = New System.Windows.Forms.Label()
        Me.txtNumStart = New System.Windows.Forms.TextBox()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.cbxSortOption = New System.Windows.Forms.ComboBox()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.txtPrefix = New System.Windows.Forms.TextBox()
        Me.txtSuffix = New System.Windows.Forms.TextBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.txtDeltaY = New System.Windows.Forms.TextBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.txtDeltaX = New System.Windows.Forms.TextBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.txtHeight = New System.Windows.Forms.TextBox()
        Me.btnSelect = New System.Windows.Forms.Button()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.cob_lam_tron = New System.Windows.Forms.ComboBox()
        Me.btnCopyMBCoc = New System.Windows.Forms.Button()
        Me.bDimCoc = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.ForeColor = System.Drawing.Color.White
        Me.Label10.Location = New System.Drawing.Point(23, 163)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(132, 13)
        Me.Label10.TabIndex = 34
        Me.Label10.Text = "- Số thứ tự cọc bắt đầu từ:"
        '
        'txtNumStart
        '
        Me.txtNumStart.Location = New System.Drawing.Point(233, 160)
        Me.txtNumStart.Name = "txtNumStart"
        Me.txtNumStart.Size = New System.Drawing.Size(121, 20)
        Me.txtNumStart.TabIndex = 33
        Me.txtNumStart.Text = "1"
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.ForeColor = System.Drawing.Color.White
        Me.Label9.Location = New System.Drawing.Point(23, 189)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(68, 13)
        Me.Label9.TabIndex = 32
        Me.Label9.Text = "- Đánh số từ:"
        '
        'cbxSortOption
        '
        Me.cbxSortOption.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbxSortOption.FormattingEnabled = True
        Me.cbxSortOption.Items.AddRange(New Object() {"Theo đài hoặc khu vực chọn (Trên, Dưới - Trái, Phải)", "Theo đài hoặc khu vực chọn (Trái, Phải - Trên, Dưới)", "Trên, Dưới - Trái, Phải", "Trái, Phải - Trên, Dưới", "Phải, Trái - Trên, Dưới", "Phải, Trái - Dưới, Trên"})
        Me.cbxSortOption.Location = New System.Drawing.Point(97, 186)
        Me.cbxSortOption.Name = "cbxSortOption"
        Me.cbxSortOption.Size = New System.Drawing.Size(257, 21)
        Me.cbxSortOption.TabIndex = 31
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.ForeColor = System.Drawing.Color.White
        Me.Label8.Location = New System.Drawing.Point(23, 137)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(124, 13)
        Me.Label8.TabIndex = 30
        Me.Label8.Text = "- Ký hiệu tiền tố/ hậu tố :"
        '
        'txtPrefix
        '
        Me.txtPrefix.Location = New System.Drawing.Point(233, 134)
        Me.txtPrefix.Name = "txtPrefix"
        Me.txtPrefix.Size = New System.Drawing.Size(76, 20)
        Me.txtPrefix.TabIndex = 29
        Me.txtPrefix.Text = "C-"
        '
        'txtSuffix
        '
        Me.txtSuffix.Location = New System.Drawing.Point(314, 134)
        Me.txtSuffix.Name = "txtSuffix"
        Me.txtSuffix.Size = New System.Drawing.Size(40, 20)
        Me.txtSuffix.TabIndex = 28
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.ForeColor = System.Drawing.Color.White
        Me.Label5.Location = New System.Drawing.Point(365, 81)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(23, 13)
        Me.Label5.TabIndex = 27
        Me.Label5.Text = "mm"
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.ForeColor = System.Drawing.Color.White
        Me.Label6.Location = New System.Drawing.Point(23, 81)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(172, 13)
        Me.Label6.TabIndex = 26
        Me.Label6.Text = "- Khoảng lệch Y so với tọa độ cọc:"
        '
        'txtDeltaY
        '
        Me.txtDeltaY.Location = New System.Drawing.Point(233, 78)
        Me.txtDeltaY.Name = "txtDeltaY"
        Me.txtDeltaY.Size = New System.Drawing.Size(121, 20)
        Me.txtDeltaY.TabIndex = 25
        Me.txtDeltaY.Text = "100"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.ForeColor = System.Drawing.Color.White
        Me.Label4.Location = New System.Drawing.Point(365, 55)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(23, 13)
        Me.Label4.TabIndex = 24
        Me.Label4.Text = "mm"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.ForeColor = System.Drawing.Color.White
        Me.Label3.Location = New System.Drawing.Point(365, 29)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(23, 13)
        Me.Label3.TabIndex = 23
        Me.Label3.Text = "mm"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.ForeColor = System.Drawing.Color.White
        Me.Label2.Location = New System.Drawing.Point(23, 55)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(172, 13)
        Me.Label2.TabIndex = 22
        Me.Label2.Text = "- Khoảng lệch X so với tọa độ cọc:"
        '
        'txtDeltaX
        '
        Me.txtDeltaX.Location = New System.Drawing.Point(233, 52)
        Me.txtDeltaX.Name = "txtDeltaX"
        Me.txtDeltaX.Size = New System.Drawing.Size(121, 20)
        Me.txtDeltaX.TabIndex = 21
        Me.txtDeltaX.Text = "100"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.ForeColor = System.Drawing.Color.White
        Me.Label1.Location = New System.Drawing.Point(23, 29)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(85, 13)
        Me.Label1.TabIndex = 20
        Me.Label1.Text = "- Chiều cao chữ:"
        '
        'txtHeight
        '
        Me.txtHeight.Location = New System.Drawing.Point(233, 26)
        Me.txtHeight.Name = "txtHeight"
        Me.txtHeight.Size = New System.Drawing.Size(121, 20)
        Me.txtHeight.TabIndex = 19
        Me.txtHeight.Text = "100"
        '
        'btnSelect
        '
        Me.btnSelect.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnSelect.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnSelect.ForeColor = System.Drawing.Color.White
        Me.btnSelect.Location = New System.Drawing.Point(234, 283)
        Me.btnSelect.Name = "btnSelect"
        Me.btnSelect.Size = New System.Drawing.Size(120, 40)
        Me.btnSelect.TabIndex = 18
        Me.btnSelect.Text = "Chọn block cọc và xuất bảng thống kê"
        Me.btnSelect.UseVisualStyleBackColor = True
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.ForeColor = System.Drawing.Color.White
        Me.Label7.Location = New System.Drawing.Point(23, 109)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(168, 13)
        Me.Label7.TabIndex = 36
        Me.Label7.Text = "- Tọa độ làm tròn sau dấu ""phẩy"":"
        '
        'cob_lam_tron
        '
        Me.cob_lam_tron.DropDownStyle = System.Windows.Forms.ComboBoxStyle.Simple
        Me.cob_lam_tron.FormattingEnabled = True
        Me.cob_lam_tron.Items.AddRange(New Object() {"0", "1", "2", "3", "4", "5", "6", "7", "8", "9", "10"})
        Me.cob_lam_tron.Location = New System.Drawing.Point(233, 104)
        Me.cob_lam_tron.Name = "cob_lam_tron"
        Me.cob_lam_tron.Size = New System.Drawing.Size(121, 20)
        Me.cob_lam_tron.TabIndex = 37
        Me.cob_lam_tron.Text = "3"
        '
        'btnCopyMBCoc
        '
        Me.btnCopyMBCoc.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnCopyMBCoc.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnCopyMBCoc.ForeColor = System.Drawing.Color.White
        Me.btnCopyMBCoc.Location = New System.Drawing.Point(97, 225)
        Me.btnCopyMBCoc.Name = "btnCopyMBCoc"
        Me.btnCopyMBCoc.Size = New System.Drawing.Size(120, 40)
        Me.btnCopyMBCoc.TabIndex = 38
        Me.btnCopyMBCoc.Text = "Copy mặt bằng cọc"
        Me.btnCopyMBCoc.UseVisualStyleBackColor = True
        '
        'bDimCoc
        '
        Me.bDimCoc.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.bDimCoc.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.bDimCoc.ForeColor = System.Drawing.Color.White
        Me.bDimCoc.Location = New System.Drawing.Point(234, 225)
        Me.bDimCoc.Name = "bDimCoc"
        Me.bDimCoc.Size = New System.Drawing.Size(120, 40)
        Me.bDimCoc.TabIndex = 39
        Me.bDimCoc.Text = "Dim mặt bằng cọc"
        Me.bDimCoc.UseVisualStyleBackColor = True
        '
        'frm_stt_coc
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(59, Byte), Integer), CType(CType(68, Byte), Integer), CType(CType(83, Byte), Integer))
        Me.ClientSize = New System.Drawing.Size(396, 339)
        Me.Controls.Add(Me.bDimCoc)
        Me.Controls.Add(Me.btnCopyMBCoc)
        Me.Controls.Add(Me.cob_lam_tron)
        Me.Controls.Add(Me.Label7)
        Me.Controls.Add(Me.Label10)
        Me.Controls.Add(Me.txtNumStart)
        Me.Controls.Add(Me.Label9)
        Me.Controls.Add(Me.cbxSortOption)
        Me.Controls.Add(Me.Label8)
        Me.Controls.Add(Me.txtPrefix)
        Me.Controls.Add(Me.txtSuffix)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.txtDeltaY)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.txtDeltaX)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.txtHeight)
        Me.Controls.Add(Me.btnSelect)
        Me.Name = "frm_stt_coc"
        Me.Text = "vallaVan-Đánh số thứ tự cọc | www.cadtools.example"
        Me.TopMost = True
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents txtNumStart As System.Windows.Forms.TextBox
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents cbxSortOption As System.Windows.Forms.ComboBox
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents txtPrefix As System.Windows.Forms.TextBox
    Friend WithEvents txtSuffix As System.Windows.Forms.TextBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents txtDeltaY As System.Windows.Forms.TextBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents txtDeltaX As System.Windows.Forms.TextBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents txtHeight As System.Windows.Forms.TextBox
    Friend WithEvents btnSelect As System.Windows.Forms.Button
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents cob_lam_tron As System.Windows.Forms.ComboBox
    Friend WithEvents btnCopyMBCoc As System.Windows.Forms.Button
    Friend WithEvents bDimCoc As System.Windows.Forms.Button
End Class
