<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ucChiTietThep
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
        Me.tLayout = New System.Windows.Forms.TableLayoutPanel()
        Me.SH = New System.Windows.Forms.TextBox()
        Me.SLA = New System.Windows.Forms.TextBox()
        Me.PT = New System.Windows.Forms.PictureBox()
        Me.SL1 = New System.Windows.Forms.TextBox()
        Me.Dai = New System.Windows.Forms.TextBox()
        Me.tableLayoutPanel4 = New System.Windows.Forms.TableLayoutPanel()
        Me.tLayout.SuspendLayout()
        CType(Me.PT, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'tLayout
        '
        Me.tLayout.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.tLayout.AutoSize = True
        Me.tLayout.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.tLayout.BackColor = System.Drawing.SystemColors.Control
        Me.tLayout.ColumnCount = 5
        Me.tLayout.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 180.0!))
        Me.tLayout.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 210.0!))
        Me.tLayout.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.tLayout.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 150.0!))
        Me.tLayout.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 150.0!))
        Me.tLayout.Controls.Add(Me.SH, 0, 0)
        Me.tLayout.Controls.Add(Me.SLA, 4, 0)
        Me.tLayout.Controls.Add(Me.PT, 1, 0)
        Me.tLayout.Controls.Add(Me.tableLayoutPanel4, 3, 1)
        Me.tLayout.Controls.Add(Me.SL1, 3, 0)
        Me.tLayout.Controls.Add(Me.Dai, 2, 0)
        Me.tLayout.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tLayout.Location = New System.Drawing.Point(3, 4)
        Me.tLayout.Margin = New System.Windows.Forms.Padding(2)
        Me.tLayout.Name = "tLayout"
        Me.tLayout.RowCount = 2
        Me.tLayout.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.tLayout.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.tLayout.Size = New System.Drawing.Size(967, 74)
        Me.tLayout.TabIndex = 5
        '
        'SH
        '
        Me.SH.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.SH.Location = New System.Drawing.Point(3, 3)
        Me.SH.Name = "SH"
        Me.SH.Size = New System.Drawing.Size(174, 26)
        Me.SH.TabIndex = 9
        '
        'SLA
        '
        Me.SLA.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.SLA.Location = New System.Drawing.Point(820, 3)
        Me.SLA.Name = "SLA"
        Me.SLA.Size = New System.Drawing.Size(144, 26)
        Me.SLA.TabIndex = 13
        '
        'PT
        '
        Me.PT.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.PT.BackColor = System.Drawing.SystemColors.Control
        Me.PT.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.PT.Location = New System.Drawing.Point(185, 7)
        Me.PT.Name = "PT"
        Me.tLayout.SetRowSpan(Me.PT, 2)
        Me.PT.Size = New System.Drawing.Size(200, 60)
        Me.PT.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.PT.TabIndex = 14
        Me.PT.TabStop = False
        '
        'SL1
        '
        Me.SL1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.SL1.Location = New System.Drawing.Point(670, 3)
        Me.SL1.Name = "SL1"
        Me.SL1.Size = New System.Drawing.Size(144, 26)
        Me.SL1.TabIndex = 11
        '
        'Dai
        '
        Me.Dai.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Dai.Location = New System.Drawing.Point(393, 3)
        Me.Dai.Name = "Dai"
        Me.Dai.Size = New System.Drawing.Size(271, 26)
        Me.Dai.TabIndex = 12
        '
        'tableLayoutPanel4
        '
        Me.tableLayoutPanel4.ColumnCount = 2
        Me.tLayout.SetColumnSpan(Me.tableLayoutPanel4, 2)
        Me.tableLayoutPanel4.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 33.33333!))
        Me.tableLayoutPanel4.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 33.33333!))
        Me.tableLayoutPanel4.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tableLayoutPanel4.Location = New System.Drawing.Point(667, 32)
        Me.tableLayoutPanel4.Margin = New System.Windows.Forms.Padding(0)
        Me.tableLayoutPanel4.Name = "tableLayoutPanel4"
        Me.tableLayoutPanel4.RowCount = 1
        Me.tableLayoutPanel4.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.tableLayoutPanel4.Size = New System.Drawing.Size(300, 42)
        Me.tableLayoutPanel4.TabIndex = 15
        '
        'ucChiTietThep
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(9.0!, 20.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.AutoSize = True
        Me.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.Controls.Add(Me.tLayout)
        Me.Name = "ucChiTietThep"
        Me.Size = New System.Drawing.Size(973, 82)
        Me.tLayout.ResumeLayout(False)
        Me.tLayout.PerformLayout()
        CType(Me.PT, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Private WithEvents tLayout As TableLayoutPanel
    Public WithEvents SH As TextBox
    Public WithEvents SLA As TextBox
    Public WithEvents PT As PictureBox
    Public WithEvents SL1 As TextBox
    Public WithEvents Dai As TextBox
    Private WithEvents tableLayoutPanel4 As TableLayoutPanel
End Class
