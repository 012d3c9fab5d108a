<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class main_detail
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
        Me.Button1 = New System.Windows.Forms.Button()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.TextBox1 = New System.Windows.Forms.TextBox()
        Me.Chieu_dai = New System.Windows.Forms.Button()
        Me.dkthep = New System.Windows.Forms.ComboBox()
        Me.slthep = New System.Windows.Forms.ComboBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.so_hieu_thep = New System.Windows.Forms.TextBox()
        Me.Thep_loai1 = New System.Windows.Forms.RadioButton()
        Me.Thep_loai2 = New System.Windows.Forms.RadioButton()
        Me.Thep_loai3 = New System.Windows.Forms.RadioButton()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.PictureBox4 = New System.Windows.Forms.PictureBox()
        Me.Thep_loai6 = New System.Windows.Forms.RadioButton()
        Me.PictureBox5 = New System.Windows.Forms.PictureBox()
        Me.Thep_loai5 = New System.Windows.Forms.RadioButton()
        Me.PictureBox6 = New System.Windows.Forms.PictureBox()
        Me.Thep_loai4 = New System.Windows.Forms.RadioButton()
        Me.lbl_L3 = New System.Windows.Forms.Label()
        Me.lbl_L2 = New System.Windows.Forms.Label()
        Me.lbl_L1 = New System.Windows.Forms.Label()
        Me.txtL3 = New System.Windows.Forms.TextBox()
        Me.txtL2 = New System.Windows.Forms.TextBox()
        Me.txtL1 = New System.Windows.Forms.TextBox()
        Me.PictureBox3 = New System.Windows.Forms.PictureBox()
        Me.PictureBox1 = New System.Windows.Forms.PictureBox()
        Me.PictureBox2 = New System.Windows.Forms.PictureBox()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.LinkLabel111 = New System.Windows.Forms.LinkLabel()
        Me.btnVe = New System.Windows.Forms.Button()
        Me.Thong_Ke = New System.Windows.Forms.Button()
        Me.GroupBox6 = New System.Windows.Forms.GroupBox()
        Me.pic_vallaVan = New System.Windows.Forms.PictureBox()
        Me.pic_youtube = New System.Windows.Forms.PictureBox()
        Me.pic_zalo = New System.Windows.Forms.PictureBox()
        Me.Pic_facebook = New System.Windows.Forms.PictureBox()
        Me.GroupBox1.SuspendLayout()
        CType(Me.PictureBox4, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBox5, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBox6, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBox3, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBox2, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox2.SuspendLayout()
        Me.GroupBox6.SuspendLayout()
        CType(Me.pic_vallaVan, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.pic_youtube, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.pic_zalo, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Pic_facebook, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'Button1
        '
        Me.Button1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Button1.ForeColor = System.Drawing.Color.Red
        Me.Button1.Location = New System.Drawing.Point(252, 29)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(17, 23)
        Me.Button1.TabIndex = 118
        Me.Button1.Text = "^"
        Me.Button1.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.Button1.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.ForeColor = System.Drawing.Color.White
        Me.Label1.Location = New System.Drawing.Point(14, 108)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(85, 13)
        Me.Label1.TabIndex = 115
        Me.Label1.Text = "- Chiều cao chữ:"
        '
        'TextBox1
        '
        Me.TextBox1.Location = New System.Drawing.Point(135, 105)
        Me.TextBox1.Name = "TextBox1"
        Me.TextBox1.Size = New System.Drawing.Size(92, 20)
        Me.TextBox1.TabIndex = 114
        Me.TextBox1.Text = "70"
        '
        'Chieu_dai
        '
        Me.Chieu_dai.BackColor = System.Drawing.SystemColors.Control
        Me.Chieu_dai.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Chieu_dai.ForeColor = System.Drawing.Color.Black
        Me.Chieu_dai.Location = New System.Drawing.Point(252, 185)
        Me.Chieu_dai.Name = "Chieu_dai"
        Me.Chieu_dai.Size = New System.Drawing.Size(92, 80)
        Me.Chieu_dai.TabIndex = 113
        Me.Chieu_dai.Text = "Lấy chiều dài thanh thép từ AutoCAD"
        Me.Chieu_dai.UseVisualStyleBackColor = False
        '
        'dkthep
        '
        Me.dkthep.FormattingEnabled = True
        Me.dkthep.Items.AddRange(New Object() {"6", "8", "10", "12", "14", "16", "18", "20", "22", "25", "28", "32"})
        Me.dkthep.Location = New System.Drawing.Point(252, 66)
        Me.dkthep.Name = "dkthep"
        Me.dkthep.Size = New System.Drawing.Size(92, 21)
        Me.dkthep.TabIndex = 112
        Me.dkthep.Text = "20"
        '
        'slthep
        '
        Me.slthep.FormattingEnabled = True
        Me.slthep.Items.AddRange(New Object() {"1", "2", "3", "4", "5", "6", "7", "8", "9", "10", "0", ""})
        Me.slthep.Location = New System.Drawing.Point(135, 66)
        Me.slthep.Name = "slthep"
        Me.slthep.Size = New System.Drawing.Size(92, 21)
        Me.slthep.TabIndex = 111
        Me.slthep.Text = "2"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Font = New System.Drawing.Font("Symbol", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(2, Byte))
        Me.Label3.ForeColor = System.Drawing.Color.White
        Me.Label3.Location = New System.Drawing.Point(233, 68)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(13, 16)
        Me.Label3.TabIndex = 110
        Me.Label3.Text = "f"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.ForeColor = System.Drawing.Color.White
        Me.Label4.Location = New System.Drawing.Point(14, 70)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(115, 13)
        Me.Label4.TabIndex = 109
        Me.Label4.Text = "- Thông tin thanh thép:"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.ForeColor = System.Drawing.Color.White
        Me.Label2.Location = New System.Drawing.Point(14, 32)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(106, 13)
        Me.Label2.TabIndex = 108
        Me.Label2.Text = "- Số hiệu thanh thép:"
        '
        'so_hieu_thep
        '
        Me.so_hieu_thep.Location = New System.Drawing.Point(135, 29)
        Me.so_hieu_thep.Name = "so_hieu_thep"
        Me.so_hieu_thep.Size = New System.Drawing.Size(92, 20)
        Me.so_hieu_thep.TabIndex = 107
        Me.so_hieu_thep.Text = "1"
        '
        'Thep_loai1
        '
        Me.Thep_loai1.AutoSize = True
        Me.Thep_loai1.Checked = True
        Me.Thep_loai1.ForeColor = System.Drawing.Color.White
        Me.Thep_loai1.Location = New System.Drawing.Point(17, 26)
        Me.Thep_loai1.Name = "Thep_loai1"
        Me.Thep_loai1.Size = New System.Drawing.Size(78, 17)
        Me.Thep_loai1.TabIndex = 122
        Me.Thep_loai1.TabStop = True
        Me.Thep_loai1.Text = "Thép loại 1"
        Me.Thep_loai1.UseVisualStyleBackColor = True
        '
        'Thep_loai2
        '
        Me.Thep_loai2.AutoSize = True
        Me.Thep_loai2.ForeColor = System.Drawing.Color.White
        Me.Thep_loai2.Location = New System.Drawing.Point(135, 26)
        Me.Thep_loai2.Name = "Thep_loai2"
        Me.Thep_loai2.Size = New System.Drawing.Size(78, 17)
        Me.Thep_loai2.TabIndex = 123
        Me.Thep_loai2.Text = "Thép loại 2"
        Me.Thep_loai2.UseVisualStyleBackColor = True
        '
        'Thep_loai3
        '
        Me.Thep_loai3.AutoSize = True
        Me.Thep_loai3.ForeColor = System.Drawing.Color.White
        Me.Thep_loai3.Location = New System.Drawing.Point(252, 26)
        Me.Thep_loai3.Name = "Thep_loai3"
        Me.Thep_loai3.Size = New System.Drawing.Size(78, 17)
        Me.Thep_loai3.TabIndex = 124
        Me.Thep_loai3.Text = "Thép loại 3"
        Me.Thep_loai3.UseVisualStyleBackColor = True
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.PictureBox4)
        Me.GroupBox1.Controls.Add(Me.Thep_loai6)
        Me.GroupBox1.Controls.Add(Me.PictureBox5)
        Me.GroupBox1.Controls.Add(Me.Thep_loai5)
        Me.GroupBox1.Controls.Add(Me.PictureBox6)
        Me.GroupBox1.Controls.Add(Me.Thep_loai4)
        Me.GroupBox1.Controls.Add(Me.lbl_L3)
        Me.GroupBox1.Controls.Add(Me.lbl_L2)
        Me.GroupBox1.Controls.Add(Me.lbl_L1)
        Me.GroupBox1.Controls.Add(Me.txtL3)
        Me.GroupBox1.Controls.Add(Me.txtL2)
        Me.GroupBox1.Controls.Add(Me.txtL1)
        Me.GroupBox1.Controls.Add(Me.Chieu_dai)
        Me.GroupBox1.Controls.Add(Me.PictureBox3)
        Me.GroupBox1.Controls.Add(Me.Thep_loai3)
        Me.GroupBox1.Controls.Add(Me.PictureBox1)
        Me.GroupBox1.Controls.Add(Me.Thep_loai2)
        Me.GroupBox1.Controls.Add(Me.PictureBox2)
        Me.GroupBox1.Controls.Add(Me.Thep_loai1)
        Me.GroupBox1.ForeColor = System.Drawing.Color.White
        Me.GroupBox1.Location = New System.Drawing.Point(12, 34)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(358, 284)
        Me.GroupBox1.TabIndex = 125
        Me.GroupBox1.TabStop = False
        '
        'PictureBox4
        '
        Me.PictureBox4.Image = My.Resources.Resources.L7
        Me.PictureBox4.Location = New System.Drawing.Point(252, 125)
        Me.PictureBox4.Name = "PictureBox4"
        Me.PictureBox4.Size = New System.Drawing.Size(92, 31)
        Me.PictureBox4.TabIndex = 133
        Me.PictureBox4.TabStop = False
        '
        'Thep_loai6
        '
        Me.Thep_loai6.AutoSize = True
        Me.Thep_loai6.ForeColor = System.Drawing.Color.White
        Me.Thep_loai6.Location = New System.Drawing.Point(252, 98)
        Me.Thep_loai6.Name = "Thep_loai6"
        Me.Thep_loai6.Size = New System.Drawing.Size(78, 17)
        Me.Thep_loai6.TabIndex = 136
        Me.Thep_loai6.Text = "Thép loại 6"
        Me.Thep_loai6.UseVisualStyleBackColor = True
        '
        'PictureBox5
        '
        Me.PictureBox5.Image = My.Resources.Resources.L2
        Me.PictureBox5.Location = New System.Drawing.Point(17, 125)
        Me.PictureBox5.Name = "PictureBox5"
        Me.PictureBox5.Size = New System.Drawing.Size(92, 31)
        Me.PictureBox5.TabIndex = 131
        Me.PictureBox5.TabStop = False
        '
        'Thep_loai5
        '
        Me.Thep_loai5.AutoSize = True
        Me.Thep_loai5.ForeColor = System.Drawing.Color.White
        Me.Thep_loai5.Location = New System.Drawing.Point(135, 98)
        Me.Thep_loai5.Name = "Thep_loai5"
        Me.Thep_loai5.Size = New System.Drawing.Size(78, 17)
        Me.Thep_loai5.TabIndex = 135
        Me.Thep_loai5.Text = "Thép loại 5"
        Me.Thep_loai5.UseVisualStyleBackColor = True
        '
        'PictureBox6
        '
        Me.PictureBox6.Image = My.Resources.Resources.L6
        Me.PictureBox6.Location = New System.Drawing.Point(135, 125)
        Me.PictureBox6.Name = "PictureBox6"
        Me.PictureBox6.Size = New System.Drawing.Size(92, 31)
        Me.PictureBox6.TabIndex = 132
        Me.PictureBox6.TabStop = False
        '
        'Thep_loai4
        '
        Me.Thep_loai4.AutoSize = True
        Me.Thep_loai4.ForeColor = System.Drawing.Color.White
        Me.Thep_loai4.Location = New System.Drawing.Point(17, 98)
        Me.Thep_loai4.Name = "Thep_loai4"
        Me.Thep_loai4.Size = New System.Drawing.Size(78, 17)
        Me.Thep_loai4.TabIndex = 134
        Me.Thep_loai4.Text = "Thép loại 4"
        Me.Thep_loai4.UseVisualStyleBackColor = True
        '
        'lbl_L3
        '
        Me.lbl_L3.AutoSize = True
        Me.lbl_L3.ForeColor = System.Drawing.Color.White
        Me.lbl_L3.Location = New System.Drawing.Point(14, 249)
        Me.lbl_L3.Name = "lbl_L3"
        Me.lbl_L3.Size = New System.Drawing.Size(103, 13)
        Me.lbl_L3.TabIndex = 130
        Me.lbl_L3.Text = "- Chiều dài đoạn L3:"
        '
        'lbl_L2
        '
        Me.lbl_L2.AutoSize = True
        Me.lbl_L2.ForeColor = System.Drawing.Color.White
        Me.lbl_L2.Location = New System.Drawing.Point(14, 219)
        Me.lbl_L2.Name = "lbl_L2"
        Me.lbl_L2.Size = New System.Drawing.Size(103, 13)
        Me.lbl_L2.TabIndex = 129
        Me.lbl_L2.Text = "- Chiều dài đoạn L2:"
        '
        'lbl_L1
        '
        Me.lbl_L1.AutoSize = True
        Me.lbl_L1.ForeColor = System.Drawing.Color.White
        Me.lbl_L1.Location = New System.Drawing.Point(14, 188)
        Me.lbl_L1.Name = "lbl_L1"
        Me.lbl_L1.Size = New System.Drawing.Size(103, 13)
        Me.lbl_L1.TabIndex = 128
        Me.lbl_L1.Text = "- Chiều dài đoạn L1:"
        '
        'txtL3
        '
        Me.txtL3.Location = New System.Drawing.Point(135, 245)
        Me.txtL3.Name = "txtL3"
        Me.txtL3.Size = New System.Drawing.Size(92, 20)
        Me.txtL3.TabIndex = 127
        '
        'txtL2
        '
        Me.txtL2.Location = New System.Drawing.Point(135, 215)
        Me.txtL2.Name = "txtL2"
        Me.txtL2.Size = New System.Drawing.Size(92, 20)
        Me.txtL2.TabIndex = 126
        '
        'txtL1
        '
        Me.txtL1.Location = New System.Drawing.Point(135, 185)
        Me.txtL1.Name = "txtL1"
        Me.txtL1.Size = New System.Drawing.Size(92, 20)
        Me.txtL1.TabIndex = 125
        '
        'PictureBox3
        '
        Me.PictureBox3.Image = My.Resources.Resources.L4
        Me.PictureBox3.Location = New System.Drawing.Point(252, 54)
        Me.PictureBox3.Name = "PictureBox3"
        Me.PictureBox3.Size = New System.Drawing.Size(92, 31)
        Me.PictureBox3.TabIndex = 121
        Me.PictureBox3.TabStop = False
        '
        'PictureBox1
        '
        Me.PictureBox1.Image = My.Resources.Resources.L1
        Me.PictureBox1.Location = New System.Drawing.Point(17, 54)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(92, 31)
        Me.PictureBox1.TabIndex = 119
        Me.PictureBox1.TabStop = False
        '
        'PictureBox2
        '
        Me.PictureBox2.Image = My.Resources.Resources.L3
        Me.PictureBox2.Location = New System.Drawing.Point(135, 54)
        Me.PictureBox2.Name = "PictureBox2"
        Me.PictureBox2.Size = New System.Drawing.Size(92, 31)
        Me.PictureBox2.TabIndex = 120
        Me.PictureBox2.TabStop = False
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.Label2)
        Me.GroupBox2.Controls.Add(Me.Button1)
        Me.GroupBox2.Controls.Add(Me.so_hieu_thep)
        Me.GroupBox2.Controls.Add(Me.Label4)
        Me.GroupBox2.Controls.Add(Me.Label1)
        Me.GroupBox2.Controls.Add(Me.Label3)
        Me.GroupBox2.Controls.Add(Me.TextBox1)
        Me.GroupBox2.Controls.Add(Me.slthep)
        Me.GroupBox2.Controls.Add(Me.dkthep)
        Me.GroupBox2.ForeColor = System.Drawing.Color.White
        Me.GroupBox2.Location = New System.Drawing.Point(12, 324)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(358, 138)
        Me.GroupBox2.TabIndex = 126
        Me.GroupBox2.TabStop = False
        '
        'LinkLabel111
        '
        Me.LinkLabel111.AutoSize = True
        Me.LinkLabel111.BackColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.LinkLabel111.DisabledLinkColor = System.Drawing.Color.Orange
        Me.LinkLabel111.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.2!, CType((System.Drawing.FontStyle.Bold Or System.Drawing.FontStyle.Italic), System.Drawing.FontStyle), System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LinkLabel111.ForeColor = System.Drawing.SystemColors.ActiveCaptionText
        Me.LinkLabel111.LinkColor = System.Drawing.Color.Yellow
        Me.LinkLabel111.Location = New System.Drawing.Point(130, 11)
        Me.LinkLabel111.Name = "LinkLabel111"
        Me.LinkLabel111.Size = New System.Drawing.Size(268, 17)
        Me.LinkLabel111.TabIndex = 127
        Me.LinkLabel111.TabStop = True
        Me.LinkLabel111.Text = "Link video hướng dẫn Detail thép ..."
        Me.LinkLabel111.VisitedLinkColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(0, Byte), Integer))
        '
        'btnVe
        '
        Me.btnVe.BackColor = System.Drawing.Color.FromArgb(CType(CType(33, Byte), Integer), CType(CType(40, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.btnVe.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnVe.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnVe.ForeColor = System.Drawing.Color.White
        Me.btnVe.Image = My.Resources.Resources.add35
        Me.btnVe.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnVe.Location = New System.Drawing.Point(403, 340)
        Me.btnVe.Name = "btnVe"
        Me.btnVe.Size = New System.Drawing.Size(127, 47)
        Me.btnVe.TabIndex = 106
        Me.btnVe.Text = "Gán thông tin cho thanh thép"
        Me.btnVe.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.btnVe.UseVisualStyleBackColor = False
        '
        'Thong_Ke
        '
        Me.Thong_Ke.BackColor = System.Drawing.Color.FromArgb(CType(CType(33, Byte), Integer), CType(CType(40, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.Thong_Ke.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Thong_Ke.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Thong_Ke.ForeColor = System.Drawing.Color.White
        Me.Thong_Ke.Image = My.Resources.Resources.Autocad35
        Me.Thong_Ke.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.Thong_Ke.Location = New System.Drawing.Point(403, 401)
        Me.Thong_Ke.Name = "Thong_Ke"
        Me.Thong_Ke.Size = New System.Drawing.Size(127, 47)
        Me.Thong_Ke.TabIndex = 105
        Me.Thong_Ke.Text = "Thông kê thép"
        Me.Thong_Ke.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.Thong_Ke.UseVisualStyleBackColor = False
        '
        'GroupBox6
        '
        Me.GroupBox6.Controls.Add(Me.pic_vallaVan)
        Me.GroupBox6.Controls.Add(Me.pic_youtube)
        Me.GroupBox6.Controls.Add(Me.pic_zalo)
        Me.GroupBox6.Controls.Add(Me.Pic_facebook)
        Me.GroupBox6.ForeColor = System.Drawing.Color.White
        Me.GroupBox6.Location = New System.Drawing.Point(375, 35)
        Me.GroupBox6.Margin = New System.Windows.Forms.Padding(2)
        Me.GroupBox6.Name = "GroupBox6"
        Me.GroupBox6.Padding = New System.Windows.Forms.Padding(2)
        Me.GroupBox6.Size = New System.Drawing.Size(176, 284)
        Me.GroupBox6.TabIndex = 128
        Me.GroupBox6.TabStop = False
        Me.GroupBox6.Text = "Kết nối với vallaVan qua các kênh"
        '
        'pic_vallaVan
        '
        Me.pic_vallaVan.Image = My.Resources.Resources.Logo2
        Me.pic_vallaVan.Location = New System.Drawing.Point(9, 52)
        Me.pic_vallaVan.Margin = New System.Windows.Forms.Padding(2)
        Me.pic_vallaVan.Name = "pic_vallaVan"
        Me.pic_vallaVan.Size = New System.Drawing.Size(75, 81)
        Me.pic_vallaVan.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.pic_vallaVan.TabIndex = 97
        Me.pic_vallaVan.TabStop = False
        '
        'pic_youtube
        '
        Me.pic_youtube.Image = My.Resources.Resources.youtube1
        Me.pic_youtube.Location = New System.Drawing.Point(92, 151)
        Me.pic_youtube.Margin = New System.Windows.Forms.Padding(2)
        Me.pic_youtube.Name = "pic_youtube"
        Me.pic_youtube.Size = New System.Drawing.Size(75, 81)
        Me.pic_youtube.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.pic_youtube.TabIndex = 96
        Me.pic_youtube.TabStop = False
        '
        'pic_zalo
        '
        Me.pic_zalo.Image = My.Resources.Resources._65d9beda2498cdc69489
        Me.pic_zalo.Location = New System.Drawing.Point(92, 50)
        Me.pic_zalo.Margin = New System.Windows.Forms.Padding(2)
        Me.pic_zalo.Name = "pic_zalo"
        Me.pic_zalo.Size = New System.Drawing.Size(75, 81)
        Me.pic_zalo.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.pic_zalo.TabIndex = 98
        Me.pic_zalo.TabStop = False
        '
        'Pic_facebook
        '
        Me.Pic_facebook.Image = My.Resources.Resources.Facebook_Logo__2019_
        Me.Pic_facebook.Location = New System.Drawing.Point(9, 151)
        Me.Pic_facebook.Margin = New System.Windows.Forms.Padding(2)
        Me.Pic_facebook.Name = "Pic_facebook"
        Me.Pic_facebook.Size = New System.Drawing.Size(75, 81)
        Me.Pic_facebook.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.Pic_facebook.TabIndex = 95
        Me.Pic_facebook.TabStop = False
        '
        'main_detail
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(59, Byte), Integer), CType(CType(68, Byte), Integer), CType(CType(83, Byte), Integer))
        Me.ClientSize = New System.Drawing.Size(563, 474)
        Me.Controls.Add(Me.GroupBox6)
        Me.Controls.Add(Me.LinkLabel111)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.btnVe)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.Thong_Ke)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.Name = "main_detail"
        Me.Text = "vallaVan-Detail Thép | www.detailing.example"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        CType(Me.PictureBox4, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBox5, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBox6, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBox3, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBox2, System.ComponentModel.ISupportInitialize).EndInit()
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
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents TextBox1 As System.Windows.Forms.TextBox
    Friend WithEvents Chieu_dai As System.Windows.Forms.Button
    Friend WithEvents dkthep As System.Windows.Forms.ComboBox
    Friend WithEvents slthep As System.Windows.Forms.ComboBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents so_hieu_thep As System.Windows.Forms.TextBox
    Friend WithEvents Thong_Ke As System.Windows.Forms.Button
    Friend WithEvents btnVe As System.Windows.Forms.Button
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    Friend WithEvents PictureBox2 As System.Windows.Forms.PictureBox
    Friend WithEvents PictureBox3 As System.Windows.Forms.PictureBox
    Friend WithEvents Thep_loai1 As System.Windows.Forms.RadioButton
    Friend WithEvents Thep_loai2 As System.Windows.Forms.RadioButton
    Friend WithEvents Thep_loai3 As System.Windows.Forms.RadioButton
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents lbl_L3 As System.Windows.Forms.Label
    Friend WithEvents lbl_L2 As System.Windows.Forms.Label
    Friend WithEvents lbl_L1 As System.Windows.Forms.Label
    Friend WithEvents txtL3 As System.Windows.Forms.TextBox
    Friend WithEvents txtL2 As System.Windows.Forms.TextBox
    Friend WithEvents txtL1 As System.Windows.Forms.TextBox
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents LinkLabel111 As System.Windows.Forms.LinkLabel
    Friend WithEvents PictureBox4 As System.Windows.Forms.PictureBox
    Friend WithEvents Thep_loai6 As System.Windows.Forms.RadioButton
    Friend WithEvents PictureBox5 As System.Windows.Forms.PictureBox
    Friend WithEvents Thep_loai5 As System.Windows.Forms.RadioButton
    Friend WithEvents PictureBox6 As System.Windows.Forms.PictureBox
    Friend WithEvents Thep_loai4 As System.Windows.Forms.RadioButton
    Friend WithEvents GroupBox6 As System.Windows.Forms.GroupBox
    Friend WithEvents pic_vallaVan As System.Windows.Forms.PictureBox
    Friend WithEvents pic_youtube As System.Windows.Forms.PictureBox
    Friend WithEvents pic_zalo As System.Windows.Forms.PictureBox
    Friend WithEvents Pic_facebook As System.Windows.Forms.PictureBox
End Class
