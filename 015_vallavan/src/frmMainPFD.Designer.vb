Partial Class frmMainPFD
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim DataGridViewCellStyle3 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle2 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle4 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmMainPFD))
        Me.TabControl1 = New System.Windows.Forms.TabControl()
        Me.tapGEO = New System.Windows.Forms.TabPage()
        Me.Button2 = New System.Windows.Forms.Button()
        Me.chkGEO_Beam_Right = New System.Windows.Forms.CheckBox()
        Me.chkGEO_Beam_Left = New System.Windows.Forms.CheckBox()
        Me.grpGEO_Beam_Right = New System.Windows.Forms.GroupBox()
        Me.Button12 = New System.Windows.Forms.Button()
        Me.txtGEO_Beam_HR = New System.Windows.Forms.TextBox()
        Me.txtGEO_Beam_YR = New System.Windows.Forms.TextBox()
        Me.txtGEO_Beam_BR = New System.Windows.Forms.TextBox()
        Me.grpGEO_Lx1_Ly1 = New System.Windows.Forms.GroupBox()
        Me.Button1 = New System.Windows.Forms.Button()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.txtGEO_Lx1 = New System.Windows.Forms.TextBox()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.txtGEO_Ly1 = New System.Windows.Forms.TextBox()
        Me.GroupBox7 = New System.Windows.Forms.GroupBox()
        Me.tCaoDoTN = New System.Windows.Forms.TextBox()
        Me.Label43 = New System.Windows.Forms.Label()
        Me.tCaoDoNen = New System.Windows.Forms.TextBox()
        Me.Label38 = New System.Windows.Forms.Label()
        Me.Label42 = New System.Windows.Forms.Label()
        Me.txtH_Co_cot = New System.Windows.Forms.TextBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.txtGEO_H = New System.Windows.Forms.TextBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.txtGEO_Lx = New System.Windows.Forms.TextBox()
        Me.txtGEI_EL = New System.Windows.Forms.TextBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.txtGEO_Ly = New System.Windows.Forms.TextBox()
        Me.Label35 = New System.Windows.Forms.Label()
        Me.Label41 = New System.Windows.Forms.Label()
        Me.So_Luong_Dai = New System.Windows.Forms.TextBox()
        Me.chkGEO_Beam_Down = New System.Windows.Forms.CheckBox()
        Me.chkGEO_Beam_Up = New System.Windows.Forms.CheckBox()
        Me.Label16 = New System.Windows.Forms.Label()
        Me.txtGEI_Label = New System.Windows.Forms.TextBox()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.grpGEO_Beam_Up = New System.Windows.Forms.GroupBox()
        Me.Button4 = New System.Windows.Forms.Button()
        Me.txtGEO_Beam_HU = New System.Windows.Forms.TextBox()
        Me.txtGEO_Beam_XU = New System.Windows.Forms.TextBox()
        Me.txtGEO_Beam_BU = New System.Windows.Forms.TextBox()
        Me.grpGEO_Beam_Down = New System.Windows.Forms.GroupBox()
        Me.Button5 = New System.Windows.Forms.Button()
        Me.txtGEO_Beam_HD = New System.Windows.Forms.TextBox()
        Me.txtGEO_Beam_XD = New System.Windows.Forms.TextBox()
        Me.txtGEO_Beam_BD = New System.Windows.Forms.TextBox()
        Me.grpGEO_Beam_Left = New System.Windows.Forms.GroupBox()
        Me.Button11 = New System.Windows.Forms.Button()
        Me.txtGEO_Beam_HL = New System.Windows.Forms.TextBox()
        Me.txtGEO_Beam_YL = New System.Windows.Forms.TextBox()
        Me.txtGEO_Beam_BL = New System.Windows.Forms.TextBox()
        Me.grpGEO_Shape_Type = New System.Windows.Forms.GroupBox()
        Me.picGEO_Shape_Type_4 = New System.Windows.Forms.PictureBox()
        Me.radGEO_Shape_Type_4 = New System.Windows.Forms.RadioButton()
        Me.picGEO_Shape_Type_3 = New System.Windows.Forms.PictureBox()
        Me.radGEO_Shape_Type_3 = New System.Windows.Forms.RadioButton()
        Me.picGEO_Shape_Type_2 = New System.Windows.Forms.PictureBox()
        Me.picGEO_Shape_Type_1 = New System.Windows.Forms.PictureBox()
        Me.radGEO_Shape_Type_2 = New System.Windows.Forms.RadioButton()
        Me.radGEO_Shape_Type_1 = New System.Windows.Forms.RadioButton()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.radGEO_Shape_6_canh = New System.Windows.Forms.RadioButton()
        Me.radGEO_Shape_5_canh = New System.Windows.Forms.RadioButton()
        Me.radGEO_Shape_4_canh = New System.Windows.Forms.RadioButton()
        Me.TabPage2 = New System.Windows.Forms.TabPage()
        Me.Button18 = New System.Windows.Forms.Button()
        Me.Button7 = New System.Windows.Forms.Button()
        Me.Button20 = New System.Windows.Forms.Button()
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.dataPILE_Pile = New System.Windows.Forms.DataGridView()
        Me.Column3 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column5 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column6 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Button6 = New System.Windows.Forms.Button()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.txtPILE_Section_Size = New System.Windows.Forms.TextBox()
        Me.Label20 = New System.Windows.Forms.Label()
        Me.cboPILE_Section_Type = New System.Windows.Forms.ComboBox()
        Me.Label19 = New System.Windows.Forms.Label()
        Me.Button13 = New System.Windows.Forms.Button()
        Me.TabPage1 = New System.Windows.Forms.TabPage()
        Me.Button16 = New System.Windows.Forms.Button()
        Me.Button14 = New System.Windows.Forms.Button()
        Me.Button3 = New System.Windows.Forms.Button()
        Me.GroupBox12 = New System.Windows.Forms.GroupBox()
        Me.Button17 = New System.Windows.Forms.Button()
        Me.txtCOL_Cx = New System.Windows.Forms.TextBox()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.txtCOL_Cy = New System.Windows.Forms.TextBox()
        Me.txtCOL_X = New System.Windows.Forms.TextBox()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.txtCOL_Y = New System.Windows.Forms.TextBox()
        Me.GroupBox11 = New System.Windows.Forms.GroupBox()
        Me.Label39 = New System.Windows.Forms.Label()
        Me.lstCOL_col = New System.Windows.Forms.ListBox()
        Me.GroupBox4 = New System.Windows.Forms.GroupBox()
        Me.txtCOL_A3 = New System.Windows.Forms.TextBox()
        Me.Label17 = New System.Windows.Forms.Label()
        Me.Label22 = New System.Windows.Forms.Label()
        Me.cboCOL_Fi1 = New System.Windows.Forms.ComboBox()
        Me.Label21 = New System.Windows.Forms.Label()
        Me.cboCOL_Fi3 = New System.Windows.Forms.ComboBox()
        Me.Label14 = New System.Windows.Forms.Label()
        Me.Label15 = New System.Windows.Forms.Label()
        Me.cboCOL_NCx = New System.Windows.Forms.ComboBox()
        Me.cboCOL_NCy = New System.Windows.Forms.ComboBox()
        Me.chkCOL_isNotSingle = New System.Windows.Forms.CheckBox()
        Me.grpCOL_Fi2 = New System.Windows.Forms.GroupBox()
        Me.Label18 = New System.Windows.Forms.Label()
        Me.cboCOL_Fi2 = New System.Windows.Forms.ComboBox()
        Me.TabPage3 = New System.Windows.Forms.TabPage()
        Me.grpBAR_Top = New System.Windows.Forms.GroupBox()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.Label27 = New System.Windows.Forms.Label()
        Me.Label28 = New System.Windows.Forms.Label()
        Me.Label29 = New System.Windows.Forms.Label()
        Me.txtBAR_Ayt = New System.Windows.Forms.TextBox()
        Me.cboBAR_Fyt = New System.Windows.Forms.ComboBox()
        Me.txtBAR_Axt = New System.Windows.Forms.TextBox()
        Me.cboBAR_Fxt = New System.Windows.Forms.ComboBox()
        Me.grpBAR_Basement_Floor = New System.Windows.Forms.GroupBox()
        Me.Label40 = New System.Windows.Forms.Label()
        Me.txtBAR_Basement_Floor_Thick = New System.Windows.Forms.TextBox()
        Me.chkBAR_isHaveTypical = New System.Windows.Forms.CheckBox()
        Me.chkBAR_isHaveTop = New System.Windows.Forms.CheckBox()
        Me.chkBAR_isHaveMid = New System.Windows.Forms.CheckBox()
        Me.grpBAR_Typical = New System.Windows.Forms.GroupBox()
        Me.Label31 = New System.Windows.Forms.Label()
        Me.Label32 = New System.Windows.Forms.Label()
        Me.txtBAR_At = New System.Windows.Forms.TextBox()
        Me.cboBAR_Ft = New System.Windows.Forms.ComboBox()
        Me.grpBAR_Mid = New System.Windows.Forms.GroupBox()
        Me.Label30 = New System.Windows.Forms.Label()
        Me.Label33 = New System.Windows.Forms.Label()
        Me.txtBAR_Am = New System.Windows.Forms.TextBox()
        Me.cboBAR_Fm = New System.Windows.Forms.ComboBox()
        Me.chkBAR_isHaveBasementsFloor = New System.Windows.Forms.CheckBox()
        Me.GroupBox5 = New System.Windows.Forms.GroupBox()
        Me.txtBar_Chieu_Dai_Be_Moc_Thep_Lop_Duoi = New System.Windows.Forms.TextBox()
        Me.Label34 = New System.Windows.Forms.Label()
        Me.txtBAR_Ayb = New System.Windows.Forms.TextBox()
        Me.Label25 = New System.Windows.Forms.Label()
        Me.cboBAR_Fyb = New System.Windows.Forms.ComboBox()
        Me.Label26 = New System.Windows.Forms.Label()
        Me.txtBAR_Axb = New System.Windows.Forms.TextBox()
        Me.Label24 = New System.Windows.Forms.Label()
        Me.cboBAR_Fxb = New System.Windows.Forms.ComboBox()
        Me.Label23 = New System.Windows.Forms.Label()
        Me.TabPage4 = New System.Windows.Forms.TabPage()
        Me.tHtextMB = New System.Windows.Forms.TextBox()
        Me.Label45 = New System.Windows.Forms.Label()
        Me.GroupBox10 = New System.Windows.Forms.GroupBox()
        Me.radGEI_Phuong_Chinh_Y = New System.Windows.Forms.RadioButton()
        Me.radGEI_Phuong_Chinh_X = New System.Windows.Forms.RadioButton()
        Me.GroupBox9 = New System.Windows.Forms.GroupBox()
        Me.txtGEI_ht = New System.Windows.Forms.TextBox()
        Me.Label37 = New System.Windows.Forms.Label()
        Me.txtGEI_Lap_Lenght = New System.Windows.Forms.TextBox()
        Me.Label36 = New System.Windows.Forms.Label()
        Me.radGEI_is_lap_at_mid = New System.Windows.Forms.RadioButton()
        Me.radGEI_is_lap_at_bottom = New System.Windows.Forms.RadioButton()
        Me.GroupBox8 = New System.Windows.Forms.GroupBox()
        Me.radGEI_isYSection = New System.Windows.Forms.RadioButton()
        Me.radGEI_isXSection = New System.Windows.Forms.RadioButton()
        Me.TabPage5 = New System.Windows.Forms.TabPage()
        Me.LinkLabel1 = New System.Windows.Forms.LinkLabel()
        Me.Label44 = New System.Windows.Forms.Label()
        Me.bTKL_cad = New System.Windows.Forms.Button()
        Me.butPile_Clear = New System.Windows.Forms.Button()
        Me.butGEO_Select_Beam_Right = New System.Windows.Forms.Button()
        Me.butGEO_Select_Lx1_Ly1 = New System.Windows.Forms.Button()
        Me.butGEO_Select_Lx_Ly = New System.Windows.Forms.Button()
        Me.butGEO_Select_Beam_Up = New System.Windows.Forms.Button()
        Me.butGEO_Select_Beam_Down = New System.Windows.Forms.Button()
        Me.butGEO_Select_Beam_Left = New System.Windows.Forms.Button()
        Me.Button10 = New System.Windows.Forms.Button()
        Me.Button19 = New System.Windows.Forms.Button()
        Me.Button9 = New System.Windows.Forms.Button()
        Me.Button8 = New System.Windows.Forms.Button()
        Me.picModel = New System.Windows.Forms.PictureBox()
        Me.Button15 = New System.Windows.Forms.Button()
        Me.GroupBox6 = New System.Windows.Forms.GroupBox()
        Me.ToolStrip1 = New System.Windows.Forms.ToolStrip()
        Me.ts_New = New System.Windows.Forms.ToolStripLabel()
        Me.ToolStripSeparator9 = New System.Windows.Forms.ToolStripSeparator()
        Me.ts_Open = New System.Windows.Forms.ToolStripLabel()
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.ts_Save = New System.Windows.Forms.ToolStripLabel()
        Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator()
        Me.tsb_zalo = New System.Windows.Forms.ToolStripLabel()
        Me.ToolStripSeparator4 = New System.Windows.Forms.ToolStripSeparator()
        Me.tsb_facebook = New System.Windows.Forms.ToolStripLabel()
        Me.ToolStripSeparator6 = New System.Windows.Forms.ToolStripSeparator()
        Me.tsb_youtube = New System.Windows.Forms.ToolStripLabel()
        Me.ToolStripSeparator3 = New System.Windows.Forms.ToolStripSeparator()
        Me.tsb_web = New System.Windows.Forms.ToolStripLabel()
        Me.ToolStripSeparator8 = New System.Windows.Forms.ToolStripSeparator()
        Me.tsb_cad = New System.Windows.Forms.ToolStripLabel()
        Me.ToolStripSeparator7 = New System.Windows.Forms.ToolStripSeparator()
        Me.tsb_link_video = New System.Windows.Forms.ToolStripLabel()
        Me.btn_ve_nhieu_mong = New System.Windows.Forms.Button()
        Me.btn_XuatMatCat = New System.Windows.Forms.Button()
        Me.btn_vemong = New System.Windows.Forms.Button()
        Me.Ve_mc_nhieu_mong = New System.Windows.Forms.Button()
        Me.btn_del = New System.Windows.Forms.Button()
        Me.btn_3D = New System.Windows.Forms.Button()
        Me.btn_top = New System.Windows.Forms.Button()
        Me.btn_view = New System.Windows.Forms.Button()
        Me.cThepDaiShop = New System.Windows.Forms.CheckBox()
        Me.TabControl1.SuspendLayout()
        Me.tapGEO.SuspendLayout()
        Me.grpGEO_Beam_Right.SuspendLayout()
        Me.grpGEO_Lx1_Ly1.SuspendLayout()
        Me.GroupBox7.SuspendLayout()
        Me.grpGEO_Beam_Up.SuspendLayout()
        Me.grpGEO_Beam_Down.SuspendLayout()
        Me.grpGEO_Beam_Left.SuspendLayout()
        Me.grpGEO_Shape_Type.SuspendLayout()
        CType(Me.picGEO_Shape_Type_4, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picGEO_Shape_Type_3, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picGEO_Shape_Type_2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picGEO_Shape_Type_1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox1.SuspendLayout()
        Me.TabPage2.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        CType(Me.dataPILE_Pile, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox2.SuspendLayout()
        Me.TabPage1.SuspendLayout()
        Me.GroupBox12.SuspendLayout()
        Me.GroupBox11.SuspendLayout()
        Me.GroupBox4.SuspendLayout()
        Me.grpCOL_Fi2.SuspendLayout()
        Me.TabPage3.SuspendLayout()
        Me.grpBAR_Top.SuspendLayout()
        Me.grpBAR_Basement_Floor.SuspendLayout()
        Me.grpBAR_Typical.SuspendLayout()
        Me.grpBAR_Mid.SuspendLayout()
        Me.GroupBox5.SuspendLayout()
        Me.TabPage4.SuspendLayout()
        Me.GroupBox10.SuspendLayout()
        Me.GroupBox9.SuspendLayout()
        Me.GroupBox8.SuspendLayout()
        Me.TabPage5.SuspendLayout()
        CType(Me.picModel, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox6.SuspendLayout()
        Me.ToolStrip1.SuspendLayout()
        Me.SuspendLayout()
        '
        'TabControl1
        '
        Me.TabControl1.Controls.Add(Me.tapGEO)
        Me.TabControl1.Controls.Add(Me.TabPage2)
        Me.TabControl1.Controls.Add(Me.TabPage1)
        Me.TabControl1.Controls.Add(Me.TabPage3)
        Me.TabControl1.Controls.Add(Me.TabPage4)
        Me.TabControl1.Controls.Add(Me.TabPage5)
        Me.TabControl1.Location = New System.Drawing.Point(0, 40)
        Me.TabControl1.Margin = New System.Windows.Forms.Padding(4)
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.SelectedIndex = 0
        Me.TabControl1.Size = New System.Drawing.Size(524, 605)
        Me.TabControl1.TabIndex = 61
        '
        'tapGEO
        '
        Me.tapGEO.BackColor = System.Drawing.Color.FromArgb(CType(CType(59, Byte), Integer), CType(CType(68, Byte), Integer), CType(CType(83, Byte), Integer))
        Me.tapGEO.Controls.Add(Me.Button2)
        Me.tapGEO.Controls.Add(Me.chkGEO_Beam_Right)
        Me.tapGEO.Controls.Add(Me.chkGEO_Beam_Left)
        Me.tapGEO.Controls.Add(Me.grpGEO_Beam_Right)
        Me.tapGEO.Controls.Add(Me.grpGEO_Lx1_Ly1)
        Me.tapGEO.Controls.Add(Me.GroupBox7)
        Me.tapGEO.Controls.Add(Me.Label41)
        Me.tapGEO.Controls.Add(Me.So_Luong_Dai)
        Me.tapGEO.Controls.Add(Me.chkGEO_Beam_Down)
        Me.tapGEO.Controls.Add(Me.chkGEO_Beam_Up)
        Me.tapGEO.Controls.Add(Me.Label16)
        Me.tapGEO.Controls.Add(Me.txtGEI_Label)
        Me.tapGEO.Controls.Add(Me.Label9)
        Me.tapGEO.Controls.Add(Me.Label1)
        Me.tapGEO.Controls.Add(Me.Label10)
        Me.tapGEO.Controls.Add(Me.grpGEO_Beam_Up)
        Me.tapGEO.Controls.Add(Me.grpGEO_Beam_Down)
        Me.tapGEO.Controls.Add(Me.grpGEO_Beam_Left)
        Me.tapGEO.Controls.Add(Me.grpGEO_Shape_Type)
        Me.tapGEO.Controls.Add(Me.GroupBox1)
        Me.tapGEO.ForeColor = System.Drawing.Color.White
        Me.tapGEO.Location = New System.Drawing.Point(4, 22)
        Me.tapGEO.Margin = New System.Windows.Forms.Padding(4)
        Me.tapGEO.Name = "tapGEO"
        Me.tapGEO.Padding = New System.Windows.Forms.Padding(4)
        Me.tapGEO.Size = New System.Drawing.Size(516, 579)
        Me.tapGEO.TabIndex = 0
        Me.tapGEO.Text = "Thông tin đài"
        '
        'Button2
        '
        Me.Button2.BackColor = System.Drawing.Color.FromArgb(CType(CType(33, Byte), Integer), CType(CType(40, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.Button2.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Button2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Button2.ForeColor = System.Drawing.Color.White
        Me.Button2.Image = My.Resources.Resources.Autocad20
        Me.Button2.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.Button2.Location = New System.Drawing.Point(283, 204)
        Me.Button2.Margin = New System.Windows.Forms.Padding(4)
        Me.Button2.Name = "Button2"
        Me.Button2.Size = New System.Drawing.Size(61, 31)
        Me.Button2.TabIndex = 67
        Me.Button2.Text = "..."
        Me.Button2.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.Button2.UseVisualStyleBackColor = False
        '
        'chkGEO_Beam_Right
        '
        Me.chkGEO_Beam_Right.AutoSize = True
        Me.chkGEO_Beam_Right.Checked = True
        Me.chkGEO_Beam_Right.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkGEO_Beam_Right.Location = New System.Drawing.Point(396, 387)
        Me.chkGEO_Beam_Right.Margin = New System.Windows.Forms.Padding(4)
        Me.chkGEO_Beam_Right.Name = "chkGEO_Beam_Right"
        Me.chkGEO_Beam_Right.Size = New System.Drawing.Size(77, 17)
        Me.chkGEO_Beam_Right.TabIndex = 23
        Me.chkGEO_Beam_Right.Text = "Giằng phải"
        Me.chkGEO_Beam_Right.UseVisualStyleBackColor = True
        '
        'chkGEO_Beam_Left
        '
        Me.chkGEO_Beam_Left.AutoSize = True
        Me.chkGEO_Beam_Left.Checked = True
        Me.chkGEO_Beam_Left.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkGEO_Beam_Left.Location = New System.Drawing.Point(285, 387)
        Me.chkGEO_Beam_Left.Margin = New System.Windows.Forms.Padding(4)
        Me.chkGEO_Beam_Left.Name = "chkGEO_Beam_Left"
        Me.chkGEO_Beam_Left.Size = New System.Drawing.Size(71, 17)
        Me.chkGEO_Beam_Left.TabIndex = 21
        Me.chkGEO_Beam_Left.Text = "Giằng trái"
        Me.chkGEO_Beam_Left.UseVisualStyleBackColor = True
        '
        'grpGEO_Beam_Right
        '
        Me.grpGEO_Beam_Right.Controls.Add(Me.Button12)
        Me.grpGEO_Beam_Right.Controls.Add(Me.txtGEO_Beam_HR)
        Me.grpGEO_Beam_Right.Controls.Add(Me.txtGEO_Beam_YR)
        Me.grpGEO_Beam_Right.Controls.Add(Me.txtGEO_Beam_BR)
        Me.grpGEO_Beam_Right.Location = New System.Drawing.Point(403, 392)
        Me.grpGEO_Beam_Right.Margin = New System.Windows.Forms.Padding(4)
        Me.grpGEO_Beam_Right.Name = "grpGEO_Beam_Right"
        Me.grpGEO_Beam_Right.Padding = New System.Windows.Forms.Padding(4)
        Me.grpGEO_Beam_Right.Size = New System.Drawing.Size(100, 172)
        Me.grpGEO_Beam_Right.TabIndex = 22
        Me.grpGEO_Beam_Right.TabStop = False
        '
        'Button12
        '
        Me.Button12.BackColor = System.Drawing.Color.FromArgb(CType(CType(33, Byte), Integer), CType(CType(40, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.Button12.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Button12.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Button12.ForeColor = System.Drawing.Color.White
        Me.Button12.Image = My.Resources.Resources.Autocad20
        Me.Button12.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.Button12.Location = New System.Drawing.Point(20, 132)
        Me.Button12.Margin = New System.Windows.Forms.Padding(4)
        Me.Button12.Name = "Button12"
        Me.Button12.Size = New System.Drawing.Size(61, 31)
        Me.Button12.TabIndex = 69
        Me.Button12.Text = "..."
        Me.Button12.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.Button12.UseVisualStyleBackColor = False
        '
        'txtGEO_Beam_HR
        '
        Me.txtGEO_Beam_HR.Location = New System.Drawing.Point(20, 58)
        Me.txtGEO_Beam_HR.Margin = New System.Windows.Forms.Padding(4)
        Me.txtGEO_Beam_HR.Name = "txtGEO_Beam_HR"
        Me.txtGEO_Beam_HR.Size = New System.Drawing.Size(59, 20)
        Me.txtGEO_Beam_HR.TabIndex = 15
        Me.txtGEO_Beam_HR.Text = "600"
        Me.txtGEO_Beam_HR.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'txtGEO_Beam_YR
        '
        Me.txtGEO_Beam_YR.Location = New System.Drawing.Point(20, 95)
        Me.txtGEO_Beam_YR.Margin = New System.Windows.Forms.Padding(4)
        Me.txtGEO_Beam_YR.Name = "txtGEO_Beam_YR"
        Me.txtGEO_Beam_YR.Size = New System.Drawing.Size(59, 20)
        Me.txtGEO_Beam_YR.TabIndex = 13
        Me.txtGEO_Beam_YR.Text = "0"
        Me.txtGEO_Beam_YR.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'txtGEO_Beam_BR
        '
        Me.txtGEO_Beam_BR.Location = New System.Drawing.Point(20, 21)
        Me.txtGEO_Beam_BR.Margin = New System.Windows.Forms.Padding(4)
        Me.txtGEO_Beam_BR.Name = "txtGEO_Beam_BR"
        Me.txtGEO_Beam_BR.Size = New System.Drawing.Size(59, 20)
        Me.txtGEO_Beam_BR.TabIndex = 11
        Me.txtGEO_Beam_BR.Text = "300"
        Me.txtGEO_Beam_BR.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'grpGEO_Lx1_Ly1
        '
        Me.grpGEO_Lx1_Ly1.Controls.Add(Me.Button1)
        Me.grpGEO_Lx1_Ly1.Controls.Add(Me.Label5)
        Me.grpGEO_Lx1_Ly1.Controls.Add(Me.txtGEO_Lx1)
        Me.grpGEO_Lx1_Ly1.Controls.Add(Me.Label6)
        Me.grpGEO_Lx1_Ly1.Controls.Add(Me.txtGEO_Ly1)
        Me.grpGEO_Lx1_Ly1.Location = New System.Drawing.Point(252, 4)
        Me.grpGEO_Lx1_Ly1.Margin = New System.Windows.Forms.Padding(4)
        Me.grpGEO_Lx1_Ly1.Name = "grpGEO_Lx1_Ly1"
        Me.grpGEO_Lx1_Ly1.Padding = New System.Windows.Forms.Padding(4)
        Me.grpGEO_Lx1_Ly1.Size = New System.Drawing.Size(116, 192)
        Me.grpGEO_Lx1_Ly1.TabIndex = 24
        Me.grpGEO_Lx1_Ly1.TabStop = False
        '
        'Button1
        '
        Me.Button1.BackColor = System.Drawing.Color.FromArgb(CType(CType(33, Byte), Integer), CType(CType(40, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.Button1.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Button1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Button1.ForeColor = System.Drawing.Color.White
        Me.Button1.Image = My.Resources.Resources.Autocad20
        Me.Button1.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.Button1.Location = New System.Drawing.Point(31, 140)
        Me.Button1.Margin = New System.Windows.Forms.Padding(4)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(61, 31)
        Me.Button1.TabIndex = 66
        Me.Button1.Text = "..."
        Me.Button1.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.Button1.UseVisualStyleBackColor = False
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(10, 16)
        Me.Label5.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(83, 13)
        Me.Label5.TabIndex = 10
        Me.Label5.Text = "Đoạn vát X(mm)"
        '
        'txtGEO_Lx1
        '
        Me.txtGEO_Lx1.Location = New System.Drawing.Point(33, 42)
        Me.txtGEO_Lx1.Margin = New System.Windows.Forms.Padding(4)
        Me.txtGEO_Lx1.Name = "txtGEO_Lx1"
        Me.txtGEO_Lx1.Size = New System.Drawing.Size(59, 20)
        Me.txtGEO_Lx1.TabIndex = 11
        Me.txtGEO_Lx1.Text = "250"
        Me.txtGEO_Lx1.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(10, 73)
        Me.Label6.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(83, 13)
        Me.Label6.TabIndex = 12
        Me.Label6.Text = "Đoạn vát Y(mm)"
        '
        'txtGEO_Ly1
        '
        Me.txtGEO_Ly1.Location = New System.Drawing.Point(33, 100)
        Me.txtGEO_Ly1.Margin = New System.Windows.Forms.Padding(4)
        Me.txtGEO_Ly1.Name = "txtGEO_Ly1"
        Me.txtGEO_Ly1.Size = New System.Drawing.Size(59, 20)
        Me.txtGEO_Ly1.TabIndex = 13
        Me.txtGEO_Ly1.Text = "250"
        Me.txtGEO_Ly1.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'GroupBox7
        '
        Me.GroupBox7.Controls.Add(Me.tCaoDoTN)
        Me.GroupBox7.Controls.Add(Me.Label43)
        Me.GroupBox7.Controls.Add(Me.tCaoDoNen)
        Me.GroupBox7.Controls.Add(Me.Label38)
        Me.GroupBox7.Controls.Add(Me.Label42)
        Me.GroupBox7.Controls.Add(Me.txtH_Co_cot)
        Me.GroupBox7.Controls.Add(Me.Label2)
        Me.GroupBox7.Controls.Add(Me.txtGEO_H)
        Me.GroupBox7.Controls.Add(Me.Label3)
        Me.GroupBox7.Controls.Add(Me.txtGEO_Lx)
        Me.GroupBox7.Controls.Add(Me.txtGEI_EL)
        Me.GroupBox7.Controls.Add(Me.Label4)
        Me.GroupBox7.Controls.Add(Me.txtGEO_Ly)
        Me.GroupBox7.Controls.Add(Me.Label35)
        Me.GroupBox7.Location = New System.Drawing.Point(11, 143)
        Me.GroupBox7.Margin = New System.Windows.Forms.Padding(4)
        Me.GroupBox7.Name = "GroupBox7"
        Me.GroupBox7.Padding = New System.Windows.Forms.Padding(4)
        Me.GroupBox7.Size = New System.Drawing.Size(233, 236)
        Me.GroupBox7.TabIndex = 25
        Me.GroupBox7.TabStop = False
        '
        'tCaoDoTN
        '
        Me.tCaoDoTN.Location = New System.Drawing.Point(162, 166)
        Me.tCaoDoTN.Margin = New System.Windows.Forms.Padding(4)
        Me.tCaoDoTN.Name = "tCaoDoTN"
        Me.tCaoDoTN.Size = New System.Drawing.Size(59, 20)
        Me.tCaoDoTN.TabIndex = 70
        Me.tCaoDoTN.Text = "-600"
        Me.tCaoDoTN.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label43
        '
        Me.Label43.AutoSize = True
        Me.Label43.Location = New System.Drawing.Point(11, 171)
        Me.Label43.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label43.Name = "Label43"
        Me.Label43.Size = New System.Drawing.Size(108, 13)
        Me.Label43.TabIndex = 72
        Me.Label43.Text = "Cao độ tự nhiên (mm)"
        '
        'tCaoDoNen
        '
        Me.tCaoDoNen.Location = New System.Drawing.Point(162, 137)
        Me.tCaoDoNen.Margin = New System.Windows.Forms.Padding(4)
        Me.tCaoDoNen.Name = "tCaoDoNen"
        Me.tCaoDoNen.Size = New System.Drawing.Size(59, 20)
        Me.tCaoDoNen.TabIndex = 69
        Me.tCaoDoNen.Text = "-50"
        Me.tCaoDoNen.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label38
        '
        Me.Label38.AutoSize = True
        Me.Label38.Location = New System.Drawing.Point(5, 113)
        Me.Label38.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label38.Name = "Label38"
        Me.Label38.Size = New System.Drawing.Size(93, 13)
        Me.Label38.TabIndex = 10
        Me.Label38.Text = "- Cao cổ cột (mm):"
        '
        'Label42
        '
        Me.Label42.AutoSize = True
        Me.Label42.Location = New System.Drawing.Point(10, 142)
        Me.Label42.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label42.Name = "Label42"
        Me.Label42.Size = New System.Drawing.Size(88, 13)
        Me.Label42.TabIndex = 71
        Me.Label42.Text = "Cao độ nền (mm)"
        '
        'txtH_Co_cot
        '
        Me.txtH_Co_cot.Location = New System.Drawing.Point(162, 108)
        Me.txtH_Co_cot.Margin = New System.Windows.Forms.Padding(4)
        Me.txtH_Co_cot.Name = "txtH_Co_cot"
        Me.txtH_Co_cot.Size = New System.Drawing.Size(59, 20)
        Me.txtH_Co_cot.TabIndex = 11
        Me.txtH_Co_cot.Text = "800"
        Me.txtH_Co_cot.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(5, 84)
        Me.Label2.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(89, 13)
        Me.Label2.TabIndex = 2
        Me.Label2.Text = "- Cao H đài (mm):"
        '
        'txtGEO_H
        '
        Me.txtGEO_H.Location = New System.Drawing.Point(162, 79)
        Me.txtGEO_H.Margin = New System.Windows.Forms.Padding(4)
        Me.txtGEO_H.Name = "txtGEO_H"
        Me.txtGEO_H.Size = New System.Drawing.Size(59, 20)
        Me.txtGEO_H.TabIndex = 3
        Me.txtGEO_H.Text = "800"
        Me.txtGEO_H.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(5, 26)
        Me.Label3.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(99, 13)
        Me.Label3.TabIndex = 6
        Me.Label3.Text = "- Chiều dài Lx (mm):"
        '
        'txtGEO_Lx
        '
        Me.txtGEO_Lx.Location = New System.Drawing.Point(162, 21)
        Me.txtGEO_Lx.Margin = New System.Windows.Forms.Padding(4)
        Me.txtGEO_Lx.Name = "txtGEO_Lx"
        Me.txtGEO_Lx.Size = New System.Drawing.Size(59, 20)
        Me.txtGEO_Lx.TabIndex = 7
        Me.txtGEO_Lx.Text = "1800"
        Me.txtGEO_Lx.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'txtGEI_EL
        '
        Me.txtGEI_EL.Location = New System.Drawing.Point(162, 195)
        Me.txtGEI_EL.Margin = New System.Windows.Forms.Padding(4)
        Me.txtGEI_EL.Name = "txtGEI_EL"
        Me.txtGEI_EL.Size = New System.Drawing.Size(59, 20)
        Me.txtGEI_EL.TabIndex = 6
        Me.txtGEI_EL.Text = "-1200"
        Me.txtGEI_EL.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(5, 55)
        Me.Label4.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(99, 13)
        Me.Label4.TabIndex = 8
        Me.Label4.Text = "- Chiều dài Ly (mm):"
        '
        'txtGEO_Ly
        '
        Me.txtGEO_Ly.Location = New System.Drawing.Point(162, 50)
        Me.txtGEO_Ly.Margin = New System.Windows.Forms.Padding(4)
        Me.txtGEO_Ly.Name = "txtGEO_Ly"
        Me.txtGEO_Ly.Size = New System.Drawing.Size(59, 20)
        Me.txtGEO_Ly.TabIndex = 9
        Me.txtGEO_Ly.Text = "1800"
        Me.txtGEO_Ly.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label35
        '
        Me.Label35.AutoSize = True
        Me.Label35.Location = New System.Drawing.Point(10, 200)
        Me.Label35.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label35.Name = "Label35"
        Me.Label35.Size = New System.Drawing.Size(88, 13)
        Me.Label35.TabIndex = 5
        Me.Label35.Text = "Cao độ đài (mm):"
        '
        'Label41
        '
        Me.Label41.AutoSize = True
        Me.Label41.ForeColor = System.Drawing.Color.White
        Me.Label41.Location = New System.Drawing.Point(21, 43)
        Me.Label41.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label41.Name = "Label41"
        Me.Label41.Size = New System.Drawing.Size(91, 13)
        Me.Label41.TabIndex = 68
        Me.Label41.Text = "Số lượng đài cọc:"
        '
        'So_Luong_Dai
        '
        Me.So_Luong_Dai.Location = New System.Drawing.Point(173, 40)
        Me.So_Luong_Dai.Margin = New System.Windows.Forms.Padding(4)
        Me.So_Luong_Dai.Name = "So_Luong_Dai"
        Me.So_Luong_Dai.Size = New System.Drawing.Size(59, 20)
        Me.So_Luong_Dai.TabIndex = 67
        Me.So_Luong_Dai.Text = "3"
        '
        'chkGEO_Beam_Down
        '
        Me.chkGEO_Beam_Down.AutoSize = True
        Me.chkGEO_Beam_Down.Checked = True
        Me.chkGEO_Beam_Down.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkGEO_Beam_Down.Location = New System.Drawing.Point(173, 387)
        Me.chkGEO_Beam_Down.Margin = New System.Windows.Forms.Padding(4)
        Me.chkGEO_Beam_Down.Name = "chkGEO_Beam_Down"
        Me.chkGEO_Beam_Down.Size = New System.Drawing.Size(77, 17)
        Me.chkGEO_Beam_Down.TabIndex = 19
        Me.chkGEO_Beam_Down.Text = "Giằng dưới"
        Me.chkGEO_Beam_Down.UseVisualStyleBackColor = True
        '
        'chkGEO_Beam_Up
        '
        Me.chkGEO_Beam_Up.AutoSize = True
        Me.chkGEO_Beam_Up.Checked = True
        Me.chkGEO_Beam_Up.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkGEO_Beam_Up.Location = New System.Drawing.Point(63, 387)
        Me.chkGEO_Beam_Up.Margin = New System.Windows.Forms.Padding(4)
        Me.chkGEO_Beam_Up.Name = "chkGEO_Beam_Up"
        Me.chkGEO_Beam_Up.Size = New System.Drawing.Size(75, 17)
        Me.chkGEO_Beam_Up.TabIndex = 17
        Me.chkGEO_Beam_Up.Text = "Giằng trên"
        Me.chkGEO_Beam_Up.UseVisualStyleBackColor = True
        '
        'Label16
        '
        Me.Label16.AutoSize = True
        Me.Label16.Location = New System.Drawing.Point(8, 455)
        Me.Label16.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label16.Name = "Label16"
        Me.Label16.Size = New System.Drawing.Size(43, 13)
        Me.Label16.TabIndex = 14
        Me.Label16.Text = "- H(mm)"
        '
        'txtGEI_Label
        '
        Me.txtGEI_Label.Location = New System.Drawing.Point(173, 10)
        Me.txtGEI_Label.Margin = New System.Windows.Forms.Padding(4)
        Me.txtGEI_Label.Name = "txtGEI_Label"
        Me.txtGEI_Label.Size = New System.Drawing.Size(59, 20)
        Me.txtGEI_Label.TabIndex = 3
        Me.txtGEI_Label.Text = "ĐC-1"
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Location = New System.Drawing.Point(8, 493)
        Me.Label9.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(33, 13)
        Me.Label9.TabIndex = 12
        Me.Label9.Text = "- X, Y"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(21, 14)
        Me.Label1.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(47, 13)
        Me.Label1.TabIndex = 2
        Me.Label1.Text = "Tên đài:"
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Location = New System.Drawing.Point(8, 417)
        Me.Label10.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(42, 13)
        Me.Label10.TabIndex = 10
        Me.Label10.Text = "- B(mm)"
        '
        'grpGEO_Beam_Up
        '
        Me.grpGEO_Beam_Up.Controls.Add(Me.Button4)
        Me.grpGEO_Beam_Up.Controls.Add(Me.txtGEO_Beam_HU)
        Me.grpGEO_Beam_Up.Controls.Add(Me.txtGEO_Beam_XU)
        Me.grpGEO_Beam_Up.Controls.Add(Me.txtGEO_Beam_BU)
        Me.grpGEO_Beam_Up.Location = New System.Drawing.Point(71, 392)
        Me.grpGEO_Beam_Up.Margin = New System.Windows.Forms.Padding(4)
        Me.grpGEO_Beam_Up.Name = "grpGEO_Beam_Up"
        Me.grpGEO_Beam_Up.Padding = New System.Windows.Forms.Padding(4)
        Me.grpGEO_Beam_Up.Size = New System.Drawing.Size(100, 172)
        Me.grpGEO_Beam_Up.TabIndex = 16
        Me.grpGEO_Beam_Up.TabStop = False
        '
        'Button4
        '
        Me.Button4.BackColor = System.Drawing.Color.FromArgb(CType(CType(33, Byte), Integer), CType(CType(40, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.Button4.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Button4.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Button4.ForeColor = System.Drawing.Color.White
        Me.Button4.Image = My.Resources.Resources.Autocad20
        Me.Button4.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.Button4.Location = New System.Drawing.Point(19, 132)
        Me.Button4.Margin = New System.Windows.Forms.Padding(4)
        Me.Button4.Name = "Button4"
        Me.Button4.Size = New System.Drawing.Size(61, 31)
        Me.Button4.TabIndex = 68
        Me.Button4.Text = "..."
        Me.Button4.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.Button4.UseVisualStyleBackColor = False
        '
        'txtGEO_Beam_HU
        '
        Me.txtGEO_Beam_HU.Location = New System.Drawing.Point(20, 58)
        Me.txtGEO_Beam_HU.Margin = New System.Windows.Forms.Padding(4)
        Me.txtGEO_Beam_HU.Name = "txtGEO_Beam_HU"
        Me.txtGEO_Beam_HU.Size = New System.Drawing.Size(59, 20)
        Me.txtGEO_Beam_HU.TabIndex = 15
        Me.txtGEO_Beam_HU.Text = "600"
        Me.txtGEO_Beam_HU.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'txtGEO_Beam_XU
        '
        Me.txtGEO_Beam_XU.Location = New System.Drawing.Point(20, 95)
        Me.txtGEO_Beam_XU.Margin = New System.Windows.Forms.Padding(4)
        Me.txtGEO_Beam_XU.Name = "txtGEO_Beam_XU"
        Me.txtGEO_Beam_XU.Size = New System.Drawing.Size(59, 20)
        Me.txtGEO_Beam_XU.TabIndex = 13
        Me.txtGEO_Beam_XU.Text = "0"
        Me.txtGEO_Beam_XU.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'txtGEO_Beam_BU
        '
        Me.txtGEO_Beam_BU.Location = New System.Drawing.Point(20, 21)
        Me.txtGEO_Beam_BU.Margin = New System.Windows.Forms.Padding(4)
        Me.txtGEO_Beam_BU.Name = "txtGEO_Beam_BU"
        Me.txtGEO_Beam_BU.Size = New System.Drawing.Size(59, 20)
        Me.txtGEO_Beam_BU.TabIndex = 11
        Me.txtGEO_Beam_BU.Text = "300"
        Me.txtGEO_Beam_BU.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'grpGEO_Beam_Down
        '
        Me.grpGEO_Beam_Down.Controls.Add(Me.Button5)
        Me.grpGEO_Beam_Down.Controls.Add(Me.txtGEO_Beam_HD)
        Me.grpGEO_Beam_Down.Controls.Add(Me.txtGEO_Beam_XD)
        Me.grpGEO_Beam_Down.Controls.Add(Me.txtGEO_Beam_BD)
        Me.grpGEO_Beam_Down.Location = New System.Drawing.Point(181, 392)
        Me.grpGEO_Beam_Down.Margin = New System.Windows.Forms.Padding(4)
        Me.grpGEO_Beam_Down.Name = "grpGEO_Beam_Down"
        Me.grpGEO_Beam_Down.Padding = New System.Windows.Forms.Padding(4)
        Me.grpGEO_Beam_Down.Size = New System.Drawing.Size(100, 172)
        Me.grpGEO_Beam_Down.TabIndex = 18
        Me.grpGEO_Beam_Down.TabStop = False
        '
        'Button5
        '
        Me.Button5.BackColor = System.Drawing.Color.FromArgb(CType(CType(33, Byte), Integer), CType(CType(40, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.Button5.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Button5.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Button5.ForeColor = System.Drawing.Color.White
        Me.Button5.Image = My.Resources.Resources.Autocad20
        Me.Button5.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.Button5.Location = New System.Drawing.Point(19, 132)
        Me.Button5.Margin = New System.Windows.Forms.Padding(4)
        Me.Button5.Name = "Button5"
        Me.Button5.Size = New System.Drawing.Size(61, 31)
        Me.Button5.TabIndex = 69
        Me.Button5.Text = "..."
        Me.Button5.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.Button5.UseVisualStyleBackColor = False
        '
        'txtGEO_Beam_HD
        '
        Me.txtGEO_Beam_HD.Location = New System.Drawing.Point(20, 58)
        Me.txtGEO_Beam_HD.Margin = New System.Windows.Forms.Padding(4)
        Me.txtGEO_Beam_HD.Name = "txtGEO_Beam_HD"
        Me.txtGEO_Beam_HD.Size = New System.Drawing.Size(59, 20)
        Me.txtGEO_Beam_HD.TabIndex = 15
        Me.txtGEO_Beam_HD.Text = "600"
        Me.txtGEO_Beam_HD.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'txtGEO_Beam_XD
        '
        Me.txtGEO_Beam_XD.Location = New System.Drawing.Point(20, 95)
        Me.txtGEO_Beam_XD.Margin = New System.Windows.Forms.Padding(4)
        Me.txtGEO_Beam_XD.Name = "txtGEO_Beam_XD"
        Me.txtGEO_Beam_XD.Size = New System.Drawing.Size(59, 20)
        Me.txtGEO_Beam_XD.TabIndex = 13
        Me.txtGEO_Beam_XD.Text = "0"
        Me.txtGEO_Beam_XD.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'txtGEO_Beam_BD
        '
        Me.txtGEO_Beam_BD.Location = New System.Drawing.Point(20, 21)
        Me.txtGEO_Beam_BD.Margin = New System.Windows.Forms.Padding(4)
        Me.txtGEO_Beam_BD.Name = "txtGEO_Beam_BD"
        Me.txtGEO_Beam_BD.Size = New System.Drawing.Size(59, 20)
        Me.txtGEO_Beam_BD.TabIndex = 11
        Me.txtGEO_Beam_BD.Text = "300"
        Me.txtGEO_Beam_BD.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'grpGEO_Beam_Left
        '
        Me.grpGEO_Beam_Left.Controls.Add(Me.Button11)
        Me.grpGEO_Beam_Left.Controls.Add(Me.txtGEO_Beam_HL)
        Me.grpGEO_Beam_Left.Controls.Add(Me.txtGEO_Beam_YL)
        Me.grpGEO_Beam_Left.Controls.Add(Me.txtGEO_Beam_BL)
        Me.grpGEO_Beam_Left.Location = New System.Drawing.Point(292, 392)
        Me.grpGEO_Beam_Left.Margin = New System.Windows.Forms.Padding(4)
        Me.grpGEO_Beam_Left.Name = "grpGEO_Beam_Left"
        Me.grpGEO_Beam_Left.Padding = New System.Windows.Forms.Padding(4)
        Me.grpGEO_Beam_Left.Size = New System.Drawing.Size(100, 172)
        Me.grpGEO_Beam_Left.TabIndex = 20
        Me.grpGEO_Beam_Left.TabStop = False
        '
        'Button11
        '
        Me.Button11.BackColor = System.Drawing.Color.FromArgb(CType(CType(33, Byte), Integer), CType(CType(40, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.Button11.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Button11.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Button11.ForeColor = System.Drawing.Color.White
        Me.Button11.Image = My.Resources.Resources.Autocad20
        Me.Button11.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.Button11.Location = New System.Drawing.Point(20, 132)
        Me.Button11.Margin = New System.Windows.Forms.Padding(4)
        Me.Button11.Name = "Button11"
        Me.Button11.Size = New System.Drawing.Size(61, 31)
        Me.Button11.TabIndex = 70
        Me.Button11.Text = "..."
        Me.Button11.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.Button11.UseVisualStyleBackColor = False
        '
        'txtGEO_Beam_HL
        '
        Me.txtGEO_Beam_HL.Location = New System.Drawing.Point(20, 58)
        Me.txtGEO_Beam_HL.Margin = New System.Windows.Forms.Padding(4)
        Me.txtGEO_Beam_HL.Name = "txtGEO_Beam_HL"
        Me.txtGEO_Beam_HL.Size = New System.Drawing.Size(59, 20)
        Me.txtGEO_Beam_HL.TabIndex = 15
        Me.txtGEO_Beam_HL.Text = "600"
        Me.txtGEO_Beam_HL.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'txtGEO_Beam_YL
        '
        Me.txtGEO_Beam_YL.Location = New System.Drawing.Point(20, 95)
        Me.txtGEO_Beam_YL.Margin = New System.Windows.Forms.Padding(4)
        Me.txtGEO_Beam_YL.Name = "txtGEO_Beam_YL"
        Me.txtGEO_Beam_YL.Size = New System.Drawing.Size(59, 20)
        Me.txtGEO_Beam_YL.TabIndex = 13
        Me.txtGEO_Beam_YL.Text = "0"
        Me.txtGEO_Beam_YL.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'txtGEO_Beam_BL
        '
        Me.txtGEO_Beam_BL.Location = New System.Drawing.Point(20, 21)
        Me.txtGEO_Beam_BL.Margin = New System.Windows.Forms.Padding(4)
        Me.txtGEO_Beam_BL.Name = "txtGEO_Beam_BL"
        Me.txtGEO_Beam_BL.Size = New System.Drawing.Size(59, 20)
        Me.txtGEO_Beam_BL.TabIndex = 11
        Me.txtGEO_Beam_BL.Text = "300"
        Me.txtGEO_Beam_BL.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'grpGEO_Shape_Type
        '
        Me.grpGEO_Shape_Type.Controls.Add(Me.picGEO_Shape_Type_4)
        Me.grpGEO_Shape_Type.Controls.Add(Me.radGEO_Shape_Type_4)
        Me.grpGEO_Shape_Type.Controls.Add(Me.picGEO_Shape_Type_3)
        Me.grpGEO_Shape_Type.Controls.Add(Me.radGEO_Shape_Type_3)
        Me.grpGEO_Shape_Type.Controls.Add(Me.picGEO_Shape_Type_2)
        Me.grpGEO_Shape_Type.Controls.Add(Me.picGEO_Shape_Type_1)
        Me.grpGEO_Shape_Type.Controls.Add(Me.radGEO_Shape_Type_2)
        Me.grpGEO_Shape_Type.Controls.Add(Me.radGEO_Shape_Type_1)
        Me.grpGEO_Shape_Type.ForeColor = System.Drawing.Color.White
        Me.grpGEO_Shape_Type.Location = New System.Drawing.Point(377, 4)
        Me.grpGEO_Shape_Type.Margin = New System.Windows.Forms.Padding(4)
        Me.grpGEO_Shape_Type.Name = "grpGEO_Shape_Type"
        Me.grpGEO_Shape_Type.Padding = New System.Windows.Forms.Padding(4)
        Me.grpGEO_Shape_Type.Size = New System.Drawing.Size(125, 375)
        Me.grpGEO_Shape_Type.TabIndex = 5
        Me.grpGEO_Shape_Type.TabStop = False
        Me.grpGEO_Shape_Type.Text = "Phương đài"
        '
        'picGEO_Shape_Type_4
        '
        Me.picGEO_Shape_Type_4.Location = New System.Drawing.Point(39, 247)
        Me.picGEO_Shape_Type_4.Margin = New System.Windows.Forms.Padding(4)
        Me.picGEO_Shape_Type_4.Name = "picGEO_Shape_Type_4"
        Me.picGEO_Shape_Type_4.Size = New System.Drawing.Size(67, 62)
        Me.picGEO_Shape_Type_4.TabIndex = 8
        Me.picGEO_Shape_Type_4.TabStop = False
        '
        'radGEO_Shape_Type_4
        '
        Me.radGEO_Shape_Type_4.AutoSize = True
        Me.radGEO_Shape_Type_4.Location = New System.Drawing.Point(15, 270)
        Me.radGEO_Shape_Type_4.Margin = New System.Windows.Forms.Padding(4)
        Me.radGEO_Shape_Type_4.Name = "radGEO_Shape_Type_4"
        Me.radGEO_Shape_Type_4.Size = New System.Drawing.Size(14, 13)
        Me.radGEO_Shape_Type_4.TabIndex = 7
        Me.radGEO_Shape_Type_4.TabStop = True
        Me.radGEO_Shape_Type_4.UseVisualStyleBackColor = True
        '
        'picGEO_Shape_Type_3
        '
        Me.picGEO_Shape_Type_3.Location = New System.Drawing.Point(39, 172)
        Me.picGEO_Shape_Type_3.Margin = New System.Windows.Forms.Padding(4)
        Me.picGEO_Shape_Type_3.Name = "picGEO_Shape_Type_3"
        Me.picGEO_Shape_Type_3.Size = New System.Drawing.Size(67, 62)
        Me.picGEO_Shape_Type_3.TabIndex = 6
        Me.picGEO_Shape_Type_3.TabStop = False
        '
        'radGEO_Shape_Type_3
        '
        Me.radGEO_Shape_Type_3.AutoSize = True
        Me.radGEO_Shape_Type_3.Location = New System.Drawing.Point(15, 194)
        Me.radGEO_Shape_Type_3.Margin = New System.Windows.Forms.Padding(4)
        Me.radGEO_Shape_Type_3.Name = "radGEO_Shape_Type_3"
        Me.radGEO_Shape_Type_3.Size = New System.Drawing.Size(14, 13)
        Me.radGEO_Shape_Type_3.TabIndex = 5
        Me.radGEO_Shape_Type_3.TabStop = True
        Me.radGEO_Shape_Type_3.UseVisualStyleBackColor = True
        '
        'picGEO_Shape_Type_2
        '
        Me.picGEO_Shape_Type_2.Location = New System.Drawing.Point(39, 97)
        Me.picGEO_Shape_Type_2.Margin = New System.Windows.Forms.Padding(4)
        Me.picGEO_Shape_Type_2.Name = "picGEO_Shape_Type_2"
        Me.picGEO_Shape_Type_2.Size = New System.Drawing.Size(67, 62)
        Me.picGEO_Shape_Type_2.TabIndex = 4
        Me.picGEO_Shape_Type_2.TabStop = False
        '
        'picGEO_Shape_Type_1
        '
        Me.picGEO_Shape_Type_1.Location = New System.Drawing.Point(39, 22)
        Me.picGEO_Shape_Type_1.Margin = New System.Windows.Forms.Padding(4)
        Me.picGEO_Shape_Type_1.Name = "picGEO_Shape_Type_1"
        Me.picGEO_Shape_Type_1.Size = New System.Drawing.Size(67, 62)
        Me.picGEO_Shape_Type_1.TabIndex = 3
        Me.picGEO_Shape_Type_1.TabStop = False
        '
        'radGEO_Shape_Type_2
        '
        Me.radGEO_Shape_Type_2.AutoSize = True
        Me.radGEO_Shape_Type_2.Location = New System.Drawing.Point(15, 118)
        Me.radGEO_Shape_Type_2.Margin = New System.Windows.Forms.Padding(4)
        Me.radGEO_Shape_Type_2.Name = "radGEO_Shape_Type_2"
        Me.radGEO_Shape_Type_2.Size = New System.Drawing.Size(14, 13)
        Me.radGEO_Shape_Type_2.TabIndex = 1
        Me.radGEO_Shape_Type_2.TabStop = True
        Me.radGEO_Shape_Type_2.UseVisualStyleBackColor = True
        '
        'radGEO_Shape_Type_1
        '
        Me.radGEO_Shape_Type_1.AutoSize = True
        Me.radGEO_Shape_Type_1.Location = New System.Drawing.Point(15, 46)
        Me.radGEO_Shape_Type_1.Margin = New System.Windows.Forms.Padding(4)
        Me.radGEO_Shape_Type_1.Name = "radGEO_Shape_Type_1"
        Me.radGEO_Shape_Type_1.Size = New System.Drawing.Size(14, 13)
        Me.radGEO_Shape_Type_1.TabIndex = 0
        Me.radGEO_Shape_Type_1.TabStop = True
        Me.radGEO_Shape_Type_1.UseVisualStyleBackColor = True
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.radGEO_Shape_6_canh)
        Me.GroupBox1.Controls.Add(Me.radGEO_Shape_5_canh)
        Me.GroupBox1.Controls.Add(Me.radGEO_Shape_4_canh)
        Me.GroupBox1.ForeColor = System.Drawing.Color.White
        Me.GroupBox1.Location = New System.Drawing.Point(11, 60)
        Me.GroupBox1.Margin = New System.Windows.Forms.Padding(4)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Padding = New System.Windows.Forms.Padding(4)
        Me.GroupBox1.Size = New System.Drawing.Size(233, 75)
        Me.GroupBox1.TabIndex = 4
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Số cạnh đài"
        '
        'radGEO_Shape_6_canh
        '
        Me.radGEO_Shape_6_canh.AutoSize = True
        Me.radGEO_Shape_6_canh.Location = New System.Drawing.Point(13, 48)
        Me.radGEO_Shape_6_canh.Margin = New System.Windows.Forms.Padding(4)
        Me.radGEO_Shape_6_canh.Name = "radGEO_Shape_6_canh"
        Me.radGEO_Shape_6_canh.Size = New System.Drawing.Size(77, 17)
        Me.radGEO_Shape_6_canh.TabIndex = 5
        Me.radGEO_Shape_6_canh.Text = "Đài 6 cạnh"
        Me.radGEO_Shape_6_canh.UseVisualStyleBackColor = True
        '
        'radGEO_Shape_5_canh
        '
        Me.radGEO_Shape_5_canh.AutoSize = True
        Me.radGEO_Shape_5_canh.Location = New System.Drawing.Point(98, 20)
        Me.radGEO_Shape_5_canh.Margin = New System.Windows.Forms.Padding(4)
        Me.radGEO_Shape_5_canh.Name = "radGEO_Shape_5_canh"
        Me.radGEO_Shape_5_canh.Size = New System.Drawing.Size(77, 17)
        Me.radGEO_Shape_5_canh.TabIndex = 1
        Me.radGEO_Shape_5_canh.Text = "Đài 5 cạnh"
        Me.radGEO_Shape_5_canh.UseVisualStyleBackColor = True
        '
        'radGEO_Shape_4_canh
        '
        Me.radGEO_Shape_4_canh.AutoSize = True
        Me.radGEO_Shape_4_canh.Checked = True
        Me.radGEO_Shape_4_canh.Location = New System.Drawing.Point(13, 20)
        Me.radGEO_Shape_4_canh.Margin = New System.Windows.Forms.Padding(4)
        Me.radGEO_Shape_4_canh.Name = "radGEO_Shape_4_canh"
        Me.radGEO_Shape_4_canh.Size = New System.Drawing.Size(77, 17)
        Me.radGEO_Shape_4_canh.TabIndex = 0
        Me.radGEO_Shape_4_canh.TabStop = True
        Me.radGEO_Shape_4_canh.Text = "Đài 4 cạnh"
        Me.radGEO_Shape_4_canh.UseVisualStyleBackColor = True
        '
        'TabPage2
        '
        Me.TabPage2.BackColor = System.Drawing.Color.FromArgb(CType(CType(59, Byte), Integer), CType(CType(68, Byte), Integer), CType(CType(83, Byte), Integer))
        Me.TabPage2.Controls.Add(Me.Button18)
        Me.TabPage2.Controls.Add(Me.Button7)
        Me.TabPage2.Controls.Add(Me.Button20)
        Me.TabPage2.Controls.Add(Me.GroupBox3)
        Me.TabPage2.Controls.Add(Me.Button6)
        Me.TabPage2.Controls.Add(Me.GroupBox2)
        Me.TabPage2.Controls.Add(Me.Button13)
        Me.TabPage2.ForeColor = System.Drawing.Color.White
        Me.TabPage2.Location = New System.Drawing.Point(4, 22)
        Me.TabPage2.Margin = New System.Windows.Forms.Padding(4)
        Me.TabPage2.Name = "TabPage2"
        Me.TabPage2.Padding = New System.Windows.Forms.Padding(4)
        Me.TabPage2.Size = New System.Drawing.Size(516, 579)
        Me.TabPage2.TabIndex = 1
        Me.TabPage2.Text = "Thông tin cọc"
        '
        'Button18
        '
        Me.Button18.BackColor = System.Drawing.Color.FromArgb(CType(CType(33, Byte), Integer), CType(CType(40, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.Button18.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Button18.ForeColor = System.Drawing.Color.White
        Me.Button18.Image = My.Resources.Resources.delete35
        Me.Button18.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.Button18.Location = New System.Drawing.Point(369, 477)
        Me.Button18.Margin = New System.Windows.Forms.Padding(4)
        Me.Button18.Name = "Button18"
        Me.Button18.Size = New System.Drawing.Size(111, 41)
        Me.Button18.TabIndex = 67
        Me.Button18.Text = "Xóa hết"
        Me.Button18.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.Button18.UseVisualStyleBackColor = False
        '
        'Button7
        '
        Me.Button7.BackColor = System.Drawing.Color.FromArgb(CType(CType(33, Byte), Integer), CType(CType(40, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.Button7.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Button7.ForeColor = System.Drawing.Color.White
        Me.Button7.Image = My.Resources.Resources.Update
        Me.Button7.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.Button7.Location = New System.Drawing.Point(369, 351)
        Me.Button7.Margin = New System.Windows.Forms.Padding(4)
        Me.Button7.Name = "Button7"
        Me.Button7.Size = New System.Drawing.Size(111, 41)
        Me.Button7.TabIndex = 69
        Me.Button7.Text = "Làm mới"
        Me.Button7.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.Button7.UseVisualStyleBackColor = False
        '
        'Button20
        '
        Me.Button20.BackColor = System.Drawing.Color.FromArgb(CType(CType(33, Byte), Integer), CType(CType(40, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.Button20.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Button20.ForeColor = System.Drawing.Color.White
        Me.Button20.Image = My.Resources.Resources.close
        Me.Button20.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.Button20.Location = New System.Drawing.Point(369, 414)
        Me.Button20.Margin = New System.Windows.Forms.Padding(4)
        Me.Button20.Name = "Button20"
        Me.Button20.Size = New System.Drawing.Size(111, 41)
        Me.Button20.TabIndex = 68
        Me.Button20.Text = "Xóa dòng"
        Me.Button20.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.Button20.UseVisualStyleBackColor = False
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.dataPILE_Pile)
        Me.GroupBox3.ForeColor = System.Drawing.Color.White
        Me.GroupBox3.Location = New System.Drawing.Point(11, 124)
        Me.GroupBox3.Margin = New System.Windows.Forms.Padding(4)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Padding = New System.Windows.Forms.Padding(4)
        Me.GroupBox3.Size = New System.Drawing.Size(320, 404)
        Me.GroupBox3.TabIndex = 1
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "Danh sách tọa độ cọc"
        '
        'dataPILE_Pile
        '
        Me.dataPILE_Pile.AllowUserToAddRows = False
        Me.dataPILE_Pile.AllowUserToDeleteRows = False
        Me.dataPILE_Pile.AllowUserToResizeColumns = False
        Me.dataPILE_Pile.AllowUserToResizeRows = False
        Me.dataPILE_Pile.BackgroundColor = System.Drawing.Color.White
        Me.dataPILE_Pile.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dataPILE_Pile.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.Column3, Me.Column5, Me.Column6})
        Me.dataPILE_Pile.GridColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.dataPILE_Pile.Location = New System.Drawing.Point(15, 38)
        Me.dataPILE_Pile.Margin = New System.Windows.Forms.Padding(4)
        Me.dataPILE_Pile.MultiSelect = False
        Me.dataPILE_Pile.Name = "dataPILE_Pile"
        Me.dataPILE_Pile.RowHeadersVisible = False
        Me.dataPILE_Pile.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.CellSelect
        Me.dataPILE_Pile.Size = New System.Drawing.Size(288, 353)
        Me.dataPILE_Pile.TabIndex = 11
        '
        'Column3
        '
        DataGridViewCellStyle3.ForeColor = System.Drawing.Color.Black
        Me.Column3.DefaultCellStyle = DataGridViewCellStyle3
        Me.Column3.HeaderText = "STT"
        Me.Column3.Name = "Column3"
        Me.Column3.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        Me.Column3.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.Column3.Width = 40
        '
        'Column5
        '
        DataGridViewCellStyle2.ForeColor = System.Drawing.Color.Black
        Me.Column5.DefaultCellStyle = DataGridViewCellStyle2
        Me.Column5.HeaderText = "X (mm)"
        Me.Column5.Name = "Column5"
        Me.Column5.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        Me.Column5.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.Column5.Width = 90
        '
        'Column6
        '
        DataGridViewCellStyle4.ForeColor = System.Drawing.Color.Black
        Me.Column6.DefaultCellStyle = DataGridViewCellStyle4
        Me.Column6.HeaderText = "Y (mm)"
        Me.Column6.Name = "Column6"
        Me.Column6.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        Me.Column6.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.Column6.Width = 90
        '
        'Button6
        '
        Me.Button6.BackColor = System.Drawing.Color.FromArgb(CType(CType(33, Byte), Integer), CType(CType(40, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.Button6.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Button6.ForeColor = System.Drawing.Color.White
        Me.Button6.Image = My.Resources.Resources.export1
        Me.Button6.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.Button6.Location = New System.Drawing.Point(369, 288)
        Me.Button6.Margin = New System.Windows.Forms.Padding(4)
        Me.Button6.Name = "Button6"
        Me.Button6.Size = New System.Drawing.Size(111, 41)
        Me.Button6.TabIndex = 68
        Me.Button6.Text = "Thêm cọc"
        Me.Button6.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.Button6.UseVisualStyleBackColor = False
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.txtPILE_Section_Size)
        Me.GroupBox2.Controls.Add(Me.Label20)
        Me.GroupBox2.Controls.Add(Me.cboPILE_Section_Type)
        Me.GroupBox2.Controls.Add(Me.Label19)
        Me.GroupBox2.ForeColor = System.Drawing.Color.White
        Me.GroupBox2.Location = New System.Drawing.Point(11, 9)
        Me.GroupBox2.Margin = New System.Windows.Forms.Padding(4)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Padding = New System.Windows.Forms.Padding(4)
        Me.GroupBox2.Size = New System.Drawing.Size(320, 106)
        Me.GroupBox2.TabIndex = 0
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Tiết diện cọc"
        '
        'txtPILE_Section_Size
        '
        Me.txtPILE_Section_Size.Location = New System.Drawing.Point(171, 65)
        Me.txtPILE_Section_Size.Margin = New System.Windows.Forms.Padding(4)
        Me.txtPILE_Section_Size.Name = "txtPILE_Section_Size"
        Me.txtPILE_Section_Size.Size = New System.Drawing.Size(131, 20)
        Me.txtPILE_Section_Size.TabIndex = 12
        Me.txtPILE_Section_Size.Text = "250"
        Me.txtPILE_Section_Size.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label20
        '
        Me.Label20.AutoSize = True
        Me.Label20.Location = New System.Drawing.Point(20, 69)
        Me.Label20.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label20.Name = "Label20"
        Me.Label20.Size = New System.Drawing.Size(94, 13)
        Me.Label20.TabIndex = 2
        Me.Label20.Text = "- Kích thước (mm):"
        '
        'cboPILE_Section_Type
        '
        Me.cboPILE_Section_Type.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboPILE_Section_Type.FormattingEnabled = True
        Me.cboPILE_Section_Type.Location = New System.Drawing.Point(171, 28)
        Me.cboPILE_Section_Type.Margin = New System.Windows.Forms.Padding(4)
        Me.cboPILE_Section_Type.Name = "cboPILE_Section_Type"
        Me.cboPILE_Section_Type.Size = New System.Drawing.Size(131, 21)
        Me.cboPILE_Section_Type.TabIndex = 1
        '
        'Label19
        '
        Me.Label19.AutoSize = True
        Me.Label19.Location = New System.Drawing.Point(20, 32)
        Me.Label19.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label19.Name = "Label19"
        Me.Label19.Size = New System.Drawing.Size(76, 13)
        Me.Label19.TabIndex = 0
        Me.Label19.Text = "- Loại tiết diện:"
        '
        'Button13
        '
        Me.Button13.BackColor = System.Drawing.Color.FromArgb(CType(CType(33, Byte), Integer), CType(CType(40, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.Button13.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Button13.ForeColor = System.Drawing.Color.White
        Me.Button13.Image = My.Resources.Resources.Autocad35
        Me.Button13.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.Button13.Location = New System.Drawing.Point(369, 225)
        Me.Button13.Margin = New System.Windows.Forms.Padding(4)
        Me.Button13.Name = "Button13"
        Me.Button13.Size = New System.Drawing.Size(111, 41)
        Me.Button13.TabIndex = 60
        Me.Button13.Text = "Nhập từ CAD"
        Me.Button13.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.Button13.UseVisualStyleBackColor = False
        '
        'TabPage1
        '
        Me.TabPage1.BackColor = System.Drawing.Color.FromArgb(CType(CType(59, Byte), Integer), CType(CType(68, Byte), Integer), CType(CType(83, Byte), Integer))
        Me.TabPage1.Controls.Add(Me.Button16)
        Me.TabPage1.Controls.Add(Me.Button14)
        Me.TabPage1.Controls.Add(Me.Button3)
        Me.TabPage1.Controls.Add(Me.GroupBox12)
        Me.TabPage1.Controls.Add(Me.GroupBox11)
        Me.TabPage1.Controls.Add(Me.GroupBox4)
        Me.TabPage1.Controls.Add(Me.chkCOL_isNotSingle)
        Me.TabPage1.Controls.Add(Me.grpCOL_Fi2)
        Me.TabPage1.ForeColor = System.Drawing.Color.White
        Me.TabPage1.Location = New System.Drawing.Point(4, 22)
        Me.TabPage1.Margin = New System.Windows.Forms.Padding(4)
        Me.TabPage1.Name = "TabPage1"
        Me.TabPage1.Padding = New System.Windows.Forms.Padding(4)
        Me.TabPage1.Size = New System.Drawing.Size(516, 579)
        Me.TabPage1.TabIndex = 2
        Me.TabPage1.Text = "Thông tin cột"
        '
        'Button16
        '
        Me.Button16.BackColor = System.Drawing.Color.FromArgb(CType(CType(33, Byte), Integer), CType(CType(40, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.Button16.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Button16.ForeColor = System.Drawing.Color.White
        Me.Button16.Image = My.Resources.Resources.delete35
        Me.Button16.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.Button16.Location = New System.Drawing.Point(276, 342)
        Me.Button16.Margin = New System.Windows.Forms.Padding(4)
        Me.Button16.Name = "Button16"
        Me.Button16.Size = New System.Drawing.Size(108, 49)
        Me.Button16.TabIndex = 70
        Me.Button16.Text = "Xóa"
        Me.Button16.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.Button16.UseVisualStyleBackColor = False
        '
        'Button14
        '
        Me.Button14.BackColor = System.Drawing.Color.FromArgb(CType(CType(33, Byte), Integer), CType(CType(40, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.Button14.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Button14.ForeColor = System.Drawing.Color.White
        Me.Button14.Image = My.Resources.Resources.edit35
        Me.Button14.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.Button14.Location = New System.Drawing.Point(396, 286)
        Me.Button14.Margin = New System.Windows.Forms.Padding(4)
        Me.Button14.Name = "Button14"
        Me.Button14.Size = New System.Drawing.Size(108, 49)
        Me.Button14.TabIndex = 69
        Me.Button14.Text = "Sửa"
        Me.Button14.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.Button14.UseVisualStyleBackColor = False
        '
        'Button3
        '
        Me.Button3.BackColor = System.Drawing.Color.FromArgb(CType(CType(33, Byte), Integer), CType(CType(40, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.Button3.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Button3.ForeColor = System.Drawing.Color.White
        Me.Button3.Image = My.Resources.Resources.add35
        Me.Button3.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.Button3.Location = New System.Drawing.Point(276, 286)
        Me.Button3.Margin = New System.Windows.Forms.Padding(4)
        Me.Button3.Name = "Button3"
        Me.Button3.Size = New System.Drawing.Size(108, 49)
        Me.Button3.TabIndex = 68
        Me.Button3.Text = "Thêm"
        Me.Button3.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.Button3.UseVisualStyleBackColor = False
        '
        'GroupBox12
        '
        Me.GroupBox12.Controls.Add(Me.Button17)
        Me.GroupBox12.Controls.Add(Me.txtCOL_Cx)
        Me.GroupBox12.Controls.Add(Me.Label8)
        Me.GroupBox12.Controls.Add(Me.Label11)
        Me.GroupBox12.Controls.Add(Me.txtCOL_Cy)
        Me.GroupBox12.Controls.Add(Me.txtCOL_X)
        Me.GroupBox12.Controls.Add(Me.Label12)
        Me.GroupBox12.Controls.Add(Me.Label13)
        Me.GroupBox12.Controls.Add(Me.txtCOL_Y)
        Me.GroupBox12.ForeColor = System.Drawing.Color.White
        Me.GroupBox12.Location = New System.Drawing.Point(276, 7)
        Me.GroupBox12.Margin = New System.Windows.Forms.Padding(4)
        Me.GroupBox12.Name = "GroupBox12"
        Me.GroupBox12.Padding = New System.Windows.Forms.Padding(4)
        Me.GroupBox12.Size = New System.Drawing.Size(228, 166)
        Me.GroupBox12.TabIndex = 67
        Me.GroupBox12.TabStop = False
        Me.GroupBox12.Text = "Kích thước, tọa độ cột"
        '
        'Button17
        '
        Me.Button17.BackColor = System.Drawing.Color.FromArgb(CType(CType(33, Byte), Integer), CType(CType(40, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.Button17.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Button17.ForeColor = System.Drawing.Color.White
        Me.Button17.Image = My.Resources.Resources.Autocad20
        Me.Button17.ImageAlign = System.Drawing.ContentAlignment.TopCenter
        Me.Button17.Location = New System.Drawing.Point(175, 26)
        Me.Button17.Margin = New System.Windows.Forms.Padding(4)
        Me.Button17.Name = "Button17"
        Me.Button17.Size = New System.Drawing.Size(44, 59)
        Me.Button17.TabIndex = 71
        Me.Button17.Text = "..."
        Me.Button17.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.Button17.UseVisualStyleBackColor = False
        '
        'txtCOL_Cx
        '
        Me.txtCOL_Cx.Location = New System.Drawing.Point(113, 26)
        Me.txtCOL_Cx.Margin = New System.Windows.Forms.Padding(4)
        Me.txtCOL_Cx.Name = "txtCOL_Cx"
        Me.txtCOL_Cx.Size = New System.Drawing.Size(52, 20)
        Me.txtCOL_Cx.TabIndex = 17
        Me.txtCOL_Cx.Text = "300"
        Me.txtCOL_Cx.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(1, 27)
        Me.Label8.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(78, 13)
        Me.Label8.TabIndex = 16
        Me.Label8.Text = "- Cạnh Cx(mm):"
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.Location = New System.Drawing.Point(1, 62)
        Me.Label11.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(78, 13)
        Me.Label11.TabIndex = 18
        Me.Label11.Text = "- Cạnh Cy(mm):"
        '
        'txtCOL_Cy
        '
        Me.txtCOL_Cy.Location = New System.Drawing.Point(113, 59)
        Me.txtCOL_Cy.Margin = New System.Windows.Forms.Padding(4)
        Me.txtCOL_Cy.Name = "txtCOL_Cy"
        Me.txtCOL_Cy.Size = New System.Drawing.Size(52, 20)
        Me.txtCOL_Cy.TabIndex = 19
        Me.txtCOL_Cy.Text = "400"
        Me.txtCOL_Cy.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'txtCOL_X
        '
        Me.txtCOL_X.Location = New System.Drawing.Point(113, 92)
        Me.txtCOL_X.Margin = New System.Windows.Forms.Padding(4)
        Me.txtCOL_X.Name = "txtCOL_X"
        Me.txtCOL_X.Size = New System.Drawing.Size(52, 20)
        Me.txtCOL_X.TabIndex = 21
        Me.txtCOL_X.Text = "0"
        Me.txtCOL_X.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label12
        '
        Me.Label12.AutoSize = True
        Me.Label12.Location = New System.Drawing.Point(1, 94)
        Me.Label12.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(48, 13)
        Me.Label12.TabIndex = 20
        Me.Label12.Text = "- X (mm):"
        '
        'Label13
        '
        Me.Label13.AutoSize = True
        Me.Label13.Location = New System.Drawing.Point(1, 128)
        Me.Label13.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(48, 13)
        Me.Label13.TabIndex = 22
        Me.Label13.Text = "- Y (mm):"
        '
        'txtCOL_Y
        '
        Me.txtCOL_Y.Location = New System.Drawing.Point(113, 126)
        Me.txtCOL_Y.Margin = New System.Windows.Forms.Padding(4)
        Me.txtCOL_Y.Name = "txtCOL_Y"
        Me.txtCOL_Y.Size = New System.Drawing.Size(52, 20)
        Me.txtCOL_Y.TabIndex = 23
        Me.txtCOL_Y.Text = "0"
        Me.txtCOL_Y.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'GroupBox11
        '
        Me.GroupBox11.Controls.Add(Me.Label39)
        Me.GroupBox11.Controls.Add(Me.lstCOL_col)
        Me.GroupBox11.ForeColor = System.Drawing.SystemColors.ButtonFace
        Me.GroupBox11.Location = New System.Drawing.Point(5, 7)
        Me.GroupBox11.Margin = New System.Windows.Forms.Padding(4)
        Me.GroupBox11.Name = "GroupBox11"
        Me.GroupBox11.Padding = New System.Windows.Forms.Padding(4)
        Me.GroupBox11.Size = New System.Drawing.Size(263, 166)
        Me.GroupBox11.TabIndex = 66
        Me.GroupBox11.TabStop = False
        Me.GroupBox11.Text = "Danh sách tiết diện, tọa độ cột"
        '
        'Label39
        '
        Me.Label39.AutoSize = True
        Me.Label39.Location = New System.Drawing.Point(8, 23)
        Me.Label39.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label39.Name = "Label39"
        Me.Label39.Size = New System.Drawing.Size(157, 13)
        Me.Label39.TabIndex = 2
        Me.Label39.Text = "Cx(mm) | Cy(mm) | X(mm) | Y(mm)"
        '
        'lstCOL_col
        '
        Me.lstCOL_col.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.lstCOL_col.FormattingEnabled = True
        Me.lstCOL_col.Location = New System.Drawing.Point(12, 43)
        Me.lstCOL_col.Margin = New System.Windows.Forms.Padding(4)
        Me.lstCOL_col.Name = "lstCOL_col"
        Me.lstCOL_col.Size = New System.Drawing.Size(241, 108)
        Me.lstCOL_col.TabIndex = 0
        '
        'GroupBox4
        '
        Me.GroupBox4.Controls.Add(Me.txtCOL_A3)
        Me.GroupBox4.Controls.Add(Me.Label17)
        Me.GroupBox4.Controls.Add(Me.Label22)
        Me.GroupBox4.Controls.Add(Me.cboCOL_Fi1)
        Me.GroupBox4.Controls.Add(Me.Label21)
        Me.GroupBox4.Controls.Add(Me.cboCOL_Fi3)
        Me.GroupBox4.Controls.Add(Me.Label14)
        Me.GroupBox4.Controls.Add(Me.Label15)
        Me.GroupBox4.Controls.Add(Me.cboCOL_NCx)
        Me.GroupBox4.Controls.Add(Me.cboCOL_NCy)
        Me.GroupBox4.ForeColor = System.Drawing.Color.White
        Me.GroupBox4.Location = New System.Drawing.Point(4, 181)
        Me.GroupBox4.Margin = New System.Windows.Forms.Padding(4)
        Me.GroupBox4.Name = "GroupBox4"
        Me.GroupBox4.Padding = New System.Windows.Forms.Padding(4)
        Me.GroupBox4.Size = New System.Drawing.Size(264, 210)
        Me.GroupBox4.TabIndex = 29
        Me.GroupBox4.TabStop = False
        Me.GroupBox4.Text = "Bố trí thép cột"
        '
        'txtCOL_A3
        '
        Me.txtCOL_A3.Location = New System.Drawing.Point(180, 172)
        Me.txtCOL_A3.Margin = New System.Windows.Forms.Padding(4)
        Me.txtCOL_A3.Name = "txtCOL_A3"
        Me.txtCOL_A3.Size = New System.Drawing.Size(53, 20)
        Me.txtCOL_A3.TabIndex = 29
        Me.txtCOL_A3.Text = "200"
        Me.txtCOL_A3.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label17
        '
        Me.Label17.AutoSize = True
        Me.Label17.Location = New System.Drawing.Point(5, 102)
        Me.Label17.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label17.Name = "Label17"
        Me.Label17.Size = New System.Drawing.Size(118, 13)
        Me.Label17.TabIndex = 27
        Me.Label17.Text = "- Đường kính thép dọc:"
        '
        'Label22
        '
        Me.Label22.AutoSize = True
        Me.Label22.Location = New System.Drawing.Point(5, 174)
        Me.Label22.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label22.Name = "Label22"
        Me.Label22.Size = New System.Drawing.Size(115, 13)
        Me.Label22.TabIndex = 28
        Me.Label22.Text = "- Khoảng cách A (mm):"
        '
        'cboCOL_Fi1
        '
        Me.cboCOL_Fi1.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboCOL_Fi1.FormattingEnabled = True
        Me.cboCOL_Fi1.Items.AddRange(New Object() {"12", "14", "16", "18", "20", "22", "25", "28", "32"})
        Me.cboCOL_Fi1.Location = New System.Drawing.Point(180, 98)
        Me.cboCOL_Fi1.Margin = New System.Windows.Forms.Padding(4)
        Me.cboCOL_Fi1.Name = "cboCOL_Fi1"
        Me.cboCOL_Fi1.Size = New System.Drawing.Size(52, 21)
        Me.cboCOL_Fi1.TabIndex = 0
        '
        'Label21
        '
        Me.Label21.AutoSize = True
        Me.Label21.Location = New System.Drawing.Point(5, 138)
        Me.Label21.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label21.Name = "Label21"
        Me.Label21.Size = New System.Drawing.Size(115, 13)
        Me.Label21.TabIndex = 27
        Me.Label21.Text = "- Đường kính thép đai:"
        '
        'cboCOL_Fi3
        '
        Me.cboCOL_Fi3.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboCOL_Fi3.FormattingEnabled = True
        Me.cboCOL_Fi3.Items.AddRange(New Object() {"6", "8", "10", "12", "14", "16"})
        Me.cboCOL_Fi3.Location = New System.Drawing.Point(180, 135)
        Me.cboCOL_Fi3.Margin = New System.Windows.Forms.Padding(4)
        Me.cboCOL_Fi3.Name = "cboCOL_Fi3"
        Me.cboCOL_Fi3.Size = New System.Drawing.Size(52, 21)
        Me.cboCOL_Fi3.TabIndex = 0
        '
        'Label14
        '
        Me.Label14.AutoSize = True
        Me.Label14.Location = New System.Drawing.Point(5, 31)
        Me.Label14.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(97, 13)
        Me.Label14.TabIndex = 24
        Me.Label14.Text = "- Số lượng thép Cx:"
        '
        'Label15
        '
        Me.Label15.AutoSize = True
        Me.Label15.Location = New System.Drawing.Point(5, 66)
        Me.Label15.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New System.Drawing.Size(97, 13)
        Me.Label15.TabIndex = 26
        Me.Label15.Text = "- Số lượng thép Cy:"
        '
        'cboCOL_NCx
        '
        Me.cboCOL_NCx.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboCOL_NCx.FormattingEnabled = True
        Me.cboCOL_NCx.Items.AddRange(New Object() {"2", "3", "4", "5", "6", "7", "8", "9", "10", "11", "12", "13", "14", "15"})
        Me.cboCOL_NCx.Location = New System.Drawing.Point(180, 25)
        Me.cboCOL_NCx.Margin = New System.Windows.Forms.Padding(4)
        Me.cboCOL_NCx.Name = "cboCOL_NCx"
        Me.cboCOL_NCx.Size = New System.Drawing.Size(52, 21)
        Me.cboCOL_NCx.TabIndex = 32
        '
        'cboCOL_NCy
        '
        Me.cboCOL_NCy.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboCOL_NCy.FormattingEnabled = True
        Me.cboCOL_NCy.Items.AddRange(New Object() {"2", "3", "4", "5", "6", "7", "8", "9", "10", "11", "12", "13", "14", "15"})
        Me.cboCOL_NCy.Location = New System.Drawing.Point(180, 62)
        Me.cboCOL_NCy.Margin = New System.Windows.Forms.Padding(4)
        Me.cboCOL_NCy.Name = "cboCOL_NCy"
        Me.cboCOL_NCy.Size = New System.Drawing.Size(52, 21)
        Me.cboCOL_NCy.TabIndex = 33
        '
        'chkCOL_isNotSingle
        '
        Me.chkCOL_isNotSingle.AutoSize = True
        Me.chkCOL_isNotSingle.Location = New System.Drawing.Point(276, 181)
        Me.chkCOL_isNotSingle.Margin = New System.Windows.Forms.Padding(4)
        Me.chkCOL_isNotSingle.Name = "chkCOL_isNotSingle"
        Me.chkCOL_isNotSingle.Size = New System.Drawing.Size(91, 17)
        Me.chkCOL_isNotSingle.TabIndex = 28
        Me.chkCOL_isNotSingle.Text = "Nối thép so le"
        Me.chkCOL_isNotSingle.UseVisualStyleBackColor = True
        '
        'grpCOL_Fi2
        '
        Me.grpCOL_Fi2.Controls.Add(Me.Label18)
        Me.grpCOL_Fi2.Controls.Add(Me.cboCOL_Fi2)
        Me.grpCOL_Fi2.ForeColor = System.Drawing.Color.White
        Me.grpCOL_Fi2.Location = New System.Drawing.Point(276, 207)
        Me.grpCOL_Fi2.Margin = New System.Windows.Forms.Padding(4)
        Me.grpCOL_Fi2.Name = "grpCOL_Fi2"
        Me.grpCOL_Fi2.Padding = New System.Windows.Forms.Padding(4)
        Me.grpCOL_Fi2.Size = New System.Drawing.Size(228, 71)
        Me.grpCOL_Fi2.TabIndex = 30
        Me.grpCOL_Fi2.TabStop = False
        Me.grpCOL_Fi2.Text = "Thép dọc nhóm 2"
        Me.grpCOL_Fi2.Visible = False
        '
        'Label18
        '
        Me.Label18.AutoSize = True
        Me.Label18.Location = New System.Drawing.Point(11, 34)
        Me.Label18.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label18.Name = "Label18"
        Me.Label18.Size = New System.Drawing.Size(73, 13)
        Me.Label18.TabIndex = 27
        Me.Label18.Text = "- Đường kính:"
        '
        'cboCOL_Fi2
        '
        Me.cboCOL_Fi2.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboCOL_Fi2.FormattingEnabled = True
        Me.cboCOL_Fi2.Items.AddRange(New Object() {"12", "14", "16", "18", "20", "22", "25", "28", "32"})
        Me.cboCOL_Fi2.Location = New System.Drawing.Point(113, 30)
        Me.cboCOL_Fi2.Margin = New System.Windows.Forms.Padding(4)
        Me.cboCOL_Fi2.Name = "cboCOL_Fi2"
        Me.cboCOL_Fi2.Size = New System.Drawing.Size(52, 21)
        Me.cboCOL_Fi2.TabIndex = 0
        '
        'TabPage3
        '
        Me.TabPage3.BackColor = System.Drawing.Color.FromArgb(CType(CType(59, Byte), Integer), CType(CType(68, Byte), Integer), CType(CType(83, Byte), Integer))
        Me.TabPage3.Controls.Add(Me.grpBAR_Top)
        Me.TabPage3.Controls.Add(Me.grpBAR_Basement_Floor)
        Me.TabPage3.Controls.Add(Me.chkBAR_isHaveTypical)
        Me.TabPage3.Controls.Add(Me.chkBAR_isHaveTop)
        Me.TabPage3.Controls.Add(Me.chkBAR_isHaveMid)
        Me.TabPage3.Controls.Add(Me.grpBAR_Typical)
        Me.TabPage3.Controls.Add(Me.grpBAR_Mid)
        Me.TabPage3.Controls.Add(Me.chkBAR_isHaveBasementsFloor)
        Me.TabPage3.Controls.Add(Me.GroupBox5)
        Me.TabPage3.ForeColor = System.Drawing.Color.White
        Me.TabPage3.Location = New System.Drawing.Point(4, 22)
        Me.TabPage3.Margin = New System.Windows.Forms.Padding(4)
        Me.TabPage3.Name = "TabPage3"
        Me.TabPage3.Padding = New System.Windows.Forms.Padding(4)
        Me.TabPage3.Size = New System.Drawing.Size(516, 579)
        Me.TabPage3.TabIndex = 3
        Me.TabPage3.Text = "Thép đài"
        '
        'grpBAR_Top
        '
        Me.grpBAR_Top.Controls.Add(Me.Label7)
        Me.grpBAR_Top.Controls.Add(Me.Label27)
        Me.grpBAR_Top.Controls.Add(Me.Label28)
        Me.grpBAR_Top.Controls.Add(Me.Label29)
        Me.grpBAR_Top.Controls.Add(Me.txtBAR_Ayt)
        Me.grpBAR_Top.Controls.Add(Me.cboBAR_Fyt)
        Me.grpBAR_Top.Controls.Add(Me.txtBAR_Axt)
        Me.grpBAR_Top.Controls.Add(Me.cboBAR_Fxt)
        Me.grpBAR_Top.Location = New System.Drawing.Point(8, 229)
        Me.grpBAR_Top.Margin = New System.Windows.Forms.Padding(4)
        Me.grpBAR_Top.Name = "grpBAR_Top"
        Me.grpBAR_Top.Padding = New System.Windows.Forms.Padding(4)
        Me.grpBAR_Top.Size = New System.Drawing.Size(392, 106)
        Me.grpBAR_Top.TabIndex = 38
        Me.grpBAR_Top.TabStop = False
        Me.grpBAR_Top.Visible = False
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(209, 69)
        Me.Label7.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(71, 13)
        Me.Label7.TabIndex = 45
        Me.Label7.Text = "Khoảng rải A:"
        '
        'Label27
        '
        Me.Label27.AutoSize = True
        Me.Label27.Location = New System.Drawing.Point(4, 69)
        Me.Label27.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label27.Name = "Label27"
        Me.Label27.Size = New System.Drawing.Size(90, 13)
        Me.Label27.TabIndex = 44
        Me.Label27.Text = "- Thép phương Y:"
        '
        'Label28
        '
        Me.Label28.AutoSize = True
        Me.Label28.Location = New System.Drawing.Point(209, 30)
        Me.Label28.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label28.Name = "Label28"
        Me.Label28.Size = New System.Drawing.Size(71, 13)
        Me.Label28.TabIndex = 43
        Me.Label28.Text = "Khoảng rải A:"
        '
        'Label29
        '
        Me.Label29.AutoSize = True
        Me.Label29.Location = New System.Drawing.Point(4, 30)
        Me.Label29.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label29.Name = "Label29"
        Me.Label29.Size = New System.Drawing.Size(90, 13)
        Me.Label29.TabIndex = 42
        Me.Label29.Text = "- Thép phương X:"
        '
        'txtBAR_Ayt
        '
        Me.txtBAR_Ayt.Location = New System.Drawing.Point(312, 63)
        Me.txtBAR_Ayt.Margin = New System.Windows.Forms.Padding(4)
        Me.txtBAR_Ayt.Name = "txtBAR_Ayt"
        Me.txtBAR_Ayt.Size = New System.Drawing.Size(65, 20)
        Me.txtBAR_Ayt.TabIndex = 41
        Me.txtBAR_Ayt.Text = "150"
        Me.txtBAR_Ayt.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'cboBAR_Fyt
        '
        Me.cboBAR_Fyt.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboBAR_Fyt.FormattingEnabled = True
        Me.cboBAR_Fyt.Items.AddRange(New Object() {"10", "12", "14", "16", "18", "20", "22", "25", "28", "32"})
        Me.cboBAR_Fyt.Location = New System.Drawing.Point(137, 63)
        Me.cboBAR_Fyt.Margin = New System.Windows.Forms.Padding(4)
        Me.cboBAR_Fyt.Name = "cboBAR_Fyt"
        Me.cboBAR_Fyt.Size = New System.Drawing.Size(65, 21)
        Me.cboBAR_Fyt.TabIndex = 39
        '
        'txtBAR_Axt
        '
        Me.txtBAR_Axt.Location = New System.Drawing.Point(312, 28)
        Me.txtBAR_Axt.Margin = New System.Windows.Forms.Padding(4)
        Me.txtBAR_Axt.Name = "txtBAR_Axt"
        Me.txtBAR_Axt.Size = New System.Drawing.Size(65, 20)
        Me.txtBAR_Axt.TabIndex = 37
        Me.txtBAR_Axt.Text = "150"
        Me.txtBAR_Axt.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'cboBAR_Fxt
        '
        Me.cboBAR_Fxt.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboBAR_Fxt.FormattingEnabled = True
        Me.cboBAR_Fxt.Items.AddRange(New Object() {"10", "12", "14", "16", "18", "20", "22", "25", "28", "32"})
        Me.cboBAR_Fxt.Location = New System.Drawing.Point(137, 28)
        Me.cboBAR_Fxt.Margin = New System.Windows.Forms.Padding(4)
        Me.cboBAR_Fxt.Name = "cboBAR_Fxt"
        Me.cboBAR_Fxt.Size = New System.Drawing.Size(65, 21)
        Me.cboBAR_Fxt.TabIndex = 35
        '
        'grpBAR_Basement_Floor
        '
        Me.grpBAR_Basement_Floor.Controls.Add(Me.Label40)
        Me.grpBAR_Basement_Floor.Controls.Add(Me.txtBAR_Basement_Floor_Thick)
        Me.grpBAR_Basement_Floor.ForeColor = System.Drawing.Color.White
        Me.grpBAR_Basement_Floor.Location = New System.Drawing.Point(8, 146)
        Me.grpBAR_Basement_Floor.Margin = New System.Windows.Forms.Padding(4)
        Me.grpBAR_Basement_Floor.Name = "grpBAR_Basement_Floor"
        Me.grpBAR_Basement_Floor.Padding = New System.Windows.Forms.Padding(4)
        Me.grpBAR_Basement_Floor.Size = New System.Drawing.Size(392, 59)
        Me.grpBAR_Basement_Floor.TabIndex = 45
        Me.grpBAR_Basement_Floor.TabStop = False
        Me.grpBAR_Basement_Floor.Text = "Chiều dày sàn hầm"
        Me.grpBAR_Basement_Floor.Visible = False
        '
        'Label40
        '
        Me.Label40.AutoSize = True
        Me.Label40.Location = New System.Drawing.Point(4, 30)
        Me.Label40.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label40.Name = "Label40"
        Me.Label40.Size = New System.Drawing.Size(85, 13)
        Me.Label40.TabIndex = 43
        Me.Label40.Text = "- Chiều dày(mm):"
        '
        'txtBAR_Basement_Floor_Thick
        '
        Me.txtBAR_Basement_Floor_Thick.Location = New System.Drawing.Point(137, 26)
        Me.txtBAR_Basement_Floor_Thick.Margin = New System.Windows.Forms.Padding(4)
        Me.txtBAR_Basement_Floor_Thick.Name = "txtBAR_Basement_Floor_Thick"
        Me.txtBAR_Basement_Floor_Thick.Size = New System.Drawing.Size(67, 20)
        Me.txtBAR_Basement_Floor_Thick.TabIndex = 38
        Me.txtBAR_Basement_Floor_Thick.Text = "200"
        Me.txtBAR_Basement_Floor_Thick.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'chkBAR_isHaveTypical
        '
        Me.chkBAR_isHaveTypical.AutoSize = True
        Me.chkBAR_isHaveTypical.Location = New System.Drawing.Point(7, 423)
        Me.chkBAR_isHaveTypical.Margin = New System.Windows.Forms.Padding(4)
        Me.chkBAR_isHaveTypical.Name = "chkBAR_isHaveTypical"
        Me.chkBAR_isHaveTypical.Size = New System.Drawing.Size(90, 17)
        Me.chkBAR_isHaveTypical.TabIndex = 41
        Me.chkBAR_isHaveTypical.Text = "Thép cấu tạo"
        Me.chkBAR_isHaveTypical.UseVisualStyleBackColor = True
        '
        'chkBAR_isHaveTop
        '
        Me.chkBAR_isHaveTop.AutoSize = True
        Me.chkBAR_isHaveTop.Location = New System.Drawing.Point(7, 213)
        Me.chkBAR_isHaveTop.Margin = New System.Windows.Forms.Padding(4)
        Me.chkBAR_isHaveTop.Name = "chkBAR_isHaveTop"
        Me.chkBAR_isHaveTop.Size = New System.Drawing.Size(114, 17)
        Me.chkBAR_isHaveTop.TabIndex = 37
        Me.chkBAR_isHaveTop.Text = "Bố trí thép lớp trên"
        Me.chkBAR_isHaveTop.UseVisualStyleBackColor = True
        '
        'chkBAR_isHaveMid
        '
        Me.chkBAR_isHaveMid.AutoSize = True
        Me.chkBAR_isHaveMid.Location = New System.Drawing.Point(7, 338)
        Me.chkBAR_isHaveMid.Margin = New System.Windows.Forms.Padding(4)
        Me.chkBAR_isHaveMid.Name = "chkBAR_isHaveMid"
        Me.chkBAR_isHaveMid.Size = New System.Drawing.Size(99, 17)
        Me.chkBAR_isHaveMid.TabIndex = 39
        Me.chkBAR_isHaveMid.Text = "Thép bên hông"
        Me.chkBAR_isHaveMid.UseVisualStyleBackColor = True
        '
        'grpBAR_Typical
        '
        Me.grpBAR_Typical.Controls.Add(Me.Label31)
        Me.grpBAR_Typical.Controls.Add(Me.Label32)
        Me.grpBAR_Typical.Controls.Add(Me.txtBAR_At)
        Me.grpBAR_Typical.Controls.Add(Me.cboBAR_Ft)
        Me.grpBAR_Typical.Location = New System.Drawing.Point(8, 443)
        Me.grpBAR_Typical.Margin = New System.Windows.Forms.Padding(4)
        Me.grpBAR_Typical.Name = "grpBAR_Typical"
        Me.grpBAR_Typical.Padding = New System.Windows.Forms.Padding(4)
        Me.grpBAR_Typical.Size = New System.Drawing.Size(392, 59)
        Me.grpBAR_Typical.TabIndex = 42
        Me.grpBAR_Typical.TabStop = False
        Me.grpBAR_Typical.Visible = False
        '
        'Label31
        '
        Me.Label31.AutoSize = True
        Me.Label31.Location = New System.Drawing.Point(209, 23)
        Me.Label31.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label31.Name = "Label31"
        Me.Label31.Size = New System.Drawing.Size(71, 13)
        Me.Label31.TabIndex = 49
        Me.Label31.Text = "Khoảng rải A:"
        '
        'Label32
        '
        Me.Label32.AutoSize = True
        Me.Label32.Location = New System.Drawing.Point(4, 23)
        Me.Label32.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label32.Name = "Label32"
        Me.Label32.Size = New System.Drawing.Size(73, 13)
        Me.Label32.TabIndex = 48
        Me.Label32.Text = "- Đường kính:"
        '
        'txtBAR_At
        '
        Me.txtBAR_At.Location = New System.Drawing.Point(312, 21)
        Me.txtBAR_At.Margin = New System.Windows.Forms.Padding(4)
        Me.txtBAR_At.Name = "txtBAR_At"
        Me.txtBAR_At.Size = New System.Drawing.Size(65, 20)
        Me.txtBAR_At.TabIndex = 37
        Me.txtBAR_At.Text = "150"
        Me.txtBAR_At.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'cboBAR_Ft
        '
        Me.cboBAR_Ft.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboBAR_Ft.FormattingEnabled = True
        Me.cboBAR_Ft.Items.AddRange(New Object() {"10", "12", "14", "16", "18", "20", "22", "25", "28", "32"})
        Me.cboBAR_Ft.Location = New System.Drawing.Point(135, 20)
        Me.cboBAR_Ft.Margin = New System.Windows.Forms.Padding(4)
        Me.cboBAR_Ft.Name = "cboBAR_Ft"
        Me.cboBAR_Ft.Size = New System.Drawing.Size(65, 21)
        Me.cboBAR_Ft.TabIndex = 35
        '
        'grpBAR_Mid
        '
        Me.grpBAR_Mid.Controls.Add(Me.Label30)
        Me.grpBAR_Mid.Controls.Add(Me.Label33)
        Me.grpBAR_Mid.Controls.Add(Me.txtBAR_Am)
        Me.grpBAR_Mid.Controls.Add(Me.cboBAR_Fm)
        Me.grpBAR_Mid.Location = New System.Drawing.Point(8, 359)
        Me.grpBAR_Mid.Margin = New System.Windows.Forms.Padding(4)
        Me.grpBAR_Mid.Name = "grpBAR_Mid"
        Me.grpBAR_Mid.Padding = New System.Windows.Forms.Padding(4)
        Me.grpBAR_Mid.Size = New System.Drawing.Size(392, 59)
        Me.grpBAR_Mid.TabIndex = 40
        Me.grpBAR_Mid.TabStop = False
        Me.grpBAR_Mid.Visible = False
        '
        'Label30
        '
        Me.Label30.AutoSize = True
        Me.Label30.Location = New System.Drawing.Point(209, 25)
        Me.Label30.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label30.Name = "Label30"
        Me.Label30.Size = New System.Drawing.Size(71, 13)
        Me.Label30.TabIndex = 47
        Me.Label30.Text = "Khoảng rải A:"
        '
        'Label33
        '
        Me.Label33.AutoSize = True
        Me.Label33.Location = New System.Drawing.Point(4, 25)
        Me.Label33.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label33.Name = "Label33"
        Me.Label33.Size = New System.Drawing.Size(73, 13)
        Me.Label33.TabIndex = 46
        Me.Label33.Text = "- Đường kính:"
        '
        'txtBAR_Am
        '
        Me.txtBAR_Am.Location = New System.Drawing.Point(312, 22)
        Me.txtBAR_Am.Margin = New System.Windows.Forms.Padding(4)
        Me.txtBAR_Am.Name = "txtBAR_Am"
        Me.txtBAR_Am.Size = New System.Drawing.Size(65, 20)
        Me.txtBAR_Am.TabIndex = 37
        Me.txtBAR_Am.Text = "300"
        Me.txtBAR_Am.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'cboBAR_Fm
        '
        Me.cboBAR_Fm.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboBAR_Fm.FormattingEnabled = True
        Me.cboBAR_Fm.Items.AddRange(New Object() {"10", "12", "14", "16", "18", "20", "22", "25", "28", "32"})
        Me.cboBAR_Fm.Location = New System.Drawing.Point(135, 18)
        Me.cboBAR_Fm.Margin = New System.Windows.Forms.Padding(4)
        Me.cboBAR_Fm.Name = "cboBAR_Fm"
        Me.cboBAR_Fm.Size = New System.Drawing.Size(65, 21)
        Me.cboBAR_Fm.TabIndex = 35
        '
        'chkBAR_isHaveBasementsFloor
        '
        Me.chkBAR_isHaveBasementsFloor.AutoSize = True
        Me.chkBAR_isHaveBasementsFloor.Location = New System.Drawing.Point(7, 123)
        Me.chkBAR_isHaveBasementsFloor.Margin = New System.Windows.Forms.Padding(4)
        Me.chkBAR_isHaveBasementsFloor.Name = "chkBAR_isHaveBasementsFloor"
        Me.chkBAR_isHaveBasementsFloor.Size = New System.Drawing.Size(106, 17)
        Me.chkBAR_isHaveBasementsFloor.TabIndex = 44
        Me.chkBAR_isHaveBasementsFloor.Text = "Có sàn tầng hầm"
        Me.chkBAR_isHaveBasementsFloor.UseVisualStyleBackColor = True
        '
        'GroupBox5
        '
        Me.GroupBox5.Controls.Add(Me.txtBar_Chieu_Dai_Be_Moc_Thep_Lop_Duoi)
        Me.GroupBox5.Controls.Add(Me.Label34)
        Me.GroupBox5.Controls.Add(Me.txtBAR_Ayb)
        Me.GroupBox5.Controls.Add(Me.Label25)
        Me.GroupBox5.Controls.Add(Me.cboBAR_Fyb)
        Me.GroupBox5.Controls.Add(Me.Label26)
        Me.GroupBox5.Controls.Add(Me.txtBAR_Axb)
        Me.GroupBox5.Controls.Add(Me.Label24)
        Me.GroupBox5.Controls.Add(Me.cboBAR_Fxb)
        Me.GroupBox5.Controls.Add(Me.Label23)
        Me.GroupBox5.ForeColor = System.Drawing.Color.White
        Me.GroupBox5.Location = New System.Drawing.Point(8, 4)
        Me.GroupBox5.Margin = New System.Windows.Forms.Padding(4)
        Me.GroupBox5.Name = "GroupBox5"
        Me.GroupBox5.Padding = New System.Windows.Forms.Padding(4)
        Me.GroupBox5.Size = New System.Drawing.Size(392, 113)
        Me.GroupBox5.TabIndex = 36
        Me.GroupBox5.TabStop = False
        Me.GroupBox5.Text = "Thép lớp dưới"
        '
        'txtBar_Chieu_Dai_Be_Moc_Thep_Lop_Duoi
        '
        Me.txtBar_Chieu_Dai_Be_Moc_Thep_Lop_Duoi.Location = New System.Drawing.Point(137, 82)
        Me.txtBar_Chieu_Dai_Be_Moc_Thep_Lop_Duoi.Margin = New System.Windows.Forms.Padding(4)
        Me.txtBar_Chieu_Dai_Be_Moc_Thep_Lop_Duoi.Name = "txtBar_Chieu_Dai_Be_Moc_Thep_Lop_Duoi"
        Me.txtBar_Chieu_Dai_Be_Moc_Thep_Lop_Duoi.Size = New System.Drawing.Size(65, 20)
        Me.txtBar_Chieu_Dai_Be_Moc_Thep_Lop_Duoi.TabIndex = 38
        Me.txtBar_Chieu_Dai_Be_Moc_Thep_Lop_Duoi.Text = "150"
        Me.txtBar_Chieu_Dai_Be_Moc_Thep_Lop_Duoi.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label34
        '
        Me.Label34.AutoSize = True
        Me.Label34.Location = New System.Drawing.Point(4, 87)
        Me.Label34.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label34.Name = "Label34"
        Me.Label34.Size = New System.Drawing.Size(98, 13)
        Me.Label34.TabIndex = 42
        Me.Label34.Text = "- Chiều dài bẻ móc:"
        '
        'txtBAR_Ayb
        '
        Me.txtBAR_Ayb.Location = New System.Drawing.Point(312, 49)
        Me.txtBAR_Ayb.Margin = New System.Windows.Forms.Padding(4)
        Me.txtBAR_Ayb.Name = "txtBAR_Ayb"
        Me.txtBAR_Ayb.Size = New System.Drawing.Size(65, 20)
        Me.txtBAR_Ayb.TabIndex = 41
        Me.txtBAR_Ayb.Text = "150"
        Me.txtBAR_Ayb.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label25
        '
        Me.Label25.AutoSize = True
        Me.Label25.Location = New System.Drawing.Point(209, 53)
        Me.Label25.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label25.Name = "Label25"
        Me.Label25.Size = New System.Drawing.Size(71, 13)
        Me.Label25.TabIndex = 40
        Me.Label25.Text = "Khoảng rải A:"
        '
        'cboBAR_Fyb
        '
        Me.cboBAR_Fyb.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboBAR_Fyb.FormattingEnabled = True
        Me.cboBAR_Fyb.Items.AddRange(New Object() {"10", "12", "14", "16", "18", "20", "22", "25", "28", "32"})
        Me.cboBAR_Fyb.Location = New System.Drawing.Point(137, 49)
        Me.cboBAR_Fyb.Margin = New System.Windows.Forms.Padding(4)
        Me.cboBAR_Fyb.Name = "cboBAR_Fyb"
        Me.cboBAR_Fyb.Size = New System.Drawing.Size(65, 21)
        Me.cboBAR_Fyb.TabIndex = 39
        '
        'Label26
        '
        Me.Label26.AutoSize = True
        Me.Label26.Location = New System.Drawing.Point(4, 53)
        Me.Label26.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label26.Name = "Label26"
        Me.Label26.Size = New System.Drawing.Size(90, 13)
        Me.Label26.TabIndex = 38
        Me.Label26.Text = "- Thép phương Y:"
        '
        'txtBAR_Axb
        '
        Me.txtBAR_Axb.Location = New System.Drawing.Point(312, 17)
        Me.txtBAR_Axb.Margin = New System.Windows.Forms.Padding(4)
        Me.txtBAR_Axb.Name = "txtBAR_Axb"
        Me.txtBAR_Axb.Size = New System.Drawing.Size(65, 20)
        Me.txtBAR_Axb.TabIndex = 37
        Me.txtBAR_Axb.Text = "150"
        Me.txtBAR_Axb.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label24
        '
        Me.Label24.AutoSize = True
        Me.Label24.Location = New System.Drawing.Point(209, 21)
        Me.Label24.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label24.Name = "Label24"
        Me.Label24.Size = New System.Drawing.Size(71, 13)
        Me.Label24.TabIndex = 36
        Me.Label24.Text = "Khoảng rải A:"
        '
        'cboBAR_Fxb
        '
        Me.cboBAR_Fxb.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboBAR_Fxb.FormattingEnabled = True
        Me.cboBAR_Fxb.Items.AddRange(New Object() {"10", "12", "14", "16", "18", "20", "22", "25", "28", "32"})
        Me.cboBAR_Fxb.Location = New System.Drawing.Point(137, 16)
        Me.cboBAR_Fxb.Margin = New System.Windows.Forms.Padding(4)
        Me.cboBAR_Fxb.Name = "cboBAR_Fxb"
        Me.cboBAR_Fxb.Size = New System.Drawing.Size(65, 21)
        Me.cboBAR_Fxb.TabIndex = 35
        '
        'Label23
        '
        Me.Label23.AutoSize = True
        Me.Label23.Location = New System.Drawing.Point(4, 21)
        Me.Label23.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label23.Name = "Label23"
        Me.Label23.Size = New System.Drawing.Size(90, 13)
        Me.Label23.TabIndex = 34
        Me.Label23.Text = "- Thép phương X:"
        '
        'TabPage4
        '
        Me.TabPage4.BackColor = System.Drawing.Color.FromArgb(CType(CType(59, Byte), Integer), CType(CType(68, Byte), Integer), CType(CType(83, Byte), Integer))
        Me.TabPage4.Controls.Add(Me.cThepDaiShop)
        Me.TabPage4.Controls.Add(Me.tHtextMB)
        Me.TabPage4.Controls.Add(Me.Label45)
        Me.TabPage4.Controls.Add(Me.GroupBox10)
        Me.TabPage4.Controls.Add(Me.GroupBox9)
        Me.TabPage4.Controls.Add(Me.GroupBox8)
        Me.TabPage4.ForeColor = System.Drawing.Color.White
        Me.TabPage4.Location = New System.Drawing.Point(4, 22)
        Me.TabPage4.Margin = New System.Windows.Forms.Padding(4)
        Me.TabPage4.Name = "TabPage4"
        Me.TabPage4.Padding = New System.Windows.Forms.Padding(4)
        Me.TabPage4.Size = New System.Drawing.Size(516, 579)
        Me.TabPage4.TabIndex = 4
        Me.TabPage4.Text = "Cài đặt"
        '
        'tHtextMB
        '
        Me.tHtextMB.Location = New System.Drawing.Point(219, 304)
        Me.tHtextMB.Margin = New System.Windows.Forms.Padding(4)
        Me.tHtextMB.Name = "tHtextMB"
        Me.tHtextMB.Size = New System.Drawing.Size(80, 20)
        Me.tHtextMB.TabIndex = 10
        Me.tHtextMB.Text = "100"
        Me.tHtextMB.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label45
        '
        Me.Label45.AutoSize = True
        Me.Label45.Location = New System.Drawing.Point(23, 307)
        Me.Label45.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label45.Name = "Label45"
        Me.Label45.Size = New System.Drawing.Size(174, 13)
        Me.Label45.TabIndex = 9
        Me.Label45.Text = "Chiều Cao Text mặt bằng đài móng"
        '
        'GroupBox10
        '
        Me.GroupBox10.Controls.Add(Me.radGEI_Phuong_Chinh_Y)
        Me.GroupBox10.Controls.Add(Me.radGEI_Phuong_Chinh_X)
        Me.GroupBox10.ForeColor = System.Drawing.Color.White
        Me.GroupBox10.Location = New System.Drawing.Point(12, 4)
        Me.GroupBox10.Margin = New System.Windows.Forms.Padding(4)
        Me.GroupBox10.Name = "GroupBox10"
        Me.GroupBox10.Padding = New System.Windows.Forms.Padding(4)
        Me.GroupBox10.Size = New System.Drawing.Size(392, 59)
        Me.GroupBox10.TabIndex = 8
        Me.GroupBox10.TabStop = False
        Me.GroupBox10.Text = "Phương chính cốt thép"
        '
        'radGEI_Phuong_Chinh_Y
        '
        Me.radGEI_Phuong_Chinh_Y.AutoSize = True
        Me.radGEI_Phuong_Chinh_Y.Location = New System.Drawing.Point(207, 26)
        Me.radGEI_Phuong_Chinh_Y.Margin = New System.Windows.Forms.Padding(4)
        Me.radGEI_Phuong_Chinh_Y.Name = "radGEI_Phuong_Chinh_Y"
        Me.radGEI_Phuong_Chinh_Y.Size = New System.Drawing.Size(72, 17)
        Me.radGEI_Phuong_Chinh_Y.TabIndex = 1
        Me.radGEI_Phuong_Chinh_Y.Text = "Phương Y"
        Me.radGEI_Phuong_Chinh_Y.UseVisualStyleBackColor = True
        '
        'radGEI_Phuong_Chinh_X
        '
        Me.radGEI_Phuong_Chinh_X.AutoSize = True
        Me.radGEI_Phuong_Chinh_X.Checked = True
        Me.radGEI_Phuong_Chinh_X.Location = New System.Drawing.Point(27, 26)
        Me.radGEI_Phuong_Chinh_X.Margin = New System.Windows.Forms.Padding(4)
        Me.radGEI_Phuong_Chinh_X.Name = "radGEI_Phuong_Chinh_X"
        Me.radGEI_Phuong_Chinh_X.Size = New System.Drawing.Size(72, 17)
        Me.radGEI_Phuong_Chinh_X.TabIndex = 0
        Me.radGEI_Phuong_Chinh_X.TabStop = True
        Me.radGEI_Phuong_Chinh_X.Text = "Phương X"
        Me.radGEI_Phuong_Chinh_X.UseVisualStyleBackColor = True
        '
        'GroupBox9
        '
        Me.GroupBox9.Controls.Add(Me.txtGEI_ht)
        Me.GroupBox9.Controls.Add(Me.Label37)
        Me.GroupBox9.Controls.Add(Me.txtGEI_Lap_Lenght)
        Me.GroupBox9.Controls.Add(Me.Label36)
        Me.GroupBox9.Controls.Add(Me.radGEI_is_lap_at_mid)
        Me.GroupBox9.Controls.Add(Me.radGEI_is_lap_at_bottom)
        Me.GroupBox9.ForeColor = System.Drawing.Color.White
        Me.GroupBox9.Location = New System.Drawing.Point(12, 140)
        Me.GroupBox9.Margin = New System.Windows.Forms.Padding(4)
        Me.GroupBox9.Name = "GroupBox9"
        Me.GroupBox9.Padding = New System.Windows.Forms.Padding(4)
        Me.GroupBox9.Size = New System.Drawing.Size(392, 142)
        Me.GroupBox9.TabIndex = 7
        Me.GroupBox9.TabStop = False
        Me.GroupBox9.Text = "Vị trí nối thép cột"
        '
        'txtGEI_ht
        '
        Me.txtGEI_ht.Location = New System.Drawing.Point(207, 101)
        Me.txtGEI_ht.Margin = New System.Windows.Forms.Padding(4)
        Me.txtGEI_ht.Name = "txtGEI_ht"
        Me.txtGEI_ht.Size = New System.Drawing.Size(80, 20)
        Me.txtGEI_ht.TabIndex = 9
        Me.txtGEI_ht.Text = "3600"
        Me.txtGEI_ht.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.txtGEI_ht.Visible = False
        '
        'Label37
        '
        Me.Label37.AutoSize = True
        Me.Label37.Location = New System.Drawing.Point(27, 105)
        Me.Label37.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label37.Name = "Label37"
        Me.Label37.Size = New System.Drawing.Size(104, 13)
        Me.Label37.TabIndex = 8
        Me.Label37.Text = "Chiều cao tầng (mm)"
        '
        'txtGEI_Lap_Lenght
        '
        Me.txtGEI_Lap_Lenght.Location = New System.Drawing.Point(207, 66)
        Me.txtGEI_Lap_Lenght.Margin = New System.Windows.Forms.Padding(4)
        Me.txtGEI_Lap_Lenght.Name = "txtGEI_Lap_Lenght"
        Me.txtGEI_Lap_Lenght.Size = New System.Drawing.Size(80, 20)
        Me.txtGEI_Lap_Lenght.TabIndex = 7
        Me.txtGEI_Lap_Lenght.Text = "30"
        Me.txtGEI_Lap_Lenght.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label36
        '
        Me.Label36.AutoSize = True
        Me.Label36.Location = New System.Drawing.Point(27, 70)
        Me.Label36.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label36.Name = "Label36"
        Me.Label36.Size = New System.Drawing.Size(96, 13)
        Me.Label36.TabIndex = 0
        Me.Label36.Text = "Chiều dài đoạn nối"
        '
        'radGEI_is_lap_at_mid
        '
        Me.radGEI_is_lap_at_mid.AutoSize = True
        Me.radGEI_is_lap_at_mid.Location = New System.Drawing.Point(207, 28)
        Me.radGEI_is_lap_at_mid.Margin = New System.Windows.Forms.Padding(4)
        Me.radGEI_is_lap_at_mid.Name = "radGEI_is_lap_at_mid"
        Me.radGEI_is_lap_at_mid.Size = New System.Drawing.Size(88, 17)
        Me.radGEI_is_lap_at_mid.TabIndex = 1
        Me.radGEI_is_lap_at_mid.Text = "Nối giữa tầng"
        Me.radGEI_is_lap_at_mid.UseVisualStyleBackColor = True
        '
        'radGEI_is_lap_at_bottom
        '
        Me.radGEI_is_lap_at_bottom.AutoSize = True
        Me.radGEI_is_lap_at_bottom.Checked = True
        Me.radGEI_is_lap_at_bottom.Location = New System.Drawing.Point(27, 28)
        Me.radGEI_is_lap_at_bottom.Margin = New System.Windows.Forms.Padding(4)
        Me.radGEI_is_lap_at_bottom.Name = "radGEI_is_lap_at_bottom"
        Me.radGEI_is_lap_at_bottom.Size = New System.Drawing.Size(104, 17)
        Me.radGEI_is_lap_at_bottom.TabIndex = 0
        Me.radGEI_is_lap_at_bottom.TabStop = True
        Me.radGEI_is_lap_at_bottom.Text = "Nối tại mặt móng"
        Me.radGEI_is_lap_at_bottom.UseVisualStyleBackColor = True
        '
        'GroupBox8
        '
        Me.GroupBox8.Controls.Add(Me.radGEI_isYSection)
        Me.GroupBox8.Controls.Add(Me.radGEI_isXSection)
        Me.GroupBox8.ForeColor = System.Drawing.Color.White
        Me.GroupBox8.Location = New System.Drawing.Point(12, 70)
        Me.GroupBox8.Margin = New System.Windows.Forms.Padding(4)
        Me.GroupBox8.Name = "GroupBox8"
        Me.GroupBox8.Padding = New System.Windows.Forms.Padding(4)
        Me.GroupBox8.Size = New System.Drawing.Size(392, 59)
        Me.GroupBox8.TabIndex = 4
        Me.GroupBox8.TabStop = False
        Me.GroupBox8.Text = "Chọn phương vẽ mặt cắt"
        '
        'radGEI_isYSection
        '
        Me.radGEI_isYSection.AutoSize = True
        Me.radGEI_isYSection.Location = New System.Drawing.Point(207, 26)
        Me.radGEI_isYSection.Margin = New System.Windows.Forms.Padding(4)
        Me.radGEI_isYSection.Name = "radGEI_isYSection"
        Me.radGEI_isYSection.Size = New System.Drawing.Size(72, 17)
        Me.radGEI_isYSection.TabIndex = 1
        Me.radGEI_isYSection.Text = "Phương Y"
        Me.radGEI_isYSection.UseVisualStyleBackColor = True
        '
        'radGEI_isXSection
        '
        Me.radGEI_isXSection.AutoSize = True
        Me.radGEI_isXSection.Checked = True
        Me.radGEI_isXSection.Location = New System.Drawing.Point(27, 26)
        Me.radGEI_isXSection.Margin = New System.Windows.Forms.Padding(4)
        Me.radGEI_isXSection.Name = "radGEI_isXSection"
        Me.radGEI_isXSection.Size = New System.Drawing.Size(72, 17)
        Me.radGEI_isXSection.TabIndex = 0
        Me.radGEI_isXSection.TabStop = True
        Me.radGEI_isXSection.Text = "Phương X"
        Me.radGEI_isXSection.UseVisualStyleBackColor = True
        '
        'TabPage5
        '
        Me.TabPage5.Controls.Add(Me.LinkLabel1)
        Me.TabPage5.Controls.Add(Me.Label44)
        Me.TabPage5.Controls.Add(Me.bTKL_cad)
        Me.TabPage5.Location = New System.Drawing.Point(4, 22)
        Me.TabPage5.Name = "TabPage5"
        Me.TabPage5.Size = New System.Drawing.Size(516, 579)
        Me.TabPage5.TabIndex = 5
        Me.TabPage5.Text = "Khối lượng"
        '
        'LinkLabel1
        '
        Me.LinkLabel1.AutoSize = True
        Me.LinkLabel1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Italic, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LinkLabel1.Location = New System.Drawing.Point(126, 196)
        Me.LinkLabel1.Name = "LinkLabel1"
        Me.LinkLabel1.Size = New System.Drawing.Size(256, 13)
        Me.LinkLabel1.TabIndex = 242
        Me.LinkLabel1.TabStop = True
        Me.LinkLabel1.Text = "Xem video hướng dẫn xuất khối lượng theo cách mới"
        '
        'Label44
        '
        Me.Label44.AutoSize = True
        Me.Label44.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label44.ForeColor = System.Drawing.Color.Black
        Me.Label44.Location = New System.Drawing.Point(92, 163)
        Me.Label44.Name = "Label44"
        Me.Label44.Size = New System.Drawing.Size(323, 16)
        Me.Label44.TabIndex = 241
        Me.Label44.Text = "Click vào nút dưới để chuyển sang form lấy khối lượng"
        '
        'bTKL_cad
        '
        Me.bTKL_cad.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.bTKL_cad.Cursor = System.Windows.Forms.Cursors.Hand
        Me.bTKL_cad.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.bTKL_cad.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.bTKL_cad.ForeColor = System.Drawing.Color.Black
        Me.bTKL_cad.Image = My.Resources.Resources.MMU_201_CE6E016x16
        Me.bTKL_cad.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.bTKL_cad.Location = New System.Drawing.Point(183, 232)
        Me.bTKL_cad.Name = "bTKL_cad"
        Me.bTKL_cad.Size = New System.Drawing.Size(115, 40)
        Me.bTKL_cad.TabIndex = 240
        Me.bTKL_cad.Text = "        Lấy khối lượng từ bản vẽ"
        Me.bTKL_cad.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.bTKL_cad.UseVisualStyleBackColor = False
        '
        'butPile_Clear
        '
        Me.butPile_Clear.Location = New System.Drawing.Point(718, 426)
        Me.butPile_Clear.Margin = New System.Windows.Forms.Padding(4)
        Me.butPile_Clear.Name = "butPile_Clear"
        Me.butPile_Clear.Size = New System.Drawing.Size(97, 60)
        Me.butPile_Clear.TabIndex = 14
        Me.butPile_Clear.Text = "Xóa hết"
        Me.butPile_Clear.UseVisualStyleBackColor = True
        '
        'butGEO_Select_Beam_Right
        '
        Me.butGEO_Select_Beam_Right.Location = New System.Drawing.Point(552, 336)
        Me.butGEO_Select_Beam_Right.Margin = New System.Windows.Forms.Padding(4)
        Me.butGEO_Select_Beam_Right.Name = "butGEO_Select_Beam_Right"
        Me.butGEO_Select_Beam_Right.Size = New System.Drawing.Size(60, 27)
        Me.butGEO_Select_Beam_Right.TabIndex = 27
        Me.butGEO_Select_Beam_Right.Text = "..."
        Me.butGEO_Select_Beam_Right.UseVisualStyleBackColor = True
        '
        'butGEO_Select_Lx1_Ly1
        '
        Me.butGEO_Select_Lx1_Ly1.Location = New System.Drawing.Point(551, 67)
        Me.butGEO_Select_Lx1_Ly1.Margin = New System.Windows.Forms.Padding(4)
        Me.butGEO_Select_Lx1_Ly1.Name = "butGEO_Select_Lx1_Ly1"
        Me.butGEO_Select_Lx1_Ly1.Size = New System.Drawing.Size(60, 31)
        Me.butGEO_Select_Lx1_Ly1.TabIndex = 15
        Me.butGEO_Select_Lx1_Ly1.Text = "..."
        Me.butGEO_Select_Lx1_Ly1.UseVisualStyleBackColor = True
        '
        'butGEO_Select_Lx_Ly
        '
        Me.butGEO_Select_Lx_Ly.Location = New System.Drawing.Point(551, 104)
        Me.butGEO_Select_Lx_Ly.Margin = New System.Windows.Forms.Padding(4)
        Me.butGEO_Select_Lx_Ly.Name = "butGEO_Select_Lx_Ly"
        Me.butGEO_Select_Lx_Ly.Size = New System.Drawing.Size(60, 102)
        Me.butGEO_Select_Lx_Ly.TabIndex = 14
        Me.butGEO_Select_Lx_Ly.Text = "..."
        Me.butGEO_Select_Lx_Ly.UseVisualStyleBackColor = True
        '
        'butGEO_Select_Beam_Up
        '
        Me.butGEO_Select_Beam_Up.Location = New System.Drawing.Point(551, 214)
        Me.butGEO_Select_Beam_Up.Margin = New System.Windows.Forms.Padding(4)
        Me.butGEO_Select_Beam_Up.Name = "butGEO_Select_Beam_Up"
        Me.butGEO_Select_Beam_Up.Size = New System.Drawing.Size(61, 27)
        Me.butGEO_Select_Beam_Up.TabIndex = 24
        Me.butGEO_Select_Beam_Up.Text = "..."
        Me.butGEO_Select_Beam_Up.UseVisualStyleBackColor = True
        '
        'butGEO_Select_Beam_Down
        '
        Me.butGEO_Select_Beam_Down.Location = New System.Drawing.Point(551, 258)
        Me.butGEO_Select_Beam_Down.Margin = New System.Windows.Forms.Padding(4)
        Me.butGEO_Select_Beam_Down.Name = "butGEO_Select_Beam_Down"
        Me.butGEO_Select_Beam_Down.Size = New System.Drawing.Size(61, 27)
        Me.butGEO_Select_Beam_Down.TabIndex = 26
        Me.butGEO_Select_Beam_Down.Text = "..."
        Me.butGEO_Select_Beam_Down.UseVisualStyleBackColor = True
        '
        'butGEO_Select_Beam_Left
        '
        Me.butGEO_Select_Beam_Left.Location = New System.Drawing.Point(551, 301)
        Me.butGEO_Select_Beam_Left.Margin = New System.Windows.Forms.Padding(4)
        Me.butGEO_Select_Beam_Left.Name = "butGEO_Select_Beam_Left"
        Me.butGEO_Select_Beam_Left.Size = New System.Drawing.Size(61, 27)
        Me.butGEO_Select_Beam_Left.TabIndex = 25
        Me.butGEO_Select_Beam_Left.Text = "..."
        Me.butGEO_Select_Beam_Left.UseVisualStyleBackColor = True
        '
        'Button10
        '
        Me.Button10.BackColor = System.Drawing.Color.FromArgb(CType(CType(33, Byte), Integer), CType(CType(40, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.Button10.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Button10.ForeColor = System.Drawing.Color.White
        Me.Button10.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.Button10.Location = New System.Drawing.Point(32, 27)
        Me.Button10.Margin = New System.Windows.Forms.Padding(4)
        Me.Button10.Name = "Button10"
        Me.Button10.Size = New System.Drawing.Size(112, 49)
        Me.Button10.TabIndex = 64
        Me.Button10.Text = " "
        Me.Button10.UseVisualStyleBackColor = False
        '
        'Button19
        '
        Me.Button19.BackColor = System.Drawing.Color.FromArgb(CType(CType(33, Byte), Integer), CType(CType(40, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.Button19.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Button19.ForeColor = System.Drawing.Color.White
        Me.Button19.Location = New System.Drawing.Point(32, 93)
        Me.Button19.Margin = New System.Windows.Forms.Padding(4)
        Me.Button19.Name = "Button19"
        Me.Button19.Size = New System.Drawing.Size(112, 49)
        Me.Button19.TabIndex = 71
        Me.Button19.Text = " "
        Me.Button19.UseVisualStyleBackColor = False
        '
        'Button9
        '
        Me.Button9.BackColor = System.Drawing.Color.FromArgb(CType(CType(33, Byte), Integer), CType(CType(40, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.Button9.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Button9.ForeColor = System.Drawing.Color.White
        Me.Button9.Image = My.Resources.Resources.save
        Me.Button9.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.Button9.Location = New System.Drawing.Point(152, 90)
        Me.Button9.Margin = New System.Windows.Forms.Padding(4)
        Me.Button9.Name = "Button9"
        Me.Button9.Size = New System.Drawing.Size(112, 49)
        Me.Button9.TabIndex = 63
        Me.Button9.Text = "Save"
        Me.Button9.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.Button9.UseVisualStyleBackColor = False
        '
        'Button8
        '
        Me.Button8.BackColor = System.Drawing.Color.FromArgb(CType(CType(33, Byte), Integer), CType(CType(40, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.Button8.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Button8.ForeColor = System.Drawing.Color.White
        Me.Button8.Image = My.Resources.Resources.Open
        Me.Button8.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.Button8.Location = New System.Drawing.Point(152, 24)
        Me.Button8.Margin = New System.Windows.Forms.Padding(4)
        Me.Button8.Name = "Button8"
        Me.Button8.Size = New System.Drawing.Size(112, 49)
        Me.Button8.TabIndex = 62
        Me.Button8.Text = "Open"
        Me.Button8.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.Button8.UseVisualStyleBackColor = False
        '
        'picModel
        '
        Me.picModel.BackColor = System.Drawing.Color.FromArgb(CType(CType(33, Byte), Integer), CType(CType(40, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.picModel.Cursor = System.Windows.Forms.Cursors.Cross
        Me.picModel.Location = New System.Drawing.Point(537, 40)
        Me.picModel.Margin = New System.Windows.Forms.Padding(4)
        Me.picModel.Name = "picModel"
        Me.picModel.Size = New System.Drawing.Size(587, 537)
        Me.picModel.TabIndex = 11
        Me.picModel.TabStop = False
        '
        'Button15
        '
        Me.Button15.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Button15.ForeColor = System.Drawing.Color.White
        Me.Button15.Image = My.Resources.Resources.delete35
        Me.Button15.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.Button15.Location = New System.Drawing.Point(551, 426)
        Me.Button15.Margin = New System.Windows.Forms.Padding(4)
        Me.Button15.Name = "Button15"
        Me.Button15.Size = New System.Drawing.Size(91, 49)
        Me.Button15.TabIndex = 62
        Me.Button15.Text = "Xóa"
        Me.Button15.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.Button15.UseVisualStyleBackColor = True
        '
        'GroupBox6
        '
        Me.GroupBox6.Controls.Add(Me.Button8)
        Me.GroupBox6.Controls.Add(Me.Button9)
        Me.GroupBox6.Controls.Add(Me.Button19)
        Me.GroupBox6.Controls.Add(Me.Button10)
        Me.GroupBox6.ForeColor = System.Drawing.Color.White
        Me.GroupBox6.Location = New System.Drawing.Point(1064, 492)
        Me.GroupBox6.Name = "GroupBox6"
        Me.GroupBox6.Size = New System.Drawing.Size(39, 25)
        Me.GroupBox6.TabIndex = 95
        Me.GroupBox6.TabStop = False
        '
        'ToolStrip1
        '
        Me.ToolStrip1.ImageScalingSize = New System.Drawing.Size(30, 30)
        Me.ToolStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ts_New, Me.ToolStripSeparator9, Me.ts_Open, Me.ToolStripSeparator1, Me.ts_Save, Me.ToolStripSeparator2, Me.tsb_zalo, Me.ToolStripSeparator4, Me.tsb_facebook, Me.ToolStripSeparator6, Me.tsb_youtube, Me.ToolStripSeparator3, Me.tsb_web, Me.ToolStripSeparator8, Me.tsb_cad, Me.ToolStripSeparator7, Me.tsb_link_video})
        Me.ToolStrip1.Location = New System.Drawing.Point(0, 0)
        Me.ToolStrip1.Name = "ToolStrip1"
        Me.ToolStrip1.Size = New System.Drawing.Size(1131, 33)
        Me.ToolStrip1.TabIndex = 196
        Me.ToolStrip1.Text = "ToolStrip1"
        '
        'ts_New
        '
        Me.ts_New.Image = CType(resources.GetObject("ts_New.Image"), System.Drawing.Image)
        Me.ts_New.Name = "ts_New"
        Me.ts_New.Size = New System.Drawing.Size(81, 30)
        Me.ts_New.Text = "Tạo mới"
        '
        'ToolStripSeparator9
        '
        Me.ToolStripSeparator9.Name = "ToolStripSeparator9"
        Me.ToolStripSeparator9.Size = New System.Drawing.Size(6, 33)
        '
        'ts_Open
        '
        Me.ts_Open.Image = CType(resources.GetObject("ts_Open.Image"), System.Drawing.Image)
        Me.ts_Open.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.ts_Open.Name = "ts_Open"
        Me.ts_Open.Size = New System.Drawing.Size(61, 30)
        Me.ts_Open.Text = "Open"
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(6, 33)
        '
        'ts_Save
        '
        Me.ts_Save.Image = CType(resources.GetObject("ts_Save.Image"), System.Drawing.Image)
        Me.ts_Save.Name = "ts_Save"
        Me.ts_Save.Size = New System.Drawing.Size(61, 30)
        Me.ts_Save.Text = "Save"
        '
        'ToolStripSeparator2
        '
        Me.ToolStripSeparator2.Name = "ToolStripSeparator2"
        Me.ToolStripSeparator2.Size = New System.Drawing.Size(6, 33)
        '
        'tsb_zalo
        '
        Me.tsb_zalo.Image = CType(resources.GetObject("tsb_zalo.Image"), System.Drawing.Image)
        Me.tsb_zalo.Name = "tsb_zalo"
        Me.tsb_zalo.Size = New System.Drawing.Size(60, 30)
        Me.tsb_zalo.Text = "Zalo"
        '
        'ToolStripSeparator4
        '
        Me.ToolStripSeparator4.Name = "ToolStripSeparator4"
        Me.ToolStripSeparator4.Size = New System.Drawing.Size(6, 33)
        '
        'tsb_facebook
        '
        Me.tsb_facebook.Image = CType(resources.GetObject("tsb_facebook.Image"), System.Drawing.Image)
        Me.tsb_facebook.Name = "tsb_facebook"
        Me.tsb_facebook.Size = New System.Drawing.Size(88, 30)
        Me.tsb_facebook.Text = "Facebook"
        '
        'ToolStripSeparator6
        '
        Me.ToolStripSeparator6.Name = "ToolStripSeparator6"
        Me.ToolStripSeparator6.Size = New System.Drawing.Size(6, 33)
        '
        'tsb_youtube
        '
        Me.tsb_youtube.Image = CType(resources.GetObject("tsb_youtube.Image"), System.Drawing.Image)
        Me.tsb_youtube.Name = "tsb_youtube"
        Me.tsb_youtube.Size = New System.Drawing.Size(114, 30)
        Me.tsb_youtube.Text = "Video Youtube"
        '
        'ToolStripSeparator3
        '
        Me.ToolStripSeparator3.Name = "ToolStripSeparator3"
        Me.ToolStripSeparator3.Size = New System.Drawing.Size(6, 33)
        '
        'tsb_web
        '
        Me.tsb_web.Image = CType(resources.GetObject("tsb_web.Image"), System.Drawing.Image)
        Me.tsb_web.Name = "tsb_web"
        Me.tsb_web.Size = New System.Drawing.Size(98, 30)
        Me.tsb_web.Text = "Web vallaVan"
        '
        'ToolStripSeparator8
        '
        Me.ToolStripSeparator8.Name = "ToolStripSeparator8"
        Me.ToolStripSeparator8.Size = New System.Drawing.Size(6, 33)
        '
        'tsb_cad
        '
        Me.tsb_cad.Image = CType(resources.GetObject("tsb_cad.Image"), System.Drawing.Image)
        Me.tsb_cad.Name = "tsb_cad"
        Me.tsb_cad.Size = New System.Drawing.Size(87, 30)
        Me.tsb_cad.Text = "AutoCAD"
        '
        'ToolStripSeparator7
        '
        Me.ToolStripSeparator7.Name = "ToolStripSeparator7"
        Me.ToolStripSeparator7.Size = New System.Drawing.Size(6, 33)
        '
        'tsb_link_video
        '
        Me.tsb_link_video.Font = New System.Drawing.Font("Segoe UI Semibold", 12.0!, CType((System.Drawing.FontStyle.Bold Or System.Drawing.FontStyle.Italic), System.Drawing.FontStyle), System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tsb_link_video.ForeColor = System.Drawing.Color.Blue
        Me.tsb_link_video.Image = CType(resources.GetObject("tsb_link_video.Image"), System.Drawing.Image)
        Me.tsb_link_video.Name = "tsb_link_video"
        Me.tsb_link_video.Size = New System.Drawing.Size(214, 30)
        Me.tsb_link_video.Text = "Link video hướng dẫn  ..."
        '
        'btn_ve_nhieu_mong
        '
        Me.btn_ve_nhieu_mong.BackColor = System.Drawing.Color.FromArgb(CType(CType(33, Byte), Integer), CType(CType(40, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.btn_ve_nhieu_mong.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btn_ve_nhieu_mong.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btn_ve_nhieu_mong.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btn_ve_nhieu_mong.ForeColor = System.Drawing.Color.Yellow
        Me.btn_ve_nhieu_mong.Location = New System.Drawing.Point(731, 581)
        Me.btn_ve_nhieu_mong.Name = "btn_ve_nhieu_mong"
        Me.btn_ve_nhieu_mong.Size = New System.Drawing.Size(84, 59)
        Me.btn_ve_nhieu_mong.TabIndex = 200
        Me.btn_ve_nhieu_mong.Text = "Vẽ nhiều móng trên MB"
        Me.btn_ve_nhieu_mong.UseVisualStyleBackColor = False
        '
        'btn_XuatMatCat
        '
        Me.btn_XuatMatCat.BackColor = System.Drawing.Color.FromArgb(CType(CType(33, Byte), Integer), CType(CType(40, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.btn_XuatMatCat.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btn_XuatMatCat.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btn_XuatMatCat.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btn_XuatMatCat.ForeColor = System.Drawing.Color.Lime
        Me.btn_XuatMatCat.Image = My.Resources.Resources.dwg
        Me.btn_XuatMatCat.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btn_XuatMatCat.Location = New System.Drawing.Point(1040, 582)
        Me.btn_XuatMatCat.Name = "btn_XuatMatCat"
        Me.btn_XuatMatCat.Size = New System.Drawing.Size(84, 59)
        Me.btn_XuatMatCat.TabIndex = 198
        Me.btn_XuatMatCat.Text = "Vẽ mặt cắt 1 móng"
        Me.btn_XuatMatCat.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.btn_XuatMatCat.UseVisualStyleBackColor = False
        '
        'btn_vemong
        '
        Me.btn_vemong.BackColor = System.Drawing.Color.FromArgb(CType(CType(33, Byte), Integer), CType(CType(40, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.btn_vemong.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btn_vemong.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btn_vemong.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btn_vemong.ForeColor = System.Drawing.Color.Yellow
        Me.btn_vemong.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btn_vemong.Location = New System.Drawing.Point(834, 582)
        Me.btn_vemong.Name = "btn_vemong"
        Me.btn_vemong.Size = New System.Drawing.Size(84, 59)
        Me.btn_vemong.TabIndex = 197
        Me.btn_vemong.Text = "Vẽ mặt bằng 1 móng"
        Me.btn_vemong.UseVisualStyleBackColor = False
        '
        'Ve_mc_nhieu_mong
        '
        Me.Ve_mc_nhieu_mong.BackColor = System.Drawing.Color.FromArgb(CType(CType(33, Byte), Integer), CType(CType(40, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.Ve_mc_nhieu_mong.Cursor = System.Windows.Forms.Cursors.Hand
        Me.Ve_mc_nhieu_mong.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Ve_mc_nhieu_mong.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Ve_mc_nhieu_mong.ForeColor = System.Drawing.Color.Lime
        Me.Ve_mc_nhieu_mong.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.Ve_mc_nhieu_mong.Location = New System.Drawing.Point(937, 582)
        Me.Ve_mc_nhieu_mong.Name = "Ve_mc_nhieu_mong"
        Me.Ve_mc_nhieu_mong.Size = New System.Drawing.Size(84, 59)
        Me.Ve_mc_nhieu_mong.TabIndex = 201
        Me.Ve_mc_nhieu_mong.Text = "Vẽ mặt cắt nhiều móng"
        Me.Ve_mc_nhieu_mong.UseVisualStyleBackColor = False
        '
        'btn_del
        '
        Me.btn_del.BackColor = System.Drawing.Color.FromArgb(CType(CType(33, Byte), Integer), CType(CType(40, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.btn_del.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btn_del.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btn_del.ForeColor = System.Drawing.Color.White
        Me.btn_del.Location = New System.Drawing.Point(576, 613)
        Me.btn_del.Name = "btn_del"
        Me.btn_del.Size = New System.Drawing.Size(50, 25)
        Me.btn_del.TabIndex = 206
        Me.btn_del.Text = "Del"
        Me.btn_del.UseVisualStyleBackColor = False
        '
        'btn_3D
        '
        Me.btn_3D.BackColor = System.Drawing.Color.FromArgb(CType(CType(33, Byte), Integer), CType(CType(40, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.btn_3D.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btn_3D.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btn_3D.ForeColor = System.Drawing.Color.White
        Me.btn_3D.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btn_3D.Location = New System.Drawing.Point(576, 581)
        Me.btn_3D.Name = "btn_3D"
        Me.btn_3D.Size = New System.Drawing.Size(50, 25)
        Me.btn_3D.TabIndex = 203
        Me.btn_3D.Text = "3D"
        Me.btn_3D.UseVisualStyleBackColor = False
        '
        'btn_top
        '
        Me.btn_top.BackColor = System.Drawing.Color.FromArgb(CType(CType(33, Byte), Integer), CType(CType(40, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.btn_top.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btn_top.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btn_top.ForeColor = System.Drawing.Color.White
        Me.btn_top.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btn_top.Location = New System.Drawing.Point(633, 613)
        Me.btn_top.Name = "btn_top"
        Me.btn_top.Size = New System.Drawing.Size(50, 25)
        Me.btn_top.TabIndex = 205
        Me.btn_top.Text = "Top"
        Me.btn_top.UseVisualStyleBackColor = False
        '
        'btn_view
        '
        Me.btn_view.BackColor = System.Drawing.Color.FromArgb(CType(CType(33, Byte), Integer), CType(CType(40, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.btn_view.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btn_view.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btn_view.ForeColor = System.Drawing.Color.White
        Me.btn_view.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btn_view.Location = New System.Drawing.Point(633, 581)
        Me.btn_view.Name = "btn_view"
        Me.btn_view.Size = New System.Drawing.Size(50, 25)
        Me.btn_view.TabIndex = 204
        Me.btn_view.Text = "View"
        Me.btn_view.UseVisualStyleBackColor = False
        '
        'cThepDaiShop
        '
        Me.cThepDaiShop.AutoSize = True
        Me.cThepDaiShop.ForeColor = System.Drawing.Color.Yellow
        Me.cThepDaiShop.Location = New System.Drawing.Point(26, 350)
        Me.cThepDaiShop.Name = "cThepDaiShop"
        Me.cThepDaiShop.Size = New System.Drawing.Size(187, 17)
        Me.cThepDaiShop.TabIndex = 12
        Me.cThepDaiShop.Text = "Bố trí thép đài kiểu Shop Drawing"
        Me.cThepDaiShop.UseVisualStyleBackColor = True
        '
        'frmMainPFD
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.AutoSize = True
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(59, Byte), Integer), CType(CType(68, Byte), Integer), CType(CType(83, Byte), Integer))
        Me.ClientSize = New System.Drawing.Size(1131, 646)
        Me.Controls.Add(Me.btn_del)
        Me.Controls.Add(Me.btn_3D)
        Me.Controls.Add(Me.btn_top)
        Me.Controls.Add(Me.btn_view)
        Me.Controls.Add(Me.Ve_mc_nhieu_mong)
        Me.Controls.Add(Me.btn_ve_nhieu_mong)
        Me.Controls.Add(Me.btn_XuatMatCat)
        Me.Controls.Add(Me.btn_vemong)
        Me.Controls.Add(Me.ToolStrip1)
        Me.Controls.Add(Me.TabControl1)
        Me.Controls.Add(Me.picModel)
        Me.Controls.Add(Me.butGEO_Select_Beam_Right)
        Me.Controls.Add(Me.butGEO_Select_Beam_Left)
        Me.Controls.Add(Me.butGEO_Select_Beam_Down)
        Me.Controls.Add(Me.butGEO_Select_Beam_Up)
        Me.Controls.Add(Me.butGEO_Select_Lx1_Ly1)
        Me.Controls.Add(Me.butGEO_Select_Lx_Ly)
        Me.Controls.Add(Me.butPile_Clear)
        Me.Controls.Add(Me.Button15)
        Me.Controls.Add(Me.GroupBox6)
        Me.Margin = New System.Windows.Forms.Padding(4)
        Me.Name = "frmMainPFD"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "vallaVan-Thiết kế móng cọc | www.pile-design.example"
        Me.TabControl1.ResumeLayout(False)
        Me.tapGEO.ResumeLayout(False)
        Me.tapGEO.PerformLayout()
        Me.grpGEO_Beam_Right.ResumeLayout(False)
        Me.grpGEO_Beam_Right.PerformLayout()
        Me.grpGEO_Lx1_Ly1.ResumeLayout(False)
        Me.grpGEO_Lx1_Ly1.PerformLayout()
        Me.GroupBox7.ResumeLayout(False)
        Me.GroupBox7.PerformLayout()
        Me.grpGEO_Beam_Up.ResumeLayout(False)
        Me.grpGEO_Beam_Up.PerformLayout()
        Me.grpGEO_Beam_Down.ResumeLayout(False)
        Me.grpGEO_Beam_Down.PerformLayout()
        Me.grpGEO_Beam_Left.ResumeLayout(False)
        Me.grpGEO_Beam_Left.PerformLayout()
        Me.grpGEO_Shape_Type.ResumeLayout(False)
        Me.grpGEO_Shape_Type.PerformLayout()
        CType(Me.picGEO_Shape_Type_4, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.picGEO_Shape_Type_3, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.picGEO_Shape_Type_2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.picGEO_Shape_Type_1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.TabPage2.ResumeLayout(False)
        Me.GroupBox3.ResumeLayout(False)
        CType(Me.dataPILE_Pile, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.TabPage1.ResumeLayout(False)
        Me.TabPage1.PerformLayout()
        Me.GroupBox12.ResumeLayout(False)
        Me.GroupBox12.PerformLayout()
        Me.GroupBox11.ResumeLayout(False)
        Me.GroupBox11.PerformLayout()
        Me.GroupBox4.ResumeLayout(False)
        Me.GroupBox4.PerformLayout()
        Me.grpCOL_Fi2.ResumeLayout(False)
        Me.grpCOL_Fi2.PerformLayout()
        Me.TabPage3.ResumeLayout(False)
        Me.TabPage3.PerformLayout()
        Me.grpBAR_Top.ResumeLayout(False)
        Me.grpBAR_Top.PerformLayout()
        Me.grpBAR_Basement_Floor.ResumeLayout(False)
        Me.grpBAR_Basement_Floor.PerformLayout()
        Me.grpBAR_Typical.ResumeLayout(False)
        Me.grpBAR_Typical.PerformLayout()
        Me.grpBAR_Mid.ResumeLayout(False)
        Me.grpBAR_Mid.PerformLayout()
        Me.GroupBox5.ResumeLayout(False)
        Me.GroupBox5.PerformLayout()
        Me.TabPage4.ResumeLayout(False)
        Me.TabPage4.PerformLayout()
        Me.GroupBox10.ResumeLayout(False)
        Me.GroupBox10.PerformLayout()
        Me.GroupBox9.ResumeLayout(False)
        Me.GroupBox9.PerformLayout()
        Me.GroupBox8.ResumeLayout(False)
        Me.GroupBox8.PerformLayout()
        Me.TabPage5.ResumeLayout(False)
        Me.TabPage5.PerformLayout()
        CType(Me.picModel, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox6.ResumeLayout(False)
        Me.ToolStrip1.ResumeLayout(False)
        Me.ToolStrip1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
End Class
