Partial Class frmDrawSection
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Dim DataGridViewCellStyle3 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle4 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle5 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle6 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle15 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle16 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle17 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle18 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle7 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle8 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle9 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle10 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle11 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle12 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle25 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle26 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle27 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle28 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmDrawSection))
        Me.picModel = New System.Windows.Forms.PictureBox()
        Me.tabMain = New System.Windows.Forms.TabControl()
        Me.tabGEO = New System.Windows.Forms.TabPage()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.dataGEO_Span = New System.Windows.Forms.DataGridView()
        Me.DataGridViewTextBoxColumn2 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn5 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn6 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Button9 = New System.Windows.Forms.Button()
        Me.Button10 = New System.Windows.Forms.Button()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.dataGEO_Border = New System.Windows.Forms.DataGridView()
        Me.DataGridViewTextBoxColumn1 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn3 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn4 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column1 = New System.Windows.Forms.DataGridViewComboBoxColumn()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Button7 = New System.Windows.Forms.Button()
        Me.Button8 = New System.Windows.Forms.Button()
        Me.dataGEO_Axis = New System.Windows.Forms.DataGridView()
        Me.Column3 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column4 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column5 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column6 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.butGEO_AXIS_DEL = New System.Windows.Forms.Button()
        Me.butGEO_BORDER_DEL = New System.Windows.Forms.Button()
        Me.tabBAR = New System.Windows.Forms.TabPage()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.Button12 = New System.Windows.Forms.Button()
        Me.Button11 = New System.Windows.Forms.Button()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.dataBarTop = New System.Windows.Forms.DataGridView()
        Me.DataGridViewTextBoxColumn11 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewComboBoxColumn1 = New System.Windows.Forms.DataGridViewComboBoxColumn()
        Me.Column14 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn12 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn13 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column18 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column15 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn14 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn15 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column16 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column8 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column9 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column19 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column17 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column10 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column11 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.dataBarBottom = New System.Windows.Forms.DataGridView()
        Me.DataGridViewTextBoxColumn7 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn8 = New System.Windows.Forms.DataGridViewComboBoxColumn()
        Me.Column12 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn9 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn10 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column13 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column2 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column7 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.txtGEO_Cao_Do_San = New System.Windows.Forms.TextBox()
        Me.txtGEO_Chieu_Day_San_Mac_Dinh = New System.Windows.Forms.TextBox()
        Me.radDIR_Y = New System.Windows.Forms.RadioButton()
        Me.radDIR_X = New System.Windows.Forms.RadioButton()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.Button5 = New System.Windows.Forms.Button()
        Me.Button6 = New System.Windows.Forms.Button()
        Me.Button1 = New System.Windows.Forms.Button()
        Me.Button2 = New System.Windows.Forms.Button()
        Me.Button4 = New System.Windows.Forms.Button()
        Me.LinkLabel111 = New System.Windows.Forms.LinkLabel()
        Me.GroupBox6 = New System.Windows.Forms.GroupBox()
        Me.pic_sxCAD = New System.Windows.Forms.PictureBox()
        Me.pic_youtube = New System.Windows.Forms.PictureBox()
        Me.pic_zalo = New System.Windows.Forms.PictureBox()
        Me.Pic_facebook = New System.Windows.Forms.PictureBox()
        Me.btn_Autocad = New System.Windows.Forms.Button()
        CType(Me.picModel, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.tabMain.SuspendLayout()
        Me.tabGEO.SuspendLayout()
        CType(Me.dataGEO_Span, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.dataGEO_Border, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.dataGEO_Axis, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.tabBAR.SuspendLayout()
        CType(Me.dataBarTop, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.dataBarBottom, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox6.SuspendLayout()
        CType(Me.pic_sxCAD, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.pic_youtube, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.pic_zalo, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Pic_facebook, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        'picModel
        Me.picModel.BackColor = System.Drawing.Color.FromArgb(CType(CType(59, Byte), Integer), CType(CType(68, Byte), Integer), CType(CType(83, Byte), Integer))
        Me.picModel.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.picModel.Location = New System.Drawing.Point(6, 584)
        Me.picModel.Margin = New System.Windows.Forms.Padding(2)
        Me.picModel.Name = "picModel"
        Me.picModel.Size = New System.Drawing.Size(1116, 152)
        Me.picModel.TabIndex = 0
        Me.picModel.TabStop = False
        'tabMain
        Me.tabMain.Controls.Add(Me.tabGEO)
        Me.tabMain.Controls.Add(Me.tabBAR)
        Me.tabMain.Location = New System.Drawing.Point(6, 198)
        Me.tabMain.Margin = New System.Windows.Forms.Padding(2)
        Me.tabMain.Name = "tabMain"
        Me.tabMain.SelectedIndex = 0
        Me.tabMain.Size = New System.Drawing.Size(1116, 376)
        Me.tabMain.TabIndex = 1
        'tabGEO
        Me.tabGEO.BackColor = System.Drawing.Color.FromArgb(CType(CType(59, Byte), Integer), CType(CType(68, Byte), Integer), CType(CType(83, Byte), Integer))
        Me.tabGEO.Controls.Add(Me.Label5)
        Me.tabGEO.Controls.Add(Me.dataGEO_Span)
        Me.tabGEO.Controls.Add(Me.Button9)
        Me.tabGEO.Controls.Add(Me.Button10)
        Me.tabGEO.Controls.Add(Me.Label2)
        Me.tabGEO.Controls.Add(Me.dataGEO_Border)
        Me.tabGEO.Controls.Add(Me.Label1)
        Me.tabGEO.Controls.Add(Me.Button7)
        Me.tabGEO.Controls.Add(Me.Button8)
        Me.tabGEO.Controls.Add(Me.dataGEO_Axis)
        Me.tabGEO.Controls.Add(Me.butGEO_AXIS_DEL)
        Me.tabGEO.Controls.Add(Me.butGEO_BORDER_DEL)
        Me.tabGEO.Location = New System.Drawing.Point(4, 22)
        Me.tabGEO.Margin = New System.Windows.Forms.Padding(2)
        Me.tabGEO.Name = "tabGEO"
        Me.tabGEO.Padding = New System.Windows.Forms.Padding(2)
        Me.tabGEO.Size = New System.Drawing.Size(1108, 350)
        Me.tabGEO.TabIndex = 0
        Me.tabGEO.Text = "Hình dạng mặt cắt sàn"
        'Label5
        Me.Label5.AutoSize = True
        Me.Label5.ForeColor = System.Drawing.Color.Gold
        Me.Label5.Location = New System.Drawing.Point(926, 8)
        Me.Label5.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(121, 13)
        Me.Label5.TabIndex = 79
        Me.Label5.Text = "Chiều dày các nhịp sàn:"
        'dataGEO_Span
        Me.dataGEO_Span.AllowUserToAddRows = False
        Me.dataGEO_Span.AllowUserToDeleteRows = False
        Me.dataGEO_Span.AllowUserToResizeColumns = False
        Me.dataGEO_Span.AllowUserToResizeRows = False
        DataGridViewCellStyle3.BackColor = System.Drawing.Color.MediumAquamarine
        DataGridViewCellStyle3.ForeColor = System.Drawing.Color.Black
        DataGridViewCellStyle3.SelectionForeColor = System.Drawing.Color.Red
        Me.dataGEO_Span.AlternatingRowsDefaultCellStyle = DataGridViewCellStyle3
        DataGridViewCellStyle4.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle4.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle4.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle4.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle4.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle4.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle4.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.dataGEO_Span.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle4
        Me.dataGEO_Span.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dataGEO_Span.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.DataGridViewTextBoxColumn2, Me.DataGridViewTextBoxColumn5, Me.DataGridViewTextBoxColumn6})
        DataGridViewCellStyle5.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle5.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle5.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle5.ForeColor = System.Drawing.Color.White
        DataGridViewCellStyle5.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle5.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle5.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.dataGEO_Span.DefaultCellStyle = DataGridViewCellStyle5
        Me.dataGEO_Span.Location = New System.Drawing.Point(857, 30)
        Me.dataGEO_Span.Margin = New System.Windows.Forms.Padding(2)
        Me.dataGEO_Span.MultiSelect = False
        Me.dataGEO_Span.Name = "dataGEO_Span"
        Me.dataGEO_Span.RowHeadersVisible = False
        DataGridViewCellStyle6.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        DataGridViewCellStyle6.ForeColor = System.Drawing.Color.Black
        DataGridViewCellStyle6.SelectionForeColor = System.Drawing.Color.Red
        Me.dataGEO_Span.RowsDefaultCellStyle = DataGridViewCellStyle6
        Me.dataGEO_Span.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.CellSelect
        Me.dataGEO_Span.Size = New System.Drawing.Size(247, 259)
        Me.dataGEO_Span.TabIndex = 11
        'DataGridViewTextBoxColumn2
        Me.DataGridViewTextBoxColumn2.HeaderText = "STT"
        Me.DataGridViewTextBoxColumn2.Name = "DataGridViewTextBoxColumn2"
        Me.DataGridViewTextBoxColumn2.ReadOnly = True
        Me.DataGridViewTextBoxColumn2.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        Me.DataGridViewTextBoxColumn2.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.DataGridViewTextBoxColumn2.Width = 40
        'DataGridViewTextBoxColumn5
        Me.DataGridViewTextBoxColumn5.HeaderText = "Chiều dày sàn"
        Me.DataGridViewTextBoxColumn5.Name = "DataGridViewTextBoxColumn5"
        Me.DataGridViewTextBoxColumn5.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        Me.DataGridViewTextBoxColumn5.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        'DataGridViewTextBoxColumn6
        Me.DataGridViewTextBoxColumn6.HeaderText = "Chênh cao sàn"
        Me.DataGridViewTextBoxColumn6.Name = "DataGridViewTextBoxColumn6"
        Me.DataGridViewTextBoxColumn6.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        Me.DataGridViewTextBoxColumn6.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        'Button9
        Me.Button9.BackColor = System.Drawing.Color.FromArgb(CType(CType(33, Byte), Integer), CType(CType(40, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.Button9.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Button9.ForeColor = System.Drawing.Color.White
        Me.Button9.Image = My.Resources.Resources.delete35
        Me.Button9.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.Button9.Location = New System.Drawing.Point(501, 297)
        Me.Button9.Margin = New System.Windows.Forms.Padding(2)
        Me.Button9.Name = "Button9"
        Me.Button9.Size = New System.Drawing.Size(113, 44)
        Me.Button9.TabIndex = 78
        Me.Button9.Text = "Xóa"
        Me.Button9.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.Button9.UseVisualStyleBackColor = False
        'Button10
        Me.Button10.BackColor = System.Drawing.Color.FromArgb(CType(CType(33, Byte), Integer), CType(CType(40, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.Button10.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Button10.ForeColor = System.Drawing.Color.White
        Me.Button10.Image = My.Resources.Resources.add35
        Me.Button10.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.Button10.Location = New System.Drawing.Point(669, 297)
        Me.Button10.Margin = New System.Windows.Forms.Padding(2)
        Me.Button10.Name = "Button10"
        Me.Button10.Size = New System.Drawing.Size(113, 44)
        Me.Button10.TabIndex = 77
        Me.Button10.Text = "Thêm"
        Me.Button10.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.Button10.UseVisualStyleBackColor = False
        'Label2
        Me.Label2.AutoSize = True
        Me.Label2.ForeColor = System.Drawing.Color.Gold
        Me.Label2.Location = New System.Drawing.Point(553, 8)
        Me.Label2.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(129, 13)
        Me.Label2.TabIndex = 76
        Me.Label2.Text = "Danh sách các biên dầm:"
        'dataGEO_Border
        Me.dataGEO_Border.AllowUserToAddRows = False
        Me.dataGEO_Border.AllowUserToDeleteRows = False
        Me.dataGEO_Border.AllowUserToResizeColumns = False
        Me.dataGEO_Border.AllowUserToResizeRows = False
        DataGridViewCellStyle15.BackColor = System.Drawing.Color.MediumAquamarine
        DataGridViewCellStyle15.ForeColor = System.Drawing.Color.Black
        DataGridViewCellStyle15.SelectionForeColor = System.Drawing.Color.Red
        Me.dataGEO_Border.AlternatingRowsDefaultCellStyle = DataGridViewCellStyle15
        DataGridViewCellStyle16.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle16.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle16.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle16.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle16.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle16.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle16.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.dataGEO_Border.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle16
        Me.dataGEO_Border.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dataGEO_Border.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.DataGridViewTextBoxColumn1, Me.DataGridViewTextBoxColumn3, Me.DataGridViewTextBoxColumn4, Me.Column1})
        DataGridViewCellStyle17.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle17.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle17.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle17.ForeColor = System.Drawing.Color.White
        DataGridViewCellStyle17.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle17.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle17.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.dataGEO_Border.DefaultCellStyle = DataGridViewCellStyle17
        Me.dataGEO_Border.Location = New System.Drawing.Point(444, 30)
        Me.dataGEO_Border.Margin = New System.Windows.Forms.Padding(2)
        Me.dataGEO_Border.MultiSelect = False
        Me.dataGEO_Border.Name = "dataGEO_Border"
        Me.dataGEO_Border.RowHeadersVisible = False
        DataGridViewCellStyle18.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        DataGridViewCellStyle18.ForeColor = System.Drawing.Color.Black
        DataGridViewCellStyle18.SelectionForeColor = System.Drawing.Color.Red
        Me.dataGEO_Border.RowsDefaultCellStyle = DataGridViewCellStyle18
        Me.dataGEO_Border.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.CellSelect
        Me.dataGEO_Border.Size = New System.Drawing.Size(409, 259)
        Me.dataGEO_Border.TabIndex = 11
        'DataGridViewTextBoxColumn1
        Me.DataGridViewTextBoxColumn1.HeaderText = "STT"
        Me.DataGridViewTextBoxColumn1.Name = "DataGridViewTextBoxColumn1"
        Me.DataGridViewTextBoxColumn1.ReadOnly = True
        Me.DataGridViewTextBoxColumn1.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        Me.DataGridViewTextBoxColumn1.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.DataGridViewTextBoxColumn1.Width = 40
        'DataGridViewTextBoxColumn3
        Me.DataGridViewTextBoxColumn3.HeaderText = "Tọa độ biên dầm"
        Me.DataGridViewTextBoxColumn3.Name = "DataGridViewTextBoxColumn3"
        Me.DataGridViewTextBoxColumn3.ReadOnly = True
        Me.DataGridViewTextBoxColumn3.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        Me.DataGridViewTextBoxColumn3.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        'DataGridViewTextBoxColumn4
        Me.DataGridViewTextBoxColumn4.HeaderText = "Khoảng cách"
        Me.DataGridViewTextBoxColumn4.Name = "DataGridViewTextBoxColumn4"
        Me.DataGridViewTextBoxColumn4.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        Me.DataGridViewTextBoxColumn4.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        'Column1
        Me.Column1.HeaderText = "Loại biên"
        Me.Column1.Items.AddRange(New Object() {"---", "BDL"})
        Me.Column1.Name = "Column1"
        Me.Column1.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        'Label1
        Me.Label1.AutoSize = True
        Me.Label1.ForeColor = System.Drawing.Color.Gold
        Me.Label1.Location = New System.Drawing.Point(121, 8)
        Me.Label1.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(149, 13)
        Me.Label1.TabIndex = 75
        Me.Label1.Text = "Danh sách các tim (trục) dầm:"
        'Button7
        Me.Button7.BackColor = System.Drawing.Color.FromArgb(CType(CType(33, Byte), Integer), CType(CType(40, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.Button7.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Button7.ForeColor = System.Drawing.Color.White
        Me.Button7.Image = My.Resources.Resources.delete35
        Me.Button7.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.Button7.Location = New System.Drawing.Point(75, 297)
        Me.Button7.Margin = New System.Windows.Forms.Padding(2)
        Me.Button7.Name = "Button7"
        Me.Button7.Size = New System.Drawing.Size(113, 44)
        Me.Button7.TabIndex = 69
        Me.Button7.Text = "Xóa"
        Me.Button7.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.Button7.UseVisualStyleBackColor = False
        'Button8
        Me.Button8.BackColor = System.Drawing.Color.FromArgb(CType(CType(33, Byte), Integer), CType(CType(40, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.Button8.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Button8.ForeColor = System.Drawing.Color.White
        Me.Button8.Image = My.Resources.Resources.add35
        Me.Button8.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.Button8.Location = New System.Drawing.Point(244, 297)
        Me.Button8.Margin = New System.Windows.Forms.Padding(2)
        Me.Button8.Name = "Button8"
        Me.Button8.Size = New System.Drawing.Size(113, 44)
        Me.Button8.TabIndex = 68
        Me.Button8.Text = "Thêm"
        Me.Button8.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.Button8.UseVisualStyleBackColor = False
        'dataGEO_Axis
        Me.dataGEO_Axis.AllowUserToAddRows = False
        Me.dataGEO_Axis.AllowUserToDeleteRows = False
        Me.dataGEO_Axis.AllowUserToResizeColumns = False
        Me.dataGEO_Axis.AllowUserToResizeRows = False
        DataGridViewCellStyle7.BackColor = System.Drawing.Color.MediumAquamarine
        DataGridViewCellStyle7.ForeColor = System.Drawing.Color.Black
        DataGridViewCellStyle7.SelectionForeColor = System.Drawing.Color.Red
        Me.dataGEO_Axis.AlternatingRowsDefaultCellStyle = DataGridViewCellStyle7
        DataGridViewCellStyle8.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle8.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle8.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle8.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle8.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle8.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle8.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.dataGEO_Axis.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle8
        Me.dataGEO_Axis.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dataGEO_Axis.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.Column3, Me.Column4, Me.Column5, Me.Column6})
        DataGridViewCellStyle9.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle9.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle9.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle9.ForeColor = System.Drawing.Color.White
        DataGridViewCellStyle9.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle9.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle9.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.dataGEO_Axis.DefaultCellStyle = DataGridViewCellStyle9
        Me.dataGEO_Axis.Location = New System.Drawing.Point(10, 30)
        Me.dataGEO_Axis.Margin = New System.Windows.Forms.Padding(2)
        Me.dataGEO_Axis.MultiSelect = False
        Me.dataGEO_Axis.Name = "dataGEO_Axis"
        Me.dataGEO_Axis.RowHeadersVisible = False
        DataGridViewCellStyle10.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        DataGridViewCellStyle10.ForeColor = System.Drawing.Color.Black
        DataGridViewCellStyle10.SelectionForeColor = System.Drawing.Color.Red
        Me.dataGEO_Axis.RowsDefaultCellStyle = DataGridViewCellStyle10
        Me.dataGEO_Axis.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.CellSelect
        Me.dataGEO_Axis.Size = New System.Drawing.Size(430, 259)
        Me.dataGEO_Axis.TabIndex = 10
        'Column3
        Me.Column3.HeaderText = "STT"
        Me.Column3.Name = "Column3"
        Me.Column3.ReadOnly = True
        Me.Column3.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        Me.Column3.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.Column3.Width = 40
        'Column4
        Me.Column4.HeaderText = "Tên trục"
        Me.Column4.Name = "Column4"
        Me.Column4.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        Me.Column4.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        'Column5
        Me.Column5.HeaderText = "Tọa độ trục"
        Me.Column5.Name = "Column5"
        Me.Column5.ReadOnly = True
        Me.Column5.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        Me.Column5.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        'Column6
        Me.Column6.HeaderText = "Khoảng cách"
        Me.Column6.Name = "Column6"
        Me.Column6.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        Me.Column6.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        'butGEO_AXIS_DEL
        Me.butGEO_AXIS_DEL.ForeColor = System.Drawing.Color.Black
        Me.butGEO_AXIS_DEL.Location = New System.Drawing.Point(76, 40)
        Me.butGEO_AXIS_DEL.Margin = New System.Windows.Forms.Padding(2)
        Me.butGEO_AXIS_DEL.Name = "butGEO_AXIS_DEL"
        Me.butGEO_AXIS_DEL.Size = New System.Drawing.Size(40, 37)
        Me.butGEO_AXIS_DEL.TabIndex = 8
        Me.butGEO_AXIS_DEL.Text = "Xóa"
        Me.butGEO_AXIS_DEL.UseVisualStyleBackColor = True
        Me.butGEO_AXIS_DEL.Visible = False
        'butGEO_BORDER_DEL
        Me.butGEO_BORDER_DEL.ForeColor = System.Drawing.Color.Black
        Me.butGEO_BORDER_DEL.Location = New System.Drawing.Point(546, 81)
        Me.butGEO_BORDER_DEL.Margin = New System.Windows.Forms.Padding(2)
        Me.butGEO_BORDER_DEL.Name = "butGEO_BORDER_DEL"
        Me.butGEO_BORDER_DEL.Size = New System.Drawing.Size(40, 68)
        Me.butGEO_BORDER_DEL.TabIndex = 9
        Me.butGEO_BORDER_DEL.Text = "Xóa"
        Me.butGEO_BORDER_DEL.UseVisualStyleBackColor = True
        Me.butGEO_BORDER_DEL.Visible = False
        'tabBAR
        Me.tabBAR.BackColor = System.Drawing.Color.FromArgb(CType(CType(59, Byte), Integer), CType(CType(68, Byte), Integer), CType(CType(83, Byte), Integer))
        Me.tabBAR.Controls.Add(Me.Label8)
        Me.tabBAR.Controls.Add(Me.Button12)
        Me.tabBAR.Controls.Add(Me.Button11)
        Me.tabBAR.Controls.Add(Me.Label6)
        Me.tabBAR.Controls.Add(Me.dataBarTop)
        Me.tabBAR.Controls.Add(Me.dataBarBottom)
        Me.tabBAR.Location = New System.Drawing.Point(4, 22)
        Me.tabBAR.Margin = New System.Windows.Forms.Padding(2)
        Me.tabBAR.Name = "tabBAR"
        Me.tabBAR.Padding = New System.Windows.Forms.Padding(2)
        Me.tabBAR.Size = New System.Drawing.Size(1108, 350)
        Me.tabBAR.TabIndex = 1
        Me.tabBAR.Text = "Bố trí thép mặt cắt sàn"
        'Label8
        Me.Label8.AutoSize = True
        Me.Label8.ForeColor = System.Drawing.Color.Gold
        Me.Label8.Location = New System.Drawing.Point(791, 10)
        Me.Label8.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(98, 13)
        Me.Label8.TabIndex = 79
        Me.Label8.Text = "Bố trí thép lớp trên:"
        'Button12
        Me.Button12.BackColor = System.Drawing.Color.FromArgb(CType(CType(33, Byte), Integer), CType(CType(40, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.Button12.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Button12.ForeColor = System.Drawing.Color.White
        Me.Button12.Location = New System.Drawing.Point(722, 290)
        Me.Button12.Margin = New System.Windows.Forms.Padding(2)
        Me.Button12.Name = "Button12"
        Me.Button12.Size = New System.Drawing.Size(190, 52)
        Me.Button12.TabIndex = 78
        Me.Button12.Text = "Không cắt thép lớp trên tại gối"
        Me.Button12.UseVisualStyleBackColor = False
        'Button11
        Me.Button11.BackColor = System.Drawing.Color.FromArgb(CType(CType(33, Byte), Integer), CType(CType(40, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.Button11.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Button11.ForeColor = System.Drawing.Color.White
        Me.Button11.Location = New System.Drawing.Point(156, 290)
        Me.Button11.Margin = New System.Windows.Forms.Padding(2)
        Me.Button11.Name = "Button11"
        Me.Button11.Size = New System.Drawing.Size(190, 52)
        Me.Button11.TabIndex = 77
        Me.Button11.Text = "Không cắt thép lớp dưới tại gối"
        Me.Button11.UseVisualStyleBackColor = False
        'Label6
        Me.Label6.AutoSize = True
        Me.Label6.ForeColor = System.Drawing.Color.Gold
        Me.Label6.Location = New System.Drawing.Point(181, 10)
        Me.Label6.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(100, 13)
        Me.Label6.TabIndex = 76
        Me.Label6.Text = "Bố trí thép lớp dưới:"
        'dataBarTop
        Me.dataBarTop.AllowUserToAddRows = False
        Me.dataBarTop.AllowUserToDeleteRows = False
        Me.dataBarTop.AllowUserToResizeColumns = False
        Me.dataBarTop.AllowUserToResizeRows = False
        DataGridViewCellStyle11.BackColor = System.Drawing.Color.MediumAquamarine
        DataGridViewCellStyle11.ForeColor = System.Drawing.Color.Black
        DataGridViewCellStyle11.SelectionForeColor = System.Drawing.Color.Red
        Me.dataBarTop.AlternatingRowsDefaultCellStyle = DataGridViewCellStyle11
        Me.dataBarTop.ColumnHeadersHeight = 70
        Me.dataBarTop.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.DisableResizing
        Me.dataBarTop.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.DataGridViewTextBoxColumn11, Me.DataGridViewComboBoxColumn1, Me.Column14, Me.DataGridViewTextBoxColumn12, Me.DataGridViewTextBoxColumn13, Me.Column18, Me.Column15, Me.DataGridViewTextBoxColumn14, Me.DataGridViewTextBoxColumn15, Me.Column16, Me.Column8, Me.Column9, Me.Column19, Me.Column17, Me.Column10, Me.Column11})
        DataGridViewCellStyle12.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle12.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle12.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle12.ForeColor = System.Drawing.Color.White
        DataGridViewCellStyle12.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle12.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle12.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.dataBarTop.DefaultCellStyle = DataGridViewCellStyle12
        Me.dataBarTop.Location = New System.Drawing.Point(516, 28)
        Me.dataBarTop.Margin = New System.Windows.Forms.Padding(2)
        Me.dataBarTop.MultiSelect = False
        Me.dataBarTop.Name = "dataBarTop"
        Me.dataBarTop.RowHeadersVisible = False
        DataGridViewCellStyle25.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        DataGridViewCellStyle25.ForeColor = System.Drawing.Color.Black
        DataGridViewCellStyle25.SelectionForeColor = System.Drawing.Color.Red
        Me.dataBarTop.RowsDefaultCellStyle = DataGridViewCellStyle25
        Me.dataBarTop.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.CellSelect
        Me.dataBarTop.Size = New System.Drawing.Size(588, 258)
        Me.dataBarTop.TabIndex = 10
        'DataGridViewTextBoxColumn11
        Me.DataGridViewTextBoxColumn11.HeaderText = "STT"
        Me.DataGridViewTextBoxColumn11.Name = "DataGridViewTextBoxColumn11"
        Me.DataGridViewTextBoxColumn11.ReadOnly = True
        Me.DataGridViewTextBoxColumn11.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        Me.DataGridViewTextBoxColumn11.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.DataGridViewTextBoxColumn11.Width = 30
        'DataGridViewComboBoxColumn1
        Me.DataGridViewComboBoxColumn1.HeaderText = "Loại thép"
        Me.DataGridViewComboBoxColumn1.Items.AddRange(New Object() {"Không có thép", "Thép mũ 2 bên", "Thép mũ bên trái", "Thép mũ bên phải", "Thép trên đầy đủ"})
        Me.DataGridViewComboBoxColumn1.Name = "DataGridViewComboBoxColumn1"
        Me.DataGridViewComboBoxColumn1.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        Me.DataGridViewComboBoxColumn1.Width = 150
        'Column14
        Me.Column14.HeaderText = "Số hiệu"
        Me.Column14.Name = "Column14"
        Me.Column14.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        Me.Column14.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.Column14.Width = 30
        'DataGridViewTextBoxColumn12
        Me.DataGridViewTextBoxColumn12.FillWeight = 70.0!
        Me.DataGridViewTextBoxColumn12.HeaderText = "Fi(thép ngang-trái)"
        Me.DataGridViewTextBoxColumn12.Name = "DataGridViewTextBoxColumn12"
        Me.DataGridViewTextBoxColumn12.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        Me.DataGridViewTextBoxColumn12.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.DataGridViewTextBoxColumn12.Width = 70
        'DataGridViewTextBoxColumn13
        Me.DataGridViewTextBoxColumn13.FillWeight = 70.0!
        Me.DataGridViewTextBoxColumn13.HeaderText = "A(thép ngang-trái)"
        Me.DataGridViewTextBoxColumn13.Name = "DataGridViewTextBoxColumn13"
        Me.DataGridViewTextBoxColumn13.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        Me.DataGridViewTextBoxColumn13.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.DataGridViewTextBoxColumn13.Width = 70
        'Column18
        Me.Column18.HeaderText = "L(Thép ngang-trái)"
        Me.Column18.Name = "Column18"
        Me.Column18.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        Me.Column18.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.Column18.ToolTipText = "Chiều dài thép mũ ngang"
        Me.Column18.Width = 70
        'Column15
        Me.Column15.HeaderText = "Số hiệu"
        Me.Column15.Name = "Column15"
        Me.Column15.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        Me.Column15.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.Column15.Width = 30
        'DataGridViewTextBoxColumn14
        Me.DataGridViewTextBoxColumn14.FillWeight = 70.0!
        Me.DataGridViewTextBoxColumn14.HeaderText = "Fi(thép chấm-trái)"
        Me.DataGridViewTextBoxColumn14.Name = "DataGridViewTextBoxColumn14"
        Me.DataGridViewTextBoxColumn14.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        Me.DataGridViewTextBoxColumn14.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.DataGridViewTextBoxColumn14.Width = 70
        'DataGridViewTextBoxColumn15
        Me.DataGridViewTextBoxColumn15.FillWeight = 70.0!
        Me.DataGridViewTextBoxColumn15.HeaderText = "A(thép chấm-trái)"
        Me.DataGridViewTextBoxColumn15.Name = "DataGridViewTextBoxColumn15"
        Me.DataGridViewTextBoxColumn15.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        Me.DataGridViewTextBoxColumn15.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.DataGridViewTextBoxColumn15.Width = 70
        'Column16
        Me.Column16.HeaderText = "Số hiệu"
        Me.Column16.Name = "Column16"
        Me.Column16.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        Me.Column16.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.Column16.Width = 30
        'Column8
        Me.Column8.HeaderText = "Fi(thép ngang-phải)"
        Me.Column8.Name = "Column8"
        Me.Column8.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        Me.Column8.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.Column8.Width = 70
        'Column9
        Me.Column9.HeaderText = "A(thép ngang-phải)"
        Me.Column9.Name = "Column9"
        Me.Column9.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        Me.Column9.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.Column9.Width = 70
        'Column19
        Me.Column19.HeaderText = "L(thép ngang-phải)"
        Me.Column19.Name = "Column19"
        Me.Column19.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        Me.Column19.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.Column19.Width = 70
        'Column17
        Me.Column17.HeaderText = "Số hiệu"
        Me.Column17.Name = "Column17"
        Me.Column17.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        Me.Column17.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.Column17.Width = 30
        'Column10
        Me.Column10.HeaderText = "Fi(thép chấm-phải)"
        Me.Column10.Name = "Column10"
        Me.Column10.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        Me.Column10.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.Column10.Width = 70
        'Column11
        Me.Column11.HeaderText = "A(thép chấm-phải)"
        Me.Column11.Name = "Column11"
        Me.Column11.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        Me.Column11.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.Column11.Width = 70
        'dataBarBottom
        Me.dataBarBottom.AllowUserToAddRows = False
        Me.dataBarBottom.AllowUserToDeleteRows = False
        Me.dataBarBottom.AllowUserToResizeColumns = False
        Me.dataBarBottom.AllowUserToResizeRows = False
        DataGridViewCellStyle26.BackColor = System.Drawing.Color.MediumAquamarine
        DataGridViewCellStyle26.ForeColor = System.Drawing.Color.Black
        DataGridViewCellStyle26.SelectionForeColor = System.Drawing.Color.Red
        Me.dataBarBottom.AlternatingRowsDefaultCellStyle = DataGridViewCellStyle26
        Me.dataBarBottom.ColumnHeadersHeight = 70
        Me.dataBarBottom.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.DisableResizing
        Me.dataBarBottom.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.DataGridViewTextBoxColumn7, Me.DataGridViewTextBoxColumn8, Me.Column12, Me.DataGridViewTextBoxColumn9, Me.DataGridViewTextBoxColumn10, Me.Column13, Me.Column2, Me.Column7})
        DataGridViewCellStyle27.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle27.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle27.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle27.ForeColor = System.Drawing.Color.White
        DataGridViewCellStyle27.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle27.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle27.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.dataBarBottom.DefaultCellStyle = DataGridViewCellStyle27
        Me.dataBarBottom.Location = New System.Drawing.Point(4, 28)
        Me.dataBarBottom.Margin = New System.Windows.Forms.Padding(2)
        Me.dataBarBottom.MultiSelect = False
        Me.dataBarBottom.Name = "dataBarBottom"
        Me.dataBarBottom.RowHeadersVisible = False
        DataGridViewCellStyle28.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        DataGridViewCellStyle28.ForeColor = System.Drawing.Color.Black
        DataGridViewCellStyle28.SelectionForeColor = System.Drawing.Color.Red
        Me.dataBarBottom.RowsDefaultCellStyle = DataGridViewCellStyle28
        Me.dataBarBottom.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.CellSelect
        Me.dataBarBottom.Size = New System.Drawing.Size(508, 258)
        Me.dataBarBottom.TabIndex = 10
        'DataGridViewTextBoxColumn7
        Me.DataGridViewTextBoxColumn7.HeaderText = "STT"
        Me.DataGridViewTextBoxColumn7.Name = "DataGridViewTextBoxColumn7"
        Me.DataGridViewTextBoxColumn7.ReadOnly = True
        Me.DataGridViewTextBoxColumn7.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        Me.DataGridViewTextBoxColumn7.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.DataGridViewTextBoxColumn7.Width = 30
        'DataGridViewTextBoxColumn8
        Me.DataGridViewTextBoxColumn8.HeaderText = "Loại thép"
        Me.DataGridViewTextBoxColumn8.Items.AddRange(New Object() {"Không có thép", "Thép ngang phía dưới", "Thép chấm phía dưới"})
        Me.DataGridViewTextBoxColumn8.Name = "DataGridViewTextBoxColumn8"
        Me.DataGridViewTextBoxColumn8.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        Me.DataGridViewTextBoxColumn8.Width = 150
        'Column12
        Me.Column12.HeaderText = "Số hiệu"
        Me.Column12.Name = "Column12"
        Me.Column12.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        Me.Column12.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.Column12.Width = 30
        'DataGridViewTextBoxColumn9
        Me.DataGridViewTextBoxColumn9.FillWeight = 70.0!
        Me.DataGridViewTextBoxColumn9.HeaderText = "Fi(thép ngang)"
        Me.DataGridViewTextBoxColumn9.Name = "DataGridViewTextBoxColumn9"
        Me.DataGridViewTextBoxColumn9.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        Me.DataGridViewTextBoxColumn9.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.DataGridViewTextBoxColumn9.Width = 50
        'DataGridViewTextBoxColumn10
        Me.DataGridViewTextBoxColumn10.FillWeight = 70.0!
        Me.DataGridViewTextBoxColumn10.HeaderText = "A(thép ngang)"
        Me.DataGridViewTextBoxColumn10.Name = "DataGridViewTextBoxColumn10"
        Me.DataGridViewTextBoxColumn10.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        Me.DataGridViewTextBoxColumn10.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.DataGridViewTextBoxColumn10.Width = 50
        'Column13
        Me.Column13.HeaderText = "Số hiệu"
        Me.Column13.Name = "Column13"
        Me.Column13.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        Me.Column13.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.Column13.Width = 30
        'Column2
        Me.Column2.FillWeight = 70.0!
        Me.Column2.HeaderText = "Fi(thép chấm)"
        Me.Column2.Name = "Column2"
        Me.Column2.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        Me.Column2.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.Column2.Width = 50
        'Column7
        Me.Column7.FillWeight = 70.0!
        Me.Column7.HeaderText = "A(Thép chấm)"
        Me.Column7.Name = "Column7"
        Me.Column7.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        Me.Column7.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.Column7.Width = 50
        'txtGEO_Cao_Do_San
        Me.txtGEO_Cao_Do_San.Location = New System.Drawing.Point(1021, 21)
        Me.txtGEO_Cao_Do_San.Margin = New System.Windows.Forms.Padding(2)
        Me.txtGEO_Cao_Do_San.Name = "txtGEO_Cao_Do_San"
        Me.txtGEO_Cao_Do_San.Size = New System.Drawing.Size(42, 20)
        Me.txtGEO_Cao_Do_San.TabIndex = 0
        Me.txtGEO_Cao_Do_San.Text = "3.600"
        Me.txtGEO_Cao_Do_San.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        'txtGEO_Chieu_Day_San_Mac_Dinh
        Me.txtGEO_Chieu_Day_San_Mac_Dinh.Location = New System.Drawing.Point(599, 21)
        Me.txtGEO_Chieu_Day_San_Mac_Dinh.Margin = New System.Windows.Forms.Padding(2)
        Me.txtGEO_Chieu_Day_San_Mac_Dinh.Name = "txtGEO_Chieu_Day_San_Mac_Dinh"
        Me.txtGEO_Chieu_Day_San_Mac_Dinh.Size = New System.Drawing.Size(42, 20)
        Me.txtGEO_Chieu_Day_San_Mac_Dinh.TabIndex = 0
        Me.txtGEO_Chieu_Day_San_Mac_Dinh.Text = "100"
        Me.txtGEO_Chieu_Day_San_Mac_Dinh.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        'radDIR_Y
        Me.radDIR_Y.AutoSize = True
        Me.radDIR_Y.Checked = True
        Me.radDIR_Y.Location = New System.Drawing.Point(238, 22)
        Me.radDIR_Y.Margin = New System.Windows.Forms.Padding(2)
        Me.radDIR_Y.Name = "radDIR_Y"
        Me.radDIR_Y.Size = New System.Drawing.Size(134, 17)
        Me.radDIR_Y.TabIndex = 1
        Me.radDIR_Y.TabStop = True
        Me.radDIR_Y.Text = "Mặt cắt theo phương Y"
        Me.radDIR_Y.UseVisualStyleBackColor = True
        'radDIR_X
        Me.radDIR_X.AutoSize = True
        Me.radDIR_X.Location = New System.Drawing.Point(19, 22)
        Me.radDIR_X.Margin = New System.Windows.Forms.Padding(2)
        Me.radDIR_X.Name = "radDIR_X"
        Me.radDIR_X.Size = New System.Drawing.Size(134, 17)
        Me.radDIR_X.TabIndex = 0
        Me.radDIR_X.Text = "Mặt cắt theo phương X"
        Me.radDIR_X.UseVisualStyleBackColor = True
        'Label3
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(492, 24)
        Me.Label3.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(83, 13)
        Me.Label3.TabIndex = 3
        Me.Label3.Text = "- Chiều dày sàn:"
        'Label4
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(930, 22)
        Me.Label4.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(71, 13)
        Me.Label4.TabIndex = 4
        Me.Label4.Text = "- Cao độ sàn:"
        'GroupBox1
        Me.GroupBox1.Controls.Add(Me.Button5)
        Me.GroupBox1.Controls.Add(Me.radDIR_X)
        Me.GroupBox1.Controls.Add(Me.Label4)
        Me.GroupBox1.Controls.Add(Me.txtGEO_Chieu_Day_San_Mac_Dinh)
        Me.GroupBox1.Controls.Add(Me.txtGEO_Cao_Do_San)
        Me.GroupBox1.Controls.Add(Me.radDIR_Y)
        Me.GroupBox1.Controls.Add(Me.Label3)
        Me.GroupBox1.ForeColor = System.Drawing.Color.White
        Me.GroupBox1.Location = New System.Drawing.Point(6, 136)
        Me.GroupBox1.Margin = New System.Windows.Forms.Padding(2)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Padding = New System.Windows.Forms.Padding(2)
        Me.GroupBox1.Size = New System.Drawing.Size(1115, 54)
        Me.GroupBox1.TabIndex = 9
        Me.GroupBox1.TabStop = False
        'Button5
        Me.Button5.BackColor = System.Drawing.Color.FromArgb(CType(CType(33, Byte), Integer), CType(CType(40, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.Button5.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Button5.ForeColor = System.Drawing.Color.White
        Me.Button5.Location = New System.Drawing.Point(760, 13)
        Me.Button5.Margin = New System.Windows.Forms.Padding(2)
        Me.Button5.Name = "Button5"
        Me.Button5.Size = New System.Drawing.Size(146, 35)
        Me.Button5.TabIndex = 38
        Me.Button5.Text = "Áp dụng cho các nhịp >>"
        Me.Button5.UseVisualStyleBackColor = False
        'Button6
        Me.Button6.BackColor = System.Drawing.Color.FromArgb(CType(CType(33, Byte), Integer), CType(CType(40, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.Button6.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Button6.ForeColor = System.Drawing.Color.White
        Me.Button6.Location = New System.Drawing.Point(194, 77)
        Me.Button6.Margin = New System.Windows.Forms.Padding(2)
        Me.Button6.Name = "Button6"
        Me.Button6.Size = New System.Drawing.Size(146, 35)
        Me.Button6.TabIndex = 39
        Me.Button6.Text = "Chọn nhanh trục và biên dầm"
        Me.Button6.UseVisualStyleBackColor = False
        'Button1
        Me.Button1.BackColor = System.Drawing.Color.FromArgb(CType(CType(33, Byte), Integer), CType(CType(40, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.Button1.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Button1.ForeColor = System.Drawing.Color.White
        Me.Button1.Location = New System.Drawing.Point(15, 21)
        Me.Button1.Margin = New System.Windows.Forms.Padding(2)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(146, 35)
        Me.Button1.TabIndex = 70
        Me.Button1.Text = "Tạo mặt cắt mới"
        Me.Button1.UseVisualStyleBackColor = False
        'Button2
        Me.Button2.BackColor = System.Drawing.Color.FromArgb(CType(CType(33, Byte), Integer), CType(CType(40, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.Button2.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Button2.ForeColor = System.Drawing.Color.White
        Me.Button2.Location = New System.Drawing.Point(194, 21)
        Me.Button2.Margin = New System.Windows.Forms.Padding(2)
        Me.Button2.Name = "Button2"
        Me.Button2.Size = New System.Drawing.Size(146, 35)
        Me.Button2.TabIndex = 71
        Me.Button2.Text = "Cài đặt layer"
        Me.Button2.UseVisualStyleBackColor = False
        'Button4
        Me.Button4.BackColor = System.Drawing.Color.FromArgb(CType(CType(33, Byte), Integer), CType(CType(40, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.Button4.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Button4.ForeColor = System.Drawing.Color.White
        Me.Button4.Location = New System.Drawing.Point(15, 77)
        Me.Button4.Margin = New System.Windows.Forms.Padding(2)
        Me.Button4.Name = "Button4"
        Me.Button4.Size = New System.Drawing.Size(146, 35)
        Me.Button4.TabIndex = 73
        Me.Button4.Text = "Vẽ mặt cắt ->>"
        Me.Button4.UseVisualStyleBackColor = False
        'LinkLabel111
        Me.LinkLabel111.AutoSize = True
        Me.LinkLabel111.BackColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.LinkLabel111.DisabledLinkColor = System.Drawing.Color.Orange
        Me.LinkLabel111.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.2!, CType((System.Drawing.FontStyle.Bold Or System.Drawing.FontStyle.Italic), System.Drawing.FontStyle), System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LinkLabel111.ForeColor = System.Drawing.SystemColors.ActiveCaptionText
        Me.LinkLabel111.LinkColor = System.Drawing.Color.Yellow
        Me.LinkLabel111.Location = New System.Drawing.Point(423, 21)
        Me.LinkLabel111.Name = "LinkLabel111"
        Me.LinkLabel111.Size = New System.Drawing.Size(295, 17)
        Me.LinkLabel111.TabIndex = 95
        Me.LinkLabel111.TabStop = True
        Me.LinkLabel111.Text = "Link video hướng dẫn vẽ mặt cắt sàn ..."
        'GroupBox6
        Me.GroupBox6.Controls.Add(Me.pic_sxCAD)
        Me.GroupBox6.Controls.Add(Me.pic_youtube)
        Me.GroupBox6.Controls.Add(Me.pic_zalo)
        Me.GroupBox6.Controls.Add(Me.Pic_facebook)
        Me.GroupBox6.ForeColor = System.Drawing.Color.White
        Me.GroupBox6.Location = New System.Drawing.Point(766, 8)
        Me.GroupBox6.Margin = New System.Windows.Forms.Padding(2)
        Me.GroupBox6.Name = "GroupBox6"
        Me.GroupBox6.Padding = New System.Windows.Forms.Padding(2)
        Me.GroupBox6.Size = New System.Drawing.Size(356, 125)
        Me.GroupBox6.TabIndex = 100
        Me.GroupBox6.TabStop = False
        Me.GroupBox6.Text = "Kết nối với sxCAD qua các kênh"
        'pic_sxCAD
        Me.pic_sxCAD.Image = My.Resources.Resources.Logo2
        Me.pic_sxCAD.Location = New System.Drawing.Point(9, 29)
        Me.pic_sxCAD.Margin = New System.Windows.Forms.Padding(2)
        Me.pic_sxCAD.Name = "pic_sxCAD"
        Me.pic_sxCAD.Size = New System.Drawing.Size(75, 76)
        Me.pic_sxCAD.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.pic_sxCAD.TabIndex = 97
        Me.pic_sxCAD.TabStop = False
        'pic_youtube
        Me.pic_youtube.Image = My.Resources.Resources.youtube1
        Me.pic_youtube.Location = New System.Drawing.Point(258, 29)
        Me.pic_youtube.Margin = New System.Windows.Forms.Padding(2)
        Me.pic_youtube.Name = "pic_youtube"
        Me.pic_youtube.Size = New System.Drawing.Size(75, 76)
        Me.pic_youtube.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.pic_youtube.TabIndex = 96
        Me.pic_youtube.TabStop = False
        'pic_zalo
        Me.pic_zalo.Image = My.Resources.Resources._65d9beda2498cdc69489
        Me.pic_zalo.Location = New System.Drawing.Point(92, 28)
        Me.pic_zalo.Margin = New System.Windows.Forms.Padding(2)
        Me.pic_zalo.Name = "pic_zalo"
        Me.pic_zalo.Size = New System.Drawing.Size(75, 76)
        Me.pic_zalo.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.pic_zalo.TabIndex = 98
        Me.pic_zalo.TabStop = False
        'Pic_facebook
        Me.Pic_facebook.Image = My.Resources.Resources.Facebook_Logo__2019_
        Me.Pic_facebook.Location = New System.Drawing.Point(175, 29)
        Me.Pic_facebook.Margin = New System.Windows.Forms.Padding(2)
        Me.Pic_facebook.Name = "Pic_facebook"
        Me.Pic_facebook.Size = New System.Drawing.Size(75, 76)
        Me.Pic_facebook.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.Pic_facebook.TabIndex = 95
        Me.Pic_facebook.TabStop = False
        'btn_Autocad
        Me.btn_Autocad.BackColor = System.Drawing.Color.FromArgb(CType(CType(33, Byte), Integer), CType(CType(40, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.btn_Autocad.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btn_Autocad.ForeColor = System.Drawing.Color.White
        Me.btn_Autocad.Image = My.Resources.Resources.Autocad35
        Me.btn_Autocad.ImageAlign = System.Drawing.ContentAlignment.TopCenter
        Me.btn_Autocad.Location = New System.Drawing.Point(489, 42)
        Me.btn_Autocad.Name = "btn_Autocad"
        Me.btn_Autocad.Size = New System.Drawing.Size(158, 71)
        Me.btn_Autocad.TabIndex = 109
        Me.btn_Autocad.Text = "Vào màn hình AutoCAD"
        Me.btn_Autocad.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.btn_Autocad.UseVisualStyleBackColor = False
        'frmDrawSection
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(59, Byte), Integer), CType(CType(68, Byte), Integer), CType(CType(83, Byte), Integer))
        Me.ClientSize = New System.Drawing.Size(1129, 743)
        Me.Controls.Add(Me.btn_Autocad)
        Me.Controls.Add(Me.GroupBox6)
        Me.Controls.Add(Me.LinkLabel111)
        Me.Controls.Add(Me.Button6)
        Me.Controls.Add(Me.Button4)
        Me.Controls.Add(Me.Button2)
        Me.Controls.Add(Me.Button1)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.tabMain)
        Me.Controls.Add(Me.picModel)
        Me.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ForeColor = System.Drawing.Color.White
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Margin = New System.Windows.Forms.Padding(2)
        Me.Name = "frmDrawSection"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "sxCAD-Vẽ mặt cắt sàn | www.cadtools.example"
        CType(Me.picModel, System.ComponentModel.ISupportInitialize).EndInit()
        Me.tabMain.ResumeLayout(False)
        Me.tabGEO.ResumeLayout(False)
        Me.tabGEO.PerformLayout()
        CType(Me.dataGEO_Span, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.dataGEO_Border, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.dataGEO_Axis, System.ComponentModel.ISupportInitialize).EndInit()
        Me.tabBAR.ResumeLayout(False)
        Me.tabBAR.PerformLayout()
        CType(Me.dataBarTop, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.dataBarBottom, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.GroupBox6.ResumeLayout(False)
        CType(Me.pic_sxCAD, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.pic_youtube, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.pic_zalo, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Pic_facebook, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
