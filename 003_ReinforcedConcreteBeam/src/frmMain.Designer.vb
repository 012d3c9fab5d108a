<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class frmMain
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmMain))
        Me.butAdd_Full_Beam = New System.Windows.Forms.Button()
        Me.butAdd_Section_Beam = New System.Windows.Forms.Button()
        Me.butAdd_Copy = New System.Windows.Forms.Button()
        Me.butDel = New System.Windows.Forms.Button()
        Me.cboPlan = New System.Windows.Forms.ComboBox()
        Me.lstBeam = New System.Windows.Forms.ListBox()
        Me.butMod = New System.Windows.Forms.Button()
        Me.butCopy_from_Plan = New System.Windows.Forms.Button()
        Me.butCopy_from_File = New System.Windows.Forms.Button()
        Me.Button1 = New System.Windows.Forms.Button()
        Me.Button2 = New System.Windows.Forms.Button()
        Me.Button3 = New System.Windows.Forms.Button()
        Me.Button4 = New System.Windows.Forms.Button()
        Me.Button5 = New System.Windows.Forms.Button()
        Me.Button6 = New System.Windows.Forms.Button()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.butMoveDown = New System.Windows.Forms.Button()
        Me.butMoveUp = New System.Windows.Forms.Button()
        Me.picModel = New System.Windows.Forms.PictureBox()
        Me.Button16 = New System.Windows.Forms.Button()
        Me.Button17 = New System.Windows.Forms.Button()
        Me.Button7 = New System.Windows.Forms.Button()
        Me.Button15 = New System.Windows.Forms.Button()
        Me.btnXemLich = New System.Windows.Forms.Button()
        Me.Button14 = New System.Windows.Forms.Button()
        Me.Button13 = New System.Windows.Forms.Button()
        Me.Button12 = New System.Windows.Forms.Button()
        Me.Button11 = New System.Windows.Forms.Button()
        Me.Button10 = New System.Windows.Forms.Button()
        Me.Button9 = New System.Windows.Forms.Button()
        Me.Button8 = New System.Windows.Forms.Button()
        Me.Button18 = New System.Windows.Forms.Button()
        Me.GroupBox6 = New System.Windows.Forms.GroupBox()
        Me.pic_vallaVan = New System.Windows.Forms.PictureBox()
        Me.pic_youtube = New System.Windows.Forms.PictureBox()
        Me.pic_zalo = New System.Windows.Forms.PictureBox()
        Me.Pic_facebook = New System.Windows.Forms.PictureBox()
        Me.LinkLabel111 = New System.Windows.Forms.LinkLabel()
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        CType(Me.picModel, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox6.SuspendLayout()
        CType(Me.pic_vallaVan, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.pic_youtube, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.pic_zalo, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Pic_facebook, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'butAdd_Full_Beam
        '
        Me.butAdd_Full_Beam.Location = New System.Drawing.Point(208, 145)
        Me.butAdd_Full_Beam.Name = "butAdd_Full_Beam"
        Me.butAdd_Full_Beam.Size = New System.Drawing.Size(84, 46)
        Me.butAdd_Full_Beam.TabIndex = 2
        Me.butAdd_Full_Beam.Text = "Thêm Dầm dạng đầy đủ"
        Me.butAdd_Full_Beam.UseVisualStyleBackColor = True
        '
        'butAdd_Section_Beam
        '
        Me.butAdd_Section_Beam.Location = New System.Drawing.Point(337, 152)
        Me.butAdd_Section_Beam.Name = "butAdd_Section_Beam"
        Me.butAdd_Section_Beam.Size = New System.Drawing.Size(76, 50)
        Me.butAdd_Section_Beam.TabIndex = 3
        Me.butAdd_Section_Beam.Text = "Thêm Dầm dạng mặt cắt"
        Me.butAdd_Section_Beam.UseVisualStyleBackColor = True
        '
        'butAdd_Copy
        '
        Me.butAdd_Copy.Location = New System.Drawing.Point(54, 55)
        Me.butAdd_Copy.Name = "butAdd_Copy"
        Me.butAdd_Copy.Size = New System.Drawing.Size(84, 27)
        Me.butAdd_Copy.TabIndex = 4
        Me.butAdd_Copy.Text = "Copy"
        Me.butAdd_Copy.UseVisualStyleBackColor = True
        '
        'butDel
        '
        Me.butDel.Location = New System.Drawing.Point(586, 143)
        Me.butDel.Name = "butDel"
        Me.butDel.Size = New System.Drawing.Size(84, 27)
        Me.butDel.TabIndex = 5
        Me.butDel.Text = "Xóa"
        Me.butDel.UseVisualStyleBackColor = True
        '
        'cboPlan
        '
        Me.cboPlan.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboPlan.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cboPlan.FormattingEnabled = True
        Me.cboPlan.Location = New System.Drawing.Point(12, 18)
        Me.cboPlan.Name = "cboPlan"
        Me.cboPlan.Size = New System.Drawing.Size(148, 28)
        Me.cboPlan.TabIndex = 0
        '
        'lstBeam
        '
        Me.lstBeam.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lstBeam.FormattingEnabled = True
        Me.lstBeam.ItemHeight = 20
        Me.lstBeam.Location = New System.Drawing.Point(12, 19)
        Me.lstBeam.Name = "lstBeam"
        Me.lstBeam.Size = New System.Drawing.Size(148, 224)
        Me.lstBeam.TabIndex = 7
        '
        'butMod
        '
        Me.butMod.Location = New System.Drawing.Point(462, 164)
        Me.butMod.Name = "butMod"
        Me.butMod.Size = New System.Drawing.Size(84, 27)
        Me.butMod.TabIndex = 9
        Me.butMod.Text = "Hiệu chỉnh"
        Me.butMod.UseVisualStyleBackColor = True
        '
        'butCopy_from_Plan
        '
        Me.butCopy_from_Plan.Location = New System.Drawing.Point(54, 88)
        Me.butCopy_from_Plan.Name = "butCopy_from_Plan"
        Me.butCopy_from_Plan.Size = New System.Drawing.Size(84, 27)
        Me.butCopy_from_Plan.TabIndex = 12
        Me.butCopy_from_Plan.Text = "Copy từ mặt bằng khác"
        Me.butCopy_from_Plan.UseVisualStyleBackColor = True
        '
        'butCopy_from_File
        '
        Me.butCopy_from_File.Location = New System.Drawing.Point(54, 55)
        Me.butCopy_from_File.Name = "butCopy_from_File"
        Me.butCopy_from_File.Size = New System.Drawing.Size(84, 27)
        Me.butCopy_from_File.TabIndex = 13
        Me.butCopy_from_File.Text = "Copy từ File khác"
        Me.butCopy_from_File.UseVisualStyleBackColor = True
        '
        'Button1
        '
        Me.Button1.Location = New System.Drawing.Point(735, 89)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(54, 27)
        Me.Button1.TabIndex = 14
        Me.Button1.Text = "Thiết lập mặt bằng"
        Me.Button1.UseVisualStyleBackColor = True
        '
        'Button2
        '
        Me.Button2.Location = New System.Drawing.Point(731, 168)
        Me.Button2.Name = "Button2"
        Me.Button2.Size = New System.Drawing.Size(54, 27)
        Me.Button2.TabIndex = 15
        Me.Button2.Text = "Thiết lập số lượng cốt thép"
        Me.Button2.UseVisualStyleBackColor = True
        '
        'Button3
        '
        Me.Button3.Location = New System.Drawing.Point(208, 20)
        Me.Button3.Name = "Button3"
        Me.Button3.Size = New System.Drawing.Size(84, 27)
        Me.Button3.TabIndex = 16
        Me.Button3.Text = "Tạo file mới"
        Me.Button3.UseVisualStyleBackColor = True
        '
        'Button4
        '
        Me.Button4.Location = New System.Drawing.Point(329, 20)
        Me.Button4.Name = "Button4"
        Me.Button4.Size = New System.Drawing.Size(84, 27)
        Me.Button4.TabIndex = 17
        Me.Button4.Text = "Mở file cũ"
        Me.Button4.UseVisualStyleBackColor = True
        '
        'Button5
        '
        Me.Button5.Location = New System.Drawing.Point(588, 20)
        Me.Button5.Name = "Button5"
        Me.Button5.Size = New System.Drawing.Size(84, 27)
        Me.Button5.TabIndex = 18
        Me.Button5.Text = "Lưu"
        Me.Button5.UseVisualStyleBackColor = True
        '
        'Button6
        '
        Me.Button6.Location = New System.Drawing.Point(329, 281)
        Me.Button6.Name = "Button6"
        Me.Button6.Size = New System.Drawing.Size(84, 27)
        Me.Button6.TabIndex = 19
        Me.Button6.Text = "Lưu tên khác"
        Me.Button6.UseVisualStyleBackColor = True
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.cboPlan)
        Me.GroupBox1.ForeColor = System.Drawing.Color.White
        Me.GroupBox1.Location = New System.Drawing.Point(12, 12)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(171, 56)
        Me.GroupBox1.TabIndex = 61
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Danh sách tầng"
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.butMoveDown)
        Me.GroupBox3.Controls.Add(Me.butMoveUp)
        Me.GroupBox3.Controls.Add(Me.lstBeam)
        Me.GroupBox3.Controls.Add(Me.butCopy_from_Plan)
        Me.GroupBox3.Controls.Add(Me.butAdd_Copy)
        Me.GroupBox3.Controls.Add(Me.picModel)
        Me.GroupBox3.Controls.Add(Me.butCopy_from_File)
        Me.GroupBox3.ForeColor = System.Drawing.Color.White
        Me.GroupBox3.Location = New System.Drawing.Point(12, 74)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(171, 256)
        Me.GroupBox3.TabIndex = 62
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "Danh sách dầm"
        '
        'butMoveDown
        '
        Me.butMoveDown.Image = CType(resources.GetObject("butMoveDown.Image"), System.Drawing.Image)
        Me.butMoveDown.Location = New System.Drawing.Point(128, 207)
        Me.butMoveDown.Name = "butMoveDown"
        Me.butMoveDown.Size = New System.Drawing.Size(32, 36)
        Me.butMoveDown.TabIndex = 11
        Me.butMoveDown.UseVisualStyleBackColor = True
        '
        'butMoveUp
        '
        Me.butMoveUp.Image = CType(resources.GetObject("butMoveUp.Image"), System.Drawing.Image)
        Me.butMoveUp.Location = New System.Drawing.Point(128, 156)
        Me.butMoveUp.Name = "butMoveUp"
        Me.butMoveUp.Size = New System.Drawing.Size(32, 36)
        Me.butMoveUp.TabIndex = 10
        Me.butMoveUp.UseVisualStyleBackColor = True
        '
        'picModel
        '
        Me.picModel.BackColor = System.Drawing.Color.Black
        Me.picModel.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.picModel.Location = New System.Drawing.Point(27, 32)
        Me.picModel.Name = "picModel"
        Me.picModel.Size = New System.Drawing.Size(63, 50)
        Me.picModel.TabIndex = 8
        Me.picModel.TabStop = False
        '
        'Button16
        '
        Me.Button16.Location = New System.Drawing.Point(208, 258)
        Me.Button16.Name = "Button16"
        Me.Button16.Size = New System.Drawing.Size(84, 27)
        Me.Button16.TabIndex = 70
        Me.Button16.Text = "Copy"
        Me.Button16.UseVisualStyleBackColor = True
        '
        'Button17
        '
        Me.Button17.BackColor = System.Drawing.Color.FromArgb(CType(CType(33, Byte), Integer), CType(CType(40, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.Button17.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Button17.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Button17.ForeColor = System.Drawing.Color.White
        Me.Button17.Image = My.Resources.Resources.copy__2_
        Me.Button17.ImageAlign = System.Drawing.ContentAlignment.TopCenter
        Me.Button17.Location = New System.Drawing.Point(441, 18)
        Me.Button17.Name = "Button17"
        Me.Button17.Size = New System.Drawing.Size(120, 100)
        Me.Button17.TabIndex = 71
        Me.Button17.Text = "Copy dầm"
        Me.Button17.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.Button17.UseVisualStyleBackColor = False
        '
        'Button7
        '
        Me.Button7.BackColor = System.Drawing.Color.FromArgb(CType(CType(33, Byte), Integer), CType(CType(40, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.Button7.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Button7.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Button7.ForeColor = System.Drawing.Color.White
        Me.Button7.Image = My.Resources.Resources.sSettings30
        Me.Button7.ImageAlign = System.Drawing.ContentAlignment.TopCenter
        Me.Button7.Location = New System.Drawing.Point(693, 124)
        Me.Button7.Name = "Button7"
        Me.Button7.Size = New System.Drawing.Size(120, 100)
        Me.Button7.TabIndex = 60
        Me.Button7.Text = "Bố trí số lượng thép mặt cắt"
        Me.Button7.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.Button7.UseVisualStyleBackColor = False
        '
        'Button15
        '
        Me.Button15.BackColor = System.Drawing.Color.FromArgb(CType(CType(33, Byte), Integer), CType(CType(40, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.Button15.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Button15.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Button15.ForeColor = System.Drawing.Color.White
        Me.Button15.Image = My.Resources.Resources._1delete
        Me.Button15.ImageAlign = System.Drawing.ContentAlignment.TopCenter
        Me.Button15.Location = New System.Drawing.Point(567, 124)
        Me.Button15.Name = "Button15"
        Me.Button15.Size = New System.Drawing.Size(120, 100)
        Me.Button15.TabIndex = 69
        Me.Button15.Text = "Xóa dầm"
        Me.Button15.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.Button15.UseVisualStyleBackColor = False
        '
        'btnXemLich
        '
        Me.btnXemLich.BackColor = System.Drawing.Color.FromArgb(CType(CType(33, Byte), Integer), CType(CType(40, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.btnXemLich.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnXemLich.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnXemLich.ForeColor = System.Drawing.Color.White
        Me.btnXemLich.Image = My.Resources.Resources.Settings30
        Me.btnXemLich.ImageAlign = System.Drawing.ContentAlignment.TopCenter
        Me.btnXemLich.Location = New System.Drawing.Point(693, 18)
        Me.btnXemLich.Name = "btnXemLich"
        Me.btnXemLich.Size = New System.Drawing.Size(120, 100)
        Me.btnXemLich.TabIndex = 59
        Me.btnXemLich.Text = "Thiết lập mặt bằng"
        Me.btnXemLich.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.btnXemLich.UseVisualStyleBackColor = False
        '
        'Button14
        '
        Me.Button14.BackColor = System.Drawing.Color.FromArgb(CType(CType(33, Byte), Integer), CType(CType(40, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.Button14.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Button14.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Button14.ForeColor = System.Drawing.Color.White
        Me.Button14.Image = My.Resources.Resources._1edit
        Me.Button14.ImageAlign = System.Drawing.ContentAlignment.TopCenter
        Me.Button14.Location = New System.Drawing.Point(441, 124)
        Me.Button14.Name = "Button14"
        Me.Button14.Size = New System.Drawing.Size(120, 100)
        Me.Button14.TabIndex = 68
        Me.Button14.Text = "Chỉnh sửa dầm"
        Me.Button14.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.Button14.UseVisualStyleBackColor = False
        '
        'Button13
        '
        Me.Button13.BackColor = System.Drawing.Color.FromArgb(CType(CType(33, Byte), Integer), CType(CType(40, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.Button13.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Button13.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Button13.ForeColor = System.Drawing.Color.White
        Me.Button13.Image = My.Resources.Resources._1new_add1
        Me.Button13.ImageAlign = System.Drawing.ContentAlignment.TopCenter
        Me.Button13.Location = New System.Drawing.Point(315, 124)
        Me.Button13.Name = "Button13"
        Me.Button13.Size = New System.Drawing.Size(120, 100)
        Me.Button13.TabIndex = 67
        Me.Button13.Text = "Thêm dầm mặt cắt"
        Me.Button13.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.Button13.UseVisualStyleBackColor = False
        '
        'Button12
        '
        Me.Button12.BackColor = System.Drawing.Color.FromArgb(CType(CType(33, Byte), Integer), CType(CType(40, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.Button12.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Button12.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Button12.ForeColor = System.Drawing.Color.White
        Me.Button12.Image = My.Resources.Resources.add80
        Me.Button12.ImageAlign = System.Drawing.ContentAlignment.TopCenter
        Me.Button12.Location = New System.Drawing.Point(189, 124)
        Me.Button12.Name = "Button12"
        Me.Button12.Size = New System.Drawing.Size(120, 100)
        Me.Button12.TabIndex = 66
        Me.Button12.Text = "Thêm dầm đầy đủ"
        Me.Button12.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.Button12.UseVisualStyleBackColor = False
        '
        'Button11
        '
        Me.Button11.BackColor = System.Drawing.Color.FromArgb(CType(CType(33, Byte), Integer), CType(CType(40, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.Button11.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Button11.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Button11.ForeColor = System.Drawing.Color.White
        Me.Button11.Image = My.Resources.Resources._1save_as
        Me.Button11.ImageAlign = System.Drawing.ContentAlignment.TopCenter
        Me.Button11.Location = New System.Drawing.Point(315, 230)
        Me.Button11.Name = "Button11"
        Me.Button11.Size = New System.Drawing.Size(120, 100)
        Me.Button11.TabIndex = 65
        Me.Button11.Text = "Lưu tên khác"
        Me.Button11.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.Button11.UseVisualStyleBackColor = False
        '
        'Button10
        '
        Me.Button10.BackColor = System.Drawing.Color.FromArgb(CType(CType(33, Byte), Integer), CType(CType(40, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.Button10.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Button10.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Button10.ForeColor = System.Drawing.Color.White
        Me.Button10.Image = My.Resources.Resources._1save
        Me.Button10.ImageAlign = System.Drawing.ContentAlignment.TopCenter
        Me.Button10.Location = New System.Drawing.Point(190, 230)
        Me.Button10.Name = "Button10"
        Me.Button10.Size = New System.Drawing.Size(120, 100)
        Me.Button10.TabIndex = 64
        Me.Button10.Text = "Lưu file"
        Me.Button10.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.Button10.UseVisualStyleBackColor = False
        '
        'Button9
        '
        Me.Button9.BackColor = System.Drawing.Color.FromArgb(CType(CType(33, Byte), Integer), CType(CType(40, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.Button9.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Button9.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Button9.ForeColor = System.Drawing.Color.White
        Me.Button9.Image = My.Resources.Resources._1Open
        Me.Button9.ImageAlign = System.Drawing.ContentAlignment.TopCenter
        Me.Button9.Location = New System.Drawing.Point(315, 18)
        Me.Button9.Name = "Button9"
        Me.Button9.Size = New System.Drawing.Size(120, 100)
        Me.Button9.TabIndex = 63
        Me.Button9.Text = "Mở file cũ"
        Me.Button9.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.Button9.UseVisualStyleBackColor = False
        '
        'Button8
        '
        Me.Button8.BackColor = System.Drawing.Color.FromArgb(CType(CType(33, Byte), Integer), CType(CType(40, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.Button8.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Button8.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Button8.ForeColor = System.Drawing.Color.White
        Me.Button8.Image = My.Resources.Resources.new80
        Me.Button8.ImageAlign = System.Drawing.ContentAlignment.TopCenter
        Me.Button8.Location = New System.Drawing.Point(189, 18)
        Me.Button8.Name = "Button8"
        Me.Button8.Size = New System.Drawing.Size(120, 100)
        Me.Button8.TabIndex = 61
        Me.Button8.Text = "Tạo file mới"
        Me.Button8.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.Button8.UseVisualStyleBackColor = False
        '
        'Button18
        '
        Me.Button18.BackColor = System.Drawing.Color.FromArgb(CType(CType(33, Byte), Integer), CType(CType(40, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.Button18.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Button18.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Button18.ForeColor = System.Drawing.Color.White
        Me.Button18.Image = My.Resources.Resources.copy__2_
        Me.Button18.ImageAlign = System.Drawing.ContentAlignment.TopCenter
        Me.Button18.Location = New System.Drawing.Point(567, 18)
        Me.Button18.Name = "Button18"
        Me.Button18.Size = New System.Drawing.Size(120, 100)
        Me.Button18.TabIndex = 111
        Me.Button18.Text = "Copy dầm mặt bằng"
        Me.Button18.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.Button18.UseVisualStyleBackColor = False
        '
        'GroupBox6
        '
        Me.GroupBox6.Controls.Add(Me.pic_vallaVan)
        Me.GroupBox6.Controls.Add(Me.pic_youtube)
        Me.GroupBox6.Controls.Add(Me.pic_zalo)
        Me.GroupBox6.Controls.Add(Me.Pic_facebook)
        Me.GroupBox6.ForeColor = System.Drawing.Color.White
        Me.GroupBox6.Location = New System.Drawing.Point(441, 230)
        Me.GroupBox6.Margin = New System.Windows.Forms.Padding(2)
        Me.GroupBox6.Name = "GroupBox6"
        Me.GroupBox6.Padding = New System.Windows.Forms.Padding(2)
        Me.GroupBox6.Size = New System.Drawing.Size(372, 100)
        Me.GroupBox6.TabIndex = 113
        Me.GroupBox6.TabStop = False
        Me.GroupBox6.Text = "Kết nối với vallaVan"
        '
        'pic_vallaVan
        '
        Me.pic_vallaVan.Image = CType(resources.GetObject("pic_vallaVan.Image"), System.Drawing.Image)
        Me.pic_vallaVan.Location = New System.Drawing.Point(21, 28)
        Me.pic_vallaVan.Margin = New System.Windows.Forms.Padding(2)
        Me.pic_vallaVan.Name = "pic_vallaVan"
        Me.pic_vallaVan.Size = New System.Drawing.Size(50, 50)
        Me.pic_vallaVan.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.pic_vallaVan.TabIndex = 97
        Me.pic_vallaVan.TabStop = False
        '
        'pic_youtube
        '
        Me.pic_youtube.Image = CType(resources.GetObject("pic_youtube.Image"), System.Drawing.Image)
        Me.pic_youtube.Location = New System.Drawing.Point(294, 28)
        Me.pic_youtube.Margin = New System.Windows.Forms.Padding(2)
        Me.pic_youtube.Name = "pic_youtube"
        Me.pic_youtube.Size = New System.Drawing.Size(50, 50)
        Me.pic_youtube.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.pic_youtube.TabIndex = 96
        Me.pic_youtube.TabStop = False
        '
        'pic_zalo
        '
        Me.pic_zalo.Image = CType(resources.GetObject("pic_zalo.Image"), System.Drawing.Image)
        Me.pic_zalo.Location = New System.Drawing.Point(112, 28)
        Me.pic_zalo.Margin = New System.Windows.Forms.Padding(2)
        Me.pic_zalo.Name = "pic_zalo"
        Me.pic_zalo.Size = New System.Drawing.Size(50, 50)
        Me.pic_zalo.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.pic_zalo.TabIndex = 98
        Me.pic_zalo.TabStop = False
        '
        'Pic_facebook
        '
        Me.Pic_facebook.Image = CType(resources.GetObject("Pic_facebook.Image"), System.Drawing.Image)
        Me.Pic_facebook.Location = New System.Drawing.Point(203, 28)
        Me.Pic_facebook.Margin = New System.Windows.Forms.Padding(2)
        Me.Pic_facebook.Name = "Pic_facebook"
        Me.Pic_facebook.Size = New System.Drawing.Size(50, 50)
        Me.Pic_facebook.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.Pic_facebook.TabIndex = 95
        Me.Pic_facebook.TabStop = False
        '
        'LinkLabel111
        '
        Me.LinkLabel111.AutoSize = True
        Me.LinkLabel111.BackColor = System.Drawing.Color.FromArgb(CType(CType(59, Byte), Integer), CType(CType(68, Byte), Integer), CType(CType(83, Byte), Integer))
        Me.LinkLabel111.DisabledLinkColor = System.Drawing.Color.Orange
        Me.LinkLabel111.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.2!, CType((System.Drawing.FontStyle.Bold Or System.Drawing.FontStyle.Italic), System.Drawing.FontStyle), System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LinkLabel111.ForeColor = System.Drawing.SystemColors.ActiveCaptionText
        Me.LinkLabel111.LinkColor = System.Drawing.Color.Yellow
        Me.LinkLabel111.Location = New System.Drawing.Point(234, 353)
        Me.LinkLabel111.Name = "LinkLabel111"
        Me.LinkLabel111.Size = New System.Drawing.Size(419, 17)
        Me.LinkLabel111.TabIndex = 114
        Me.LinkLabel111.TabStop = True
        Me.LinkLabel111.Text = "Hướng dẫn bố trí số lượng thanh thép cho mặt cắt dầm..."
        Me.LinkLabel111.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.LinkLabel111.VisitedLinkColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(0, Byte), Integer))
        '
        'frmMain
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.AutoSize = True
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(59, Byte), Integer), CType(CType(68, Byte), Integer), CType(CType(83, Byte), Integer))
        Me.ClientSize = New System.Drawing.Size(832, 387)
        Me.Controls.Add(Me.LinkLabel111)
        Me.Controls.Add(Me.GroupBox6)
        Me.Controls.Add(Me.Button18)
        Me.Controls.Add(Me.Button17)
        Me.Controls.Add(Me.Button7)
        Me.Controls.Add(Me.Button15)
        Me.Controls.Add(Me.btnXemLich)
        Me.Controls.Add(Me.Button14)
        Me.Controls.Add(Me.Button13)
        Me.Controls.Add(Me.Button12)
        Me.Controls.Add(Me.Button11)
        Me.Controls.Add(Me.Button10)
        Me.Controls.Add(Me.Button9)
        Me.Controls.Add(Me.Button8)
        Me.Controls.Add(Me.GroupBox3)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.Button6)
        Me.Controls.Add(Me.Button5)
        Me.Controls.Add(Me.Button4)
        Me.Controls.Add(Me.Button3)
        Me.Controls.Add(Me.Button2)
        Me.Controls.Add(Me.Button1)
        Me.Controls.Add(Me.butMod)
        Me.Controls.Add(Me.butDel)
        Me.Controls.Add(Me.butAdd_Section_Beam)
        Me.Controls.Add(Me.butAdd_Full_Beam)
        Me.Controls.Add(Me.Button16)
        Me.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.Name = "frmMain"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "vallaVan-Thiết kế dầm | www.beamdesign.example"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox3.ResumeLayout(False)
        CType(Me.picModel, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox6.ResumeLayout(False)
        CType(Me.pic_vallaVan, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.pic_youtube, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.pic_zalo, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Pic_facebook, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents butAdd_Full_Beam As Button
    Friend WithEvents butAdd_Section_Beam As Button
    Friend WithEvents butAdd_Copy As Button
    Friend WithEvents butDel As Button
    Friend WithEvents cboPlan As ComboBox
    Friend WithEvents lstBeam As ListBox
    Friend WithEvents picModel As PictureBox
    Friend WithEvents butMod As Button
    Friend WithEvents butMoveUp As Button
    Friend WithEvents butMoveDown As Button
    Friend WithEvents butCopy_from_Plan As Button
    Friend WithEvents butCopy_from_File As Button
    Friend WithEvents Button1 As Button
    Friend WithEvents Button2 As Button
    Friend WithEvents Button3 As Button
    Friend WithEvents Button4 As Button
    Friend WithEvents Button5 As Button
    Friend WithEvents Button6 As Button
    Friend WithEvents btnXemLich As Button
    Friend WithEvents Button7 As Button
    Friend WithEvents GroupBox1 As GroupBox
    Friend WithEvents GroupBox3 As GroupBox
    Friend WithEvents Button8 As Button
    Friend WithEvents Button9 As Button
    Friend WithEvents Button10 As Button
    Friend WithEvents Button11 As Button
    Friend WithEvents Button12 As Button
    Friend WithEvents Button13 As Button
    Friend WithEvents Button14 As Button
    Friend WithEvents Button15 As Button
    Friend WithEvents Button16 As Button
    Friend WithEvents Button17 As Button
    Friend WithEvents Button18 As Button
    Friend WithEvents GroupBox6 As GroupBox
    Friend WithEvents pic_vallaVan As PictureBox
    Friend WithEvents pic_youtube As PictureBox
    Friend WithEvents pic_zalo As PictureBox
    Friend WithEvents Pic_facebook As PictureBox
    Friend WithEvents LinkLabel111 As LinkLabel
End Class
