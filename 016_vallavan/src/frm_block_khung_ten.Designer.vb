<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frm_block_khung_ten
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
        Me.cbxAttSBV = New System.Windows.Forms.ComboBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.cbxAttTBV = New System.Windows.Forms.ComboBox()
        Me.lblAttTBV = New System.Windows.Forms.Label()
        Me.btnOK = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'cbxAttSBV
        '
        Me.cbxAttSBV.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbxAttSBV.FormattingEnabled = True
        Me.cbxAttSBV.Location = New System.Drawing.Point(153, 49)
        Me.cbxAttSBV.Name = "cbxAttSBV"
        Me.cbxAttSBV.Size = New System.Drawing.Size(196, 21)
        Me.cbxAttSBV.TabIndex = 8
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.ForeColor = System.Drawing.Color.White
        Me.Label2.Location = New System.Drawing.Point(17, 52)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(128, 13)
        Me.Label2.TabIndex = 7
        Me.Label2.Text = "Text ATT ký hiệu bản vẽ:"
        '
        'cbxAttTBV
        '
        Me.cbxAttTBV.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbxAttTBV.FormattingEnabled = True
        Me.cbxAttTBV.Location = New System.Drawing.Point(153, 22)
        Me.cbxAttTBV.Name = "cbxAttTBV"
        Me.cbxAttTBV.Size = New System.Drawing.Size(196, 21)
        Me.cbxAttTBV.TabIndex = 6
        '
        'lblAttTBV
        '
        Me.lblAttTBV.AutoSize = True
        Me.lblAttTBV.ForeColor = System.Drawing.Color.White
        Me.lblAttTBV.Location = New System.Drawing.Point(17, 25)
        Me.lblAttTBV.Name = "lblAttTBV"
        Me.lblAttTBV.Size = New System.Drawing.Size(109, 13)
        Me.lblAttTBV.TabIndex = 5
        Me.lblAttTBV.Text = "Text ATT tên bản vẽ:"
        '
        'btnOK
        '
        Me.btnOK.Image = My.Resources.Resources.checked
        Me.btnOK.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnOK.Location = New System.Drawing.Point(153, 89)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(196, 39)
        Me.btnOK.TabIndex = 9
        Me.btnOK.Text = "Đồng ý"
        Me.btnOK.UseVisualStyleBackColor = True
        '
        'frm_block_khung_ten
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(59, Byte), Integer), CType(CType(68, Byte), Integer), CType(CType(83, Byte), Integer))
        Me.ClientSize = New System.Drawing.Size(361, 137)
        Me.Controls.Add(Me.btnOK)
        Me.Controls.Add(Me.cbxAttSBV)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.cbxAttTBV)
        Me.Controls.Add(Me.lblAttTBV)
        Me.MaximizeBox = False
        Me.Name = "frm_block_khung_ten"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "sxCAD-Chọn block khung tên | www.cadtools.example"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents cbxAttSBV As System.Windows.Forms.ComboBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents cbxAttTBV As System.Windows.Forms.ComboBox
    Friend WithEvents lblAttTBV As System.Windows.Forms.Label
End Class
