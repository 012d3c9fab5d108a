<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ucChiTietCaukien
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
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
        Me.tableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel()
        Me.bDelete = New System.Windows.Forms.Button()
        Me.textBox5 = New System.Windows.Forms.TextBox()
        Me.textBox3 = New System.Windows.Forms.TextBox()
        Me.textBox2 = New System.Windows.Forms.TextBox()
        Me.Dai = New System.Windows.Forms.TextBox()
        Me.SoluongCK = New System.Windows.Forms.TextBox()
        Me.TenCK = New System.Windows.Forms.TextBox()
        Me.SH = New System.Windows.Forms.TextBox()
        Me.textBox1 = New System.Windows.Forms.TextBox()
        Me.textBox6 = New System.Windows.Forms.TextBox()
        Me.Goals = New System.Windows.Forms.TableLayoutPanel()
        Me.textBox4 = New System.Windows.Forms.TextBox()
        Me.tableLayoutPanel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'tableLayoutPanel1
        '
        Me.tableLayoutPanel1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.tableLayoutPanel1.AutoSize = True
        Me.tableLayoutPanel1.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.tableLayoutPanel1.BackColor = System.Drawing.SystemColors.Control
        Me.tableLayoutPanel1.ColumnCount = 5
        Me.tableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 180.0!))
        Me.tableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 210.0!))
        Me.tableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.tableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 150.0!))
        Me.tableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 150.0!))
        Me.tableLayoutPanel1.Controls.Add(Me.bDelete, 4, 0)
        Me.tableLayoutPanel1.Controls.Add(Me.textBox5, 4, 1)
        Me.tableLayoutPanel1.Controls.Add(Me.textBox3, 0, 1)
        Me.tableLayoutPanel1.Controls.Add(Me.textBox2, 1, 1)
        Me.tableLayoutPanel1.Controls.Add(Me.Dai, 2, 0)
        Me.tableLayoutPanel1.Controls.Add(Me.SoluongCK, 3, 0)
        Me.tableLayoutPanel1.Controls.Add(Me.TenCK, 1, 0)
        Me.tableLayoutPanel1.Controls.Add(Me.SH, 0, 0)
        Me.tableLayoutPanel1.Controls.Add(Me.textBox1, 3, 1)
        Me.tableLayoutPanel1.Controls.Add(Me.textBox6, 2, 1)
        Me.tableLayoutPanel1.Controls.Add(Me.Goals, 0, 2)
        Me.tableLayoutPanel1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tableLayoutPanel1.Location = New System.Drawing.Point(4, 4)
        Me.tableLayoutPanel1.Margin = New System.Windows.Forms.Padding(4)
        Me.tableLayoutPanel1.MinimumSize = New System.Drawing.Size(0, 100)
        Me.tableLayoutPanel1.Name = "tableLayoutPanel1"
        Me.tableLayoutPanel1.RowCount = 3
        Me.tableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 40.0!))
        Me.tableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 40.0!))
        Me.tableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.tableLayoutPanel1.Size = New System.Drawing.Size(969, 100)
        Me.tableLayoutPanel1.TabIndex = 19
        '
        'bDelete
        '
        Me.bDelete.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.bDelete.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.bDelete.ForeColor = System.Drawing.Color.Red
        Me.bDelete.Location = New System.Drawing.Point(822, 3)
        Me.bDelete.Name = "bDelete"
        Me.bDelete.Size = New System.Drawing.Size(144, 34)
        Me.bDelete.TabIndex = 21
        Me.bDelete.Text = "Delete"
        Me.bDelete.UseVisualStyleBackColor = True
        '
        'textBox5
        '
        Me.textBox5.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.textBox5.BackColor = System.Drawing.SystemColors.Control
        Me.textBox5.Location = New System.Drawing.Point(822, 43)
        Me.textBox5.Margin = New System.Windows.Forms.Padding(3, 3, 10, 3)
        Me.textBox5.Multiline = True
        Me.textBox5.Name = "textBox5"
        Me.textBox5.Size = New System.Drawing.Size(137, 34)
        Me.textBox5.TabIndex = 19
        Me.textBox5.Text = "Toàn bộ"
        Me.textBox5.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'textBox3
        '
        Me.textBox3.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.textBox3.BackColor = System.Drawing.SystemColors.Control
        Me.textBox3.Location = New System.Drawing.Point(10, 43)
        Me.textBox3.Margin = New System.Windows.Forms.Padding(10, 3, 3, 3)
        Me.textBox3.Multiline = True
        Me.textBox3.Name = "textBox3"
        Me.textBox3.Size = New System.Drawing.Size(167, 34)
        Me.textBox3.TabIndex = 17
        Me.textBox3.Text = "Số hiệu"
        Me.textBox3.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'textBox2
        '
        Me.textBox2.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.textBox2.BackColor = System.Drawing.SystemColors.Control
        Me.textBox2.Location = New System.Drawing.Point(183, 43)
        Me.textBox2.Multiline = True
        Me.textBox2.Name = "textBox2"
        Me.textBox2.Size = New System.Drawing.Size(204, 34)
        Me.textBox2.TabIndex = 16
        Me.textBox2.Text = "Hình dáng"
        Me.textBox2.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Dai
        '
        Me.Dai.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.Dai.BackColor = System.Drawing.SystemColors.Control
        Me.Dai.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.Dai.Location = New System.Drawing.Point(400, 3)
        Me.Dai.Margin = New System.Windows.Forms.Padding(10, 3, 3, 3)
        Me.Dai.Multiline = True
        Me.Dai.Name = "Dai"
        Me.Dai.Size = New System.Drawing.Size(266, 34)
        Me.Dai.TabIndex = 12
        Me.Dai.Text = "Số lượng: "
        Me.Dai.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'SoluongCK
        '
        Me.SoluongCK.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.SoluongCK.Location = New System.Drawing.Point(672, 3)
        Me.SoluongCK.Margin = New System.Windows.Forms.Padding(3, 3, 10, 3)
        Me.SoluongCK.Name = "SoluongCK"
        Me.SoluongCK.Size = New System.Drawing.Size(137, 26)
        Me.SoluongCK.TabIndex = 13
        '
        'TenCK
        '
        Me.TenCK.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TenCK.Location = New System.Drawing.Point(183, 3)
        Me.TenCK.Name = "TenCK"
        Me.TenCK.Size = New System.Drawing.Size(204, 26)
        Me.TenCK.TabIndex = 14
        '
        'SH
        '
        Me.SH.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.SH.BackColor = System.Drawing.SystemColors.Control
        Me.SH.Location = New System.Drawing.Point(10, 3)
        Me.SH.Margin = New System.Windows.Forms.Padding(10, 3, 3, 3)
        Me.SH.Multiline = True
        Me.SH.Name = "SH"
        Me.SH.Size = New System.Drawing.Size(167, 34)
        Me.SH.TabIndex = 9
        Me.SH.Text = "Cấu kiện: "
        Me.SH.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'textBox1
        '
        Me.textBox1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.textBox1.BackColor = System.Drawing.SystemColors.Control
        Me.textBox1.Location = New System.Drawing.Point(672, 43)
        Me.textBox1.Multiline = True
        Me.textBox1.Name = "textBox1"
        Me.textBox1.Size = New System.Drawing.Size(144, 34)
        Me.textBox1.TabIndex = 15
        Me.textBox1.Text = "1 CK"
        Me.textBox1.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'textBox6
        '
        Me.textBox6.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.textBox6.BackColor = System.Drawing.SystemColors.Control
        Me.textBox6.Location = New System.Drawing.Point(393, 43)
        Me.textBox6.Multiline = True
        Me.textBox6.Name = "textBox6"
        Me.textBox6.Size = New System.Drawing.Size(273, 34)
        Me.textBox6.TabIndex = 20
        Me.textBox6.Text = "Chiều dài"
        Me.textBox6.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Goals
        '
        Me.Goals.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Goals.AutoSize = True
        Me.Goals.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.Goals.ColumnCount = 1
        Me.tableLayoutPanel1.SetColumnSpan(Me.Goals, 10)
        Me.Goals.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.Goals.Location = New System.Drawing.Point(0, 80)
        Me.Goals.Margin = New System.Windows.Forms.Padding(0)
        Me.Goals.MinimumSize = New System.Drawing.Size(0, 20)
        Me.Goals.Name = "Goals"
        Me.Goals.RowCount = 1
        Me.Goals.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.Goals.Size = New System.Drawing.Size(969, 20)
        Me.Goals.TabIndex = 22
        '
        'textBox4
        '
        Me.textBox4.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.textBox4.BackColor = System.Drawing.SystemColors.Control
        Me.textBox4.Enabled = False
        Me.textBox4.Location = New System.Drawing.Point(389, 39)
        Me.textBox4.Multiline = True
        Me.textBox4.Name = "textBox4"
        Me.textBox4.Size = New System.Drawing.Size(279, 42)
        Me.textBox4.TabIndex = 20
        Me.textBox4.Text = "Chiều dài"
        Me.textBox4.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'ucChiTietCaukien
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(9.0!, 20.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.AutoSize = True
        Me.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.BackColor = System.Drawing.SystemColors.ButtonShadow
        Me.Controls.Add(Me.tableLayoutPanel1)
        Me.Controls.Add(Me.textBox4)
        Me.MinimumSize = New System.Drawing.Size(0, 80)
        Me.Name = "ucChiTietCaukien"
        Me.Size = New System.Drawing.Size(977, 108)
        Me.tableLayoutPanel1.ResumeLayout(False)
        Me.tableLayoutPanel1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Private WithEvents tableLayoutPanel1 As System.Windows.Forms.TableLayoutPanel
    Private WithEvents textBox5 As System.Windows.Forms.TextBox
    Private WithEvents textBox3 As System.Windows.Forms.TextBox
    Private WithEvents textBox2 As System.Windows.Forms.TextBox
    Private WithEvents Dai As System.Windows.Forms.TextBox
    Private WithEvents SH As System.Windows.Forms.TextBox
    Private WithEvents textBox1 As System.Windows.Forms.TextBox
    Private WithEvents textBox6 As System.Windows.Forms.TextBox
    Private WithEvents textBox4 As System.Windows.Forms.TextBox
    Public WithEvents bDelete As System.Windows.Forms.Button
    Public WithEvents SoluongCK As System.Windows.Forms.TextBox
    Public WithEvents TenCK As System.Windows.Forms.TextBox
    Public WithEvents Goals As System.Windows.Forms.TableLayoutPanel
End Class
