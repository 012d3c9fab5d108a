<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmMain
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
        Dim resources As ComponentModel.ComponentResourceManager = New ComponentModel.ComponentResourceManager(GetType(frmMain))
        Me.lstColumn = New System.Windows.Forms.ListBox()
        Me.butColumn_Past = New System.Windows.Forms.Button()
        Me.butColumn_Next = New System.Windows.Forms.Button()
        Me.btnSetting = New System.Windows.Forms.Button()
        Me.Button7 = New System.Windows.Forms.Button()
        Me.Button8 = New System.Windows.Forms.Button()
        Me.Button4 = New System.Windows.Forms.Button()
        Me.Button5 = New System.Windows.Forms.Button()
        Me.Button3 = New System.Windows.Forms.Button()
        Me.btnXemLich = New System.Windows.Forms.Button()
        Me.picModel = New System.Windows.Forms.PictureBox()
        Me.picDetail = New System.Windows.Forms.PictureBox()
        CType(Me.picModel, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picDetail, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'lstColumn
        '
        Me.lstColumn.FormattingEnabled = True
        Me.lstColumn.Location = New System.Drawing.Point(6, 292)
        Me.lstColumn.Name = "lstColumn"
        Me.lstColumn.Size = New System.Drawing.Size(164, 277)
        Me.lstColumn.TabIndex = 5
        '
        'butColumn_Past
        '
        Me.butColumn_Past.BackColor = System.Drawing.Color.FromArgb(CType(CType(33, Byte), Integer), CType(CType(40, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.butColumn_Past.ForeColor = System.Drawing.Color.White
        Me.butColumn_Past.Location = New System.Drawing.Point(91, 255)
        Me.butColumn_Past.Name = "butColumn_Past"
        Me.butColumn_Past.Size = New System.Drawing.Size(33, 29)
        Me.butColumn_Past.TabIndex = 6
        Me.butColumn_Past.Text = "<"
        Me.butColumn_Past.UseVisualStyleBackColor = False
        '
        'butColumn_Next
        '
        Me.butColumn_Next.BackColor = System.Drawing.Color.FromArgb(CType(CType(33, Byte), Integer), CType(CType(40, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.butColumn_Next.ForeColor = System.Drawing.Color.White
        Me.butColumn_Next.Location = New System.Drawing.Point(137, 255)
        Me.butColumn_Next.Name = "butColumn_Next"
        Me.butColumn_Next.Size = New System.Drawing.Size(33, 29)
        Me.butColumn_Next.TabIndex = 8
        Me.butColumn_Next.Text = ">"
        Me.butColumn_Next.UseVisualStyleBackColor = False
        '
        'btnSetting
        '
        Me.btnSetting.BackColor = System.Drawing.Color.FromArgb(CType(CType(33, Byte), Integer), CType(CType(40, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.btnSetting.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnSetting.ForeColor = System.Drawing.Color.White
        Me.btnSetting.Image = CType(resources.GetObject("btnSetting.Image"), System.Drawing.Image)
        Me.btnSetting.Location = New System.Drawing.Point(6, 252)
        Me.btnSetting.Name = "btnSetting"
        Me.btnSetting.Size = New System.Drawing.Size(79, 35)
        Me.btnSetting.TabIndex = 39
        Me.btnSetting.UseVisualStyleBackColor = False
        '
        'Button7
        '
        Me.Button7.BackColor = System.Drawing.Color.FromArgb(CType(CType(33, Byte), Integer), CType(CType(40, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.Button7.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Button7.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Button7.ForeColor = System.Drawing.Color.White
        Me.Button7.Image = Global.Concrete_Column_Design.My.Resources.Resources.save_as2
        Me.Button7.ImageAlign = System.Drawing.ContentAlignment.TopCenter
        Me.Button7.Location = New System.Drawing.Point(91, 171)
        Me.Button7.Name = "Button7"
        Me.Button7.Size = New System.Drawing.Size(79, 75)
        Me.Button7.TabIndex = 67
        Me.Button7.Text = "Save As..."
        Me.Button7.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.Button7.UseVisualStyleBackColor = False
        '
        'Button8
        '
        Me.Button8.BackColor = System.Drawing.Color.FromArgb(CType(CType(33, Byte), Integer), CType(CType(40, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.Button8.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Button8.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Button8.ForeColor = System.Drawing.Color.White
        Me.Button8.Image = Global.Concrete_Column_Design.My.Resources.Resources.delete2
        Me.Button8.ImageAlign = System.Drawing.ContentAlignment.TopCenter
        Me.Button8.Location = New System.Drawing.Point(6, 171)
        Me.Button8.Name = "Button8"
        Me.Button8.Size = New System.Drawing.Size(79, 75)
        Me.Button8.TabIndex = 66
        Me.Button8.Text = "Delete"
        Me.Button8.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.Button8.UseVisualStyleBackColor = False
        '
        'Button4
        '
        Me.Button4.BackColor = System.Drawing.Color.FromArgb(CType(CType(33, Byte), Integer), CType(CType(40, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.Button4.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Button4.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Button4.ForeColor = System.Drawing.Color.White
        Me.Button4.Image = Global.Concrete_Column_Design.My.Resources.Resources.save2
        Me.Button4.ImageAlign = System.Drawing.ContentAlignment.TopCenter
        Me.Button4.Location = New System.Drawing.Point(91, 90)
        Me.Button4.Name = "Button4"
        Me.Button4.Size = New System.Drawing.Size(79, 75)
        Me.Button4.TabIndex = 65
        Me.Button4.Text = "Save"
        Me.Button4.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.Button4.UseVisualStyleBackColor = False
        '
        'Button5
        '
        Me.Button5.BackColor = System.Drawing.Color.FromArgb(CType(CType(33, Byte), Integer), CType(CType(40, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.Button5.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Button5.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Button5.ForeColor = System.Drawing.Color.White
        Me.Button5.Image = Global.Concrete_Column_Design.My.Resources.Resources.new2
        Me.Button5.ImageAlign = System.Drawing.ContentAlignment.TopCenter
        Me.Button5.Location = New System.Drawing.Point(6, 7)
        Me.Button5.Name = "Button5"
        Me.Button5.Size = New System.Drawing.Size(79, 75)
        Me.Button5.TabIndex = 64
        Me.Button5.Text = "New Column"
        Me.Button5.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.Button5.UseVisualStyleBackColor = False
        '
        'Button3
        '
        Me.Button3.BackColor = System.Drawing.Color.FromArgb(CType(CType(33, Byte), Integer), CType(CType(40, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.Button3.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Button3.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Button3.ForeColor = System.Drawing.Color.White
        Me.Button3.Image = Global.Concrete_Column_Design.My.Resources.Resources.Open2
        Me.Button3.ImageAlign = System.Drawing.ContentAlignment.TopCenter
        Me.Button3.Location = New System.Drawing.Point(6, 90)
        Me.Button3.Name = "Button3"
        Me.Button3.Size = New System.Drawing.Size(79, 75)
        Me.Button3.TabIndex = 63
        Me.Button3.Text = "Open"
        Me.Button3.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.Button3.UseVisualStyleBackColor = False
        '
        'btnXemLich
        '
        Me.btnXemLich.BackColor = System.Drawing.Color.FromArgb(CType(CType(33, Byte), Integer), CType(CType(40, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.btnXemLich.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnXemLich.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnXemLich.ForeColor = System.Drawing.Color.White
        Me.btnXemLich.Image = Global.Concrete_Column_Design.My.Resources.Resources.add2
        Me.btnXemLich.ImageAlign = System.Drawing.ContentAlignment.TopCenter
        Me.btnXemLich.Location = New System.Drawing.Point(91, 7)
        Me.btnXemLich.Name = "btnXemLich"
        Me.btnXemLich.Size = New System.Drawing.Size(79, 75)
        Me.btnXemLich.TabIndex = 62
        Me.btnXemLich.Text = "Add Column"
        Me.btnXemLich.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.btnXemLich.UseVisualStyleBackColor = False
        '
        'picModel
        '
        Me.picModel.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.picModel.BackColor = System.Drawing.Color.FromArgb(CType(CType(33, Byte), Integer), CType(CType(40, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.picModel.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.picModel.Location = New System.Drawing.Point(176, 7)
        Me.picModel.Name = "picModel"
        Me.picModel.Size = New System.Drawing.Size(854, 560)
        Me.picModel.TabIndex = 2
        Me.picModel.TabStop = False
        '
        'picDetail
        '
        Me.picDetail.BackColor = System.Drawing.Color.Black
        Me.picDetail.Location = New System.Drawing.Point(241, 288)
        Me.picDetail.Name = "picDetail"
        Me.picDetail.Size = New System.Drawing.Size(166, 71)
        Me.picDetail.TabIndex = 9
        Me.picDetail.TabStop = False
        Me.picDetail.Visible = False
        '
        'frmMain
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.AutoSize = True
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(59, Byte), Integer), CType(CType(68, Byte), Integer), CType(CType(83, Byte), Integer))
        Me.ClientSize = New System.Drawing.Size(1039, 577)
        Me.Controls.Add(Me.butColumn_Next)
        Me.Controls.Add(Me.btnSetting)
        Me.Controls.Add(Me.butColumn_Past)
        Me.Controls.Add(Me.Button7)
        Me.Controls.Add(Me.Button8)
        Me.Controls.Add(Me.Button4)
        Me.Controls.Add(Me.Button5)
        Me.Controls.Add(Me.Button3)
        Me.Controls.Add(Me.btnXemLich)
        Me.Controls.Add(Me.lstColumn)
        Me.Controls.Add(Me.picModel)
        Me.Controls.Add(Me.picDetail)
        Me.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ForeColor = System.Drawing.Color.White
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "frmMain"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "vallaVan-Thiết kế cột | www.altarix.com"
        CType(Me.picModel, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.picDetail, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents picModel As PictureBox
    Friend WithEvents lstColumn As ListBox
    Friend WithEvents butColumn_Past As Button
    Friend WithEvents butColumn_Next As Button
    Friend WithEvents picDetail As PictureBox
    Friend WithEvents btnSetting As Button
    Friend WithEvents Button7 As Button
    Friend WithEvents Button8 As Button
    Friend WithEvents Button4 As Button
    Friend WithEvents Button5 As Button
    Friend WithEvents Button3 As Button
    Friend WithEvents btnXemLich As Button
End Class
