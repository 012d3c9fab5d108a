<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmCopyBeamFromPlan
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmCopyBeamFromPlan))
        Me.lstPlan = New System.Windows.Forms.ListBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.lstBeam = New System.Windows.Forms.ListBox()
        Me.butOK = New System.Windows.Forms.Button()
        Me.butCancel = New System.Windows.Forms.Button()
        Me.chkUpdateEL = New System.Windows.Forms.CheckBox()
        Me.Button17 = New System.Windows.Forms.Button()
        Me.Button15 = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'lstPlan
        '
        Me.lstPlan.FormattingEnabled = True
        Me.lstPlan.ItemHeight = 16
        Me.lstPlan.Location = New System.Drawing.Point(13, 34)
        Me.lstPlan.Name = "lstPlan"
        Me.lstPlan.Size = New System.Drawing.Size(152, 404)
        Me.lstPlan.TabIndex = 0
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.ForeColor = System.Drawing.Color.White
        Me.Label1.Location = New System.Drawing.Point(10, 14)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(91, 16)
        Me.Label1.TabIndex = 1
        Me.Label1.Text = "Tên mặt bằng"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.ForeColor = System.Drawing.Color.White
        Me.Label2.Location = New System.Drawing.Point(168, 14)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(120, 16)
        Me.Label2.TabIndex = 3
        Me.Label2.Text = "Tên dầm cần copy"
        '
        'lstBeam
        '
        Me.lstBeam.FormattingEnabled = True
        Me.lstBeam.ItemHeight = 16
        Me.lstBeam.Location = New System.Drawing.Point(171, 34)
        Me.lstBeam.Name = "lstBeam"
        Me.lstBeam.SelectionMode = System.Windows.Forms.SelectionMode.MultiExtended
        Me.lstBeam.Size = New System.Drawing.Size(162, 404)
        Me.lstBeam.TabIndex = 2
        '
        'butOK
        '
        Me.butOK.Location = New System.Drawing.Point(370, 53)
        Me.butOK.Name = "butOK"
        Me.butOK.Size = New System.Drawing.Size(39, 50)
        Me.butOK.TabIndex = 9
        Me.butOK.Text = "Copy"
        Me.butOK.UseVisualStyleBackColor = True
        '
        'butCancel
        '
        Me.butCancel.Location = New System.Drawing.Point(365, 174)
        Me.butCancel.Name = "butCancel"
        Me.butCancel.Size = New System.Drawing.Size(44, 50)
        Me.butCancel.TabIndex = 10
        Me.butCancel.Text = "Hủy bỏ"
        Me.butCancel.UseVisualStyleBackColor = True
        '
        'chkUpdateEL
        '
        Me.chkUpdateEL.AutoSize = True
        Me.chkUpdateEL.Checked = True
        Me.chkUpdateEL.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkUpdateEL.Location = New System.Drawing.Point(10, 459)
        Me.chkUpdateEL.Name = "chkUpdateEL"
        Me.chkUpdateEL.Size = New System.Drawing.Size(205, 20)
        Me.chkUpdateEL.TabIndex = 11
        Me.chkUpdateEL.Text = "Đổi cao độ theo mặt bằng mới"
        Me.chkUpdateEL.UseVisualStyleBackColor = True
        '
        'Button17
        '
        Me.Button17.BackColor = System.Drawing.Color.FromArgb(CType(CType(33, Byte), Integer), CType(CType(40, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.Button17.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Button17.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Button17.ForeColor = System.Drawing.Color.White
        Me.Button17.Image = My.Resources.Resources.copy__2_
        Me.Button17.ImageAlign = System.Drawing.ContentAlignment.TopCenter
        Me.Button17.Location = New System.Drawing.Point(346, 34)
        Me.Button17.Name = "Button17"
        Me.Button17.Size = New System.Drawing.Size(82, 100)
        Me.Button17.TabIndex = 73
        Me.Button17.Text = "Copy dầm"
        Me.Button17.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.Button17.UseVisualStyleBackColor = False
        '
        'Button15
        '
        Me.Button15.BackColor = System.Drawing.Color.FromArgb(CType(CType(33, Byte), Integer), CType(CType(40, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.Button15.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Button15.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Button15.ForeColor = System.Drawing.Color.White
        Me.Button15.Image = My.Resources.Resources._1delete
        Me.Button15.ImageAlign = System.Drawing.ContentAlignment.TopCenter
        Me.Button15.Location = New System.Drawing.Point(346, 148)
        Me.Button15.Name = "Button15"
        Me.Button15.Size = New System.Drawing.Size(82, 100)
        Me.Button15.TabIndex = 72
        Me.Button15.Text = "Đóng"
        Me.Button15.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.Button15.UseVisualStyleBackColor = False
        '
        'frmCopyBeamFromPlan
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.AutoSize = True
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(59, Byte), Integer), CType(CType(68, Byte), Integer), CType(CType(83, Byte), Integer))
        Me.ClientSize = New System.Drawing.Size(441, 454)
        Me.Controls.Add(Me.Button17)
        Me.Controls.Add(Me.Button15)
        Me.Controls.Add(Me.lstPlan)
        Me.Controls.Add(Me.chkUpdateEL)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.butCancel)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.lstBeam)
        Me.Controls.Add(Me.butOK)
        Me.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.Name = "frmCopyBeamFromPlan"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "sxCAD-Copy dầm từ mặt bằng khác | www.beamsoft-vendor.example"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents lstPlan As ListBox
    Friend WithEvents Label1 As Label
    Friend WithEvents Label2 As Label
    Friend WithEvents lstBeam As ListBox
    Friend WithEvents butOK As Button
    Friend WithEvents butCancel As Button
    Friend WithEvents chkUpdateEL As CheckBox
    Friend WithEvents Button17 As Button
    Friend WithEvents Button15 As Button
End Class
