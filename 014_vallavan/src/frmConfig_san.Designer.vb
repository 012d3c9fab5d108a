<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmConfig_san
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmConfig_san))
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.Label28 = New System.Windows.Forms.Label()
        Me.btnThuNho = New System.Windows.Forms.Button()
        Me.btnDong = New System.Windows.Forms.Button()
        Me.butCancel = New System.Windows.Forms.Button()
        Me.butOK = New System.Windows.Forms.Button()
        Me.TabControl1 = New System.Windows.Forms.TabControl()
        Me.TabPage1 = New System.Windows.Forms.TabPage()
        Me.chkCachTinhNeo = New System.Windows.Forms.CheckBox()
        Me.GroupBox9 = New System.Windows.Forms.GroupBox()
        Me.txtLo_Add = New System.Windows.Forms.TextBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.txtLod_bottom = New System.Windows.Forms.TextBox()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.txtLod_top = New System.Windows.Forms.TextBox()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.txtLoc_bottom = New System.Windows.Forms.TextBox()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.txtLoc_top = New System.Windows.Forms.TextBox()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.txtLov_Bottom = New System.Windows.Forms.TextBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.txtLov_top = New System.Windows.Forms.TextBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.TabPage2 = New System.Windows.Forms.TabPage()
        Me.GroupBox13 = New System.Windows.Forms.GroupBox()
        Me.txtTypical_STI_Sub_A = New System.Windows.Forms.TextBox()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.txtTypical_STI_Sub_Fi = New System.Windows.Forms.TextBox()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.GroupBox8 = New System.Windows.Forms.GroupBox()
        Me.txtTypical_HoopL = New System.Windows.Forms.TextBox()
        Me.Label22 = New System.Windows.Forms.Label()
        Me.GroupBox7 = New System.Windows.Forms.GroupBox()
        Me.txtTypical_Bar_Div_Top_3 = New System.Windows.Forms.TextBox()
        Me.Label27 = New System.Windows.Forms.Label()
        Me.txtTypical_Bar_Div_Top_2 = New System.Windows.Forms.TextBox()
        Me.Label26 = New System.Windows.Forms.Label()
        Me.txtTypical_Bar_Div_Top_1 = New System.Windows.Forms.TextBox()
        Me.Label25 = New System.Windows.Forms.Label()
        Me.txtTypical_Bar_Bottom_Div = New System.Windows.Forms.TextBox()
        Me.Label23 = New System.Windows.Forms.Label()
        Me.GroupBox6 = New System.Windows.Forms.GroupBox()
        Me.txtTypical_Bar_Mid_A = New System.Windows.Forms.TextBox()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.txtTypical_Bar_Mid_Stirrup_A = New System.Windows.Forms.TextBox()
        Me.Label20 = New System.Windows.Forms.Label()
        Me.txtTypical_Bar_Mid_Stirrup_Fi = New System.Windows.Forms.TextBox()
        Me.Label21 = New System.Windows.Forms.Label()
        Me.txtTypical_Bar_Mid_Len = New System.Windows.Forms.TextBox()
        Me.Label18 = New System.Windows.Forms.Label()
        Me.txtTypical_Bar_Mid_Fi = New System.Windows.Forms.TextBox()
        Me.Label19 = New System.Windows.Forms.Label()
        Me.GroupBox5 = New System.Windows.Forms.GroupBox()
        Me.txtTypical_Bar_Top_Len = New System.Windows.Forms.TextBox()
        Me.Label14 = New System.Windows.Forms.Label()
        Me.txtTypical_Bar_Top_Fi = New System.Windows.Forms.TextBox()
        Me.Label15 = New System.Windows.Forms.Label()
        Me.GroupBox4 = New System.Windows.Forms.GroupBox()
        Me.txtTypical_Conke_A = New System.Windows.Forms.TextBox()
        Me.Label16 = New System.Windows.Forms.Label()
        Me.txtTypical_Conke_Fi = New System.Windows.Forms.TextBox()
        Me.Label17 = New System.Windows.Forms.Label()
        Me.TabPage3 = New System.Windows.Forms.TabPage()
        Me.GroupBox11 = New System.Windows.Forms.GroupBox()
        Me.txtTK_Chieu_dai_noi_chong = New System.Windows.Forms.TextBox()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.GroupBox10 = New System.Windows.Forms.GroupBox()
        Me.chkTK_Tru_BT_San = New System.Windows.Forms.CheckBox()
        Me.TabPage4 = New System.Windows.Forms.TabPage()
        Me.GroupBox15 = New System.Windows.Forms.GroupBox()
        Me.txtMISC_Ao = New System.Windows.Forms.TextBox()
        Me.Label24 = New System.Windows.Forms.Label()
        Me.GroupBox14 = New System.Windows.Forms.GroupBox()
        Me.txtMISC_Draw_Scale = New System.Windows.Forms.TextBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.GroupBox12 = New System.Windows.Forms.GroupBox()
        Me.txtMISC_ASymbol = New System.Windows.Forms.TextBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.GroupBox16 = New System.Windows.Forms.GroupBox()
        Me.pic_vallaVan = New System.Windows.Forms.PictureBox()
        Me.pic_youtube = New System.Windows.Forms.PictureBox()
        Me.pic_zalo = New System.Windows.Forms.PictureBox()
        Me.Pic_facebook = New System.Windows.Forms.PictureBox()
        Me.chb_dai_tren = New System.Windows.Forms.RadioButton()
        Me.chb_dai_duoi = New System.Windows.Forms.RadioButton()
        Me.Panel1.SuspendLayout()
        Me.TabControl1.SuspendLayout()
        Me.TabPage1.SuspendLayout()
        Me.GroupBox9.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.TabPage2.SuspendLayout()
        Me.GroupBox13.SuspendLayout()
        Me.GroupBox8.SuspendLayout()
        Me.GroupBox7.SuspendLayout()
        Me.GroupBox6.SuspendLayout()
        Me.GroupBox5.SuspendLayout()
        Me.GroupBox4.SuspendLayout()
        Me.TabPage3.SuspendLayout()
        Me.GroupBox11.SuspendLayout()
        Me.GroupBox10.SuspendLayout()
        Me.TabPage4.SuspendLayout()
        Me.GroupBox15.SuspendLayout()
        Me.GroupBox14.SuspendLayout()
        Me.GroupBox12.SuspendLayout()
        Me.GroupBox16.SuspendLayout()
        CType(Me.pic_vallaVan, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.pic_youtube, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.pic_zalo, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Pic_facebook, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'Panel1
        '
        Me.Panel1.BackColor = System.Drawing.Color.FromArgb(CType(CType(33, Byte), Integer), CType(CType(40, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.Panel1.Controls.Add(Me.Label28)
        Me.Panel1.Controls.Add(Me.btnThuNho)
        Me.Panel1.Controls.Add(Me.btnDong)
        Me.Panel1.Location = New System.Drawing.Point(12, 12)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(788, 36)
        Me.Panel1.TabIndex = 55
        '
        'Label28
        '
        Me.Label28.AutoSize = True
        Me.Label28.ForeColor = System.Drawing.Color.White
        Me.Label28.Location = New System.Drawing.Point(16, 11)
        Me.Label28.Name = "Label28"
        Me.Label28.Size = New System.Drawing.Size(125, 13)
        Me.Label28.TabIndex = 40
        Me.Label28.Text = "Concrete Beam Design..."
        '
        'btnThuNho
        '
        Me.btnThuNho.BackColor = System.Drawing.Color.DarkGreen
        Me.btnThuNho.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnThuNho.ForeColor = System.Drawing.Color.Olive
        Me.btnThuNho.Location = New System.Drawing.Point(716, 6)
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
        Me.btnDong.Location = New System.Drawing.Point(751, 6)
        Me.btnDong.Name = "btnDong"
        Me.btnDong.Size = New System.Drawing.Size(30, 25)
        Me.btnDong.TabIndex = 37
        Me.btnDong.Text = "x"
        Me.btnDong.UseVisualStyleBackColor = False
        '
        'butCancel
        '
        Me.butCancel.BackColor = System.Drawing.Color.FromArgb(CType(CType(33, Byte), Integer), CType(CType(40, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.butCancel.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.butCancel.ForeColor = System.Drawing.Color.White
        Me.butCancel.Image = CType(resources.GetObject("butCancel.Image"), System.Drawing.Image)
        Me.butCancel.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.butCancel.Location = New System.Drawing.Point(670, 321)
        Me.butCancel.Name = "butCancel"
        Me.butCancel.Size = New System.Drawing.Size(84, 40)
        Me.butCancel.TabIndex = 54
        Me.butCancel.Text = "Đóng"
        Me.butCancel.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.butCancel.UseVisualStyleBackColor = False
        '
        'butOK
        '
        Me.butOK.BackColor = System.Drawing.Color.FromArgb(CType(CType(33, Byte), Integer), CType(CType(40, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.butOK.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.butOK.ForeColor = System.Drawing.Color.White
        Me.butOK.Image = CType(resources.GetObject("butOK.Image"), System.Drawing.Image)
        Me.butOK.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.butOK.Location = New System.Drawing.Point(670, 383)
        Me.butOK.Name = "butOK"
        Me.butOK.Size = New System.Drawing.Size(84, 40)
        Me.butOK.TabIndex = 53
        Me.butOK.Text = "Đồng ý"
        Me.butOK.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.butOK.UseVisualStyleBackColor = False
        '
        'TabControl1
        '
        Me.TabControl1.Controls.Add(Me.TabPage1)
        Me.TabControl1.Controls.Add(Me.TabPage2)
        Me.TabControl1.Controls.Add(Me.TabPage3)
        Me.TabControl1.Controls.Add(Me.TabPage4)
        Me.TabControl1.Location = New System.Drawing.Point(12, 59)
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.SelectedIndex = 0
        Me.TabControl1.Size = New System.Drawing.Size(601, 383)
        Me.TabControl1.TabIndex = 52
        '
        'TabPage1
        '
        Me.TabPage1.BackColor = System.Drawing.Color.FromArgb(CType(CType(59, Byte), Integer), CType(CType(68, Byte), Integer), CType(CType(83, Byte), Integer))
        Me.TabPage1.Controls.Add(Me.chkCachTinhNeo)
        Me.TabPage1.Controls.Add(Me.GroupBox9)
        Me.TabPage1.Controls.Add(Me.GroupBox3)
        Me.TabPage1.Controls.Add(Me.GroupBox2)
        Me.TabPage1.Controls.Add(Me.GroupBox1)
        Me.TabPage1.Location = New System.Drawing.Point(4, 22)
        Me.TabPage1.Name = "TabPage1"
        Me.TabPage1.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage1.Size = New System.Drawing.Size(593, 357)
        Me.TabPage1.TabIndex = 0
        Me.TabPage1.Text = "Chiều dài neo"
        '
        'chkCachTinhNeo
        '
        Me.chkCachTinhNeo.AutoSize = True
        Me.chkCachTinhNeo.ForeColor = System.Drawing.Color.White
        Me.chkCachTinhNeo.Location = New System.Drawing.Point(6, 21)
        Me.chkCachTinhNeo.Name = "chkCachTinhNeo"
        Me.chkCachTinhNeo.Size = New System.Drawing.Size(203, 17)
        Me.chkCachTinhNeo.TabIndex = 11
        Me.chkCachTinhNeo.Text = "Neo thép theo các quy định dưới đây"
        Me.chkCachTinhNeo.UseVisualStyleBackColor = True
        '
        'GroupBox9
        '
        Me.GroupBox9.Controls.Add(Me.txtLo_Add)
        Me.GroupBox9.Controls.Add(Me.Label3)
        Me.GroupBox9.Location = New System.Drawing.Point(5, 133)
        Me.GroupBox9.Name = "GroupBox9"
        Me.GroupBox9.Size = New System.Drawing.Size(384, 54)
        Me.GroupBox9.TabIndex = 10
        Me.GroupBox9.TabStop = False
        '
        'txtLo_Add
        '
        Me.txtLo_Add.Location = New System.Drawing.Point(333, 21)
        Me.txtLo_Add.Name = "txtLo_Add"
        Me.txtLo_Add.Size = New System.Drawing.Size(43, 20)
        Me.txtLo_Add.TabIndex = 5
        Me.txtLo_Add.Text = "10"
        Me.txtLo_Add.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.ForeColor = System.Drawing.Color.White
        Me.Label3.Location = New System.Drawing.Point(6, 24)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(149, 13)
        Me.Label3.TabIndex = 3
        Me.Label3.Text = "Khoảng cách giữa hai lần neo"
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.txtLod_bottom)
        Me.GroupBox3.Controls.Add(Me.Label12)
        Me.GroupBox3.Controls.Add(Me.txtLod_top)
        Me.GroupBox3.Controls.Add(Me.Label13)
        Me.GroupBox3.ForeColor = System.Drawing.Color.White
        Me.GroupBox3.Location = New System.Drawing.Point(396, 46)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(189, 81)
        Me.GroupBox3.TabIndex = 9
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "Neo vào Dầm"
        '
        'txtLod_bottom
        '
        Me.txtLod_bottom.Location = New System.Drawing.Point(137, 49)
        Me.txtLod_bottom.Name = "txtLod_bottom"
        Me.txtLod_bottom.Size = New System.Drawing.Size(43, 20)
        Me.txtLod_bottom.TabIndex = 4
        Me.txtLod_bottom.Text = "20"
        Me.txtLod_bottom.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label12
        '
        Me.Label12.AutoSize = True
        Me.Label12.Location = New System.Drawing.Point(6, 52)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(48, 13)
        Me.Label12.TabIndex = 3
        Me.Label12.Text = "Lớp dưới"
        '
        'txtLod_top
        '
        Me.txtLod_top.Location = New System.Drawing.Point(137, 21)
        Me.txtLod_top.Name = "txtLod_top"
        Me.txtLod_top.Size = New System.Drawing.Size(43, 20)
        Me.txtLod_top.TabIndex = 2
        Me.txtLod_top.Text = "30"
        Me.txtLod_top.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label13
        '
        Me.Label13.AutoSize = True
        Me.Label13.Location = New System.Drawing.Point(6, 24)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(46, 13)
        Me.Label13.TabIndex = 2
        Me.Label13.Text = "Lớp trên"
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.txtLoc_bottom)
        Me.GroupBox2.Controls.Add(Me.Label7)
        Me.GroupBox2.Controls.Add(Me.txtLoc_top)
        Me.GroupBox2.Controls.Add(Me.Label9)
        Me.GroupBox2.ForeColor = System.Drawing.Color.White
        Me.GroupBox2.Location = New System.Drawing.Point(201, 46)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(189, 81)
        Me.GroupBox2.TabIndex = 8
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Neo vào Cột"
        '
        'txtLoc_bottom
        '
        Me.txtLoc_bottom.Location = New System.Drawing.Point(137, 49)
        Me.txtLoc_bottom.Name = "txtLoc_bottom"
        Me.txtLoc_bottom.Size = New System.Drawing.Size(43, 20)
        Me.txtLoc_bottom.TabIndex = 6
        Me.txtLoc_bottom.Text = "20"
        Me.txtLoc_bottom.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(6, 52)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(48, 13)
        Me.Label7.TabIndex = 5
        Me.Label7.Text = "Lớp dưới"
        '
        'txtLoc_top
        '
        Me.txtLoc_top.Location = New System.Drawing.Point(137, 21)
        Me.txtLoc_top.Name = "txtLoc_top"
        Me.txtLoc_top.Size = New System.Drawing.Size(43, 20)
        Me.txtLoc_top.TabIndex = 2
        Me.txtLoc_top.Text = "30"
        Me.txtLoc_top.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Location = New System.Drawing.Point(6, 24)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(46, 13)
        Me.Label9.TabIndex = 2
        Me.Label9.Text = "Lớp trên"
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.txtLov_Bottom)
        Me.GroupBox1.Controls.Add(Me.Label4)
        Me.GroupBox1.Controls.Add(Me.txtLov_top)
        Me.GroupBox1.Controls.Add(Me.Label2)
        Me.GroupBox1.ForeColor = System.Drawing.Color.White
        Me.GroupBox1.Location = New System.Drawing.Point(6, 46)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(189, 81)
        Me.GroupBox1.TabIndex = 7
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Neo vào Vách"
        '
        'txtLov_Bottom
        '
        Me.txtLov_Bottom.Location = New System.Drawing.Point(137, 49)
        Me.txtLov_Bottom.Name = "txtLov_Bottom"
        Me.txtLov_Bottom.Size = New System.Drawing.Size(43, 20)
        Me.txtLov_Bottom.TabIndex = 6
        Me.txtLov_Bottom.Text = "30"
        Me.txtLov_Bottom.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(6, 52)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(48, 13)
        Me.Label4.TabIndex = 5
        Me.Label4.Text = "Lớp dưới"
        '
        'txtLov_top
        '
        Me.txtLov_top.Location = New System.Drawing.Point(137, 21)
        Me.txtLov_top.Name = "txtLov_top"
        Me.txtLov_top.Size = New System.Drawing.Size(43, 20)
        Me.txtLov_top.TabIndex = 2
        Me.txtLov_top.Text = "30"
        Me.txtLov_top.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(6, 24)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(46, 13)
        Me.Label2.TabIndex = 2
        Me.Label2.Text = "Lớp trên"
        '
        'TabPage2
        '
        Me.TabPage2.BackColor = System.Drawing.Color.FromArgb(CType(CType(59, Byte), Integer), CType(CType(68, Byte), Integer), CType(CType(83, Byte), Integer))
        Me.TabPage2.Controls.Add(Me.chb_dai_duoi)
        Me.TabPage2.Controls.Add(Me.chb_dai_tren)
        Me.TabPage2.Controls.Add(Me.GroupBox13)
        Me.TabPage2.Controls.Add(Me.GroupBox8)
        Me.TabPage2.Controls.Add(Me.GroupBox7)
        Me.TabPage2.Controls.Add(Me.GroupBox6)
        Me.TabPage2.Controls.Add(Me.GroupBox5)
        Me.TabPage2.Controls.Add(Me.GroupBox4)
        Me.TabPage2.Location = New System.Drawing.Point(4, 22)
        Me.TabPage2.Name = "TabPage2"
        Me.TabPage2.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage2.Size = New System.Drawing.Size(593, 357)
        Me.TabPage2.TabIndex = 1
        Me.TabPage2.Text = "Cấu tạo "
        '
        'GroupBox13
        '
        Me.GroupBox13.Controls.Add(Me.txtTypical_STI_Sub_A)
        Me.GroupBox13.Controls.Add(Me.Label10)
        Me.GroupBox13.Controls.Add(Me.txtTypical_STI_Sub_Fi)
        Me.GroupBox13.Controls.Add(Me.Label11)
        Me.GroupBox13.ForeColor = System.Drawing.Color.White
        Me.GroupBox13.Location = New System.Drawing.Point(299, 6)
        Me.GroupBox13.Name = "GroupBox13"
        Me.GroupBox13.Size = New System.Drawing.Size(287, 83)
        Me.GroupBox13.TabIndex = 13
        Me.GroupBox13.TabStop = False
        Me.GroupBox13.Text = "Cốt thép đai bổ sung"
        '
        'txtTypical_STI_Sub_A
        '
        Me.txtTypical_STI_Sub_A.Location = New System.Drawing.Point(214, 49)
        Me.txtTypical_STI_Sub_A.Name = "txtTypical_STI_Sub_A"
        Me.txtTypical_STI_Sub_A.Size = New System.Drawing.Size(67, 20)
        Me.txtTypical_STI_Sub_A.TabIndex = 4
        Me.txtTypical_STI_Sub_A.Text = "800"
        Me.txtTypical_STI_Sub_A.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Location = New System.Drawing.Point(6, 52)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(96, 13)
        Me.Label10.TabIndex = 3
        Me.Label10.Text = "Khoảng cách (mm)"
        '
        'txtTypical_STI_Sub_Fi
        '
        Me.txtTypical_STI_Sub_Fi.Location = New System.Drawing.Point(214, 21)
        Me.txtTypical_STI_Sub_Fi.Name = "txtTypical_STI_Sub_Fi"
        Me.txtTypical_STI_Sub_Fi.Size = New System.Drawing.Size(67, 20)
        Me.txtTypical_STI_Sub_Fi.TabIndex = 2
        Me.txtTypical_STI_Sub_Fi.Text = "8"
        Me.txtTypical_STI_Sub_Fi.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.Location = New System.Drawing.Point(6, 24)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(89, 13)
        Me.Label11.TabIndex = 2
        Me.Label11.Text = "Đường kính (mm)"
        '
        'GroupBox8
        '
        Me.GroupBox8.Controls.Add(Me.txtTypical_HoopL)
        Me.GroupBox8.Controls.Add(Me.Label22)
        Me.GroupBox8.ForeColor = System.Drawing.Color.White
        Me.GroupBox8.Location = New System.Drawing.Point(299, 244)
        Me.GroupBox8.Name = "GroupBox8"
        Me.GroupBox8.Size = New System.Drawing.Size(287, 61)
        Me.GroupBox8.TabIndex = 12
        Me.GroupBox8.TabStop = False
        Me.GroupBox8.Text = "Chiều dài tối thiểu của đoạn móc"
        '
        'txtTypical_HoopL
        '
        Me.txtTypical_HoopL.Location = New System.Drawing.Point(214, 21)
        Me.txtTypical_HoopL.Name = "txtTypical_HoopL"
        Me.txtTypical_HoopL.Size = New System.Drawing.Size(67, 20)
        Me.txtTypical_HoopL.TabIndex = 2
        Me.txtTypical_HoopL.Text = "150"
        Me.txtTypical_HoopL.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label22
        '
        Me.Label22.AutoSize = True
        Me.Label22.Location = New System.Drawing.Point(6, 24)
        Me.Label22.Name = "Label22"
        Me.Label22.Size = New System.Drawing.Size(116, 13)
        Me.Label22.TabIndex = 2
        Me.Label22.Text = "Chiều dài tối thiểu (mm)"
        '
        'GroupBox7
        '
        Me.GroupBox7.Controls.Add(Me.txtTypical_Bar_Div_Top_3)
        Me.GroupBox7.Controls.Add(Me.Label27)
        Me.GroupBox7.Controls.Add(Me.txtTypical_Bar_Div_Top_2)
        Me.GroupBox7.Controls.Add(Me.Label26)
        Me.GroupBox7.Controls.Add(Me.txtTypical_Bar_Div_Top_1)
        Me.GroupBox7.Controls.Add(Me.Label25)
        Me.GroupBox7.Controls.Add(Me.txtTypical_Bar_Bottom_Div)
        Me.GroupBox7.Controls.Add(Me.Label23)
        Me.GroupBox7.ForeColor = System.Drawing.Color.White
        Me.GroupBox7.Location = New System.Drawing.Point(299, 95)
        Me.GroupBox7.Name = "GroupBox7"
        Me.GroupBox7.Size = New System.Drawing.Size(287, 143)
        Me.GroupBox7.TabIndex = 11
        Me.GroupBox7.TabStop = False
        Me.GroupBox7.Text = "Quy định thép bổ sung "
        '
        'txtTypical_Bar_Div_Top_3
        '
        Me.txtTypical_Bar_Div_Top_3.Location = New System.Drawing.Point(214, 110)
        Me.txtTypical_Bar_Div_Top_3.Name = "txtTypical_Bar_Div_Top_3"
        Me.txtTypical_Bar_Div_Top_3.Size = New System.Drawing.Size(67, 20)
        Me.txtTypical_Bar_Div_Top_3.TabIndex = 8
        Me.txtTypical_Bar_Div_Top_3.Text = "4"
        Me.txtTypical_Bar_Div_Top_3.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label27
        '
        Me.Label27.AutoSize = True
        Me.Label27.Location = New System.Drawing.Point(6, 113)
        Me.Label27.Name = "Label27"
        Me.Label27.Size = New System.Drawing.Size(145, 13)
        Me.Label27.TabIndex = 7
        Me.Label27.Text = "Thép gối (momen âm) - Lớp 3"
        '
        'txtTypical_Bar_Div_Top_2
        '
        Me.txtTypical_Bar_Div_Top_2.Location = New System.Drawing.Point(214, 83)
        Me.txtTypical_Bar_Div_Top_2.Name = "txtTypical_Bar_Div_Top_2"
        Me.txtTypical_Bar_Div_Top_2.Size = New System.Drawing.Size(67, 20)
        Me.txtTypical_Bar_Div_Top_2.TabIndex = 6
        Me.txtTypical_Bar_Div_Top_2.Text = "4"
        Me.txtTypical_Bar_Div_Top_2.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label26
        '
        Me.Label26.AutoSize = True
        Me.Label26.Location = New System.Drawing.Point(6, 86)
        Me.Label26.Name = "Label26"
        Me.Label26.Size = New System.Drawing.Size(145, 13)
        Me.Label26.TabIndex = 5
        Me.Label26.Text = "Thép gối (momen âm) - Lớp 2"
        '
        'txtTypical_Bar_Div_Top_1
        '
        Me.txtTypical_Bar_Div_Top_1.Location = New System.Drawing.Point(214, 56)
        Me.txtTypical_Bar_Div_Top_1.Name = "txtTypical_Bar_Div_Top_1"
        Me.txtTypical_Bar_Div_Top_1.Size = New System.Drawing.Size(67, 20)
        Me.txtTypical_Bar_Div_Top_1.TabIndex = 4
        Me.txtTypical_Bar_Div_Top_1.Text = "4"
        Me.txtTypical_Bar_Div_Top_1.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label25
        '
        Me.Label25.AutoSize = True
        Me.Label25.Location = New System.Drawing.Point(6, 59)
        Me.Label25.Name = "Label25"
        Me.Label25.Size = New System.Drawing.Size(145, 13)
        Me.Label25.TabIndex = 3
        Me.Label25.Text = "Thép gối (momen âm) - Lớp 1"
        '
        'txtTypical_Bar_Bottom_Div
        '
        Me.txtTypical_Bar_Bottom_Div.Location = New System.Drawing.Point(214, 21)
        Me.txtTypical_Bar_Bottom_Div.Name = "txtTypical_Bar_Bottom_Div"
        Me.txtTypical_Bar_Bottom_Div.Size = New System.Drawing.Size(67, 20)
        Me.txtTypical_Bar_Bottom_Div.TabIndex = 2
        Me.txtTypical_Bar_Bottom_Div.Text = "8"
        Me.txtTypical_Bar_Bottom_Div.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label23
        '
        Me.Label23.AutoSize = True
        Me.Label23.Location = New System.Drawing.Point(6, 24)
        Me.Label23.Name = "Label23"
        Me.Label23.Size = New System.Drawing.Size(154, 13)
        Me.Label23.TabIndex = 2
        Me.Label23.Text = "Thép giữa nhịp (momen dương)"
        '
        'GroupBox6
        '
        Me.GroupBox6.Controls.Add(Me.txtTypical_Bar_Mid_A)
        Me.GroupBox6.Controls.Add(Me.Label8)
        Me.GroupBox6.Controls.Add(Me.txtTypical_Bar_Mid_Stirrup_A)
        Me.GroupBox6.Controls.Add(Me.Label20)
        Me.GroupBox6.Controls.Add(Me.txtTypical_Bar_Mid_Stirrup_Fi)
        Me.GroupBox6.Controls.Add(Me.Label21)
        Me.GroupBox6.Controls.Add(Me.txtTypical_Bar_Mid_Len)
        Me.GroupBox6.Controls.Add(Me.Label18)
        Me.GroupBox6.Controls.Add(Me.txtTypical_Bar_Mid_Fi)
        Me.GroupBox6.Controls.Add(Me.Label19)
        Me.GroupBox6.ForeColor = System.Drawing.Color.White
        Me.GroupBox6.Location = New System.Drawing.Point(6, 184)
        Me.GroupBox6.Name = "GroupBox6"
        Me.GroupBox6.Size = New System.Drawing.Size(287, 162)
        Me.GroupBox6.TabIndex = 10
        Me.GroupBox6.TabStop = False
        Me.GroupBox6.Text = "Thép cấu tạo giữa dầm (chống phình)"
        '
        'txtTypical_Bar_Mid_A
        '
        Me.txtTypical_Bar_Mid_A.Location = New System.Drawing.Point(214, 49)
        Me.txtTypical_Bar_Mid_A.Name = "txtTypical_Bar_Mid_A"
        Me.txtTypical_Bar_Mid_A.Size = New System.Drawing.Size(67, 20)
        Me.txtTypical_Bar_Mid_A.TabIndex = 10
        Me.txtTypical_Bar_Mid_A.Text = "400"
        Me.txtTypical_Bar_Mid_A.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(6, 52)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(145, 13)
        Me.Label8.TabIndex = 9
        Me.Label8.Text = "Khoảng cách giữa các thanh"
        '
        'txtTypical_Bar_Mid_Stirrup_A
        '
        Me.txtTypical_Bar_Mid_Stirrup_A.Location = New System.Drawing.Point(214, 133)
        Me.txtTypical_Bar_Mid_Stirrup_A.Name = "txtTypical_Bar_Mid_Stirrup_A"
        Me.txtTypical_Bar_Mid_Stirrup_A.Size = New System.Drawing.Size(67, 20)
        Me.txtTypical_Bar_Mid_Stirrup_A.TabIndex = 8
        Me.txtTypical_Bar_Mid_Stirrup_A.Text = "600"
        Me.txtTypical_Bar_Mid_Stirrup_A.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label20
        '
        Me.Label20.AutoSize = True
        Me.Label20.Location = New System.Drawing.Point(6, 136)
        Me.Label20.Name = "Label20"
        Me.Label20.Size = New System.Drawing.Size(132, 13)
        Me.Label20.TabIndex = 7
        Me.Label20.Text = "Khoảng cách cốt đai (mm)"
        '
        'txtTypical_Bar_Mid_Stirrup_Fi
        '
        Me.txtTypical_Bar_Mid_Stirrup_Fi.Location = New System.Drawing.Point(214, 105)
        Me.txtTypical_Bar_Mid_Stirrup_Fi.Name = "txtTypical_Bar_Mid_Stirrup_Fi"
        Me.txtTypical_Bar_Mid_Stirrup_Fi.Size = New System.Drawing.Size(67, 20)
        Me.txtTypical_Bar_Mid_Stirrup_Fi.TabIndex = 5
        Me.txtTypical_Bar_Mid_Stirrup_Fi.Text = "8"
        Me.txtTypical_Bar_Mid_Stirrup_Fi.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label21
        '
        Me.Label21.AutoSize = True
        Me.Label21.Location = New System.Drawing.Point(6, 108)
        Me.Label21.Name = "Label21"
        Me.Label21.Size = New System.Drawing.Size(125, 13)
        Me.Label21.TabIndex = 6
        Me.Label21.Text = "Đường kính cốt đai (mm)"
        '
        'txtTypical_Bar_Mid_Len
        '
        Me.txtTypical_Bar_Mid_Len.Location = New System.Drawing.Point(214, 77)
        Me.txtTypical_Bar_Mid_Len.Name = "txtTypical_Bar_Mid_Len"
        Me.txtTypical_Bar_Mid_Len.Size = New System.Drawing.Size(67, 20)
        Me.txtTypical_Bar_Mid_Len.TabIndex = 4
        Me.txtTypical_Bar_Mid_Len.Text = "100"
        Me.txtTypical_Bar_Mid_Len.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label18
        '
        Me.Label18.AutoSize = True
        Me.Label18.Location = New System.Drawing.Point(6, 80)
        Me.Label18.Name = "Label18"
        Me.Label18.Size = New System.Drawing.Size(130, 13)
        Me.Label18.TabIndex = 3
        Me.Label18.Text = "Chiều dài ăn vào cột (mm)"
        '
        'txtTypical_Bar_Mid_Fi
        '
        Me.txtTypical_Bar_Mid_Fi.Location = New System.Drawing.Point(214, 21)
        Me.txtTypical_Bar_Mid_Fi.Name = "txtTypical_Bar_Mid_Fi"
        Me.txtTypical_Bar_Mid_Fi.Size = New System.Drawing.Size(67, 20)
        Me.txtTypical_Bar_Mid_Fi.TabIndex = 2
        Me.txtTypical_Bar_Mid_Fi.Text = "14"
        Me.txtTypical_Bar_Mid_Fi.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label19
        '
        Me.Label19.AutoSize = True
        Me.Label19.Location = New System.Drawing.Point(6, 24)
        Me.Label19.Name = "Label19"
        Me.Label19.Size = New System.Drawing.Size(89, 13)
        Me.Label19.TabIndex = 2
        Me.Label19.Text = "Đường kính (mm)"
        '
        'GroupBox5
        '
        Me.GroupBox5.Controls.Add(Me.txtTypical_Bar_Top_Len)
        Me.GroupBox5.Controls.Add(Me.Label14)
        Me.GroupBox5.Controls.Add(Me.txtTypical_Bar_Top_Fi)
        Me.GroupBox5.Controls.Add(Me.Label15)
        Me.GroupBox5.ForeColor = System.Drawing.Color.White
        Me.GroupBox5.Location = New System.Drawing.Point(6, 95)
        Me.GroupBox5.Name = "GroupBox5"
        Me.GroupBox5.Size = New System.Drawing.Size(287, 83)
        Me.GroupBox5.TabIndex = 9
        Me.GroupBox5.TabStop = False
        Me.GroupBox5.Text = "Thép cấu tạo lớp trên"
        '
        'txtTypical_Bar_Top_Len
        '
        Me.txtTypical_Bar_Top_Len.Location = New System.Drawing.Point(214, 49)
        Me.txtTypical_Bar_Top_Len.Name = "txtTypical_Bar_Top_Len"
        Me.txtTypical_Bar_Top_Len.Size = New System.Drawing.Size(67, 20)
        Me.txtTypical_Bar_Top_Len.TabIndex = 4
        Me.txtTypical_Bar_Top_Len.Text = "400"
        Me.txtTypical_Bar_Top_Len.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label14
        '
        Me.Label14.AutoSize = True
        Me.Label14.Location = New System.Drawing.Point(6, 52)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(121, 13)
        Me.Label14.TabIndex = 3
        Me.Label14.Text = "Chiều dài đoạn nối (mm)"
        '
        'txtTypical_Bar_Top_Fi
        '
        Me.txtTypical_Bar_Top_Fi.Location = New System.Drawing.Point(214, 21)
        Me.txtTypical_Bar_Top_Fi.Name = "txtTypical_Bar_Top_Fi"
        Me.txtTypical_Bar_Top_Fi.Size = New System.Drawing.Size(67, 20)
        Me.txtTypical_Bar_Top_Fi.TabIndex = 2
        Me.txtTypical_Bar_Top_Fi.Text = "14"
        Me.txtTypical_Bar_Top_Fi.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label15
        '
        Me.Label15.AutoSize = True
        Me.Label15.Location = New System.Drawing.Point(6, 24)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New System.Drawing.Size(89, 13)
        Me.Label15.TabIndex = 2
        Me.Label15.Text = "Đường kính (mm)"
        '
        'GroupBox4
        '
        Me.GroupBox4.Controls.Add(Me.txtTypical_Conke_A)
        Me.GroupBox4.Controls.Add(Me.Label16)
        Me.GroupBox4.Controls.Add(Me.txtTypical_Conke_Fi)
        Me.GroupBox4.Controls.Add(Me.Label17)
        Me.GroupBox4.ForeColor = System.Drawing.Color.White
        Me.GroupBox4.Location = New System.Drawing.Point(6, 6)
        Me.GroupBox4.Name = "GroupBox4"
        Me.GroupBox4.Size = New System.Drawing.Size(287, 83)
        Me.GroupBox4.TabIndex = 8
        Me.GroupBox4.TabStop = False
        Me.GroupBox4.Text = "Con kê thép"
        '
        'txtTypical_Conke_A
        '
        Me.txtTypical_Conke_A.Location = New System.Drawing.Point(214, 49)
        Me.txtTypical_Conke_A.Name = "txtTypical_Conke_A"
        Me.txtTypical_Conke_A.Size = New System.Drawing.Size(67, 20)
        Me.txtTypical_Conke_A.TabIndex = 4
        Me.txtTypical_Conke_A.Text = "2000"
        Me.txtTypical_Conke_A.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label16
        '
        Me.Label16.AutoSize = True
        Me.Label16.Location = New System.Drawing.Point(6, 52)
        Me.Label16.Name = "Label16"
        Me.Label16.Size = New System.Drawing.Size(96, 13)
        Me.Label16.TabIndex = 3
        Me.Label16.Text = "Khoảng cách (mm)"
        '
        'txtTypical_Conke_Fi
        '
        Me.txtTypical_Conke_Fi.Location = New System.Drawing.Point(214, 21)
        Me.txtTypical_Conke_Fi.Name = "txtTypical_Conke_Fi"
        Me.txtTypical_Conke_Fi.Size = New System.Drawing.Size(67, 20)
        Me.txtTypical_Conke_Fi.TabIndex = 2
        Me.txtTypical_Conke_Fi.Text = "25"
        Me.txtTypical_Conke_Fi.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label17
        '
        Me.Label17.AutoSize = True
        Me.Label17.Location = New System.Drawing.Point(6, 24)
        Me.Label17.Name = "Label17"
        Me.Label17.Size = New System.Drawing.Size(89, 13)
        Me.Label17.TabIndex = 2
        Me.Label17.Text = "Đường kính (mm)"
        '
        'TabPage3
        '
        Me.TabPage3.BackColor = System.Drawing.Color.FromArgb(CType(CType(59, Byte), Integer), CType(CType(68, Byte), Integer), CType(CType(83, Byte), Integer))
        Me.TabPage3.Controls.Add(Me.GroupBox11)
        Me.TabPage3.Controls.Add(Me.GroupBox10)
        Me.TabPage3.Location = New System.Drawing.Point(4, 22)
        Me.TabPage3.Name = "TabPage3"
        Me.TabPage3.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage3.Size = New System.Drawing.Size(593, 357)
        Me.TabPage3.TabIndex = 2
        Me.TabPage3.Text = "Thống kê "
        '
        'GroupBox11
        '
        Me.GroupBox11.Controls.Add(Me.txtTK_Chieu_dai_noi_chong)
        Me.GroupBox11.Controls.Add(Me.Label6)
        Me.GroupBox11.ForeColor = System.Drawing.Color.White
        Me.GroupBox11.Location = New System.Drawing.Point(6, 6)
        Me.GroupBox11.Name = "GroupBox11"
        Me.GroupBox11.Size = New System.Drawing.Size(368, 56)
        Me.GroupBox11.TabIndex = 6
        Me.GroupBox11.TabStop = False
        Me.GroupBox11.Text = "Chiều dài đoạn nối chồng cốt thép"
        '
        'txtTK_Chieu_dai_noi_chong
        '
        Me.txtTK_Chieu_dai_noi_chong.Location = New System.Drawing.Point(295, 21)
        Me.txtTK_Chieu_dai_noi_chong.Name = "txtTK_Chieu_dai_noi_chong"
        Me.txtTK_Chieu_dai_noi_chong.Size = New System.Drawing.Size(67, 20)
        Me.txtTK_Chieu_dai_noi_chong.TabIndex = 2
        Me.txtTK_Chieu_dai_noi_chong.Text = "30"
        Me.txtTK_Chieu_dai_noi_chong.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(6, 24)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(202, 13)
        Me.Label6.TabIndex = 2
        Me.Label6.Text = "Chiều dài đoạn nối chống cốt thép ( x D )"
        '
        'GroupBox10
        '
        Me.GroupBox10.Controls.Add(Me.chkTK_Tru_BT_San)
        Me.GroupBox10.ForeColor = System.Drawing.Color.White
        Me.GroupBox10.Location = New System.Drawing.Point(6, 68)
        Me.GroupBox10.Name = "GroupBox10"
        Me.GroupBox10.Size = New System.Drawing.Size(368, 54)
        Me.GroupBox10.TabIndex = 5
        Me.GroupBox10.TabStop = False
        Me.GroupBox10.Text = "Thể tích bê tông"
        '
        'chkTK_Tru_BT_San
        '
        Me.chkTK_Tru_BT_San.AutoSize = True
        Me.chkTK_Tru_BT_San.Location = New System.Drawing.Point(10, 25)
        Me.chkTK_Tru_BT_San.Name = "chkTK_Tru_BT_San"
        Me.chkTK_Tru_BT_San.Size = New System.Drawing.Size(246, 17)
        Me.chkTK_Tru_BT_San.TabIndex = 4
        Me.chkTK_Tru_BT_San.Text = "Trừ đi phần Sàn khi tính thể tích bê tông Dầm"
        Me.chkTK_Tru_BT_San.UseVisualStyleBackColor = True
        '
        'TabPage4
        '
        Me.TabPage4.BackColor = System.Drawing.Color.FromArgb(CType(CType(59, Byte), Integer), CType(CType(68, Byte), Integer), CType(CType(83, Byte), Integer))
        Me.TabPage4.Controls.Add(Me.GroupBox15)
        Me.TabPage4.Controls.Add(Me.GroupBox14)
        Me.TabPage4.Controls.Add(Me.GroupBox12)
        Me.TabPage4.Location = New System.Drawing.Point(4, 22)
        Me.TabPage4.Name = "TabPage4"
        Me.TabPage4.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage4.Size = New System.Drawing.Size(593, 357)
        Me.TabPage4.TabIndex = 3
        Me.TabPage4.Text = "Các thông số khác"
        '
        'GroupBox15
        '
        Me.GroupBox15.Controls.Add(Me.txtMISC_Ao)
        Me.GroupBox15.Controls.Add(Me.Label24)
        Me.GroupBox15.ForeColor = System.Drawing.Color.White
        Me.GroupBox15.Location = New System.Drawing.Point(6, 130)
        Me.GroupBox15.Name = "GroupBox15"
        Me.GroupBox15.Size = New System.Drawing.Size(368, 56)
        Me.GroupBox15.TabIndex = 8
        Me.GroupBox15.TabStop = False
        Me.GroupBox15.Text = "Lớp bê tông bảo vệ"
        '
        'txtMISC_Ao
        '
        Me.txtMISC_Ao.Location = New System.Drawing.Point(295, 21)
        Me.txtMISC_Ao.Name = "txtMISC_Ao"
        Me.txtMISC_Ao.Size = New System.Drawing.Size(67, 20)
        Me.txtMISC_Ao.TabIndex = 2
        Me.txtMISC_Ao.Text = "25"
        Me.txtMISC_Ao.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label24
        '
        Me.Label24.AutoSize = True
        Me.Label24.Location = New System.Drawing.Point(6, 24)
        Me.Label24.Name = "Label24"
        Me.Label24.Size = New System.Drawing.Size(171, 13)
        Me.Label24.TabIndex = 2
        Me.Label24.Text = "Chiều dày lớp bê tông bảo vệ (mm)"
        '
        'GroupBox14
        '
        Me.GroupBox14.Controls.Add(Me.txtMISC_Draw_Scale)
        Me.GroupBox14.Controls.Add(Me.Label1)
        Me.GroupBox14.ForeColor = System.Drawing.Color.White
        Me.GroupBox14.Location = New System.Drawing.Point(6, 6)
        Me.GroupBox14.Name = "GroupBox14"
        Me.GroupBox14.Size = New System.Drawing.Size(368, 56)
        Me.GroupBox14.TabIndex = 7
        Me.GroupBox14.TabStop = False
        Me.GroupBox14.Text = "Tỷ lệ vẽ mặt cắt dọc"
        '
        'txtMISC_Draw_Scale
        '
        Me.txtMISC_Draw_Scale.Location = New System.Drawing.Point(295, 21)
        Me.txtMISC_Draw_Scale.Name = "txtMISC_Draw_Scale"
        Me.txtMISC_Draw_Scale.Size = New System.Drawing.Size(67, 20)
        Me.txtMISC_Draw_Scale.TabIndex = 2
        Me.txtMISC_Draw_Scale.Text = "25"
        Me.txtMISC_Draw_Scale.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(6, 24)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(242, 13)
        Me.Label1.TabIndex = 2
        Me.Label1.Text = "Tỷ lệ mặt cắt ngang / Tỷ lệ Dim, Text mặt cắt dọc"
        '
        'GroupBox12
        '
        Me.GroupBox12.Controls.Add(Me.txtMISC_ASymbol)
        Me.GroupBox12.Controls.Add(Me.Label5)
        Me.GroupBox12.ForeColor = System.Drawing.Color.White
        Me.GroupBox12.Location = New System.Drawing.Point(6, 68)
        Me.GroupBox12.Name = "GroupBox12"
        Me.GroupBox12.Size = New System.Drawing.Size(368, 56)
        Me.GroupBox12.TabIndex = 6
        Me.GroupBox12.TabStop = False
        Me.GroupBox12.Text = "Ký hiệu khoảng cách cốt đai"
        '
        'txtMISC_ASymbol
        '
        Me.txtMISC_ASymbol.Location = New System.Drawing.Point(295, 21)
        Me.txtMISC_ASymbol.Name = "txtMISC_ASymbol"
        Me.txtMISC_ASymbol.Size = New System.Drawing.Size(67, 20)
        Me.txtMISC_ASymbol.TabIndex = 2
        Me.txtMISC_ASymbol.Text = "a"
        Me.txtMISC_ASymbol.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(6, 24)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(192, 13)
        Me.Label5.TabIndex = 2
        Me.Label5.Text = "Ký hiệu dùng cho khoảng cách cốt đai"
        '
        'GroupBox16
        '
        Me.GroupBox16.Controls.Add(Me.pic_vallaVan)
        Me.GroupBox16.Controls.Add(Me.pic_youtube)
        Me.GroupBox16.Controls.Add(Me.pic_zalo)
        Me.GroupBox16.Controls.Add(Me.Pic_facebook)
        Me.GroupBox16.ForeColor = System.Drawing.Color.White
        Me.GroupBox16.Location = New System.Drawing.Point(623, 72)
        Me.GroupBox16.Margin = New System.Windows.Forms.Padding(2)
        Me.GroupBox16.Name = "GroupBox16"
        Me.GroupBox16.Padding = New System.Windows.Forms.Padding(2)
        Me.GroupBox16.Size = New System.Drawing.Size(176, 232)
        Me.GroupBox16.TabIndex = 100
        Me.GroupBox16.TabStop = False
        Me.GroupBox16.Text = "Kết nối với vallaVan qua các kênh"
        '
        'pic_vallaVan
        '
        Me.pic_vallaVan.Image = My.Resources.Resources.Logo2
        Me.pic_vallaVan.Location = New System.Drawing.Point(9, 31)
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
        Me.pic_youtube.Location = New System.Drawing.Point(92, 130)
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
        Me.pic_zalo.Location = New System.Drawing.Point(92, 29)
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
        Me.Pic_facebook.Location = New System.Drawing.Point(9, 130)
        Me.Pic_facebook.Margin = New System.Windows.Forms.Padding(2)
        Me.Pic_facebook.Name = "Pic_facebook"
        Me.Pic_facebook.Size = New System.Drawing.Size(75, 81)
        Me.Pic_facebook.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.Pic_facebook.TabIndex = 95
        Me.Pic_facebook.TabStop = False
        '
        'chb_dai_tren
        '
        Me.chb_dai_tren.AutoSize = True
        Me.chb_dai_tren.ForeColor = System.Drawing.Color.White
        Me.chb_dai_tren.Location = New System.Drawing.Point(320, 320)
        Me.chb_dai_tren.Name = "chb_dai_tren"
        Me.chb_dai_tren.Size = New System.Drawing.Size(101, 17)
        Me.chb_dai_tren.TabIndex = 14
        Me.chb_dai_tren.TabStop = True
        Me.chb_dai_tren.Text = "Ghi chú đai trên"
        Me.chb_dai_tren.UseVisualStyleBackColor = True
        '
        'chb_dai_duoi
        '
        Me.chb_dai_duoi.AutoSize = True
        Me.chb_dai_duoi.Checked = True
        Me.chb_dai_duoi.ForeColor = System.Drawing.Color.White
        Me.chb_dai_duoi.Location = New System.Drawing.Point(466, 320)
        Me.chb_dai_duoi.Name = "chb_dai_duoi"
        Me.chb_dai_duoi.Size = New System.Drawing.Size(103, 17)
        Me.chb_dai_duoi.TabIndex = 15
        Me.chb_dai_duoi.TabStop = True
        Me.chb_dai_duoi.Text = "Ghi chú đai dưới"
        Me.chb_dai_duoi.UseVisualStyleBackColor = True
        '
        'frmConfig_san
        '
        Me.AcceptButton = Me.butOK
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(59, Byte), Integer), CType(CType(68, Byte), Integer), CType(CType(83, Byte), Integer))
        Me.ClientSize = New System.Drawing.Size(809, 458)
        Me.Controls.Add(Me.GroupBox16)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.butCancel)
        Me.Controls.Add(Me.butOK)
        Me.Controls.Add(Me.TabControl1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.Name = "frmConfig_san"
        Me.Text = "frmConfig"
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        Me.TabControl1.ResumeLayout(False)
        Me.TabPage1.ResumeLayout(False)
        Me.TabPage1.PerformLayout()
        Me.GroupBox9.ResumeLayout(False)
        Me.GroupBox9.PerformLayout()
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox3.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.TabPage2.ResumeLayout(False)
        Me.TabPage2.PerformLayout()
        Me.GroupBox13.ResumeLayout(False)
        Me.GroupBox13.PerformLayout()
        Me.GroupBox8.ResumeLayout(False)
        Me.GroupBox8.PerformLayout()
        Me.GroupBox7.ResumeLayout(False)
        Me.GroupBox7.PerformLayout()
        Me.GroupBox6.ResumeLayout(False)
        Me.GroupBox6.PerformLayout()
        Me.GroupBox5.ResumeLayout(False)
        Me.GroupBox5.PerformLayout()
        Me.GroupBox4.ResumeLayout(False)
        Me.GroupBox4.PerformLayout()
        Me.TabPage3.ResumeLayout(False)
        Me.GroupBox11.ResumeLayout(False)
        Me.GroupBox11.PerformLayout()
        Me.GroupBox10.ResumeLayout(False)
        Me.GroupBox10.PerformLayout()
        Me.TabPage4.ResumeLayout(False)
        Me.GroupBox15.ResumeLayout(False)
        Me.GroupBox15.PerformLayout()
        Me.GroupBox14.ResumeLayout(False)
        Me.GroupBox14.PerformLayout()
        Me.GroupBox12.ResumeLayout(False)
        Me.GroupBox12.PerformLayout()
        Me.GroupBox16.ResumeLayout(False)
        CType(Me.pic_vallaVan, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.pic_youtube, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.pic_zalo, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Pic_facebook, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents Label28 As System.Windows.Forms.Label
    Friend WithEvents btnThuNho As System.Windows.Forms.Button
    Friend WithEvents btnDong As System.Windows.Forms.Button
    Friend WithEvents butCancel As System.Windows.Forms.Button
    Friend WithEvents butOK As System.Windows.Forms.Button
    Friend WithEvents TabControl1 As System.Windows.Forms.TabControl
    Friend WithEvents TabPage1 As System.Windows.Forms.TabPage
    Friend WithEvents chkCachTinhNeo As System.Windows.Forms.CheckBox
    Friend WithEvents GroupBox9 As System.Windows.Forms.GroupBox
    Friend WithEvents txtLo_Add As System.Windows.Forms.TextBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents txtLod_bottom As System.Windows.Forms.TextBox
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents txtLod_top As System.Windows.Forms.TextBox
    Friend WithEvents Label13 As System.Windows.Forms.Label
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents txtLoc_bottom As System.Windows.Forms.TextBox
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents txtLoc_top As System.Windows.Forms.TextBox
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents txtLov_Bottom As System.Windows.Forms.TextBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents txtLov_top As System.Windows.Forms.TextBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents TabPage2 As System.Windows.Forms.TabPage
    Friend WithEvents GroupBox13 As System.Windows.Forms.GroupBox
    Friend WithEvents txtTypical_STI_Sub_A As System.Windows.Forms.TextBox
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents txtTypical_STI_Sub_Fi As System.Windows.Forms.TextBox
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents GroupBox8 As System.Windows.Forms.GroupBox
    Friend WithEvents txtTypical_HoopL As System.Windows.Forms.TextBox
    Friend WithEvents Label22 As System.Windows.Forms.Label
    Friend WithEvents GroupBox7 As System.Windows.Forms.GroupBox
    Friend WithEvents txtTypical_Bar_Div_Top_3 As System.Windows.Forms.TextBox
    Friend WithEvents Label27 As System.Windows.Forms.Label
    Friend WithEvents txtTypical_Bar_Div_Top_2 As System.Windows.Forms.TextBox
    Friend WithEvents Label26 As System.Windows.Forms.Label
    Friend WithEvents txtTypical_Bar_Div_Top_1 As System.Windows.Forms.TextBox
    Friend WithEvents Label25 As System.Windows.Forms.Label
    Friend WithEvents txtTypical_Bar_Bottom_Div As System.Windows.Forms.TextBox
    Friend WithEvents Label23 As System.Windows.Forms.Label
    Friend WithEvents GroupBox6 As System.Windows.Forms.GroupBox
    Friend WithEvents txtTypical_Bar_Mid_A As System.Windows.Forms.TextBox
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents txtTypical_Bar_Mid_Stirrup_A As System.Windows.Forms.TextBox
    Friend WithEvents Label20 As System.Windows.Forms.Label
    Friend WithEvents txtTypical_Bar_Mid_Stirrup_Fi As System.Windows.Forms.TextBox
    Friend WithEvents Label21 As System.Windows.Forms.Label
    Friend WithEvents txtTypical_Bar_Mid_Len As System.Windows.Forms.TextBox
    Friend WithEvents Label18 As System.Windows.Forms.Label
    Friend WithEvents txtTypical_Bar_Mid_Fi As System.Windows.Forms.TextBox
    Friend WithEvents Label19 As System.Windows.Forms.Label
    Friend WithEvents GroupBox5 As System.Windows.Forms.GroupBox
    Friend WithEvents txtTypical_Bar_Top_Len As System.Windows.Forms.TextBox
    Friend WithEvents Label14 As System.Windows.Forms.Label
    Friend WithEvents txtTypical_Bar_Top_Fi As System.Windows.Forms.TextBox
    Friend WithEvents Label15 As System.Windows.Forms.Label
    Friend WithEvents GroupBox4 As System.Windows.Forms.GroupBox
    Friend WithEvents txtTypical_Conke_A As System.Windows.Forms.TextBox
    Friend WithEvents Label16 As System.Windows.Forms.Label
    Friend WithEvents txtTypical_Conke_Fi As System.Windows.Forms.TextBox
    Friend WithEvents Label17 As System.Windows.Forms.Label
    Friend WithEvents TabPage3 As System.Windows.Forms.TabPage
    Friend WithEvents GroupBox11 As System.Windows.Forms.GroupBox
    Friend WithEvents txtTK_Chieu_dai_noi_chong As System.Windows.Forms.TextBox
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents GroupBox10 As System.Windows.Forms.GroupBox
    Friend WithEvents chkTK_Tru_BT_San As System.Windows.Forms.CheckBox
    Friend WithEvents TabPage4 As System.Windows.Forms.TabPage
    Friend WithEvents GroupBox15 As System.Windows.Forms.GroupBox
    Friend WithEvents txtMISC_Ao As System.Windows.Forms.TextBox
    Friend WithEvents Label24 As System.Windows.Forms.Label
    Friend WithEvents GroupBox14 As System.Windows.Forms.GroupBox
    Friend WithEvents txtMISC_Draw_Scale As System.Windows.Forms.TextBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents GroupBox12 As System.Windows.Forms.GroupBox
    Friend WithEvents txtMISC_ASymbol As System.Windows.Forms.TextBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents GroupBox16 As System.Windows.Forms.GroupBox
    Friend WithEvents pic_vallaVan As System.Windows.Forms.PictureBox
    Friend WithEvents pic_youtube As System.Windows.Forms.PictureBox
    Friend WithEvents pic_zalo As System.Windows.Forms.PictureBox
    Friend WithEvents Pic_facebook As System.Windows.Forms.PictureBox
    Friend WithEvents chb_dai_duoi As System.Windows.Forms.RadioButton
    Friend WithEvents chb_dai_tren As System.Windows.Forms.RadioButton
End Class
