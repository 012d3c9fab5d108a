Namespace Ve_Cot
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmProject_New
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmProject_New))
        Me.txtStory_num = New System.Windows.Forms.TextBox()
        Me.txtStory_Height = New System.Windows.Forms.TextBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.radStory_Mod = New System.Windows.Forms.RadioButton()
        Me.radStory_Uniform = New System.Windows.Forms.RadioButton()
        Me.bEditDetailStory = New System.Windows.Forms.Button()
        Me.bNewProject = New System.Windows.Forms.Button()
        Me.txtBeam_Height = New System.Windows.Forms.TextBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.SuspendLayout()
        '
        'txtStory_num
        '
        Me.txtStory_num.Location = New System.Drawing.Point(172, 8)
        Me.txtStory_num.Margin = New System.Windows.Forms.Padding(2, 2, 2, 2)
        Me.txtStory_num.Name = "txtStory_num"
        Me.txtStory_num.Size = New System.Drawing.Size(62, 20)
        Me.txtStory_num.TabIndex = 5
        Me.txtStory_num.Text = "1"
        Me.txtStory_num.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'txtStory_Height
        '
        Me.txtStory_Height.Location = New System.Drawing.Point(172, 37)
        Me.txtStory_Height.Margin = New System.Windows.Forms.Padding(2, 2, 2, 2)
        Me.txtStory_Height.Name = "txtStory_Height"
        Me.txtStory_Height.Size = New System.Drawing.Size(62, 20)
        Me.txtStory_Height.TabIndex = 7
        Me.txtStory_Height.Text = "3900"
        Me.txtStory_Height.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.ForeColor = System.Drawing.Color.White
        Me.Label1.Location = New System.Drawing.Point(7, 10)
        Me.Label1.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(74, 13)
        Me.Label1.TabIndex = 4
        Me.Label1.Text = "Nhập số tầng:"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.ForeColor = System.Drawing.Color.White
        Me.Label2.Location = New System.Drawing.Point(7, 38)
        Me.Label2.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(135, 13)
        Me.Label2.TabIndex = 6
        Me.Label2.Text = "Nhập chiều cao tầng (mm):"
        '
        'radStory_Mod
        '
        Me.radStory_Mod.AutoSize = True
        Me.radStory_Mod.ForeColor = System.Drawing.Color.White
        Me.radStory_Mod.Location = New System.Drawing.Point(80, 98)
        Me.radStory_Mod.Margin = New System.Windows.Forms.Padding(2, 2, 2, 2)
        Me.radStory_Mod.Name = "radStory_Mod"
        Me.radStory_Mod.Size = New System.Drawing.Size(76, 17)
        Me.radStory_Mod.TabIndex = 2
        Me.radStory_Mod.Text = "Hiệu chỉnh"
        Me.radStory_Mod.UseVisualStyleBackColor = True
        Me.radStory_Mod.Visible = False
        '
        'radStory_Uniform
        '
        Me.radStory_Uniform.AutoSize = True
        Me.radStory_Uniform.Checked = True
        Me.radStory_Uniform.ForeColor = System.Drawing.Color.White
        Me.radStory_Uniform.Location = New System.Drawing.Point(8, 98)
        Me.radStory_Uniform.Margin = New System.Windows.Forms.Padding(2, 2, 2, 2)
        Me.radStory_Uniform.Name = "radStory_Uniform"
        Me.radStory_Uniform.Size = New System.Drawing.Size(68, 17)
        Me.radStory_Uniform.TabIndex = 1
        Me.radStory_Uniform.TabStop = True
        Me.radStory_Uniform.Text = "Đơn giản"
        Me.radStory_Uniform.UseVisualStyleBackColor = True
        Me.radStory_Uniform.Visible = False
        '
        'bEditDetailStory
        '
        Me.bEditDetailStory.BackColor = System.Drawing.Color.FromArgb(CType(CType(33, Byte), Integer), CType(CType(40, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.bEditDetailStory.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.bEditDetailStory.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.bEditDetailStory.ForeColor = System.Drawing.Color.White
        Me.bEditDetailStory.Image = My.Resources.Resources.edit35
        Me.bEditDetailStory.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.bEditDetailStory.Location = New System.Drawing.Point(95, 124)
        Me.bEditDetailStory.Margin = New System.Windows.Forms.Padding(2, 2, 2, 2)
        Me.bEditDetailStory.Name = "bEditDetailStory"
        Me.bEditDetailStory.Size = New System.Drawing.Size(62, 23)
        Me.bEditDetailStory.TabIndex = 69
        Me.bEditDetailStory.Text = "Sửa tầng"
        Me.bEditDetailStory.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.bEditDetailStory.UseVisualStyleBackColor = False
        '
        'bNewProject
        '
        Me.bNewProject.BackColor = System.Drawing.Color.FromArgb(CType(CType(33, Byte), Integer), CType(CType(40, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.bNewProject.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.bNewProject.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.bNewProject.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.bNewProject.ForeColor = System.Drawing.Color.White
        Me.bNewProject.Image = My.Resources.Resources.Apply351
        Me.bNewProject.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.bNewProject.Location = New System.Drawing.Point(170, 124)
        Me.bNewProject.Margin = New System.Windows.Forms.Padding(2, 2, 2, 2)
        Me.bNewProject.Name = "bNewProject"
        Me.bNewProject.Size = New System.Drawing.Size(60, 23)
        Me.bNewProject.TabIndex = 68
        Me.bNewProject.Text = "Xong"
        Me.bNewProject.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.bNewProject.UseVisualStyleBackColor = False
        '
        'txtBeam_Height
        '
        Me.txtBeam_Height.Location = New System.Drawing.Point(172, 69)
        Me.txtBeam_Height.Margin = New System.Windows.Forms.Padding(2, 2, 2, 2)
        Me.txtBeam_Height.Name = "txtBeam_Height"
        Me.txtBeam_Height.Size = New System.Drawing.Size(62, 20)
        Me.txtBeam_Height.TabIndex = 71
        Me.txtBeam_Height.Text = "400"
        Me.txtBeam_Height.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.ForeColor = System.Drawing.Color.White
        Me.Label3.Location = New System.Drawing.Point(7, 70)
        Me.Label3.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(136, 13)
        Me.Label3.TabIndex = 70
        Me.Label3.Text = "Nhập chiều cao Dầm (mm):"
        '
        'frmProject_New
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.AutoSize = True
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(59, Byte), Integer), CType(CType(68, Byte), Integer), CType(CType(83, Byte), Integer))
        Me.ClientSize = New System.Drawing.Size(239, 155)
        Me.Controls.Add(Me.txtBeam_Height)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.bEditDetailStory)
        Me.Controls.Add(Me.bNewProject)
        Me.Controls.Add(Me.txtStory_num)
        Me.Controls.Add(Me.txtStory_Height)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.radStory_Mod)
        Me.Controls.Add(Me.radStory_Uniform)
        Me.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Margin = New System.Windows.Forms.Padding(2, 2, 2, 2)
        Me.Name = "frmProject_New"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Khởi tạo dự án mới | sxCAD"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents txtStory_Height As System.Windows.Forms.TextBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents txtStory_num As System.Windows.Forms.TextBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents radStory_Mod As System.Windows.Forms.RadioButton
    Friend WithEvents radStory_Uniform As System.Windows.Forms.RadioButton
    Friend WithEvents bEditDetailStory As System.Windows.Forms.Button
    Friend WithEvents bNewProject As System.Windows.Forms.Button
    Friend WithEvents txtBeam_Height As System.Windows.Forms.TextBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
End Class
End Namespace
