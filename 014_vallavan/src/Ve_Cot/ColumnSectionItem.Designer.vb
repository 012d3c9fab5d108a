Namespace Ve_Cot
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ColumnSectionItem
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
        Me.tbName = New System.Windows.Forms.Label()
        Me.tbMC = New System.Windows.Forms.Label()
        Me.tbMain = New System.Windows.Forms.TableLayoutPanel()
        Me.lbMC = New System.Windows.Forms.Label()
        Me.lbName = New System.Windows.Forms.Label()
        Me.PanelThep = New System.Windows.Forms.Panel()
        Me.tbMain.SuspendLayout()
        Me.SuspendLayout()
        '
        'tbName
        '
        Me.tbName.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.tbName.AutoSize = True
        Me.tbName.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tbName.ForeColor = System.Drawing.Color.Yellow
        Me.tbName.Location = New System.Drawing.Point(93, 0)
        Me.tbName.Name = "tbName"
        Me.tbName.Size = New System.Drawing.Size(98, 52)
        Me.tbName.TabIndex = 0
        Me.tbName.Text = "1"
        Me.tbName.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'tbMC
        '
        Me.tbMC.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.tbMC.AutoSize = True
        Me.tbMC.ForeColor = System.Drawing.Color.White
        Me.tbMC.Location = New System.Drawing.Point(93, 52)
        Me.tbMC.Name = "tbMC"
        Me.tbMC.Size = New System.Drawing.Size(98, 53)
        Me.tbMC.TabIndex = 1
        Me.tbMC.Text = "Label2"
        Me.tbMC.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'tbMain
        '
        Me.tbMain.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.tbMain.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.tbMain.BackColor = System.Drawing.Color.FromArgb(CType(CType(59, Byte), Integer), CType(CType(68, Byte), Integer), CType(CType(83, Byte), Integer))
        Me.tbMain.ColumnCount = 3
        Me.tbMain.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 30.0!))
        Me.tbMain.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 60.0!))
        Me.tbMain.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.tbMain.Controls.Add(Me.lbMC, 1, 1)
        Me.tbMain.Controls.Add(Me.lbName, 1, 0)
        Me.tbMain.Controls.Add(Me.tbName, 2, 0)
        Me.tbMain.Controls.Add(Me.tbMC, 2, 1)
        Me.tbMain.Controls.Add(Me.PanelThep, 0, 0)
        Me.tbMain.Cursor = System.Windows.Forms.Cursors.Hand
        Me.tbMain.Location = New System.Drawing.Point(3, 3)
        Me.tbMain.MinimumSize = New System.Drawing.Size(100, 20)
        Me.tbMain.Name = "tbMain"
        Me.tbMain.RowCount = 2
        Me.tbMain.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 33.33333!))
        Me.tbMain.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 33.33333!))
        Me.tbMain.Size = New System.Drawing.Size(194, 105)
        Me.tbMain.TabIndex = 2
        '
        'lbMC
        '
        Me.lbMC.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lbMC.AutoSize = True
        Me.lbMC.ForeColor = System.Drawing.Color.White
        Me.lbMC.Location = New System.Drawing.Point(33, 52)
        Me.lbMC.Name = "lbMC"
        Me.lbMC.Size = New System.Drawing.Size(54, 53)
        Me.lbMC.TabIndex = 3
        Me.lbMC.Text = "MC"
        Me.lbMC.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lbName
        '
        Me.lbName.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lbName.AutoSize = True
        Me.lbName.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbName.ForeColor = System.Drawing.Color.Yellow
        Me.lbName.Location = New System.Drawing.Point(33, 0)
        Me.lbName.Name = "lbName"
        Me.lbName.Size = New System.Drawing.Size(54, 52)
        Me.lbName.TabIndex = 2
        Me.lbName.Text = "Cột"
        Me.lbName.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'PanelThep
        '
        Me.PanelThep.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.PanelThep.BackColor = System.Drawing.Color.LimeGreen
        Me.PanelThep.ForeColor = System.Drawing.Color.LimeGreen
        Me.PanelThep.Location = New System.Drawing.Point(0, 0)
        Me.PanelThep.Margin = New System.Windows.Forms.Padding(0)
        Me.PanelThep.Name = "PanelThep"
        Me.PanelThep.Size = New System.Drawing.Size(30, 52)
        Me.PanelThep.TabIndex = 6
        '
        'ColumnSectionItem
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(9.0!, 20.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(59, Byte), Integer), CType(CType(68, Byte), Integer), CType(CType(83, Byte), Integer))
        Me.Controls.Add(Me.tbMain)
        Me.MinimumSize = New System.Drawing.Size(150, 0)
        Me.Name = "ColumnSectionItem"
        Me.Size = New System.Drawing.Size(200, 109)
        Me.tbMain.ResumeLayout(False)
        Me.tbMain.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents tbName As System.Windows.Forms.Label
    Friend WithEvents tbMC As System.Windows.Forms.Label
    Friend WithEvents tbMain As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents lbMC As System.Windows.Forms.Label
    Friend WithEvents lbName As System.Windows.Forms.Label
    Friend WithEvents PanelThep As System.Windows.Forms.Panel

End Class
End Namespace
