Namespace Ve_Cot
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmColumn_Detail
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmColumn_Detail))
        Me.chkGEI_Apply_To_Upper = New System.Windows.Forms.CheckBox()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.cboFi_STI_Add = New System.Windows.Forms.ComboBox()
        Me.chkBar_Add = New System.Windows.Forms.CheckBox()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.cboFi_Bar_Add = New System.Windows.Forms.ComboBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.cboFi_STI_Main = New System.Windows.Forms.ComboBox()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.tbThepCotChinh = New System.Windows.Forms.TableLayoutPanel()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.lbCy = New System.Windows.Forms.Label()
        Me.lbCx = New System.Windows.Forms.Label()
        Me.cboNCx = New System.Windows.Forms.ComboBox()
        Me.cboNCy = New System.Windows.Forms.ComboBox()
        Me.cboFi_Bar_Main = New System.Windows.Forms.ComboBox()
        Me.lblBar_Muy = New System.Windows.Forms.Label()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.lblBar_As = New System.Windows.Forms.Label()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.lblBar_Num = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel()
        Me.lbStoryName = New System.Windows.Forms.Label()
        Me.lbColumnName = New System.Windows.Forms.Label()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.lbSteelSection = New System.Windows.Forms.Label()
        Me.GroupBox6 = New System.Windows.Forms.GroupBox()
        Me.pic_vallaVan = New System.Windows.Forms.PictureBox()
        Me.pic_youtube = New System.Windows.Forms.PictureBox()
        Me.pic_zalo = New System.Windows.Forms.PictureBox()
        Me.Pic_facebook = New System.Windows.Forms.PictureBox()
        Me.Button1 = New System.Windows.Forms.Button()
        Me.Button5 = New System.Windows.Forms.Button()
        Me.picDetail = New System.Windows.Forms.PictureBox()
        Me.StatusStrip1 = New System.Windows.Forms.StatusStrip()
        Me.GroupBox2.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.tbThepCotChinh.SuspendLayout()
        Me.Panel1.SuspendLayout()
        Me.TableLayoutPanel1.SuspendLayout()
        Me.GroupBox6.SuspendLayout()
        CType(Me.pic_vallaVan, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.pic_youtube, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.pic_zalo, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Pic_facebook, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picDetail, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'chkGEI_Apply_To_Upper
        '
        Me.chkGEI_Apply_To_Upper.AutoSize = True
        Me.chkGEI_Apply_To_Upper.Checked = True
        Me.chkGEI_Apply_To_Upper.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkGEI_Apply_To_Upper.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkGEI_Apply_To_Upper.ForeColor = System.Drawing.Color.White
        Me.chkGEI_Apply_To_Upper.Location = New System.Drawing.Point(6, 374)
        Me.chkGEI_Apply_To_Upper.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.chkGEI_Apply_To_Upper.Name = "chkGEI_Apply_To_Upper"
        Me.chkGEI_Apply_To_Upper.Size = New System.Drawing.Size(283, 17)
        Me.chkGEI_Apply_To_Upper.TabIndex = 18
        Me.chkGEI_Apply_To_Upper.Text = "Sử dụng cốt thép đã bố trí cho các tầng trên"
        Me.chkGEI_Apply_To_Upper.UseVisualStyleBackColor = True
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.cboFi_STI_Add)
        Me.GroupBox2.Controls.Add(Me.chkBar_Add)
        Me.GroupBox2.Controls.Add(Me.Label12)
        Me.GroupBox2.Controls.Add(Me.cboFi_Bar_Add)
        Me.GroupBox2.Controls.Add(Me.Label4)
        Me.GroupBox2.ForeColor = System.Drawing.Color.White
        Me.GroupBox2.Location = New System.Drawing.Point(6, 188)
        Me.GroupBox2.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Padding = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.GroupBox2.Size = New System.Drawing.Size(211, 90)
        Me.GroupBox2.TabIndex = 17
        Me.GroupBox2.TabStop = False
        '
        'cboFi_STI_Add
        '
        Me.cboFi_STI_Add.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboFi_STI_Add.FormattingEnabled = True
        Me.cboFi_STI_Add.Items.AddRange(New Object() {"6", "8", "10", "12", "14"})
        Me.cboFi_STI_Add.Location = New System.Drawing.Point(149, 51)
        Me.cboFi_STI_Add.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.cboFi_STI_Add.Name = "cboFi_STI_Add"
        Me.cboFi_STI_Add.Size = New System.Drawing.Size(53, 21)
        Me.cboFi_STI_Add.TabIndex = 12
        '
        'chkBar_Add
        '
        Me.chkBar_Add.AutoSize = True
        Me.chkBar_Add.Location = New System.Drawing.Point(9, 0)
        Me.chkBar_Add.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.chkBar_Add.Name = "chkBar_Add"
        Me.chkBar_Add.Size = New System.Drawing.Size(104, 17)
        Me.chkBar_Add.TabIndex = 7
        Me.chkBar_Add.Text = "Có thép bổ sung"
        Me.chkBar_Add.UseVisualStyleBackColor = True
        '
        'Label12
        '
        Me.Label12.AutoSize = True
        Me.Label12.Location = New System.Drawing.Point(13, 53)
        Me.Label12.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(97, 13)
        Me.Label12.TabIndex = 11
        Me.Label12.Text = "Thép đai (bổ sung)"
        '
        'cboFi_Bar_Add
        '
        Me.cboFi_Bar_Add.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboFi_Bar_Add.Enabled = False
        Me.cboFi_Bar_Add.FormattingEnabled = True
        Me.cboFi_Bar_Add.Items.AddRange(New Object() {"14", "16", "18", "20", "22", "25", "28", "30", "32"})
        Me.cboFi_Bar_Add.Location = New System.Drawing.Point(149, 18)
        Me.cboFi_Bar_Add.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.cboFi_Bar_Add.Name = "cboFi_Bar_Add"
        Me.cboFi_Bar_Add.Size = New System.Drawing.Size(53, 21)
        Me.cboFi_Bar_Add.TabIndex = 9
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(10, 21)
        Me.Label4.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(132, 13)
        Me.Label4.TabIndex = 8
        Me.Label4.Text = "Đường kính thép bổ sung:"
        '
        'cboFi_STI_Main
        '
        Me.cboFi_STI_Main.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cboFi_STI_Main.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboFi_STI_Main.FormattingEnabled = True
        Me.cboFi_STI_Main.Items.AddRange(New Object() {"6", "8", "10", "12", "14"})
        Me.cboFi_STI_Main.Location = New System.Drawing.Point(145, 90)
        Me.cboFi_STI_Main.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.cboFi_STI_Main.Name = "cboFi_STI_Main"
        Me.cboFi_STI_Main.Size = New System.Drawing.Size(55, 21)
        Me.cboFi_STI_Main.TabIndex = 10
        '
        'Label11
        '
        Me.Label11.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label11.AutoSize = True
        Me.Label11.Location = New System.Drawing.Point(2, 87)
        Me.Label11.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(139, 29)
        Me.Label11.TabIndex = 2
        Me.Label11.Text = "Đường kính thép đai:"
        Me.Label11.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.tbThepCotChinh)
        Me.GroupBox1.ForeColor = System.Drawing.Color.White
        Me.GroupBox1.Location = New System.Drawing.Point(6, 37)
        Me.GroupBox1.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Padding = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.GroupBox1.Size = New System.Drawing.Size(210, 138)
        Me.GroupBox1.TabIndex = 16
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Thép cột chính"
        '
        'tbThepCotChinh
        '
        Me.tbThepCotChinh.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.tbThepCotChinh.ColumnCount = 2
        Me.tbThepCotChinh.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 71.13095!))
        Me.tbThepCotChinh.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 28.86905!))
        Me.tbThepCotChinh.Controls.Add(Me.Label11, 0, 3)
        Me.tbThepCotChinh.Controls.Add(Me.cboFi_STI_Main, 1, 3)
        Me.tbThepCotChinh.Controls.Add(Me.Label3, 0, 2)
        Me.tbThepCotChinh.Controls.Add(Me.lbCy, 0, 1)
        Me.tbThepCotChinh.Controls.Add(Me.lbCx, 0, 0)
        Me.tbThepCotChinh.Controls.Add(Me.cboNCx, 1, 0)
        Me.tbThepCotChinh.Controls.Add(Me.cboNCy, 1, 1)
        Me.tbThepCotChinh.Controls.Add(Me.cboFi_Bar_Main, 1, 2)
        Me.tbThepCotChinh.ForeColor = System.Drawing.Color.White
        Me.tbThepCotChinh.Location = New System.Drawing.Point(4, 17)
        Me.tbThepCotChinh.Margin = New System.Windows.Forms.Padding(2)
        Me.tbThepCotChinh.Name = "tbThepCotChinh"
        Me.tbThepCotChinh.RowCount = 5
        Me.tbThepCotChinh.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 29.0!))
        Me.tbThepCotChinh.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 29.0!))
        Me.tbThepCotChinh.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 29.0!))
        Me.tbThepCotChinh.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 29.0!))
        Me.tbThepCotChinh.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.tbThepCotChinh.Size = New System.Drawing.Size(202, 116)
        Me.tbThepCotChinh.TabIndex = 111
        '
        'Label3
        '
        Me.Label3.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(2, 58)
        Me.Label3.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(139, 29)
        Me.Label3.TabIndex = 4
        Me.Label3.Text = "Đường kính cốt thép chính:"
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lbCy
        '
        Me.lbCy.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lbCy.AutoSize = True
        Me.lbCy.Location = New System.Drawing.Point(2, 29)
        Me.lbCy.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.lbCy.Name = "lbCy"
        Me.lbCy.Size = New System.Drawing.Size(139, 29)
        Me.lbCy.TabIndex = 2
        Me.lbCy.Text = "Số lượng thanh thép cạnh Cy:"
        Me.lbCy.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lbCx
        '
        Me.lbCx.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lbCx.AutoSize = True
        Me.lbCx.Location = New System.Drawing.Point(2, 0)
        Me.lbCx.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.lbCx.Name = "lbCx"
        Me.lbCx.Size = New System.Drawing.Size(139, 29)
        Me.lbCx.TabIndex = 0
        Me.lbCx.Text = "Số lượng thanh thép cạnh Cx:"
        Me.lbCx.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'cboNCx
        '
        Me.cboNCx.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cboNCx.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboNCx.FormattingEnabled = True
        Me.cboNCx.Items.AddRange(New Object() {"14", "16", "18", "20", "22", "25", "28", "30", "32"})
        Me.cboNCx.Location = New System.Drawing.Point(145, 3)
        Me.cboNCx.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.cboNCx.Name = "cboNCx"
        Me.cboNCx.Size = New System.Drawing.Size(55, 21)
        Me.cboNCx.TabIndex = 16
        '
        'cboNCy
        '
        Me.cboNCy.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cboNCy.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboNCy.FormattingEnabled = True
        Me.cboNCy.Items.AddRange(New Object() {"14", "16", "18", "20", "22", "25", "28", "30", "32"})
        Me.cboNCy.Location = New System.Drawing.Point(145, 32)
        Me.cboNCy.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.cboNCy.Name = "cboNCy"
        Me.cboNCy.Size = New System.Drawing.Size(55, 21)
        Me.cboNCy.TabIndex = 17
        '
        'cboFi_Bar_Main
        '
        Me.cboFi_Bar_Main.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cboFi_Bar_Main.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboFi_Bar_Main.FormattingEnabled = True
        Me.cboFi_Bar_Main.Items.AddRange(New Object() {"10", "12", "14", "16", "18", "20", "22", "25", "28", "30", "32"})
        Me.cboFi_Bar_Main.Location = New System.Drawing.Point(145, 61)
        Me.cboFi_Bar_Main.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.cboFi_Bar_Main.Name = "cboFi_Bar_Main"
        Me.cboFi_Bar_Main.Size = New System.Drawing.Size(55, 21)
        Me.cboFi_Bar_Main.TabIndex = 6
        '
        'lblBar_Muy
        '
        Me.lblBar_Muy.AutoSize = True
        Me.lblBar_Muy.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Italic, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblBar_Muy.ForeColor = System.Drawing.Color.Yellow
        Me.lblBar_Muy.Location = New System.Drawing.Point(110, 339)
        Me.lblBar_Muy.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.lblBar_Muy.Name = "lblBar_Muy"
        Me.lblBar_Muy.Size = New System.Drawing.Size(27, 13)
        Me.lblBar_Muy.TabIndex = 15
        Me.lblBar_Muy.Text = "20%"
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Italic, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label10.ForeColor = System.Drawing.Color.Yellow
        Me.Label10.Location = New System.Drawing.Point(10, 339)
        Me.Label10.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(103, 13)
        Me.Label10.TabIndex = 14
        Me.Label10.Text = "Hàm lượng cốt thép:"
        '
        'lblBar_As
        '
        Me.lblBar_As.AutoSize = True
        Me.lblBar_As.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Italic, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblBar_As.ForeColor = System.Drawing.Color.Yellow
        Me.lblBar_As.Location = New System.Drawing.Point(122, 318)
        Me.lblBar_As.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.lblBar_As.Name = "lblBar_As"
        Me.lblBar_As.Size = New System.Drawing.Size(25, 13)
        Me.lblBar_As.TabIndex = 13
        Me.lblBar_As.Text = "125"
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Italic, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label8.ForeColor = System.Drawing.Color.Yellow
        Me.Label8.Location = New System.Drawing.Point(10, 318)
        Me.Label8.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(125, 13)
        Me.Label8.TabIndex = 12
        Me.Label8.Text = "Diện tích cốt thép (cm2):"
        '
        'lblBar_Num
        '
        Me.lblBar_Num.AutoSize = True
        Me.lblBar_Num.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Italic, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblBar_Num.ForeColor = System.Drawing.Color.Yellow
        Me.lblBar_Num.Location = New System.Drawing.Point(114, 298)
        Me.lblBar_Num.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.lblBar_Num.Name = "lblBar_Num"
        Me.lblBar_Num.Size = New System.Drawing.Size(79, 13)
        Me.lblBar_Num.TabIndex = 11
        Me.lblBar_Num.Text = "20 f 2 + 30 f 18"
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Italic, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label5.ForeColor = System.Drawing.Color.Yellow
        Me.Label5.Location = New System.Drawing.Point(10, 298)
        Me.Label5.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(110, 13)
        Me.Label5.TabIndex = 10
        Me.Label5.Text = "Tiết diện cột sử dụng:"
        '
        'Label6
        '
        Me.Label6.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label6.AutoSize = True
        Me.Label6.ForeColor = System.Drawing.Color.White
        Me.Label6.Location = New System.Drawing.Point(105, 0)
        Me.Label6.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(119, 25)
        Me.Label6.TabIndex = 39
        Me.Label6.Text = "Cột: "
        Me.Label6.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Panel1
        '
        Me.Panel1.BackColor = System.Drawing.Color.FromArgb(CType(CType(33, Byte), Integer), CType(CType(40, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.Panel1.Controls.Add(Me.TableLayoutPanel1)
        Me.Panel1.Location = New System.Drawing.Point(5, 6)
        Me.Panel1.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(554, 29)
        Me.Panel1.TabIndex = 51
        '
        'TableLayoutPanel1
        '
        Me.TableLayoutPanel1.ColumnCount = 6
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 45.40541!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 54.59459!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 123.0!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 61.0!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 83.0!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 71.0!))
        Me.TableLayoutPanel1.Controls.Add(Me.lbStoryName, 1, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.lbColumnName, 3, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.Label6, 2, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.Label9, 0, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.Label1, 4, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.lbSteelSection, 5, 0)
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(2, 2)
        Me.TableLayoutPanel1.Margin = New System.Windows.Forms.Padding(2)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        Me.TableLayoutPanel1.RowCount = 1
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.Size = New System.Drawing.Size(442, 25)
        Me.TableLayoutPanel1.TabIndex = 111
        '
        'lbStoryName
        '
        Me.lbStoryName.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.lbStoryName.AutoSize = True
        Me.lbStoryName.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbStoryName.ForeColor = System.Drawing.Color.Lime
        Me.lbStoryName.Location = New System.Drawing.Point(49, 5)
        Me.lbStoryName.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.lbStoryName.Name = "lbStoryName"
        Me.lbStoryName.Size = New System.Drawing.Size(22, 15)
        Me.lbStoryName.TabIndex = 42
        Me.lbStoryName.Text = "Tx"
        Me.lbStoryName.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lbColumnName
        '
        Me.lbColumnName.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.lbColumnName.AutoSize = True
        Me.lbColumnName.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbColumnName.ForeColor = System.Drawing.Color.Yellow
        Me.lbColumnName.Location = New System.Drawing.Point(228, 5)
        Me.lbColumnName.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.lbColumnName.Name = "lbColumnName"
        Me.lbColumnName.Size = New System.Drawing.Size(30, 15)
        Me.lbColumnName.TabIndex = 40
        Me.lbColumnName.Text = "Cxx"
        Me.lbColumnName.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label9
        '
        Me.Label9.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label9.AutoSize = True
        Me.Label9.ForeColor = System.Drawing.Color.White
        Me.Label9.Location = New System.Drawing.Point(2, 0)
        Me.Label9.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(43, 25)
        Me.Label9.TabIndex = 41
        Me.Label9.Text = "Tầng: "
        Me.Label9.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label1
        '
        Me.Label1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label1.AutoSize = True
        Me.Label1.ForeColor = System.Drawing.Color.White
        Me.Label1.Location = New System.Drawing.Point(289, 0)
        Me.Label1.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(79, 25)
        Me.Label1.TabIndex = 43
        Me.Label1.Text = "Hình dạng: "
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lbSteelSection
        '
        Me.lbSteelSection.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lbSteelSection.AutoSize = True
        Me.lbSteelSection.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbSteelSection.ForeColor = System.Drawing.Color.Red
        Me.lbSteelSection.Location = New System.Drawing.Point(372, 0)
        Me.lbSteelSection.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.lbSteelSection.Name = "lbSteelSection"
        Me.lbSteelSection.Size = New System.Drawing.Size(68, 25)
        Me.lbSteelSection.TabIndex = 44
        Me.lbSteelSection.Text = "Cxx"
        Me.lbSteelSection.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'GroupBox6
        '
        Me.GroupBox6.Controls.Add(Me.pic_vallaVan)
        Me.GroupBox6.Controls.Add(Me.pic_youtube)
        Me.GroupBox6.Controls.Add(Me.pic_zalo)
        Me.GroupBox6.Controls.Add(Me.Pic_facebook)
        Me.GroupBox6.ForeColor = System.Drawing.Color.White
        Me.GroupBox6.Location = New System.Drawing.Point(494, 41)
        Me.GroupBox6.Margin = New System.Windows.Forms.Padding(2)
        Me.GroupBox6.Name = "GroupBox6"
        Me.GroupBox6.Padding = New System.Windows.Forms.Padding(2)
        Me.GroupBox6.Size = New System.Drawing.Size(66, 350)
        Me.GroupBox6.TabIndex = 110
        Me.GroupBox6.TabStop = False
        Me.GroupBox6.Text = "Kết nối với vallaVan"
        '
        'pic_vallaVan
        '
        Me.pic_vallaVan.Image = My.Resources.Resources.Logo2
        Me.pic_vallaVan.Location = New System.Drawing.Point(9, 34)
        Me.pic_vallaVan.Margin = New System.Windows.Forms.Padding(2)
        Me.pic_vallaVan.Name = "pic_vallaVan"
        Me.pic_vallaVan.Size = New System.Drawing.Size(45, 49)
        Me.pic_vallaVan.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.pic_vallaVan.TabIndex = 97
        Me.pic_vallaVan.TabStop = False
        '
        'pic_youtube
        '
        Me.pic_youtube.Image = My.Resources.Resources.youtube
        Me.pic_youtube.Location = New System.Drawing.Point(9, 182)
        Me.pic_youtube.Margin = New System.Windows.Forms.Padding(2)
        Me.pic_youtube.Name = "pic_youtube"
        Me.pic_youtube.Size = New System.Drawing.Size(45, 49)
        Me.pic_youtube.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.pic_youtube.TabIndex = 96
        Me.pic_youtube.TabStop = False
        '
        'pic_zalo
        '
        Me.pic_zalo.Image = My.Resources.Resources._65d9beda2498cdc69489
        Me.pic_zalo.Location = New System.Drawing.Point(9, 108)
        Me.pic_zalo.Margin = New System.Windows.Forms.Padding(2)
        Me.pic_zalo.Name = "pic_zalo"
        Me.pic_zalo.Size = New System.Drawing.Size(45, 49)
        Me.pic_zalo.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.pic_zalo.TabIndex = 98
        Me.pic_zalo.TabStop = False
        '
        'Pic_facebook
        '
        Me.Pic_facebook.Image = My.Resources.Resources.Facebook_Logo__2019_
        Me.Pic_facebook.Location = New System.Drawing.Point(9, 256)
        Me.Pic_facebook.Margin = New System.Windows.Forms.Padding(2)
        Me.Pic_facebook.Name = "Pic_facebook"
        Me.Pic_facebook.Size = New System.Drawing.Size(45, 49)
        Me.Pic_facebook.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.Pic_facebook.TabIndex = 95
        Me.Pic_facebook.TabStop = False
        '
        'Button1
        '
        Me.Button1.BackColor = System.Drawing.Color.FromArgb(CType(CType(33, Byte), Integer), CType(CType(40, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.Button1.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Button1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Button1.ForeColor = System.Drawing.Color.White
        Me.Button1.Image = My.Resources.Resources.close35
        Me.Button1.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.Button1.Location = New System.Drawing.Point(416, 357)
        Me.Button1.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(72, 34)
        Me.Button1.TabIndex = 67
        Me.Button1.Text = "Đóng"
        Me.Button1.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.Button1.UseVisualStyleBackColor = False
        '
        'Button5
        '
        Me.Button5.BackColor = System.Drawing.Color.FromArgb(CType(CType(33, Byte), Integer), CType(CType(40, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.Button5.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Button5.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Button5.ForeColor = System.Drawing.Color.White
        Me.Button5.Image = My.Resources.Resources.Apply351
        Me.Button5.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.Button5.Location = New System.Drawing.Point(340, 357)
        Me.Button5.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.Button5.Name = "Button5"
        Me.Button5.Size = New System.Drawing.Size(72, 34)
        Me.Button5.TabIndex = 66
        Me.Button5.Text = "Xong"
        Me.Button5.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.Button5.UseVisualStyleBackColor = False
        '
        'picDetail
        '
        Me.picDetail.BackColor = System.Drawing.Color.FromArgb(CType(CType(33, Byte), Integer), CType(CType(40, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.picDetail.Location = New System.Drawing.Point(221, 41)
        Me.picDetail.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.picDetail.Name = "picDetail"
        Me.picDetail.Size = New System.Drawing.Size(268, 310)
        Me.picDetail.TabIndex = 1
        Me.picDetail.TabStop = False
        '
        'StatusStrip1
        '
        Me.StatusStrip1.ImageScalingSize = New System.Drawing.Size(24, 24)
        Me.StatusStrip1.Location = New System.Drawing.Point(0, 404)
        Me.StatusStrip1.Name = "StatusStrip1"
        Me.StatusStrip1.Padding = New System.Windows.Forms.Padding(1, 0, 8, 0)
        Me.StatusStrip1.Size = New System.Drawing.Size(569, 22)
        Me.StatusStrip1.TabIndex = 111
        Me.StatusStrip1.Text = "StatusStrip1"
        '
        'frmColumn_Detail
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.AutoSize = True
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(59, Byte), Integer), CType(CType(68, Byte), Integer), CType(CType(83, Byte), Integer))
        Me.ClientSize = New System.Drawing.Size(569, 426)
        Me.Controls.Add(Me.StatusStrip1)
        Me.Controls.Add(Me.GroupBox6)
        Me.Controls.Add(Me.Button1)
        Me.Controls.Add(Me.Button5)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.chkGEI_Apply_To_Upper)
        Me.Controls.Add(Me.lblBar_Muy)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.Label10)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.picDetail)
        Me.Controls.Add(Me.lblBar_As)
        Me.Controls.Add(Me.Label8)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.lblBar_Num)
        Me.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.MaximizeBox = False
        Me.Name = "frmColumn_Detail"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Chỉnh sửa Thép Cột | vallaVan"
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.GroupBox1.ResumeLayout(False)
        Me.tbThepCotChinh.ResumeLayout(False)
        Me.tbThepCotChinh.PerformLayout()
        Me.Panel1.ResumeLayout(False)
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.TableLayoutPanel1.PerformLayout()
        Me.GroupBox6.ResumeLayout(False)
        CType(Me.pic_vallaVan, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.pic_youtube, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.pic_zalo, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Pic_facebook, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.picDetail, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents picDetail As Windows.Forms.PictureBox
    Friend WithEvents lbCx As Windows.Forms.Label
    Friend WithEvents lbCy As Windows.Forms.Label
    Friend WithEvents cboFi_Bar_Main As Windows.Forms.ComboBox
    Friend WithEvents Label3 As Windows.Forms.Label
    Friend WithEvents cboFi_Bar_Add As Windows.Forms.ComboBox
    Friend WithEvents Label4 As Windows.Forms.Label
    Friend WithEvents chkBar_Add As Windows.Forms.CheckBox
    Friend WithEvents Label5 As Windows.Forms.Label
    Friend WithEvents lblBar_As As Windows.Forms.Label
    Friend WithEvents Label8 As Windows.Forms.Label
    Friend WithEvents lblBar_Num As Windows.Forms.Label
    Friend WithEvents lblBar_Muy As Windows.Forms.Label
    Friend WithEvents Label10 As Windows.Forms.Label
    Friend WithEvents GroupBox1 As Windows.Forms.GroupBox
    Friend WithEvents GroupBox2 As Windows.Forms.GroupBox
    Friend WithEvents Label11 As Windows.Forms.Label
    Friend WithEvents cboFi_STI_Main As Windows.Forms.ComboBox
    Friend WithEvents cboFi_STI_Add As Windows.Forms.ComboBox
    Friend WithEvents Label12 As Windows.Forms.Label
    Friend WithEvents cboNCy As Windows.Forms.ComboBox
    Friend WithEvents cboNCx As Windows.Forms.ComboBox
    Friend WithEvents chkGEI_Apply_To_Upper As Windows.Forms.CheckBox
    Friend WithEvents Label6 As Windows.Forms.Label
    Friend WithEvents Panel1 As Windows.Forms.Panel
    Friend WithEvents Button5 As Windows.Forms.Button
    Friend WithEvents Button1 As Windows.Forms.Button
    Friend WithEvents GroupBox6 As Windows.Forms.GroupBox
    Friend WithEvents pic_vallaVan As Windows.Forms.PictureBox
    Friend WithEvents pic_youtube As Windows.Forms.PictureBox
    Friend WithEvents pic_zalo As Windows.Forms.PictureBox
    Friend WithEvents Pic_facebook As Windows.Forms.PictureBox
    Friend WithEvents lbStoryName As Windows.Forms.Label
    Friend WithEvents Label9 As Windows.Forms.Label
    Friend WithEvents lbColumnName As Windows.Forms.Label
    Friend WithEvents tbThepCotChinh As Windows.Forms.TableLayoutPanel
    Friend WithEvents TableLayoutPanel1 As Windows.Forms.TableLayoutPanel
    Friend WithEvents Label1 As Windows.Forms.Label
    Friend WithEvents lbSteelSection As Windows.Forms.Label
    Friend WithEvents StatusStrip1 As Windows.Forms.StatusStrip
End Class
End Namespace
