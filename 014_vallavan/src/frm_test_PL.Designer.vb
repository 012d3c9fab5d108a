<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frm_test_PL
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
        Me.btn_ve_PLL = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'btn_ve_PLL
        '
        Me.btn_ve_PLL.BackColor = System.Drawing.Color.FromArgb(CType(CType(33, Byte), Integer), CType(CType(40, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.btn_ve_PLL.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btn_ve_PLL.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btn_ve_PLL.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btn_ve_PLL.ForeColor = System.Drawing.Color.White
        Me.btn_ve_PLL.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btn_ve_PLL.Location = New System.Drawing.Point(157, 119)
        Me.btn_ve_PLL.Name = "btn_ve_PLL"
        Me.btn_ve_PLL.Size = New System.Drawing.Size(127, 60)
        Me.btn_ve_PLL.TabIndex = 103
        Me.btn_ve_PLL.Text = "&Vẽ Polyline"
        Me.btn_ve_PLL.UseVisualStyleBackColor = False
        '
        'frm_test_PL
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(438, 281)
        Me.Controls.Add(Me.btn_ve_PLL)
        Me.Name = "frm_test_PL"
        Me.Text = "frm_test_PL"
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents btn_ve_PLL As System.Windows.Forms.Button
End Class
