<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frm_main_so_TTBVv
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
        Me.GroupBox4 = New System.Windows.Forms.GroupBox()
        Me.rdBlock = New System.Windows.Forms.RadioButton()
        Me.rdText = New System.Windows.Forms.RadioButton()
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.rdTopToBot = New System.Windows.Forms.RadioButton()
        Me.rdLeftToRight = New System.Windows.Forms.RadioButton()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.numStep = New System.Windows.Forms.NumericUpDown()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.numBegin = New System.Windows.Forms.NumericUpDown()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.txtSuffix = New System.Windows.Forms.TextBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.txtPrefix = New System.Windows.Forms.TextBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.btnThongKe = New System.Windows.Forms.Button()
        Me.btnInsert = New System.Windows.Forms.Button()
        Me.btnSelect = New System.Windows.Forms.Button()
        Me.LinkLabel111 = New System.Windows.Forms.LinkLabel()
        Me.GroupBox4.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        CType(Me.numStep, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.numBegin, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox1.SuspendLayout()
        Me.SuspendLayout()
        '
        'GroupBox4
        '
        Me.GroupBox4.Controls.Add(Me.rdBlock)
        Me.GroupBox4.Controls.Add(Me.rdText)
        Me.GroupBox4.Location = New System.Drawing.Point(12, 53)
        Me.GroupBox4.Name = "GroupBox4"
        Me.GroupBox4.Size = New System.Drawing.Size(223, 72)
        Me.GroupBox4.TabIndex = 19
        Me.GroupBox4.TabStop = False
        '
        'rdBlock
        '
        Me.rdBlock.AutoSize = True
        Me.rdBlock.Checked = True
        Me.rdBlock.ForeColor = System.Drawing.Color.White
        Me.rdBlock.Location = New System.Drawing.Point(6, 43)
        Me.rdBlock.Name = "rdBlock"
        Me.rdBlock.Size = New System.Drawing.Size(178, 17)
        Me.rdBlock.TabIndex = 11
        Me.rdBlock.TabStop = True
        Me.rdBlock.Text = "Block khung tên đã có text ATT"
        Me.rdBlock.UseVisualStyleBackColor = True
        '
        'rdText
        '
        Me.rdText.AutoSize = True
        Me.rdText.ForeColor = System.Drawing.Color.White
        Me.rdText.Location = New System.Drawing.Point(6, 17)
        Me.rdText.Name = "rdText"
        Me.rdText.Size = New System.Drawing.Size(93, 17)
        Me.rdText.TabIndex = 10
        Me.rdText.Text = "Sử dụng Dtext"
        Me.rdText.UseVisualStyleBackColor = True
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.rdTopToBot)
        Me.GroupBox3.Controls.Add(Me.rdLeftToRight)
        Me.GroupBox3.Location = New System.Drawing.Point(12, 131)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(223, 72)
        Me.GroupBox3.TabIndex = 17
        Me.GroupBox3.TabStop = False
        '
        'rdTopToBot
        '
        Me.rdTopToBot.AutoSize = True
        Me.rdTopToBot.ForeColor = System.Drawing.Color.White
        Me.rdTopToBot.Location = New System.Drawing.Point(6, 43)
        Me.rdTopToBot.Name = "rdTopToBot"
        Me.rdTopToBot.Size = New System.Drawing.Size(189, 17)
        Me.rdTopToBot.TabIndex = 11
        Me.rdTopToBot.Text = "Đánh số bản vẽ từ trên xuống dưới"
        Me.rdTopToBot.UseVisualStyleBackColor = True
        '
        'rdLeftToRight
        '
        Me.rdLeftToRight.AutoSize = True
        Me.rdLeftToRight.Checked = True
        Me.rdLeftToRight.ForeColor = System.Drawing.Color.White
        Me.rdLeftToRight.Location = New System.Drawing.Point(6, 17)
        Me.rdLeftToRight.Name = "rdLeftToRight"
        Me.rdLeftToRight.Size = New System.Drawing.Size(179, 17)
        Me.rdLeftToRight.TabIndex = 10
        Me.rdLeftToRight.TabStop = True
        Me.rdLeftToRight.Text = "Đánh số bản vẽ từ trái sang phải"
        Me.rdLeftToRight.UseVisualStyleBackColor = True
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.numStep)
        Me.GroupBox2.Controls.Add(Me.Label4)
        Me.GroupBox2.Controls.Add(Me.numBegin)
        Me.GroupBox2.Controls.Add(Me.Label3)
        Me.GroupBox2.Location = New System.Drawing.Point(241, 131)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(223, 72)
        Me.GroupBox2.TabIndex = 16
        Me.GroupBox2.TabStop = False
        '
        'numStep
        '
        Me.numStep.Location = New System.Drawing.Point(133, 43)
        Me.numStep.Name = "numStep"
        Me.numStep.Size = New System.Drawing.Size(82, 20)
        Me.numStep.TabIndex = 13
        Me.numStep.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.ForeColor = System.Drawing.Color.White
        Me.Label4.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.Label4.Location = New System.Drawing.Point(7, 45)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(58, 13)
        Me.Label4.TabIndex = 12
        Me.Label4.Text = "Bước nhảy"
        '
        'numBegin
        '
        Me.numBegin.Location = New System.Drawing.Point(133, 17)
        Me.numBegin.Name = "numBegin"
        Me.numBegin.Size = New System.Drawing.Size(82, 20)
        Me.numBegin.TabIndex = 11
        Me.numBegin.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.ForeColor = System.Drawing.Color.White
        Me.Label3.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.Label3.Location = New System.Drawing.Point(7, 19)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(97, 13)
        Me.Label3.TabIndex = 10
        Me.Label3.Text = "Ký hiệu bắt đầu từ:"
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.txtSuffix)
        Me.GroupBox1.Controls.Add(Me.Label2)
        Me.GroupBox1.Controls.Add(Me.txtPrefix)
        Me.GroupBox1.Controls.Add(Me.Label1)
        Me.GroupBox1.Location = New System.Drawing.Point(241, 53)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(223, 72)
        Me.GroupBox1.TabIndex = 14
        Me.GroupBox1.TabStop = False
        '
        'txtSuffix
        '
        Me.txtSuffix.Location = New System.Drawing.Point(133, 43)
        Me.txtSuffix.Name = "txtSuffix"
        Me.txtSuffix.Size = New System.Drawing.Size(83, 20)
        Me.txtSuffix.TabIndex = 5
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.ForeColor = System.Drawing.Color.White
        Me.Label2.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.Label2.Location = New System.Drawing.Point(7, 46)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(122, 13)
        Me.Label2.TabIndex = 4
        Me.Label2.Text = "Hậu tố - Ký hiệu bản vẽ:"
        '
        'txtPrefix
        '
        Me.txtPrefix.Location = New System.Drawing.Point(133, 17)
        Me.txtPrefix.Name = "txtPrefix"
        Me.txtPrefix.Size = New System.Drawing.Size(83, 20)
        Me.txtPrefix.TabIndex = 1
        Me.txtPrefix.Text = "KC-"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.ForeColor = System.Drawing.Color.White
        Me.Label1.Location = New System.Drawing.Point(7, 20)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(123, 13)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Tiền tố - Ký hiệu bản vẽ:"
        '
        'btnThongKe
        '
        Me.btnThongKe.Image = My.Resources.Resources.thong_ke
        Me.btnThongKe.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnThongKe.Location = New System.Drawing.Point(242, 267)
        Me.btnThongKe.Name = "btnThongKe"
        Me.btnThongKe.Size = New System.Drawing.Size(222, 39)
        Me.btnThongKe.TabIndex = 18
        Me.btnThongKe.Text = "Thống kê danh sách bản vẽ"
        Me.btnThongKe.UseVisualStyleBackColor = True
        '
        'btnInsert
        '
        Me.btnInsert.Image = My.Resources.Resources.chen
        Me.btnInsert.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnInsert.Location = New System.Drawing.Point(12, 218)
        Me.btnInsert.Name = "btnInsert"
        Me.btnInsert.Size = New System.Drawing.Size(223, 39)
        Me.btnInsert.TabIndex = 15
        Me.btnInsert.Text = "Chèn tên và ký hiệu bản vẽ"
        Me.btnInsert.UseVisualStyleBackColor = True
        '
        'btnSelect
        '
        Me.btnSelect.Image = My.Resources.Resources.chon
        Me.btnSelect.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnSelect.Location = New System.Drawing.Point(242, 218)
        Me.btnSelect.Name = "btnSelect"
        Me.btnSelect.Size = New System.Drawing.Size(222, 39)
        Me.btnSelect.TabIndex = 13
        Me.btnSelect.Text = "Chọn ký hiệu bản vẽ đã có"
        Me.btnSelect.UseVisualStyleBackColor = True
        '
        'LinkLabel111
        '
        Me.LinkLabel111.AutoSize = True
        Me.LinkLabel111.BackColor = System.Drawing.Color.FromArgb(CType(CType(59, Byte), Integer), CType(CType(68, Byte), Integer), CType(CType(83, Byte), Integer))
        Me.LinkLabel111.DisabledLinkColor = System.Drawing.Color.Orange
        Me.LinkLabel111.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.2!, CType((System.Drawing.FontStyle.Bold Or System.Drawing.FontStyle.Italic), System.Drawing.FontStyle), System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LinkLabel111.ForeColor = System.Drawing.SystemColors.ActiveCaptionText
        Me.LinkLabel111.LinkColor = System.Drawing.Color.Yellow
        Me.LinkLabel111.Location = New System.Drawing.Point(60, 22)
        Me.LinkLabel111.Name = "LinkLabel111"
        Me.LinkLabel111.Size = New System.Drawing.Size(315, 17)
        Me.LinkLabel111.TabIndex = 153
        Me.LinkLabel111.TabStop = True
        Me.LinkLabel111.Text = "Video hướng dẫn đánh số thứ tự bản vẽ ..."
        Me.LinkLabel111.VisitedLinkColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(0, Byte), Integer))
        '
        'frm_main_so_TTBVv
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(59, Byte), Integer), CType(CType(68, Byte), Integer), CType(CType(83, Byte), Integer))
        Me.ClientSize = New System.Drawing.Size(476, 320)
        Me.Controls.Add(Me.LinkLabel111)
        Me.Controls.Add(Me.GroupBox4)
        Me.Controls.Add(Me.btnThongKe)
        Me.Controls.Add(Me.GroupBox3)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.btnInsert)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.btnSelect)
        Me.MaximizeBox = False
        Me.Name = "frm_main_so_TTBVv"
        Me.Text = "sxCAD - Đánh số thứ tự và thống kê bản vẽ | www.cadtools.example"
        Me.TopMost = True
        Me.GroupBox4.ResumeLayout(False)
        Me.GroupBox4.PerformLayout()
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox3.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        CType(Me.numStep, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.numBegin, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents GroupBox4 As System.Windows.Forms.GroupBox
    Friend WithEvents rdBlock As System.Windows.Forms.RadioButton
    Friend WithEvents rdText As System.Windows.Forms.RadioButton
    Friend WithEvents btnThongKe As System.Windows.Forms.Button
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents rdTopToBot As System.Windows.Forms.RadioButton
    Friend WithEvents rdLeftToRight As System.Windows.Forms.RadioButton
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents numStep As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents numBegin As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents btnInsert As System.Windows.Forms.Button
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents txtSuffix As System.Windows.Forms.TextBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents txtPrefix As System.Windows.Forms.TextBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents btnSelect As System.Windows.Forms.Button
    Friend WithEvents LinkLabel111 As System.Windows.Forms.LinkLabel
End Class
