<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmQuick_PFD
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmQuick_PFD))
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.txtCy = New System.Windows.Forms.TextBox()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.txtCx = New System.Windows.Forms.TextBox()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.txtPilecap_Thick = New System.Windows.Forms.TextBox()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.txtPile_Cap_Dis = New System.Windows.Forms.TextBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.txtPile_Dis = New System.Windows.Forms.TextBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.cboPile_Cols = New System.Windows.Forms.ComboBox()
        Me.cboPile_Rows = New System.Windows.Forms.ComboBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.cboPILE_Section_Type = New System.Windows.Forms.ComboBox()
        Me.txtPILE_Section_Size = New System.Windows.Forms.TextBox()
        Me.Label19 = New System.Windows.Forms.Label()
        Me.Label20 = New System.Windows.Forms.Label()
        Me.Button6 = New System.Windows.Forms.Button()
        Me.btn_DongY = New System.Windows.Forms.Button()
        Me.GroupBox3.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.SuspendLayout()
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.txtCy)
        Me.GroupBox3.Controls.Add(Me.Label8)
        Me.GroupBox3.Controls.Add(Me.txtCx)
        Me.GroupBox3.Controls.Add(Me.Label7)
        Me.GroupBox3.ForeColor = System.Drawing.Color.White
        Me.GroupBox3.Location = New System.Drawing.Point(5, 233)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(256, 76)
        Me.GroupBox3.TabIndex = 26
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "Thông tin cột"
        '
        'txtCy
        '
        Me.txtCy.Location = New System.Drawing.Point(195, 47)
        Me.txtCy.Name = "txtCy"
        Me.txtCy.Size = New System.Drawing.Size(51, 20)
        Me.txtCy.TabIndex = 20
        Me.txtCy.Text = "220"
        Me.txtCy.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(14, 50)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(81, 13)
        Me.Label8.TabIndex = 19
        Me.Label8.Text = "- Cạnh Cy (mm):"
        '
        'txtCx
        '
        Me.txtCx.Location = New System.Drawing.Point(195, 20)
        Me.txtCx.Name = "txtCx"
        Me.txtCx.Size = New System.Drawing.Size(51, 20)
        Me.txtCx.TabIndex = 18
        Me.txtCx.Text = "220"
        Me.txtCx.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(14, 23)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(81, 13)
        Me.Label7.TabIndex = 17
        Me.Label7.Text = "- Cạnh Cx (mm):"
        '
        'txtPilecap_Thick
        '
        Me.txtPilecap_Thick.Location = New System.Drawing.Point(195, 24)
        Me.txtPilecap_Thick.Name = "txtPilecap_Thick"
        Me.txtPilecap_Thick.Size = New System.Drawing.Size(51, 20)
        Me.txtPilecap_Thick.TabIndex = 18
        Me.txtPilecap_Thick.Text = "800"
        Me.txtPilecap_Thick.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(3, 27)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(115, 13)
        Me.Label6.TabIndex = 17
        Me.Label6.Text = "- Chiều cao đài H(mm):"
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.txtPilecap_Thick)
        Me.GroupBox1.Controls.Add(Me.Label6)
        Me.GroupBox1.Controls.Add(Me.txtPile_Cap_Dis)
        Me.GroupBox1.Controls.Add(Me.Label4)
        Me.GroupBox1.Controls.Add(Me.txtPile_Dis)
        Me.GroupBox1.Controls.Add(Me.Label3)
        Me.GroupBox1.Controls.Add(Me.cboPile_Cols)
        Me.GroupBox1.Controls.Add(Me.cboPile_Rows)
        Me.GroupBox1.Controls.Add(Me.Label2)
        Me.GroupBox1.Controls.Add(Me.Label1)
        Me.GroupBox1.Controls.Add(Me.cboPILE_Section_Type)
        Me.GroupBox1.Controls.Add(Me.txtPILE_Section_Size)
        Me.GroupBox1.Controls.Add(Me.Label19)
        Me.GroupBox1.Controls.Add(Me.Label20)
        Me.GroupBox1.ForeColor = System.Drawing.Color.White
        Me.GroupBox1.Location = New System.Drawing.Point(5, 10)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(256, 219)
        Me.GroupBox1.TabIndex = 22
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Thông tin đài, cọc trong đài"
        '
        'txtPile_Cap_Dis
        '
        Me.txtPile_Cap_Dis.Location = New System.Drawing.Point(195, 189)
        Me.txtPile_Cap_Dis.Name = "txtPile_Cap_Dis"
        Me.txtPile_Cap_Dis.Size = New System.Drawing.Size(51, 20)
        Me.txtPile_Cap_Dis.TabIndex = 24
        Me.txtPile_Cap_Dis.Text = "150"
        Me.txtPile_Cap_Dis.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(3, 192)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(172, 13)
        Me.Label4.TabIndex = 23
        Me.Label4.Text = "- Khoảng từ mép cọc đến mép đài:"
        '
        'txtPile_Dis
        '
        Me.txtPile_Dis.Location = New System.Drawing.Point(195, 162)
        Me.txtPile_Dis.Name = "txtPile_Dis"
        Me.txtPile_Dis.Size = New System.Drawing.Size(51, 20)
        Me.txtPile_Dis.TabIndex = 22
        Me.txtPile_Dis.Text = "750"
        Me.txtPile_Dis.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(3, 164)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(145, 13)
        Me.Label3.TabIndex = 21
        Me.Label3.Text = "- Khoảng cách giữa các cọc:"
        '
        'cboPile_Cols
        '
        Me.cboPile_Cols.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboPile_Cols.FormattingEnabled = True
        Me.cboPile_Cols.Items.AddRange(New Object() {"1", "2", "3", "4", "5"})
        Me.cboPile_Cols.Location = New System.Drawing.Point(195, 134)
        Me.cboPile_Cols.Name = "cboPile_Cols"
        Me.cboPile_Cols.Size = New System.Drawing.Size(51, 21)
        Me.cboPile_Cols.TabIndex = 20
        '
        'cboPile_Rows
        '
        Me.cboPile_Rows.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboPile_Rows.FormattingEnabled = True
        Me.cboPile_Rows.Items.AddRange(New Object() {"1", "2", "3", "4", "5"})
        Me.cboPile_Rows.Location = New System.Drawing.Point(195, 106)
        Me.cboPile_Rows.Name = "cboPile_Rows"
        Me.cboPile_Rows.Size = New System.Drawing.Size(51, 21)
        Me.cboPile_Rows.TabIndex = 18
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(3, 137)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(47, 13)
        Me.Label2.TabIndex = 19
        Me.Label2.Text = "- Số cột:"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(3, 109)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(56, 13)
        Me.Label1.TabIndex = 17
        Me.Label1.Text = "- Số hàng:"
        '
        'cboPILE_Section_Type
        '
        Me.cboPILE_Section_Type.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboPILE_Section_Type.FormattingEnabled = True
        Me.cboPILE_Section_Type.Location = New System.Drawing.Point(134, 51)
        Me.cboPILE_Section_Type.Name = "cboPILE_Section_Type"
        Me.cboPILE_Section_Type.Size = New System.Drawing.Size(112, 21)
        Me.cboPILE_Section_Type.TabIndex = 14
        '
        'txtPILE_Section_Size
        '
        Me.txtPILE_Section_Size.Location = New System.Drawing.Point(195, 79)
        Me.txtPILE_Section_Size.Name = "txtPILE_Section_Size"
        Me.txtPILE_Section_Size.Size = New System.Drawing.Size(51, 20)
        Me.txtPILE_Section_Size.TabIndex = 16
        Me.txtPILE_Section_Size.Text = "250"
        Me.txtPILE_Section_Size.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label19
        '
        Me.Label19.AutoSize = True
        Me.Label19.Location = New System.Drawing.Point(3, 55)
        Me.Label19.Name = "Label19"
        Me.Label19.Size = New System.Drawing.Size(76, 13)
        Me.Label19.TabIndex = 13
        Me.Label19.Text = "- Loại tiết diện:"
        '
        'Label20
        '
        Me.Label20.AutoSize = True
        Me.Label20.Location = New System.Drawing.Point(3, 82)
        Me.Label20.Name = "Label20"
        Me.Label20.Size = New System.Drawing.Size(94, 13)
        Me.Label20.TabIndex = 15
        Me.Label20.Text = "- Kích thước (mm):"
        '
        'Button6
        '
        Me.Button6.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Button6.ForeColor = System.Drawing.Color.White
        Me.Button6.Image = CType(resources.GetObject("Button6.Image"), System.Drawing.Image)
        Me.Button6.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.Button6.Location = New System.Drawing.Point(144, 321)
        Me.Button6.Name = "Button6"
        Me.Button6.Size = New System.Drawing.Size(84, 40)
        Me.Button6.TabIndex = 61
        Me.Button6.Text = "Đóng"
        Me.Button6.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.Button6.UseVisualStyleBackColor = True
        '
        'btn_DongY
        '
        Me.btn_DongY.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btn_DongY.ForeColor = System.Drawing.Color.White
        Me.btn_DongY.Image = My.Resources.Resources.Apply35
        Me.btn_DongY.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btn_DongY.Location = New System.Drawing.Point(38, 321)
        Me.btn_DongY.Name = "btn_DongY"
        Me.btn_DongY.Size = New System.Drawing.Size(84, 40)
        Me.btn_DongY.TabIndex = 62
        Me.btn_DongY.Text = "Đồng ý"
        Me.btn_DongY.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.btn_DongY.UseVisualStyleBackColor = True
        '
        'frmQuick_PFD
        '
        Me.AcceptButton = Me.btn_DongY
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(59, Byte), Integer), CType(CType(68, Byte), Integer), CType(CType(83, Byte), Integer))
        Me.ClientSize = New System.Drawing.Size(266, 373)
        Me.Controls.Add(Me.btn_DongY)
        Me.Controls.Add(Me.Button6)
        Me.Controls.Add(Me.GroupBox3)
        Me.Controls.Add(Me.GroupBox1)
        Me.Name = "frmQuick_PFD"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Khai báo nhanh đài cọc"
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox3.PerformLayout()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents txtCy As System.Windows.Forms.TextBox
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents txtCx As System.Windows.Forms.TextBox
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents txtPilecap_Thick As System.Windows.Forms.TextBox
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents txtPile_Cap_Dis As System.Windows.Forms.TextBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents txtPile_Dis As System.Windows.Forms.TextBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents cboPile_Cols As System.Windows.Forms.ComboBox
    Friend WithEvents cboPile_Rows As System.Windows.Forms.ComboBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents cboPILE_Section_Type As System.Windows.Forms.ComboBox
    Friend WithEvents txtPILE_Section_Size As System.Windows.Forms.TextBox
    Friend WithEvents Label19 As System.Windows.Forms.Label
    Friend WithEvents Label20 As System.Windows.Forms.Label
    Friend WithEvents Button6 As System.Windows.Forms.Button
    Friend WithEvents btn_DongY As System.Windows.Forms.Button
End Class
