<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class zCAD_chan_cot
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(zCAD_chan_cot))
        Me.btn_new_project = New System.Windows.Forms.Button()
        Me.btnVe = New System.Windows.Forms.Button()
        Me.Button10 = New System.Windows.Forms.Button()
        Me.Button9 = New System.Windows.Forms.Button()
        Me.Button8 = New System.Windows.Forms.Button()
        Me.Button7 = New System.Windows.Forms.Button()
        Me.GroupBox4 = New System.Windows.Forms.GroupBox()
        Me.Y_tang_cung1 = New System.Windows.Forms.TextBox()
        Me.Label18 = New System.Windows.Forms.Label()
        Me.day_tang_cung1 = New System.Windows.Forms.TextBox()
        Me.Label15 = New System.Windows.Forms.Label()
        Me.cao_tang_cung1 = New System.Windows.Forms.TextBox()
        Me.Label16 = New System.Windows.Forms.Label()
        Me.rong_tang_cung1 = New System.Windows.Forms.TextBox()
        Me.Label17 = New System.Windows.Forms.Label()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.Day_ma1 = New System.Windows.Forms.TextBox()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.Ma_y1 = New System.Windows.Forms.TextBox()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.Ma_x1 = New System.Windows.Forms.TextBox()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.bn_next = New System.Windows.Forms.Button()
        Me.Label21 = New System.Windows.Forms.Label()
        Me.Y_buong2 = New System.Windows.Forms.TextBox()
        Me.Label20 = New System.Windows.Forms.Label()
        Me.doi_xung_tang_cung = New System.Windows.Forms.TextBox()
        Me.Label19 = New System.Windows.Forms.Label()
        Me.khoang_cach_bulong = New System.Windows.Forms.TextBox()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.Y_buong1 = New System.Windows.Forms.TextBox()
        Me.Label14 = New System.Windows.Forms.Label()
        Me.X_buong1 = New System.Windows.Forms.TextBox()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.L_buong1 = New System.Windows.Forms.TextBox()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.DK_buong1 = New System.Windows.Forms.TextBox()
        Me.sl_bl1 = New System.Windows.Forms.ComboBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.name_chi_tiet = New System.Windows.Forms.TextBox()
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.Day_bung1 = New System.Windows.Forms.TextBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Day_canh1 = New System.Windows.Forms.TextBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Bcot1 = New System.Windows.Forms.TextBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Hcot1 = New System.Windows.Forms.TextBox()
        Me.PictureBox1 = New System.Windows.Forms.PictureBox()
        Me.GroupBox4.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'btn_new_project
        '
        Me.btn_new_project.BackColor = System.Drawing.Color.DimGray
        Me.btn_new_project.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btn_new_project.ForeColor = System.Drawing.Color.White
        Me.btn_new_project.Image = CType(resources.GetObject("btn_new_project.Image"), System.Drawing.Image)
        Me.btn_new_project.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btn_new_project.Location = New System.Drawing.Point(904, 319)
        Me.btn_new_project.Name = "btn_new_project"
        Me.btn_new_project.Size = New System.Drawing.Size(84, 40)
        Me.btn_new_project.TabIndex = 105
        Me.btn_new_project.Text = "Tạo mới"
        Me.btn_new_project.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.btn_new_project.UseVisualStyleBackColor = False
        '
        'btnVe
        '
        Me.btnVe.BackColor = System.Drawing.Color.DimGray
        Me.btnVe.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnVe.ForeColor = System.Drawing.Color.White
        Me.btnVe.Image = CType(resources.GetObject("btnVe.Image"), System.Drawing.Image)
        Me.btnVe.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnVe.Location = New System.Drawing.Point(904, 528)
        Me.btnVe.Name = "btnVe"
        Me.btnVe.Size = New System.Drawing.Size(84, 40)
        Me.btnVe.TabIndex = 104
        Me.btnVe.Text = "Xuất bản vẽ"
        Me.btnVe.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.btnVe.UseVisualStyleBackColor = False
        '
        'Button10
        '
        Me.Button10.BackColor = System.Drawing.Color.DimGray
        Me.Button10.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Button10.ForeColor = System.Drawing.Color.White
        Me.Button10.Image = CType(resources.GetObject("Button10.Image"), System.Drawing.Image)
        Me.Button10.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.Button10.Location = New System.Drawing.Point(904, 476)
        Me.Button10.Name = "Button10"
        Me.Button10.Size = New System.Drawing.Size(84, 40)
        Me.Button10.TabIndex = 103
        Me.Button10.Text = "Save As"
        Me.Button10.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.Button10.UseVisualStyleBackColor = False
        '
        'Button9
        '
        Me.Button9.BackColor = System.Drawing.Color.DimGray
        Me.Button9.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Button9.ForeColor = System.Drawing.Color.White
        Me.Button9.Image = CType(resources.GetObject("Button9.Image"), System.Drawing.Image)
        Me.Button9.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.Button9.Location = New System.Drawing.Point(904, 424)
        Me.Button9.Name = "Button9"
        Me.Button9.Size = New System.Drawing.Size(84, 40)
        Me.Button9.TabIndex = 102
        Me.Button9.Text = "Save"
        Me.Button9.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.Button9.UseVisualStyleBackColor = False
        '
        'Button8
        '
        Me.Button8.BackColor = System.Drawing.Color.DimGray
        Me.Button8.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Button8.ForeColor = System.Drawing.Color.White
        Me.Button8.Image = CType(resources.GetObject("Button8.Image"), System.Drawing.Image)
        Me.Button8.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.Button8.Location = New System.Drawing.Point(904, 372)
        Me.Button8.Name = "Button8"
        Me.Button8.Size = New System.Drawing.Size(84, 40)
        Me.Button8.TabIndex = 101
        Me.Button8.Text = "Open"
        Me.Button8.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.Button8.UseVisualStyleBackColor = False
        '
        'Button7
        '
        Me.Button7.BackColor = System.Drawing.Color.DimGray
        Me.Button7.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Button7.ForeColor = System.Drawing.Color.White
        Me.Button7.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.Button7.Location = New System.Drawing.Point(904, 582)
        Me.Button7.Name = "Button7"
        Me.Button7.Size = New System.Drawing.Size(84, 40)
        Me.Button7.TabIndex = 100
        Me.Button7.Text = "     Acad"
        Me.Button7.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.Button7.UseVisualStyleBackColor = False
        '
        'GroupBox4
        '
        Me.GroupBox4.Controls.Add(Me.Y_tang_cung1)
        Me.GroupBox4.Controls.Add(Me.Label18)
        Me.GroupBox4.Controls.Add(Me.day_tang_cung1)
        Me.GroupBox4.Controls.Add(Me.Label15)
        Me.GroupBox4.Controls.Add(Me.cao_tang_cung1)
        Me.GroupBox4.Controls.Add(Me.Label16)
        Me.GroupBox4.Controls.Add(Me.rong_tang_cung1)
        Me.GroupBox4.Controls.Add(Me.Label17)
        Me.GroupBox4.ForeColor = System.Drawing.Color.Black
        Me.GroupBox4.Location = New System.Drawing.Point(2, 481)
        Me.GroupBox4.Name = "GroupBox4"
        Me.GroupBox4.Size = New System.Drawing.Size(363, 141)
        Me.GroupBox4.TabIndex = 99
        Me.GroupBox4.TabStop = False
        Me.GroupBox4.Text = "Tăng cứng chân cột"
        '
        'Y_tang_cung1
        '
        Me.Y_tang_cung1.BackColor = System.Drawing.Color.DimGray
        Me.Y_tang_cung1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Y_tang_cung1.ForeColor = System.Drawing.Color.White
        Me.Y_tang_cung1.Location = New System.Drawing.Point(233, 112)
        Me.Y_tang_cung1.Name = "Y_tang_cung1"
        Me.Y_tang_cung1.Size = New System.Drawing.Size(109, 20)
        Me.Y_tang_cung1.TabIndex = 83
        Me.Y_tang_cung1.Text = "197"
        Me.Y_tang_cung1.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label18
        '
        Me.Label18.AutoSize = True
        Me.Label18.BackColor = System.Drawing.Color.White
        Me.Label18.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label18.ForeColor = System.Drawing.Color.Black
        Me.Label18.Location = New System.Drawing.Point(10, 115)
        Me.Label18.Name = "Label18"
        Me.Label18.Size = New System.Drawing.Size(169, 13)
        Me.Label18.TabIndex = 82
        Me.Label18.Text = "- Mép bản mã đến tăng cứng (Ty):"
        '
        'day_tang_cung1
        '
        Me.day_tang_cung1.BackColor = System.Drawing.Color.DimGray
        Me.day_tang_cung1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.day_tang_cung1.ForeColor = System.Drawing.Color.White
        Me.day_tang_cung1.Location = New System.Drawing.Point(233, 81)
        Me.day_tang_cung1.Name = "day_tang_cung1"
        Me.day_tang_cung1.Size = New System.Drawing.Size(109, 20)
        Me.day_tang_cung1.TabIndex = 81
        Me.day_tang_cung1.Text = "6"
        Me.day_tang_cung1.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label15
        '
        Me.Label15.AutoSize = True
        Me.Label15.BackColor = System.Drawing.Color.White
        Me.Label15.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label15.ForeColor = System.Drawing.Color.Black
        Me.Label15.Location = New System.Drawing.Point(13, 53)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New System.Drawing.Size(82, 13)
        Me.Label15.TabIndex = 72
        Me.Label15.Text = "- Chiều cao (Tz)"
        '
        'cao_tang_cung1
        '
        Me.cao_tang_cung1.BackColor = System.Drawing.Color.DimGray
        Me.cao_tang_cung1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cao_tang_cung1.ForeColor = System.Drawing.Color.White
        Me.cao_tang_cung1.Location = New System.Drawing.Point(233, 50)
        Me.cao_tang_cung1.Name = "cao_tang_cung1"
        Me.cao_tang_cung1.Size = New System.Drawing.Size(109, 20)
        Me.cao_tang_cung1.TabIndex = 71
        Me.cao_tang_cung1.Text = "90"
        Me.cao_tang_cung1.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label16
        '
        Me.Label16.AutoSize = True
        Me.Label16.BackColor = System.Drawing.Color.White
        Me.Label16.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label16.ForeColor = System.Drawing.Color.Black
        Me.Label16.Location = New System.Drawing.Point(13, 22)
        Me.Label16.Name = "Label16"
        Me.Label16.Size = New System.Drawing.Size(88, 13)
        Me.Label16.TabIndex = 70
        Me.Label16.Text = "- Chiều rộng (Tx):"
        '
        'rong_tang_cung1
        '
        Me.rong_tang_cung1.BackColor = System.Drawing.Color.DimGray
        Me.rong_tang_cung1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rong_tang_cung1.ForeColor = System.Drawing.Color.White
        Me.rong_tang_cung1.Location = New System.Drawing.Point(233, 19)
        Me.rong_tang_cung1.Name = "rong_tang_cung1"
        Me.rong_tang_cung1.Size = New System.Drawing.Size(109, 20)
        Me.rong_tang_cung1.TabIndex = 69
        Me.rong_tang_cung1.Text = "90"
        Me.rong_tang_cung1.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label17
        '
        Me.Label17.AutoSize = True
        Me.Label17.BackColor = System.Drawing.Color.White
        Me.Label17.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label17.ForeColor = System.Drawing.Color.Black
        Me.Label17.Location = New System.Drawing.Point(13, 84)
        Me.Label17.Name = "Label17"
        Me.Label17.Size = New System.Drawing.Size(107, 13)
        Me.Label17.TabIndex = 80
        Me.Label17.Text = "- Dày bản tăng cứng:"
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.Day_ma1)
        Me.GroupBox2.Controls.Add(Me.Label7)
        Me.GroupBox2.Controls.Add(Me.Ma_y1)
        Me.GroupBox2.Controls.Add(Me.Label9)
        Me.GroupBox2.Controls.Add(Me.Ma_x1)
        Me.GroupBox2.Controls.Add(Me.Label10)
        Me.GroupBox2.ForeColor = System.Drawing.Color.White
        Me.GroupBox2.Location = New System.Drawing.Point(2, 85)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(363, 104)
        Me.GroupBox2.TabIndex = 98
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Bản mã"
        '
        'Day_ma1
        '
        Me.Day_ma1.BackColor = System.Drawing.Color.DimGray
        Me.Day_ma1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Day_ma1.ForeColor = System.Drawing.Color.White
        Me.Day_ma1.Location = New System.Drawing.Point(233, 75)
        Me.Day_ma1.Name = "Day_ma1"
        Me.Day_ma1.Size = New System.Drawing.Size(109, 20)
        Me.Day_ma1.TabIndex = 81
        Me.Day_ma1.Text = "20"
        Me.Day_ma1.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.BackColor = System.Drawing.Color.White
        Me.Label7.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label7.ForeColor = System.Drawing.Color.Black
        Me.Label7.Location = New System.Drawing.Point(10, 49)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(154, 13)
        Me.Label7.TabIndex = 72
        Me.Label7.Text = "- Mép cột đến mép bản mã (Y):"
        '
        'Ma_y1
        '
        Me.Ma_y1.BackColor = System.Drawing.Color.DimGray
        Me.Ma_y1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Ma_y1.ForeColor = System.Drawing.Color.White
        Me.Ma_y1.Location = New System.Drawing.Point(233, 44)
        Me.Ma_y1.Name = "Ma_y1"
        Me.Ma_y1.Size = New System.Drawing.Size(109, 20)
        Me.Ma_y1.TabIndex = 71
        Me.Ma_y1.Text = "0"
        Me.Ma_y1.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.BackColor = System.Drawing.Color.White
        Me.Label9.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label9.ForeColor = System.Drawing.Color.Black
        Me.Label9.Location = New System.Drawing.Point(10, 18)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(154, 13)
        Me.Label9.TabIndex = 70
        Me.Label9.Text = "- Mép cột đến mép bản mã (X):"
        '
        'Ma_x1
        '
        Me.Ma_x1.BackColor = System.Drawing.Color.DimGray
        Me.Ma_x1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Ma_x1.ForeColor = System.Drawing.Color.White
        Me.Ma_x1.Location = New System.Drawing.Point(233, 15)
        Me.Ma_x1.Name = "Ma_x1"
        Me.Ma_x1.Size = New System.Drawing.Size(109, 20)
        Me.Ma_x1.TabIndex = 69
        Me.Ma_x1.Text = "25"
        Me.Ma_x1.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.BackColor = System.Drawing.Color.White
        Me.Label10.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label10.ForeColor = System.Drawing.Color.Black
        Me.Label10.Location = New System.Drawing.Point(10, 77)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(73, 13)
        Me.Label10.TabIndex = 80
        Me.Label10.Text = "- Dày bản mã:"
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.bn_next)
        Me.GroupBox1.Controls.Add(Me.Label20)
        Me.GroupBox1.Controls.Add(Me.doi_xung_tang_cung)
        Me.GroupBox1.Controls.Add(Me.Label19)
        Me.GroupBox1.Controls.Add(Me.khoang_cach_bulong)
        Me.GroupBox1.Controls.Add(Me.Label13)
        Me.GroupBox1.Controls.Add(Me.Y_buong1)
        Me.GroupBox1.Controls.Add(Me.Label14)
        Me.GroupBox1.Controls.Add(Me.X_buong1)
        Me.GroupBox1.Controls.Add(Me.Label6)
        Me.GroupBox1.Controls.Add(Me.L_buong1)
        Me.GroupBox1.Controls.Add(Me.Label12)
        Me.GroupBox1.Controls.Add(Me.DK_buong1)
        Me.GroupBox1.Controls.Add(Me.sl_bl1)
        Me.GroupBox1.Controls.Add(Me.Label1)
        Me.GroupBox1.ForeColor = System.Drawing.Color.Black
        Me.GroupBox1.Location = New System.Drawing.Point(2, 195)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(363, 280)
        Me.GroupBox1.TabIndex = 97
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Bulông"
        '
        'bn_next
        '
        Me.bn_next.BackColor = System.Drawing.Color.DimGray
        Me.bn_next.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.bn_next.ForeColor = System.Drawing.Color.White
        Me.bn_next.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.bn_next.Location = New System.Drawing.Point(307, 246)
        Me.bn_next.Name = "bn_next"
        Me.bn_next.Size = New System.Drawing.Size(35, 26)
        Me.bn_next.TabIndex = 93
        Me.bn_next.Text = ">>>"
        Me.bn_next.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.bn_next.UseVisualStyleBackColor = False
        '
        'Label21
        '
        Me.Label21.AutoSize = True
        Me.Label21.BackColor = System.Drawing.Color.White
        Me.Label21.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label21.ForeColor = System.Drawing.Color.Black
        Me.Label21.Location = New System.Drawing.Point(921, 35)
        Me.Label21.Name = "Label21"
        Me.Label21.Size = New System.Drawing.Size(148, 13)
        Me.Label21.TabIndex = 91
        Me.Label21.Text = "- Mép bản mã - tim bulông (Y):"
        '
        'Y_buong2
        '
        Me.Y_buong2.BackColor = System.Drawing.Color.DimGray
        Me.Y_buong2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Y_buong2.ForeColor = System.Drawing.Color.White
        Me.Y_buong2.Location = New System.Drawing.Point(1069, 32)
        Me.Y_buong2.Name = "Y_buong2"
        Me.Y_buong2.ReadOnly = True
        Me.Y_buong2.Size = New System.Drawing.Size(109, 20)
        Me.Y_buong2.TabIndex = 90
        Me.Y_buong2.Text = "70"
        Me.Y_buong2.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label20
        '
        Me.Label20.AutoSize = True
        Me.Label20.BackColor = System.Drawing.Color.White
        Me.Label20.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label20.ForeColor = System.Drawing.Color.Black
        Me.Label20.Location = New System.Drawing.Point(13, 250)
        Me.Label20.Name = "Label20"
        Me.Label20.Size = New System.Drawing.Size(124, 13)
        Me.Label20.TabIndex = 89
        Me.Label20.Text = "- Khoảng cách đối xứng:"
        '
        'doi_xung_tang_cung
        '
        Me.doi_xung_tang_cung.BackColor = System.Drawing.Color.DimGray
        Me.doi_xung_tang_cung.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.doi_xung_tang_cung.ForeColor = System.Drawing.Color.White
        Me.doi_xung_tang_cung.Location = New System.Drawing.Point(233, 249)
        Me.doi_xung_tang_cung.Name = "doi_xung_tang_cung"
        Me.doi_xung_tang_cung.Size = New System.Drawing.Size(62, 20)
        Me.doi_xung_tang_cung.TabIndex = 88
        Me.doi_xung_tang_cung.Text = "210"
        Me.doi_xung_tang_cung.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label19
        '
        Me.Label19.AutoSize = True
        Me.Label19.BackColor = System.Drawing.Color.White
        Me.Label19.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label19.ForeColor = System.Drawing.Color.Black
        Me.Label19.Location = New System.Drawing.Point(13, 218)
        Me.Label19.Name = "Label19"
        Me.Label19.Size = New System.Drawing.Size(147, 13)
        Me.Label19.TabIndex = 87
        Me.Label19.Text = "- Khoảng cách giữa 2 bulông:"
        '
        'khoang_cach_bulong
        '
        Me.khoang_cach_bulong.BackColor = System.Drawing.Color.DimGray
        Me.khoang_cach_bulong.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.khoang_cach_bulong.ForeColor = System.Drawing.Color.White
        Me.khoang_cach_bulong.Location = New System.Drawing.Point(233, 217)
        Me.khoang_cach_bulong.Name = "khoang_cach_bulong"
        Me.khoang_cach_bulong.ReadOnly = True
        Me.khoang_cach_bulong.Size = New System.Drawing.Size(109, 20)
        Me.khoang_cach_bulong.TabIndex = 86
        Me.khoang_cach_bulong.Text = "90"
        Me.khoang_cach_bulong.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label13
        '
        Me.Label13.AutoSize = True
        Me.Label13.BackColor = System.Drawing.Color.White
        Me.Label13.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label13.ForeColor = System.Drawing.Color.Black
        Me.Label13.Location = New System.Drawing.Point(13, 147)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(148, 13)
        Me.Label13.TabIndex = 85
        Me.Label13.Text = "- Mép bản mã - tim bulông (Y):"
        '
        'Y_buong1
        '
        Me.Y_buong1.BackColor = System.Drawing.Color.DimGray
        Me.Y_buong1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Y_buong1.ForeColor = System.Drawing.Color.White
        Me.Y_buong1.Location = New System.Drawing.Point(233, 146)
        Me.Y_buong1.Name = "Y_buong1"
        Me.Y_buong1.Size = New System.Drawing.Size(109, 20)
        Me.Y_buong1.TabIndex = 84
        Me.Y_buong1.Text = "70"
        Me.Y_buong1.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label14
        '
        Me.Label14.AutoSize = True
        Me.Label14.BackColor = System.Drawing.Color.White
        Me.Label14.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label14.ForeColor = System.Drawing.Color.Black
        Me.Label14.Location = New System.Drawing.Point(13, 115)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(164, 13)
        Me.Label14.TabIndex = 83
        Me.Label14.Text = "- Mép bản mã đến tim bulông (X):"
        '
        'X_buong1
        '
        Me.X_buong1.BackColor = System.Drawing.Color.DimGray
        Me.X_buong1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.X_buong1.ForeColor = System.Drawing.Color.White
        Me.X_buong1.Location = New System.Drawing.Point(233, 114)
        Me.X_buong1.Name = "X_buong1"
        Me.X_buong1.Size = New System.Drawing.Size(109, 20)
        Me.X_buong1.TabIndex = 82
        Me.X_buong1.Text = "63"
        Me.X_buong1.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.BackColor = System.Drawing.Color.White
        Me.Label6.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label6.ForeColor = System.Drawing.Color.Black
        Me.Label6.Location = New System.Drawing.Point(13, 83)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(95, 13)
        Me.Label6.TabIndex = 72
        Me.Label6.Text = "- Chiều dài bulông:"
        '
        'L_buong1
        '
        Me.L_buong1.BackColor = System.Drawing.Color.DimGray
        Me.L_buong1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.L_buong1.ForeColor = System.Drawing.Color.White
        Me.L_buong1.Location = New System.Drawing.Point(233, 82)
        Me.L_buong1.Name = "L_buong1"
        Me.L_buong1.Size = New System.Drawing.Size(109, 20)
        Me.L_buong1.TabIndex = 71
        Me.L_buong1.Text = "900"
        Me.L_buong1.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label12
        '
        Me.Label12.AutoSize = True
        Me.Label12.BackColor = System.Drawing.Color.White
        Me.Label12.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label12.ForeColor = System.Drawing.Color.Black
        Me.Label12.Location = New System.Drawing.Point(13, 51)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(126, 13)
        Me.Label12.TabIndex = 70
        Me.Label12.Text = "- Đường kính bulông (M):"
        '
        'DK_buong1
        '
        Me.DK_buong1.BackColor = System.Drawing.Color.DimGray
        Me.DK_buong1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.DK_buong1.ForeColor = System.Drawing.Color.White
        Me.DK_buong1.Location = New System.Drawing.Point(233, 50)
        Me.DK_buong1.Name = "DK_buong1"
        Me.DK_buong1.Size = New System.Drawing.Size(109, 20)
        Me.DK_buong1.TabIndex = 69
        Me.DK_buong1.Text = "30"
        Me.DK_buong1.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'sl_bl1
        '
        Me.sl_bl1.BackColor = System.Drawing.Color.DimGray
        Me.sl_bl1.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.sl_bl1.ForeColor = System.Drawing.Color.White
        Me.sl_bl1.FormattingEnabled = True
        Me.sl_bl1.Items.AddRange(New Object() {"4", "8", "12", "16", "20", "24", "28"})
        Me.sl_bl1.Location = New System.Drawing.Point(233, 17)
        Me.sl_bl1.Name = "sl_bl1"
        Me.sl_bl1.Size = New System.Drawing.Size(109, 21)
        Me.sl_bl1.TabIndex = 81
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.BackColor = System.Drawing.Color.White
        Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.ForeColor = System.Drawing.Color.Black
        Me.Label1.Location = New System.Drawing.Point(13, 19)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(138, 13)
        Me.Label1.TabIndex = 80
        Me.Label1.Text = "- Số lượng bulông chân cột:"
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.BackColor = System.Drawing.Color.White
        Me.Label8.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label8.ForeColor = System.Drawing.Color.Black
        Me.Label8.Location = New System.Drawing.Point(12, 9)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(69, 13)
        Me.Label8.TabIndex = 95
        Me.Label8.Text = "- Tên chi tiết:"
        '
        'name_chi_tiet
        '
        Me.name_chi_tiet.BackColor = System.Drawing.Color.DimGray
        Me.name_chi_tiet.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.name_chi_tiet.ForeColor = System.Drawing.Color.White
        Me.name_chi_tiet.Location = New System.Drawing.Point(101, 6)
        Me.name_chi_tiet.Name = "name_chi_tiet"
        Me.name_chi_tiet.Size = New System.Drawing.Size(264, 20)
        Me.name_chi_tiet.TabIndex = 94
        Me.name_chi_tiet.Text = "LK1"
        Me.name_chi_tiet.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.Day_bung1)
        Me.GroupBox3.Controls.Add(Me.Label5)
        Me.GroupBox3.Controls.Add(Me.Day_canh1)
        Me.GroupBox3.Controls.Add(Me.Label4)
        Me.GroupBox3.Controls.Add(Me.Bcot1)
        Me.GroupBox3.Controls.Add(Me.Label3)
        Me.GroupBox3.Controls.Add(Me.Label2)
        Me.GroupBox3.Controls.Add(Me.Hcot1)
        Me.GroupBox3.ForeColor = System.Drawing.Color.Black
        Me.GroupBox3.Location = New System.Drawing.Point(2, 32)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(363, 47)
        Me.GroupBox3.TabIndex = 96
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "Thông số chân cột"
        '
        'Day_bung1
        '
        Me.Day_bung1.BackColor = System.Drawing.Color.DimGray
        Me.Day_bung1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Day_bung1.ForeColor = System.Drawing.Color.White
        Me.Day_bung1.Location = New System.Drawing.Point(235, 15)
        Me.Day_bung1.Name = "Day_bung1"
        Me.Day_bung1.Size = New System.Drawing.Size(42, 20)
        Me.Day_bung1.TabIndex = 78
        Me.Day_bung1.Text = "8"
        Me.Day_bung1.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.BackColor = System.Drawing.Color.White
        Me.Label5.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label5.ForeColor = System.Drawing.Color.Black
        Me.Label5.Location = New System.Drawing.Point(283, 18)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(12, 13)
        Me.Label5.TabIndex = 77
        Me.Label5.Text = "x"
        '
        'Day_canh1
        '
        Me.Day_canh1.BackColor = System.Drawing.Color.DimGray
        Me.Day_canh1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Day_canh1.ForeColor = System.Drawing.Color.White
        Me.Day_canh1.Location = New System.Drawing.Point(300, 15)
        Me.Day_canh1.Name = "Day_canh1"
        Me.Day_canh1.Size = New System.Drawing.Size(42, 20)
        Me.Day_canh1.TabIndex = 76
        Me.Day_canh1.Text = "10"
        Me.Day_canh1.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.BackColor = System.Drawing.Color.White
        Me.Label4.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label4.ForeColor = System.Drawing.Color.Black
        Me.Label4.Location = New System.Drawing.Point(215, 18)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(12, 13)
        Me.Label4.TabIndex = 75
        Me.Label4.Text = "x"
        '
        'Bcot1
        '
        Me.Bcot1.BackColor = System.Drawing.Color.DimGray
        Me.Bcot1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Bcot1.ForeColor = System.Drawing.Color.White
        Me.Bcot1.Location = New System.Drawing.Point(166, 14)
        Me.Bcot1.Name = "Bcot1"
        Me.Bcot1.Size = New System.Drawing.Size(42, 20)
        Me.Bcot1.TabIndex = 74
        Me.Bcot1.Text = "200"
        Me.Bcot1.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.BackColor = System.Drawing.Color.White
        Me.Label3.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3.ForeColor = System.Drawing.Color.Black
        Me.Label3.Location = New System.Drawing.Point(147, 18)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(12, 13)
        Me.Label3.TabIndex = 73
        Me.Label3.Text = "x"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.BackColor = System.Drawing.Color.White
        Me.Label2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.ForeColor = System.Drawing.Color.Black
        Me.Label2.Location = New System.Drawing.Point(10, 18)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(74, 13)
        Me.Label2.TabIndex = 70
        Me.Label2.Text = "- Tiết diện (H):"
        '
        'Hcot1
        '
        Me.Hcot1.BackColor = System.Drawing.Color.DimGray
        Me.Hcot1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Hcot1.ForeColor = System.Drawing.Color.White
        Me.Hcot1.Location = New System.Drawing.Point(99, 14)
        Me.Hcot1.Name = "Hcot1"
        Me.Hcot1.Size = New System.Drawing.Size(42, 20)
        Me.Hcot1.TabIndex = 69
        Me.Hcot1.Text = "890"
        Me.Hcot1.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'PictureBox1
        '
        Me.PictureBox1.BackColor = System.Drawing.Color.DimGray
        Me.PictureBox1.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.PictureBox1.Cursor = System.Windows.Forms.Cursors.Cross
        Me.PictureBox1.Location = New System.Drawing.Point(390, 7)
        Me.PictureBox1.Margin = New System.Windows.Forms.Padding(2)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(500, 615)
        Me.PictureBox1.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.PictureBox1.TabIndex = 93
        Me.PictureBox1.TabStop = False
        '
        'zCAD_chan_cot
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.White
        Me.ClientSize = New System.Drawing.Size(1206, 633)
        Me.Controls.Add(Me.btn_new_project)
        Me.Controls.Add(Me.Label21)
        Me.Controls.Add(Me.Y_buong2)
        Me.Controls.Add(Me.btnVe)
        Me.Controls.Add(Me.Button10)
        Me.Controls.Add(Me.Button9)
        Me.Controls.Add(Me.Button8)
        Me.Controls.Add(Me.Button7)
        Me.Controls.Add(Me.GroupBox4)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.Label8)
        Me.Controls.Add(Me.name_chi_tiet)
        Me.Controls.Add(Me.GroupBox3)
        Me.Controls.Add(Me.PictureBox1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Name = "zCAD_chan_cot"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "zCAD_chan_cot"
        Me.GroupBox4.ResumeLayout(False)
        Me.GroupBox4.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox3.PerformLayout()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents btn_new_project As System.Windows.Forms.Button
    Friend WithEvents btnVe As System.Windows.Forms.Button
    Friend WithEvents Button10 As System.Windows.Forms.Button
    Friend WithEvents Button9 As System.Windows.Forms.Button
    Friend WithEvents Button8 As System.Windows.Forms.Button
    Friend WithEvents Button7 As System.Windows.Forms.Button
    Friend WithEvents GroupBox4 As System.Windows.Forms.GroupBox
    Friend WithEvents Y_tang_cung1 As System.Windows.Forms.TextBox
    Friend WithEvents Label18 As System.Windows.Forms.Label
    Friend WithEvents day_tang_cung1 As System.Windows.Forms.TextBox
    Friend WithEvents Label15 As System.Windows.Forms.Label
    Friend WithEvents cao_tang_cung1 As System.Windows.Forms.TextBox
    Friend WithEvents Label16 As System.Windows.Forms.Label
    Friend WithEvents rong_tang_cung1 As System.Windows.Forms.TextBox
    Friend WithEvents Label17 As System.Windows.Forms.Label
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents Day_ma1 As System.Windows.Forms.TextBox
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents Ma_y1 As System.Windows.Forms.TextBox
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents Ma_x1 As System.Windows.Forms.TextBox
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents bn_next As System.Windows.Forms.Button
    Friend WithEvents Label21 As System.Windows.Forms.Label
    Friend WithEvents Y_buong2 As System.Windows.Forms.TextBox
    Friend WithEvents Label20 As System.Windows.Forms.Label
    Friend WithEvents doi_xung_tang_cung As System.Windows.Forms.TextBox
    Friend WithEvents Label19 As System.Windows.Forms.Label
    Friend WithEvents khoang_cach_bulong As System.Windows.Forms.TextBox
    Friend WithEvents Label13 As System.Windows.Forms.Label
    Friend WithEvents Y_buong1 As System.Windows.Forms.TextBox
    Friend WithEvents Label14 As System.Windows.Forms.Label
    Friend WithEvents X_buong1 As System.Windows.Forms.TextBox
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents L_buong1 As System.Windows.Forms.TextBox
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents DK_buong1 As System.Windows.Forms.TextBox
    Friend WithEvents sl_bl1 As System.Windows.Forms.ComboBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents name_chi_tiet As System.Windows.Forms.TextBox
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents Day_bung1 As System.Windows.Forms.TextBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Day_canh1 As System.Windows.Forms.TextBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Bcot1 As System.Windows.Forms.TextBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Hcot1 As System.Windows.Forms.TextBox
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
End Class
