<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frm_edit_tk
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frm_edit_tk))
        Me.butNew = New System.Windows.Forms.Button()
        Me.txtA2 = New System.Windows.Forms.TextBox()
        Me.lblA2 = New System.Windows.Forms.Label()
        Me.txtA1 = New System.Windows.Forms.TextBox()
        Me.lblA1 = New System.Windows.Forms.Label()
        Me.txtA = New System.Windows.Forms.TextBox()
        Me.lblA = New System.Windows.Forms.Label()
        Me.txtH = New System.Windows.Forms.TextBox()
        Me.lblH = New System.Windows.Forms.Label()
        Me.txtD = New System.Windows.Forms.TextBox()
        Me.lblD = New System.Windows.Forms.Label()
        Me.txtR = New System.Windows.Forms.TextBox()
        Me.lblR = New System.Windows.Forms.Label()
        Me.txtM = New System.Windows.Forms.TextBox()
        Me.lblM = New System.Windows.Forms.Label()
        Me.txtL7 = New System.Windows.Forms.TextBox()
        Me.lblL7 = New System.Windows.Forms.Label()
        Me.txtL6 = New System.Windows.Forms.TextBox()
        Me.lblL6 = New System.Windows.Forms.Label()
        Me.txtL5 = New System.Windows.Forms.TextBox()
        Me.lblL5 = New System.Windows.Forms.Label()
        Me.txtL4 = New System.Windows.Forms.TextBox()
        Me.lblL4 = New System.Windows.Forms.Label()
        Me.txtL3 = New System.Windows.Forms.TextBox()
        Me.lblL3 = New System.Windows.Forms.Label()
        Me.txtL2 = New System.Windows.Forms.TextBox()
        Me.lblL2 = New System.Windows.Forms.Label()
        Me.txtL1 = New System.Windows.Forms.TextBox()
        Me.lblL1 = New System.Windows.Forms.Label()
        Me.txtSLCK = New System.Windows.Forms.TextBox()
        Me.lblSLCK = New System.Windows.Forms.Label()
        Me.txtSL1 = New System.Windows.Forms.TextBox()
        Me.lblSL1 = New System.Windows.Forms.Label()
        Me.txtDK = New System.Windows.Forms.TextBox()
        Me.lblDK = New System.Windows.Forms.Label()
        Me.txtSH = New System.Windows.Forms.TextBox()
        Me.lblSH = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.btn_DongY = New System.Windows.Forms.Button()
        Me.Label38 = New System.Windows.Forms.Label()
        Me.btnDong = New System.Windows.Forms.Button()
        Me.btnSetting = New System.Windows.Forms.Button()
        Me.btnThuNho = New System.Windows.Forms.Button()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.Button1 = New System.Windows.Forms.Button()
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.Panel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'butNew
        '
        Me.butNew.Location = New System.Drawing.Point(718, 179)
        Me.butNew.Name = "butNew"
        Me.butNew.Size = New System.Drawing.Size(80, 31)
        Me.butNew.TabIndex = 75
        Me.butNew.Text = "Huỷ nhập"
        Me.butNew.UseVisualStyleBackColor = True
        '
        'txtA2
        '
        Me.txtA2.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtA2.Location = New System.Drawing.Point(129, 186)
        Me.txtA2.Name = "txtA2"
        Me.txtA2.Size = New System.Drawing.Size(55, 20)
        Me.txtA2.TabIndex = 64
        '
        'lblA2
        '
        Me.lblA2.AutoSize = True
        Me.lblA2.Location = New System.Drawing.Point(103, 189)
        Me.lblA2.Name = "lblA2"
        Me.lblA2.Size = New System.Drawing.Size(20, 13)
        Me.lblA2.TabIndex = 73
        Me.lblA2.Text = "A2"
        '
        'txtA1
        '
        Me.txtA1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtA1.Location = New System.Drawing.Point(129, 159)
        Me.txtA1.Name = "txtA1"
        Me.txtA1.Size = New System.Drawing.Size(55, 20)
        Me.txtA1.TabIndex = 63
        '
        'lblA1
        '
        Me.lblA1.AutoSize = True
        Me.lblA1.Location = New System.Drawing.Point(103, 162)
        Me.lblA1.Name = "lblA1"
        Me.lblA1.Size = New System.Drawing.Size(20, 13)
        Me.lblA1.TabIndex = 72
        Me.lblA1.Text = "A1"
        '
        'txtA
        '
        Me.txtA.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtA.Location = New System.Drawing.Point(129, 132)
        Me.txtA.Name = "txtA"
        Me.txtA.Size = New System.Drawing.Size(55, 20)
        Me.txtA.TabIndex = 61
        '
        'lblA
        '
        Me.lblA.AutoSize = True
        Me.lblA.Location = New System.Drawing.Point(103, 135)
        Me.lblA.Name = "lblA"
        Me.lblA.Size = New System.Drawing.Size(14, 13)
        Me.lblA.TabIndex = 71
        Me.lblA.Text = "A"
        '
        'txtH
        '
        Me.txtH.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtH.Location = New System.Drawing.Point(129, 105)
        Me.txtH.Name = "txtH"
        Me.txtH.Size = New System.Drawing.Size(55, 20)
        Me.txtH.TabIndex = 60
        '
        'lblH
        '
        Me.lblH.AutoSize = True
        Me.lblH.Location = New System.Drawing.Point(103, 109)
        Me.lblH.Name = "lblH"
        Me.lblH.Size = New System.Drawing.Size(15, 13)
        Me.lblH.TabIndex = 70
        Me.lblH.Text = "H"
        '
        'txtD
        '
        Me.txtD.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtD.Location = New System.Drawing.Point(129, 78)
        Me.txtD.Name = "txtD"
        Me.txtD.Size = New System.Drawing.Size(55, 20)
        Me.txtD.TabIndex = 58
        '
        'lblD
        '
        Me.lblD.AutoSize = True
        Me.lblD.Location = New System.Drawing.Point(103, 82)
        Me.lblD.Name = "lblD"
        Me.lblD.Size = New System.Drawing.Size(15, 13)
        Me.lblD.TabIndex = 69
        Me.lblD.Text = "D"
        '
        'txtR
        '
        Me.txtR.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtR.Location = New System.Drawing.Point(129, 51)
        Me.txtR.Name = "txtR"
        Me.txtR.Size = New System.Drawing.Size(55, 20)
        Me.txtR.TabIndex = 56
        '
        'lblR
        '
        Me.lblR.AutoSize = True
        Me.lblR.Location = New System.Drawing.Point(103, 55)
        Me.lblR.Name = "lblR"
        Me.lblR.Size = New System.Drawing.Size(15, 13)
        Me.lblR.TabIndex = 68
        Me.lblR.Text = "R"
        '
        'txtM
        '
        Me.txtM.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtM.Location = New System.Drawing.Point(129, 24)
        Me.txtM.Name = "txtM"
        Me.txtM.Size = New System.Drawing.Size(55, 20)
        Me.txtM.TabIndex = 55
        '
        'lblM
        '
        Me.lblM.AutoSize = True
        Me.lblM.Location = New System.Drawing.Point(103, 28)
        Me.lblM.Name = "lblM"
        Me.lblM.Size = New System.Drawing.Size(16, 13)
        Me.lblM.TabIndex = 67
        Me.lblM.Text = "M"
        '
        'txtL7
        '
        Me.txtL7.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtL7.Location = New System.Drawing.Point(32, 186)
        Me.txtL7.Name = "txtL7"
        Me.txtL7.Size = New System.Drawing.Size(55, 20)
        Me.txtL7.TabIndex = 54
        '
        'lblL7
        '
        Me.lblL7.AutoSize = True
        Me.lblL7.Location = New System.Drawing.Point(7, 189)
        Me.lblL7.Name = "lblL7"
        Me.lblL7.Size = New System.Drawing.Size(19, 13)
        Me.lblL7.TabIndex = 66
        Me.lblL7.Text = "L7"
        '
        'txtL6
        '
        Me.txtL6.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtL6.Location = New System.Drawing.Point(32, 159)
        Me.txtL6.Name = "txtL6"
        Me.txtL6.Size = New System.Drawing.Size(55, 20)
        Me.txtL6.TabIndex = 52
        '
        'lblL6
        '
        Me.lblL6.AutoSize = True
        Me.lblL6.Location = New System.Drawing.Point(7, 163)
        Me.lblL6.Name = "lblL6"
        Me.lblL6.Size = New System.Drawing.Size(19, 13)
        Me.lblL6.TabIndex = 65
        Me.lblL6.Text = "L6"
        '
        'txtL5
        '
        Me.txtL5.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtL5.Location = New System.Drawing.Point(32, 132)
        Me.txtL5.Name = "txtL5"
        Me.txtL5.Size = New System.Drawing.Size(55, 20)
        Me.txtL5.TabIndex = 51
        '
        'lblL5
        '
        Me.lblL5.AutoSize = True
        Me.lblL5.Location = New System.Drawing.Point(7, 135)
        Me.lblL5.Name = "lblL5"
        Me.lblL5.Size = New System.Drawing.Size(19, 13)
        Me.lblL5.TabIndex = 62
        Me.lblL5.Text = "L5"
        '
        'txtL4
        '
        Me.txtL4.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtL4.Location = New System.Drawing.Point(32, 105)
        Me.txtL4.Name = "txtL4"
        Me.txtL4.Size = New System.Drawing.Size(55, 20)
        Me.txtL4.TabIndex = 49
        '
        'lblL4
        '
        Me.lblL4.AutoSize = True
        Me.lblL4.Location = New System.Drawing.Point(7, 109)
        Me.lblL4.Name = "lblL4"
        Me.lblL4.Size = New System.Drawing.Size(19, 13)
        Me.lblL4.TabIndex = 59
        Me.lblL4.Text = "L4"
        '
        'txtL3
        '
        Me.txtL3.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtL3.Location = New System.Drawing.Point(32, 78)
        Me.txtL3.Name = "txtL3"
        Me.txtL3.Size = New System.Drawing.Size(55, 20)
        Me.txtL3.TabIndex = 48
        '
        'lblL3
        '
        Me.lblL3.AutoSize = True
        Me.lblL3.Location = New System.Drawing.Point(7, 82)
        Me.lblL3.Name = "lblL3"
        Me.lblL3.Size = New System.Drawing.Size(19, 13)
        Me.lblL3.TabIndex = 57
        Me.lblL3.Text = "L3"
        '
        'txtL2
        '
        Me.txtL2.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtL2.Location = New System.Drawing.Point(32, 51)
        Me.txtL2.Name = "txtL2"
        Me.txtL2.Size = New System.Drawing.Size(55, 20)
        Me.txtL2.TabIndex = 46
        '
        'lblL2
        '
        Me.lblL2.AutoSize = True
        Me.lblL2.Location = New System.Drawing.Point(7, 55)
        Me.lblL2.Name = "lblL2"
        Me.lblL2.Size = New System.Drawing.Size(19, 13)
        Me.lblL2.TabIndex = 53
        Me.lblL2.Text = "L2"
        '
        'txtL1
        '
        Me.txtL1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtL1.Location = New System.Drawing.Point(32, 24)
        Me.txtL1.Name = "txtL1"
        Me.txtL1.Size = New System.Drawing.Size(55, 20)
        Me.txtL1.TabIndex = 45
        '
        'lblL1
        '
        Me.lblL1.AutoSize = True
        Me.lblL1.Location = New System.Drawing.Point(7, 26)
        Me.lblL1.Name = "lblL1"
        Me.lblL1.Size = New System.Drawing.Size(19, 13)
        Me.lblL1.TabIndex = 50
        Me.lblL1.Text = "L1"
        '
        'txtSLCK
        '
        Me.txtSLCK.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtSLCK.Location = New System.Drawing.Point(129, 100)
        Me.txtSLCK.Name = "txtSLCK"
        Me.txtSLCK.Size = New System.Drawing.Size(55, 20)
        Me.txtSLCK.TabIndex = 43
        '
        'lblSLCK
        '
        Me.lblSLCK.AutoSize = True
        Me.lblSLCK.Location = New System.Drawing.Point(591, 123)
        Me.lblSLCK.Name = "lblSLCK"
        Me.lblSLCK.Size = New System.Drawing.Size(34, 13)
        Me.lblSLCK.TabIndex = 47
        Me.lblSLCK.Text = "SLCK"
        '
        'txtSL1
        '
        Me.txtSL1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtSL1.Location = New System.Drawing.Point(129, 73)
        Me.txtSL1.Name = "txtSL1"
        Me.txtSL1.Size = New System.Drawing.Size(55, 20)
        Me.txtSL1.TabIndex = 42
        '
        'lblSL1
        '
        Me.lblSL1.AutoSize = True
        Me.lblSL1.Location = New System.Drawing.Point(591, 96)
        Me.lblSL1.Name = "lblSL1"
        Me.lblSL1.Size = New System.Drawing.Size(26, 13)
        Me.lblSL1.TabIndex = 44
        Me.lblSL1.Text = "SL1"
        '
        'txtDK
        '
        Me.txtDK.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtDK.Location = New System.Drawing.Point(129, 46)
        Me.txtDK.Name = "txtDK"
        Me.txtDK.Size = New System.Drawing.Size(55, 20)
        Me.txtDK.TabIndex = 40
        '
        'lblDK
        '
        Me.lblDK.AutoSize = True
        Me.lblDK.Location = New System.Drawing.Point(591, 68)
        Me.lblDK.Name = "lblDK"
        Me.lblDK.Size = New System.Drawing.Size(22, 13)
        Me.lblDK.TabIndex = 41
        Me.lblDK.Text = "DK"
        '
        'txtSH
        '
        Me.txtSH.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtSH.Location = New System.Drawing.Point(129, 19)
        Me.txtSH.Name = "txtSH"
        Me.txtSH.Size = New System.Drawing.Size(55, 20)
        Me.txtSH.TabIndex = 39
        '
        'lblSH
        '
        Me.lblSH.AutoSize = True
        Me.lblSH.Location = New System.Drawing.Point(591, 41)
        Me.lblSH.Name = "lblSH"
        Me.lblSH.Size = New System.Drawing.Size(22, 13)
        Me.lblSH.TabIndex = 38
        Me.lblSH.Text = "SH"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.ForeColor = System.Drawing.Color.White
        Me.Label1.Location = New System.Drawing.Point(11, 25)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(76, 13)
        Me.Label1.TabIndex = 77
        Me.Label1.Text = "- Số hiệu thép:"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.ForeColor = System.Drawing.Color.White
        Me.Label2.Location = New System.Drawing.Point(11, 51)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(97, 13)
        Me.Label2.TabIndex = 78
        Me.Label2.Text = "- Đường kính thép:"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.ForeColor = System.Drawing.Color.White
        Me.Label3.Location = New System.Drawing.Point(11, 77)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(112, 13)
        Me.Label3.TabIndex = 79
        Me.Label3.Text = "- Số lượng thanh thép:"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.ForeColor = System.Drawing.Color.White
        Me.Label4.Location = New System.Drawing.Point(11, 103)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(102, 13)
        Me.Label4.TabIndex = 80
        Me.Label4.Text = "- Số lượng cấu kiện:"
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.txtL1)
        Me.GroupBox1.Controls.Add(Me.txtL2)
        Me.GroupBox1.Controls.Add(Me.txtL3)
        Me.GroupBox1.Controls.Add(Me.txtL4)
        Me.GroupBox1.Controls.Add(Me.txtL5)
        Me.GroupBox1.Controls.Add(Me.lblA2)
        Me.GroupBox1.Controls.Add(Me.txtL6)
        Me.GroupBox1.Controls.Add(Me.lblA1)
        Me.GroupBox1.Controls.Add(Me.txtL7)
        Me.GroupBox1.Controls.Add(Me.lblA)
        Me.GroupBox1.Controls.Add(Me.txtM)
        Me.GroupBox1.Controls.Add(Me.lblH)
        Me.GroupBox1.Controls.Add(Me.txtR)
        Me.GroupBox1.Controls.Add(Me.lblD)
        Me.GroupBox1.Controls.Add(Me.txtA2)
        Me.GroupBox1.Controls.Add(Me.lblR)
        Me.GroupBox1.Controls.Add(Me.txtD)
        Me.GroupBox1.Controls.Add(Me.lblM)
        Me.GroupBox1.Controls.Add(Me.txtH)
        Me.GroupBox1.Controls.Add(Me.lblL7)
        Me.GroupBox1.Controls.Add(Me.txtA1)
        Me.GroupBox1.Controls.Add(Me.lblL6)
        Me.GroupBox1.Controls.Add(Me.txtA)
        Me.GroupBox1.Controls.Add(Me.lblL5)
        Me.GroupBox1.Controls.Add(Me.lblL1)
        Me.GroupBox1.Controls.Add(Me.lblL4)
        Me.GroupBox1.Controls.Add(Me.lblL2)
        Me.GroupBox1.Controls.Add(Me.lblL3)
        Me.GroupBox1.ForeColor = System.Drawing.Color.White
        Me.GroupBox1.Location = New System.Drawing.Point(208, 40)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(197, 215)
        Me.GroupBox1.TabIndex = 82
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Chiều dài các đoạn thanh thép"
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.txtSH)
        Me.GroupBox2.Controls.Add(Me.txtDK)
        Me.GroupBox2.Controls.Add(Me.Label4)
        Me.GroupBox2.Controls.Add(Me.txtSL1)
        Me.GroupBox2.Controls.Add(Me.Label3)
        Me.GroupBox2.Controls.Add(Me.txtSLCK)
        Me.GroupBox2.Controls.Add(Me.Label2)
        Me.GroupBox2.Controls.Add(Me.Label1)
        Me.GroupBox2.ForeColor = System.Drawing.Color.White
        Me.GroupBox2.Location = New System.Drawing.Point(5, 40)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(197, 128)
        Me.GroupBox2.TabIndex = 83
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Thông tin thanh thép"
        '
        'btn_DongY
        '
        Me.btn_DongY.BackColor = System.Drawing.Color.FromArgb(CType(CType(33, Byte), Integer), CType(CType(40, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.btn_DongY.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btn_DongY.ForeColor = System.Drawing.Color.White
        Me.btn_DongY.Image = My.Resources.Resources.Apply35
        Me.btn_DongY.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btn_DongY.Location = New System.Drawing.Point(13, 194)
        Me.btn_DongY.Name = "btn_DongY"
        Me.btn_DongY.Size = New System.Drawing.Size(84, 40)
        Me.btn_DongY.TabIndex = 85
        Me.btn_DongY.Text = "Đồng ý"
        Me.btn_DongY.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.btn_DongY.UseVisualStyleBackColor = False
        '
        'Label38
        '
        Me.Label38.AutoSize = True
        Me.Label38.ForeColor = System.Drawing.Color.White
        Me.Label38.Location = New System.Drawing.Point(46, 9)
        Me.Label38.Name = "Label38"
        Me.Label38.Size = New System.Drawing.Size(132, 13)
        Me.Label38.TabIndex = 51
        Me.Label38.Text = "Chỉnh sửa thống kê thép..."
        '
        'btnDong
        '
        Me.btnDong.BackColor = System.Drawing.Color.Maroon
        Me.btnDong.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnDong.ForeColor = System.Drawing.Color.Olive
        Me.btnDong.Location = New System.Drawing.Point(365, 4)
        Me.btnDong.Name = "btnDong"
        Me.btnDong.Size = New System.Drawing.Size(30, 25)
        Me.btnDong.TabIndex = 37
        Me.btnDong.Text = "x"
        Me.btnDong.UseVisualStyleBackColor = False
        '
        'btnSetting
        '
        Me.btnSetting.BackColor = System.Drawing.Color.FromArgb(CType(CType(33, Byte), Integer), CType(CType(40, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.btnSetting.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnSetting.ForeColor = System.Drawing.Color.White
        Me.btnSetting.Image = CType(resources.GetObject("btnSetting.Image"), System.Drawing.Image)
        Me.btnSetting.Location = New System.Drawing.Point(0, 0)
        Me.btnSetting.Name = "btnSetting"
        Me.btnSetting.Size = New System.Drawing.Size(40, 32)
        Me.btnSetting.TabIndex = 39
        Me.btnSetting.UseVisualStyleBackColor = False
        '
        'btnThuNho
        '
        Me.btnThuNho.BackColor = System.Drawing.Color.DarkGreen
        Me.btnThuNho.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnThuNho.ForeColor = System.Drawing.Color.Olive
        Me.btnThuNho.Location = New System.Drawing.Point(330, 4)
        Me.btnThuNho.Name = "btnThuNho"
        Me.btnThuNho.Size = New System.Drawing.Size(30, 25)
        Me.btnThuNho.TabIndex = 38
        Me.btnThuNho.Text = "-"
        Me.btnThuNho.UseVisualStyleBackColor = False
        '
        'Panel1
        '
        Me.Panel1.BackColor = System.Drawing.Color.FromArgb(CType(CType(33, Byte), Integer), CType(CType(40, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.Panel1.Controls.Add(Me.Label38)
        Me.Panel1.Controls.Add(Me.btnSetting)
        Me.Panel1.Controls.Add(Me.btnThuNho)
        Me.Panel1.Controls.Add(Me.btnDong)
        Me.Panel1.Location = New System.Drawing.Point(5, 6)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(400, 32)
        Me.Panel1.TabIndex = 84
        '
        'Button1
        '
        Me.Button1.BackColor = System.Drawing.Color.FromArgb(CType(CType(33, Byte), Integer), CType(CType(40, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.Button1.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Button1.ForeColor = System.Drawing.Color.White
        Me.Button1.Image = My.Resources.Resources.close
        Me.Button1.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.Button1.Location = New System.Drawing.Point(108, 194)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(84, 40)
        Me.Button1.TabIndex = 86
        Me.Button1.Text = "Thoát"
        Me.Button1.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.Button1.UseVisualStyleBackColor = False
        '
        'frm_edit_tk
        '
        Me.AcceptButton = Me.btn_DongY
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(59, Byte), Integer), CType(CType(68, Byte), Integer), CType(CType(83, Byte), Integer))
        Me.ClientSize = New System.Drawing.Size(411, 262)
        Me.Controls.Add(Me.Button1)
        Me.Controls.Add(Me.btn_DongY)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.butNew)
        Me.Controls.Add(Me.lblSLCK)
        Me.Controls.Add(Me.lblSL1)
        Me.Controls.Add(Me.lblDK)
        Me.Controls.Add(Me.lblSH)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.Name = "frm_edit_tk"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "frm_edit_tk"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents butNew As System.Windows.Forms.Button
    Friend WithEvents txtA2 As System.Windows.Forms.TextBox
    Friend WithEvents lblA2 As System.Windows.Forms.Label
    Friend WithEvents txtA1 As System.Windows.Forms.TextBox
    Friend WithEvents lblA1 As System.Windows.Forms.Label
    Friend WithEvents txtA As System.Windows.Forms.TextBox
    Friend WithEvents lblA As System.Windows.Forms.Label
    Friend WithEvents txtH As System.Windows.Forms.TextBox
    Friend WithEvents lblH As System.Windows.Forms.Label
    Friend WithEvents txtD As System.Windows.Forms.TextBox
    Friend WithEvents lblD As System.Windows.Forms.Label
    Friend WithEvents txtR As System.Windows.Forms.TextBox
    Friend WithEvents lblR As System.Windows.Forms.Label
    Friend WithEvents txtM As System.Windows.Forms.TextBox
    Friend WithEvents lblM As System.Windows.Forms.Label
    Friend WithEvents txtL7 As System.Windows.Forms.TextBox
    Friend WithEvents lblL7 As System.Windows.Forms.Label
    Friend WithEvents txtL6 As System.Windows.Forms.TextBox
    Friend WithEvents lblL6 As System.Windows.Forms.Label
    Friend WithEvents txtL5 As System.Windows.Forms.TextBox
    Friend WithEvents lblL5 As System.Windows.Forms.Label
    Friend WithEvents txtL4 As System.Windows.Forms.TextBox
    Friend WithEvents lblL4 As System.Windows.Forms.Label
    Friend WithEvents txtL3 As System.Windows.Forms.TextBox
    Friend WithEvents lblL3 As System.Windows.Forms.Label
    Friend WithEvents txtL2 As System.Windows.Forms.TextBox
    Friend WithEvents lblL2 As System.Windows.Forms.Label
    Friend WithEvents txtL1 As System.Windows.Forms.TextBox
    Friend WithEvents lblL1 As System.Windows.Forms.Label
    Friend WithEvents txtSLCK As System.Windows.Forms.TextBox
    Friend WithEvents lblSLCK As System.Windows.Forms.Label
    Friend WithEvents txtSL1 As System.Windows.Forms.TextBox
    Friend WithEvents lblSL1 As System.Windows.Forms.Label
    Friend WithEvents txtDK As System.Windows.Forms.TextBox
    Friend WithEvents lblDK As System.Windows.Forms.Label
    Friend WithEvents txtSH As System.Windows.Forms.TextBox
    Friend WithEvents lblSH As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents btn_DongY As System.Windows.Forms.Button
    Friend WithEvents Label38 As System.Windows.Forms.Label
    Friend WithEvents btnDong As System.Windows.Forms.Button
    Friend WithEvents btnSetting As System.Windows.Forms.Button
    Friend WithEvents btnThuNho As System.Windows.Forms.Button
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents Button1 As System.Windows.Forms.Button
End Class
