<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class TaoThepFrm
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
        Me.tabControl = New System.Windows.Forms.TabControl()
        Me.tabPage1 = New System.Windows.Forms.TabPage()
        Me.TKT = New System.Windows.Forms.GroupBox()
        Me.PN = New System.Windows.Forms.Panel()
        Me.Goals = New System.Windows.Forms.FlowLayoutPanel()
        Me.groupBox2 = New System.Windows.Forms.GroupBox()
        Me.tableLayoutPanel5 = New System.Windows.Forms.TableLayoutPanel()
        Me.bAddThep = New System.Windows.Forms.Button()
        Me.tableLayoutPanel2 = New System.Windows.Forms.TableLayoutPanel()
        Me.label11 = New System.Windows.Forms.Label()
        Me.L7 = New System.Windows.Forms.TextBox()
        Me.L4 = New System.Windows.Forms.TextBox()
        Me.L3 = New System.Windows.Forms.TextBox()
        Me.L2 = New System.Windows.Forms.TextBox()
        Me.label5 = New System.Windows.Forms.Label()
        Me.label6 = New System.Windows.Forms.Label()
        Me.label7 = New System.Windows.Forms.Label()
        Me.label8 = New System.Windows.Forms.Label()
        Me.L1 = New System.Windows.Forms.TextBox()
        Me.label9 = New System.Windows.Forms.Label()
        Me.label10 = New System.Windows.Forms.Label()
        Me.L5 = New System.Windows.Forms.TextBox()
        Me.L6 = New System.Windows.Forms.TextBox()
        Me.R = New System.Windows.Forms.TextBox()
        Me.label15 = New System.Windows.Forms.Label()
        Me.M = New System.Windows.Forms.TextBox()
        Me.label13 = New System.Windows.Forms.Label()
        Me.label12 = New System.Windows.Forms.Label()
        Me.D = New System.Windows.Forms.TextBox()
        Me.tableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel()
        Me.DAI = New System.Windows.Forms.TextBox()
        Me.bUpdateThep = New System.Windows.Forms.Button()
        Me.SL1 = New System.Windows.Forms.TextBox()
        Me.DK = New System.Windows.Forms.TextBox()
        Me.label4 = New System.Windows.Forms.Label()
        Me.label1 = New System.Windows.Forms.Label()
        Me.label2 = New System.Windows.Forms.Label()
        Me.label3 = New System.Windows.Forms.Label()
        Me.SH = New System.Windows.Forms.TextBox()
        Me.bDeleteThep = New System.Windows.Forms.Button()
        Me.bChonThep = New System.Windows.Forms.Button()
        Me.groupBox1 = New System.Windows.Forms.GroupBox()
        Me.tableLayoutPanel3 = New System.Windows.Forms.TableLayoutPanel()
        Me.label18 = New System.Windows.Forms.Label()
        Me.label19 = New System.Windows.Forms.Label()
        Me.TenCK = New System.Windows.Forms.TextBox()
        Me.tableLayoutPanel4 = New System.Windows.Forms.TableLayoutPanel()
        Me.bDeleteCK = New System.Windows.Forms.Button()
        Me.bAddCK = New System.Windows.Forms.Button()
        Me.SoluongCK = New System.Windows.Forms.ComboBox()
        Me.flowLayoutPanel1 = New System.Windows.Forms.FlowLayoutPanel()
        Me.bExit = New System.Windows.Forms.Button()
        Me.bDraw = New System.Windows.Forms.Button()
        Me.bReadTable = New System.Windows.Forms.Button()
        Me.bReadSteel = New System.Windows.Forms.Button()
        Me.Button7 = New System.Windows.Forms.Button()
        Me.statusStrip1 = New System.Windows.Forms.StatusStrip()
        Me.DateBuild = New System.Windows.Forms.ToolStripStatusLabel()
        Me.tabControl.SuspendLayout()
        Me.tabPage1.SuspendLayout()
        Me.TKT.SuspendLayout()
        Me.PN.SuspendLayout()
        Me.groupBox2.SuspendLayout()
        Me.tableLayoutPanel5.SuspendLayout()
        Me.tableLayoutPanel2.SuspendLayout()
        Me.tableLayoutPanel1.SuspendLayout()
        Me.groupBox1.SuspendLayout()
        Me.tableLayoutPanel3.SuspendLayout()
        Me.tableLayoutPanel4.SuspendLayout()
        Me.flowLayoutPanel1.SuspendLayout()
        Me.statusStrip1.SuspendLayout()
        Me.SuspendLayout()
        '
        'tabControl
        '
        Me.tabControl.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.tabControl.Controls.Add(Me.tabPage1)
        Me.tabControl.Location = New System.Drawing.Point(17, 19)
        Me.tabControl.Name = "tabControl"
        Me.tabControl.SelectedIndex = 0
        Me.tabControl.Size = New System.Drawing.Size(1004, 518)
        Me.tabControl.TabIndex = 6
        '
        'tabPage1
        '
        Me.tabPage1.BackColor = System.Drawing.Color.FromArgb(CType(CType(59, Byte), Integer), CType(CType(68, Byte), Integer), CType(CType(83, Byte), Integer))
        Me.tabPage1.Controls.Add(Me.TKT)
        Me.tabPage1.Controls.Add(Me.groupBox2)
        Me.tabPage1.Controls.Add(Me.groupBox1)
        Me.tabPage1.Location = New System.Drawing.Point(4, 22)
        Me.tabPage1.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.tabPage1.Name = "tabPage1"
        Me.tabPage1.Size = New System.Drawing.Size(996, 492)
        Me.tabPage1.TabIndex = 2
        Me.tabPage1.Text = "Thông tin thép"
        '
        'TKT
        '
        Me.TKT.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TKT.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.TKT.Controls.Add(Me.PN)
        Me.TKT.ForeColor = System.Drawing.Color.White
        Me.TKT.Location = New System.Drawing.Point(264, 5)
        Me.TKT.Margin = New System.Windows.Forms.Padding(2)
        Me.TKT.Name = "TKT"
        Me.TKT.Padding = New System.Windows.Forms.Padding(2)
        Me.TKT.Size = New System.Drawing.Size(727, 485)
        Me.TKT.TabIndex = 2
        Me.TKT.TabStop = False
        Me.TKT.Text = "Thống kê thép"
        '
        'PN
        '
        Me.PN.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.PN.AutoScroll = True
        Me.PN.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.PN.Controls.Add(Me.Goals)
        Me.PN.Location = New System.Drawing.Point(4, 16)
        Me.PN.Margin = New System.Windows.Forms.Padding(2)
        Me.PN.Name = "PN"
        Me.PN.Size = New System.Drawing.Size(719, 465)
        Me.PN.TabIndex = 6
        '
        'Goals
        '
        Me.Goals.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Goals.AutoScroll = True
        Me.Goals.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.Goals.FlowDirection = System.Windows.Forms.FlowDirection.TopDown
        Me.Goals.Location = New System.Drawing.Point(2, 9)
        Me.Goals.Margin = New System.Windows.Forms.Padding(2)
        Me.Goals.Name = "Goals"
        Me.Goals.Padding = New System.Windows.Forms.Padding(0, 0, 23, 0)
        Me.Goals.Size = New System.Drawing.Size(715, 454)
        Me.Goals.TabIndex = 0
        Me.Goals.WrapContents = False
        '
        'groupBox2
        '
        Me.groupBox2.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.groupBox2.Controls.Add(Me.tableLayoutPanel5)
        Me.groupBox2.Controls.Add(Me.tableLayoutPanel2)
        Me.groupBox2.Controls.Add(Me.tableLayoutPanel1)
        Me.groupBox2.Controls.Add(Me.bChonThep)
        Me.groupBox2.ForeColor = System.Drawing.Color.White
        Me.groupBox2.Location = New System.Drawing.Point(11, 96)
        Me.groupBox2.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.groupBox2.Name = "groupBox2"
        Me.groupBox2.Padding = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.groupBox2.Size = New System.Drawing.Size(239, 390)
        Me.groupBox2.TabIndex = 1
        Me.groupBox2.TabStop = False
        Me.groupBox2.Text = "Chi tiết thép"
        '
        'tableLayoutPanel5
        '
        Me.tableLayoutPanel5.ColumnCount = 1
        Me.tableLayoutPanel5.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.tableLayoutPanel5.Controls.Add(Me.bAddThep, 0, 0)
        Me.tableLayoutPanel5.Location = New System.Drawing.Point(145, 19)
        Me.tableLayoutPanel5.Margin = New System.Windows.Forms.Padding(2)
        Me.tableLayoutPanel5.Name = "tableLayoutPanel5"
        Me.tableLayoutPanel5.RowCount = 2
        Me.tableLayoutPanel5.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.tableLayoutPanel5.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.tableLayoutPanel5.Size = New System.Drawing.Size(77, 43)
        Me.tableLayoutPanel5.TabIndex = 16
        '
        'bAddThep
        '
        Me.bAddThep.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.bAddThep.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.bAddThep.ForeColor = System.Drawing.Color.FromArgb(CType(CType(33, Byte), Integer), CType(CType(40, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.bAddThep.Location = New System.Drawing.Point(2, 2)
        Me.bAddThep.Margin = New System.Windows.Forms.Padding(2)
        Me.bAddThep.Name = "bAddThep"
        Me.tableLayoutPanel5.SetRowSpan(Me.bAddThep, 2)
        Me.bAddThep.Size = New System.Drawing.Size(73, 39)
        Me.bAddThep.TabIndex = 4
        Me.bAddThep.Text = "Thêm"
        Me.bAddThep.UseVisualStyleBackColor = True
        '
        'tableLayoutPanel2
        '
        Me.tableLayoutPanel2.ColumnCount = 2
        Me.tableLayoutPanel2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 80.0!))
        Me.tableLayoutPanel2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.tableLayoutPanel2.Controls.Add(Me.label11, 0, 6)
        Me.tableLayoutPanel2.Controls.Add(Me.L7, 1, 6)
        Me.tableLayoutPanel2.Controls.Add(Me.L4, 1, 3)
        Me.tableLayoutPanel2.Controls.Add(Me.L3, 1, 2)
        Me.tableLayoutPanel2.Controls.Add(Me.L2, 1, 1)
        Me.tableLayoutPanel2.Controls.Add(Me.label5, 0, 3)
        Me.tableLayoutPanel2.Controls.Add(Me.label6, 0, 0)
        Me.tableLayoutPanel2.Controls.Add(Me.label7, 0, 1)
        Me.tableLayoutPanel2.Controls.Add(Me.label8, 0, 2)
        Me.tableLayoutPanel2.Controls.Add(Me.L1, 1, 0)
        Me.tableLayoutPanel2.Controls.Add(Me.label9, 0, 4)
        Me.tableLayoutPanel2.Controls.Add(Me.label10, 0, 5)
        Me.tableLayoutPanel2.Controls.Add(Me.L5, 1, 4)
        Me.tableLayoutPanel2.Controls.Add(Me.L6, 1, 5)
        Me.tableLayoutPanel2.Controls.Add(Me.R, 1, 9)
        Me.tableLayoutPanel2.Controls.Add(Me.label15, 0, 9)
        Me.tableLayoutPanel2.Controls.Add(Me.M, 1, 8)
        Me.tableLayoutPanel2.Controls.Add(Me.label13, 0, 8)
        Me.tableLayoutPanel2.Controls.Add(Me.label12, 0, 7)
        Me.tableLayoutPanel2.Controls.Add(Me.D, 1, 7)
        Me.tableLayoutPanel2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tableLayoutPanel2.Location = New System.Drawing.Point(10, 162)
        Me.tableLayoutPanel2.Margin = New System.Windows.Forms.Padding(6)
        Me.tableLayoutPanel2.Name = "tableLayoutPanel2"
        Me.tableLayoutPanel2.RowCount = 10
        Me.tableLayoutPanel2.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 10.0004!))
        Me.tableLayoutPanel2.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 10.0004!))
        Me.tableLayoutPanel2.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 10.0004!))
        Me.tableLayoutPanel2.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 10.0004!))
        Me.tableLayoutPanel2.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 10.0004!))
        Me.tableLayoutPanel2.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 10.0004!))
        Me.tableLayoutPanel2.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 10.0004!))
        Me.tableLayoutPanel2.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 10.0004!))
        Me.tableLayoutPanel2.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 10.0004!))
        Me.tableLayoutPanel2.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 9.996402!))
        Me.tableLayoutPanel2.Size = New System.Drawing.Size(211, 205)
        Me.tableLayoutPanel2.TabIndex = 4
        '
        'label11
        '
        Me.label11.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.label11.AutoSize = True
        Me.label11.ForeColor = System.Drawing.Color.White
        Me.label11.Location = New System.Drawing.Point(6, 120)
        Me.label11.Margin = New System.Windows.Forms.Padding(6, 0, 6, 0)
        Me.label11.Name = "label11"
        Me.label11.Size = New System.Drawing.Size(19, 20)
        Me.label11.TabIndex = 32
        Me.label11.Text = "L7"
        Me.label11.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'L7
        '
        Me.L7.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.L7.Location = New System.Drawing.Point(82, 122)
        Me.L7.Margin = New System.Windows.Forms.Padding(2)
        Me.L7.Name = "L7"
        Me.L7.Size = New System.Drawing.Size(127, 20)
        Me.L7.TabIndex = 31
        '
        'L4
        '
        Me.L4.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.L4.Location = New System.Drawing.Point(82, 62)
        Me.L4.Margin = New System.Windows.Forms.Padding(2)
        Me.L4.Name = "L4"
        Me.L4.Size = New System.Drawing.Size(127, 20)
        Me.L4.TabIndex = 12
        '
        'L3
        '
        Me.L3.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.L3.Location = New System.Drawing.Point(82, 42)
        Me.L3.Margin = New System.Windows.Forms.Padding(2)
        Me.L3.Name = "L3"
        Me.L3.Size = New System.Drawing.Size(127, 20)
        Me.L3.TabIndex = 11
        '
        'L2
        '
        Me.L2.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.L2.Location = New System.Drawing.Point(82, 22)
        Me.L2.Margin = New System.Windows.Forms.Padding(2)
        Me.L2.Name = "L2"
        Me.L2.Size = New System.Drawing.Size(127, 20)
        Me.L2.TabIndex = 10
        '
        'label5
        '
        Me.label5.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.label5.AutoSize = True
        Me.label5.ForeColor = System.Drawing.Color.White
        Me.label5.Location = New System.Drawing.Point(6, 60)
        Me.label5.Margin = New System.Windows.Forms.Padding(6, 0, 6, 0)
        Me.label5.Name = "label5"
        Me.label5.Size = New System.Drawing.Size(19, 20)
        Me.label5.TabIndex = 7
        Me.label5.Text = "L4"
        Me.label5.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'label6
        '
        Me.label6.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.label6.AutoSize = True
        Me.label6.ForeColor = System.Drawing.Color.White
        Me.label6.Location = New System.Drawing.Point(6, 0)
        Me.label6.Margin = New System.Windows.Forms.Padding(6, 0, 6, 0)
        Me.label6.Name = "label6"
        Me.label6.Size = New System.Drawing.Size(19, 20)
        Me.label6.TabIndex = 0
        Me.label6.Text = "L1"
        Me.label6.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'label7
        '
        Me.label7.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.label7.AutoSize = True
        Me.label7.ForeColor = System.Drawing.Color.White
        Me.label7.Location = New System.Drawing.Point(6, 20)
        Me.label7.Margin = New System.Windows.Forms.Padding(6, 0, 6, 0)
        Me.label7.Name = "label7"
        Me.label7.Size = New System.Drawing.Size(19, 20)
        Me.label7.TabIndex = 1
        Me.label7.Text = "L2"
        Me.label7.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'label8
        '
        Me.label8.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.label8.AutoSize = True
        Me.label8.ForeColor = System.Drawing.Color.White
        Me.label8.Location = New System.Drawing.Point(6, 40)
        Me.label8.Margin = New System.Windows.Forms.Padding(6, 0, 6, 0)
        Me.label8.Name = "label8"
        Me.label8.Size = New System.Drawing.Size(19, 20)
        Me.label8.TabIndex = 2
        Me.label8.Text = "L3"
        Me.label8.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'L1
        '
        Me.L1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.L1.Location = New System.Drawing.Point(82, 2)
        Me.L1.Margin = New System.Windows.Forms.Padding(2)
        Me.L1.Name = "L1"
        Me.L1.Size = New System.Drawing.Size(127, 20)
        Me.L1.TabIndex = 9
        '
        'label9
        '
        Me.label9.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.label9.AutoSize = True
        Me.label9.ForeColor = System.Drawing.Color.White
        Me.label9.Location = New System.Drawing.Point(6, 80)
        Me.label9.Margin = New System.Windows.Forms.Padding(6, 0, 6, 0)
        Me.label9.Name = "label9"
        Me.label9.Size = New System.Drawing.Size(19, 20)
        Me.label9.TabIndex = 16
        Me.label9.Text = "L5"
        Me.label9.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'label10
        '
        Me.label10.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.label10.AutoSize = True
        Me.label10.ForeColor = System.Drawing.Color.White
        Me.label10.Location = New System.Drawing.Point(6, 100)
        Me.label10.Margin = New System.Windows.Forms.Padding(6, 0, 6, 0)
        Me.label10.Name = "label10"
        Me.label10.Size = New System.Drawing.Size(19, 20)
        Me.label10.TabIndex = 17
        Me.label10.Text = "L6"
        Me.label10.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'L5
        '
        Me.L5.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.L5.Location = New System.Drawing.Point(82, 82)
        Me.L5.Margin = New System.Windows.Forms.Padding(2)
        Me.L5.Name = "L5"
        Me.L5.Size = New System.Drawing.Size(127, 20)
        Me.L5.TabIndex = 24
        '
        'L6
        '
        Me.L6.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.L6.Location = New System.Drawing.Point(82, 102)
        Me.L6.Margin = New System.Windows.Forms.Padding(2)
        Me.L6.Name = "L6"
        Me.L6.Size = New System.Drawing.Size(127, 20)
        Me.L6.TabIndex = 25
        '
        'R
        '
        Me.R.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.R.Location = New System.Drawing.Point(82, 182)
        Me.R.Margin = New System.Windows.Forms.Padding(2)
        Me.R.Name = "R"
        Me.R.Size = New System.Drawing.Size(127, 20)
        Me.R.TabIndex = 30
        '
        'label15
        '
        Me.label15.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.label15.AutoSize = True
        Me.label15.ForeColor = System.Drawing.Color.White
        Me.label15.Location = New System.Drawing.Point(6, 180)
        Me.label15.Margin = New System.Windows.Forms.Padding(6, 0, 6, 0)
        Me.label15.Name = "label15"
        Me.label15.Size = New System.Drawing.Size(15, 25)
        Me.label15.TabIndex = 22
        Me.label15.Text = "R"
        Me.label15.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'M
        '
        Me.M.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.M.Location = New System.Drawing.Point(82, 162)
        Me.M.Margin = New System.Windows.Forms.Padding(2)
        Me.M.Name = "M"
        Me.M.Size = New System.Drawing.Size(127, 20)
        Me.M.TabIndex = 29
        '
        'label13
        '
        Me.label13.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.label13.AutoSize = True
        Me.label13.ForeColor = System.Drawing.Color.White
        Me.label13.Location = New System.Drawing.Point(6, 160)
        Me.label13.Margin = New System.Windows.Forms.Padding(6, 0, 6, 0)
        Me.label13.Name = "label13"
        Me.label13.Size = New System.Drawing.Size(16, 20)
        Me.label13.TabIndex = 20
        Me.label13.Text = "M"
        Me.label13.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'label12
        '
        Me.label12.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.label12.AutoSize = True
        Me.label12.ForeColor = System.Drawing.Color.White
        Me.label12.Location = New System.Drawing.Point(6, 140)
        Me.label12.Margin = New System.Windows.Forms.Padding(6, 0, 6, 0)
        Me.label12.Name = "label12"
        Me.label12.Size = New System.Drawing.Size(15, 20)
        Me.label12.TabIndex = 19
        Me.label12.Text = "D"
        Me.label12.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'D
        '
        Me.D.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.D.Location = New System.Drawing.Point(82, 142)
        Me.D.Margin = New System.Windows.Forms.Padding(2)
        Me.D.Name = "D"
        Me.D.Size = New System.Drawing.Size(127, 20)
        Me.D.TabIndex = 27
        '
        'tableLayoutPanel1
        '
        Me.tableLayoutPanel1.ColumnCount = 4
        Me.tableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 80.0!))
        Me.tableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.tableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.tableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 49.0!))
        Me.tableLayoutPanel1.Controls.Add(Me.DAI, 1, 3)
        Me.tableLayoutPanel1.Controls.Add(Me.bUpdateThep, 3, 0)
        Me.tableLayoutPanel1.Controls.Add(Me.SL1, 1, 2)
        Me.tableLayoutPanel1.Controls.Add(Me.DK, 1, 1)
        Me.tableLayoutPanel1.Controls.Add(Me.label4, 0, 3)
        Me.tableLayoutPanel1.Controls.Add(Me.label1, 0, 0)
        Me.tableLayoutPanel1.Controls.Add(Me.label2, 0, 1)
        Me.tableLayoutPanel1.Controls.Add(Me.label3, 0, 2)
        Me.tableLayoutPanel1.Controls.Add(Me.SH, 1, 0)
        Me.tableLayoutPanel1.Controls.Add(Me.bDeleteThep, 3, 2)
        Me.tableLayoutPanel1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tableLayoutPanel1.Location = New System.Drawing.Point(10, 71)
        Me.tableLayoutPanel1.Margin = New System.Windows.Forms.Padding(6)
        Me.tableLayoutPanel1.Name = "tableLayoutPanel1"
        Me.tableLayoutPanel1.RowCount = 4
        Me.tableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 25.00062!))
        Me.tableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 25.00063!))
        Me.tableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 25.00063!))
        Me.tableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 24.99812!))
        Me.tableLayoutPanel1.Size = New System.Drawing.Size(212, 78)
        Me.tableLayoutPanel1.TabIndex = 3
        '
        'DAI
        '
        Me.DAI.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.DAI.Location = New System.Drawing.Point(82, 59)
        Me.DAI.Margin = New System.Windows.Forms.Padding(2)
        Me.DAI.Name = "DAI"
        Me.DAI.Size = New System.Drawing.Size(79, 20)
        Me.DAI.TabIndex = 12
        Me.DAI.Text = "0"
        '
        'bUpdateThep
        '
        Me.bUpdateThep.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.bUpdateThep.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.bUpdateThep.ForeColor = System.Drawing.Color.FromArgb(CType(CType(33, Byte), Integer), CType(CType(40, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.bUpdateThep.Location = New System.Drawing.Point(165, 2)
        Me.bUpdateThep.Margin = New System.Windows.Forms.Padding(2)
        Me.bUpdateThep.Name = "bUpdateThep"
        Me.tableLayoutPanel1.SetRowSpan(Me.bUpdateThep, 2)
        Me.bUpdateThep.Size = New System.Drawing.Size(45, 34)
        Me.bUpdateThep.TabIndex = 2
        Me.bUpdateThep.Text = "Sửa"
        Me.bUpdateThep.UseVisualStyleBackColor = True
        '
        'SL1
        '
        Me.SL1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.SL1.Location = New System.Drawing.Point(82, 40)
        Me.SL1.Margin = New System.Windows.Forms.Padding(2)
        Me.SL1.Name = "SL1"
        Me.SL1.Size = New System.Drawing.Size(79, 20)
        Me.SL1.TabIndex = 11
        Me.SL1.Text = "1"
        '
        'DK
        '
        Me.DK.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.DK.Location = New System.Drawing.Point(82, 21)
        Me.DK.Margin = New System.Windows.Forms.Padding(2)
        Me.DK.Name = "DK"
        Me.DK.Size = New System.Drawing.Size(79, 20)
        Me.DK.TabIndex = 10
        '
        'label4
        '
        Me.label4.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.label4.AutoSize = True
        Me.label4.ForeColor = System.Drawing.Color.White
        Me.label4.Location = New System.Drawing.Point(6, 57)
        Me.label4.Margin = New System.Windows.Forms.Padding(6, 0, 6, 0)
        Me.label4.Name = "label4"
        Me.label4.Size = New System.Drawing.Size(54, 21)
        Me.label4.TabIndex = 7
        Me.label4.Text = "Chiều dài:"
        Me.label4.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'label1
        '
        Me.label1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.label1.AutoSize = True
        Me.label1.ForeColor = System.Drawing.Color.White
        Me.label1.Location = New System.Drawing.Point(6, 0)
        Me.label1.Margin = New System.Windows.Forms.Padding(6, 0, 6, 0)
        Me.label1.Name = "label1"
        Me.label1.Size = New System.Drawing.Size(46, 19)
        Me.label1.TabIndex = 0
        Me.label1.Text = "Số hiệu:"
        Me.label1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'label2
        '
        Me.label2.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.label2.AutoSize = True
        Me.label2.ForeColor = System.Drawing.Color.White
        Me.label2.Location = New System.Drawing.Point(6, 19)
        Me.label2.Margin = New System.Windows.Forms.Padding(6, 0, 6, 0)
        Me.label2.Name = "label2"
        Me.label2.Size = New System.Drawing.Size(67, 19)
        Me.label2.TabIndex = 1
        Me.label2.Text = "Đường kính:"
        Me.label2.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'label3
        '
        Me.label3.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.label3.AutoSize = True
        Me.label3.ForeColor = System.Drawing.Color.White
        Me.label3.Location = New System.Drawing.Point(6, 38)
        Me.label3.Margin = New System.Windows.Forms.Padding(6, 0, 6, 0)
        Me.label3.Name = "label3"
        Me.label3.Size = New System.Drawing.Size(52, 19)
        Me.label3.TabIndex = 2
        Me.label3.Text = "Số lượng:"
        Me.label3.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'SH
        '
        Me.SH.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.SH.Location = New System.Drawing.Point(82, 2)
        Me.SH.Margin = New System.Windows.Forms.Padding(2)
        Me.SH.Name = "SH"
        Me.SH.Size = New System.Drawing.Size(79, 20)
        Me.SH.TabIndex = 9
        Me.SH.Text = "1"
        '
        'bDeleteThep
        '
        Me.bDeleteThep.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.bDeleteThep.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.bDeleteThep.ForeColor = System.Drawing.Color.FromArgb(CType(CType(33, Byte), Integer), CType(CType(40, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.bDeleteThep.Location = New System.Drawing.Point(165, 40)
        Me.bDeleteThep.Margin = New System.Windows.Forms.Padding(2)
        Me.bDeleteThep.Name = "bDeleteThep"
        Me.tableLayoutPanel1.SetRowSpan(Me.bDeleteThep, 2)
        Me.bDeleteThep.Size = New System.Drawing.Size(45, 36)
        Me.bDeleteThep.TabIndex = 13
        Me.bDeleteThep.Text = "Xóa"
        Me.bDeleteThep.UseVisualStyleBackColor = True
        '
        'bChonThep
        '
        Me.bChonThep.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.bChonThep.Location = New System.Drawing.Point(10, 21)
        Me.bChonThep.Margin = New System.Windows.Forms.Padding(4, 0, 4, 5)
        Me.bChonThep.Name = "bChonThep"
        Me.bChonThep.Size = New System.Drawing.Size(133, 39)
        Me.bChonThep.TabIndex = 0
        Me.bChonThep.UseVisualStyleBackColor = True
        '
        'groupBox1
        '
        Me.groupBox1.Controls.Add(Me.tableLayoutPanel3)
        Me.groupBox1.ForeColor = System.Drawing.Color.White
        Me.groupBox1.Location = New System.Drawing.Point(11, 5)
        Me.groupBox1.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.groupBox1.Name = "groupBox1"
        Me.groupBox1.Padding = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.groupBox1.Size = New System.Drawing.Size(239, 86)
        Me.groupBox1.TabIndex = 0
        Me.groupBox1.TabStop = False
        Me.groupBox1.Text = "Cấu kiện"
        '
        'tableLayoutPanel3
        '
        Me.tableLayoutPanel3.ColumnCount = 3
        Me.tableLayoutPanel3.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 65.0!))
        Me.tableLayoutPanel3.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.tableLayoutPanel3.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.tableLayoutPanel3.Controls.Add(Me.label18, 0, 0)
        Me.tableLayoutPanel3.Controls.Add(Me.label19, 0, 1)
        Me.tableLayoutPanel3.Controls.Add(Me.TenCK, 1, 0)
        Me.tableLayoutPanel3.Controls.Add(Me.tableLayoutPanel4, 1, 1)
        Me.tableLayoutPanel3.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tableLayoutPanel3.Location = New System.Drawing.Point(0, 23)
        Me.tableLayoutPanel3.Margin = New System.Windows.Forms.Padding(6)
        Me.tableLayoutPanel3.Name = "tableLayoutPanel3"
        Me.tableLayoutPanel3.RowCount = 2
        Me.tableLayoutPanel3.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.tableLayoutPanel3.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 26.0!))
        Me.tableLayoutPanel3.Size = New System.Drawing.Size(228, 51)
        Me.tableLayoutPanel3.TabIndex = 4
        '
        'label18
        '
        Me.label18.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.label18.AutoSize = True
        Me.label18.ForeColor = System.Drawing.Color.White
        Me.label18.Location = New System.Drawing.Point(6, 0)
        Me.label18.Margin = New System.Windows.Forms.Padding(6, 0, 6, 0)
        Me.label18.Name = "label18"
        Me.label18.Size = New System.Drawing.Size(29, 25)
        Me.label18.TabIndex = 0
        Me.label18.Text = "Tên:"
        Me.label18.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'label19
        '
        Me.label19.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.label19.AutoSize = True
        Me.label19.ForeColor = System.Drawing.Color.White
        Me.label19.Location = New System.Drawing.Point(6, 25)
        Me.label19.Margin = New System.Windows.Forms.Padding(6, 0, 6, 0)
        Me.label19.Name = "label19"
        Me.label19.Size = New System.Drawing.Size(52, 26)
        Me.label19.TabIndex = 1
        Me.label19.Text = "Số lượng:"
        Me.label19.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'TenCK
        '
        Me.TenCK.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TenCK.Location = New System.Drawing.Point(67, 2)
        Me.TenCK.Margin = New System.Windows.Forms.Padding(2)
        Me.TenCK.Name = "TenCK"
        Me.TenCK.Size = New System.Drawing.Size(159, 20)
        Me.TenCK.TabIndex = 9
        Me.TenCK.Text = "01"
        '
        'tableLayoutPanel4
        '
        Me.tableLayoutPanel4.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.tableLayoutPanel4.ColumnCount = 3
        Me.tableLayoutPanel4.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 33.33333!))
        Me.tableLayoutPanel4.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 33.33333!))
        Me.tableLayoutPanel4.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 33.33333!))
        Me.tableLayoutPanel4.Controls.Add(Me.bDeleteCK, 2, 0)
        Me.tableLayoutPanel4.Controls.Add(Me.bAddCK, 1, 0)
        Me.tableLayoutPanel4.Controls.Add(Me.SoluongCK, 0, 0)
        Me.tableLayoutPanel4.Location = New System.Drawing.Point(67, 27)
        Me.tableLayoutPanel4.Margin = New System.Windows.Forms.Padding(2)
        Me.tableLayoutPanel4.Name = "tableLayoutPanel4"
        Me.tableLayoutPanel4.RowCount = 1
        Me.tableLayoutPanel4.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.tableLayoutPanel4.Size = New System.Drawing.Size(159, 22)
        Me.tableLayoutPanel4.TabIndex = 10
        '
        'bDeleteCK
        '
        Me.bDeleteCK.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.bDeleteCK.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.bDeleteCK.ForeColor = System.Drawing.Color.FromArgb(CType(CType(33, Byte), Integer), CType(CType(40, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.bDeleteCK.Location = New System.Drawing.Point(108, 0)
        Me.bDeleteCK.Margin = New System.Windows.Forms.Padding(2, 0, 0, 0)
        Me.bDeleteCK.Name = "bDeleteCK"
        Me.bDeleteCK.Size = New System.Drawing.Size(51, 22)
        Me.bDeleteCK.TabIndex = 2
        Me.bDeleteCK.Text = "Xoá hết"
        Me.bDeleteCK.UseVisualStyleBackColor = True
        '
        'bAddCK
        '
        Me.bAddCK.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.bAddCK.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.bAddCK.ForeColor = System.Drawing.Color.FromArgb(CType(CType(33, Byte), Integer), CType(CType(40, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.bAddCK.Location = New System.Drawing.Point(53, 0)
        Me.bAddCK.Margin = New System.Windows.Forms.Padding(0, 0, 2, 0)
        Me.bAddCK.Name = "bAddCK"
        Me.bAddCK.Size = New System.Drawing.Size(51, 22)
        Me.bAddCK.TabIndex = 4
        Me.bAddCK.Text = "Thêm"
        Me.bAddCK.UseVisualStyleBackColor = True
        '
        'SoluongCK
        '
        Me.SoluongCK.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.SoluongCK.FormattingEnabled = True
        Me.SoluongCK.Items.AddRange(New Object() {"1", "2", "3", "4", "5", "6", "7", "8", "9", "10", "11", "12", "13", "14", "15", "16", "17", "18", "19", "20", "21", "22", "23", "24", "25", "30", "50", "100", ""})
        Me.SoluongCK.Location = New System.Drawing.Point(2, 2)
        Me.SoluongCK.Margin = New System.Windows.Forms.Padding(2)
        Me.SoluongCK.Name = "SoluongCK"
        Me.SoluongCK.Size = New System.Drawing.Size(49, 21)
        Me.SoluongCK.TabIndex = 5
        Me.SoluongCK.Text = "1"
        '
        'flowLayoutPanel1
        '
        Me.flowLayoutPanel1.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.flowLayoutPanel1.Controls.Add(Me.bExit)
        Me.flowLayoutPanel1.Controls.Add(Me.bDraw)
        Me.flowLayoutPanel1.Controls.Add(Me.bReadTable)
        Me.flowLayoutPanel1.Controls.Add(Me.bReadSteel)
        Me.flowLayoutPanel1.Controls.Add(Me.Button7)
        Me.flowLayoutPanel1.FlowDirection = System.Windows.Forms.FlowDirection.RightToLeft
        Me.flowLayoutPanel1.Location = New System.Drawing.Point(319, 545)
        Me.flowLayoutPanel1.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.flowLayoutPanel1.Name = "flowLayoutPanel1"
        Me.flowLayoutPanel1.Size = New System.Drawing.Size(692, 60)
        Me.flowLayoutPanel1.TabIndex = 5
        '
        'bExit
        '
        Me.bExit.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.bExit.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.bExit.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.bExit.ForeColor = System.Drawing.Color.FromArgb(CType(CType(33, Byte), Integer), CType(CType(40, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.bExit.Location = New System.Drawing.Point(554, 5)
        Me.bExit.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.bExit.Name = "bExit"
        Me.bExit.Size = New System.Drawing.Size(134, 44)
        Me.bExit.TabIndex = 2
        Me.bExit.Text = "Exit"
        Me.bExit.UseVisualStyleBackColor = True
        '
        'bDraw
        '
        Me.bDraw.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.bDraw.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.bDraw.ForeColor = System.Drawing.Color.FromArgb(CType(CType(33, Byte), Integer), CType(CType(40, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.bDraw.Location = New System.Drawing.Point(412, 5)
        Me.bDraw.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.bDraw.Name = "bDraw"
        Me.bDraw.Size = New System.Drawing.Size(134, 44)
        Me.bDraw.TabIndex = 6
        Me.bDraw.Text = "Xuất bảng thống kê ra AutoCAD"
        Me.bDraw.UseVisualStyleBackColor = True
        '
        'bReadTable
        '
        Me.bReadTable.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.bReadTable.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.bReadTable.ForeColor = System.Drawing.Color.FromArgb(CType(CType(33, Byte), Integer), CType(CType(40, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.bReadTable.Location = New System.Drawing.Point(270, 5)
        Me.bReadTable.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.bReadTable.Name = "bReadTable"
        Me.bReadTable.Size = New System.Drawing.Size(134, 44)
        Me.bReadTable.TabIndex = 8
        Me.bReadTable.Text = "Đọc bảng thống kê trên AutoCAD"
        Me.bReadTable.UseVisualStyleBackColor = True
        '
        'bReadSteel
        '
        Me.bReadSteel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.bReadSteel.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.bReadSteel.ForeColor = System.Drawing.Color.FromArgb(CType(CType(33, Byte), Integer), CType(CType(40, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.bReadSteel.Location = New System.Drawing.Point(128, 5)
        Me.bReadSteel.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.bReadSteel.Name = "bReadSteel"
        Me.bReadSteel.Size = New System.Drawing.Size(134, 44)
        Me.bReadSteel.TabIndex = 7
        Me.bReadSteel.Text = "Thống kê thép đã được gán thông tin"
        Me.bReadSteel.UseVisualStyleBackColor = True
        '
        'Button7
        '
        Me.Button7.BackColor = System.Drawing.Color.FromArgb(CType(CType(33, Byte), Integer), CType(CType(40, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.Button7.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Button7.ForeColor = System.Drawing.Color.White
        Me.Button7.Image = My.Resources.Resources.Autocad35
        Me.Button7.ImageAlign = System.Drawing.ContentAlignment.TopCenter
        Me.Button7.Location = New System.Drawing.Point(21, 3)
        Me.Button7.Name = "Button7"
        Me.Button7.Size = New System.Drawing.Size(100, 46)
        Me.Button7.TabIndex = 98
        Me.Button7.Text = "Vào màn hình AutoCAD"
        Me.Button7.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.Button7.UseVisualStyleBackColor = False
        '
        'statusStrip1
        '
        Me.statusStrip1.ImageScalingSize = New System.Drawing.Size(24, 24)
        Me.statusStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.DateBuild})
        Me.statusStrip1.Location = New System.Drawing.Point(0, 610)
        Me.statusStrip1.Name = "statusStrip1"
        Me.statusStrip1.Padding = New System.Windows.Forms.Padding(2, 0, 21, 0)
        Me.statusStrip1.Size = New System.Drawing.Size(1039, 22)
        Me.statusStrip1.TabIndex = 7
        Me.statusStrip1.Text = "statusStrip1"
        '
        'DateBuild
        '
        Me.DateBuild.Name = "DateBuild"
        Me.DateBuild.Size = New System.Drawing.Size(39, 17)
        Me.DateBuild.Text = "Status"
        '
        'TaoThepFrm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(59, Byte), Integer), CType(CType(68, Byte), Integer), CType(CType(83, Byte), Integer))
        Me.ClientSize = New System.Drawing.Size(1039, 632)
        Me.Controls.Add(Me.statusStrip1)
        Me.Controls.Add(Me.tabControl)
        Me.Controls.Add(Me.flowLayoutPanel1)
        Me.Margin = New System.Windows.Forms.Padding(2)
        Me.Name = "TaoThepFrm"
        Me.Text = "sxCAD-Thống kê thép | www.cadtools.example"
        Me.tabControl.ResumeLayout(False)
        Me.tabPage1.ResumeLayout(False)
        Me.TKT.ResumeLayout(False)
        Me.PN.ResumeLayout(False)
        Me.groupBox2.ResumeLayout(False)
        Me.tableLayoutPanel5.ResumeLayout(False)
        Me.tableLayoutPanel2.ResumeLayout(False)
        Me.tableLayoutPanel2.PerformLayout()
        Me.tableLayoutPanel1.ResumeLayout(False)
        Me.tableLayoutPanel1.PerformLayout()
        Me.groupBox1.ResumeLayout(False)
        Me.tableLayoutPanel3.ResumeLayout(False)
        Me.tableLayoutPanel3.PerformLayout()
        Me.tableLayoutPanel4.ResumeLayout(False)
        Me.flowLayoutPanel1.ResumeLayout(False)
        Me.statusStrip1.ResumeLayout(False)
        Me.statusStrip1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Private WithEvents tabControl As System.Windows.Forms.TabControl
    Private WithEvents tabPage1 As System.Windows.Forms.TabPage
    Private WithEvents TKT As System.Windows.Forms.GroupBox
    Private WithEvents PN As System.Windows.Forms.Panel
    Private WithEvents Goals As System.Windows.Forms.FlowLayoutPanel
    Private WithEvents groupBox2 As System.Windows.Forms.GroupBox
    Private WithEvents tableLayoutPanel5 As System.Windows.Forms.TableLayoutPanel
    Private WithEvents bAddThep As System.Windows.Forms.Button
    Private WithEvents tableLayoutPanel2 As System.Windows.Forms.TableLayoutPanel
    Private WithEvents label11 As System.Windows.Forms.Label
    Private WithEvents L7 As System.Windows.Forms.TextBox
    Private WithEvents L4 As System.Windows.Forms.TextBox
    Private WithEvents L3 As System.Windows.Forms.TextBox
    Private WithEvents L2 As System.Windows.Forms.TextBox
    Private WithEvents label5 As System.Windows.Forms.Label
    Private WithEvents label6 As System.Windows.Forms.Label
    Private WithEvents label7 As System.Windows.Forms.Label
    Private WithEvents label8 As System.Windows.Forms.Label
    Private WithEvents L1 As System.Windows.Forms.TextBox
    Private WithEvents label9 As System.Windows.Forms.Label
    Private WithEvents label10 As System.Windows.Forms.Label
    Private WithEvents L5 As System.Windows.Forms.TextBox
    Private WithEvents L6 As System.Windows.Forms.TextBox
    Private WithEvents R As System.Windows.Forms.TextBox
    Private WithEvents label15 As System.Windows.Forms.Label
    Private WithEvents M As System.Windows.Forms.TextBox
    Private WithEvents label13 As System.Windows.Forms.Label
    Private WithEvents label12 As System.Windows.Forms.Label
    Private WithEvents D As System.Windows.Forms.TextBox
    Private WithEvents tableLayoutPanel1 As System.Windows.Forms.TableLayoutPanel
    Private WithEvents DAI As System.Windows.Forms.TextBox
    Private WithEvents bUpdateThep As System.Windows.Forms.Button
    Private WithEvents SL1 As System.Windows.Forms.TextBox
    Private WithEvents DK As System.Windows.Forms.TextBox
    Private WithEvents label4 As System.Windows.Forms.Label
    Private WithEvents label1 As System.Windows.Forms.Label
    Private WithEvents label2 As System.Windows.Forms.Label
    Private WithEvents label3 As System.Windows.Forms.Label
    Private WithEvents SH As System.Windows.Forms.TextBox
    Private WithEvents bDeleteThep As System.Windows.Forms.Button
    Private WithEvents bChonThep As System.Windows.Forms.Button
    Private WithEvents groupBox1 As System.Windows.Forms.GroupBox
    Private WithEvents tableLayoutPanel3 As System.Windows.Forms.TableLayoutPanel
    Private WithEvents label18 As System.Windows.Forms.Label
    Private WithEvents label19 As System.Windows.Forms.Label
    Private WithEvents TenCK As System.Windows.Forms.TextBox
    Private WithEvents tableLayoutPanel4 As System.Windows.Forms.TableLayoutPanel
    Private WithEvents bDeleteCK As System.Windows.Forms.Button
    Private WithEvents bAddCK As System.Windows.Forms.Button
    Private WithEvents SoluongCK As System.Windows.Forms.ComboBox
    Private WithEvents flowLayoutPanel1 As System.Windows.Forms.FlowLayoutPanel
    Private WithEvents bExit As System.Windows.Forms.Button
    Private WithEvents bDraw As System.Windows.Forms.Button
    Private WithEvents bReadTable As System.Windows.Forms.Button
    Private WithEvents bReadSteel As System.Windows.Forms.Button
    Private WithEvents statusStrip1 As System.Windows.Forms.StatusStrip
    Friend WithEvents DateBuild As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents Button7 As System.Windows.Forms.Button
End Class
