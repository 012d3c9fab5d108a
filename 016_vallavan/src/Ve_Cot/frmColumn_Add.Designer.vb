Namespace Ve_Cot
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmColumn_Add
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
        Dim DataGridViewCellStyle1 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle2 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle3 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle4 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmColumn_Add))
        Me.Label1 = New System.Windows.Forms.Label()
        Me.txtColumn_Name = New System.Windows.Forms.TextBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.cboStory_Start = New System.Windows.Forms.ComboBox()
        Me.cboStory_End = New System.Windows.Forms.ComboBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.txtCx = New System.Windows.Forms.TextBox()
        Me.lbCx = New System.Windows.Forms.Label()
        Me.txtCy = New System.Windows.Forms.TextBox()
        Me.lbCy = New System.Windows.Forms.Label()
        Me.butCy_Apply = New System.Windows.Forms.Button()
        Me.Data1 = New System.Windows.Forms.DataGridView()
        Me.Column1 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column2 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.clCx = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.clCy = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.txtColumn_Quantity = New System.Windows.Forms.TextBox()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.GroupBox6 = New System.Windows.Forms.GroupBox()
        Me.pic_vallaVan = New System.Windows.Forms.PictureBox()
        Me.pic_youtube = New System.Windows.Forms.PictureBox()
        Me.pic_zalo = New System.Windows.Forms.PictureBox()
        Me.Pic_facebook = New System.Windows.Forms.PictureBox()
        Me.bApply = New System.Windows.Forms.Button()
        Me.bExit = New System.Windows.Forms.Button()
        Me.bOK = New System.Windows.Forms.Button()
        Me.butCx_Apply = New System.Windows.Forms.Button()
        Me.tbInfors = New System.Windows.Forms.TableLayoutPanel()
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.TableLayoutPanel3 = New System.Windows.Forms.TableLayoutPanel()
        Me.Circle = New System.Windows.Forms.RadioButton()
        Me.Rectangle = New System.Windows.Forms.RadioButton()
        Me.TableLayoutPanel2 = New System.Windows.Forms.TableLayoutPanel()
        Me.StatusStrip1 = New System.Windows.Forms.StatusStrip()
        CType(Me.Data1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox6.SuspendLayout()
        CType(Me.pic_vallaVan, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.pic_youtube, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.pic_zalo, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Pic_facebook, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.tbInfors.SuspendLayout()
        Me.TableLayoutPanel1.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.TableLayoutPanel3.SuspendLayout()
        Me.TableLayoutPanel2.SuspendLayout()
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label1.AutoSize = True
        Me.Label1.ForeColor = System.Drawing.Color.White
        Me.Label1.Location = New System.Drawing.Point(2, 0)
        Me.Label1.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(98, 26)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Tên cột:"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'txtColumn_Name
        '
        Me.txtColumn_Name.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtColumn_Name.Location = New System.Drawing.Point(104, 3)
        Me.txtColumn_Name.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.txtColumn_Name.Name = "txtColumn_Name"
        Me.txtColumn_Name.Size = New System.Drawing.Size(64, 20)
        Me.txtColumn_Name.TabIndex = 1
        Me.txtColumn_Name.Text = "C1"
        Me.txtColumn_Name.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Label2
        '
        Me.Label2.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label2.AutoSize = True
        Me.Label2.ForeColor = System.Drawing.Color.White
        Me.Label2.Location = New System.Drawing.Point(2, 52)
        Me.Label2.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(98, 26)
        Me.Label2.TabIndex = 2
        Me.Label2.Text = "Bắt đầu từ tầng:"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'cboStory_Start
        '
        Me.cboStory_Start.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cboStory_Start.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboStory_Start.FormattingEnabled = True
        Me.cboStory_Start.Location = New System.Drawing.Point(104, 55)
        Me.cboStory_Start.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.cboStory_Start.Name = "cboStory_Start"
        Me.cboStory_Start.Size = New System.Drawing.Size(64, 21)
        Me.cboStory_Start.TabIndex = 3
        '
        'cboStory_End
        '
        Me.cboStory_End.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cboStory_End.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboStory_End.FormattingEnabled = True
        Me.cboStory_End.Location = New System.Drawing.Point(104, 81)
        Me.cboStory_End.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.cboStory_End.Name = "cboStory_End"
        Me.cboStory_End.Size = New System.Drawing.Size(64, 21)
        Me.cboStory_End.TabIndex = 5
        '
        'Label3
        '
        Me.Label3.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label3.AutoSize = True
        Me.Label3.ForeColor = System.Drawing.Color.White
        Me.Label3.Location = New System.Drawing.Point(2, 78)
        Me.Label3.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(98, 26)
        Me.Label3.TabIndex = 4
        Me.Label3.Text = "Đến tầng:"
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'txtCx
        '
        Me.txtCx.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtCx.Location = New System.Drawing.Point(2, 3)
        Me.txtCx.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.txtCx.Name = "txtCx"
        Me.txtCx.Size = New System.Drawing.Size(29, 20)
        Me.txtCx.TabIndex = 7
        Me.txtCx.Text = "300"
        Me.txtCx.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'lbCx
        '
        Me.lbCx.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lbCx.AutoSize = True
        Me.lbCx.ForeColor = System.Drawing.Color.White
        Me.lbCx.Location = New System.Drawing.Point(2, 104)
        Me.lbCx.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.lbCx.Name = "lbCx"
        Me.lbCx.Size = New System.Drawing.Size(98, 26)
        Me.lbCx.TabIndex = 6
        Me.lbCx.Text = "Rộng cạnh Cx (mm)"
        Me.lbCx.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'txtCy
        '
        Me.txtCy.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtCy.Location = New System.Drawing.Point(2, 25)
        Me.txtCy.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.txtCy.Name = "txtCy"
        Me.txtCy.Size = New System.Drawing.Size(29, 20)
        Me.txtCy.TabIndex = 9
        Me.txtCy.Text = "300"
        Me.txtCy.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'lbCy
        '
        Me.lbCy.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lbCy.AutoSize = True
        Me.lbCy.ForeColor = System.Drawing.Color.White
        Me.lbCy.Location = New System.Drawing.Point(2, 130)
        Me.lbCy.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.lbCy.Name = "lbCy"
        Me.lbCy.Size = New System.Drawing.Size(98, 26)
        Me.lbCy.TabIndex = 8
        Me.lbCy.Text = "Rộng cạnh Cy (mm)"
        Me.lbCy.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'butCy_Apply
        '
        Me.butCy_Apply.Location = New System.Drawing.Point(216, 126)
        Me.butCy_Apply.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.butCy_Apply.Name = "butCy_Apply"
        Me.butCy_Apply.Size = New System.Drawing.Size(26, 42)
        Me.butCy_Apply.TabIndex = 11
        Me.butCy_Apply.Text = ">"
        Me.butCy_Apply.UseVisualStyleBackColor = True
        '
        'Data1
        '
        Me.Data1.AllowUserToAddRows = False
        Me.Data1.AllowUserToDeleteRows = False
        Me.Data1.AllowUserToResizeColumns = False
        Me.Data1.AllowUserToResizeRows = False
        Me.Data1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Data1.BackgroundColor = System.Drawing.Color.DimGray
        DataGridViewCellStyle1.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle1.BackColor = System.Drawing.Color.Green
        DataGridViewCellStyle1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle1.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle1.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle1.SelectionForeColor = System.Drawing.Color.Maroon
        DataGridViewCellStyle1.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.Data1.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle1
        Me.Data1.ColumnHeadersHeight = 30
        Me.Data1.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.DisableResizing
        Me.Data1.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.Column1, Me.Column2, Me.clCx, Me.clCy})
        DataGridViewCellStyle2.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle2.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle2.ForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle2.SelectionBackColor = System.Drawing.Color.Green
        DataGridViewCellStyle2.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle2.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.Data1.DefaultCellStyle = DataGridViewCellStyle2
        Me.Data1.Location = New System.Drawing.Point(182, 18)
        Me.Data1.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.Data1.MultiSelect = False
        Me.Data1.Name = "Data1"
        Me.Data1.ReadOnly = True
        Me.Data1.RowHeadersVisible = False
        Me.Data1.RowHeadersWidth = 62
        Me.Data1.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.Data1.Size = New System.Drawing.Size(364, 321)
        Me.Data1.TabIndex = 12
        '
        'Column1
        '
        Me.Column1.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.DisplayedCells
        Me.Column1.HeaderText = "STT"
        Me.Column1.MinimumWidth = 8
        Me.Column1.Name = "Column1"
        Me.Column1.ReadOnly = True
        Me.Column1.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        Me.Column1.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.Column1.Width = 34
        '
        'Column2
        '
        Me.Column2.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.Column2.HeaderText = "Tầng"
        Me.Column2.MinimumWidth = 8
        Me.Column2.Name = "Column2"
        Me.Column2.ReadOnly = True
        Me.Column2.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        Me.Column2.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'clCx
        '
        Me.clCx.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.DisplayedCells
        DataGridViewCellStyle3.NullValue = Nothing
        Me.clCx.DefaultCellStyle = DataGridViewCellStyle3
        Me.clCx.HeaderText = "Cạnh Cx (mm)"
        Me.clCx.MinimumWidth = 8
        Me.clCx.Name = "clCx"
        Me.clCx.ReadOnly = True
        Me.clCx.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        Me.clCx.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.clCx.Width = 78
        '
        'clCy
        '
        Me.clCy.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.DisplayedCells
        DataGridViewCellStyle4.NullValue = Nothing
        Me.clCy.DefaultCellStyle = DataGridViewCellStyle4
        Me.clCy.HeaderText = "Cạnh Cy (mm)"
        Me.clCy.MinimumWidth = 8
        Me.clCy.Name = "clCy"
        Me.clCy.ReadOnly = True
        Me.clCy.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        Me.clCy.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.clCy.Width = 78
        '
        'txtColumn_Quantity
        '
        Me.txtColumn_Quantity.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtColumn_Quantity.Location = New System.Drawing.Point(104, 29)
        Me.txtColumn_Quantity.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.txtColumn_Quantity.Name = "txtColumn_Quantity"
        Me.txtColumn_Quantity.Size = New System.Drawing.Size(64, 20)
        Me.txtColumn_Quantity.TabIndex = 16
        Me.txtColumn_Quantity.Text = "1"
        Me.txtColumn_Quantity.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Label6
        '
        Me.Label6.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label6.AutoSize = True
        Me.Label6.ForeColor = System.Drawing.Color.White
        Me.Label6.Location = New System.Drawing.Point(2, 26)
        Me.Label6.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(98, 26)
        Me.Label6.TabIndex = 15
        Me.Label6.Text = "Số lượng cột:"
        Me.Label6.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'GroupBox6
        '
        Me.GroupBox6.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GroupBox6.Controls.Add(Me.pic_vallaVan)
        Me.GroupBox6.Controls.Add(Me.pic_youtube)
        Me.GroupBox6.Controls.Add(Me.pic_zalo)
        Me.GroupBox6.Controls.Add(Me.Pic_facebook)
        Me.GroupBox6.ForeColor = System.Drawing.Color.White
        Me.GroupBox6.Location = New System.Drawing.Point(551, 18)
        Me.GroupBox6.Margin = New System.Windows.Forms.Padding(2)
        Me.GroupBox6.Name = "GroupBox6"
        Me.GroupBox6.Padding = New System.Windows.Forms.Padding(2)
        Me.GroupBox6.Size = New System.Drawing.Size(125, 319)
        Me.GroupBox6.TabIndex = 110
        Me.GroupBox6.TabStop = False
        Me.GroupBox6.Text = "Kết nối với vallaVan qua các kênh"
        '
        'pic_vallaVan
        '
        Me.pic_vallaVan.Image = My.Resources.Resources.Logo21
        Me.pic_vallaVan.Location = New System.Drawing.Point(5, 49)
        Me.pic_vallaVan.Margin = New System.Windows.Forms.Padding(2)
        Me.pic_vallaVan.Name = "pic_vallaVan"
        Me.pic_vallaVan.Size = New System.Drawing.Size(45, 49)
        Me.pic_vallaVan.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.pic_vallaVan.TabIndex = 97
        Me.pic_vallaVan.TabStop = False
        '
        'pic_youtube
        '
        Me.pic_youtube.Image = My.Resources.Resources.youtube1
        Me.pic_youtube.Location = New System.Drawing.Point(70, 49)
        Me.pic_youtube.Margin = New System.Windows.Forms.Padding(2)
        Me.pic_youtube.Name = "pic_youtube"
        Me.pic_youtube.Size = New System.Drawing.Size(45, 49)
        Me.pic_youtube.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.pic_youtube.TabIndex = 96
        Me.pic_youtube.TabStop = False
        '
        'pic_zalo
        '
        Me.pic_zalo.Image = My.Resources.Resources.Logo_Zalo_Arc1
        Me.pic_zalo.Location = New System.Drawing.Point(70, 127)
        Me.pic_zalo.Margin = New System.Windows.Forms.Padding(2)
        Me.pic_zalo.Name = "pic_zalo"
        Me.pic_zalo.Size = New System.Drawing.Size(45, 49)
        Me.pic_zalo.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.pic_zalo.TabIndex = 98
        Me.pic_zalo.TabStop = False
        '
        'Pic_facebook
        '
        Me.Pic_facebook.Image = My.Resources.Resources.Facebook_Logo__2019_1
        Me.Pic_facebook.Location = New System.Drawing.Point(5, 126)
        Me.Pic_facebook.Margin = New System.Windows.Forms.Padding(2)
        Me.Pic_facebook.Name = "Pic_facebook"
        Me.Pic_facebook.Size = New System.Drawing.Size(45, 49)
        Me.Pic_facebook.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.Pic_facebook.TabIndex = 95
        Me.Pic_facebook.TabStop = False
        '
        'bApply
        '
        Me.bApply.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.bApply.BackColor = System.Drawing.Color.FromArgb(CType(CType(33, Byte), Integer), CType(CType(40, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.bApply.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.bApply.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.bApply.ForeColor = System.Drawing.Color.White
        Me.bApply.Image = My.Resources.Resources.next35
        Me.bApply.Location = New System.Drawing.Point(35, 3)
        Me.bApply.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.bApply.Name = "bApply"
        Me.TableLayoutPanel2.SetRowSpan(Me.bApply, 2)
        Me.bApply.Size = New System.Drawing.Size(30, 39)
        Me.bApply.TabIndex = 67
        Me.bApply.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.bApply.UseVisualStyleBackColor = False
        '
        'bExit
        '
        Me.bExit.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.bExit.BackColor = System.Drawing.Color.FromArgb(CType(CType(33, Byte), Integer), CType(CType(40, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.bExit.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.bExit.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.bExit.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.bExit.ForeColor = System.Drawing.Color.White
        Me.bExit.Image = My.Resources.Resources.close35
        Me.bExit.ImageAlign = System.Drawing.ContentAlignment.TopCenter
        Me.bExit.Location = New System.Drawing.Point(2, 3)
        Me.bExit.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.bExit.Name = "bExit"
        Me.bExit.Size = New System.Drawing.Size(65, 49)
        Me.bExit.TabIndex = 66
        Me.bExit.Text = "Thoát"
        Me.bExit.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.bExit.UseVisualStyleBackColor = False
        '
        'bOK
        '
        Me.bOK.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.bOK.BackColor = System.Drawing.Color.FromArgb(CType(CType(33, Byte), Integer), CType(CType(40, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.bOK.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.bOK.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.bOK.ForeColor = System.Drawing.Color.White
        Me.bOK.Image = My.Resources.Resources.Apply351
        Me.bOK.ImageAlign = System.Drawing.ContentAlignment.TopCenter
        Me.bOK.Location = New System.Drawing.Point(102, 3)
        Me.bOK.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.bOK.Name = "bOK"
        Me.bOK.Size = New System.Drawing.Size(65, 49)
        Me.bOK.TabIndex = 65
        Me.bOK.Text = "Xong"
        Me.bOK.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.bOK.UseVisualStyleBackColor = False
        '
        'butCx_Apply
        '
        Me.butCx_Apply.Image = My.Resources.Resources.next35
        Me.butCx_Apply.Location = New System.Drawing.Point(256, 126)
        Me.butCx_Apply.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.butCx_Apply.Name = "butCx_Apply"
        Me.butCx_Apply.Size = New System.Drawing.Size(37, 64)
        Me.butCx_Apply.TabIndex = 10
        Me.butCx_Apply.UseVisualStyleBackColor = True
        '
        'tbInfors
        '
        Me.tbInfors.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.tbInfors.ColumnCount = 2
        Me.tbInfors.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 60.56338!))
        Me.tbInfors.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 39.43662!))
        Me.tbInfors.Controls.Add(Me.TableLayoutPanel1, 0, 8)
        Me.tbInfors.Controls.Add(Me.GroupBox1, 0, 6)
        Me.tbInfors.Controls.Add(Me.TableLayoutPanel2, 1, 4)
        Me.tbInfors.Controls.Add(Me.Label1, 0, 0)
        Me.tbInfors.Controls.Add(Me.Label6, 0, 1)
        Me.tbInfors.Controls.Add(Me.Label2, 0, 2)
        Me.tbInfors.Controls.Add(Me.Label3, 0, 3)
        Me.tbInfors.Controls.Add(Me.txtColumn_Name, 1, 0)
        Me.tbInfors.Controls.Add(Me.txtColumn_Quantity, 1, 1)
        Me.tbInfors.Controls.Add(Me.cboStory_Start, 1, 2)
        Me.tbInfors.Controls.Add(Me.lbCy, 0, 5)
        Me.tbInfors.Controls.Add(Me.cboStory_End, 1, 3)
        Me.tbInfors.Controls.Add(Me.lbCx, 0, 4)
        Me.tbInfors.Location = New System.Drawing.Point(7, 18)
        Me.tbInfors.Margin = New System.Windows.Forms.Padding(2)
        Me.tbInfors.Name = "tbInfors"
        Me.tbInfors.RowCount = 9
        Me.tbInfors.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 26.0!))
        Me.tbInfors.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 26.0!))
        Me.tbInfors.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 26.0!))
        Me.tbInfors.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 26.0!))
        Me.tbInfors.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 26.0!))
        Me.tbInfors.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 26.0!))
        Me.tbInfors.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 43.0!))
        Me.tbInfors.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.tbInfors.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 55.0!))
        Me.tbInfors.Size = New System.Drawing.Size(170, 319)
        Me.tbInfors.TabIndex = 111
        '
        'TableLayoutPanel1
        '
        Me.TableLayoutPanel1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TableLayoutPanel1.ColumnCount = 3
        Me.tbInfors.SetColumnSpan(Me.TableLayoutPanel1, 2)
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 30.0!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.Controls.Add(Me.bExit, 0, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.bOK, 2, 0)
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(0, 264)
        Me.TableLayoutPanel1.Margin = New System.Windows.Forms.Padding(0)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        Me.TableLayoutPanel1.RowCount = 1
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel1.Size = New System.Drawing.Size(170, 55)
        Me.TableLayoutPanel1.TabIndex = 99
        '
        'GroupBox1
        '
        Me.GroupBox1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.tbInfors.SetColumnSpan(Me.GroupBox1, 2)
        Me.GroupBox1.Controls.Add(Me.TableLayoutPanel3)
        Me.GroupBox1.Location = New System.Drawing.Point(2, 158)
        Me.GroupBox1.Margin = New System.Windows.Forms.Padding(2)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Padding = New System.Windows.Forms.Padding(2)
        Me.GroupBox1.Size = New System.Drawing.Size(166, 39)
        Me.GroupBox1.TabIndex = 112
        Me.GroupBox1.TabStop = False
        '
        'TableLayoutPanel3
        '
        Me.TableLayoutPanel3.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TableLayoutPanel3.ColumnCount = 2
        Me.TableLayoutPanel3.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel3.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel3.Controls.Add(Me.Circle, 1, 0)
        Me.TableLayoutPanel3.Controls.Add(Me.Rectangle, 0, 0)
        Me.TableLayoutPanel3.Location = New System.Drawing.Point(4, 8)
        Me.TableLayoutPanel3.Margin = New System.Windows.Forms.Padding(0)
        Me.TableLayoutPanel3.Name = "TableLayoutPanel3"
        Me.TableLayoutPanel3.RowCount = 1
        Me.TableLayoutPanel3.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel3.Size = New System.Drawing.Size(159, 28)
        Me.TableLayoutPanel3.TabIndex = 99
        '
        'Circle
        '
        Me.Circle.AutoSize = True
        Me.Circle.ForeColor = System.Drawing.Color.White
        Me.Circle.Location = New System.Drawing.Point(81, 2)
        Me.Circle.Margin = New System.Windows.Forms.Padding(2)
        Me.Circle.Name = "Circle"
        Me.Circle.Size = New System.Drawing.Size(62, 17)
        Me.Circle.TabIndex = 114
        Me.Circle.Text = "Cột tròn"
        Me.Circle.UseVisualStyleBackColor = True
        '
        'Rectangle
        '
        Me.Rectangle.AutoSize = True
        Me.Rectangle.Checked = True
        Me.Rectangle.ForeColor = System.Drawing.Color.White
        Me.Rectangle.Location = New System.Drawing.Point(2, 2)
        Me.Rectangle.Margin = New System.Windows.Forms.Padding(2)
        Me.Rectangle.Name = "Rectangle"
        Me.Rectangle.Size = New System.Drawing.Size(67, 17)
        Me.Rectangle.TabIndex = 113
        Me.Rectangle.TabStop = True
        Me.Rectangle.Text = "Cột HCN"
        Me.Rectangle.UseVisualStyleBackColor = True
        '
        'TableLayoutPanel2
        '
        Me.TableLayoutPanel2.ColumnCount = 2
        Me.TableLayoutPanel2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel2.Controls.Add(Me.txtCx, 0, 0)
        Me.TableLayoutPanel2.Controls.Add(Me.txtCy, 0, 1)
        Me.TableLayoutPanel2.Controls.Add(Me.bApply, 1, 0)
        Me.TableLayoutPanel2.Location = New System.Drawing.Point(102, 104)
        Me.TableLayoutPanel2.Margin = New System.Windows.Forms.Padding(0)
        Me.TableLayoutPanel2.Name = "TableLayoutPanel2"
        Me.TableLayoutPanel2.RowCount = 2
        Me.tbInfors.SetRowSpan(Me.TableLayoutPanel2, 2)
        Me.TableLayoutPanel2.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel2.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel2.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 13.0!))
        Me.TableLayoutPanel2.Size = New System.Drawing.Size(67, 45)
        Me.TableLayoutPanel2.TabIndex = 112
        '
        'StatusStrip1
        '
        Me.StatusStrip1.ImageScalingSize = New System.Drawing.Size(24, 24)
        Me.StatusStrip1.Location = New System.Drawing.Point(0, 344)
        Me.StatusStrip1.Name = "StatusStrip1"
        Me.StatusStrip1.Padding = New System.Windows.Forms.Padding(1, 0, 8, 0)
        Me.StatusStrip1.Size = New System.Drawing.Size(686, 22)
        Me.StatusStrip1.TabIndex = 112
        Me.StatusStrip1.Text = "StatusStrip1"
        '
        'frmColumn_Add
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.AutoSize = True
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(59, Byte), Integer), CType(CType(68, Byte), Integer), CType(CType(83, Byte), Integer))
        Me.ClientSize = New System.Drawing.Size(686, 366)
        Me.Controls.Add(Me.StatusStrip1)
        Me.Controls.Add(Me.tbInfors)
        Me.Controls.Add(Me.GroupBox6)
        Me.Controls.Add(Me.Data1)
        Me.Controls.Add(Me.butCy_Apply)
        Me.Controls.Add(Me.butCx_Apply)
        Me.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.MaximizeBox = False
        Me.Name = "frmColumn_Add"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Thông tin Cột | vallaVan"
        CType(Me.Data1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox6.ResumeLayout(False)
        CType(Me.pic_vallaVan, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.pic_youtube, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.pic_zalo, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Pic_facebook, System.ComponentModel.ISupportInitialize).EndInit()
        Me.tbInfors.ResumeLayout(False)
        Me.tbInfors.PerformLayout()
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.GroupBox1.ResumeLayout(False)
        Me.TableLayoutPanel3.ResumeLayout(False)
        Me.TableLayoutPanel3.PerformLayout()
        Me.TableLayoutPanel2.ResumeLayout(False)
        Me.TableLayoutPanel2.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents Label1 As Label
    Friend WithEvents txtColumn_Name As TextBox
    Friend WithEvents Label2 As Label
    Friend WithEvents cboStory_Start As ComboBox
    Friend WithEvents cboStory_End As ComboBox
    Friend WithEvents Label3 As Label
    Friend WithEvents txtCx As TextBox
    Friend WithEvents lbCx As Label
    Friend WithEvents txtCy As TextBox
    Friend WithEvents lbCy As Label
    Friend WithEvents butCx_Apply As Button
    Friend WithEvents butCy_Apply As Button
    Friend WithEvents Data1 As DataGridView
    Friend WithEvents txtColumn_Quantity As TextBox
    Friend WithEvents Label6 As Label
    Friend WithEvents bOK As Button
    Friend WithEvents bExit As Button
    Friend WithEvents bApply As Button
    Friend WithEvents GroupBox6 As GroupBox
    Friend WithEvents pic_vallaVan As PictureBox
    Friend WithEvents pic_youtube As PictureBox
    Friend WithEvents pic_zalo As PictureBox
    Friend WithEvents Pic_facebook As PictureBox
    Friend WithEvents TableLayoutPanel2 As TableLayoutPanel
    Friend WithEvents tbInfors As TableLayoutPanel
    Friend WithEvents GroupBox1 As GroupBox
    Friend WithEvents Circle As RadioButton
    Friend WithEvents Rectangle As RadioButton
    Friend WithEvents TableLayoutPanel1 As TableLayoutPanel
    Friend WithEvents TableLayoutPanel3 As TableLayoutPanel
    Friend WithEvents StatusStrip1 As StatusStrip
    Friend WithEvents Column1 As DataGridViewTextBoxColumn
    Friend WithEvents Column2 As DataGridViewTextBoxColumn
    Friend WithEvents clCx As DataGridViewTextBoxColumn
    Friend WithEvents clCy As DataGridViewTextBoxColumn
End Class
End Namespace
