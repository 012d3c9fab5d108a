<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmMain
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmMain))
        Me.grpTiLeVe = New System.Windows.Forms.GroupBox()
        Me.txtTiLeVeMatDung = New System.Windows.Forms.TextBox()
        Me.grpViTriNoiThep = New System.Windows.Forms.GroupBox()
        Me.radVTNT_Chan_Cot = New System.Windows.Forms.RadioButton()
        Me.radVTNT_Giua_Cot = New System.Windows.Forms.RadioButton()
        Me.grpKieuTheHien = New System.Windows.Forms.GroupBox()
        Me.radKTH_Nha_Dan = New System.Windows.Forms.RadioButton()
        Me.radKTH_Thong_Thong = New System.Windows.Forms.RadioButton()
        Me.grpPageSize = New System.Windows.Forms.GroupBox()
        Me.cboPageSize = New System.Windows.Forms.ComboBox()
        Me.butPageSize_Setup = New System.Windows.Forms.Button()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.btnSetting = New System.Windows.Forms.Button()
        Me.btnThuNho = New System.Windows.Forms.Button()
        Me.btnDong = New System.Windows.Forms.Button()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.TextBox1 = New System.Windows.Forms.TextBox()
        Me.btn_Ve = New System.Windows.Forms.Button()
        Me.Button1 = New System.Windows.Forms.Button()
        Me.LinkLabel111 = New System.Windows.Forms.LinkLabel()
        Me.GroupBox6 = New System.Windows.Forms.GroupBox()
        Me.pic_vallaVan = New System.Windows.Forms.PictureBox()
        Me.pic_youtube = New System.Windows.Forms.PictureBox()
        Me.pic_zalo = New System.Windows.Forms.PictureBox()
        Me.Pic_facebook = New System.Windows.Forms.PictureBox()
        Me.grpTiLeVe.SuspendLayout()
        Me.grpViTriNoiThep.SuspendLayout()
        Me.grpKieuTheHien.SuspendLayout()
        Me.grpPageSize.SuspendLayout()
        Me.Panel1.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox6.SuspendLayout()
        CType(Me.pic_vallaVan, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.pic_youtube, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.pic_zalo, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Pic_facebook, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'grpTiLeVe
        '
        Me.grpTiLeVe.Controls.Add(Me.txtTiLeVeMatDung)
        Me.grpTiLeVe.ForeColor = System.Drawing.Color.White
        Me.grpTiLeVe.Location = New System.Drawing.Point(545, 163)
        Me.grpTiLeVe.Name = "grpTiLeVe"
        Me.grpTiLeVe.Size = New System.Drawing.Size(244, 63)
        Me.grpTiLeVe.TabIndex = 14
        Me.grpTiLeVe.TabStop = False
        Me.grpTiLeVe.Text = "Tỉ lệ vẽ mặt đứng"
        '
        'txtTiLeVeMatDung
        '
        Me.txtTiLeVeMatDung.Location = New System.Drawing.Point(74, 26)
        Me.txtTiLeVeMatDung.Name = "txtTiLeVeMatDung"
        Me.txtTiLeVeMatDung.Size = New System.Drawing.Size(100, 20)
        Me.txtTiLeVeMatDung.TabIndex = 0
        Me.txtTiLeVeMatDung.Text = "50"
        Me.txtTiLeVeMatDung.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'grpViTriNoiThep
        '
        Me.grpViTriNoiThep.Controls.Add(Me.radVTNT_Chan_Cot)
        Me.grpViTriNoiThep.Controls.Add(Me.radVTNT_Giua_Cot)
        Me.grpViTriNoiThep.ForeColor = System.Drawing.Color.White
        Me.grpViTriNoiThep.Location = New System.Drawing.Point(147, 123)
        Me.grpViTriNoiThep.Name = "grpViTriNoiThep"
        Me.grpViTriNoiThep.Size = New System.Drawing.Size(109, 82)
        Me.grpViTriNoiThep.TabIndex = 13
        Me.grpViTriNoiThep.TabStop = False
        Me.grpViTriNoiThep.Text = "Vị trí nối thép"
        '
        'radVTNT_Chan_Cot
        '
        Me.radVTNT_Chan_Cot.AutoSize = True
        Me.radVTNT_Chan_Cot.Location = New System.Drawing.Point(16, 56)
        Me.radVTNT_Chan_Cot.Name = "radVTNT_Chan_Cot"
        Me.radVTNT_Chan_Cot.Size = New System.Drawing.Size(68, 17)
        Me.radVTNT_Chan_Cot.TabIndex = 1
        Me.radVTNT_Chan_Cot.Text = "Chân cột"
        Me.radVTNT_Chan_Cot.UseVisualStyleBackColor = True
        '
        'radVTNT_Giua_Cot
        '
        Me.radVTNT_Giua_Cot.AutoSize = True
        Me.radVTNT_Giua_Cot.Checked = True
        Me.radVTNT_Giua_Cot.Location = New System.Drawing.Point(16, 30)
        Me.radVTNT_Giua_Cot.Name = "radVTNT_Giua_Cot"
        Me.radVTNT_Giua_Cot.Size = New System.Drawing.Size(65, 17)
        Me.radVTNT_Giua_Cot.TabIndex = 0
        Me.radVTNT_Giua_Cot.TabStop = True
        Me.radVTNT_Giua_Cot.Text = "Giữa cột"
        Me.radVTNT_Giua_Cot.UseVisualStyleBackColor = True
        '
        'grpKieuTheHien
        '
        Me.grpKieuTheHien.Controls.Add(Me.radKTH_Nha_Dan)
        Me.grpKieuTheHien.Controls.Add(Me.radKTH_Thong_Thong)
        Me.grpKieuTheHien.ForeColor = System.Drawing.Color.White
        Me.grpKieuTheHien.Location = New System.Drawing.Point(12, 123)
        Me.grpKieuTheHien.Name = "grpKieuTheHien"
        Me.grpKieuTheHien.Size = New System.Drawing.Size(109, 82)
        Me.grpKieuTheHien.TabIndex = 12
        Me.grpKieuTheHien.TabStop = False
        Me.grpKieuTheHien.Text = "Thể hiện bản vẽ"
        '
        'radKTH_Nha_Dan
        '
        Me.radKTH_Nha_Dan.AutoSize = True
        Me.radKTH_Nha_Dan.Checked = True
        Me.radKTH_Nha_Dan.Location = New System.Drawing.Point(10, 30)
        Me.radKTH_Nha_Dan.Name = "radKTH_Nha_Dan"
        Me.radKTH_Nha_Dan.Size = New System.Drawing.Size(86, 17)
        Me.radKTH_Nha_Dan.TabIndex = 1
        Me.radKTH_Nha_Dan.TabStop = True
        Me.radKTH_Nha_Dan.Text = "Phương án 1"
        Me.radKTH_Nha_Dan.UseVisualStyleBackColor = True
        '
        'radKTH_Thong_Thong
        '
        Me.radKTH_Thong_Thong.AutoSize = True
        Me.radKTH_Thong_Thong.Location = New System.Drawing.Point(10, 56)
        Me.radKTH_Thong_Thong.Name = "radKTH_Thong_Thong"
        Me.radKTH_Thong_Thong.Size = New System.Drawing.Size(86, 17)
        Me.radKTH_Thong_Thong.TabIndex = 0
        Me.radKTH_Thong_Thong.Text = "Phương án 2"
        Me.radKTH_Thong_Thong.UseVisualStyleBackColor = True
        '
        'grpPageSize
        '
        Me.grpPageSize.Controls.Add(Me.cboPageSize)
        Me.grpPageSize.ForeColor = System.Drawing.Color.White
        Me.grpPageSize.Location = New System.Drawing.Point(12, 44)
        Me.grpPageSize.Name = "grpPageSize"
        Me.grpPageSize.Size = New System.Drawing.Size(244, 63)
        Me.grpPageSize.TabIndex = 9
        Me.grpPageSize.TabStop = False
        Me.grpPageSize.Text = "Khổ giấy vẽ"
        '
        'cboPageSize
        '
        Me.cboPageSize.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboPageSize.FormattingEnabled = True
        Me.cboPageSize.Location = New System.Drawing.Point(32, 24)
        Me.cboPageSize.Name = "cboPageSize"
        Me.cboPageSize.Size = New System.Drawing.Size(179, 21)
        Me.cboPageSize.TabIndex = 1
        '
        'butPageSize_Setup
        '
        Me.butPageSize_Setup.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Center
        Me.butPageSize_Setup.Location = New System.Drawing.Point(620, 44)
        Me.butPageSize_Setup.Name = "butPageSize_Setup"
        Me.butPageSize_Setup.Size = New System.Drawing.Size(31, 31)
        Me.butPageSize_Setup.TabIndex = 2
        Me.butPageSize_Setup.UseVisualStyleBackColor = True
        '
        'Panel1
        '
        Me.Panel1.BackColor = System.Drawing.Color.DimGray
        Me.Panel1.Controls.Add(Me.Label3)
        Me.Panel1.Controls.Add(Me.btnSetting)
        Me.Panel1.Controls.Add(Me.btnThuNho)
        Me.Panel1.Controls.Add(Me.btnDong)
        Me.Panel1.Location = New System.Drawing.Point(545, 44)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(244, 36)
        Me.Panel1.TabIndex = 58
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.ForeColor = System.Drawing.Color.White
        Me.Label3.Location = New System.Drawing.Point(46, 10)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(92, 13)
        Me.Label3.TabIndex = 51
        Me.Label3.Text = "Vẽ thống kê cột..."
        '
        'btnSetting
        '
        Me.btnSetting.BackColor = System.Drawing.Color.DimGray
        Me.btnSetting.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnSetting.ForeColor = System.Drawing.Color.White
        Me.btnSetting.Image = CType(resources.GetObject("btnSetting.Image"), System.Drawing.Image)
        Me.btnSetting.Location = New System.Drawing.Point(0, 0)
        Me.btnSetting.Name = "btnSetting"
        Me.btnSetting.Size = New System.Drawing.Size(42, 36)
        Me.btnSetting.TabIndex = 39
        Me.btnSetting.UseVisualStyleBackColor = False
        '
        'btnThuNho
        '
        Me.btnThuNho.BackColor = System.Drawing.Color.DarkGreen
        Me.btnThuNho.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnThuNho.ForeColor = System.Drawing.Color.Olive
        Me.btnThuNho.Location = New System.Drawing.Point(171, 6)
        Me.btnThuNho.Name = "btnThuNho"
        Me.btnThuNho.Size = New System.Drawing.Size(30, 25)
        Me.btnThuNho.TabIndex = 38
        Me.btnThuNho.Text = "-"
        Me.btnThuNho.UseVisualStyleBackColor = False
        '
        'btnDong
        '
        Me.btnDong.BackColor = System.Drawing.Color.Maroon
        Me.btnDong.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnDong.ForeColor = System.Drawing.Color.Olive
        Me.btnDong.Location = New System.Drawing.Point(206, 6)
        Me.btnDong.Name = "btnDong"
        Me.btnDong.Size = New System.Drawing.Size(30, 25)
        Me.btnDong.TabIndex = 37
        Me.btnDong.Text = "x"
        Me.btnDong.UseVisualStyleBackColor = False
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.TextBox1)
        Me.GroupBox1.ForeColor = System.Drawing.Color.White
        Me.GroupBox1.Location = New System.Drawing.Point(545, 85)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(244, 63)
        Me.GroupBox1.TabIndex = 15
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Chiều dài nối thép"
        '
        'TextBox1
        '
        Me.TextBox1.Location = New System.Drawing.Point(6, 19)
        Me.TextBox1.Name = "TextBox1"
        Me.TextBox1.Size = New System.Drawing.Size(215, 20)
        Me.TextBox1.TabIndex = 0
        Me.TextBox1.Text = "30"
        Me.TextBox1.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'btn_Ve
        '
        Me.btn_Ve.BackColor = System.Drawing.Color.FromArgb(CType(CType(33, Byte), Integer), CType(CType(40, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.btn_Ve.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btn_Ve.ForeColor = System.Drawing.Color.White
        Me.btn_Ve.Image = CType(resources.GetObject("btn_Ve.Image"), System.Drawing.Image)
        Me.btn_Ve.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btn_Ve.Location = New System.Drawing.Point(145, 231)
        Me.btn_Ve.Name = "btn_Ve"
        Me.btn_Ve.Size = New System.Drawing.Size(111, 40)
        Me.btn_Ve.TabIndex = 59
        Me.btn_Ve.Text = "Xuất bản vẽ"
        Me.btn_Ve.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.btn_Ve.UseVisualStyleBackColor = False
        '
        'Button1
        '
        Me.Button1.BackColor = System.Drawing.Color.FromArgb(CType(CType(33, Byte), Integer), CType(CType(40, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.Button1.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Button1.ForeColor = System.Drawing.Color.White
        Me.Button1.Image = CType(resources.GetObject("Button1.Image"), System.Drawing.Image)
        Me.Button1.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.Button1.Location = New System.Drawing.Point(12, 231)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(109, 40)
        Me.Button1.TabIndex = 60
        Me.Button1.Text = "Đóng"
        Me.Button1.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.Button1.UseVisualStyleBackColor = False
        '
        'LinkLabel111
        '
        Me.LinkLabel111.AutoSize = True
        Me.LinkLabel111.BackColor = System.Drawing.Color.FromArgb(CType(CType(59, Byte), Integer), CType(CType(68, Byte), Integer), CType(CType(83, Byte), Integer))
        Me.LinkLabel111.DisabledLinkColor = System.Drawing.Color.Orange
        Me.LinkLabel111.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.2!, CType((System.Drawing.FontStyle.Bold Or System.Drawing.FontStyle.Italic), System.Drawing.FontStyle), System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LinkLabel111.ForeColor = System.Drawing.SystemColors.ActiveCaptionText
        Me.LinkLabel111.LinkColor = System.Drawing.Color.Yellow
        Me.LinkLabel111.Location = New System.Drawing.Point(16, 12)
        Me.LinkLabel111.Name = "LinkLabel111"
        Me.LinkLabel111.Size = New System.Drawing.Size(233, 17)
        Me.LinkLabel111.TabIndex = 95
        Me.LinkLabel111.TabStop = True
        Me.LinkLabel111.Text = "Link video hướng dẫn vẽ cột ..."
        Me.LinkLabel111.VisitedLinkColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(0, Byte), Integer))
        '
        'GroupBox6
        '
        Me.GroupBox6.Controls.Add(Me.pic_vallaVan)
        Me.GroupBox6.Controls.Add(Me.pic_youtube)
        Me.GroupBox6.Controls.Add(Me.pic_zalo)
        Me.GroupBox6.Controls.Add(Me.Pic_facebook)
        Me.GroupBox6.ForeColor = System.Drawing.Color.White
        Me.GroupBox6.Location = New System.Drawing.Point(268, 44)
        Me.GroupBox6.Margin = New System.Windows.Forms.Padding(2, 2, 2, 2)
        Me.GroupBox6.Name = "GroupBox6"
        Me.GroupBox6.Padding = New System.Windows.Forms.Padding(2, 2, 2, 2)
        Me.GroupBox6.Size = New System.Drawing.Size(176, 227)
        Me.GroupBox6.TabIndex = 100
        Me.GroupBox6.TabStop = False
        Me.GroupBox6.Text = "Kết nối với vallaVan qua các kênh"
        '
        'pic_vallaVan
        '
        Me.pic_vallaVan.Image = My.Resources.Resources.Logo2
        Me.pic_vallaVan.Location = New System.Drawing.Point(9, 31)
        Me.pic_vallaVan.Margin = New System.Windows.Forms.Padding(2, 2, 2, 2)
        Me.pic_vallaVan.Name = "pic_vallaVan"
        Me.pic_vallaVan.Size = New System.Drawing.Size(75, 81)
        Me.pic_vallaVan.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.pic_vallaVan.TabIndex = 97
        Me.pic_vallaVan.TabStop = False
        '
        'pic_youtube
        '
        Me.pic_youtube.Image = My.Resources.Resources.youtube1
        Me.pic_youtube.Location = New System.Drawing.Point(92, 130)
        Me.pic_youtube.Margin = New System.Windows.Forms.Padding(2, 2, 2, 2)
        Me.pic_youtube.Name = "pic_youtube"
        Me.pic_youtube.Size = New System.Drawing.Size(75, 81)
        Me.pic_youtube.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.pic_youtube.TabIndex = 96
        Me.pic_youtube.TabStop = False
        '
        'pic_zalo
        '
        Me.pic_zalo.Image = My.Resources.Resources._65d9beda2498cdc69489
        Me.pic_zalo.Location = New System.Drawing.Point(92, 29)
        Me.pic_zalo.Margin = New System.Windows.Forms.Padding(2, 2, 2, 2)
        Me.pic_zalo.Name = "pic_zalo"
        Me.pic_zalo.Size = New System.Drawing.Size(75, 81)
        Me.pic_zalo.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.pic_zalo.TabIndex = 98
        Me.pic_zalo.TabStop = False
        '
        'Pic_facebook
        '
        Me.Pic_facebook.Image = My.Resources.Resources.Facebook_Logo__2019_
        Me.Pic_facebook.Location = New System.Drawing.Point(9, 130)
        Me.Pic_facebook.Margin = New System.Windows.Forms.Padding(2, 2, 2, 2)
        Me.Pic_facebook.Name = "Pic_facebook"
        Me.Pic_facebook.Size = New System.Drawing.Size(75, 81)
        Me.Pic_facebook.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.Pic_facebook.TabIndex = 95
        Me.Pic_facebook.TabStop = False
        '
        'frmMain
        '
        Me.AcceptButton = Me.btn_Ve
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(59, Byte), Integer), CType(CType(68, Byte), Integer), CType(CType(83, Byte), Integer))
        Me.ClientSize = New System.Drawing.Size(461, 286)
        Me.Controls.Add(Me.GroupBox6)
        Me.Controls.Add(Me.LinkLabel111)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.Button1)
        Me.Controls.Add(Me.btn_Ve)
        Me.Controls.Add(Me.grpTiLeVe)
        Me.Controls.Add(Me.grpViTriNoiThep)
        Me.Controls.Add(Me.grpKieuTheHien)
        Me.Controls.Add(Me.grpPageSize)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.butPageSize_Setup)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Name = "frmMain"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "vallaVan-Vẽ thống kê cột | www.cadtools.example"
        Me.grpTiLeVe.ResumeLayout(False)
        Me.grpTiLeVe.PerformLayout()
        Me.grpViTriNoiThep.ResumeLayout(False)
        Me.grpViTriNoiThep.PerformLayout()
        Me.grpKieuTheHien.ResumeLayout(False)
        Me.grpKieuTheHien.PerformLayout()
        Me.grpPageSize.ResumeLayout(False)
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.GroupBox6.ResumeLayout(False)
        CType(Me.pic_vallaVan, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.pic_youtube, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.pic_zalo, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Pic_facebook, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents grpTiLeVe As GroupBox
    Friend WithEvents txtTiLeVeMatDung As TextBox
    Friend WithEvents grpViTriNoiThep As GroupBox
    Friend WithEvents radVTNT_Chan_Cot As RadioButton
    Friend WithEvents radVTNT_Giua_Cot As RadioButton
    Friend WithEvents grpKieuTheHien As GroupBox
    Friend WithEvents radKTH_Nha_Dan As RadioButton
    Friend WithEvents radKTH_Thong_Thong As RadioButton
    Friend WithEvents grpPageSize As GroupBox
    Friend WithEvents butPageSize_Setup As Button
    Friend WithEvents cboPageSize As ComboBox
    Friend WithEvents Panel1 As Panel
    Friend WithEvents Label3 As Label
    Friend WithEvents btnSetting As Button
    Friend WithEvents btnThuNho As Button
    Friend WithEvents btnDong As Button
    Friend WithEvents Button1 As Button
    Friend WithEvents btn_Ve As Button
    Friend WithEvents GroupBox1 As GroupBox
    Friend WithEvents TextBox1 As TextBox
    Friend WithEvents LinkLabel111 As LinkLabel
    Friend WithEvents GroupBox6 As GroupBox
    Friend WithEvents pic_vallaVan As PictureBox
    Friend WithEvents pic_youtube As PictureBox
    Friend WithEvents pic_zalo As PictureBox
    Friend WithEvents Pic_facebook As PictureBox
End Class
