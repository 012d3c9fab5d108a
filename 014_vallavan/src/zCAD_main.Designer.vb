<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class zCAD_main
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(zCAD_main))
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.TextBox3 = New System.Windows.Forms.TextBox()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.TextBox2 = New System.Windows.Forms.TextBox()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.TextBox1 = New System.Windows.Forms.TextBox()
        Me.Button1 = New System.Windows.Forms.Button()
        Me.Button2 = New System.Windows.Forms.Button()
        Me.Button3 = New System.Windows.Forms.Button()
        Me.Button4 = New System.Windows.Forms.Button()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.H2_khung = New System.Windows.Forms.TextBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.H1_khung = New System.Windows.Forms.TextBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.L_khung = New System.Windows.Forms.TextBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.so_luong_khung = New System.Windows.Forms.TextBox()
        Me.ten_khung = New System.Windows.Forms.TextBox()
        Me.Pic_chancot2 = New System.Windows.Forms.PictureBox()
        Me.Pic_daucot2 = New System.Windows.Forms.PictureBox()
        Me.Pic_giuadam2 = New System.Windows.Forms.PictureBox()
        Me.Pic_dinhdam = New System.Windows.Forms.PictureBox()
        Me.Pic_giuadam = New System.Windows.Forms.PictureBox()
        Me.Pic_daucot = New System.Windows.Forms.PictureBox()
        Me.Pic_chancot = New System.Windows.Forms.PictureBox()
        Me.PictureBox5 = New System.Windows.Forms.PictureBox()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.PictureBox1 = New System.Windows.Forms.PictureBox()
        Me.hai_nhip = New System.Windows.Forms.RadioButton()
        Me.PictureBox2 = New System.Windows.Forms.PictureBox()
        Me.bon_cot = New System.Windows.Forms.RadioButton()
        Me.PictureBox3 = New System.Windows.Forms.PictureBox()
        Me.ba_cot = New System.Windows.Forms.RadioButton()
        Me.PictureBox4 = New System.Windows.Forms.PictureBox()
        Me.hai_cot = New System.Windows.Forms.RadioButton()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.btnThuNho = New System.Windows.Forms.Button()
        Me.btnDong = New System.Windows.Forms.Button()
        Me.GroupBox3.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        CType(Me.Pic_chancot2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Pic_daucot2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Pic_giuadam2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Pic_dinhdam, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Pic_giuadam, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Pic_daucot, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Pic_chancot, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBox5, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox1.SuspendLayout()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBox2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBox3, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBox4, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.Label8)
        Me.GroupBox3.Controls.Add(Me.TextBox3)
        Me.GroupBox3.Controls.Add(Me.Label7)
        Me.GroupBox3.Controls.Add(Me.TextBox2)
        Me.GroupBox3.Controls.Add(Me.Label6)
        Me.GroupBox3.Controls.Add(Me.TextBox1)
        Me.GroupBox3.Location = New System.Drawing.Point(971, 32)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(286, 288)
        Me.GroupBox3.TabIndex = 95
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "Chân cột"
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.BackColor = System.Drawing.Color.White
        Me.Label8.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label8.ForeColor = System.Drawing.Color.Black
        Me.Label8.Location = New System.Drawing.Point(6, 81)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(122, 13)
        Me.Label8.TabIndex = 72
        Me.Label8.Text = "- Rộng bản mã H1 (mm):"
        '
        'TextBox3
        '
        Me.TextBox3.BackColor = System.Drawing.Color.DimGray
        Me.TextBox3.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TextBox3.ForeColor = System.Drawing.Color.White
        Me.TextBox3.Location = New System.Drawing.Point(144, 78)
        Me.TextBox3.Name = "TextBox3"
        Me.TextBox3.Size = New System.Drawing.Size(59, 20)
        Me.TextBox3.TabIndex = 71
        Me.TextBox3.Text = "24"
        Me.TextBox3.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.BackColor = System.Drawing.Color.White
        Me.Label7.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label7.ForeColor = System.Drawing.Color.Black
        Me.Label7.Location = New System.Drawing.Point(6, 53)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(115, 13)
        Me.Label7.TabIndex = 70
        Me.Label7.Text = "- Cao bản mã H1 (mm):"
        '
        'TextBox2
        '
        Me.TextBox2.BackColor = System.Drawing.Color.DimGray
        Me.TextBox2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TextBox2.ForeColor = System.Drawing.Color.White
        Me.TextBox2.Location = New System.Drawing.Point(144, 50)
        Me.TextBox2.Name = "TextBox2"
        Me.TextBox2.Size = New System.Drawing.Size(59, 20)
        Me.TextBox2.TabIndex = 69
        Me.TextBox2.Text = "24"
        Me.TextBox2.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.BackColor = System.Drawing.Color.White
        Me.Label6.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label6.ForeColor = System.Drawing.Color.Black
        Me.Label6.Location = New System.Drawing.Point(6, 27)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(35, 13)
        Me.Label6.TabIndex = 68
        Me.Label6.Text = "- Tên:"
        '
        'TextBox1
        '
        Me.TextBox1.BackColor = System.Drawing.Color.DimGray
        Me.TextBox1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TextBox1.ForeColor = System.Drawing.Color.White
        Me.TextBox1.Location = New System.Drawing.Point(86, 24)
        Me.TextBox1.Name = "TextBox1"
        Me.TextBox1.Size = New System.Drawing.Size(117, 20)
        Me.TextBox1.TabIndex = 67
        Me.TextBox1.Text = "LK1"
        Me.TextBox1.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Button1
        '
        Me.Button1.BackColor = System.Drawing.Color.DimGray
        Me.Button1.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Button1.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Button1.ForeColor = System.Drawing.Color.White
        Me.Button1.Image = CType(resources.GetObject("Button1.Image"), System.Drawing.Image)
        Me.Button1.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.Button1.Location = New System.Drawing.Point(556, 436)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(112, 47)
        Me.Button1.TabIndex = 94
        Me.Button1.Text = "       Lưu đóng"
        Me.Button1.UseVisualStyleBackColor = False
        '
        'Button2
        '
        Me.Button2.BackColor = System.Drawing.Color.DimGray
        Me.Button2.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Button2.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Button2.ForeColor = System.Drawing.Color.White
        Me.Button2.Image = CType(resources.GetObject("Button2.Image"), System.Drawing.Image)
        Me.Button2.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.Button2.Location = New System.Drawing.Point(428, 436)
        Me.Button2.Name = "Button2"
        Me.Button2.Size = New System.Drawing.Size(112, 47)
        Me.Button2.TabIndex = 93
        Me.Button2.Text = "      Xóa tầng"
        Me.Button2.UseVisualStyleBackColor = False
        '
        'Button3
        '
        Me.Button3.BackColor = System.Drawing.Color.DimGray
        Me.Button3.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Button3.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Button3.ForeColor = System.Drawing.Color.White
        Me.Button3.Image = CType(resources.GetObject("Button3.Image"), System.Drawing.Image)
        Me.Button3.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.Button3.Location = New System.Drawing.Point(556, 369)
        Me.Button3.Name = "Button3"
        Me.Button3.Size = New System.Drawing.Size(112, 47)
        Me.Button3.TabIndex = 92
        Me.Button3.Text = "     Sửa tầng"
        Me.Button3.UseVisualStyleBackColor = False
        '
        'Button4
        '
        Me.Button4.BackColor = System.Drawing.Color.DimGray
        Me.Button4.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Button4.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Button4.ForeColor = System.Drawing.Color.White
        Me.Button4.Image = CType(resources.GetObject("Button4.Image"), System.Drawing.Image)
        Me.Button4.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.Button4.Location = New System.Drawing.Point(428, 369)
        Me.Button4.Name = "Button4"
        Me.Button4.Size = New System.Drawing.Size(112, 47)
        Me.Button4.TabIndex = 91
        Me.Button4.Text = "       Thêm tầng"
        Me.Button4.UseVisualStyleBackColor = False
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.Label5)
        Me.GroupBox2.Controls.Add(Me.H2_khung)
        Me.GroupBox2.Controls.Add(Me.Label2)
        Me.GroupBox2.Controls.Add(Me.H1_khung)
        Me.GroupBox2.Controls.Add(Me.Label1)
        Me.GroupBox2.Controls.Add(Me.L_khung)
        Me.GroupBox2.Controls.Add(Me.Label3)
        Me.GroupBox2.Controls.Add(Me.Label4)
        Me.GroupBox2.Controls.Add(Me.so_luong_khung)
        Me.GroupBox2.Controls.Add(Me.ten_khung)
        Me.GroupBox2.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupBox2.Location = New System.Drawing.Point(17, 300)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(345, 198)
        Me.GroupBox2.TabIndex = 90
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Kích thước chính"
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.BackColor = System.Drawing.Color.White
        Me.Label5.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label5.ForeColor = System.Drawing.Color.Black
        Me.Label5.Location = New System.Drawing.Point(22, 161)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(131, 16)
        Me.Label5.TabIndex = 66
        Me.Label5.Text = "- Chiều cao H2 (mm):"
        '
        'H2_khung
        '
        Me.H2_khung.BackColor = System.Drawing.Color.DimGray
        Me.H2_khung.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.H2_khung.ForeColor = System.Drawing.Color.White
        Me.H2_khung.Location = New System.Drawing.Point(174, 160)
        Me.H2_khung.Name = "H2_khung"
        Me.H2_khung.Size = New System.Drawing.Size(149, 22)
        Me.H2_khung.TabIndex = 65
        Me.H2_khung.Text = "3000"
        Me.H2_khung.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.BackColor = System.Drawing.Color.White
        Me.Label2.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.ForeColor = System.Drawing.Color.Black
        Me.Label2.Location = New System.Drawing.Point(22, 129)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(131, 16)
        Me.Label2.TabIndex = 64
        Me.Label2.Text = "- Chiều cao H1 (mm):"
        '
        'H1_khung
        '
        Me.H1_khung.BackColor = System.Drawing.Color.DimGray
        Me.H1_khung.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.H1_khung.ForeColor = System.Drawing.Color.White
        Me.H1_khung.Location = New System.Drawing.Point(174, 128)
        Me.H1_khung.Name = "H1_khung"
        Me.H1_khung.Size = New System.Drawing.Size(149, 22)
        Me.H1_khung.TabIndex = 63
        Me.H1_khung.Text = "9000"
        Me.H1_khung.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.BackColor = System.Drawing.Color.White
        Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.ForeColor = System.Drawing.Color.Black
        Me.Label1.Location = New System.Drawing.Point(22, 95)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(128, 16)
        Me.Label1.TabIndex = 62
        Me.Label1.Text = "- Nhịp khung L (mm):"
        '
        'L_khung
        '
        Me.L_khung.BackColor = System.Drawing.Color.DimGray
        Me.L_khung.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.L_khung.ForeColor = System.Drawing.Color.White
        Me.L_khung.Location = New System.Drawing.Point(174, 94)
        Me.L_khung.Name = "L_khung"
        Me.L_khung.Size = New System.Drawing.Size(149, 22)
        Me.L_khung.TabIndex = 61
        Me.L_khung.Text = "36000"
        Me.L_khung.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.BackColor = System.Drawing.Color.White
        Me.Label3.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3.ForeColor = System.Drawing.Color.Black
        Me.Label3.Location = New System.Drawing.Point(22, 63)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(110, 16)
        Me.Label3.TabIndex = 60
        Me.Label3.Text = "- Số lượng khung:"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.BackColor = System.Drawing.Color.White
        Me.Label4.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label4.ForeColor = System.Drawing.Color.Black
        Me.Label4.Location = New System.Drawing.Point(22, 34)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(81, 16)
        Me.Label4.TabIndex = 59
        Me.Label4.Text = "- Tên khung:"
        '
        'so_luong_khung
        '
        Me.so_luong_khung.BackColor = System.Drawing.Color.DimGray
        Me.so_luong_khung.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.so_luong_khung.ForeColor = System.Drawing.Color.White
        Me.so_luong_khung.Location = New System.Drawing.Point(174, 62)
        Me.so_luong_khung.Name = "so_luong_khung"
        Me.so_luong_khung.Size = New System.Drawing.Size(149, 22)
        Me.so_luong_khung.TabIndex = 58
        Me.so_luong_khung.Text = "24"
        Me.so_luong_khung.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'ten_khung
        '
        Me.ten_khung.BackColor = System.Drawing.Color.DimGray
        Me.ten_khung.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ten_khung.ForeColor = System.Drawing.Color.White
        Me.ten_khung.Location = New System.Drawing.Point(174, 32)
        Me.ten_khung.Name = "ten_khung"
        Me.ten_khung.Size = New System.Drawing.Size(149, 22)
        Me.ten_khung.TabIndex = 57
        Me.ten_khung.Text = "Khung K2"
        '
        'Pic_chancot2
        '
        Me.Pic_chancot2.Cursor = System.Windows.Forms.Cursors.Hand
        Me.Pic_chancot2.Image = CType(resources.GetObject("Pic_chancot2.Image"), System.Drawing.Image)
        Me.Pic_chancot2.Location = New System.Drawing.Point(834, 247)
        Me.Pic_chancot2.Name = "Pic_chancot2"
        Me.Pic_chancot2.Size = New System.Drawing.Size(86, 65)
        Me.Pic_chancot2.TabIndex = 89
        Me.Pic_chancot2.TabStop = False
        '
        'Pic_daucot2
        '
        Me.Pic_daucot2.Cursor = System.Windows.Forms.Cursors.Hand
        Me.Pic_daucot2.Image = CType(resources.GetObject("Pic_daucot2.Image"), System.Drawing.Image)
        Me.Pic_daucot2.Location = New System.Drawing.Point(810, 72)
        Me.Pic_daucot2.Name = "Pic_daucot2"
        Me.Pic_daucot2.Size = New System.Drawing.Size(85, 85)
        Me.Pic_daucot2.TabIndex = 88
        Me.Pic_daucot2.TabStop = False
        '
        'Pic_giuadam2
        '
        Me.Pic_giuadam2.Cursor = System.Windows.Forms.Cursors.Hand
        Me.Pic_giuadam2.Image = CType(resources.GetObject("Pic_giuadam2.Image"), System.Drawing.Image)
        Me.Pic_giuadam2.Location = New System.Drawing.Point(730, 59)
        Me.Pic_giuadam2.Name = "Pic_giuadam2"
        Me.Pic_giuadam2.Size = New System.Drawing.Size(68, 77)
        Me.Pic_giuadam2.TabIndex = 87
        Me.Pic_giuadam2.TabStop = False
        '
        'Pic_dinhdam
        '
        Me.Pic_dinhdam.Cursor = System.Windows.Forms.Cursors.Hand
        Me.Pic_dinhdam.Image = CType(resources.GetObject("Pic_dinhdam.Image"), System.Drawing.Image)
        Me.Pic_dinhdam.Location = New System.Drawing.Point(626, 49)
        Me.Pic_dinhdam.Name = "Pic_dinhdam"
        Me.Pic_dinhdam.Size = New System.Drawing.Size(85, 77)
        Me.Pic_dinhdam.TabIndex = 86
        Me.Pic_dinhdam.TabStop = False
        '
        'Pic_giuadam
        '
        Me.Pic_giuadam.Cursor = System.Windows.Forms.Cursors.Hand
        Me.Pic_giuadam.Image = CType(resources.GetObject("Pic_giuadam.Image"), System.Drawing.Image)
        Me.Pic_giuadam.Location = New System.Drawing.Point(548, 56)
        Me.Pic_giuadam.Name = "Pic_giuadam"
        Me.Pic_giuadam.Size = New System.Drawing.Size(65, 60)
        Me.Pic_giuadam.TabIndex = 85
        Me.Pic_giuadam.TabStop = False
        '
        'Pic_daucot
        '
        Me.Pic_daucot.Cursor = System.Windows.Forms.Cursors.Hand
        Me.Pic_daucot.Image = CType(resources.GetObject("Pic_daucot.Image"), System.Drawing.Image)
        Me.Pic_daucot.Location = New System.Drawing.Point(443, 82)
        Me.Pic_daucot.Name = "Pic_daucot"
        Me.Pic_daucot.Size = New System.Drawing.Size(85, 75)
        Me.Pic_daucot.TabIndex = 84
        Me.Pic_daucot.TabStop = False
        '
        'Pic_chancot
        '
        Me.Pic_chancot.Cursor = System.Windows.Forms.Cursors.Hand
        Me.Pic_chancot.Image = CType(resources.GetObject("Pic_chancot.Image"), System.Drawing.Image)
        Me.Pic_chancot.Location = New System.Drawing.Point(442, 255)
        Me.Pic_chancot.Name = "Pic_chancot"
        Me.Pic_chancot.Size = New System.Drawing.Size(86, 65)
        Me.Pic_chancot.TabIndex = 83
        Me.Pic_chancot.TabStop = False
        '
        'PictureBox5
        '
        Me.PictureBox5.Image = CType(resources.GetObject("PictureBox5.Image"), System.Drawing.Image)
        Me.PictureBox5.Location = New System.Drawing.Point(400, 48)
        Me.PictureBox5.Name = "PictureBox5"
        Me.PictureBox5.Size = New System.Drawing.Size(500, 295)
        Me.PictureBox5.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.PictureBox5.TabIndex = 82
        Me.PictureBox5.TabStop = False
        '
        'GroupBox1
        '
        Me.GroupBox1.BackColor = System.Drawing.Color.White
        Me.GroupBox1.Controls.Add(Me.PictureBox1)
        Me.GroupBox1.Controls.Add(Me.hai_nhip)
        Me.GroupBox1.Controls.Add(Me.PictureBox2)
        Me.GroupBox1.Controls.Add(Me.bon_cot)
        Me.GroupBox1.Controls.Add(Me.PictureBox3)
        Me.GroupBox1.Controls.Add(Me.ba_cot)
        Me.GroupBox1.Controls.Add(Me.PictureBox4)
        Me.GroupBox1.Controls.Add(Me.hai_cot)
        Me.GroupBox1.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupBox1.Location = New System.Drawing.Point(17, 48)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(345, 246)
        Me.GroupBox1.TabIndex = 81
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Lựa chọn dạng khung"
        '
        'PictureBox1
        '
        Me.PictureBox1.Cursor = System.Windows.Forms.Cursors.Hand
        Me.PictureBox1.Image = CType(resources.GetObject("PictureBox1.Image"), System.Drawing.Image)
        Me.PictureBox1.Location = New System.Drawing.Point(4, 26)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(163, 72)
        Me.PictureBox1.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.PictureBox1.TabIndex = 57
        Me.PictureBox1.TabStop = False
        '
        'hai_nhip
        '
        Me.hai_nhip.AutoSize = True
        Me.hai_nhip.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.hai_nhip.ForeColor = System.Drawing.Color.Black
        Me.hai_nhip.Location = New System.Drawing.Point(205, 219)
        Me.hai_nhip.Name = "hai_nhip"
        Me.hai_nhip.Size = New System.Drawing.Size(101, 20)
        Me.hai_nhip.TabIndex = 64
        Me.hai_nhip.Text = "Khung 2 nhịp"
        Me.hai_nhip.UseVisualStyleBackColor = True
        '
        'PictureBox2
        '
        Me.PictureBox2.Cursor = System.Windows.Forms.Cursors.Hand
        Me.PictureBox2.Image = CType(resources.GetObject("PictureBox2.Image"), System.Drawing.Image)
        Me.PictureBox2.Location = New System.Drawing.Point(174, 26)
        Me.PictureBox2.Name = "PictureBox2"
        Me.PictureBox2.Size = New System.Drawing.Size(163, 72)
        Me.PictureBox2.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.PictureBox2.TabIndex = 58
        Me.PictureBox2.TabStop = False
        '
        'bon_cot
        '
        Me.bon_cot.AutoSize = True
        Me.bon_cot.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.bon_cot.ForeColor = System.Drawing.Color.Black
        Me.bon_cot.Location = New System.Drawing.Point(39, 219)
        Me.bon_cot.Name = "bon_cot"
        Me.bon_cot.Size = New System.Drawing.Size(94, 20)
        Me.bon_cot.TabIndex = 63
        Me.bon_cot.Text = "Khung 4 cột"
        Me.bon_cot.UseVisualStyleBackColor = True
        '
        'PictureBox3
        '
        Me.PictureBox3.Cursor = System.Windows.Forms.Cursors.Hand
        Me.PictureBox3.Image = CType(resources.GetObject("PictureBox3.Image"), System.Drawing.Image)
        Me.PictureBox3.Location = New System.Drawing.Point(4, 141)
        Me.PictureBox3.Name = "PictureBox3"
        Me.PictureBox3.Size = New System.Drawing.Size(163, 72)
        Me.PictureBox3.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.PictureBox3.TabIndex = 59
        Me.PictureBox3.TabStop = False
        '
        'ba_cot
        '
        Me.ba_cot.AutoSize = True
        Me.ba_cot.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ba_cot.ForeColor = System.Drawing.Color.Black
        Me.ba_cot.Location = New System.Drawing.Point(205, 104)
        Me.ba_cot.Name = "ba_cot"
        Me.ba_cot.Size = New System.Drawing.Size(94, 20)
        Me.ba_cot.TabIndex = 62
        Me.ba_cot.Text = "Khung 3 cột"
        Me.ba_cot.UseVisualStyleBackColor = True
        '
        'PictureBox4
        '
        Me.PictureBox4.Cursor = System.Windows.Forms.Cursors.Hand
        Me.PictureBox4.Image = CType(resources.GetObject("PictureBox4.Image"), System.Drawing.Image)
        Me.PictureBox4.Location = New System.Drawing.Point(174, 141)
        Me.PictureBox4.Name = "PictureBox4"
        Me.PictureBox4.Size = New System.Drawing.Size(163, 72)
        Me.PictureBox4.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.PictureBox4.TabIndex = 60
        Me.PictureBox4.TabStop = False
        '
        'hai_cot
        '
        Me.hai_cot.AutoSize = True
        Me.hai_cot.Checked = True
        Me.hai_cot.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.hai_cot.ForeColor = System.Drawing.Color.Black
        Me.hai_cot.Location = New System.Drawing.Point(39, 104)
        Me.hai_cot.Name = "hai_cot"
        Me.hai_cot.Size = New System.Drawing.Size(94, 20)
        Me.hai_cot.TabIndex = 61
        Me.hai_cot.TabStop = True
        Me.hai_cot.Text = "Khung 2 cột"
        Me.hai_cot.UseVisualStyleBackColor = True
        '
        'Panel1
        '
        Me.Panel1.BackColor = System.Drawing.Color.DimGray
        Me.Panel1.Controls.Add(Me.Label11)
        Me.Panel1.Controls.Add(Me.btnThuNho)
        Me.Panel1.Controls.Add(Me.btnDong)
        Me.Panel1.Location = New System.Drawing.Point(12, 12)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(888, 30)
        Me.Panel1.TabIndex = 80
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label11.ForeColor = System.Drawing.Color.White
        Me.Label11.Location = New System.Drawing.Point(13, 7)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(197, 16)
        Me.Label11.TabIndex = 39
        Me.Label11.Text = "Vẽ kết cấu khung thép tiền chế..."
        '
        'btnThuNho
        '
        Me.btnThuNho.BackColor = System.Drawing.Color.DarkGreen
        Me.btnThuNho.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnThuNho.ForeColor = System.Drawing.Color.Olive
        Me.btnThuNho.Location = New System.Drawing.Point(818, 2)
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
        Me.btnDong.Location = New System.Drawing.Point(853, 2)
        Me.btnDong.Name = "btnDong"
        Me.btnDong.Size = New System.Drawing.Size(30, 25)
        Me.btnDong.TabIndex = 37
        Me.btnDong.Text = "x"
        Me.btnDong.UseVisualStyleBackColor = False
        '
        'zCAD_main
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.White
        Me.ClientSize = New System.Drawing.Size(916, 516)
        Me.Controls.Add(Me.GroupBox3)
        Me.Controls.Add(Me.Button1)
        Me.Controls.Add(Me.Button2)
        Me.Controls.Add(Me.Button3)
        Me.Controls.Add(Me.Button4)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.Pic_chancot2)
        Me.Controls.Add(Me.Pic_daucot2)
        Me.Controls.Add(Me.Pic_giuadam2)
        Me.Controls.Add(Me.Pic_dinhdam)
        Me.Controls.Add(Me.Pic_giuadam)
        Me.Controls.Add(Me.Pic_daucot)
        Me.Controls.Add(Me.Pic_chancot)
        Me.Controls.Add(Me.PictureBox5)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.Panel1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.Name = "zCAD_main"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "zCAD_main"
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox3.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        CType(Me.Pic_chancot2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Pic_daucot2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Pic_giuadam2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Pic_dinhdam, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Pic_giuadam, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Pic_daucot, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Pic_chancot, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBox5, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBox2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBox3, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBox4, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents TextBox3 As System.Windows.Forms.TextBox
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents TextBox2 As System.Windows.Forms.TextBox
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents TextBox1 As System.Windows.Forms.TextBox
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents Button2 As System.Windows.Forms.Button
    Friend WithEvents Button3 As System.Windows.Forms.Button
    Friend WithEvents Button4 As System.Windows.Forms.Button
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents H2_khung As System.Windows.Forms.TextBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents H1_khung As System.Windows.Forms.TextBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents L_khung As System.Windows.Forms.TextBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents so_luong_khung As System.Windows.Forms.TextBox
    Friend WithEvents ten_khung As System.Windows.Forms.TextBox
    Friend WithEvents Pic_chancot2 As System.Windows.Forms.PictureBox
    Friend WithEvents Pic_daucot2 As System.Windows.Forms.PictureBox
    Friend WithEvents Pic_giuadam2 As System.Windows.Forms.PictureBox
    Friend WithEvents Pic_dinhdam As System.Windows.Forms.PictureBox
    Friend WithEvents Pic_giuadam As System.Windows.Forms.PictureBox
    Friend WithEvents Pic_daucot As System.Windows.Forms.PictureBox
    Friend WithEvents Pic_chancot As System.Windows.Forms.PictureBox
    Friend WithEvents PictureBox5 As System.Windows.Forms.PictureBox
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    Friend WithEvents hai_nhip As System.Windows.Forms.RadioButton
    Friend WithEvents PictureBox2 As System.Windows.Forms.PictureBox
    Friend WithEvents bon_cot As System.Windows.Forms.RadioButton
    Friend WithEvents PictureBox3 As System.Windows.Forms.PictureBox
    Friend WithEvents ba_cot As System.Windows.Forms.RadioButton
    Friend WithEvents PictureBox4 As System.Windows.Forms.PictureBox
    Friend WithEvents hai_cot As System.Windows.Forms.RadioButton
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents btnThuNho As System.Windows.Forms.Button
    Friend WithEvents btnDong As System.Windows.Forms.Button
End Class
