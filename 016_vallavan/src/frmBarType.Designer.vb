<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class frmBarType
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()>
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
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.picType9 = New System.Windows.Forms.PictureBox()
        Me.picType8 = New System.Windows.Forms.PictureBox()
        Me.picType7 = New System.Windows.Forms.PictureBox()
        Me.picType6 = New System.Windows.Forms.PictureBox()
        Me.picType5 = New System.Windows.Forms.PictureBox()
        Me.picType4 = New System.Windows.Forms.PictureBox()
        Me.picType3 = New System.Windows.Forms.PictureBox()
        Me.picType2 = New System.Windows.Forms.PictureBox()
        Me.picType1 = New System.Windows.Forms.PictureBox()
        Me.PictureBox1 = New System.Windows.Forms.PictureBox()
        Me.PictureBox2 = New System.Windows.Forms.PictureBox()
        CType(Me.picType9, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picType8, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picType7, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picType6, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picType5, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picType4, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picType3, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picType2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picType1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBox2, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'picType9
        '
        Me.picType9.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.picType9.Image = My.Resources.Resources.Thep_Tren_Thang_Small
        Me.picType9.Location = New System.Drawing.Point(395, 449)
        Me.picType9.Name = "picType9"
        Me.picType9.Size = New System.Drawing.Size(123, 99)
        Me.picType9.TabIndex = 22
        Me.picType9.TabStop = False
        '
        'picType8
        '
        Me.picType8.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.picType8.Image = My.Resources.Resources.Thep_Tren_Mu_Loai_3_Small
        Me.picType8.Location = New System.Drawing.Point(143, 110)
        Me.picType8.Name = "picType8"
        Me.picType8.Size = New System.Drawing.Size(132, 100)
        Me.picType8.TabIndex = 21
        Me.picType8.TabStop = False
        '
        'picType7
        '
        Me.picType7.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.picType7.Image = My.Resources.Resources.Thep_Tren_Mu_Loai_2_Small
        Me.picType7.Location = New System.Drawing.Point(5, 110)
        Me.picType7.Name = "picType7"
        Me.picType7.Size = New System.Drawing.Size(132, 100)
        Me.picType7.TabIndex = 20
        Me.picType7.TabStop = False
        '
        'picType6
        '
        Me.picType6.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.picType6.Image = My.Resources.Resources.Thep_Tren_Mu_Loai_1_Small
        Me.picType6.Location = New System.Drawing.Point(12, 449)
        Me.picType6.Name = "picType6"
        Me.picType6.Size = New System.Drawing.Size(123, 99)
        Me.picType6.TabIndex = 19
        Me.picType6.TabStop = False
        '
        'picType5
        '
        Me.picType5.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.picType5.Image = My.Resources.Resources.Thep_Duoi_Mu_Small
        Me.picType5.Location = New System.Drawing.Point(143, 4)
        Me.picType5.Name = "picType5"
        Me.picType5.Size = New System.Drawing.Size(132, 100)
        Me.picType5.TabIndex = 18
        Me.picType5.TabStop = False
        '
        'picType4
        '
        Me.picType4.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.picType4.Image = My.Resources.Resources.Thep_Duoi_Thang_Loai_3_Small
        Me.picType4.Location = New System.Drawing.Point(524, 449)
        Me.picType4.Name = "picType4"
        Me.picType4.Size = New System.Drawing.Size(123, 99)
        Me.picType4.TabIndex = 17
        Me.picType4.TabStop = False
        '
        'picType3
        '
        Me.picType3.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.picType3.Image = My.Resources.Resources.Thep_Duoi_Thang_Loai_2_Small
        Me.picType3.Location = New System.Drawing.Point(270, 449)
        Me.picType3.Name = "picType3"
        Me.picType3.Size = New System.Drawing.Size(123, 99)
        Me.picType3.TabIndex = 16
        Me.picType3.TabStop = False
        '
        'picType2
        '
        Me.picType2.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.picType2.Image = My.Resources.Resources.Thep_Duoi_Thang_Loai_1_Small
        Me.picType2.Location = New System.Drawing.Point(141, 449)
        Me.picType2.Name = "picType2"
        Me.picType2.Size = New System.Drawing.Size(123, 99)
        Me.picType2.TabIndex = 15
        Me.picType2.TabStop = False
        '
        'picType1
        '
        Me.picType1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.picType1.Image = My.Resources.Resources.Thep_Duoi_Moc_Small
        Me.picType1.Location = New System.Drawing.Point(5, 4)
        Me.picType1.Name = "picType1"
        Me.picType1.Size = New System.Drawing.Size(132, 100)
        Me.picType1.TabIndex = 14
        Me.picType1.TabStop = False
        '
        'PictureBox1
        '
        Me.PictureBox1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.PictureBox1.Image = My.Resources.Resources.thep_duoi_thang
        Me.PictureBox1.Location = New System.Drawing.Point(143, 216)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(132, 100)
        Me.PictureBox1.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.PictureBox1.TabIndex = 102
        Me.PictureBox1.TabStop = False
        '
        'PictureBox2
        '
        Me.PictureBox2.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.PictureBox2.Image = My.Resources.Resources.thep_tren_bien
        Me.PictureBox2.Location = New System.Drawing.Point(5, 216)
        Me.PictureBox2.Name = "PictureBox2"
        Me.PictureBox2.Size = New System.Drawing.Size(132, 100)
        Me.PictureBox2.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.PictureBox2.TabIndex = 101
        Me.PictureBox2.TabStop = False
        '
        'frmBarType
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(59, Byte), Integer), CType(CType(68, Byte), Integer), CType(CType(83, Byte), Integer))
        Me.ClientSize = New System.Drawing.Size(284, 323)
        Me.Controls.Add(Me.PictureBox1)
        Me.Controls.Add(Me.PictureBox2)
        Me.Controls.Add(Me.picType9)
        Me.Controls.Add(Me.picType8)
        Me.Controls.Add(Me.picType7)
        Me.Controls.Add(Me.picType6)
        Me.Controls.Add(Me.picType5)
        Me.Controls.Add(Me.picType4)
        Me.Controls.Add(Me.picType3)
        Me.Controls.Add(Me.picType2)
        Me.Controls.Add(Me.picType1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.Name = "frmBarType"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "frmBarType"
        CType(Me.picType9, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.picType8, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.picType7, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.picType6, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.picType5, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.picType4, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.picType3, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.picType2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.picType1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBox2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents picType9 As System.Windows.Forms.PictureBox
    Friend WithEvents picType8 As System.Windows.Forms.PictureBox
    Friend WithEvents picType7 As System.Windows.Forms.PictureBox
    Friend WithEvents picType6 As System.Windows.Forms.PictureBox
    Friend WithEvents picType5 As System.Windows.Forms.PictureBox
    Friend WithEvents picType4 As System.Windows.Forms.PictureBox
    Friend WithEvents picType3 As System.Windows.Forms.PictureBox
    Friend WithEvents picType2 As System.Windows.Forms.PictureBox
    Friend WithEvents picType1 As System.Windows.Forms.PictureBox
    Friend WithEvents PictureBox1 As PictureBox
    Friend WithEvents PictureBox2 As PictureBox
End Class
