Namespace Ve_Cot
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class StoryItem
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
        Me.tbTang = New System.Windows.Forms.Label()
        Me.tbElv = New System.Windows.Forms.Label()
        Me.tbMain = New System.Windows.Forms.TableLayoutPanel()
        Me.lbElv = New System.Windows.Forms.Label()
        Me.lbTang = New System.Windows.Forms.Label()
        Me.tbHeight = New System.Windows.Forms.Label()
        Me.lbHeight = New System.Windows.Forms.Label()
        Me.tbMain.SuspendLayout()
        Me.SuspendLayout()
        '
        'tbTang
        '
        Me.tbTang.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.tbTang.AutoSize = True
        Me.tbTang.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tbTang.ForeColor = System.Drawing.Color.Yellow
        Me.tbTang.Location = New System.Drawing.Point(81, 0)
        Me.tbTang.Name = "tbTang"
        Me.tbTang.Size = New System.Drawing.Size(124, 35)
        Me.tbTang.TabIndex = 0
        Me.tbTang.Text = "1"
        Me.tbTang.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'tbElv
        '
        Me.tbElv.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.tbElv.AutoSize = True
        Me.tbElv.ForeColor = System.Drawing.Color.White
        Me.tbElv.Location = New System.Drawing.Point(81, 35)
        Me.tbElv.Name = "tbElv"
        Me.tbElv.Size = New System.Drawing.Size(124, 35)
        Me.tbElv.TabIndex = 1
        Me.tbElv.Text = "Label2"
        Me.tbElv.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'tbMain
        '
        Me.tbMain.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.tbMain.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.tbMain.BackColor = System.Drawing.Color.FromArgb(CType(CType(59, Byte), Integer), CType(CType(68, Byte), Integer), CType(CType(83, Byte), Integer))
        Me.tbMain.ColumnCount = 2
        Me.tbMain.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 37.5!))
        Me.tbMain.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 62.5!))
        Me.tbMain.Controls.Add(Me.tbHeight, 1, 2)
        Me.tbMain.Controls.Add(Me.lbHeight, 0, 2)
        Me.tbMain.Controls.Add(Me.lbElv, 0, 1)
        Me.tbMain.Controls.Add(Me.lbTang, 0, 0)
        Me.tbMain.Controls.Add(Me.tbTang, 1, 0)
        Me.tbMain.Controls.Add(Me.tbElv, 1, 1)
        Me.tbMain.Cursor = System.Windows.Forms.Cursors.Hand
        Me.tbMain.Location = New System.Drawing.Point(3, 3)
        Me.tbMain.MinimumSize = New System.Drawing.Size(100, 20)
        Me.tbMain.Name = "tbMain"
        Me.tbMain.RowCount = 3
        Me.tbMain.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 33.33333!))
        Me.tbMain.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 33.33333!))
        Me.tbMain.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 33.33333!))
        Me.tbMain.Size = New System.Drawing.Size(208, 105)
        Me.tbMain.TabIndex = 2
        '
        'lbElv
        '
        Me.lbElv.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lbElv.AutoSize = True
        Me.lbElv.ForeColor = System.Drawing.Color.White
        Me.lbElv.Location = New System.Drawing.Point(3, 35)
        Me.lbElv.Name = "lbElv"
        Me.lbElv.Size = New System.Drawing.Size(72, 35)
        Me.lbElv.TabIndex = 3
        Me.lbElv.Text = "Cao độ"
        Me.lbElv.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lbTang
        '
        Me.lbTang.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lbTang.AutoSize = True
        Me.lbTang.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbTang.ForeColor = System.Drawing.Color.Yellow
        Me.lbTang.Location = New System.Drawing.Point(3, 0)
        Me.lbTang.Name = "lbTang"
        Me.lbTang.Size = New System.Drawing.Size(72, 35)
        Me.lbTang.TabIndex = 2
        Me.lbTang.Text = "Tầng"
        Me.lbTang.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'tbHeight
        '
        Me.tbHeight.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.tbHeight.AutoSize = True
        Me.tbHeight.ForeColor = System.Drawing.Color.White
        Me.tbHeight.Location = New System.Drawing.Point(81, 70)
        Me.tbHeight.Name = "tbHeight"
        Me.tbHeight.Size = New System.Drawing.Size(124, 35)
        Me.tbHeight.TabIndex = 5
        Me.tbHeight.Text = "Label6"
        Me.tbHeight.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lbHeight
        '
        Me.lbHeight.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lbHeight.AutoSize = True
        Me.lbHeight.ForeColor = System.Drawing.Color.White
        Me.lbHeight.Location = New System.Drawing.Point(3, 70)
        Me.lbHeight.Name = "lbHeight"
        Me.lbHeight.Size = New System.Drawing.Size(72, 35)
        Me.lbHeight.TabIndex = 4
        Me.lbHeight.Text = "H (mm)"
        Me.lbHeight.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'StoryItem
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(9.0!, 20.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(59, Byte), Integer), CType(CType(68, Byte), Integer), CType(CType(83, Byte), Integer))
        Me.Controls.Add(Me.tbMain)
        Me.MinimumSize = New System.Drawing.Size(150, 0)
        Me.Name = "StoryItem"
        Me.Size = New System.Drawing.Size(214, 109)
        Me.tbMain.ResumeLayout(False)
        Me.tbMain.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents tbTang As System.Windows.Forms.Label
    Friend WithEvents tbElv As System.Windows.Forms.Label
    Friend WithEvents tbMain As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents lbElv As System.Windows.Forms.Label
    Friend WithEvents lbTang As System.Windows.Forms.Label
    Friend WithEvents tbHeight As System.Windows.Forms.Label
    Friend WithEvents lbHeight As System.Windows.Forms.Label
End Class
End Namespace
