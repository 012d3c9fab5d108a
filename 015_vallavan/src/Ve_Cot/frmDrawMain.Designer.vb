Namespace Ve_Cot
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class frmDrawMain
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()>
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
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmDrawMain))
        Me.grpTiLeVe = New System.Windows.Forms.GroupBox()
        Me.txtTiLeVeMatDung = New System.Windows.Forms.TextBox()
        Me.grpViTriNoiThep = New System.Windows.Forms.GroupBox()
        Me.radVTNT_Chan_Cot = New System.Windows.Forms.RadioButton()
        Me.radVTNT_Giua_Cot = New System.Windows.Forms.RadioButton()
        Me.grpKieuTheHien = New System.Windows.Forms.GroupBox()
        Me.radKTH_Nha_Dan = New System.Windows.Forms.RadioButton()
        Me.radKTH_Thong_Thuong = New System.Windows.Forms.RadioButton()
        Me.grpPageSize = New System.Windows.Forms.GroupBox()
        Me.cboPageSize = New System.Windows.Forms.ComboBox()
        Me.butPageSize_Setup = New System.Windows.Forms.Button()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.btnSetting = New System.Windows.Forms.Button()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.cbNoiThepSole = New System.Windows.Forms.CheckBox()
        Me.txtKhoangNoiThep = New System.Windows.Forms.TextBox()
        Me.btn_Ve = New System.Windows.Forms.Button()
        Me.Button1 = New System.Windows.Forms.Button()
        Me.LinkLabel111 = New System.Windows.Forms.LinkLabel()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.LabelChanCot = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.aDauCot = New System.Windows.Forms.TextBox()
        Me.aChanCot = New System.Windows.Forms.TextBox()
        Me.aGiuaCot = New System.Windows.Forms.TextBox()
        Me.aBoSung = New System.Windows.Forms.TextBox()
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.rCotGiua = New System.Windows.Forms.RadioButton()
        Me.rCotBien = New System.Windows.Forms.RadioButton()
        Me.GroupBox4 = New System.Windows.Forms.GroupBox()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.L2MoiNoi = New System.Windows.Forms.TextBox()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.ttyle = New System.Windows.Forms.TextBox()
        Me.grpTiLeVe.SuspendLayout()
        Me.grpViTriNoiThep.SuspendLayout()
        Me.grpKieuTheHien.SuspendLayout()
        Me.grpPageSize.SuspendLayout()
        Me.Panel1.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.TableLayoutPanel1.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        Me.GroupBox4.SuspendLayout()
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
        Me.txtTiLeVeMatDung.Location = New System.Drawing.Point(16, 24)
        Me.txtTiLeVeMatDung.Name = "txtTiLeVeMatDung"
        Me.txtTiLeVeMatDung.Size = New System.Drawing.Size(214, 20)
        Me.txtTiLeVeMatDung.TabIndex = 0
        Me.txtTiLeVeMatDung.Text = "50"
        Me.txtTiLeVeMatDung.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'grpViTriNoiThep
        '
        Me.grpViTriNoiThep.Controls.Add(Me.radVTNT_Chan_Cot)
        Me.grpViTriNoiThep.Controls.Add(Me.radVTNT_Giua_Cot)
        Me.grpViTriNoiThep.ForeColor = System.Drawing.Color.White
        Me.grpViTriNoiThep.Location = New System.Drawing.Point(19, 44)
        Me.grpViTriNoiThep.Name = "grpViTriNoiThep"
        Me.grpViTriNoiThep.Size = New System.Drawing.Size(154, 82)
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
        Me.grpKieuTheHien.Controls.Add(Me.radKTH_Thong_Thuong)
        Me.grpKieuTheHien.ForeColor = System.Drawing.Color.White
        Me.grpKieuTheHien.Location = New System.Drawing.Point(795, 163)
        Me.grpKieuTheHien.Name = "grpKieuTheHien"
        Me.grpKieuTheHien.Size = New System.Drawing.Size(111, 82)
        Me.grpKieuTheHien.TabIndex = 12
        Me.grpKieuTheHien.TabStop = False
        Me.grpKieuTheHien.Text = "Thể hiện bản vẽ"
        Me.grpKieuTheHien.Visible = False
        '
        'radKTH_Nha_Dan
        '
        Me.radKTH_Nha_Dan.AutoSize = True
        Me.radKTH_Nha_Dan.Location = New System.Drawing.Point(10, 30)
        Me.radKTH_Nha_Dan.Name = "radKTH_Nha_Dan"
        Me.radKTH_Nha_Dan.Size = New System.Drawing.Size(86, 17)
        Me.radKTH_Nha_Dan.TabIndex = 1
        Me.radKTH_Nha_Dan.Text = "Phương án 1"
        Me.radKTH_Nha_Dan.UseVisualStyleBackColor = True
        '
        'radKTH_Thong_Thuong
        '
        Me.radKTH_Thong_Thuong.AutoSize = True
        Me.radKTH_Thong_Thuong.Checked = True
        Me.radKTH_Thong_Thuong.Location = New System.Drawing.Point(10, 56)
        Me.radKTH_Thong_Thuong.Name = "radKTH_Thong_Thuong"
        Me.radKTH_Thong_Thuong.Size = New System.Drawing.Size(86, 17)
        Me.radKTH_Thong_Thuong.TabIndex = 0
        Me.radKTH_Thong_Thuong.TabStop = True
        Me.radKTH_Thong_Thuong.Text = "Phương án 2"
        Me.radKTH_Thong_Thuong.UseVisualStyleBackColor = True
        '
        'grpPageSize
        '
        Me.grpPageSize.Controls.Add(Me.cboPageSize)
        Me.grpPageSize.ForeColor = System.Drawing.Color.White
        Me.grpPageSize.Location = New System.Drawing.Point(545, 242)
        Me.grpPageSize.Name = "grpPageSize"
        Me.grpPageSize.Size = New System.Drawing.Size(244, 63)
        Me.grpPageSize.TabIndex = 9
        Me.grpPageSize.TabStop = False
        Me.grpPageSize.Text = "Khổ giấy vẽ"
        '
        'cboPageSize
        '
        Me.cboPageSize.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cboPageSize.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboPageSize.FormattingEnabled = True
        Me.cboPageSize.Location = New System.Drawing.Point(11, 24)
        Me.cboPageSize.Name = "cboPageSize"
        Me.cboPageSize.Size = New System.Drawing.Size(219, 21)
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
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.Label5)
        Me.GroupBox1.Controls.Add(Me.cbNoiThepSole)
        Me.GroupBox1.Controls.Add(Me.txtKhoangNoiThep)
        Me.GroupBox1.ForeColor = System.Drawing.Color.White
        Me.GroupBox1.Location = New System.Drawing.Point(179, 43)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(158, 82)
        Me.GroupBox1.TabIndex = 15
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Chiều dài nối thép"
        '
        'Label5
        '
        Me.Label5.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Label5.AutoSize = True
        Me.Label5.ForeColor = System.Drawing.Color.White
        Me.Label5.Location = New System.Drawing.Point(93, 31)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(23, 13)
        Me.Label5.TabIndex = 53
        Me.Label5.Text = "x D"
        Me.Label5.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'cbNoiThepSole
        '
        Me.cbNoiThepSole.AutoSize = True
        Me.cbNoiThepSole.Checked = True
        Me.cbNoiThepSole.CheckState = System.Windows.Forms.CheckState.Checked
        Me.cbNoiThepSole.Location = New System.Drawing.Point(12, 57)
        Me.cbNoiThepSole.Margin = New System.Windows.Forms.Padding(2)
        Me.cbNoiThepSole.Name = "cbNoiThepSole"
        Me.cbNoiThepSole.Size = New System.Drawing.Size(90, 17)
        Me.cbNoiThepSole.TabIndex = 1
        Me.cbNoiThepSole.Text = "Nối thép Sole"
        Me.cbNoiThepSole.UseVisualStyleBackColor = True
        '
        'txtKhoangNoiThep
        '
        Me.txtKhoangNoiThep.Location = New System.Drawing.Point(12, 29)
        Me.txtKhoangNoiThep.Name = "txtKhoangNoiThep"
        Me.txtKhoangNoiThep.Size = New System.Drawing.Size(81, 20)
        Me.txtKhoangNoiThep.TabIndex = 0
        Me.txtKhoangNoiThep.Text = "30"
        Me.txtKhoangNoiThep.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'btn_Ve
        '
        Me.btn_Ve.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btn_Ve.BackColor = System.Drawing.Color.FromArgb(CType(CType(33, Byte), Integer), CType(CType(40, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.btn_Ve.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btn_Ve.ForeColor = System.Drawing.Color.White
        Me.btn_Ve.Image = CType(resources.GetObject("btn_Ve.Image"), System.Drawing.Image)
        Me.btn_Ve.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btn_Ve.Location = New System.Drawing.Point(343, 222)
        Me.btn_Ve.Name = "btn_Ve"
        Me.btn_Ve.Size = New System.Drawing.Size(129, 40)
        Me.btn_Ve.TabIndex = 59
        Me.btn_Ve.Text = "Xuất bản vẽ"
        Me.btn_Ve.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.btn_Ve.UseVisualStyleBackColor = False
        '
        'Button1
        '
        Me.Button1.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Button1.BackColor = System.Drawing.Color.FromArgb(CType(CType(33, Byte), Integer), CType(CType(40, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.Button1.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Button1.ForeColor = System.Drawing.Color.White
        Me.Button1.Image = CType(resources.GetObject("Button1.Image"), System.Drawing.Image)
        Me.Button1.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.Button1.Location = New System.Drawing.Point(228, 222)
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
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.TableLayoutPanel1)
        Me.GroupBox2.ForeColor = System.Drawing.Color.White
        Me.GroupBox2.Location = New System.Drawing.Point(19, 135)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(320, 82)
        Me.GroupBox2.TabIndex = 16
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Bố trí thép đai"
        '
        'TableLayoutPanel1
        '
        Me.TableLayoutPanel1.ColumnCount = 4
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 25.0!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 25.0!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 25.0!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 25.0!))
        Me.TableLayoutPanel1.Controls.Add(Me.Label4, 3, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.LabelChanCot, 1, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.Label2, 2, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.Label1, 0, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.aDauCot, 0, 1)
        Me.TableLayoutPanel1.Controls.Add(Me.aChanCot, 1, 1)
        Me.TableLayoutPanel1.Controls.Add(Me.aGiuaCot, 2, 1)
        Me.TableLayoutPanel1.Controls.Add(Me.aBoSung, 3, 1)
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(11, 18)
        Me.TableLayoutPanel1.Margin = New System.Windows.Forms.Padding(2)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        Me.TableLayoutPanel1.RowCount = 3
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.TableLayoutPanel1.Size = New System.Drawing.Size(292, 59)
        Me.TableLayoutPanel1.TabIndex = 1
        '
        'Label4
        '
        Me.Label4.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Label4.AutoSize = True
        Me.Label4.ForeColor = System.Drawing.Color.White
        Me.Label4.Location = New System.Drawing.Point(222, 0)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(49, 19)
        Me.Label4.TabIndex = 54
        Me.Label4.Text = "Bổ sung:"
        Me.Label4.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'LabelChanCot
        '
        Me.LabelChanCot.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.LabelChanCot.AutoSize = True
        Me.LabelChanCot.ForeColor = System.Drawing.Color.White
        Me.LabelChanCot.Location = New System.Drawing.Point(76, 0)
        Me.LabelChanCot.Name = "LabelChanCot"
        Me.LabelChanCot.Size = New System.Drawing.Size(53, 19)
        Me.LabelChanCot.TabIndex = 55
        Me.LabelChanCot.Text = "Chân cột:"
        Me.LabelChanCot.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label2
        '
        Me.Label2.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Label2.AutoSize = True
        Me.Label2.ForeColor = System.Drawing.Color.White
        Me.Label2.Location = New System.Drawing.Point(149, 0)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(50, 19)
        Me.Label2.TabIndex = 53
        Me.Label2.Text = "Giữa cột:"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label1
        '
        Me.Label1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Label1.AutoSize = True
        Me.Label1.ForeColor = System.Drawing.Color.White
        Me.Label1.Location = New System.Drawing.Point(3, 0)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(45, 19)
        Me.Label1.TabIndex = 52
        Me.Label1.Text = "Đầu cột"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'aDauCot
        '
        Me.aDauCot.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.aDauCot.Location = New System.Drawing.Point(3, 22)
        Me.aDauCot.Name = "aDauCot"
        Me.aDauCot.Size = New System.Drawing.Size(67, 20)
        Me.aDauCot.TabIndex = 0
        Me.aDauCot.Text = "100"
        Me.aDauCot.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'aChanCot
        '
        Me.aChanCot.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.aChanCot.Location = New System.Drawing.Point(76, 22)
        Me.aChanCot.Name = "aChanCot"
        Me.aChanCot.Size = New System.Drawing.Size(67, 20)
        Me.aChanCot.TabIndex = 1
        Me.aChanCot.Text = "100"
        Me.aChanCot.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'aGiuaCot
        '
        Me.aGiuaCot.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.aGiuaCot.Location = New System.Drawing.Point(149, 22)
        Me.aGiuaCot.Name = "aGiuaCot"
        Me.aGiuaCot.Size = New System.Drawing.Size(67, 20)
        Me.aGiuaCot.TabIndex = 2
        Me.aGiuaCot.Text = "200"
        Me.aGiuaCot.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'aBoSung
        '
        Me.aBoSung.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.aBoSung.Location = New System.Drawing.Point(222, 22)
        Me.aBoSung.Name = "aBoSung"
        Me.aBoSung.Size = New System.Drawing.Size(67, 20)
        Me.aBoSung.TabIndex = 3
        Me.aBoSung.Text = "400"
        Me.aBoSung.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.rCotGiua)
        Me.GroupBox3.Controls.Add(Me.rCotBien)
        Me.GroupBox3.ForeColor = System.Drawing.Color.White
        Me.GroupBox3.Location = New System.Drawing.Point(343, 43)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(129, 82)
        Me.GroupBox3.TabIndex = 96
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "Loại cột"
        '
        'rCotGiua
        '
        Me.rCotGiua.AutoSize = True
        Me.rCotGiua.Location = New System.Drawing.Point(16, 56)
        Me.rCotGiua.Name = "rCotGiua"
        Me.rCotGiua.Size = New System.Drawing.Size(64, 17)
        Me.rCotGiua.TabIndex = 1
        Me.rCotGiua.Text = "Cột giữa"
        Me.rCotGiua.UseVisualStyleBackColor = True
        '
        'rCotBien
        '
        Me.rCotBien.AutoSize = True
        Me.rCotBien.Checked = True
        Me.rCotBien.Location = New System.Drawing.Point(16, 30)
        Me.rCotBien.Name = "rCotBien"
        Me.rCotBien.Size = New System.Drawing.Size(64, 17)
        Me.rCotBien.TabIndex = 0
        Me.rCotBien.TabStop = True
        Me.rCotBien.Text = "Cột biên"
        Me.rCotBien.UseVisualStyleBackColor = True
        '
        'GroupBox4
        '
        Me.GroupBox4.Controls.Add(Me.Label6)
        Me.GroupBox4.Controls.Add(Me.L2MoiNoi)
        Me.GroupBox4.ForeColor = System.Drawing.Color.White
        Me.GroupBox4.Location = New System.Drawing.Point(343, 135)
        Me.GroupBox4.Name = "GroupBox4"
        Me.GroupBox4.Size = New System.Drawing.Size(129, 82)
        Me.GroupBox4.TabIndex = 97
        Me.GroupBox4.TabStop = False
        Me.GroupBox4.Text = "Khoảng 2 mối nối"
        '
        'Label6
        '
        Me.Label6.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Label6.AutoSize = True
        Me.Label6.ForeColor = System.Drawing.Color.White
        Me.Label6.Location = New System.Drawing.Point(97, 50)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(23, 13)
        Me.Label6.TabIndex = 53
        Me.Label6.Text = "x D"
        Me.Label6.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'L2MoiNoi
        '
        Me.L2MoiNoi.Location = New System.Drawing.Point(16, 48)
        Me.L2MoiNoi.Name = "L2MoiNoi"
        Me.L2MoiNoi.Size = New System.Drawing.Size(81, 20)
        Me.L2MoiNoi.TabIndex = 0
        Me.L2MoiNoi.Text = "10"
        Me.L2MoiNoi.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label7
        '
        Me.Label7.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Label7.AutoSize = True
        Me.Label7.ForeColor = System.Drawing.Color.White
        Me.Label7.Location = New System.Drawing.Point(10, 238)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(66, 13)
        Me.Label7.TabIndex = 56
        Me.Label7.Text = "Tỷ lệ bản vẽ"
        Me.Label7.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'ttyle
        '
        Me.ttyle.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ttyle.Location = New System.Drawing.Point(82, 235)
        Me.ttyle.Name = "ttyle"
        Me.ttyle.Size = New System.Drawing.Size(91, 20)
        Me.ttyle.TabIndex = 55
        Me.ttyle.Text = "30"
        Me.ttyle.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'frmDrawMain
        '
        Me.AcceptButton = Me.btn_Ve
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(59, Byte), Integer), CType(CType(68, Byte), Integer), CType(CType(83, Byte), Integer))
        Me.ClientSize = New System.Drawing.Size(486, 275)
        Me.Controls.Add(Me.Label7)
        Me.Controls.Add(Me.GroupBox4)
        Me.Controls.Add(Me.ttyle)
        Me.Controls.Add(Me.GroupBox3)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.LinkLabel111)
        Me.Controls.Add(Me.grpKieuTheHien)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.Button1)
        Me.Controls.Add(Me.btn_Ve)
        Me.Controls.Add(Me.grpTiLeVe)
        Me.Controls.Add(Me.grpViTriNoiThep)
        Me.Controls.Add(Me.grpPageSize)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.butPageSize_Setup)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmDrawMain"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "vallaVan-Vẽ thống kê cột | www.vendor.example"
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
        Me.GroupBox2.ResumeLayout(False)
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.TableLayoutPanel1.PerformLayout()
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox3.PerformLayout()
        Me.GroupBox4.ResumeLayout(False)
        Me.GroupBox4.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents grpTiLeVe As System.Windows.Forms.GroupBox
    Friend WithEvents txtTiLeVeMatDung As System.Windows.Forms.TextBox
    Friend WithEvents grpViTriNoiThep As System.Windows.Forms.GroupBox
    Friend WithEvents radVTNT_Chan_Cot As System.Windows.Forms.RadioButton
    Friend WithEvents radVTNT_Giua_Cot As System.Windows.Forms.RadioButton
    Friend WithEvents grpKieuTheHien As System.Windows.Forms.GroupBox
    Friend WithEvents radKTH_Nha_Dan As System.Windows.Forms.RadioButton
    Friend WithEvents radKTH_Thong_Thuong As System.Windows.Forms.RadioButton
    Friend WithEvents grpPageSize As System.Windows.Forms.GroupBox
    Friend WithEvents butPageSize_Setup As System.Windows.Forms.Button
    Friend WithEvents cboPageSize As System.Windows.Forms.ComboBox
    Friend WithEvents Panel1 As Panel
    Friend WithEvents Label3 As Label
    Friend WithEvents btnSetting As Button
    Friend WithEvents Button1 As Button
    Friend WithEvents btn_Ve As Button
    Friend WithEvents GroupBox1 As GroupBox
    Friend WithEvents txtKhoangNoiThep As TextBox
    Friend WithEvents LinkLabel111 As LinkLabel
    Friend WithEvents cbNoiThepSole As CheckBox
    Friend WithEvents GroupBox2 As GroupBox
    Friend WithEvents aDauCot As TextBox
    Friend WithEvents aChanCot As TextBox
    Friend WithEvents TableLayoutPanel1 As TableLayoutPanel
    Friend WithEvents aGiuaCot As TextBox
    Friend WithEvents aBoSung As TextBox
    Friend WithEvents Label4 As Label
    Friend WithEvents LabelChanCot As Label
    Friend WithEvents Label2 As Label
    Friend WithEvents Label1 As Label
    Friend WithEvents Label5 As Label
    Friend WithEvents GroupBox3 As GroupBox
    Friend WithEvents rCotGiua As RadioButton
    Friend WithEvents rCotBien As RadioButton
    Friend WithEvents GroupBox4 As GroupBox
    Friend WithEvents Label6 As Label
    Friend WithEvents L2MoiNoi As TextBox
    Friend WithEvents Label7 As Label
    Friend WithEvents ttyle As TextBox
End Class
End Namespace
