Namespace Ve_Cot
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ColumnItem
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
        Me.tbKT = New System.Windows.Forms.Label()
        Me.tbThep = New System.Windows.Forms.Label()
        Me.tbMain = New System.Windows.Forms.TableLayoutPanel()
        Me.tbHeight = New System.Windows.Forms.Label()
        Me.lbHeight = New System.Windows.Forms.Label()
        Me.lbThep = New System.Windows.Forms.Label()
        Me.lbKT = New System.Windows.Forms.Label()
        Me.PanelThep = New System.Windows.Forms.Panel()
        Me.tbMain.SuspendLayout()
        Me.SuspendLayout()
        '
        'tbKT
        '
        Me.tbKT.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or (System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right)), System.Windows.Forms.AnchorStyles)
        Me.tbKT.AutoSize = True
        Me.tbKT.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tbKT.ForeColor = System.Drawing.Color.Yellow
        Me.tbKT.Location = New System.Drawing.Point(93, 0)
        Me.tbKT.Name = "tbKT"
        Me.tbKT.Size = New System.Drawing.Size(98, 35)
        Me.tbKT.TabIndex = 0
        Me.tbKT.Text = "1"
        Me.tbKT.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'tbThep
        '
        Me.tbThep.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or (System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right)), System.Windows.Forms.AnchorStyles)
        Me.tbThep.AutoSize = True
        Me.tbThep.ForeColor = System.Drawing.Color.White
        Me.tbThep.Location = New System.Drawing.Point(93, 35)
        Me.tbThep.Name = "tbThep"
        Me.tbThep.Size = New System.Drawing.Size(98, 35)
        Me.tbThep.TabIndex = 1
        Me.tbThep.Text = "Label2"
        Me.tbThep.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'tbMain
        '
        Me.tbMain.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or (System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right)), System.Windows.Forms.AnchorStyles)
        Me.tbMain.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.tbMain.BackColor = System.Drawing.Color.FromArgb(CType(CType(59, Byte), Integer), CType(CType(68, Byte), Integer), CType(CType(83, Byte), Integer))
        Me.tbMain.ColumnCount = 3
        Me.tbMain.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 30.0!))
        Me.tbMain.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 60.0!))
        Me.tbMain.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.tbMain.Controls.Add(Me.tbHeight, 2, 2)
        Me.tbMain.Controls.Add(Me.lbHeight, 1, 2)
        Me.tbMain.Controls.Add(Me.lbThep, 1, 1)
        Me.tbMain.Controls.Add(Me.lbKT, 1, 0)
        Me.tbMain.Controls.Add(Me.tbKT, 2, 0)
        Me.tbMain.Controls.Add(Me.tbThep, 2, 1)
        Me.tbMain.Controls.Add(Me.PanelThep, 0, 0)
        Me.tbMain.Cursor = System.Windows.Forms.Cursors.Hand
        Me.tbMain.Location = New System.Drawing.Point(3, 3)
        Me.tbMain.MinimumSize = New System.Drawing.Size(100, 20)
        Me.tbMain.Name = "tbMain"
        Me.tbMain.RowCount = 3
        Me.tbMain.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 33.33333!))
        Me.tbMain.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 33.33333!))
        Me.tbMain.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 33.33333!))
        Me.tbMain.Size = New System.Drawing.Size(194, 105)
        Me.tbMain.TabIndex = 2
        '
        'tbHeight
        '
        Me.tbHeight.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or (System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right)), System.Windows.Forms.AnchorStyles)
        Me.tbHeight.AutoSize = True
        Me.tbHeight.ForeColor = System.Drawing.Color.White
        Me.tbHeight.Location = New System.Drawing.Point(93, 70)
        Me.tbHeight.Name = "tbHeight"
        Me.tbHeight.Size = New System.Drawing.Size(98, 35)
        Me.tbHeight.TabIndex = 5
        Me.tbHeight.Text = "    "
        Me.tbHeight.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lbHeight
        '
        Me.lbHeight.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or (System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right)), System.Windows.Forms.AnchorStyles)
        Me.lbHeight.AutoSize = True
        Me.lbHeight.ForeColor = System.Drawing.Color.White
        Me.lbHeight.Location = New System.Drawing.Point(33, 70)
        Me.lbHeight.Name = "lbHeight"
        Me.lbHeight.Size = New System.Drawing.Size(54, 35)
        Me.lbHeight.TabIndex = 4
        Me.lbHeight.Text = "     "
        Me.lbHeight.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lbThep
        '
        Me.lbThep.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or (System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right)), System.Windows.Forms.AnchorStyles)
        Me.lbThep.AutoSize = True
        Me.lbThep.ForeColor = System.Drawing.Color.White
        Me.lbThep.Location = New System.Drawing.Point(33, 35)
        Me.lbThep.Name = "lbThep"
        Me.lbThep.Size = New System.Drawing.Size(54, 35)
        Me.lbThep.TabIndex = 3
        Me.lbThep.Text = "Thép"
        Me.lbThep.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lbKT
        '
        Me.lbKT.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or (System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right)), System.Windows.Forms.AnchorStyles)
        Me.lbKT.AutoSize = True
        Me.lbKT.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbKT.ForeColor = System.Drawing.Color.Yellow
        Me.lbKT.Location = New System.Drawing.Point(33, 0)
        Me.lbKT.Name = "lbKT"
        Me.lbKT.Size = New System.Drawing.Size(54, 35)
        Me.lbKT.TabIndex = 2
        Me.lbKT.Text = "KT"
        Me.lbKT.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'PanelThep
        '
        Me.PanelThep.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or (System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right)), System.Windows.Forms.AnchorStyles)
        Me.PanelThep.BackColor = System.Drawing.Color.LimeGreen
        Me.PanelThep.ForeColor = System.Drawing.Color.LimeGreen
        Me.PanelThep.Location = New System.Drawing.Point(10, 0)
        Me.PanelThep.Margin = New System.Windows.Forms.Padding(10, 0, 5, 0)
        Me.PanelThep.Name = "PanelThep"
        Me.tbMain.SetRowSpan(Me.PanelThep, 3)
        Me.PanelThep.Size = New System.Drawing.Size(15, 105)
        Me.PanelThep.TabIndex = 6
        '
        'ColumnItem
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(9.0!, 20.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(59, Byte), Integer), CType(CType(68, Byte), Integer), CType(CType(83, Byte), Integer))
        Me.Controls.Add(Me.tbMain)
        Me.MinimumSize = New System.Drawing.Size(150, 0)
        Me.Name = "ColumnItem"
        Me.Size = New System.Drawing.Size(200, 109)
        Me.tbMain.ResumeLayout(False)
        Me.tbMain.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents tbKT As System.Windows.Forms.Label
    Friend WithEvents tbThep As System.Windows.Forms.Label
    Friend WithEvents tbMain As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents tbHeight As System.Windows.Forms.Label
    Friend WithEvents lbHeight As System.Windows.Forms.Label
    Friend WithEvents lbThep As System.Windows.Forms.Label
    Friend WithEvents lbKT As System.Windows.Forms.Label
    Friend WithEvents PanelThep As System.Windows.Forms.Panel

End Class
End Namespace
