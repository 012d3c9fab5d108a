<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class frmColumn_Add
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
        Me.Label4 = New System.Windows.Forms.Label()
        Me.txtCy = New System.Windows.Forms.TextBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.butCy_Apply = New System.Windows.Forms.Button()
        Me.Data1 = New System.Windows.Forms.DataGridView()
        Me.Column1 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column2 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column3 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column4 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.txtColumn_Quantity = New System.Windows.Forms.TextBox()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.btnThuNho = New System.Windows.Forms.Button()
        Me.btnDong = New System.Windows.Forms.Button()
        Me.GroupBox6 = New System.Windows.Forms.GroupBox()
        Me.pic_vallaVan = New System.Windows.Forms.PictureBox()
        Me.pic_youtube = New System.Windows.Forms.PictureBox()
        Me.pic_zalo = New System.Windows.Forms.PictureBox()
        Me.Pic_facebook = New System.Windows.Forms.PictureBox()
        Me.Button2 = New System.Windows.Forms.Button()
        Me.Button1 = New System.Windows.Forms.Button()
        Me.Button5 = New System.Windows.Forms.Button()
        Me.butCx_Apply = New System.Windows.Forms.Button()
        CType(Me.Data1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel1.SuspendLayout()
        Me.GroupBox6.SuspendLayout()
        CType(Me.pic_vallaVan, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.pic_youtube, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.pic_zalo, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Pic_facebook, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.ForeColor = System.Drawing.Color.White
        Me.Label1.Location = New System.Drawing.Point(16, 52)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(47, 13)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Tên cột:"
        '
        'txtColumn_Name
        '
        Me.txtColumn_Name.Location = New System.Drawing.Point(118, 49)
        Me.txtColumn_Name.Name = "txtColumn_Name"
        Me.txtColumn_Name.Size = New System.Drawing.Size(79, 20)
        Me.txtColumn_Name.TabIndex = 1
        Me.txtColumn_Name.Text = "C1"
        Me.txtColumn_Name.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.ForeColor = System.Drawing.Color.White
        Me.Label2.Location = New System.Drawing.Point(15, 102)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(84, 13)
        Me.Label2.TabIndex = 2
        Me.Label2.Text = "Bắt đầu từ tầng:"
        '
        'cboStory_Start
        '
        Me.cboStory_Start.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboStory_Start.FormattingEnabled = True
        Me.cboStory_Start.Location = New System.Drawing.Point(118, 97)
        Me.cboStory_Start.Name = "cboStory_Start"
        Me.cboStory_Start.Size = New System.Drawing.Size(79, 21)
        Me.cboStory_Start.TabIndex = 3
        '
        'cboStory_End
        '
        Me.cboStory_End.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboStory_End.FormattingEnabled = True
        Me.cboStory_End.Location = New System.Drawing.Point(118, 122)
        Me.cboStory_End.Name = "cboStory_End"
        Me.cboStory_End.Size = New System.Drawing.Size(79, 21)
        Me.cboStory_End.TabIndex = 5
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.ForeColor = System.Drawing.Color.White
        Me.Label3.Location = New System.Drawing.Point(15, 127)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(54, 13)
        Me.Label3.TabIndex = 4
        Me.Label3.Text = "Đến tầng:"
        '
        'txtCx
        '
        Me.txtCx.Location = New System.Drawing.Point(118, 147)
        Me.txtCx.Name = "txtCx"
        Me.txtCx.Size = New System.Drawing.Size(33, 20)
        Me.txtCx.TabIndex = 7
        Me.txtCx.Text = "300"
        Me.txtCx.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.ForeColor = System.Drawing.Color.White
        Me.Label4.Location = New System.Drawing.Point(15, 152)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(103, 13)
        Me.Label4.TabIndex = 6
        Me.Label4.Text = "Rộng cạnh Cx (mm):"
        '
        'txtCy
        '
        Me.txtCy.Location = New System.Drawing.Point(118, 172)
        Me.txtCy.Name = "txtCy"
        Me.txtCy.Size = New System.Drawing.Size(33, 20)
        Me.txtCy.TabIndex = 9
        Me.txtCy.Text = "300"
        Me.txtCy.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.ForeColor = System.Drawing.Color.White
        Me.Label5.Location = New System.Drawing.Point(15, 177)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(103, 13)
        Me.Label5.TabIndex = 8
        Me.Label5.Text = "Rộng cạnh Cy (mm):"
        '
        'butCy_Apply
        '
        Me.butCy_Apply.Location = New System.Drawing.Point(242, 157)
        Me.butCy_Apply.Name = "butCy_Apply"
        Me.butCy_Apply.Size = New System.Drawing.Size(29, 43)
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
        Me.Data1.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.Column1, Me.Column2, Me.Column3, Me.Column4})
        DataGridViewCellStyle2.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle2.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle2.ForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle2.SelectionBackColor = System.Drawing.Color.Green
        DataGridViewCellStyle2.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle2.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.Data1.DefaultCellStyle = DataGridViewCellStyle2
        Me.Data1.Location = New System.Drawing.Point(204, 46)
        Me.Data1.MultiSelect = False
        Me.Data1.Name = "Data1"
        Me.Data1.ReadOnly = True
        Me.Data1.RowHeadersVisible = False
        Me.Data1.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.Data1.Size = New System.Drawing.Size(281, 212)
        Me.Data1.TabIndex = 12
        '
        'Column1
        '
        Me.Column1.HeaderText = "STT"
        Me.Column1.Name = "Column1"
        Me.Column1.ReadOnly = True
        Me.Column1.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        Me.Column1.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.Column1.Width = 40
        '
        'Column2
        '
        Me.Column2.HeaderText = "Tầng"
        Me.Column2.Name = "Column2"
        Me.Column2.ReadOnly = True
        Me.Column2.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        Me.Column2.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.Column2.Width = 80
        '
        'Column3
        '
        DataGridViewCellStyle3.NullValue = Nothing
        Me.Column3.DefaultCellStyle = DataGridViewCellStyle3
        Me.Column3.HeaderText = "Cạnh Cx (mm)"
        Me.Column3.Name = "Column3"
        Me.Column3.ReadOnly = True
        Me.Column3.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        Me.Column3.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.Column3.Width = 80
        '
        'Column4
        '
        DataGridViewCellStyle4.NullValue = Nothing
        Me.Column4.DefaultCellStyle = DataGridViewCellStyle4
        Me.Column4.HeaderText = "Cạnh Cy (mm)"
        Me.Column4.Name = "Column4"
        Me.Column4.ReadOnly = True
        Me.Column4.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        Me.Column4.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.Column4.Width = 80
        '
        'txtColumn_Quantity
        '
        Me.txtColumn_Quantity.Location = New System.Drawing.Point(118, 73)
        Me.txtColumn_Quantity.Name = "txtColumn_Quantity"
        Me.txtColumn_Quantity.Size = New System.Drawing.Size(79, 20)
        Me.txtColumn_Quantity.TabIndex = 16
        Me.txtColumn_Quantity.Text = "1"
        Me.txtColumn_Quantity.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.ForeColor = System.Drawing.Color.White
        Me.Label6.Location = New System.Drawing.Point(15, 77)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(70, 13)
        Me.Label6.TabIndex = 15
        Me.Label6.Text = "Số lượng cột:"
        '
        'Panel1
        '
        Me.Panel1.BackColor = System.Drawing.Color.FromArgb(CType(CType(33, Byte), Integer), CType(CType(40, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.Panel1.Controls.Add(Me.Label7)
        Me.Panel1.Controls.Add(Me.btnThuNho)
        Me.Panel1.Controls.Add(Me.btnDong)
        Me.Panel1.Location = New System.Drawing.Point(6, 6)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(624, 30)
        Me.Panel1.TabIndex = 52
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.ForeColor = System.Drawing.Color.White
        Me.Label7.Location = New System.Drawing.Point(12, 9)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(73, 13)
        Me.Label7.TabIndex = 68
        Me.Label7.Text = "Add Column..."
        '
        'btnThuNho
        '
        Me.btnThuNho.BackColor = System.Drawing.Color.DarkGreen
        Me.btnThuNho.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnThuNho.ForeColor = System.Drawing.Color.Olive
        Me.btnThuNho.Location = New System.Drawing.Point(555, 2)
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
        Me.btnDong.Location = New System.Drawing.Point(590, 2)
        Me.btnDong.Name = "btnDong"
        Me.btnDong.Size = New System.Drawing.Size(30, 25)
        Me.btnDong.TabIndex = 37
        Me.btnDong.Text = "x"
        Me.btnDong.UseVisualStyleBackColor = False
        '
        'GroupBox6
        '
        Me.GroupBox6.Controls.Add(Me.pic_vallaVan)
        Me.GroupBox6.Controls.Add(Me.pic_youtube)
        Me.GroupBox6.Controls.Add(Me.pic_zalo)
        Me.GroupBox6.Controls.Add(Me.Pic_facebook)
        Me.GroupBox6.ForeColor = System.Drawing.Color.White
        Me.GroupBox6.Location = New System.Drawing.Point(491, 46)
        Me.GroupBox6.Margin = New System.Windows.Forms.Padding(2)
        Me.GroupBox6.Name = "GroupBox6"
        Me.GroupBox6.Padding = New System.Windows.Forms.Padding(2)
        Me.GroupBox6.Size = New System.Drawing.Size(139, 211)
        Me.GroupBox6.TabIndex = 110
        Me.GroupBox6.TabStop = False
        Me.GroupBox6.Text = "Kết nối với vallaVan qua các kênh"
        '
        'pic_vallaVan
        '
        Me.pic_vallaVan.Image = My.Resources.Resources.Logo21
        Me.pic_vallaVan.Location = New System.Drawing.Point(5, 51)
        Me.pic_vallaVan.Margin = New System.Windows.Forms.Padding(2)
        Me.pic_vallaVan.Name = "pic_vallaVan"
        Me.pic_vallaVan.Size = New System.Drawing.Size(50, 50)
        Me.pic_vallaVan.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.pic_vallaVan.TabIndex = 97
        Me.pic_vallaVan.TabStop = False
        '
        'pic_youtube
        '
        Me.pic_youtube.Image = My.Resources.Resources.youtube1
        Me.pic_youtube.Location = New System.Drawing.Point(77, 51)
        Me.pic_youtube.Margin = New System.Windows.Forms.Padding(2)
        Me.pic_youtube.Name = "pic_youtube"
        Me.pic_youtube.Size = New System.Drawing.Size(50, 50)
        Me.pic_youtube.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.pic_youtube.TabIndex = 96
        Me.pic_youtube.TabStop = False
        '
        'pic_zalo
        '
        Me.pic_zalo.Image = My.Resources.Resources.Logo_Zalo_Arc1
        Me.pic_zalo.Location = New System.Drawing.Point(77, 131)
        Me.pic_zalo.Margin = New System.Windows.Forms.Padding(2)
        Me.pic_zalo.Name = "pic_zalo"
        Me.pic_zalo.Size = New System.Drawing.Size(50, 50)
        Me.pic_zalo.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.pic_zalo.TabIndex = 98
        Me.pic_zalo.TabStop = False
        '
        'Pic_facebook
        '
        Me.Pic_facebook.Image = My.Resources.Resources.Facebook_Logo__2019_1
        Me.Pic_facebook.Location = New System.Drawing.Point(5, 129)
        Me.Pic_facebook.Margin = New System.Windows.Forms.Padding(2)
        Me.Pic_facebook.Name = "Pic_facebook"
        Me.Pic_facebook.Size = New System.Drawing.Size(50, 50)
        Me.Pic_facebook.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.Pic_facebook.TabIndex = 95
        Me.Pic_facebook.TabStop = False
        '
        'Button2
        '
        Me.Button2.BackColor = System.Drawing.Color.FromArgb(CType(CType(33, Byte), Integer), CType(CType(40, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.Button2.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Button2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Button2.ForeColor = System.Drawing.Color.White
        Me.Button2.Image = My.Resources.Resources.next35
        Me.Button2.Location = New System.Drawing.Point(157, 147)
        Me.Button2.Name = "Button2"
        Me.Button2.Size = New System.Drawing.Size(40, 46)
        Me.Button2.TabIndex = 67
        Me.Button2.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.Button2.UseVisualStyleBackColor = False
        '
        'Button1
        '
        Me.Button1.BackColor = System.Drawing.Color.FromArgb(CType(CType(33, Byte), Integer), CType(CType(40, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.Button1.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Button1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Button1.ForeColor = System.Drawing.Color.White
        Me.Button1.Image = My.Resources.Resources.close35
        Me.Button1.ImageAlign = System.Drawing.ContentAlignment.TopCenter
        Me.Button1.Location = New System.Drawing.Point(18, 201)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(79, 57)
        Me.Button1.TabIndex = 66
        Me.Button1.Text = "Thoát"
        Me.Button1.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.Button1.UseVisualStyleBackColor = False
        '
        'Button5
        '
        Me.Button5.BackColor = System.Drawing.Color.FromArgb(CType(CType(33, Byte), Integer), CType(CType(40, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.Button5.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Button5.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Button5.ForeColor = System.Drawing.Color.White
        Me.Button5.Image = My.Resources.Resources.Apply351
        Me.Button5.ImageAlign = System.Drawing.ContentAlignment.TopCenter
        Me.Button5.Location = New System.Drawing.Point(119, 201)
        Me.Button5.Name = "Button5"
        Me.Button5.Size = New System.Drawing.Size(79, 57)
        Me.Button5.TabIndex = 65
        Me.Button5.Text = "Xong"
        Me.Button5.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.Button5.UseVisualStyleBackColor = False
        '
        'butCx_Apply
        '
        Me.butCx_Apply.Image = My.Resources.Resources.next35
        Me.butCx_Apply.Location = New System.Drawing.Point(287, 157)
        Me.butCx_Apply.Name = "butCx_Apply"
        Me.butCx_Apply.Size = New System.Drawing.Size(41, 65)
        Me.butCx_Apply.TabIndex = 10
        Me.butCx_Apply.UseVisualStyleBackColor = True
        '
        'frmColumn_Add
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.AutoSize = True
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(59, Byte), Integer), CType(CType(68, Byte), Integer), CType(CType(83, Byte), Integer))
        Me.ClientSize = New System.Drawing.Size(639, 266)
        Me.Controls.Add(Me.GroupBox6)
        Me.Controls.Add(Me.Button2)
        Me.Controls.Add(Me.Button1)
        Me.Controls.Add(Me.Button5)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.txtColumn_Quantity)
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.txtCy)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.txtCx)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.cboStory_End)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.cboStory_Start)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.txtColumn_Name)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.Data1)
        Me.Controls.Add(Me.butCy_Apply)
        Me.Controls.Add(Me.butCx_Apply)
        Me.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.Name = "frmColumn_Add"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Thêm Cột"
        CType(Me.Data1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        Me.GroupBox6.ResumeLayout(False)
        CType(Me.pic_vallaVan, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.pic_youtube, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.pic_zalo, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Pic_facebook, System.ComponentModel.ISupportInitialize).EndInit()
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
    Friend WithEvents Label4 As Label
    Friend WithEvents txtCy As TextBox
    Friend WithEvents Label5 As Label
    Friend WithEvents butCx_Apply As Button
    Friend WithEvents butCy_Apply As Button
    Friend WithEvents Data1 As DataGridView
    Friend WithEvents txtColumn_Quantity As TextBox
    Friend WithEvents Label6 As Label
    Friend WithEvents Panel1 As Panel
    Friend WithEvents btnThuNho As Button
    Friend WithEvents btnDong As Button
    Friend WithEvents Button5 As Button
    Friend WithEvents Button1 As Button
    Friend WithEvents Button2 As Button
    Friend WithEvents Column1 As DataGridViewTextBoxColumn
    Friend WithEvents Column2 As DataGridViewTextBoxColumn
    Friend WithEvents Column3 As DataGridViewTextBoxColumn
    Friend WithEvents Column4 As DataGridViewTextBoxColumn
    Friend WithEvents Label7 As Label
    Friend WithEvents GroupBox6 As GroupBox
    Friend WithEvents pic_vallaVan As PictureBox
    Friend WithEvents pic_youtube As PictureBox
    Friend WithEvents pic_zalo As PictureBox
    Friend WithEvents Pic_facebook As PictureBox
End Class
