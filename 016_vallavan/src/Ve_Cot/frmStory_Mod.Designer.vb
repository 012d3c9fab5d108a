Namespace Ve_Cot
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmStory_Mod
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
        Dim DataGridViewCellStyle4 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle2 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle3 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmStory_Mod))
        Me.Data1 = New System.Windows.Forms.DataGridView()
        Me.Column1 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column2 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column3 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column4 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.clHBeam = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.txtStory_Name = New System.Windows.Forms.TextBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.txtLevel = New System.Windows.Forms.TextBox()
        Me.butAdd = New System.Windows.Forms.Button()
        Me.butDel = New System.Windows.Forms.Button()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.txtHeight = New System.Windows.Forms.TextBox()
        Me.Button1 = New System.Windows.Forms.Button()
        Me.bApplyStoryDetail = New System.Windows.Forms.Button()
        Me.StatusStrip1 = New System.Windows.Forms.StatusStrip()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.txtHBeams = New System.Windows.Forms.TextBox()
        Me.bUpdateBeam = New System.Windows.Forms.Button()
        Me.bUpdateHeight = New System.Windows.Forms.Button()
        CType(Me.Data1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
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
        DataGridViewCellStyle1.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle1.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(0, Byte), Integer))
        DataGridViewCellStyle1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle1.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle1.SelectionBackColor = System.Drawing.Color.Green
        DataGridViewCellStyle1.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle1.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.Data1.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle1
        Me.Data1.ColumnHeadersHeight = 30
        Me.Data1.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.DisableResizing
        Me.Data1.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.Column1, Me.Column2, Me.Column3, Me.Column4, Me.clHBeam})
        DataGridViewCellStyle4.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle4.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle4.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle4.ForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle4.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle4.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle4.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.Data1.DefaultCellStyle = DataGridViewCellStyle4
        Me.Data1.Location = New System.Drawing.Point(203, 23)
        Me.Data1.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.Data1.Name = "Data1"
        Me.Data1.ReadOnly = True
        Me.Data1.RowHeadersVisible = False
        Me.Data1.RowHeadersWidth = 62
        Me.Data1.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.Data1.Size = New System.Drawing.Size(272, 295)
        Me.Data1.TabIndex = 0
        '
        'Column1
        '
        Me.Column1.HeaderText = "STT"
        Me.Column1.MinimumWidth = 8
        Me.Column1.Name = "Column1"
        Me.Column1.ReadOnly = True
        Me.Column1.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        Me.Column1.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.Column1.Width = 50
        '
        'Column2
        '
        Me.Column2.HeaderText = "Tên tầng"
        Me.Column2.MinimumWidth = 8
        Me.Column2.Name = "Column2"
        Me.Column2.ReadOnly = True
        Me.Column2.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        Me.Column2.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.Column2.Width = 70
        '
        'Column3
        '
        DataGridViewCellStyle2.NullValue = Nothing
        Me.Column3.DefaultCellStyle = DataGridViewCellStyle2
        Me.Column3.HeaderText = "H tầng(mm)"
        Me.Column3.MinimumWidth = 8
        Me.Column3.Name = "Column3"
        Me.Column3.ReadOnly = True
        Me.Column3.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        Me.Column3.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.Column3.Width = 70
        '
        'Column4
        '
        DataGridViewCellStyle3.Format = "N3"
        DataGridViewCellStyle3.NullValue = Nothing
        Me.Column4.DefaultCellStyle = DataGridViewCellStyle3
        Me.Column4.HeaderText = "Cao độ (m)"
        Me.Column4.MinimumWidth = 8
        Me.Column4.Name = "Column4"
        Me.Column4.ReadOnly = True
        Me.Column4.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        Me.Column4.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.Column4.Width = 70
        '
        'clHBeam
        '
        Me.clHBeam.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.DisplayedCells
        Me.clHBeam.HeaderText = "H Dầm"
        Me.clHBeam.MinimumWidth = 8
        Me.clHBeam.Name = "clHBeam"
        Me.clHBeam.ReadOnly = True
        Me.clHBeam.Width = 65
        '
        'txtStory_Name
        '
        Me.txtStory_Name.Location = New System.Drawing.Point(122, 23)
        Me.txtStory_Name.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.txtStory_Name.Name = "txtStory_Name"
        Me.txtStory_Name.Size = New System.Drawing.Size(78, 20)
        Me.txtStory_Name.TabIndex = 1
        Me.txtStory_Name.Text = "1"
        Me.txtStory_Name.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.ForeColor = System.Drawing.Color.White
        Me.Label1.Location = New System.Drawing.Point(7, 27)
        Me.Label1.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(53, 13)
        Me.Label1.TabIndex = 2
        Me.Label1.Text = "Tên tầng:"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.ForeColor = System.Drawing.Color.White
        Me.Label2.Location = New System.Drawing.Point(7, 81)
        Me.Label2.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(62, 13)
        Me.Label2.TabIndex = 4
        Me.Label2.Text = "Cao độ (m):"
        '
        'txtLevel
        '
        Me.txtLevel.Location = New System.Drawing.Point(122, 77)
        Me.txtLevel.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.txtLevel.Name = "txtLevel"
        Me.txtLevel.Size = New System.Drawing.Size(78, 20)
        Me.txtLevel.TabIndex = 3
        Me.txtLevel.Text = "3.9"
        Me.txtLevel.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'butAdd
        '
        Me.butAdd.Location = New System.Drawing.Point(280, 62)
        Me.butAdd.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.butAdd.Name = "butAdd"
        Me.butAdd.Size = New System.Drawing.Size(83, 49)
        Me.butAdd.TabIndex = 5
        Me.butAdd.Text = "Thêm"
        Me.butAdd.UseVisualStyleBackColor = True
        '
        'butDel
        '
        Me.butDel.ForeColor = System.Drawing.Color.Red
        Me.butDel.Location = New System.Drawing.Point(280, 117)
        Me.butDel.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.butDel.Name = "butDel"
        Me.butDel.Size = New System.Drawing.Size(83, 49)
        Me.butDel.TabIndex = 7
        Me.butDel.Text = "Xóa"
        Me.butDel.UseVisualStyleBackColor = True
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.ForeColor = System.Drawing.Color.White
        Me.Label3.Location = New System.Drawing.Point(7, 54)
        Me.Label3.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(104, 13)
        Me.Label3.TabIndex = 10
        Me.Label3.Text = "Chiều cao tầng(mm):"
        '
        'txtHeight
        '
        Me.txtHeight.Location = New System.Drawing.Point(122, 51)
        Me.txtHeight.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.txtHeight.Name = "txtHeight"
        Me.txtHeight.Size = New System.Drawing.Size(52, 20)
        Me.txtHeight.TabIndex = 9
        Me.txtHeight.Text = "3900"
        Me.txtHeight.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Button1
        '
        Me.Button1.BackColor = System.Drawing.Color.FromArgb(CType(CType(33, Byte), Integer), CType(CType(40, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.Button1.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Button1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Button1.ForeColor = System.Drawing.Color.White
        Me.Button1.Image = My.Resources.Resources.edit35
        Me.Button1.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.Button1.Location = New System.Drawing.Point(9, 147)
        Me.Button1.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(70, 34)
        Me.Button1.TabIndex = 71
        Me.Button1.Text = "Sửa"
        Me.Button1.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.Button1.UseVisualStyleBackColor = False
        '
        'bApplyStoryDetail
        '
        Me.bApplyStoryDetail.BackColor = System.Drawing.Color.FromArgb(CType(CType(33, Byte), Integer), CType(CType(40, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.bApplyStoryDetail.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.bApplyStoryDetail.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.bApplyStoryDetail.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.bApplyStoryDetail.ForeColor = System.Drawing.Color.White
        Me.bApplyStoryDetail.Image = My.Resources.Resources.Apply351
        Me.bApplyStoryDetail.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.bApplyStoryDetail.Location = New System.Drawing.Point(128, 147)
        Me.bApplyStoryDetail.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.bApplyStoryDetail.Name = "bApplyStoryDetail"
        Me.bApplyStoryDetail.Size = New System.Drawing.Size(70, 34)
        Me.bApplyStoryDetail.TabIndex = 70
        Me.bApplyStoryDetail.Text = "Xong"
        Me.bApplyStoryDetail.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.bApplyStoryDetail.UseVisualStyleBackColor = False
        '
        'StatusStrip1
        '
        Me.StatusStrip1.ImageScalingSize = New System.Drawing.Size(24, 24)
        Me.StatusStrip1.Location = New System.Drawing.Point(0, 332)
        Me.StatusStrip1.Name = "StatusStrip1"
        Me.StatusStrip1.Padding = New System.Windows.Forms.Padding(1, 0, 8, 0)
        Me.StatusStrip1.Size = New System.Drawing.Size(483, 22)
        Me.StatusStrip1.TabIndex = 72
        Me.StatusStrip1.Text = "StatusStrip1"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.ForeColor = System.Drawing.Color.White
        Me.Label4.Location = New System.Drawing.Point(7, 111)
        Me.Label4.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(106, 13)
        Me.Label4.TabIndex = 74
        Me.Label4.Text = "Chiều cao dầm (mm):"
        '
        'txtHBeams
        '
        Me.txtHBeams.Location = New System.Drawing.Point(122, 107)
        Me.txtHBeams.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.txtHBeams.Name = "txtHBeams"
        Me.txtHBeams.Size = New System.Drawing.Size(52, 20)
        Me.txtHBeams.TabIndex = 73
        Me.txtHBeams.Text = "400"
        Me.txtHBeams.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'bUpdateBeam
        '
        Me.bUpdateBeam.BackColor = System.Drawing.Color.FromArgb(CType(CType(33, Byte), Integer), CType(CType(40, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.bUpdateBeam.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.bUpdateBeam.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.bUpdateBeam.ForeColor = System.Drawing.Color.White
        Me.bUpdateBeam.Image = My.Resources.Resources.next35
        Me.bUpdateBeam.Location = New System.Drawing.Point(177, 105)
        Me.bUpdateBeam.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.bUpdateBeam.Name = "bUpdateBeam"
        Me.bUpdateBeam.Size = New System.Drawing.Size(21, 23)
        Me.bUpdateBeam.TabIndex = 76
        Me.bUpdateBeam.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.bUpdateBeam.UseVisualStyleBackColor = False
        '
        'bUpdateHeight
        '
        Me.bUpdateHeight.BackColor = System.Drawing.Color.FromArgb(CType(CType(33, Byte), Integer), CType(CType(40, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.bUpdateHeight.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.bUpdateHeight.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.bUpdateHeight.ForeColor = System.Drawing.Color.White
        Me.bUpdateHeight.Image = My.Resources.Resources.next35
        Me.bUpdateHeight.Location = New System.Drawing.Point(177, 47)
        Me.bUpdateHeight.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.bUpdateHeight.Name = "bUpdateHeight"
        Me.bUpdateHeight.Size = New System.Drawing.Size(21, 23)
        Me.bUpdateHeight.TabIndex = 77
        Me.bUpdateHeight.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.bUpdateHeight.UseVisualStyleBackColor = False
        '
        'frmStory_Mod
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(59, Byte), Integer), CType(CType(68, Byte), Integer), CType(CType(83, Byte), Integer))
        Me.ClientSize = New System.Drawing.Size(483, 354)
        Me.Controls.Add(Me.bUpdateHeight)
        Me.Controls.Add(Me.bUpdateBeam)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.txtHBeams)
        Me.Controls.Add(Me.StatusStrip1)
        Me.Controls.Add(Me.Button1)
        Me.Controls.Add(Me.bApplyStoryDetail)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.txtHeight)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.txtLevel)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.txtStory_Name)
        Me.Controls.Add(Me.Data1)
        Me.Controls.Add(Me.butDel)
        Me.Controls.Add(Me.butAdd)
        Me.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.Name = "frmStory_Mod"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Thông tin tầng | sxCAD"
        CType(Me.Data1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents Data1 As System.Windows.Forms.DataGridView
    Friend WithEvents txtStory_Name As System.Windows.Forms.TextBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents txtLevel As System.Windows.Forms.TextBox
    Friend WithEvents butAdd As System.Windows.Forms.Button
    Friend WithEvents butDel As System.Windows.Forms.Button
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents txtHeight As System.Windows.Forms.TextBox
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents bApplyStoryDetail As System.Windows.Forms.Button
    Friend WithEvents StatusStrip1 As System.Windows.Forms.StatusStrip
    Friend WithEvents Column1 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column2 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column3 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column4 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents clHBeam As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents txtHBeams As System.Windows.Forms.TextBox
    Friend WithEvents bUpdateBeam As Button
    Friend WithEvents bUpdateHeight As Button
End Class
End Namespace
