<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class main_in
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
        Me.butChon_Vung_In = New System.Windows.Forms.Button()
        Me.chkChon_Vung_In = New System.Windows.Forms.RadioButton()
        Me.chkTu_Xac_Dinh_Vung_In = New System.Windows.Forms.RadioButton()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.butOK = New System.Windows.Forms.Button()
        Me.butCancel = New System.Windows.Forms.Button()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.cboPloter = New System.Windows.Forms.ComboBox()
        Me.cboStyle_Sheet = New System.Windows.Forms.ComboBox()
        Me.cboMediaName = New System.Windows.Forms.ComboBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.radORIEN_90 = New System.Windows.Forms.RadioButton()
        Me.radORIEN_0 = New System.Windows.Forms.RadioButton()
        Me.radORIEN_Auto = New System.Windows.Forms.RadioButton()
        Me.LinkLabel111 = New System.Windows.Forms.LinkLabel()
        Me.GroupBox6 = New System.Windows.Forms.GroupBox()
        Me.pic_vallaVan = New System.Windows.Forms.PictureBox()
        Me.pic_youtube = New System.Windows.Forms.PictureBox()
        Me.pic_zalo = New System.Windows.Forms.PictureBox()
        Me.Pic_facebook = New System.Windows.Forms.PictureBox()
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.GroupBox6.SuspendLayout()
        CType(Me.pic_vallaVan, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.pic_youtube, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.pic_zalo, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Pic_facebook, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'butChon_Vung_In
        '
        Me.butChon_Vung_In.ForeColor = System.Drawing.Color.Black
        Me.butChon_Vung_In.Location = New System.Drawing.Point(44, 234)
        Me.butChon_Vung_In.Name = "butChon_Vung_In"
        Me.butChon_Vung_In.Size = New System.Drawing.Size(138, 31)
        Me.butChon_Vung_In.TabIndex = 2
        Me.butChon_Vung_In.Text = "Chọn các vùng in"
        Me.butChon_Vung_In.UseVisualStyleBackColor = True
        '
        'chkChon_Vung_In
        '
        Me.chkChon_Vung_In.AutoSize = True
        Me.chkChon_Vung_In.Location = New System.Drawing.Point(19, 243)
        Me.chkChon_Vung_In.Name = "chkChon_Vung_In"
        Me.chkChon_Vung_In.Size = New System.Drawing.Size(14, 13)
        Me.chkChon_Vung_In.TabIndex = 1
        Me.chkChon_Vung_In.UseVisualStyleBackColor = True
        '
        'chkTu_Xac_Dinh_Vung_In
        '
        Me.chkTu_Xac_Dinh_Vung_In.AutoSize = True
        Me.chkTu_Xac_Dinh_Vung_In.Checked = True
        Me.chkTu_Xac_Dinh_Vung_In.Location = New System.Drawing.Point(19, 196)
        Me.chkTu_Xac_Dinh_Vung_In.Name = "chkTu_Xac_Dinh_Vung_In"
        Me.chkTu_Xac_Dinh_Vung_In.Size = New System.Drawing.Size(148, 17)
        Me.chkTu_Xac_Dinh_Vung_In.TabIndex = 0
        Me.chkTu_Xac_Dinh_Vung_In.TabStop = True
        Me.chkTu_Xac_Dinh_Vung_In.Text = "Tự động xác định vùng in"
        Me.chkTu_Xac_Dinh_Vung_In.UseVisualStyleBackColor = True
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.chkChon_Vung_In)
        Me.GroupBox1.Controls.Add(Me.butChon_Vung_In)
        Me.GroupBox1.Controls.Add(Me.butOK)
        Me.GroupBox1.Controls.Add(Me.butCancel)
        Me.GroupBox1.Controls.Add(Me.chkTu_Xac_Dinh_Vung_In)
        Me.GroupBox1.Controls.Add(Me.Label1)
        Me.GroupBox1.Controls.Add(Me.Label3)
        Me.GroupBox1.Controls.Add(Me.cboPloter)
        Me.GroupBox1.Controls.Add(Me.cboStyle_Sheet)
        Me.GroupBox1.Controls.Add(Me.cboMediaName)
        Me.GroupBox1.Controls.Add(Me.Label2)
        Me.GroupBox1.ForeColor = System.Drawing.Color.White
        Me.GroupBox1.Location = New System.Drawing.Point(2, 27)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(426, 287)
        Me.GroupBox1.TabIndex = 110
        Me.GroupBox1.TabStop = False
        '
        'butOK
        '
        Me.butOK.ForeColor = System.Drawing.Color.Black
        Me.butOK.Image = My.Resources.Resources.may_in1
        Me.butOK.Location = New System.Drawing.Point(308, 43)
        Me.butOK.Name = "butOK"
        Me.butOK.Size = New System.Drawing.Size(87, 44)
        Me.butOK.TabIndex = 107
        Me.butOK.Text = "In"
        Me.butOK.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.butOK.UseVisualStyleBackColor = True
        '
        'butCancel
        '
        Me.butCancel.ForeColor = System.Drawing.Color.Black
        Me.butCancel.Image = My.Resources.Resources.huy_bo1
        Me.butCancel.Location = New System.Drawing.Point(308, 126)
        Me.butCancel.Name = "butCancel"
        Me.butCancel.Size = New System.Drawing.Size(87, 43)
        Me.butCancel.TabIndex = 108
        Me.butCancel.Text = "Hủy"
        Me.butCancel.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.butCancel.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(19, 21)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(109, 13)
        Me.Label1.TabIndex = 2
        Me.Label1.Text = "Chọn thông tin máy in"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(19, 126)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(61, 13)
        Me.Label3.TabIndex = 7
        Me.Label3.Text = "Chọn nét in"
        '
        'cboPloter
        '
        Me.cboPloter.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboPloter.FormattingEnabled = True
        Me.cboPloter.Location = New System.Drawing.Point(19, 43)
        Me.cboPloter.Name = "cboPloter"
        Me.cboPloter.Size = New System.Drawing.Size(261, 21)
        Me.cboPloter.TabIndex = 0
        '
        'cboStyle_Sheet
        '
        Me.cboStyle_Sheet.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboStyle_Sheet.FormattingEnabled = True
        Me.cboStyle_Sheet.Location = New System.Drawing.Point(19, 148)
        Me.cboStyle_Sheet.Name = "cboStyle_Sheet"
        Me.cboStyle_Sheet.Size = New System.Drawing.Size(261, 21)
        Me.cboStyle_Sheet.TabIndex = 6
        '
        'cboMediaName
        '
        Me.cboMediaName.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboMediaName.FormattingEnabled = True
        Me.cboMediaName.Location = New System.Drawing.Point(19, 96)
        Me.cboMediaName.Name = "cboMediaName"
        Me.cboMediaName.Size = New System.Drawing.Size(261, 21)
        Me.cboMediaName.TabIndex = 1
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(19, 74)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(75, 13)
        Me.Label2.TabIndex = 3
        Me.Label2.Text = "Chọn khổ giấy"
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.radORIEN_90)
        Me.GroupBox2.Controls.Add(Me.radORIEN_0)
        Me.GroupBox2.Controls.Add(Me.radORIEN_Auto)
        Me.GroupBox2.Location = New System.Drawing.Point(759, 70)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(257, 108)
        Me.GroupBox2.TabIndex = 111
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Hướng khổ giấy"
        '
        'radORIEN_90
        '
        Me.radORIEN_90.AutoSize = True
        Me.radORIEN_90.Location = New System.Drawing.Point(10, 82)
        Me.radORIEN_90.Name = "radORIEN_90"
        Me.radORIEN_90.Size = New System.Drawing.Size(41, 17)
        Me.radORIEN_90.TabIndex = 2
        Me.radORIEN_90.Text = "90°"
        Me.radORIEN_90.UseVisualStyleBackColor = True
        '
        'radORIEN_0
        '
        Me.radORIEN_0.AutoSize = True
        Me.radORIEN_0.Location = New System.Drawing.Point(10, 56)
        Me.radORIEN_0.Name = "radORIEN_0"
        Me.radORIEN_0.Size = New System.Drawing.Size(35, 17)
        Me.radORIEN_0.TabIndex = 1
        Me.radORIEN_0.Text = "0°"
        Me.radORIEN_0.UseVisualStyleBackColor = True
        '
        'radORIEN_Auto
        '
        Me.radORIEN_Auto.AutoSize = True
        Me.radORIEN_Auto.Checked = True
        Me.radORIEN_Auto.Location = New System.Drawing.Point(10, 30)
        Me.radORIEN_Auto.Name = "radORIEN_Auto"
        Me.radORIEN_Auto.Size = New System.Drawing.Size(123, 17)
        Me.radORIEN_Auto.TabIndex = 0
        Me.radORIEN_Auto.TabStop = True
        Me.radORIEN_Auto.Text = "Tự động định hướng"
        Me.radORIEN_Auto.UseVisualStyleBackColor = True
        '
        'LinkLabel111
        '
        Me.LinkLabel111.AutoSize = True
        Me.LinkLabel111.BackColor = System.Drawing.Color.FromArgb(CType(CType(59, Byte), Integer), CType(CType(68, Byte), Integer), CType(CType(83, Byte), Integer))
        Me.LinkLabel111.DisabledLinkColor = System.Drawing.Color.Orange
        Me.LinkLabel111.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.2!, System.Drawing.FontStyle.Bold Or System.Drawing.FontStyle.Italic, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LinkLabel111.ForeColor = System.Drawing.SystemColors.ActiveCaptionText
        Me.LinkLabel111.LinkColor = System.Drawing.Color.Yellow
        Me.LinkLabel111.Location = New System.Drawing.Point(226, 7)
        Me.LinkLabel111.Name = "LinkLabel111"
        Me.LinkLabel111.Size = New System.Drawing.Size(252, 17)
        Me.LinkLabel111.TabIndex = 112
        Me.LinkLabel111.TabStop = True
        Me.LinkLabel111.Text = "Link video hướng dẫn in nhanh ..."
        Me.LinkLabel111.VisitedLinkColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(0, Byte), Integer))
        '
        'GroupBox6
        '
        Me.GroupBox6.Controls.Add(Me.pic_vallaVan)
        Me.GroupBox6.Controls.Add(Me.pic_youtube)
        Me.GroupBox6.Controls.Add(Me.pic_zalo)
        Me.GroupBox6.Controls.Add(Me.Pic_facebook)
        Me.GroupBox6.ForeColor = System.Drawing.Color.White
        Me.GroupBox6.Location = New System.Drawing.Point(436, 28)
        Me.GroupBox6.Margin = New System.Windows.Forms.Padding(2)
        Me.GroupBox6.Name = "GroupBox6"
        Me.GroupBox6.Padding = New System.Windows.Forms.Padding(2)
        Me.GroupBox6.Size = New System.Drawing.Size(176, 286)
        Me.GroupBox6.TabIndex = 113
        Me.GroupBox6.TabStop = False
        Me.GroupBox6.Text = "Kết nối với vallaVan qua các kênh"
        '
        'pic_vallaVan
        '
        Me.pic_vallaVan.Image = My.Resources.Resources.Logo2
        Me.pic_vallaVan.Location = New System.Drawing.Point(9, 54)
        Me.pic_vallaVan.Margin = New System.Windows.Forms.Padding(2)
        Me.pic_vallaVan.Name = "pic_vallaVan"
        Me.pic_vallaVan.Size = New System.Drawing.Size(75, 81)
        Me.pic_vallaVan.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.pic_vallaVan.TabIndex = 97
        Me.pic_vallaVan.TabStop = False
        '
        'pic_youtube
        '
        Me.pic_youtube.Image = My.Resources.Resources.youtube1
        Me.pic_youtube.Location = New System.Drawing.Point(92, 154)
        Me.pic_youtube.Margin = New System.Windows.Forms.Padding(2)
        Me.pic_youtube.Name = "pic_youtube"
        Me.pic_youtube.Size = New System.Drawing.Size(75, 81)
        Me.pic_youtube.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.pic_youtube.TabIndex = 96
        Me.pic_youtube.TabStop = False
        '
        'pic_zalo
        '
        Me.pic_zalo.Image = My.Resources.Resources._65d9beda2498cdc69489
        Me.pic_zalo.Location = New System.Drawing.Point(92, 53)
        Me.pic_zalo.Margin = New System.Windows.Forms.Padding(2)
        Me.pic_zalo.Name = "pic_zalo"
        Me.pic_zalo.Size = New System.Drawing.Size(75, 81)
        Me.pic_zalo.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.pic_zalo.TabIndex = 98
        Me.pic_zalo.TabStop = False
        '
        'Pic_facebook
        '
        Me.Pic_facebook.Image = My.Resources.Resources.Facebook_Logo__2019_
        Me.Pic_facebook.Location = New System.Drawing.Point(9, 154)
        Me.Pic_facebook.Margin = New System.Windows.Forms.Padding(2)
        Me.Pic_facebook.Name = "Pic_facebook"
        Me.Pic_facebook.Size = New System.Drawing.Size(75, 81)
        Me.Pic_facebook.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.Pic_facebook.TabIndex = 95
        Me.Pic_facebook.TabStop = False
        '
        'main_in
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(59, Byte), Integer), CType(CType(68, Byte), Integer), CType(CType(83, Byte), Integer))
        Me.ClientSize = New System.Drawing.Size(617, 315)
        Me.Controls.Add(Me.GroupBox6)
        Me.Controls.Add(Me.LinkLabel111)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.GroupBox1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.Name = "main_in"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "vallaVan-In nhanh trong AutoCAD | www.cadtools.example"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.GroupBox6.ResumeLayout(False)
        CType(Me.pic_vallaVan, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.pic_youtube, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.pic_zalo, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Pic_facebook, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents butChon_Vung_In As System.Windows.Forms.Button
    Friend WithEvents chkChon_Vung_In As System.Windows.Forms.RadioButton
    Friend WithEvents chkTu_Xac_Dinh_Vung_In As System.Windows.Forms.RadioButton
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents butOK As System.Windows.Forms.Button
    Friend WithEvents butCancel As System.Windows.Forms.Button
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents cboPloter As System.Windows.Forms.ComboBox
    Friend WithEvents cboStyle_Sheet As System.Windows.Forms.ComboBox
    Friend WithEvents cboMediaName As System.Windows.Forms.ComboBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents radORIEN_90 As System.Windows.Forms.RadioButton
    Friend WithEvents radORIEN_0 As System.Windows.Forms.RadioButton
    Friend WithEvents radORIEN_Auto As System.Windows.Forms.RadioButton
    Friend WithEvents LinkLabel111 As System.Windows.Forms.LinkLabel
    Friend WithEvents GroupBox6 As System.Windows.Forms.GroupBox
    Friend WithEvents pic_vallaVan As PictureBox
    Friend WithEvents pic_youtube As PictureBox
    Friend WithEvents pic_zalo As PictureBox
    Friend WithEvents Pic_facebook As PictureBox
End Class
