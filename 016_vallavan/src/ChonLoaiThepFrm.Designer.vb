<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ChonLoaiThepFrm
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
        Me.tabPage2 = New System.Windows.Forms.TabPage()
        Me.fPanel = New System.Windows.Forms.FlowLayoutPanel()
        Me.flowLayoutPanel1 = New System.Windows.Forms.FlowLayoutPanel()
        Me.bExit = New System.Windows.Forms.Button()
        Me.statusStrip1 = New System.Windows.Forms.StatusStrip()
        Me.tabControl.SuspendLayout()
        Me.tabPage2.SuspendLayout()
        Me.flowLayoutPanel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'tabControl
        '
        Me.tabControl.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.tabControl.Controls.Add(Me.tabPage2)
        Me.tabControl.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tabControl.Location = New System.Drawing.Point(8, 5)
        Me.tabControl.Margin = New System.Windows.Forms.Padding(2)
        Me.tabControl.Name = "tabControl"
        Me.tabControl.SelectedIndex = 0
        Me.tabControl.Size = New System.Drawing.Size(765, 345)
        Me.tabControl.TabIndex = 7
        '
        'tabPage2
        '
        Me.tabPage2.Controls.Add(Me.fPanel)
        Me.tabPage2.Location = New System.Drawing.Point(4, 22)
        Me.tabPage2.Margin = New System.Windows.Forms.Padding(2)
        Me.tabPage2.Name = "tabPage2"
        Me.tabPage2.Padding = New System.Windows.Forms.Padding(2)
        Me.tabPage2.Size = New System.Drawing.Size(757, 319)
        Me.tabPage2.TabIndex = 1
        Me.tabPage2.Text = "Loại thép"
        Me.tabPage2.UseVisualStyleBackColor = True
        '
        'fPanel
        '
        Me.fPanel.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.fPanel.AutoScroll = True
        Me.fPanel.BackColor = System.Drawing.SystemColors.Control
        Me.fPanel.Location = New System.Drawing.Point(4, 7)
        Me.fPanel.Margin = New System.Windows.Forms.Padding(2)
        Me.fPanel.Name = "fPanel"
        Me.fPanel.Size = New System.Drawing.Size(746, 313)
        Me.fPanel.TabIndex = 0
        '
        'flowLayoutPanel1
        '
        Me.flowLayoutPanel1.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.flowLayoutPanel1.Controls.Add(Me.bExit)
        Me.flowLayoutPanel1.FlowDirection = System.Windows.Forms.FlowDirection.RightToLeft
        Me.flowLayoutPanel1.Location = New System.Drawing.Point(201, 355)
        Me.flowLayoutPanel1.Name = "flowLayoutPanel1"
        Me.flowLayoutPanel1.Size = New System.Drawing.Size(560, 34)
        Me.flowLayoutPanel1.TabIndex = 5
        '
        'bExit
        '
        Me.bExit.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.bExit.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.bExit.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.bExit.ForeColor = System.Drawing.Color.Black
        Me.bExit.Location = New System.Drawing.Point(437, 3)
        Me.bExit.Name = "bExit"
        Me.bExit.Size = New System.Drawing.Size(120, 26)
        Me.bExit.TabIndex = 2
        Me.bExit.Text = "Cancel"
        Me.bExit.UseVisualStyleBackColor = True
        '
        'statusStrip1
        '
        Me.statusStrip1.ImageScalingSize = New System.Drawing.Size(24, 24)
        Me.statusStrip1.Location = New System.Drawing.Point(0, 397)
        Me.statusStrip1.Name = "statusStrip1"
        Me.statusStrip1.Padding = New System.Windows.Forms.Padding(1, 0, 13, 0)
        Me.statusStrip1.Size = New System.Drawing.Size(785, 22)
        Me.statusStrip1.TabIndex = 6
        Me.statusStrip1.Text = "statusStrip1"
        '
        'ChonLoaiThepFrm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(59, Byte), Integer), CType(CType(68, Byte), Integer), CType(CType(83, Byte), Integer))
        Me.ClientSize = New System.Drawing.Size(785, 419)
        Me.Controls.Add(Me.tabControl)
        Me.Controls.Add(Me.flowLayoutPanel1)
        Me.Controls.Add(Me.statusStrip1)
        Me.Margin = New System.Windows.Forms.Padding(2)
        Me.Name = "ChonLoaiThepFrm"
        Me.Text = "sxCAD-Chọn loại thép | www.cadtools.example"
        Me.tabControl.ResumeLayout(False)
        Me.tabPage2.ResumeLayout(False)
        Me.flowLayoutPanel1.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Private WithEvents tabControl As TabControl
    Private WithEvents tabPage2 As TabPage
    Private WithEvents fPanel As FlowLayoutPanel
    Private WithEvents flowLayoutPanel1 As FlowLayoutPanel
    Private WithEvents bExit As Button
    Private WithEvents statusStrip1 As StatusStrip
End Class
