<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmGetBeamDIM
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
        Me.GroupBox4 = New System.Windows.Forms.GroupBox()
        Me.txtSPAN_Dx = New System.Windows.Forms.TextBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.txtSPAN_H = New System.Windows.Forms.TextBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.txtSPAN_B = New System.Windows.Forms.TextBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.butExit = New System.Windows.Forms.Button()
        Me.butSave = New System.Windows.Forms.Button()
        Me.butSave_Exit = New System.Windows.Forms.Button()
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.butSUP_New = New System.Windows.Forms.Button()
        Me.dataGEO_Sup = New System.Windows.Forms.DataGridView()
        Me.DataGridViewTextBoxColumn1 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn2 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column1 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.butSUP_Add = New System.Windows.Forms.Button()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.radPhuongY = New System.Windows.Forms.RadioButton()
        Me.radPhuongX = New System.Windows.Forms.RadioButton()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.butAXIS_New = New System.Windows.Forms.Button()
        Me.dataGEO_Axis = New System.Windows.Forms.DataGridView()
        Me.Column3 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column6 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column2 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column4 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column5 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.butDx = New System.Windows.Forms.Button()
        Me.butBH = New System.Windows.Forms.Button()
        Me.butAXIS_Add = New System.Windows.Forms.Button()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.btnThuNho = New System.Windows.Forms.Button()
        Me.btnDong = New System.Windows.Forms.Button()
        Me.GroupBox4.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        CType(Me.dataGEO_Sup, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox2.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        CType(Me.dataGEO_Axis, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'GroupBox4
        '
        Me.GroupBox4.Controls.Add(Me.txtSPAN_Dx)
        Me.GroupBox4.Controls.Add(Me.Label3)
        Me.GroupBox4.Controls.Add(Me.txtSPAN_H)
        Me.GroupBox4.Controls.Add(Me.Label2)
        Me.GroupBox4.Controls.Add(Me.txtSPAN_B)
        Me.GroupBox4.Controls.Add(Me.Label1)
        Me.GroupBox4.ForeColor = System.Drawing.Color.White
        Me.GroupBox4.Location = New System.Drawing.Point(6, 111)
        Me.GroupBox4.Name = "GroupBox4"
        Me.GroupBox4.Size = New System.Drawing.Size(492, 56)
        Me.GroupBox4.TabIndex = 25
        Me.GroupBox4.TabStop = False
        Me.GroupBox4.Text = "Các thông tin kích thước dầm"
        '
        'txtSPAN_Dx
        '
        Me.txtSPAN_Dx.Location = New System.Drawing.Point(398, 25)
        Me.txtSPAN_Dx.Name = "txtSPAN_Dx"
        Me.txtSPAN_Dx.Size = New System.Drawing.Size(58, 20)
        Me.txtSPAN_Dx.TabIndex = 5
        Me.txtSPAN_Dx.Text = "110"
        Me.txtSPAN_Dx.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(344, 28)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(45, 13)
        Me.Label3.TabIndex = 4
        Me.Label3.Text = "B1 (mm)"
        '
        'txtSPAN_H
        '
        Me.txtSPAN_H.Location = New System.Drawing.Point(236, 25)
        Me.txtSPAN_H.Name = "txtSPAN_H"
        Me.txtSPAN_H.Size = New System.Drawing.Size(58, 20)
        Me.txtSPAN_H.TabIndex = 3
        Me.txtSPAN_H.Text = "500"
        Me.txtSPAN_H.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(182, 28)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(40, 13)
        Me.Label2.TabIndex = 2
        Me.Label2.Text = "H (mm)"
        '
        'txtSPAN_B
        '
        Me.txtSPAN_B.Location = New System.Drawing.Point(69, 25)
        Me.txtSPAN_B.Name = "txtSPAN_B"
        Me.txtSPAN_B.Size = New System.Drawing.Size(58, 20)
        Me.txtSPAN_B.TabIndex = 1
        Me.txtSPAN_B.Text = "220"
        Me.txtSPAN_B.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(15, 28)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(39, 13)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "B (mm)"
        '
        'butExit
        '
        Me.butExit.Location = New System.Drawing.Point(896, 523)
        Me.butExit.Name = "butExit"
        Me.butExit.Size = New System.Drawing.Size(88, 47)
        Me.butExit.TabIndex = 24
        Me.butExit.Text = "Thoát"
        Me.butExit.UseVisualStyleBackColor = True
        '
        'butSave
        '
        Me.butSave.Location = New System.Drawing.Point(896, 470)
        Me.butSave.Name = "butSave"
        Me.butSave.Size = New System.Drawing.Size(88, 47)
        Me.butSave.TabIndex = 23
        Me.butSave.Text = "Lưu"
        Me.butSave.UseVisualStyleBackColor = True
        '
        'butSave_Exit
        '
        Me.butSave_Exit.BackColor = System.Drawing.Color.FromArgb(CType(CType(33, Byte), Integer), CType(CType(40, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.butSave_Exit.ForeColor = System.Drawing.Color.White
        Me.butSave_Exit.Image = My.Resources.Resources.save
        Me.butSave_Exit.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.butSave_Exit.Location = New System.Drawing.Point(530, 75)
        Me.butSave_Exit.Name = "butSave_Exit"
        Me.butSave_Exit.Size = New System.Drawing.Size(140, 59)
        Me.butSave_Exit.TabIndex = 22
        Me.butSave_Exit.Text = "Lưu và Thoát"
        Me.butSave_Exit.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.butSave_Exit.UseVisualStyleBackColor = False
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.butSUP_New)
        Me.GroupBox3.Controls.Add(Me.dataGEO_Sup)
        Me.GroupBox3.ForeColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.GroupBox3.Location = New System.Drawing.Point(341, 173)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(329, 331)
        Me.GroupBox3.TabIndex = 21
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "Thông tin gối dầm"
        '
        'butSUP_New
        '
        Me.butSUP_New.BackColor = System.Drawing.Color.FromArgb(CType(CType(33, Byte), Integer), CType(CType(40, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.butSUP_New.ForeColor = System.Drawing.Color.White
        Me.butSUP_New.Image = My.Resources.Resources.new_add
        Me.butSUP_New.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.butSUP_New.Location = New System.Drawing.Point(208, 282)
        Me.butSUP_New.Name = "butSUP_New"
        Me.butSUP_New.Size = New System.Drawing.Size(103, 38)
        Me.butSUP_New.TabIndex = 12
        Me.butSUP_New.Text = "Chọn mới"
        Me.butSUP_New.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.butSUP_New.UseVisualStyleBackColor = False
        '
        'dataGEO_Sup
        '
        Me.dataGEO_Sup.AllowUserToAddRows = False
        Me.dataGEO_Sup.AllowUserToDeleteRows = False
        Me.dataGEO_Sup.AllowUserToResizeColumns = False
        Me.dataGEO_Sup.AllowUserToResizeRows = False
        Me.dataGEO_Sup.BackgroundColor = System.Drawing.SystemColors.ControlDarkDark
        Me.dataGEO_Sup.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dataGEO_Sup.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.DataGridViewTextBoxColumn1, Me.DataGridViewTextBoxColumn2, Me.Column1})
        Me.dataGEO_Sup.Location = New System.Drawing.Point(15, 28)
        Me.dataGEO_Sup.MultiSelect = False
        Me.dataGEO_Sup.Name = "dataGEO_Sup"
        Me.dataGEO_Sup.RowHeadersVisible = False
        Me.dataGEO_Sup.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.CellSelect
        Me.dataGEO_Sup.Size = New System.Drawing.Size(296, 244)
        Me.dataGEO_Sup.TabIndex = 11
        '
        'DataGridViewTextBoxColumn1
        '
        Me.DataGridViewTextBoxColumn1.HeaderText = "STT"
        Me.DataGridViewTextBoxColumn1.Name = "DataGridViewTextBoxColumn1"
        Me.DataGridViewTextBoxColumn1.ReadOnly = True
        Me.DataGridViewTextBoxColumn1.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        Me.DataGridViewTextBoxColumn1.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.DataGridViewTextBoxColumn1.Width = 40
        '
        'DataGridViewTextBoxColumn2
        '
        Me.DataGridViewTextBoxColumn2.HeaderText = "B (mm)"
        Me.DataGridViewTextBoxColumn2.Name = "DataGridViewTextBoxColumn2"
        Me.DataGridViewTextBoxColumn2.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        Me.DataGridViewTextBoxColumn2.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.DataGridViewTextBoxColumn2.Width = 70
        '
        'Column1
        '
        Me.Column1.HeaderText = "B1 (mm)"
        Me.Column1.Name = "Column1"
        Me.Column1.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        Me.Column1.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.Column1.Width = 70
        '
        'butSUP_Add
        '
        Me.butSUP_Add.Location = New System.Drawing.Point(905, 140)
        Me.butSUP_Add.Name = "butSUP_Add"
        Me.butSUP_Add.Size = New System.Drawing.Size(88, 47)
        Me.butSUP_Add.TabIndex = 13
        Me.butSUP_Add.Text = "Bổ sung"
        Me.butSUP_Add.UseVisualStyleBackColor = True
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.radPhuongY)
        Me.GroupBox2.Controls.Add(Me.radPhuongX)
        Me.GroupBox2.ForeColor = System.Drawing.Color.White
        Me.GroupBox2.Location = New System.Drawing.Point(6, 49)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(492, 56)
        Me.GroupBox2.TabIndex = 20
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Lựa chọn dầm theo phương"
        '
        'radPhuongY
        '
        Me.radPhuongY.AutoSize = True
        Me.radPhuongY.Location = New System.Drawing.Point(212, 26)
        Me.radPhuongY.Name = "radPhuongY"
        Me.radPhuongY.Size = New System.Drawing.Size(100, 17)
        Me.radPhuongY.TabIndex = 1
        Me.radPhuongY.Text = "Theo Phương Y"
        Me.radPhuongY.UseVisualStyleBackColor = True
        '
        'radPhuongX
        '
        Me.radPhuongX.AutoSize = True
        Me.radPhuongX.Checked = True
        Me.radPhuongX.Location = New System.Drawing.Point(22, 26)
        Me.radPhuongX.Name = "radPhuongX"
        Me.radPhuongX.Size = New System.Drawing.Size(100, 17)
        Me.radPhuongX.TabIndex = 0
        Me.radPhuongX.TabStop = True
        Me.radPhuongX.Text = "Theo Phương X"
        Me.radPhuongX.UseVisualStyleBackColor = True
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.butAXIS_New)
        Me.GroupBox1.Controls.Add(Me.dataGEO_Axis)
        Me.GroupBox1.ForeColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.GroupBox1.Location = New System.Drawing.Point(6, 173)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(329, 331)
        Me.GroupBox1.TabIndex = 19
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Thông tin nhịp dầm"
        '
        'butAXIS_New
        '
        Me.butAXIS_New.BackColor = System.Drawing.Color.FromArgb(CType(CType(33, Byte), Integer), CType(CType(40, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.butAXIS_New.ForeColor = System.Drawing.Color.White
        Me.butAXIS_New.Image = My.Resources.Resources.new_add
        Me.butAXIS_New.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.butAXIS_New.Location = New System.Drawing.Point(212, 282)
        Me.butAXIS_New.Name = "butAXIS_New"
        Me.butAXIS_New.Size = New System.Drawing.Size(103, 38)
        Me.butAXIS_New.TabIndex = 12
        Me.butAXIS_New.Text = "Chọn mới"
        Me.butAXIS_New.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.butAXIS_New.UseVisualStyleBackColor = False
        '
        'dataGEO_Axis
        '
        Me.dataGEO_Axis.AllowUserToAddRows = False
        Me.dataGEO_Axis.AllowUserToDeleteRows = False
        Me.dataGEO_Axis.AllowUserToResizeColumns = False
        Me.dataGEO_Axis.AllowUserToResizeRows = False
        Me.dataGEO_Axis.BackgroundColor = System.Drawing.SystemColors.ControlDarkDark
        Me.dataGEO_Axis.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dataGEO_Axis.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.Column3, Me.Column6, Me.Column2, Me.Column4, Me.Column5})
        Me.dataGEO_Axis.GridColor = System.Drawing.SystemColors.ControlDarkDark
        Me.dataGEO_Axis.Location = New System.Drawing.Point(13, 28)
        Me.dataGEO_Axis.MultiSelect = False
        Me.dataGEO_Axis.Name = "dataGEO_Axis"
        Me.dataGEO_Axis.RowHeadersVisible = False
        Me.dataGEO_Axis.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.CellSelect
        Me.dataGEO_Axis.Size = New System.Drawing.Size(302, 244)
        Me.dataGEO_Axis.TabIndex = 11
        '
        'Column3
        '
        Me.Column3.HeaderText = "STT"
        Me.Column3.Name = "Column3"
        Me.Column3.ReadOnly = True
        Me.Column3.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        Me.Column3.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.Column3.Width = 40
        '
        'Column6
        '
        Me.Column6.HeaderText = "Nhịp (mm)"
        Me.Column6.Name = "Column6"
        Me.Column6.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        Me.Column6.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.Column6.Width = 70
        '
        'Column2
        '
        Me.Column2.HeaderText = "B (mm)"
        Me.Column2.Name = "Column2"
        Me.Column2.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        Me.Column2.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.Column2.Width = 50
        '
        'Column4
        '
        Me.Column4.HeaderText = "H (mm)"
        Me.Column4.Name = "Column4"
        Me.Column4.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        Me.Column4.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.Column4.Width = 50
        '
        'Column5
        '
        Me.Column5.HeaderText = "B1 (mm)"
        Me.Column5.Name = "Column5"
        Me.Column5.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        Me.Column5.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.Column5.Width = 60
        '
        'butDx
        '
        Me.butDx.Location = New System.Drawing.Point(924, 207)
        Me.butDx.Name = "butDx"
        Me.butDx.Size = New System.Drawing.Size(60, 107)
        Me.butDx.TabIndex = 15
        Me.butDx.Text = "Lệch trục B1"
        Me.butDx.UseVisualStyleBackColor = True
        '
        'butBH
        '
        Me.butBH.Location = New System.Drawing.Point(924, 334)
        Me.butBH.Name = "butBH"
        Me.butBH.Size = New System.Drawing.Size(60, 38)
        Me.butBH.TabIndex = 14
        Me.butBH.Text = "B x H"
        Me.butBH.UseVisualStyleBackColor = True
        '
        'butAXIS_Add
        '
        Me.butAXIS_Add.Location = New System.Drawing.Point(908, 378)
        Me.butAXIS_Add.Name = "butAXIS_Add"
        Me.butAXIS_Add.Size = New System.Drawing.Size(88, 47)
        Me.butAXIS_Add.TabIndex = 13
        Me.butAXIS_Add.Text = "Bổ sung"
        Me.butAXIS_Add.UseVisualStyleBackColor = True
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.ForeColor = System.Drawing.Color.White
        Me.Label4.Location = New System.Drawing.Point(5, 9)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(161, 13)
        Me.Label4.TabIndex = 51
        Me.Label4.Text = "Lấy kích thước dầm từ mặt bằng"
        '
        'Panel1
        '
        Me.Panel1.BackColor = System.Drawing.Color.FromArgb(CType(CType(33, Byte), Integer), CType(CType(40, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.Panel1.Controls.Add(Me.Label4)
        Me.Panel1.Controls.Add(Me.btnThuNho)
        Me.Panel1.Controls.Add(Me.btnDong)
        Me.Panel1.ForeColor = System.Drawing.Color.White
        Me.Panel1.Location = New System.Drawing.Point(6, 7)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(664, 36)
        Me.Panel1.TabIndex = 58
        '
        'btnThuNho
        '
        Me.btnThuNho.BackColor = System.Drawing.Color.DarkGreen
        Me.btnThuNho.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnThuNho.ForeColor = System.Drawing.Color.Olive
        Me.btnThuNho.Location = New System.Drawing.Point(590, 6)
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
        Me.btnDong.Location = New System.Drawing.Point(626, 6)
        Me.btnDong.Name = "btnDong"
        Me.btnDong.Size = New System.Drawing.Size(30, 25)
        Me.btnDong.TabIndex = 37
        Me.btnDong.Text = "x"
        Me.btnDong.UseVisualStyleBackColor = False
        '
        'frmGetBeamDIM
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(59, Byte), Integer), CType(CType(68, Byte), Integer), CType(CType(83, Byte), Integer))
        Me.ClientSize = New System.Drawing.Size(680, 511)
        Me.Controls.Add(Me.butDx)
        Me.Controls.Add(Me.butSUP_Add)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.butAXIS_Add)
        Me.Controls.Add(Me.butBH)
        Me.Controls.Add(Me.GroupBox4)
        Me.Controls.Add(Me.butExit)
        Me.Controls.Add(Me.butSave)
        Me.Controls.Add(Me.butSave_Exit)
        Me.Controls.Add(Me.GroupBox3)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.GroupBox1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.Name = "frmGetBeamDIM"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "frmGetBeamDIM"
        Me.GroupBox4.ResumeLayout(False)
        Me.GroupBox4.PerformLayout()
        Me.GroupBox3.ResumeLayout(False)
        CType(Me.dataGEO_Sup, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.GroupBox1.ResumeLayout(False)
        CType(Me.dataGEO_Axis, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents GroupBox4 As System.Windows.Forms.GroupBox
    Friend WithEvents txtSPAN_Dx As System.Windows.Forms.TextBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents txtSPAN_H As System.Windows.Forms.TextBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents txtSPAN_B As System.Windows.Forms.TextBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents butExit As System.Windows.Forms.Button
    Friend WithEvents butSave As System.Windows.Forms.Button
    Friend WithEvents butSave_Exit As System.Windows.Forms.Button
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents butSUP_Add As System.Windows.Forms.Button
    Friend WithEvents butSUP_New As System.Windows.Forms.Button
    Friend WithEvents dataGEO_Sup As System.Windows.Forms.DataGridView
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents radPhuongY As System.Windows.Forms.RadioButton
    Friend WithEvents radPhuongX As System.Windows.Forms.RadioButton
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents butDx As System.Windows.Forms.Button
    Friend WithEvents butBH As System.Windows.Forms.Button
    Friend WithEvents butAXIS_Add As System.Windows.Forms.Button
    Friend WithEvents butAXIS_New As System.Windows.Forms.Button
    Friend WithEvents dataGEO_Axis As System.Windows.Forms.DataGridView
    Friend WithEvents DataGridViewTextBoxColumn1 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn2 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column1 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column3 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column6 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column2 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column4 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column5 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents btnThuNho As System.Windows.Forms.Button
    Friend WithEvents btnDong As System.Windows.Forms.Button
End Class
