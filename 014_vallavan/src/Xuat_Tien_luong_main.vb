' Designer half of a fixed-size WinForms dialog that holds no logic of its own and only builds its
' controls. InitializeComponent suspends layout and creates three group boxes: eight radio
' buttons, four radio buttons captioned excel, AutoCAD, txt and csv, and four zoomed picture
' boxes. It then adds two flat buttons and a link label, and resumes layout once every control has
' been added.
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class Xuat_Tien_luong_main
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' InitializeComponent must run first; every control field below is Nothing until it does.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            ' InitializeComponent never assigns components, so it can still be Nothing here.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            ' Inside Finally so the base form is disposed even if disposing the container throws.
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Xuat_Tien_luong_main))
        Me.rdo_mong_coc = New System.Windows.Forms.RadioButton()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.rdo_be_cac_loai = New System.Windows.Forms.RadioButton()
        Me.rdo_thang_bo = New System.Windows.Forms.RadioButton()
        Me.rdo_cot_dam_san = New System.Windows.Forms.RadioButton()
        Me.rdo_dam = New System.Windows.Forms.RadioButton()
        Me.rdo_cot = New System.Windows.Forms.RadioButton()
        Me.rdo_mong_don = New System.Windows.Forms.RadioButton()
        Me.rdo_mong_bang = New System.Windows.Forms.RadioButton()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.Xuat_csv = New System.Windows.Forms.RadioButton()
        Me.Xuat_txt = New System.Windows.Forms.RadioButton()
        Me.Xuat_autocad = New System.Windows.Forms.RadioButton()
        Me.Xuat_excel = New System.Windows.Forms.RadioButton()
        Me.btnExit = New System.Windows.Forms.Button()
        Me.btn_thuc_hien = New System.Windows.Forms.Button()
        Me.GroupBox6 = New System.Windows.Forms.GroupBox()
        Me.pic_vallaVan = New System.Windows.Forms.PictureBox()
        Me.pic_youtube = New System.Windows.Forms.PictureBox()
        Me.pic_zalo = New System.Windows.Forms.PictureBox()
        Me.Pic_facebook = New System.Windows.Forms.PictureBox()
        Me.LinkLabel111 = New System.Windows.Forms.LinkLabel()
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.GroupBox6.SuspendLayout()
        CType(Me.pic_vallaVan, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.pic_youtube, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.pic_zalo, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Pic_facebook, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        'rdo_mong_coc
        Me.rdo_mong_coc.AutoSize = True
        Me.rdo_mong_coc.ForeColor = System.Drawing.Color.White
        Me.rdo_mong_coc.Location = New System.Drawing.Point(15, 28)
        Me.rdo_mong_coc.Margin = New System.Windows.Forms.Padding(2, 2, 2, 2)
        Me.rdo_mong_coc.Name = "rdo_mong_coc"
        Me.rdo_mong_coc.Size = New System.Drawing.Size(73, 17)
        Me.rdo_mong_coc.TabIndex = 0
        Me.rdo_mong_coc.Text = "Móng cọc"
        Me.rdo_mong_coc.UseVisualStyleBackColor = True
        'GroupBox1
        Me.GroupBox1.Controls.Add(Me.rdo_be_cac_loai)
        Me.GroupBox1.Controls.Add(Me.rdo_thang_bo)
        Me.GroupBox1.Controls.Add(Me.rdo_cot_dam_san)
        Me.GroupBox1.Controls.Add(Me.rdo_dam)
        Me.GroupBox1.Controls.Add(Me.rdo_cot)
        Me.GroupBox1.Controls.Add(Me.rdo_mong_don)
        Me.GroupBox1.Controls.Add(Me.rdo_mong_bang)
        Me.GroupBox1.Controls.Add(Me.rdo_mong_coc)
        Me.GroupBox1.ForeColor = System.Drawing.Color.White
        Me.GroupBox1.Location = New System.Drawing.Point(14, 33)
        Me.GroupBox1.Margin = New System.Windows.Forms.Padding(2, 2, 2, 2)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Padding = New System.Windows.Forms.Padding(2, 2, 2, 2)
        Me.GroupBox1.Size = New System.Drawing.Size(173, 258)
        Me.GroupBox1.TabIndex = 1
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Lựa chọn cấu kiện"
        'rdo_be_cac_loai
        Me.rdo_be_cac_loai.AutoSize = True
        Me.rdo_be_cac_loai.ForeColor = System.Drawing.Color.White
        Me.rdo_be_cac_loai.Location = New System.Drawing.Point(15, 228)
        Me.rdo_be_cac_loai.Margin = New System.Windows.Forms.Padding(2, 2, 2, 2)
        Me.rdo_be_cac_loai.Name = "rdo_be_cac_loai"
        Me.rdo_be_cac_loai.Size = New System.Drawing.Size(78, 17)
        Me.rdo_be_cac_loai.TabIndex = 7
        Me.rdo_be_cac_loai.Text = "Các loại bể"
        Me.rdo_be_cac_loai.UseVisualStyleBackColor = True
        'rdo_thang_bo
        Me.rdo_thang_bo.AutoSize = True
        Me.rdo_thang_bo.ForeColor = System.Drawing.Color.White
        Me.rdo_thang_bo.Location = New System.Drawing.Point(15, 199)
        Me.rdo_thang_bo.Margin = New System.Windows.Forms.Padding(2, 2, 2, 2)
        Me.rdo_thang_bo.Name = "rdo_thang_bo"
        Me.rdo_thang_bo.Size = New System.Drawing.Size(71, 17)
        Me.rdo_thang_bo.TabIndex = 6
        Me.rdo_thang_bo.Text = "Thang bộ"
        Me.rdo_thang_bo.UseVisualStyleBackColor = True
        'rdo_cot_dam_san
        Me.rdo_cot_dam_san.AutoSize = True
        Me.rdo_cot_dam_san.ForeColor = System.Drawing.Color.White
        Me.rdo_cot_dam_san.Location = New System.Drawing.Point(15, 171)
        Me.rdo_cot_dam_san.Margin = New System.Windows.Forms.Padding(2, 2, 2, 2)
        Me.rdo_cot_dam_san.Name = "rdo_cot_dam_san"
        Me.rdo_cot_dam_san.Size = New System.Drawing.Size(109, 17)
        Me.rdo_cot_dam_san.TabIndex = 5
        Me.rdo_cot_dam_san.Text = "Mặt bằng kết cấu"
        Me.rdo_cot_dam_san.UseVisualStyleBackColor = True
        'rdo_dam
        Me.rdo_dam.AutoSize = True
        Me.rdo_dam.ForeColor = System.Drawing.Color.White
        Me.rdo_dam.Location = New System.Drawing.Point(15, 142)
        Me.rdo_dam.Margin = New System.Windows.Forms.Padding(2, 2, 2, 2)
        Me.rdo_dam.Name = "rdo_dam"
        Me.rdo_dam.Size = New System.Drawing.Size(47, 17)
        Me.rdo_dam.TabIndex = 4
        Me.rdo_dam.Text = "Dầm"
        Me.rdo_dam.UseVisualStyleBackColor = True
        'rdo_cot
        Me.rdo_cot.AutoSize = True
        Me.rdo_cot.ForeColor = System.Drawing.Color.White
        Me.rdo_cot.Location = New System.Drawing.Point(15, 114)
        Me.rdo_cot.Margin = New System.Windows.Forms.Padding(2, 2, 2, 2)
        Me.rdo_cot.Name = "rdo_cot"
        Me.rdo_cot.Size = New System.Drawing.Size(41, 17)
        Me.rdo_cot.TabIndex = 3
        Me.rdo_cot.Text = "Cột"
        Me.rdo_cot.UseVisualStyleBackColor = True
        'rdo_mong_don
        Me.rdo_mong_don.AutoSize = True
        Me.rdo_mong_don.Checked = True
        Me.rdo_mong_don.ForeColor = System.Drawing.Color.White
        Me.rdo_mong_don.Location = New System.Drawing.Point(15, 85)
        Me.rdo_mong_don.Margin = New System.Windows.Forms.Padding(2, 2, 2, 2)
        Me.rdo_mong_don.Name = "rdo_mong_don"
        Me.rdo_mong_don.Size = New System.Drawing.Size(74, 17)
        Me.rdo_mong_don.TabIndex = 2
        Me.rdo_mong_don.TabStop = True
        Me.rdo_mong_don.Text = "Móng đơn"
        Me.rdo_mong_don.UseVisualStyleBackColor = True
        'rdo_mong_bang
        Me.rdo_mong_bang.AutoSize = True
        Me.rdo_mong_bang.ForeColor = System.Drawing.Color.White
        Me.rdo_mong_bang.Location = New System.Drawing.Point(15, 57)
        Me.rdo_mong_bang.Margin = New System.Windows.Forms.Padding(2, 2, 2, 2)
        Me.rdo_mong_bang.Name = "rdo_mong_bang"
        Me.rdo_mong_bang.Size = New System.Drawing.Size(79, 17)
        Me.rdo_mong_bang.TabIndex = 1
        Me.rdo_mong_bang.Text = "Móng băng"
        Me.rdo_mong_bang.UseVisualStyleBackColor = True
        'GroupBox2
        Me.GroupBox2.Controls.Add(Me.Xuat_csv)
        Me.GroupBox2.Controls.Add(Me.Xuat_txt)
        Me.GroupBox2.Controls.Add(Me.Xuat_autocad)
        Me.GroupBox2.Controls.Add(Me.Xuat_excel)
        Me.GroupBox2.ForeColor = System.Drawing.Color.White
        Me.GroupBox2.Location = New System.Drawing.Point(206, 33)
        Me.GroupBox2.Margin = New System.Windows.Forms.Padding(2, 2, 2, 2)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Padding = New System.Windows.Forms.Padding(2, 2, 2, 2)
        Me.GroupBox2.Size = New System.Drawing.Size(125, 159)
        Me.GroupBox2.TabIndex = 2
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Định dạng xuất"
        'Xuat_csv
        Me.Xuat_csv.AutoSize = True
        Me.Xuat_csv.ForeColor = System.Drawing.Color.White
        Me.Xuat_csv.Location = New System.Drawing.Point(15, 114)
        Me.Xuat_csv.Margin = New System.Windows.Forms.Padding(2, 2, 2, 2)
        Me.Xuat_csv.Name = "Xuat_csv"
        Me.Xuat_csv.Size = New System.Drawing.Size(95, 17)
        Me.Xuat_csv.TabIndex = 3
        Me.Xuat_csv.Text = "Xuất ra file csv"
        Me.Xuat_csv.UseVisualStyleBackColor = True
        'Xuat_txt
        Me.Xuat_txt.AutoSize = True
        Me.Xuat_txt.Checked = True
        Me.Xuat_txt.ForeColor = System.Drawing.Color.White
        Me.Xuat_txt.Location = New System.Drawing.Point(15, 85)
        Me.Xuat_txt.Margin = New System.Windows.Forms.Padding(2, 2, 2, 2)
        Me.Xuat_txt.Name = "Xuat_txt"
        Me.Xuat_txt.Size = New System.Drawing.Size(89, 17)
        Me.Xuat_txt.TabIndex = 2
        Me.Xuat_txt.TabStop = True
        Me.Xuat_txt.Text = "Xuất ra file txt"
        Me.Xuat_txt.UseVisualStyleBackColor = True
        'Xuat_autocad
        Me.Xuat_autocad.AutoSize = True
        Me.Xuat_autocad.ForeColor = System.Drawing.Color.White
        Me.Xuat_autocad.Location = New System.Drawing.Point(15, 57)
        Me.Xuat_autocad.Margin = New System.Windows.Forms.Padding(2, 2, 2, 2)
        Me.Xuat_autocad.Name = "Xuat_autocad"
        Me.Xuat_autocad.Size = New System.Drawing.Size(106, 17)
        Me.Xuat_autocad.TabIndex = 1
        Me.Xuat_autocad.Text = "Xuất ra AutoCAD"
        Me.Xuat_autocad.UseVisualStyleBackColor = True
        'Xuat_excel
        Me.Xuat_excel.AutoSize = True
        Me.Xuat_excel.ForeColor = System.Drawing.Color.White
        Me.Xuat_excel.Location = New System.Drawing.Point(15, 28)
        Me.Xuat_excel.Margin = New System.Windows.Forms.Padding(2, 2, 2, 2)
        Me.Xuat_excel.Name = "Xuat_excel"
        Me.Xuat_excel.Size = New System.Drawing.Size(87, 17)
        Me.Xuat_excel.TabIndex = 0
        Me.Xuat_excel.Text = "Xuất ra excel"
        Me.Xuat_excel.UseVisualStyleBackColor = True
        'btnExit
        Me.btnExit.BackColor = System.Drawing.Color.FromArgb(CType(CType(33, Byte), Integer), CType(CType(40, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.btnExit.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnExit.ForeColor = System.Drawing.Color.White
        Me.btnExit.Image = CType(resources.GetObject("btnExit.Image"), System.Drawing.Image)
        Me.btnExit.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnExit.Location = New System.Drawing.Point(221, 204)
        Me.btnExit.Name = "btnExit"
        Me.btnExit.Size = New System.Drawing.Size(92, 37)
        Me.btnExit.TabIndex = 123
        Me.btnExit.Text = "E&xit"
        Me.btnExit.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.btnExit.UseVisualStyleBackColor = False
        'btn_thuc_hien
        Me.btn_thuc_hien.BackColor = System.Drawing.Color.FromArgb(CType(CType(33, Byte), Integer), CType(CType(40, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.btn_thuc_hien.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btn_thuc_hien.ForeColor = System.Drawing.Color.White
        Me.btn_thuc_hien.Location = New System.Drawing.Point(221, 255)
        Me.btn_thuc_hien.Name = "btn_thuc_hien"
        Me.btn_thuc_hien.Size = New System.Drawing.Size(92, 37)
        Me.btn_thuc_hien.TabIndex = 122
        Me.btn_thuc_hien.Text = "Thực hiện"
        Me.btn_thuc_hien.UseVisualStyleBackColor = False
        'GroupBox6
        Me.GroupBox6.Controls.Add(Me.pic_vallaVan)
        Me.GroupBox6.Controls.Add(Me.pic_youtube)
        Me.GroupBox6.Controls.Add(Me.pic_zalo)
        Me.GroupBox6.Controls.Add(Me.Pic_facebook)
        Me.GroupBox6.ForeColor = System.Drawing.Color.White
        Me.GroupBox6.Location = New System.Drawing.Point(343, 33)
        Me.GroupBox6.Margin = New System.Windows.Forms.Padding(2, 2, 2, 2)
        Me.GroupBox6.Name = "GroupBox6"
        Me.GroupBox6.Padding = New System.Windows.Forms.Padding(2, 2, 2, 2)
        Me.GroupBox6.Size = New System.Drawing.Size(176, 258)
        Me.GroupBox6.TabIndex = 124
        Me.GroupBox6.TabStop = False
        Me.GroupBox6.Text = "Kết nối với vallaVan qua các kênh"
        'pic_vallaVan
        Me.pic_vallaVan.Image = My.Resources.Resources.Logo2
        Me.pic_vallaVan.Location = New System.Drawing.Point(9, 40)
        Me.pic_vallaVan.Margin = New System.Windows.Forms.Padding(2, 2, 2, 2)
        Me.pic_vallaVan.Name = "pic_vallaVan"
        Me.pic_vallaVan.Size = New System.Drawing.Size(75, 81)
        Me.pic_vallaVan.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.pic_vallaVan.TabIndex = 97
        Me.pic_vallaVan.TabStop = False
        'pic_youtube
        Me.pic_youtube.Image = My.Resources.Resources.youtube1
        Me.pic_youtube.Location = New System.Drawing.Point(92, 146)
        Me.pic_youtube.Margin = New System.Windows.Forms.Padding(2, 2, 2, 2)
        Me.pic_youtube.Name = "pic_youtube"
        Me.pic_youtube.Size = New System.Drawing.Size(75, 81)
        Me.pic_youtube.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.pic_youtube.TabIndex = 96
        Me.pic_youtube.TabStop = False
        'pic_zalo
        Me.pic_zalo.Image = My.Resources.Resources._65d9beda2498cdc69489
        Me.pic_zalo.Location = New System.Drawing.Point(92, 38)
        Me.pic_zalo.Margin = New System.Windows.Forms.Padding(2, 2, 2, 2)
        Me.pic_zalo.Name = "pic_zalo"
        Me.pic_zalo.Size = New System.Drawing.Size(75, 81)
        Me.pic_zalo.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.pic_zalo.TabIndex = 98
        Me.pic_zalo.TabStop = False
        'Pic_facebook
        Me.Pic_facebook.Image = My.Resources.Resources.Facebook_Logo__2019_
        Me.Pic_facebook.Location = New System.Drawing.Point(9, 146)
        Me.Pic_facebook.Margin = New System.Windows.Forms.Padding(2, 2, 2, 2)
        Me.Pic_facebook.Name = "Pic_facebook"
        Me.Pic_facebook.Size = New System.Drawing.Size(75, 81)
        Me.Pic_facebook.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.Pic_facebook.TabIndex = 95
        Me.Pic_facebook.TabStop = False
        'LinkLabel111
        Me.LinkLabel111.AutoSize = True
        Me.LinkLabel111.BackColor = System.Drawing.Color.FromArgb(CType(CType(59, Byte), Integer), CType(CType(68, Byte), Integer), CType(CType(83, Byte), Integer))
        Me.LinkLabel111.DisabledLinkColor = System.Drawing.Color.Orange
        Me.LinkLabel111.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.2!, CType((System.Drawing.FontStyle.Bold Or System.Drawing.FontStyle.Italic), System.Drawing.FontStyle), System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LinkLabel111.ForeColor = System.Drawing.SystemColors.ActiveCaptionText
        Me.LinkLabel111.LinkColor = System.Drawing.Color.Yellow
        Me.LinkLabel111.Location = New System.Drawing.Point(224, 7)
        Me.LinkLabel111.Name = "LinkLabel111"
        Me.LinkLabel111.Size = New System.Drawing.Size(296, 17)
        Me.LinkLabel111.TabIndex = 153
        Me.LinkLabel111.TabStop = True
        Me.LinkLabel111.Text = "Link video hướng dẫn xuất tiên lượng ..."
        Me.LinkLabel111.VisitedLinkColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(0, Byte), Integer))
        'Xuat_Tien_luong_main
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(59, Byte), Integer), CType(CType(68, Byte), Integer), CType(CType(83, Byte), Integer))
        Me.ClientSize = New System.Drawing.Size(529, 309)
        Me.Controls.Add(Me.LinkLabel111)
        Me.Controls.Add(Me.GroupBox6)
        Me.Controls.Add(Me.btnExit)
        Me.Controls.Add(Me.btn_thuc_hien)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.GroupBox1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Margin = New System.Windows.Forms.Padding(2, 2, 2, 2)
        Me.MaximizeBox = False
        Me.Name = "Xuat_Tien_luong_main"
        Me.Text = "vallaVan-Xuất tiên lượng | www.cadtools.example"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.GroupBox6.ResumeLayout(False)
        CType(Me.pic_vallaVan, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.pic_youtube, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.pic_zalo, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Pic_facebook, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    ''' <summary>
    ''' WithEvents is required for any Handles clause on these controls.
    ''' </summary>
    Friend WithEvents rdo_mong_coc As System.Windows.Forms.RadioButton
    ''' <summary>
    ''' Radio buttons exclude each other only within their GroupBox; rdo_mong_don starts checked.
    ''' </summary>
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    ''' <summary>
    ''' These and rdo_mong_coc stack at y = 28, 57, 85, 114, 142, 171, 199, 228, so their TabIndex 0
    ''' to 7 follows the visual order from top to bottom.
    ''' </summary>
    Friend WithEvents rdo_be_cac_loai As System.Windows.Forms.RadioButton
    Friend WithEvents rdo_thang_bo As System.Windows.Forms.RadioButton
    Friend WithEvents rdo_cot_dam_san As System.Windows.Forms.RadioButton
    Friend WithEvents rdo_dam As System.Windows.Forms.RadioButton
    Friend WithEvents rdo_cot As System.Windows.Forms.RadioButton
    Friend WithEvents rdo_mong_don As System.Windows.Forms.RadioButton
    Friend WithEvents rdo_mong_bang As System.Windows.Forms.RadioButton
    ''' <summary>
    ''' Xuat_txt starts checked in this group.
    ''' </summary>
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    ''' <summary>
    ''' These share the first four row positions of GroupBox1 (y = 28 to 114), so the two groups
    ''' line up row by row.
    ''' </summary>
    Friend WithEvents Xuat_csv As System.Windows.Forms.RadioButton
    Friend WithEvents Xuat_txt As System.Windows.Forms.RadioButton
    Friend WithEvents Xuat_autocad As System.Windows.Forms.RadioButton
    Friend WithEvents Xuat_excel As System.Windows.Forms.RadioButton
    ''' <summary>
    ''' btnExit loads its image from the form's resources under the key "btnExit.Image", so renaming
    ''' the control also means renaming that key. Its TabIndex 123 puts it after btn_thuc_hien (122)
    ''' in tab order, although it sits above it.
    ''' </summary>
    Friend WithEvents btnExit As System.Windows.Forms.Button
    Friend WithEvents btn_thuc_hien As System.Windows.Forms.Button
    Friend WithEvents GroupBox6 As System.Windows.Forms.GroupBox
    Friend WithEvents pic_vallaVan As System.Windows.Forms.PictureBox
    Friend WithEvents pic_youtube As System.Windows.Forms.PictureBox
    Friend WithEvents pic_zalo As System.Windows.Forms.PictureBox
    Friend WithEvents Pic_facebook As System.Windows.Forms.PictureBox
    Friend WithEvents LinkLabel111 As System.Windows.Forms.LinkLabel

    ''' <summary>
    ''' Size is a structure, so this starts as 0 by 0 until code assigns it.
    ''' </summary>
    Private initialSize As Size

End Class
